' Builds, loads, saves and runs project backup configurations from a ribbon tab. The current
' configuration lives in the shared Globals.BackupProject, which the ProjectBackup property wraps
' so that each assignment refreshes the config view and the button states. Creating a backup asks
' for a target file, starts BackupWorker to run MakeBackup in the background and shows a modal
' status dialog meanwhile. Exceptions from the click handlers and from the worker all end up in
' the same ExceptionDialog.
Imports System.ComponentModel
Imports SeldaRio.BatchXpert.Backup
Imports SeldaRio.BatchXpert.Backup.UI
Imports SeldaRio.Forms

Public Class CreateBackupTool
    Inherits ProjectAdminToolBase

    Public Overrides ReadOnly Property TabPage() As System.Windows.Forms.RibbonTab
        Get
            Return Me.RibbonTabBackup
        End Get
    End Property

    ''' <summary>
    ''' Hidden so the designer never writes this value into InitializeComponent, since it reads and
    ''' writes global state rather than a per-control setting.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ProjectBackup() As ProjectBackupFile
        Get
            Return Globals.BackupProject
        End Get
        Set(value As ProjectBackupFile)
            ' The old configuration is released while it is still the global one, and the new one
            ' is attached only after it is stored, so RefreshConfigView sees the new value.
            DetatchProjectBackup(Globals.BackupProject)
            Globals.BackupProject = value
            AttachProjectBackup(Globals.BackupProject)
        End Set
    End Property

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Mirrors any configuration already held in Globals, or disables Save and Create Backup
        ' when there is none.
        RefreshView()
    End Sub

    Private Sub DetatchProjectBackup(ByVal ProjectBackup As ProjectBackupFile)
        If ProjectBackup IsNot Nothing Then
            RefreshView()
        End If
    End Sub

    Private Sub AttachProjectBackup(ByVal ProjectBackup As ProjectBackupFile)
        If ProjectBackup IsNot Nothing Then
            RefreshView()
        End If
    End Sub

    ''' <summary>
    ''' Shows the error modally and disposes the dialog once it closes.
    ''' </summary>
    Private Sub ErrorHandling(ByVal ex As Exception)
        Using errorDialog As New ExceptionDialog(ex)
            errorDialog.ShowDialog()
        End Using
    End Sub

    Private Sub RefreshView()
        RefreshConfigView()
    End Sub

    Private Sub RefreshConfigView()
        BackupConfigView.ProjectBackup = Me.ProjectBackup
        ' Both buttons' handlers dereference ProjectBackup, so they stay enabled only while a
        ' configuration exists.
        Me.RibbonButtonSave.Enabled = Me.ProjectBackup IsNot Nothing
        Me.RibbonButtonCreateBackup.Enabled = Me.ProjectBackup IsNot Nothing
    End Sub

    Private Sub RibbonButtonCreateBackup_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonCreateBackup.Click
        Try
            ' Prefills the dialog with the current Filename; on cancel the Filename is left
            ' unchanged.
            SaveFileDialogBackupFile.FileName = ProjectBackup.Filename
            If SaveFileDialogBackupFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            ProjectBackup.Filename = SaveFileDialogBackupFile.FileName
            Using backupStatusDialog As New ProjectBackupStatusDialog()
                ' The worker starts before the modal dialog, so the backup runs while ShowDialog
                ' blocks the UI thread; the dialog gets the same backup object.
                BackupWorker.RunWorkerAsync()
                backupStatusDialog.showdialog(ProjectBackup)
            End Using
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub BackgroundWorkerBackup_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackupWorker.DoWork
        ' Runs on the worker thread. Exceptions reach the worker's completion result.
        ProjectBackup.MakeBackup()
    End Sub

    ''' <summary>
    ''' Exceptions thrown in DoWork don't reach the click handler's Catch; they arrive here through
    ''' e.Error.
    ''' </summary>
    Private Sub BackgroundWorkerBackup_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackupWorker.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            ErrorHandling(e.Error)
        End If
    End Sub

    Private Sub RibbonButtonNewEmptyConfig_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonNewEmptyConfig.Click
        Try
            ' Assigning through the property rather than to Globals directly triggers the view
            ' refresh and the button state update.
            ProjectBackup = New ProjectBackupFile()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub RibbonButtonNewFullSystemConfig_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonNewFullSystemConfig.Click
        Try
            ' Same as an empty config, but a preset template type is used instead.
            ProjectBackup = New Templates.FullBatchXpertSystemBackup()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub RibbonButtonNewDatabaseConfig_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonNewDatabaseConfig.Click
        Try
            ProjectBackup = New Templates.DatabaseSystemBackup()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub RibbonButtonNewVisuConfig_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonNewVisuConfig.Click
        Try
            ProjectBackup = New Templates.SystemVisuBackup()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub RibbonButtonOpen_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonOpen.Click
        Try
            If OpenFileDialog.ShowDialog <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            ProjectBackup = ProjectBackupFile.LoadXmlConfig(OpenFileDialog.FileName)
            ' The loaded configuration is already stored and shown at this point; its FileVersion
            ' is then replaced by a new ProjectBackupVersion instead of the one that came from the
            ' file.
            ProjectBackup.FileVersion = New ProjectBackupVersion()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub RibbonButtonSave_Click(sender As System.Object, e As System.EventArgs) Handles RibbonButtonSave.Click
        Try
            If SaveFileDialogManifestFile.ShowDialog() <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            ' Writes only the configuration XML, using a dialog separate from the backup-file
            ' dialog.
            ProjectBackup.SaveXmlConfig(SaveFileDialogManifestFile.FileName)
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    Private Sub RibbonButtonProperties_Click(sender As Object, e As EventArgs) Handles RibbonButtonProperties.Click
        Try
            ' The dialog works on the current shared configuration object, and Using disposes it
            ' afterwards.
            Using propDialog As BackupFilePropertiesDialog = New BackupFilePropertiesDialog(ProjectBackup)
                propDialog.ShowDialog()
            End Using
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

End Class
