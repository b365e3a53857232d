' Lets the user pick a PLC, then one of its fieldbus networks, and shows that network's stations
' in a graph view and a list view. On load the PLC list is filled and one PLC is chosen from the
' command-line arguments. Each PLC selection change reloads that PLC's networks through
' InitializeData and picks one, and each network selection change redraws the stations. Refreshes
' run PLC.RefreshData on a BackgroundWorker, started by a button, a menu item or the timer, and
' redraw the views when the worker completes. An error while changing PLC or refreshing stops the
' timer and opens an ExceptionDialog.
Imports DotNetSiemensPLCToolBoxLibrary.Net.Base
Imports DotNetSiemensPLCToolBoxLibrary.Net.FS
Imports SeldaRio.Forms

Public Class MainForm
    ''' <summary>
    ''' Backed by the combo box selection, so it is Nothing when no item is selected, and setting it
    ''' to a different item raises cbInterface_SelectedIndexChanged.
    ''' </summary>
    Private Property CurrentInterface As FieldbusNetwork
        Get
            Return DirectCast(cbInterface.SelectedItem, FieldbusNetwork)
        End Get
        Set(value As FieldbusNetwork)
            cbInterface.SelectedItem = value
        End Set
    End Property

    Private Property CurrentPlc As PLC
        Get
            Return DirectCast(cbPlc.SelectedItem, PLC)
        End Get
        Set(value As PLC)
            cbPlc.SelectedItem = value
        End Set
    End Property

    ''' <summary>
    ''' Runs on the UI thread, both on selection change and after a background refresh, and the
    ''' null-conditional passes Nothing to both views when no network is selected.
    ''' </summary>
    Private Sub RefreshStationStatus()
        FieldbusStationGraphView1.PLC = CurrentPlc
        FieldbusStationGraphView1.Stations = CurrentInterface?.FieldbusStations
        FiledBusStationsListView1.Stations = CurrentInterface?.FieldbusStations
    End Sub


    Private Sub MainForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            GetPlcs()
            ' Must follow GetPlcs, because selecting a PLC fires cbPlc_SelectedIndexChanged, which
            ' loads that PLC's networks.
            SelectInitialPLC()


            If CmdLineArgs.Instance.AutoRefresh.Value Then
                TimerRefresh.Start()
                AutoRefreshToolStripMenuItem.Checked = True
            End If
        Catch ex As Exception
            Dim dlg As New ExceptionDialog(ex)
            dlg.ShowDialog()
        End Try
    End Sub

    Private Sub GetInterfaces()
        cbInterface.Items.Clear()

        ' Needs a selected PLC, which holds here because this runs only from the PLC selection
        ' handler.
        Dim networks As IEnumerable(Of FieldbusNetwork) = CurrentPlc.InitializeData()

        For Each device As FieldbusNetwork In networks
            cbInterface.Items.Add(device)
        Next
    End Sub

    Private Sub GetPlcs()
        cbPlc.Items.Clear()

        Dim plcs As IEnumerable(Of PLC) = PLC.GetPlcs()


        For Each plcItem As PLC In plcs
            cbPlc.Items.Add(plcItem)
        Next
    End Sub

    Private Sub SelectInitialInterface()
        If cbInterface.Items.Count > 0 Then
            ' Counts only networks of the requested type, starting at 1, and a Profinet argument
            ' takes precedence over a Profibus one. For example, Profinet=2 with items Profibus,
            ' ProfiNet, ProfiNet selects the third item. With no match the loop ends and the first
            ' item is selected.
            Dim no As Integer = 0
            For Each itm As FieldbusNetwork In cbInterface.Items
                If CmdLineArgs.Instance.Profinet.wasPresent Then
                    If itm.FieldbusType = FieldbusNetwork.FieldbusTypeEnum.ProfiNet Then
                        no = no + 1

                        If CmdLineArgs.Instance.Profinet.Value = no Then
                            cbInterface.SelectedItem = itm
                            Exit Sub
                        End If
                    End If
                ElseIf CmdLineArgs.Instance.Profibus.wasPresent Then
                    If itm.FieldbusType = FieldbusNetwork.FieldbusTypeEnum.Profibus Then
                        no = no + 1

                        If CmdLineArgs.Instance.Profibus.Value = no Then
                            cbInterface.SelectedItem = itm
                            Exit Sub
                        End If
                    End If
                End If
            Next

            cbInterface.SelectedIndex = 0
        End If
    End Sub

    Private Sub SelectInitialPLC()
        If cbPlc.Items.Count > 0 Then
            For Each itm As PLC In cbPlc.Items
                ' If no PLC number matches the argument, the first PLC is selected instead.
                If itm.Configuration.No = CmdLineArgs.Instance.PlcNo.Value Then
                    cbPlc.SelectedItem = itm
                    Exit Sub
                End If
            Next

            cbPlc.SelectedIndex = 0
        End If
    End Sub

    Private Sub RefreshInterfacesAsync()
        ' A request that arrives while a refresh is still running is dropped, not queued. The PLC
        ' is passed as the argument so DoWork does not have to read the combo box from the worker
        ' thread.
        If Not bwRefresh.IsBusy Then
            bwRefresh.RunWorkerAsync(CurrentPlc)
        End If
    End Sub


    Private Sub cbPlc_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbPlc.SelectedIndexChanged
        Try
            GetInterfaces()
            SelectInitialInterface()
        Catch ex As Exception
            TimerRefresh.Stop()
            Dim dlg As New ExceptionDialog(ex)
            dlg.ShowDialog()
        End Try
    End Sub


    Private Sub cbInterface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbInterface.SelectedIndexChanged
        RefreshStationStatus()
    End Sub

    Private Sub bwRefresh_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwRefresh.DoWork
        Dim workerPlc As PLC = DirectCast(e.Argument, PLC)

        ' The argument is Nothing when no PLC was selected at the time the refresh started.
        If workerPlc IsNot Nothing Then
            workerPlc.RefreshData()
        End If
    End Sub

    Private Sub bwRefresh_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwRefresh.RunWorkerCompleted
        ' On failure the timer is stopped and the views are not redrawn.
        If e.Error IsNot Nothing Then
            TimerRefresh.Stop()
            Dim dlg As New ExceptionDialog(e.Error)
            dlg.ShowDialog()
            Return
        End If

        RefreshStationStatus()
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        RefreshInterfacesAsync()
    End Sub

    Private Sub OnceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OnceToolStripMenuItem.Click
        RefreshInterfacesAsync()
    End Sub

    Private Sub AutoRefreshToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutoRefreshToolStripMenuItem.Click
        ' The item's checked state is toggled here, and that state decides whether the timer runs.
        AutoRefreshToolStripMenuItem.Checked = Not (AutoRefreshToolStripMenuItem.Checked)

        If AutoRefreshToolStripMenuItem.Checked Then
            TimerRefresh.Start()
        Else
            TimerRefresh.Stop()
        End If
    End Sub

    Private Sub TimerRefresh_Tick(sender As Object, e As EventArgs) Handles TimerRefresh.Tick
        RefreshInterfacesAsync()
    End Sub

    Private Sub btnInterfaceInfo_Click(sender As Object, e As EventArgs) Handles btnInterfaceInfo.Click
        Dim dlg As New AboutDialog()
        dlg.ShowDialog()
    End Sub

    Private Sub ToolStripButtonProperties_Click(sender As Object, e As EventArgs) Handles ToolStripButtonProperties.Click
        ' Opens a modeless dialog for the current network, which may be Nothing.
        Dim dlg As New ReadOnlyPropertyGridDialog(CurrentInterface)
        dlg.Show()
    End Sub
End Class
