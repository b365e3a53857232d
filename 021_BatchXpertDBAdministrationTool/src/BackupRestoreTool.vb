' Provides a form that backs up and restores the BDE, Batch Config and Material Config databases.
' Each can be handled alone through a SQL .bak file, or all of them together through the external
' project administration tool and a .bxbak file. Each ribbon click handler runs on the UI thread:
' it picks a file, asks for confirmation, and then queues a Do method on the thread pool. The Do
' method marshals a Begin call that shows the shared wait dialog, does the work, and marshals an
' End call that closes the dialog and logs the result or exception. The file dialogs are the
' shared state: worker threads read the file name that the click handler left in them.
Imports System.IO
Imports SeldaRio
Imports SeldaRio.BatchXpert.Environment
Imports SeldaRio.Localization
Imports SeldaRio.Logging
Imports SeldaRio.Ribbon
Imports SeldaRio.SQL
Imports SeldaRio.Utils

Public Class BackupRestoreTool

#Region "Members"
    ''' <summary>
    ''' One instance serves every backup and restore. A Begin method shows it modally and the
    ''' matching End method closes it. While it is open the form behind it takes no clicks, so
    ''' operations run one after another.
    ''' </summary>
    Private _WaitDialog As New PleaseWaitDialog
    ''' <summary>
    ''' Each entry written through this logger carries the given category name. Each Do method logs
    ''' its source or target file here before it starts.
    ''' </summary>
    Private Log As New Logger("Backup/Restore Database")

#End Region

#Region "Properties"

    ''' <summary>
    ''' Hands out the designer-built tab. InitalizeRibbon removes it from Ribbon1 before disposing
    ''' that control, so the tab is still usable after construction.
    ''' </summary>
    Friend Overrides ReadOnly Property RibbonToolTab() As System.Windows.Forms.RibbonTab
        Get
            Return RibbonTab
        End Get
    End Property

#End Region

    ''' <summary>
    ''' At runtime the designer's Ribbon1 control is taken off the form and disposed, and only its
    ''' tabs are kept. Clearing Tabs first takes them out of the ribbon's collection, so they are
    ''' not disposed with it. Once Ribbon1 is Nothing, a repeated call exits at once; in the
    ''' designer the ribbon stays for editing.
    ''' </summary>
    Private Sub InitalizeRibbon()
        If DesignMode Then Exit Sub
        If Ribbon1 Is Nothing OrElse Ribbon1.Disposing Then Exit Sub

        Ribbon1.Tabs.Clear()
        Me.Controls.Remove(Ribbon1)
        Ribbon1.Dispose()
        Ribbon1 = Nothing

    End Sub

#Region "Init"
    Public Sub New()
        InitializeComponent()
        ' Must come after InitializeComponent, because Ribbon1 exists only once the designer code
        ' has run.
        InitalizeRibbon()

        ' The restore panel is shown only with elevated SQL rights; otherwise the admin-needed
        ' panel and the info label take its place. This is decided once, at construction.
        If IsElevatedSQLPriviledgeLevel() Then
            RibbonPanelRestoreAdminNeeded.Visible = False
            RibbonPanelRestore.Visible = True
            LabelInfoAdminPrivs.Visible = False
        Else
            RibbonPanelRestoreAdminNeeded.Visible = True
            RibbonPanelRestore.Visible = False
            LabelInfoAdminPrivs.Visible = True
        End If

        ' Both dialog pairs start in the installation's backup folder. SaveFileDialog and
        ' OpenFileDialog serve single-database .bak files, and the BxBak pair serves the
        ' all-database file.
        Dim BackupPath As String = SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertDataBaseBackupPath
        SaveFileDialog.InitialDirectory = BackupPath
        OpenFileDialog.InitialDirectory = BackupPath

        SaveFileDialogBxBak.InitialDirectory = BackupPath
        OpenFileDialogBxBak.InitialDirectory = BackupPath

    End Sub

    ''' <summary>
    ''' Replaces each character that is not allowed in a file name with an underscore and returns
    ''' the result; an empty string comes back empty. Callers pass only the date and extension,
    ''' never the folder, because the folder's separators would be replaced too. A short date
    ''' written with slashes therefore becomes one file name with underscores, not a nested path.
    ''' </summary>
    Private Function SanitizeFileName(ByVal fileName As String) As String
        ' GetInvalidFileNameChars yields Chars, and each is converted to a one-character String
        ' for Replace.
        For Each invalidChar As String In IO.Path.GetInvalidFileNameChars
            fileName = fileName.Replace(invalidChar, "_")
        Next

        Return fileName
    End Function

#End Region

#Region "Backup"

#Region "Create backup"
    ''' <summary>
    ''' Runs on a thread-pool thread. It starts the external tool with backup arguments for the
    ''' chosen .bxbak file and blocks until the tool exits. A nonzero exit code becomes an
    ''' exception, so it takes the same error path as any other failure.
    ''' </summary>
    Private Sub DoBackupAll()
        Try
            Log.Info(String.Format("Backuping all databases to {0}", SaveFileDialogBxBak.FileName))

            ' Posted with BeginInvoke, so this call returns before the dialog appears and the
            ' worker continues while the UI thread shows it.
            BeginBackupAll()

            Dim ProjectAdministrationToolStartCommand = SeldaRio.BatchXpert.Environment.BxApplications.ProjectAdministrationTool.ExeFilename
            Dim ProjectAdministrationToolArguments = SeldaRio.BatchXpert.Environment.BxApplications.ProjectAdministrationTool.ConstructBackupArguments(SaveFileDialogBxBak.FileName, "db", False, False)
            Using ProjectAdministrationProcess = System.Diagnostics.Process.Start(ProjectAdministrationToolStartCommand, ProjectAdministrationToolArguments)

                ' WaitForExit blocks only this pool thread. The UI keeps processing messages
                ' through the modal wait dialog's loop.
                ProjectAdministrationProcess.WaitForExit()

                If ProjectAdministrationProcess.ExitCode <> 0 Then Throw New System.Exception("There was an Error during the backup Operation. Please see log file")
            End Using

            EndBackupWithSuccess(BackupSuccessfullMessage.ToString("All"))
        Catch ex As Exception
            LogMessage(ex)
            EndBackupWithError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Backs up the BDE database to the .bak file chosen in SaveFileDialog through SQLTools and the
    ''' BDE connection string. It follows the same Begin, work, End sequence as DoBackupAll.
    ''' </summary>
    Private Sub DoBDEBackup()
        Try
            Log.Info(String.Format("Backuping BDE to {0}", SaveFileDialog.FileName))

            BeginBDEBackup()

            SQLTools.BackupDatabaseToFile(SQLBDEConnection.ConnectionString, SaveFileDialog.FileName)

            EndBackupWithSuccess(BackupSuccessfullMessage.ToString("BDE"))
        Catch ex As Exception
            LogMessage(ex)
            EndBackupWithError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence as DoBDEBackup, against the Batch Config connection.
    ''' </summary>
    Private Sub DoBatchConfigBackup()
        Try
            Log.Info(String.Format("Backuping BatchConfig to {0}", SaveFileDialog.FileName))

            BeginBatchConfigBackup()

            SQLTools.BackupDatabaseToFile(SQLBatchConfigConnection.ConnectionString, SaveFileDialog.FileName)

            EndBackupWithSuccess(BackupSuccessfullMessage.ToString("Batch Config"))
        Catch ex As Exception
            LogMessage(ex)
            EndBackupWithError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence as DoBDEBackup, against the Material Config connection.
    ''' </summary>
    Private Sub DoMaterialConfigBackup()
        Try
            Log.Info(String.Format("Backuping Material Config to {0}", SaveFileDialog.FileName))

            BeginMaterialConfigBackup()

            SQLTools.BackupDatabaseToFile(SQLMaterialConfigConnection.ConnectionString, SaveFileDialog.FileName)

            EndBackupWithSuccess(BackupSuccessfullMessage.ToString("Material Config"))
        Catch ex As Exception
            LogMessage(ex)
            EndBackupWithError(ex)
        End Try
    End Sub
