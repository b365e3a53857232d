''' <summary>
''' Displays the given FieldbusStation
''' </summary>
Public Class FieldBusStationView
    Private _StationStatus As FieldBusStation
    Public Property StationStatus As FieldBusStation
        Get
            Return _StationStatus
        End Get
        Set(value As FieldBusStation)
            _StationStatus = value
            ' Every assignment redraws the view at once, and RefreshView reads the new station's
            ' members directly, so a station object is expected here.
            RefreshView()
        End Set
    End Property

    ''' <summary>
    ''' Updates the View according to the data in the FieldBusStation
    ''' </summary>
    Private Sub RefreshView()

        lblID.Text = StationStatus.FieldbusAddress

        lblName.Text = StationStatus.Name

        ' The error and maintenance icons appear only while the station is also Available; for
        ' example, ModuleError True with Available False keeps the icon hidden.
        pbModuleError.Visible = StationStatus.ModuleError And StationStatus.Available
        pbModuleMaintenance.Visible = StationStatus.ModuleMaintenance And StationStatus.Available

        pbOnError.Visible = StationStatus.OnError


        Dim networkColor As Color
        ' ProfiNet networks get green and every other fieldbus type gets purple; the same color
        ' fills Panel1 and, normally, the drop panel.
        If StationStatus.FieldbusNetwork.FieldbusType = FieldbusNetwork.FieldbusTypeEnum.ProfiNet Then
            networkColor = Color.Green
        Else
            networkColor = Color.Purple
        End If

        Panel1.BackColor = networkColor

        ' OnError turns only the drop panel red, while Panel1 keeps the network color.
        If StationStatus.OnError Then
            PaFildbusDrop.BackColor = Color.Red
        Else
            PaFildbusDrop.BackColor = networkColor
        End If


    End Sub

    ''' <summary>
    ''' When the user clicks on the Panel, the modules dialog of the station will be shown
    ''' </summary>
    Private Sub FieldBusStationView_Click(sender As Object, e As EventArgs) Handles Me.Click
        ' Each click creates a new non-modal dialog, so repeated clicks open several windows on
        ' the same station; the PictureBox1 handler below does the same.
        Dim diag As New ModulesViewDialog
        diag.Station = StationStatus
        diag.Show()
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim diag As New ModulesViewDialog
        diag.Station = StationStatus
        diag.Show()
    End Sub

    Private Sub FieldBusStationView_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Clearing the field drops the view's reference to the station when the control is
        ' disposed.
        _StationStatus = Nothing
        PictureBox1.Dispose()
    End Sub
End Class
