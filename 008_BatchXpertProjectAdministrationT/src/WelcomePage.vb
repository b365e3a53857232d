' Starting page of the wizard, offering backup, restore to the machine or restore to a directory.
' Each button moves on to a newly built page. Both restore buttons first record the chosen mode in
' Globals.RestoreType.
Imports SeldaRio.Forms
Imports SeldaRio.Security

Public Class WelcomePage

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Me.LabelAdminPrivs.Visible = Not UAC.IsElevatedProcess
    End Sub

    Private Sub ButtonBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonBackup.Click
        Me.WizzardPageManager.GoToNextPage(New BackupSelectBackupType)
    End Sub

    Private Sub ButtonRestore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonRestore.Click
        Try
            ' Only restoring to the machine asks for elevation, and restoring to a directory skips
            ' this step. A failure here or during navigation is logged rather than shown.
            If Not UAC.IsElevatedProcess Then
                UAC.ElevateCurrentProcess()
            End If

            Globals.RestoreType = Globals.EnumRestoreType.ToMachine
            Me.WizzardPageManager.GoToNextPage(New RestoreSelectFile)

        Catch ex As Exception
            Log.Error(ex)
        End Try
    End Sub

    Private Sub ButtonRestoreToDir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonRestoreToDir.Click
        Globals.RestoreType = Globals.EnumRestoreType.ToDirectory
        Me.WizzardPageManager.GoToNextPage(New RestoreSelectFile)
    End Sub
End Class