#End Region

#Region "UI updates"

#Region "Backupall"
    ''' <summary>
    ''' Re-posts itself to the UI thread when called from the worker. ShowDialog then runs a nested
    ''' message loop, and that loop services the later Invoke from EndBackupWithSuccess or
    ''' EndBackupWithError, whose Close ends the dialog. Both calls are posted in order from the
    ''' same worker, so the show runs before the close.
    ''' </summary>
    Private Sub BeginBackupAll()
        If Me.InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf BeginBackupAll))
            Exit Sub
        End If

        _WaitDialog.ShowDialog(BackupingMessage.ToString("All", SaveFileDialogBxBak.FileName))
    End Sub

#End Region

#Region "BDE"

    Private Sub BeginBDEBackup()
        If Me.InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf BeginBDEBackup))
            Exit Sub
        End If

        _WaitDialog.ShowDialog(BackupingMessage.ToString("BDE", SaveFileDialog.FileName))
    End Sub

#End Region

#Region "BatchConfig"
    Private Sub BeginBatchConfigBackup()
        If Me.InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf BeginBatchConfigBackup))
            Exit Sub
        End If

        _WaitDialog.ShowDialog(BackupingMessage.ToString("BatchConfig", SaveFileDialog.FileName))
    End Sub

#End Region

