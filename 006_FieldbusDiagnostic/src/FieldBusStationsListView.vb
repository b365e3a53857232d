' Shows a collection of fieldbus stations as list rows, one per station, with address, name and a
' status text and color. Assigning Stations rebuilds the whole list. Double-clicking a row opens a
' read-only property grid on the station stored in that row's Tag.
Imports System.ComponentModel

Public Class FieldBusStationsListView
    Private _Stations As IEnumerable(Of FieldBusStation)
    ''' <summary>
    ''' Hidden keeps the designer from writing this collection into generated form code.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Stations As IEnumerable(Of FieldBusStation)
        Get
            Return _Stations
        End Get
        Set(value As IEnumerable(Of FieldBusStation))
            _Stations = value
            RefreshView()
        End Set
    End Property

    ''' <summary>
    ''' Refreshes the listview according to the data in Stations
    ''' </summary>
    Private Sub RefreshView()
        ' Rows are cleared first so a new assignment replaces them, and Nothing leaves the list
        ' empty.
        ListViewStations.Items.Clear()

        If Stations Is Nothing Then Exit Sub

        For Each stat In Stations
            Dim lvistats As New ListViewItem(CStr(stat.FieldbusAddress))
            ' The Tag carries the station so the double-click handler can show it later.
            lvistats.Tag = stat
            lvistats.SubItems.Add(stat.Name)
            ' OnError outranks ModuleError, which outranks ModuleMaintenance; a station with both
            ' module flags shows the module-error text in yellow.
            If stat.OnError Then
                lvistats.SubItems.Add(ltNotReachable.ToString())
            ElseIf stat.ModuleError Then
                lvistats.SubItems.Add(ltModuleError.ToString())
            ElseIf stat.ModuleMaintenance Then
                lvistats.SubItems.Add(ltModuleMaint.ToString())
            Else
                ' A healthy station gets an empty status cell so every row has the same columns,
                ' and it keeps the default back color.
                lvistats.SubItems.Add("")
            End If

            If stat.OnError Then
                lvistats.BackColor = Color.Salmon
            ElseIf stat.ModuleError Then
                lvistats.BackColor = Color.Yellow
            ElseIf stat.ModuleMaintenance Then
                lvistats.BackColor = Color.Cyan
            End If
            ListViewStations.Items.Add(lvistats)
        Next
    End Sub


    Private Sub ListViewStations_DoubleClick(sender As Object, e As EventArgs) Handles ListViewStations.DoubleClick
        ' Only the first selected row is shown.
        If ListViewStations.SelectedItems.Count > 0 Then
            Dim rpp As New SeldaRio.Forms.ReadOnlyPropertyGridDialog(ListViewStations.SelectedItems(0).Tag)
            rpp.Show()
        End If
    End Sub
End Class
