Imports System.Windows.Forms
Imports SeldaRio.BatchXpert.Backup
Imports SeldaRio.Localization
Imports System.ComponentModel

''' <summary>
''' Tool page that loads a backup file and restores selected elements to a folder or to their
''' original locations.
''' </summary>
Public Class RestoreBackupTool
    Inherits ProjectAdminToolBase

    Public Sub New()
        Me.InitializeComponent()
        ' Syncs the view and buttons with whatever Globals.RestoreProject already holds when
        ' the tool is created.
        RefreshView()
    End Sub


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ProjectBackup As ProjectBackupFile
        Get
            ' The backup lives in Globals.RestoreProject, so this tool keeps no copy of its
            ' own.
            Return Globals.RestoreProject
        End Get
        Set(ByVal value As ProjectBackupFile)
            DetatchProjectBackup(Globals.RestoreProject)
            Globals.RestoreProject = value
            AttachProjectBackup(Globals.RestoreProject)
        End Set
    End Property


    Private Sub DetatchProjectBackup(ByVal ProjectBackup As SeldaRio.BatchXpert.Backup.ProjectBackupFile)
        If Not ProjectBackup Is Nothing Then
            RefreshView()
        End If
    End Sub

    Private Sub AttachProjectBackup(ByVal ProjectBackup As SeldaRio.BatchXpert.Backup.ProjectBackupFile)
        If Not ProjectBackup Is Nothing Then

            RefreshView()
        End If
    End Sub

    ''' <summary>
    ''' Processes Errors
    ''' </summary>
    ''' <param name="ex">The ex.</param>
    Private Sub ErrorHandling(ByVal ex As Exception)
        Dim mydialog As New SeldaRio.Forms.ExceptionDialog(ex)
        mydialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Refreshes the view.
    ''' </summary>
    Private Sub RefreshView()
        Me.RefreshConfigView()
    End Sub

    ''' <summary>
    ''' Refreshes the config view.
    ''' </summary>
    Private Sub RefreshConfigView()
        Me.RestoreConfigView.ProjectBackup = ProjectBackup
        ' Both restore buttons are enabled only while a backup is loaded.
        Me.RibbonButtonRestoreToDir.Enabled = Not (ProjectBackup Is Nothing)
        Me.RibbonButtonRestoreToOrginal.Enabled = Not (ProjectBackup Is Nothing)
    End Sub

    ''' <summary>
    ''' Handles the Click event of the RibbonButtonOpen control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Private Sub RibbonButtonOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonOpen.Click
        Try
            If OpenFileDialogBackupFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' If the user cancels or Load throws, the assignment never runs and the
                ' current backup stays loaded.
                ProjectBackup = ProjectBackupFile.Load(OpenFileDialogBackupFile.FileName)
            End If
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub


    ''' <summary>
    ''' Written on the UI thread before a worker starts and read by that worker.
    ''' </summary>
    Private _BackupElementsSave As List(Of SeldaRio.BatchXpert.Backup.Core.BackupBase)
    Private _SelectedBackupElements As List(Of SeldaRio.BatchXpert.Backup.Core.BackupBase)

    ''' <summary>
    ''' Restores to dir worker_ do work.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.ComponentModel.DoWorkEventArgs" /> instance containing the event data.</param>
    Private Sub RestoreToDirWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles RestoreToDirWorker.DoWork
        Try
            ' Swaps in only the elements picked in the view so the restore covers just those,
            ' then puts the full list back so the view and later restores still see every
            ' element.
            _BackupElementsSave = ProjectBackup.BackupElements
            ProjectBackup.BackupElements = _SelectedBackupElements
            ProjectBackup.RestoreToDirectory(FolderBrowserDialog.SelectedPath)
        Finally
            ProjectBackup.BackupElements = _BackupElementsSave
        End Try

    End Sub

    ''' <summary>
    ''' Shows any error from a restore worker on the UI thread.
    ''' </summary>
    Private Sub RestoreWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles RestoreToDirWorker.RunWorkerCompleted, RestoreToOriginalWorker.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            ErrorHandling(e.Error)
        End If
    End Sub

    ''' <summary>
    ''' Restores to original worker_ do work.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.ComponentModel.DoWorkEventArgs" /> instance containing the event data.</param>
    Private Sub RestoreToOriginalWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles RestoreToOriginalWorker.DoWork
        Try
            ' Same swap as the directory restore: restore only the picked elements, then
            ' reinstate the full list.
            _BackupElementsSave = ProjectBackup.BackupElements
            ProjectBackup.BackupElements = _SelectedBackupElements
            ProjectBackup.RestoreToOriginalLocation(SeldaRio.BatchXpert.Backup.Core.BackupBase.RestoreAction.Restore)
        Finally
            ProjectBackup.BackupElements = _BackupElementsSave
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Click event of the RibbonButtonRestoreToDir control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Private Sub RibbonButtonRestoreToDir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonRestoreToDir.Click
        Try
            If FolderBrowserDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim dlg As New SeldaRio.BatchXpert.Backup.UI.ProjectBackupStatusDialog

                ' The selection is read here on the UI thread before the worker starts; the
                ' worker only reads this stored list.
                _SelectedBackupElements = Me.RestoreConfigView.GetSelectedBackupElements()
                Me.RestoreToDirWorker.RunWorkerAsync()
                ' The modal dialog opens after the worker has started, so it is shown while
                ' the restore runs and is handed the backup to display progress.
                dlg.showdialog(ProjectBackup)
            End If
        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Click event of the RibbonButtonRestoreToOrginal control.
    ''' </summary>
    ''' <param name="sender">The source of the event.</param>
    ''' <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
    Private Sub RibbonButtonRestoreToOrginal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonRestoreToOrginal.Click
        Try

            ' Restoring to original locations runs only in an elevated process; otherwise the
            ' user just gets a message and nothing is restored.
            If Not SeldaRio.Security.UAC.IsElevatedProcess Then
                MsgBox(LtAdministratorPrivs.ToString)
            Else
                ' Nothing is restored unless the user answers Yes.
                If MsgBox(LtRestoreToSystem.ToString, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim dlg As New SeldaRio.BatchXpert.Backup.UI.ProjectBackupStatusDialog
                    _SelectedBackupElements = Me.RestoreConfigView.GetSelectedBackupElements()
                    Me.RestoreToOriginalWorker.RunWorkerAsync()
                    dlg.showdialog(ProjectBackup)
                End If
            End If

        Catch ex As Exception
            ErrorHandling(ex)
        End Try
    End Sub


    Private Sub RibbonButtonInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonButtonInfo.Click
        Try
            Dim dlg As New BatchXpert_Project_Administration_Tool.BackupFilePropertiesDialog(ProjectBackup, True)
            dlg.ShowDialog()
        Catch ex As Exception
            ErrorHandling(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Exposes this tool's ribbon tab to the base class.
    ''' </summary>
    Public Overrides ReadOnly Property TabPage As RibbonTab
        Get
            Return RibbonTabBackup
        End Get
    End Property

End Class