#Region "Material Config"
    Private Sub BeginMaterialConfigBackup()
        If Me.InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf BeginMaterialConfigBackup))
            Exit Sub
        End If

        _WaitDialog.ShowDialog(BackupingMessage.ToString("Material Config", SaveFileDialog.FileName))
    End Sub

#End Region

#End Region

#Region "Error handling"
    ''' <summary>
    ''' MethodInvoker takes no arguments, so these delegates carry the exception or the message text
    ''' across Invoke.
    ''' </summary>
    Private Delegate Sub SingleException(ByVal ex As Exception)
    ''' <summary>
    ''' Uses Invoke rather than BeginInvoke, so the worker waits until the dialog is closed and the
    ''' error is logged before its Do method returns.
    ''' </summary>
    Private Sub EndBackupWithError(ByVal ex As Exception)
        If Me.InvokeRequired Then
            Invoke(New SingleException(AddressOf EndBackupWithError), ex)
            Exit Sub
        End If

        _WaitDialog.Close()
        LogMessage(ex)
    End Sub
    Private Delegate Sub SingleText(ByVal Text As String)
    ''' <summary>
    ''' Closes the wait dialog and logs the localized success text as an info entry, on the UI
    ''' thread.
    ''' </summary>
    Private Sub EndBackupWithSuccess(ByVal text As String)
        If Me.InvokeRequired Then
            Invoke(New SingleText(AddressOf EndBackupWithSuccess), text)
            Exit Sub
        End If

        _WaitDialog.Close()
        LogMessage(SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Info, text)
    End Sub
#End Region

#Region "Backupall"
    Private Sub RibbonButtonBackupAll_Click(sender As Object, e As EventArgs) Handles RibbonButtonBackupAll.Click
        Try
            Dim destinationPath As String = SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertDataBaseBackupPath
            ' Proposes the name 'Database ' plus the sanitized short date plus '.bxbak' in the
            ' backup folder. The folder is joined by plain concatenation, so the file lands inside
            ' it only when the returned path ends with a separator.
            SaveFileDialogBxBak.FileName = destinationPath & "Database " & SanitizeFileName(Now.ToString("d") & ".bxbak")

            ' Cancel leaves nothing queued. On OK the chosen name stays in SaveFileDialogBxBak for
            ' DoBackupAll to read.
            If SaveFileDialogBxBak.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            ' The work runs on a pool thread, so this handler returns and the UI thread is free to
            ' show the wait dialog.
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf DoBackupAll)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

#End Region

