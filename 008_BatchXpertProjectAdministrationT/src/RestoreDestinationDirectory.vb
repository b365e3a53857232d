Imports SeldaRio.BatchXpert.Backup
Imports SeldaRio.BatchXpert.Backup.Core
Imports SeldaRio.Security
Imports SeldaRio.Forms

Public Class RestoreDestinationDirectory

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Friend Overrides Sub WizzardPageShown()
        MyBase.WizzardPageShown()

        NextButtonEnabled = True

    End Sub

    Protected Overrides Sub OnNextButtonClicked()
        Try
            ' The path is read here on the UI thread and passed as the worker argument, so DoWork
            ' never touches the text box.
            BackupWorker.RunWorkerAsync(FileNameSelectionTextBox.FileName.FullName)

            Dim dialog As New UI.ProjectBackupStatusDialog

            dialog.Show(RestoreProject)

            ' The wizard stays hidden during the restore; the completion handler shows it again.
            FindForm.Hide()
        Catch ex As Exception

            Log.Error(ex)

        End Try
    End Sub

    Private Sub BackupWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackupWorker.DoWork
        Try
            ' Errors are caught here, so RunWorkerCompleted always sees a normal finish.
            RestoreProject.RestoreToDirectory(CStr(e.Argument))

        Catch ex As Exception
            Log.Error(ex)

            ' The error is handed to the completion handler so the dialog opens on the UI thread.
            e.Result = ex
        End Try
    End Sub

    Private Sub BackupWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackupWorker.RunWorkerCompleted
        FindForm.Show()
        Dim ex = TryCast(e.Result, Exception)
        If ex IsNot Nothing Then
            Dim exceptionDialog = New ExceptionDialog(ex)
            exceptionDialog.ShowDialog()
        End If
        WizzardPageManager.GoToInitialPage()
    End Sub
End Class
