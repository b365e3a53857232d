' Restores the selected backup into a directory the user chooses, rather than the original
' location. The path is read on the UI thread and passed as the worker argument, so DoWork does
' not touch the text box. While the worker runs, a status dialog for RestoreProject is shown and
' the wizard form is hidden. Afterwards the form reappears, any error is shown in a dialog, and
' the wizard returns to its first page.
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
            BackupWorker.RunWorkerAsync(FileNameSelectionTextBox.FileName.FullName)

            Dim dialog As New UI.ProjectBackupStatusDialog

            dialog.Show(RestoreProject)

            FindForm.Hide()
        Catch ex As Exception

            Log.Error(ex)

        End Try
    End Sub

    Private Sub BackupWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackupWorker.DoWork
        Try
            RestoreProject.RestoreToDirectory(CStr(e.Argument))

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
        WizzardPageManager.GoToInitialPage()
    End Sub
End Class
