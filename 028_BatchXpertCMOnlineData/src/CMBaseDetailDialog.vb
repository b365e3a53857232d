' Shows a control module's PLC tag list in a grid; the grid stays unbound when the module, its tag
' data or its tags are null.
Imports SeldaRio.BatchXpert.PLC.ControlModules

Public Class CMBaseDetailDialog
    Private _CM As CMListViewItemBase

    Public Sub New(ByVal cm As CMListViewItemBase)
        InitializeComponent()
        DataGridView.AutoGenerateColumns = True
        _CM = cm
        If _CM IsNot Nothing AndAlso _CM.PlcTagData IsNot Nothing AndAlso _CM.PlcTagData.Tags IsNot Nothing Then
            BindingSource.DataSource = _CM.PlcTagData.Tags
        End If
    End Sub
End Class