#Region "BDE"

    Private Sub RibbonButtonBackupBDE_Click(sender As Object, e As EventArgs) Handles RibbonButtonBackupBDE.Click
        Try
            Dim destinationPath As String = SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertDataBaseBackupPath
            ' The 'BDE ' prefix is the text the Batch Config and Material restore handlers look
            ' for when they warn about a wrong file.
            SaveFileDialog.FileName = destinationPath & "BDE " & SanitizeFileName(Now.ToString("d") & ".bak")

            If SaveFileDialog.ShowDialog <> DialogResult.OK Then Exit Sub

            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf DoBDEBackup)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

#End Region

#Region "BatchConfig"

    Private Sub RibbonButtonBackupBatchConfig_Click(sender As Object, e As EventArgs) Handles RibbonButtonBackupBC.Click
        Try
            Dim destinationPath As String = SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertDataBaseBackupPath
            ' The 'BatchConfig ' prefix is the spelling the BDE and Material restore handlers test
            ' for.
            SaveFileDialog.FileName = destinationPath & "BatchConfig " & SanitizeFileName(Now.ToString("d") & ".bak")

            If SaveFileDialog.ShowDialog <> DialogResult.OK Then Exit Sub

            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf DoBatchConfigBackup)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

#End Region

#Region "Material Config"

    Private Sub RibbonButtonBackupMaterial_Click(sender As Object, e As EventArgs) Handles RibbonButtonBackupMaterial.Click
        Try
            Dim destinationPath As String = SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertDataBaseBackupPath
            ' The 'Material ' prefix is the text the BDE and Batch Config restore handlers test
            ' for.
            SaveFileDialog.FileName = destinationPath & "Material " & SanitizeFileName(Now.ToString("d") & ".bak")

            If SaveFileDialog.ShowDialog <> DialogResult.OK Then Exit Sub

            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf DoMaterialConfigBackup)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub


#End Region

#End Region

#Region "Restore"

