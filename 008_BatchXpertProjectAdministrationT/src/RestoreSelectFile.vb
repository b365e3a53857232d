' Lets the user pick a project backup file on a restore wizard page. The chosen file is loaded
' into the shared Globals.RestoreProject, where the restore-configuration page that follows can
' read it. When the page is shown, the file box is pre-filled from any backup loaded earlier, and
' that file is loaded again. Each load sets the status label, the Next button and the metadata
' panel together.
Imports SeldaRio.BatchXpert.Backup

Public Class RestoreSelectFile
    Inherits ProjectBackupWizPageBase


    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Public Overrides ReadOnly Property NextPage() As WizzardPageBase
        Get
            ' A new restore-configuration page is created each time this property is read.
            Return New RestoreSelectConfig
        End Get
    End Property

    Friend Overrides Sub WizzardPageShown()
        MyBase.WizzardPageShown()

        Try
            If globals.RestoreProject IsNot Nothing Then
                FileNameSelectionTextBox.FileName = New System.IO.FileInfo(globals.RestoreProject.Filename)
            End If
            TryLoadBackupFile()
        Catch ex As Exception
            Log.Error(ex)
        End Try

    End Sub

    Private Sub TryLoadBackupFile()

        Try
            If FileNameSelectionTextBox.FileName.Exists Then

                ' If Load throws, the earlier RestoreProject stays in place and the catch below
                ' disables Next.
                Globals.RestoreProject = ProjectBackupFile.Load(FileNameSelectionTextBox.FileName)

                LabelStatus.Text = LocalizedTextFileOK.ToString()

                Me.NextButtonEnabled = True


                If globals.RestoreProject.FileVersion.FileVersion > New Version("1.1.0.0") Then
                    TextBoxDate.Text = Globals.RestoreProject.ProjectBackupMetadata.DateCreated.ToString()
                    TextBoxComment.Text = Globals.RestoreProject.ProjectBackupMetadata.Comment
                    PanelFileInfo.Visible = True
                Else
                    PanelFileInfo.Visible = False
                End If
            Else
                PanelFileInfo.Visible = False
                LabelStatus.Text = LocalizedTextFileNotExisting.ToString()
                Me.NextButtonEnabled = False
            End If

        Catch ex As Exception
            ' The exception message itself becomes the status text shown to the user.
            LabelStatus.Text = ex.Message
            Log.Error(ex)
            Me.NextButtonEnabled = False
            PanelFileInfo.Visible = False
        End Try
    End Sub

    Private Sub FileNameSelectionTextBox1_FileNameChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileNameSelectionTextBox.FileNameChanged
        Try
            TryLoadBackupFile()
        Catch ex As Exception
            Log.Error(ex)
            NextButtonEnabled = False
        End Try
    End Sub

    Private Sub ButtonMoreInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonMoreInfo.Click
        ' Opens a modal dialog for whatever backup is currently held in Globals.RestoreProject.
        Dim frm As New BackupFilePropertiesDialog(Globals.RestoreProject, True)
        frm.ShowDialog()
    End Sub
End Class
