' Contract exposing a read-only RibbonTab supplied by the implementing object.
Imports SeldaRio.Forms
Public Interface IRibbonTabExtender
    ReadOnly Property RibbonTab As System.Windows.Forms.RibbonTab
End Interface