#Region "Restore Databases"
    ''' <summary>
    ''' Restores every database from the chosen .bxbak file by running the external tool with
    ''' restore arguments and waiting for it. A nonzero exit code becomes an exception. Unlike the
    ''' single-database restores, this path runs no file-name, existence or in-use checks.
    ''' </summary>
    Private Sub DoRestoreAll()
        Try
            Log.Info(String.Format("Restoring All Databases from {0}", OpenFileDialogBxBak.FileName))

            BeginRestoreAll()

            Dim ProjectAdministrationToolStartCommand = SeldaRio.BatchXpert.Environment.BxApplications.ProjectAdministrationTool.ExeFilename
            Dim ProjectAdministrationToolArguments = SeldaRio.BatchXpert.Environment.BxApplications.ProjectAdministrationTool.ConstructRestorToMachineArguments(OpenFileDialogBxBak.FileName, "database.sql", False)
            Using ProjectAdministrationProcess = System.Diagnostics.Process.Start(ProjectAdministrationToolStartCommand, ProjectAdministrationToolArguments)

                ProjectAdministrationProcess.WaitForExit()

                If ProjectAdministrationProcess.ExitCode <> 0 Then Throw New System.Exception("There was an Error during the restore Operation. Please see log file")
            End Using

            EndRestoreWithSuccess(RestoreSuccessfullMessage.ToString("All"))
        Catch ex As Exception
            LogMessage(ex)
            EndRestoreWithError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Restores BDE from the .bak file in OpenFileDialog. Standard user permissions are set before
    ''' the restore and again after it; the second call acts on the database as it stands once the
    ''' file has replaced it. The compatibility step comes last. Each step is logged at debug level,
    ''' so the last debug entry shows how far a failed restore got.
    ''' </summary>
    Private Sub DoBDERestore()
        Try
            Log.Info(String.Format("Restoring BDE from {0}", OpenFileDialog.FileName))

            BeginBDERestore()

            SQLTools.SetStandardUserPermission(SQLBDEConnection.ConnectionString)
            Log.Debug("Set Default user Permissions before Restore")

            SQLTools.RestoreDatabaseFromFile(SQLBDEConnection.ConnectionString, OpenFileDialog.FileName)
            Log.Debug("Database Restored")

            SQLTools.SetStandardUserPermission(SQLBDEConnection.ConnectionString)
            Log.Debug("Set Default user Permissions after Restore")

            ' Takes the connection object itself rather than its connection string, unlike the
            ' other SQLTools calls.
            SQLTools.SetCompatibiltyModeToCurrent(SQLBDEConnection)
            Log.Debug("Set compatibility mode to current")

            EndRestoreWithSuccess(RestoreSuccessfullMessage.ToString("BDE"))
        Catch ex As Exception
            LogMessage(ex)
            EndRestoreWithError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps and order as DoBDERestore, against the Batch Config connection.
    ''' </summary>
    Private Sub DoBatchConfigRestore()
        Try
            Log.Info(String.Format("Restoring BatchConfig from {0}", OpenFileDialog.FileName))

            BeginBatchConfigRestore()

            SQLTools.SetStandardUserPermission(SQLBatchConfigConnection.ConnectionString)
            Log.Debug("Set Default user Permissions before Restore")

            SQLTools.RestoreDatabaseFromFile(SQLBatchConfigConnection.ConnectionString, OpenFileDialog.FileName)
            Log.Debug("Database Restored")

            SQLTools.SetStandardUserPermission(SQLBatchConfigConnection.ConnectionString)
            Log.Debug("Set Default user Permissions after Restore")

            SQLTools.SetCompatibiltyModeToCurrent(SQLBatchConfigConnection)
            Log.Debug("Set compatibility mode to current")

            EndRestoreWithSuccess(RestoreSuccessfullMessage.ToString("Batch Config"))
        Catch ex As Exception
            LogMessage(ex)
            EndRestoreWithError(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Same steps and order as DoBDERestore, against the Material Config connection.
    ''' </summary>
    Private Sub DoMaterialConfigRestore()
        Try
            Log.Info(String.Format("Restoring Material Config from {0}", OpenFileDialog.FileName))

            BeginMaterialConfigRestore()

            SQLTools.SetStandardUserPermission(SQLMaterialConfigConnection.ConnectionString)
            Log.Debug("Set Default user Permissions before Restore")

            SQLTools.RestoreDatabaseFromFile(SQLMaterialConfigConnection.ConnectionString, OpenFileDialog.FileName)
            Log.Debug("Database Restored")

            SQLTools.SetStandardUserPermission(SQLMaterialConfigConnection.ConnectionString)
            Log.Debug("Set Default user Permissions after Restore")

            SQLTools.SetCompatibiltyModeToCurrent(SQLMaterialConfigConnection)
            Log.Debug("Set compatibility mode to current")

            EndRestoreWithSuccess(RestoreSuccessfullMessage.ToString("Material Config"))
        Catch ex As Exception
            LogMessage(ex)
            EndRestoreWithError(ex)
        End Try
    End Sub
#End Region

#Region "UI updates"
#Region "Restore All"
    ''' <summary>
    ''' Shows the wait dialog with the .bxbak file name, using the same BeginInvoke pattern as the
    ''' backup Begin methods.
    ''' </summary>
    Private Sub BeginRestoreAll()
        If Me.InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf BeginRestoreAll))
            Exit Sub
        End If

        _WaitDialog.ShowDialog(RestoringMessage.ToString("All", OpenFileDialogBxBak.FileName))
    End Sub
#End Region

#Region "BDE"

    Private Sub BeginBDERestore()
        If Me.InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf BeginBDERestore))
            Exit Sub
        End If

        _WaitDialog.ShowDialog(RestoringMessage.ToString("BDE", OpenFileDialog.FileName))
    End Sub

#End Region

#Region "BatchConfig"
    Private Sub BeginBatchConfigRestore()
        If Me.InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf BeginBatchConfigRestore))
            Exit Sub
        End If

        _WaitDialog.ShowDialog(RestoringMessage.ToString("BatchConfig", OpenFileDialog.FileName))
    End Sub

#End Region

#Region "Material Config"
    Private Sub BeginMaterialConfigRestore()
        If Me.InvokeRequired Then
            BeginInvoke(New MethodInvoker(AddressOf BeginMaterialConfigRestore))
            Exit Sub
        End If

        _WaitDialog.ShowDialog(RestoringMessage.ToString("MaterialConfig", OpenFileDialog.FileName))
    End Sub

#End Region
#End Region

#Region "Error handling"
    ''' <summary>
    ''' Same Invoke pattern as EndBackupWithError. Backup and restore share the wait dialog and both
    ''' delegate types.
    ''' </summary>
    Private Sub EndRestoreWithError(ByVal ex As Exception)
        If Me.InvokeRequired Then
            Invoke(New SingleException(AddressOf EndRestoreWithError), ex)
            Exit Sub
        End If

        _WaitDialog.Close()
        LogMessage(ex)
    End Sub
    Private Sub EndRestoreWithSuccess(ByVal text As String)
        If Me.InvokeRequired Then
            Invoke(New SingleText(AddressOf EndRestoreWithSuccess), text)
            Exit Sub
        End If

        _WaitDialog.Close()
        LogMessage(SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Info, text)
    End Sub

#End Region

#Region "Restore Databases"
    Private Sub RibbonButtonRestoreAll_Click(sender As Object, e As EventArgs) Handles RibbonButtonRestoreAll.Click
        Try
            ' Runs before the file dialog, so the privilege step happens even if the user then
            ' cancels.
            CheckAndElevateSQLPriviledgeLevel()

            ' Cancel ends the click without queuing. The chosen file stays in OpenFileDialogBxBak
            ' for DoRestoreAll.
            If OpenFileDialogBxBak.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf DoRestoreAll)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs checks before queuing the BDE restore, and any answer other than Yes ends the click
    ''' without restoring. In order: elevation, file choice, warnings when the file name looks like
    ''' another database's backup, then an overwrite confirmation or creation of an empty database,
    ''' and finally a warning when others are using it.
    ''' </summary>
    Private Sub RibbonButtonRestoreBDE_Click(sender As Object, e As EventArgs) Handles RibbonButtonRestoreBDE.Click
        Try
            CheckAndElevateSQLPriviledgeLevel()

            If OpenFileDialog.ShowDialog <> DialogResult.OK Then Exit Sub

            ' GetName yields only the file name, so words in the folder path never trigger the
            ' warnings below.
            Dim destinationPath As String = Microsoft.VisualBasic.FileIO.FileSystem.GetName(OpenFileDialog.FileName)

            ' Upper-casing both sides makes the match case-insensitive; for example, 'batchconfig
            ' 01.bak' contains 'BATCHCONFIG'. Either spelling, with or without the space, triggers
            ' the warning.
            If destinationPath.ToUpper.Contains("BatchConfig".ToUpper) Or destinationPath.ToUpper.Contains("Batch Config".ToUpper) Then
                If MsgBox(WrongDatabaseWarning.ToString("Batch Config", "BDE"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
            End If

            If destinationPath.ToUpper.Contains("Material".ToUpper) Then
                If MsgBox(WrongDatabaseWarning.ToString("Material Config", "BDE"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub

            End If

            ' An existing database needs an overwrite confirmation. A missing one is created first
            ' so the restore has a target.
            If SQLTools.DatabaseExists(SQLBDEConnection.ConnectionString) Then
                If MsgBox(RestoreWarningMessage.ToString("BDE"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
            Else
                Log.Debug("Creating Database 'BDE'")
                SQLTools.CreateDatabase(SQLBDEConnection.ConnectionString)
            End If

            ' Only connections other than this tool's own count as use. Answering Yes goes ahead
            ' anyway.
            If SQLConnectionChecker.isDatabaseInUseExceptByMe(SQLBDEConnection.ConnectionString, SQLBDEConnection.Database) Then
                Log.Debug("Database 'BDE'is in Use...")
                If MsgBox(DatabaseInUseWarning.ToString("BDE"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
            End If

            ' Reached only when every prompt was answered Yes. The chosen file stays in
            ' OpenFileDialog for the worker to read.
            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf DoBDERestore)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same checks as the BDE handler, targeting Batch Config; the file name is tested for BDE and
    ''' Material instead.
    ''' </summary>
    Private Sub RibbonButtonRestoreBatchConfig_Click(sender As Object, e As EventArgs) Handles RibbonButtonRestoreBC.Click
        Try
            CheckAndElevateSQLPriviledgeLevel()

            If OpenFileDialog.ShowDialog <> DialogResult.OK Then Exit Sub

            Dim destinationPath As String = Microsoft.VisualBasic.FileIO.FileSystem.GetName(OpenFileDialog.FileName)

            If destinationPath.ToUpper.Contains("BDE".ToUpper) Then
                If MsgBox(WrongDatabaseWarning.ToString("BDE", "Batch Config"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
            End If

            If destinationPath.ToUpper.Contains("Material".ToUpper) Then
                If MsgBox(WrongDatabaseWarning.ToString("Material Config", "Batch Config"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
            End If

            If SQLTools.DatabaseExists(SQLBatchConfigConnection.ConnectionString) Then
                If MsgBox(RestoreWarningMessage.ToString("Batch Config"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub

            Else
                Log.Debug("Creating Database 'Batch Config'")
                SQLTools.CreateDatabase(SQLBatchConfigConnection.ConnectionString)
            End If

            If SQLConnectionChecker.isDatabaseInUseExceptByMe(SQLBatchConfigConnection.ConnectionString, SQLBatchConfigConnection.Database) Then
                Log.Debug("Database 'Batch Config'is in Use...")
                If MsgBox(DatabaseInUseWarning.ToString("Batch Config"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
            End If

            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf DoBatchConfigRestore)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same checks as the BDE handler, targeting Material Config; the file name is tested for BDE
    ''' and the BatchConfig spelling.
    ''' </summary>
    Private Sub RibbonButtonRestoreMaterial_Click(sender As Object, e As EventArgs) Handles RibbonButtonRestoreMaterial.Click
        Try
            CheckAndElevateSQLPriviledgeLevel()

            If OpenFileDialog.ShowDialog <> DialogResult.OK Then Exit Sub

            Dim destinationPath As String = Microsoft.VisualBasic.FileIO.FileSystem.GetName(OpenFileDialog.FileName)

            If destinationPath.ToUpper.Contains("BDE".ToUpper) Then
                If MsgBox(WrongDatabaseWarning.ToString("BDE", "Material Config"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub

            End If

            If destinationPath.ToUpper.Contains("BatchConfig".ToUpper) Then
                If MsgBox(WrongDatabaseWarning.ToString("BatchConfig", "Material Config"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
            End If

            If SQLTools.DatabaseExists(SQLMaterialConfigConnection.ConnectionString) Then
                If MsgBox(RestoreWarningMessage.ToString("Material Config"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub

            Else
                Log.Debug("Creating Database 'Material Config'")
                SQLTools.CreateDatabase(SQLMaterialConfigConnection.ConnectionString)
            End If

            If SQLConnectionChecker.isDatabaseInUseExceptByMe(SQLMaterialConfigConnection.ConnectionString, SQLMaterialConfigConnection.Database) Then
                Log.Debug("Database 'Material Config'is in Use...")
                If MsgBox(DatabaseInUseWarning.ToString("Material Config"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
            End If

            System.Threading.ThreadPool.QueueUserWorkItem(AddressOf DoMaterialConfigRestore)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Lets a user without elevated SQL rights start elevation from the admin-needed panel. The
    ''' panel visibility set in the constructor is not changed here.
    ''' </summary>
    Private Sub RibbonPanelRestoreAdminNeeded_Click(sender As Object, e As EventArgs) Handles RibbonPanelRestoreAdminNeeded.Click
        Try
            CheckAndElevateSQLPriviledgeLevel()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub
End Class
