Imports SeldaRio.BatchXpert.Environment

''' <summary>
''' The database backups: the files in the backup folder, and the DB Administration Tool that makes
''' and restores them.
''' </summary>
Public Class BackupApplet
    Inherits Core.ManagementAppletBase

    Private LabelBackupPath As New Label With {.Dock = DockStyle.Top, .Height = 24, .Padding = New Padding(4)}
    Private ListBoxBackups As New ListBox With {.Dock = DockStyle.Fill}
    Private WithEvents ButtonAdministrationTool As New Button With {.Text = "DB Administration Tool", .Dock = DockStyle.Bottom}

    Public Sub New()
        Me.Size = New Size(467, 250)
        ' Docked controls are laid out from the last added to the first, so the list, added first,
        ' fills the space the label and the button leave.
        Me.Controls.Add(ListBoxBackups)
        Me.Controls.Add(LabelBackupPath)
        Me.Controls.Add(ButtonAdministrationTool)
    End Sub

    Public Overrides Sub ToolActivate()
        MyBase.ToolActivate()
        ' Re-read on each activation; a missing folder leaves the list empty but the path is still
        ' shown.
        Dim BackupPath = BxInstallation.GetBatchXpertDataBaseBackupPath
        LabelBackupPath.Text = BackupPath
        ListBoxBackups.Items.Clear()
        If IO.Directory.Exists(BackupPath) Then
            ' Only the file names of the folder itself are listed, without subfolders.
            ListBoxBackups.Items.AddRange((From f In IO.Directory.GetFiles(BackupPath) Select IO.Path.GetFileName(f)).ToArray)
        End If
    End Sub

    Private Sub ButtonAdministrationTool_Click(sender As Object, e As EventArgs) Handles ButtonAdministrationTool.Click
        Try
            Process.Start(BxApplications.DatabaseAdministrationTool.ExeFilename)
        Catch ex As Exception
            ' A failed start, such as a missing executable, goes to the base class's Exception
            ' method instead of leaving the click handler.
            Exception(ex)
        End Try
    End Sub

End Class
