' Contract exposing a read-only RibbonPanel supplied by the implementing object.
Imports SeldaRio.Forms

Public Interface IRibbonEditTabExtender
    ReadOnly Property RibbonPanel As System.Windows.Forms.RibbonPanel
End Interface
