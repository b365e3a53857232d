' Fills a flow panel with a CpuView for PLC, if one is set, followed by one FieldBusStationView
' per station. Everything is rebuilt each time Stations is assigned. PLC has no setter logic, so
' it must be set before Stations for the CPU tile to appear.
Imports BatchXpert.Library


Public Class FieldbusStationsView
    Private _Stations As IEnumerable(Of FieldBusStation)

    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Stations As IEnumerable(Of FieldBusStation)
        Get
            Return _Stations
        End Get
        Set(value As IEnumerable(Of FieldBusStation))
            _Stations = value
            Call RefreshStationsView()
        End Set
    End Property

    Private Sub RefreshStationsView()
        ' Iterating downward keeps the remaining indices valid while each Dispose removes its
        ' control from the collection.
        For i = FlowPanel.Controls.Count - 1 To 0 Step -1
            FlowPanel.Controls(i).Dispose()
        Next
        FlowPanel.Controls.Clear()

        If PLC IsNot Nothing Then
            Dim cpv As New CpuView
            cpv.PLCStatus = PLC
            cpv.isProfibus = isProfibus()
            cpv.Margin = New Padding(0)
            FlowPanel.Controls.Add(cpv)


        End If


        If Stations IsNot Nothing Then
            For Each sm In Stations

                Dim v As New FieldBusStationView
                v.StationStatus = sm
                v.Margin = New Padding(0)
                FlowPanel.Controls.Add(v)
                v.Visible = True

            Next
        End If
    End Sub


    <ComponentModel.DesignerSerializationVisibility(ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property PLC As PLC

    Private Function isProfibus() As Boolean
        ' The network type is taken from the first station only. With no stations, the CPU view is
        ' treated as not Profibus.
        If Stations Is Nothing OrElse Stations.Count = 0 Then
            Return False
        End If
        Return Stations.ElementAtOrDefault(0).FieldbusNetwork.FieldbusType = FieldbusNetwork.FieldbusTypeEnum.ProfiBus
    End Function

End Class
