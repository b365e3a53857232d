' Lets the user choose what kind of backup to make. Three of the buttons each assign a new
' template object to the shared BackupProject, and the fourth loads a configuration from an XML
' file picked in a file dialog. Each choice then moves the wizard to a new BackupSelectFile page,
' which relies on BackupProject having been set here first. If building the template or loading
' the file throws, the exception is shown in an ExceptionDialog and the wizard stays on this page.
Imports SeldaRio.Forms
Imports SeldaRio.BatchXpert.Backup

Public Class BackupSelectBackupType

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Private Sub ButtonBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBackup.Click
        Try
            BackupProject = New Templates.FullBatchXpertSystemBackup()

            WizzardPageManager.GoToNextPage(New BackupSelectFile)
        Catch ex As Exception
            Dim exceptionDialog = New ExceptionDialog(ex)
            exceptionDialog.ShowDialog()
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            BackupProject = New Templates.SystemVisuBackup()

            WizzardPageManager.GoToNextPage(New BackupSelectFile)
        Catch ex As Exception
            Dim exceptionDialog = New ExceptionDialog(ex)
            exceptionDialog.ShowDialog()
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            BackupProject = New Templates.DatabaseSystemBackup()

            WizzardPageManager.GoToNextPage(New BackupSelectFile)
        Catch ex As Exception
            Dim exceptionDialog = New ExceptionDialog(ex)
            exceptionDialog.ShowDialog()
        End Try
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            ' Cancelling the file dialog leaves BackupProject unchanged and the wizard on this
            ' page.
            If OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                BackupProject = ProjectBackupFile.LoadXmlConfig(OpenFileDialog.FileName)

                WizzardPageManager.GoToNextPage(New BackupSelectFile)
            End If

        Catch ex As Exception

            Dim exceptionDialog = New ExceptionDialog(ex)
            exceptionDialog.ShowDialog()
        End Try
    End Sub
End Class
