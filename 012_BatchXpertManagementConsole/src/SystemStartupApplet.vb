''' <summary>
''' Turns the automatic-startup tasks on or off through the startup service and edits their startup
''' delay. Activating the applet and saving both start a background refresh. The worker reloads the
''' tasks off the UI thread, queues the checkbox and delay update back to the UI thread, then
''' re-enables Save. Save stays disabled while a refresh runs.
''' </summary>
Public Class SystemStartupApplet
    Inherits BatchXpert_Management_Console.Core.ManagementAppletBase

    Private SystemStartupService As New BatchXpertStartupService

    Private Sub HandleError(ByVal ex As Exception)
        MsgBox(ex.Message)
    End Sub

    Public Overrides Sub ToolActivate()
        MyBase.ToolActivate()
        BeginRefreshTasks()
    End Sub
    Private Sub ButtonShowScheduledTasks_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShowScheduledTasks.Click
        Try
            SystemStartupService.ShowDetailForTasks()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub ButtonSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSave.Click
        Try
            If CheckBoxAutomaticStartup.Checked Then
                SystemStartupService.InstallTasks()
            Else
                SystemStartupService.UninstallTasks()
            End If
            ' Reloads after installing or uninstalling so the checkbox shows the task state as
            ' read back, not as requested.
            BeginRefreshTasks()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub BeginRefreshTasks()
        ' A request made while a refresh is running is dropped rather than queued.
        If BackgroundWorker.IsBusy Then Exit Sub
        ButtonSave.Enabled = False
        BackgroundWorker.RunWorkerAsync()
    End Sub

    Private Sub EnableButtons()
        If InvokeRequired Then
            Invoke(New MethodInvoker(AddressOf EnableButtons))
            Exit Sub
        End If
        ButtonSave.Enabled = True

    End Sub

    Private Sub EndRefreshTasks()
        RefreshStatusView()
    End Sub

    Private Sub RefreshStatusView()
        If InvokeRequired Then
            ' BeginInvoke lets the worker go on to its Finally without waiting for the UI update.
            BeginInvoke(New MethodInvoker(AddressOf RefreshStatusView))
            Exit Sub
        End If
        Try
            CheckBoxAutomaticStartup.Checked = SystemStartupService.isSystemStartupTaskInstalled
            ' Setting Value raises ValueChanged, which writes the delay back into the service. A
            ' value outside the control's range throws and is reported by HandleError.
            NumericUpDownStartupDely.Value = SystemStartupService.StartupDelay.TotalSeconds
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub
    Private Sub BackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
        Try
            Try
                SystemStartupService.RefreshTasks()
                EndRefreshTasks()
            Catch ex As Exception
                HandleError(ex)
            End Try
        Finally
            ' Finally re-enables Save even when the refresh fails.
            EnableButtons()
        End Try
    End Sub

    Private Sub NumericUpDownStartupDely_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDownStartupDely.ValueChanged
        SystemStartupService.StartupDelay = TimeSpan.FromSeconds(NumericUpDownStartupDely.Value)
    End Sub
End Class
