''' <summary>
''' Settings page for the two cleanup tasks. On activation and after saving, a BackgroundWorker
''' calls RefreshTasks off the UI thread. RefreshStatusView then moves to the UI thread with
''' BeginInvoke and shows the installed state and ages. Saving copies the checkboxes and day counts
''' into the service and reinstalls the tasks. The save button stays disabled while a refresh runs,
''' and afterwards it is enabled only in an elevated process.
''' </summary>
Public Class BdeSettings
  Inherits BatchXpert_Management_Console.Core.ManagementAppletBase


  Private CleanupService As New BdeCleanupService

  Public Sub New()
    ' This call is required by the Windows Form Designer.
    InitializeComponent()
  End Sub
  Private Sub HandleError(ex As Exception)
    MsgBox(ex.Message)
  End Sub
  Public Overrides Sub ToolActivate()
    MyBase.ToolActivate()
    EnableButtons()
    BeginRefreshTasks()
  End Sub

  Private Sub ButtonShowScheduledTasks_Click(sender As System.Object, e As System.EventArgs) Handles ButtonShowScheduledTasks.Click
    Try
      CleanupService.ShowDetailForTasks()
    Catch ex As Exception
      HandleError(ex)
    End Try
  End Sub

  Private Sub ButtonSave_Click(sender As System.Object, e As System.EventArgs) Handles ButtonSave.Click
    Try
      CleanupService.ActivateBatchCleanupTask = CheckBoxDeleteBatch.Checked
      CleanupService.ActivateManOpCleanupTask = CheckBoxDeleteManOp.Checked

      ' Day counts become TimeSpans here; InstallTasks writes them back into the tool argument as
      ' days.
      CleanupService.BatchMaxAge = TimeSpan.FromDays(NumericUpDownBatchAge.Value)
      CleanupService.ManOpMaxAge = TimeSpan.FromDays(NumericUpDownManOpAge.Value)
      CleanupService.InstallTasks()
      BeginRefreshTasks()
    Catch ex As Exception
      HandleError(ex)
    End Try
  End Sub

  Private Sub BeginRefreshTasks()
    ' A refresh already running is left to finish, since calling RunWorkerAsync on a busy worker
    ' throws.
    If BackgroundWorker.IsBusy Then
      Exit Sub
    End If
    ButtonSave.Enabled = False
    BackgroundWorker.RunWorkerAsync()
  End Sub
  Private Sub EnableButtons()
    ' Reached from the worker's Finally block, so it moves to the UI thread with a synchronous
    ' Invoke before touching controls.
    If InvokeRequired Then
      Invoke(New MethodInvoker(AddressOf EnableButtons))
      Exit Sub
    End If
    ButtonSave.Enabled = SeldaRio.Security.UAC.IsElevatedProcess
    GroupBoxStartup.Enabled = SeldaRio.Security.UAC.IsElevatedProcess
  End Sub
  Private Sub EndRefreshTasks()
    RefreshStatusView()
  End Sub
  Private Sub RefreshStatusView()
    If InvokeRequired Then
      BeginInvoke(New MethodInvoker(AddressOf RefreshStatusView))
      Exit Sub
    End If
    Try
      CheckBoxDeleteBatch.Checked = CleanupService.isBatchCleanupTaskInstalled
      NumericUpDownBatchAge.Value = CleanupService.BatchMaxAge.TotalDays
      CheckBoxDeleteManOp.Checked = CleanupService.isManOpCleanupTaskInstalled
      NumericUpDownManOpAge.Value = CleanupService.ManOpMaxAge.TotalDays
    Catch ex As Exception
      HandleError(ex)
    End Try
  End Sub

  Private Sub BackgroundWorker_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
    Try
      CleanupService.RefreshTasks()
      EndRefreshTasks()
    Catch ex As Exception
      HandleError(ex)
    Finally
      EnableButtons()
    End Try
  End Sub

End Class
