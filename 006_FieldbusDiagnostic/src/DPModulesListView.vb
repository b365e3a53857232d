' Lists fieldbus modules as ListView rows, one row per module, and rebuilds the rows whenever
' Modules is assigned. Each row keeps its module in Tag, so a double-click can open a read-only
' property grid on the selected module.
Imports SeldaRio.Forms
Imports BatchXpert.Library


Public Class DPModulesListView

    Private _Modules As IEnumerable(Of FieldbusModule)

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Modules As IEnumerable(Of FieldbusModule)
        Get
            Return _Modules
        End Get
        Set(value As IEnumerable(Of FieldbusModule))
            _Modules = value
            Call RefreshView()
        End Set
    End Property

    Private Sub RefreshView()
        ' Clearing first makes a reassignment replace the rows instead of appending to them;
        ' assigning Nothing leaves the list empty.
        ListViewStations.Items.Clear()
        If Modules IsNot Nothing Then
            For Each s In Modules
                Dim i As New ListViewItem(CStr(s.Slot))
                i.Tag = s
                ' Slot 0 shows the ltInterface text in the type column instead of its data type.
                If s.Slot = 0 Then
                    i.SubItems.Add(ltInterface.ToString)
                Else
                    i.SubItems.Add(s.DataType.ToString)
                End If
                i.SubItems.Add(s.FirstIOAddressByte.ToString)
                ' At most one status cell is added, and not available takes precedence over error.
                ' A module flagged both ways shows ltModuleNotExist on salmon. A module flagged
                ' neither way gets no status cell.
                If s.ModuleNotAvailable Then
                    i.SubItems.Add(ltModuleNotExist.ToString)
                ElseIf s.ModuleErorr Then
                    i.SubItems.Add(ltMoudleError.ToString)
                End If
                If s.ModuleNotAvailable Then
                    i.BackColor = Color.Salmon
                ElseIf s.ModuleErorr Then
                    i.BackColor = Color.Yellow
                End If
                ListViewStations.Items.Add(i)
            Next
            ListViewStations.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        End If
    End Sub


    Private Sub ListViewStations_DoubleClick(sender As Object, e As EventArgs) Handles ListViewStations.DoubleClick
        If ListViewStations.SelectedItems.Count > 0 Then
            Dim s As New ReadOnlyPropertyGridDialog(ListViewStations.SelectedItems(0).Tag)
            s.Show()
        End If

    End Sub
End Class
