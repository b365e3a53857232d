' Confirms a restore that replaces the existing data at the backup's original location. Next is
' enabled only when the process is elevated. Clicking Next starts the restore on a background
' worker, shows a status dialog for RestoreProject and hides the wizard form. When the worker
' ends, the form is shown again, any error is reported, and the wizard returns to its first page.
Imports SeldaRio.BatchXpert.Backup
Imports SeldaRio.BatchXpert.Backup.Core
Imports SeldaRio.Security
Imports SeldaRio.Forms

Public Class RestoreConfirmation

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Friend Overrides Sub WizzardPageShown()
        MyBase.WizzardPageShown()

        ' Without elevation the restore cannot be started from here, so the elevation button is
        ' offered instead.
        NextButtonEnabled = UAC.IsElevatedProcess

        PrivilegeElevationButton1.Visible = Not UAC.IsElevatedProcess
    End Sub

    Protected Overrides Sub OnNextButtonClicked()

        BackupWorker.RunWorkerAsync()

        Dim dialog As New UI.ProjectBackupStatusDialog

        dialog.Show(RestoreProject)

        FindForm.Hide()
    End Sub

    Private Sub BackupWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackupWorker.DoWork
        Try
            RestoreProject.RestoreToOriginalLocation(BackupBase.RestoreAction.ReplaceExisting)
        Catch ex As Exception
            Log.Error(ex)

            ' Passed on to RunWorkerCompleted so the dialog is shown on the UI thread.
            Throw
        End Try
    End Sub

    Private Sub BackupWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackupWorker.RunWorkerCompleted

        FindForm.Show()

        If e.Error IsNot Nothing Then
            Dim exceptionDialog = New ExceptionDialog(e.Error)
            exceptionDialog.ShowDialog()
        End If

        ' Reloads RestoreProject from its file, whether the restore succeeded or failed, so the
        ' object used by this run is replaced.
        RestoreProject = ProjectBackupFile.Load(Globals.RestoreProject.Filename)

        WizzardPageManager.GoToInitialPage()
    End Sub
End Class
