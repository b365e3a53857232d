' Wizard page that chooses the target file and comment for Globals.BackupProject, then runs its
' backup. Next asks before overwriting an existing file, stores the path, starts MakeBackup on a
' BackgroundWorker, shows a status dialog and hides the form. On completion the form reappears and
' either shows the error or returns the wizard to its initial page.
Imports SeldaRio.BatchXpert.Backup
Imports SeldaRio.BatchXpert.Backup.UI

Public Class BackupSelectFile


    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Friend Overrides Sub WizzardPageShown()
        MyBase.WizzardPageShown()
        Me.NextButtonEnabled = True
        ' Pre-fills the selector with the project's current Filename.
        Me.FileNameSelectionTextBox.FileName = New IO.FileInfo(Globals.BackupProject.Filename)
    End Sub

    Protected Overrides Sub OnNextButtonClicked()
        ' The overwrite prompt appears only when the file exists; answering No leaves the page as
        ' it was.
        If Not Me.FileNameSelectionTextBox.FileName.Exists OrElse MsgBox(Me.LtFileExists.ToString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Globals.BackupProject.Filename = Me.FileNameSelectionTextBox.FileName.FullName

            ' Filename is stored before the worker starts, so MakeBackup uses the chosen path.
            Me.BackupWorker.RunWorkerAsync()

            Dim status As New ProjectBackupStatusDialog
            status.Show(Globals.BackupProject)

            Me.FindForm.Hide()
        End If
    End Sub

    Private Sub BackupWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackupWorker.DoWork
        Try
            Globals.BackupProject.MakeBackup()
        Catch ex As Exception
            Log.Error(ex)
            ' Rethrown after logging so the exception reaches RunWorkerCompleted as e.Error.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Runs after success or failure alike; a failure arrives in e.Error.
    ''' </summary>
    Private Sub BackupWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackupWorker.RunWorkerCompleted
        Me.FindForm.Show()
        If e.Error IsNot Nothing Then
            Dim errorBox As New SeldaRio.Forms.ExceptionDialog(e.Error)
            errorBox.ShowDialog(Me.FindForm)
            Return
        End If
        Me.WizzardPageManager.GoToInitialPage()
    End Sub

    Private Sub BackupSelectFile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Binds the text box to the metadata Comment, so the typed comment is saved with the
        ' backup.
        Dim binding As New Binding("Text", Globals.BackupProject.ProjectBackupMetadata, "Comment")
        TextBoxComment.DataBindings.Add(binding)
    End Sub
End Class
