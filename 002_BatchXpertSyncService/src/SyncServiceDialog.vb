''' <summary>
''' The form is a tray control panel for one SyncService instance. It starts the service on a
''' thread-pool thread when it loads, and on every TimerRefresh tick it rebuilds the status text,
''' button states, client and server lists and statistics boxes by polling the service. Start and
''' stop requests from the toolbar or the tray menu are also queued to the thread pool, so their
''' effect only appears on a later refresh. Server rejections raised by the service become tray
''' balloons, limited to one per host per hour through _RejectedServers. The window hides instead of
''' minimizing, and closing it closes the service.
''' </summary>
Public Class SyncServiceDialog

    Private SyncService As New SyncService
    ''' <summary>
    ''' Maps each host name to the time its last rejection balloon was shown. An entry is replaced
    ''' only when that host is rejected again after an hour, so there is one entry per distinct
    ''' rejected host.
    ''' </summary>
    Private _RejectedServers As New Dictionary(Of String, DateTime)

    Private Sub SyncServiceDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Start runs off the UI thread so the form finishes loading at once, and the first
        ' RefreshView can already report the startup state.
        System.Threading.ThreadPool.QueueUserWorkItem(AddressOf SyncService.Start)
        TimerRefresh.Start()
        RefreshView()
        AddHandler Microsoft.Win32.SystemEvents.SessionEnded, Sub(s As Object, a As Microsoft.Win32.SessionEndedEventArgs)
                                                                   Close()
                                                               End Sub
        ' Example: a host rejected at 10:00 gets a balloon. A repeat at 10:30 is ignored because
        ' less than an hour has passed. A repeat at 11:05 removes the old entry, records 11:05 and
        ' shows the balloon again.
        AddHandler SyncService.ServerRejected, Sub(s As Object, a As ServerRejectedEventArgs)
                                                   If _RejectedServers.ContainsKey(a.HostName) Then
                                                       If Now.Subtract(_RejectedServers(a.HostName)) < TimeSpan.FromHours(1) Then Exit Sub Else _RejectedServers.Remove(a.HostName)
                                                   End If
                                                   _RejectedServers.Add(a.HostName, Now)

                                                   ' Only these two reasons set the balloon text. Any
                                                   ' other reason still shows a balloon, carrying
                                                   ' whatever text and title the NotifyIcon last held.
                                                   Select Case a.RejectionReason
                                                       Case ServerRejectedEventArgs.EnumRejectionReason.SqlServerVersionMismatch
                                                           NotifyIcon.BalloonTipText = LtSqlVersionText.Text
                                                           NotifyIcon.BalloonTipTitle = LtSqlversionTitle.Text
                                                       Case ServerRejectedEventArgs.EnumRejectionReason.SystemTimeMismatch
                                                           NotifyIcon.BalloonTipText = LtSystemTimeText.Text
                                                           NotifyIcon.BalloonTipTitle = LtSystemTimeTitle.Text
                                                   End Select

                                                   ' The timeout is 60,000 ms.
                                                   NotifyIcon.ShowBalloonTip(CInt(TimeSpan.FromMinutes(1).TotalMilliseconds))
                                               End Sub
    End Sub

    ''' <summary>
    ''' The checks run in priority order, so StartingUp and ShuttingDown take precedence over
    ''' Running. Both buttons stay disabled during a transition, and Start is enabled only when none
    ''' of the three flags is set. The tray menu items then copy the toolbar state.
    ''' </summary>
    Private Sub RefreshView()

        If SyncService.StartingUp Then
            ToolStripLabelStatus.Text = LtStarting.Text
            ToolStripButtonStart.Enabled = False
            ToolStripButtonStop.Enabled = False
        ElseIf SyncService.ShuttingDown Then
            ToolStripLabelStatus.Text = LtShuttingDown.Text
            ToolStripButtonStart.Enabled = False
            ToolStripButtonStop.Enabled = False
        ElseIf SyncService.Running Then
            ToolStripLabelStatus.Text = LtRunning.Text
            ToolStripButtonStart.Enabled = False
            ToolStripButtonStop.Enabled = True
        Else
            ToolStripLabelStatus.Text = LtShutDown.Text
            ToolStripButtonStart.Enabled = True
            ToolStripButtonStop.Enabled = False
        End If

        StatusToolStripMenuItem.Text = ToolStripLabelStatus.Text
        StartToolStripMenuItem.Enabled = ToolStripButtonStart.Enabled
        StopToolStripMenuItem.Enabled = ToolStripButtonStop.Enabled
        RefreshClientList()
        RefreshServerList()
        RefreshStatistics()

    End Sub

    Private Sub RefreshClientList()
        ' Both lists are cleared and refilled on every tick, so any selection the user makes lasts
        ' at most one refresh interval.
        ListViewClients.Items.Clear()

        For Each client In SyncService.Clients
            ' An entry whose properties throw, such as a client whose ClientNodeInfo is Nothing,
            ' is skipped so that the remaining clients are still listed.
            Try
                ListViewClients.Items.Add(client.ClientNodeInfo.HostName).SubItems.Add(client.EndpointAddress)
            Catch ex As Exception
            End Try
        Next

    End Sub

    Private Sub RefreshServerList()
        ListViewServers.Items.Clear()

        For Each server In SyncService.Servers
            ' The same per-entry skip applies to servers whose NodeInfo or Settings cannot be
            ' read.
            Try
                ListViewServers.Items.Add(server.NodeInfo.HostName).SubItems.Add(server.Settings.EndpointAddress)
            Catch ex As Exception
            End Try

        Next

    End Sub

    ''' <summary>
    ''' RefreshView runs only here and once in Load, so the timer interval sets how stale the view
    ''' can be after a start, stop or sync.
    ''' </summary>
    Private Sub TimerRefresh_Tick(sender As Object, e As EventArgs) Handles TimerRefresh.Tick
        RefreshView()
    End Sub

    Private Sub RefreshStatistics()
        If SyncService.DatabaseSyncStatistics.LastSync.HasValue Then
            TextBoxLastSyncDate.Text = SyncService.DatabaseSyncStatistics.LastSync.Value.ToString
        Else : TextBoxLastSyncDate.Text = "" : End If

        If SyncService.DatabaseSyncStatistics.LastSyncMaster IsNot Nothing Then
            TextBoxLastSyncHost.Text = SyncService.DatabaseSyncStatistics.LastSyncMaster.HostName
        Else : TextBoxLastSyncHost.Text = "" : End If

        TextBoxLastSyncDB.Text = SyncService.DatabaseSyncStatistics.LastSyncDatabase
        TextBoxSyncCount.Text = CStr(SyncService.DatabaseSyncStatistics.SyncCount)

        ' Bytes are divided by 1024 twice and rounded to two decimals. For example, 5,505,024
        ' bytes gives 5.25 and shows as "5.25 MB", using the current culture's decimal separator.
        TextBoxSyncAmount.Text = (Math.Round(SyncService.DatabaseSyncStatistics.BytesReceived / 1024 / 1024, 2)).ToString + " MB"

        If SyncService.CurrentBatchConfigDate.HasValue Then
            TextBoxBCDate.Text = SyncService.CurrentBatchConfigDate.Value.ToString
        Else
            TextBoxBCDate.Text = ("")
        End If

        If SyncService.CurrentMaterialConfigDate.HasValue Then
            TextBoxMCDate.Text = SyncService.CurrentMaterialConfigDate.Value.ToString
        Else
            TextBoxMCDate.Text = ("")
        End If

        If SyncService.FileSyncStatistics.LastSync.HasValue Then
            TextBoxLastFSyncDate.Text = SyncService.FileSyncStatistics.LastSync.Value.ToString
        Else : TextBoxLastFSyncDate.Text = "" : End If

        If SyncService.FileSyncStatistics.LastSyncMaster IsNot Nothing Then
            TextBoxLastFSyncHost.Text = SyncService.FileSyncStatistics.LastSyncMaster.HostName
        Else : TextBoxLastFSyncHost.Text = "" : End If

        TextBoxLastFSyncFile.Text = SyncService.FileSyncStatistics.LastSyncDatabase
        TextBoxFSyncCount.Text = CStr(SyncService.FileSyncStatistics.SyncCount)
        TextBoxFSyncAmount.Text = (Math.Round(SyncService.FileSyncStatistics.BytesReceived / 1024 / 1024, 2)).ToString + " MB"

    End Sub

    Private Sub ButtonStart_Click(sender As Object, e As EventArgs) Handles ToolStripButtonStart.Click
        Try
            ' Queuing returns at once, so this Try only guards the queuing itself. Anything Start
            ' throws later on the pool thread does not reach this handler.
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf SyncService.Start)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ButtonStop_Click(sender As Object, e As EventArgs) Handles ToolStripButtonStop.Click
        Try
            ' Close runs on a pool thread, so the UI stays responsive while the service stops. The
            ' status changes on a following tick.
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf SyncService.Close)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ButtonDiscovery_Click(sender As Object, e As EventArgs) Handles ToolStripButtonDiscovery.Click
        Dim DiscoveryDialog As New ServerDiscoveryDialog
        DiscoveryDialog.Show()
    End Sub

    ''' <summary>
    ''' The tray icon is removed and the window hidden before the synchronous SyncService.Close, so
    ''' the application looks gone while the service stops. If Close throws, the process ends with
    ''' exit code -1.
    ''' </summary>
    Private Sub SyncServiceDialog_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Try
            NotifyIcon.Visible = False
            Me.Hide()
            SyncService.Close()
        Catch ex As Exception
            Environment.Exit(-1)
        End Try
    End Sub

    Private Sub ButtonDetail_Click(sender As Object, e As EventArgs) Handles ToolStripButtonDetails.Click
        ' The live SyncService instance is handed to the dialog, which is shown modally and
        ' disposed when it returns.
        Using PropertyGridDialog As New SeldaRio.Forms.PropertyGridDialog(SyncService)
            PropertyGridDialog.ShowDialog()
        End Using
    End Sub

    Private Sub ToolStripButtonLogMessages_Click(sender As Object, e As EventArgs) Handles ToolStripButtonLogMessages.Click
        ' Each click opens a new non-modal LogMessageDialog, so several can be open at once.
        Dim LogMessageDialog As New LogMessageDialog
        LogMessageDialog.Show()
    End Sub

    Private Sub SyncServiceDialog_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' The prompt appears only when the user closes the form while Running is true. Other close
        ' reasons, or a service that is starting, stopping or stopped, close without asking.
        If SyncService.Running AndAlso e.CloseReason = CloseReason.UserClosing Then
            If MsgBox(LtCloseWarning.Text, MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                e.Cancel = True
            End If
        End If
        ' Mono's Application.Exit (the "-shutdown" of a second start) raises FormClosing but no FormClosed.
        If e.CloseReason = CloseReason.ApplicationExitCall AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then SyncServiceDialog_FormClosed(sender, Nothing)
    End Sub

    Private Sub SyncServiceDialog_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The form is hidden as soon as it is first shown, so the application starts with only its
        ' tray icon visible.
        Me.Hide()
    End Sub

    Private Sub SyncServiceDialog_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' The state is reset to Normal before hiding, so a later Show from the tray brings back a
        ' normal window rather than a minimized one.
        If WindowState = FormWindowState.Minimized Then
            WindowState = FormWindowState.Normal
            Me.Hide()
        End If
    End Sub

    Private Sub DetailsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DetailsToolStripMenuItem.Click
        Me.Show()
        WindowState = FormWindowState.Normal
    End Sub

    Private Sub CloseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CloseToolStripMenuItem.Click
        ' This goes through FormClosing, so the running-service confirmation still applies.
        Me.Close()
    End Sub

    Private Sub StartToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StartToolStripMenuItem.Click
        ' The tray menu reuses the toolbar handlers, so both paths queue the same work and report
        ' errors the same way.
        ButtonStart_Click(sender, e)
    End Sub

    Private Sub StopToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StopToolStripMenuItem.Click
        ButtonStop_Click(sender, e)
    End Sub

    Private Sub NotifyIcon_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon.MouseDoubleClick
        ' Double-clicking the tray icon behaves exactly like the Details menu item.
        DetailsToolStripMenuItem_Click(sender, e)
    End Sub
    Private Sub LogMessagesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LogMessagesToolStripMenuItem.Click
        Dim LogMessageDialog As New LogMessageDialog
        LogMessageDialog.Show()
    End Sub

    Private Sub NotifyIcon_MouseUp(sender As Object, e As MouseEventArgs) Handles NotifyIcon.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Left clicks open the same tray menu as right clicks, by invoking NotifyIcon's
            ' non-public ShowContextMenu through reflection (Mono's NotifyIcon has none).
            Dim mi = GetType(NotifyIcon).GetMethod("ShowContextMenu", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' When the lookup finds no method, mi is Nothing and the null-conditional call skips
            ' Invoke, so the left click does nothing instead of throwing.
            mi?.Invoke(NotifyIcon, Nothing)
        End If
    End Sub

    Private Sub ToolStripButtonAbout_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAbout.Click
        ' The dialog is modal and is disposed by Using once it closes.
        Using AboutDialog As New SeldaRio.Forms.AboutDialog
            AboutDialog.ShowDialog()
        End Using
    End Sub

End Class
