' Windows Forms tool view that brings a database schema up to date by running SQL update scripts.
' It runs either every script newer than the database's current version or the scripts of one
' package file the user picks. The ribbon buttons store the mode and call BeginUpdate, which
' starts BackgroundWorkerUpdate; its DoWork runs DoUpdateToLatest or DoUpdateFromFile on the
' worker thread and then asks BackgroundWorkerVersion for a fresh version reading. Progress
' arrives as SQLUpdateProcessor events raised during that work, and the GUI helpers re-invoke
' themselves on the UI thread when called from another thread. The list view, keyed by package and
' script name, and the progress bar, whose maximum is the script count, are the state shared
' between listing and progress reporting.
Imports SeldaRio.BatchXpert.DataBase.SQLUpdate
Imports SeldaRio.Forms
Imports SeldaRio.BatchXpert.Filesystem
Imports SeldaRio.BatchXpert.Filesystem.BxSQLUpdate

Public Partial Class DBUpdateTool
    Inherits ToolViewBase

#Region " Types "

    ''' <summary>
    ''' Marshals ShowScriptFiles onto the UI thread; this and the delegates below let the GUI
    ''' helpers pass themselves and their arguments to Invoke.
    ''' </summary>
    Private Delegate Sub AddFilesDelegate(ByVal ScriptFiles As List(Of BxSQLUpdate.ScriptFile))

    ''' <summary>
    ''' Used both for the whole view and for single list items; RefreshState fills the bar for
    ''' Unknown and Rollbacking just as for Success and Failure, while RefreshFileState reacts only
    ''' to Running, Success and Failure.
    ''' </summary>
    Private Enum EnumState As Integer
        Unknown = 0
        Running = 1
        Success = 2
        Failure = 3
        Rollbacking = 4
    End Enum

    ''' <summary>
    ''' Chosen by a ribbon button before the worker starts; BackgroundWorkerUpdate_DoWork reads it
    ''' to pick the update routine.
    ''' </summary>
    Private Enum EnumUpdateMode As Integer
        fromFile = 0
        toLatest = 1
    End Enum

    Private Delegate Sub OneTextDelegate(ByVal Text As String)
    Private Delegate Sub StateDelegate(ByVal State As EnumState)
    Private Delegate Sub UpdateFilestateDelegate(ByVal ScriptFile As BxSQLUpdate.ScriptFile, ByVal State As EnumState)
    Private Delegate Sub VersionUpdateDelegate(ByVal dbVersion As Version, ByVal fileVersion As Version)

#End Region

#Region " Fields "

    Public UpdateStarted As EventHandler(Of EventArgs)
    Public UpdateCompleted As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Only DoUpdateToLatest writes to this logger; the other paths report through LogMessage
    ''' alone.
    ''' </summary>
    Private Log As New SeldaRio.Logging.Logger("Update Database")
    ''' <summary>
    ''' Set at the start of each update run and not reset here, so later version readings stop
    ''' replacing the list and the per-file results of the last run stay visible.
    ''' </summary>
    Private _UpdatePerformed As Boolean
    Private _UpdateMode As EnumUpdateMode = EnumUpdateMode.toLatest

#End Region

#Region " Properties "

    ''' <summary>
    ''' Hands out the tab that InitalizeRibbon detaches from the designer ribbon.
    ''' </summary>
    Friend Overrides ReadOnly Property RibbonToolTab As System.Windows.Forms.RibbonTab
        Get
            Return Me.RibbonTab
        End Get
    End Property

#End Region

#Region " Helper "

    Private Sub InitalizeRibbon()
        ' Runs only at run time: the designer ribbon's tabs are cleared first, then the ribbon is
        ' removed and disposed, leaving RibbonTab reachable through RibbonToolTab.
        If Not Me.DesignMode AndAlso Ribbon1 IsNot Nothing AndAlso Not Ribbon1.Disposing Then
            Ribbon1.Tabs.Clear()
            Me.Controls.Remove(Ribbon1)
            Ribbon1.Dispose()
            Ribbon1 = Nothing
        End If
    End Sub

#End Region


#Region " New "

    Public Sub New()
        MyBase.New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitalizeRibbon()
        ' Only one of the two panels is shown: users without elevated SQL rights see the button
        ' that asks for them, and elevated users see the update-to-latest panel.
        If IsElevatedSQLPriviledgeLevel() Then
            RibbonPanelAdminPrivs.Visible = False
            RibbonPanelUpdateLatest.Visible = True
        Else
            RibbonPanelAdminPrivs.Visible = True
            RibbonPanelUpdateLatest.Visible = False
        End If

        ' Starts the file picker in the installation's database update folder.
        OpenFileDialog.InitialDirectory = SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertDataBaseUpdatePath
    End Sub
#End Region

#Region " Update "


    ''' <summary>
    ''' Runs on the update worker thread: compares the database version with the newest available
    ''' update and, when the database is older, lists and runs the update files from the current
    ''' version on. Any exception is logged to both the logger and the view and puts the bar into
    ''' the Failure state.
    ''' </summary>
    Private Sub DoUpdateToLatest()
        Dim UpdateProcessor As SQLUpdateProcessor = Nothing
        _UpdatePerformed = True
        Try
            ' A new processor is created for every run, so its handlers are attached here and
            ' detached in Finally, leaving no reference from the processor to this control.
            UpdateProcessor = New SQLUpdateProcessor(SQLBDEConnection)
            '-> Processor Events auf dieses Control munteln
            AddHandler UpdateProcessor.ProcessingStarted, AddressOf _UpdateProcessor_ProcessingStarted
            AddHandler UpdateProcessor.ProcessingEnded, AddressOf _UpdateProcessor_ProcessingEnded
            AddHandler UpdateProcessor.BeforeScriptFileProcessing, AddressOf _UpdateProcessor_BeforeScriptFileProcessing
            AddHandler UpdateProcessor.AfterScriptFileProcessing, AddressOf _UpdateProcessor_AfterScriptFileProcessing
            Dim BDE = New SeldaRio.BatchXpert.DataBase.BDE(SQLBDEConnection)
            Dim latestAvailbleVersion As String = SQLUpdateDiscovery.GetLatestAvailableVersion.UpdateVersion
            Dim currentDBVersion As System.Version = BDE.GetVersion
            ' System.Version comparison: a database at 1.2.0 against a latest "1.3.0" takes the
            ' update branch, while 1.3.0 or 1.4.0 only logs that nothing is to do. A latest string
            ' that is not a valid version throws here and ends in Failure.
            If (currentDBVersion < New System.Version(latestAvailbleVersion)) Then
                Dim UpdateFiles = SQLUpdateDiscovery.GetAvailableVersionsFrom(currentDBVersion)
                Log.Info(String.Format("Updating Database from {0} to {1}", currentDBVersion, latestAvailbleVersion))
                ' The list is filled before processing starts so the processor events find the
                ' item keys that RefreshFileState looks up.
                ShowScriptFiles(UpdateFiles)
                '-> Update ausführen
                UpdateProcessor.ProcessUpdateFiles(UpdateFiles)
            Else
                LogMessage(MessageLogViewEvent.EnumEventType.Info, "Database already up to date")
            End If
            ' Also reached when nothing needed updating; if the list is empty, the bar maximum may
            ' be 0, which RefreshState raises to 1 so the bar still shows full.
            RefreshState(EnumState.Success)
        Catch ex As Exception
            Log.Error(ex)
            LogMessage(ex)
            RefreshState(EnumState.Failure)
        Finally
            If UpdateProcessor IsNot Nothing Then
                RemoveHandler UpdateProcessor.ProcessingStarted, AddressOf _UpdateProcessor_ProcessingStarted
                RemoveHandler UpdateProcessor.ProcessingEnded, AddressOf _UpdateProcessor_ProcessingEnded
                RemoveHandler UpdateProcessor.BeforeScriptFileProcessing, AddressOf _UpdateProcessor_BeforeScriptFileProcessing
                RemoveHandler UpdateProcessor.AfterScriptFileProcessing, AddressOf _UpdateProcessor_AfterScriptFileProcessing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the update worker thread for the package chosen in OpenFileDialog; success is shown
    ''' by the ProcessingEnded handler, while a load or processing exception sets Failure here.
    ''' </summary>
    Private Sub DoUpdateFromFile(ByVal UpdateFileName As String)
        Dim UpdateProcessor As SQLUpdateProcessor = Nothing
        _UpdatePerformed = True
        Try
            UpdateProcessor = New SQLUpdateProcessor(SQLBDEConnection)
            '-> Processor Events auf dieses Control munteln
            AddHandler UpdateProcessor.ProcessingStarted, AddressOf _UpdateProcessor_ProcessingStarted
            AddHandler UpdateProcessor.ProcessingEnded, AddressOf _UpdateProcessor_ProcessingEnded
            AddHandler UpdateProcessor.BeforeScriptFileProcessing, AddressOf _UpdateProcessor_BeforeScriptFileProcessing
            AddHandler UpdateProcessor.AfterScriptFileProcessing, AddressOf _UpdateProcessor_AfterScriptFileProcessing
            '-> UpdateFiles zusammen suchen
            Dim UpdateFile As SQLUpdateFile = SQLUpdateFile.LoadNew(UpdateFileName)
            ' Listing first gives RefreshFileState the keys it needs while the processor reports
            ' progress.
            ShowScriptFiles(UpdateFile)
            '-> Update ausführen
            UpdateProcessor.ProcessUpdateFile(UpdateFile)
        Catch ex As Exception
            LogMessage(ex)
            RefreshState(EnumState.Failure)
        Finally
            If UpdateProcessor IsNot Nothing Then
                RemoveHandler UpdateProcessor.ProcessingStarted, AddressOf _UpdateProcessor_ProcessingStarted
                RemoveHandler UpdateProcessor.ProcessingEnded, AddressOf _UpdateProcessor_ProcessingEnded
                RemoveHandler UpdateProcessor.BeforeScriptFileProcessing, AddressOf _UpdateProcessor_BeforeScriptFileProcessing
                RemoveHandler UpdateProcessor.AfterScriptFileProcessing, AddressOf _UpdateProcessor_AfterScriptFileProcessing
            End If
        End Try
    End Sub

#End Region

#Region " Version "

    '--------------------------------------------------------------------------------
    ' Procedure : DoVersionRetreival
    ' DateTime  : 03.04.2009 14:45
    ' Purpose   : Einlesen der Datenbank Version
    '--------------------------------------------------------------------------------
    '     
    Private Sub DoVersionRetreival()
        Try
            ' Resets both boxes to "??" with a neutral color first, so a missing connection or a
            ' failed read never leaves a stale version on screen.
            RefreshVersion(Nothing, Nothing)
            ' Without a connection the view keeps the "??" state and the list is not refilled.
            If SQLBDEConnection Is Nothing Then Return
            Dim bde = New SeldaRio.BatchXpert.DataBase.BDE(SQLBDEConnection)
            ' Reads the database version and the newest available update version; RefreshVersion
            ' colors the boxes by comparing them.
            RefreshVersion(bde.GetVersion, New System.Version(SQLUpdateDiscovery.GetLatestAvailableVersion.UpdateVersion))
            ' Before any update, the list shows the scripts still pending from the database
            ' version on; after an update it stays as the last run left it.
            If Not _UpdatePerformed Then
                ShowScriptFiles(SQLUpdateDiscovery.GetAvailableVersionsFrom(bde.GetVersion))
            End If
        Catch ex As Exception
            RefreshState(EnumState.Failure)
            LogMessage(MessageLogViewEvent.EnumEventType.Error, "Failed to retreive Database version")
            LogMessage(ex)
        End Try
    End Sub

#End Region

#Region " Update GUI "

    '--------------------------------------------------------------------------------
    ' Procedure : RefreshState
    ' DateTime  : 03.04.2009 14:48
    ' Purpose   : Einstellen des Status der GUI
    '--------------------------------------------------------------------------------
    '     
    Private Sub RefreshState(ByVal State As EnumState)
        ' Reached from worker threads through processor events, so it re-enters itself on the UI
        ' thread before touching the bar.
        If Me.InvokeRequired Then
            Me.Invoke(New StateDelegate(AddressOf RefreshState), New Object() {State})
        Else
            Select Case State
                Case EnumState.Success
                    ' With a maximum of 0 (no scripts listed), setting Value to Maximum would show
                    ' an empty bar; raising it to 1 makes the bar show full.
                    If AdvancedProgressBar.Maximum = 0 Then AdvancedProgressBar.Maximum = 1
                    AdvancedProgressBar.Value = AdvancedProgressBar.Maximum
                Case EnumState.Failure
                    If AdvancedProgressBar.Maximum = 0 Then AdvancedProgressBar.Maximum = 1
                    AdvancedProgressBar.Value = AdvancedProgressBar.Maximum
                ' Running leaves the bar as it is; per-file progress moves it through
                ' RefreshFileState.
                Case EnumState.Running
                ' Unknown and Rollbacking also fill the bar.
                Case Else
                    If AdvancedProgressBar.Maximum = 0 Then AdvancedProgressBar.Maximum = 1
                    AdvancedProgressBar.Value = AdvancedProgressBar.Maximum
            End Select
        End If
    End Sub

#End Region

#Region " UpdateFiles GUI "

    ''' <summary>
    ''' Rebuilds the list from scratch: items are cleared but groups are kept, so a version seen
    ''' before reuses its existing group instead of getting a duplicate.
    ''' </summary>
    Private Sub ShowScriptFiles(ByVal ScriptFiles As List(Of BxSQLUpdate.ScriptFile))
        If Me.InvokeRequired Then
            Me.Invoke(New AddFilesDelegate(AddressOf ShowScriptFiles), New Object() {ScriptFiles})
        Else
            ListViewFiles.Items.Clear()
            For Each ScriptFile In ScriptFiles
                '->Gruppe suchen...
                Dim SelectedGroup As ListViewGroup = Nothing
                Dim ItemName = ScriptFile.UpdateFile.UpdateVersion.ToString
                ' Package file name and script name form the item key, e.g. package P and script S
                ' give "P\S"; RefreshFileState builds the same key, so both must change together.
                Dim ItemKey = ScriptFile.UpdateFile.FileName & "\" & ScriptFile.FileName
                Dim ItemText = ScriptFile.FileName
                ' Linear search for a group named after the package's version string, so at most
                ' one group is created per version.
                For Each Group As ListViewGroup In ListViewFiles.Groups
                    If Group.Name = ItemName Then
                        SelectedGroup = Group
                        Exit For
                    End If
                Next
                '-> Gruppe erstellen, falls sie nicht gefunden wurde...
                If SelectedGroup Is Nothing Then
                    SelectedGroup = New ListViewGroup(ItemName, "Version " & ItemName)
                    ListViewFiles.Groups.Add(SelectedGroup)
                End If
                ' Every item starts with the "Pause" image key, which RefreshFileState swaps as
                ' the script runs.
                Dim LVI As ListViewItem = ListViewFiles.Items.Add(ItemKey, ItemText, "Pause")
                LVI.SubItems.Add(ScriptFile.UpdateFile.UpdateVersion)
                LVI.Group = SelectedGroup
                ' The ScriptFile kept in Tag is what the double-click handler opens for editing.
                LVI.Tag = ScriptFile
            Next
            ' One progress step per script; with 3 scripts, the second one running shows 1 of 3
            ' and after success 2 of 3.
            AdvancedProgressBar.Maximum = ScriptFiles.Count
        End If
    End Sub

    ''' <summary>
    ''' Lists all scripts of one package.
    ''' </summary>
    Private Sub ShowScriptFiles(ByVal PackageFile As SQLUpdateFile)
        ShowScriptFiles(PackageFile.ScriptFiles)
    End Sub

    ''' <summary>
    ''' Flattens several packages into one list, keeping package order and each package's script
    ''' order, which fixes the item positions that RefreshFileState uses as progress values.
    ''' </summary>
    Private Sub ShowScriptFiles(ByVal PackageFiles As IEnumerable(Of SQLUpdateFile))
        Dim ScriptFiles As New List(Of BxSQLUpdate.ScriptFile)
        For Each PackageFile In PackageFiles
            ScriptFiles.AddRange(PackageFile.ScriptFiles)
        Next
        ShowScriptFiles(ScriptFiles)
    End Sub


    '--------------------------------------------------------------------------------
    ' Procedure : RefreshFileState
    ' DateTime  : 03.04.2009 14:49
    ' Purpose   : Updatet das UpdateFile GUI, bei Fortschritt
    '--------------------------------------------------------------------------------
    '     
    Private Sub RefreshFileState(ByVal ScriptFile As BxSQLUpdate.ScriptFile, ByVal State As EnumState)
        ' Called from processor events on the worker thread, hence the Invoke.
        If Me.InvokeRequired Then
            Me.Invoke(New UpdateFilestateDelegate(AddressOf RefreshFileState), New Object() {ScriptFile, State})
        Else
            Dim Key = ScriptFile.UpdateFile.FileName & "\" & ScriptFile.FileName
            ' Scripts without a listed item change nothing.
            If ListViewFiles.Items.ContainsKey(Key) Then
                Select Case State
                    Case EnumState.Running
                        ListViewFiles.Items(Key).EnsureVisible()
                        ListViewFiles.Items(Key).ImageKey = "Play"
                        ' The bar shows the number of scripts before this one, which is its
                        ' zero-based index.
                        AdvancedProgressBar.Value = ListViewFiles.Items.IndexOfKey(Key)
                    Case EnumState.Success
                        ListViewFiles.Items(Key).ImageKey = "OK"
                        AdvancedProgressBar.Value = ListViewFiles.Items.IndexOfKey(Key) + 1
                    Case EnumState.Failure
                        ListViewFiles.Items(Key).ImageKey = "Failure"
                        ' A failed script fills the bar at once instead of showing its position.
                        AdvancedProgressBar.Value = AdvancedProgressBar.Maximum
                End Select
            End If
        End If
    End Sub


#End Region

#Region " Version GUI "

    '--------------------------------------------------------------------------------
    ' Procedure : RefreshVersion
    ' DateTime  : 03.04.2009 14:50
    ' Purpose   : Updatet die Versionsanzeige
    '--------------------------------------------------------------------------------
    Private Sub RefreshVersion(ByVal dbVersion As Version, ByVal fileVersion As Version)

        If Me.InvokeRequired Then
            ' Invoke's parameter array carries both versions to the UI-thread call.
            Invoke(New VersionUpdateDelegate(AddressOf RefreshVersion), dbVersion, fileVersion)
        Else

            If dbVersion Is Nothing Then
                TextBoxDBVersion.Text = "??"
            Else
                TextBoxDBVersion.Text = dbVersion.ToString
            End If

            If fileVersion Is Nothing Then
                TextBoxUpdateVersion.Text = "??"
            Else
                TextBoxUpdateVersion.Text = fileVersion.ToString
            End If

            ' Gray when either version is unknown, salmon when they differ in either direction,
            ' and green only when the database version equals the newest update version; e.g.
            ' 1.2.0 against 1.3.0 is salmon.
            If dbVersion Is Nothing Or fileVersion Is Nothing Then
                TextBoxDBVersion.BackColor = SystemColors.Control
                TextBoxUpdateVersion.BackColor = SystemColors.Control
            ElseIf (dbVersion <> fileVersion) Then
                TextBoxDBVersion.BackColor = Color.Salmon
                TextBoxUpdateVersion.BackColor = Color.Salmon
            Else
                TextBoxDBVersion.BackColor = Color.LightGreen
                TextBoxUpdateVersion.BackColor = Color.LightGreen
            End If
        End If
    End Sub

#End Region

#Region " BackgroundWorker GUI "

    '--------------------------------------------------------------------------------
    ' Procedure : BeginUpdate
    ' DateTime  : 03.04.2009 14:52
    ' Purpose   : Updatet die GUI für asynchrone Arbeiten
    '--------------------------------------------------------------------------------
    '     
    Private Sub BeginUpdate()
        ' Both update entry points are disabled before the worker starts, so no second run can be
        ' requested while one is going; RunWorkerAsync on a busy worker would throw.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf BeginUpdate))
        Else
            RibbonPanelUpdateLatest.Enabled = False
            RibbonButtonUpdateFromFile.Enabled = False
            ' The status panel stays visible after the run, because EndUpdate does not hide it.
            PanelStatus.Visible = True
            BackgroundWorkerUpdate.RunWorkerAsync()
        End If
    End Sub

    '--------------------------------------------------------------------------------
    ' Procedure : EndUpdate
    ' DateTime  : 03.04.2009 14:52
    ' Purpose   : Updatet die GUI
    '--------------------------------------------------------------------------------
    '     
    Private Sub EndUpdate()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf EndUpdate))
        Else
            ' Re-enables both update entry points once the update worker has finished.
            RibbonPanelUpdateLatest.Enabled = True
            RibbonButtonUpdateFromFile.Enabled = True
        End If
    End Sub

    '--------------------------------------------------------------------------------
    ' Procedure : BeginVersionRetreival
    ' DateTime  : 03.04.2009 14:52
    ' Purpose   : Updatet die GUI für asynchrone Arbeiten
    '--------------------------------------------------------------------------------
    '     
    Private Sub BeginVersionRetreival()
        ' Reached from VisibleChanged and from the update worker's DoWork; calls from the worker
        ' thread are marshalled here.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf BeginVersionRetreival))
        Else
            RibbonPanelUpdateLatest.Enabled = False
            RibbonButtonUpdateFromFile.Enabled = False
            ' The IsBusy check drops a request while a reading is still running, instead of
            ' letting RunWorkerAsync throw.
            If Not BackgroundWorkerVersion.IsBusy Then BackgroundWorkerVersion.RunWorkerAsync()
        End If
    End Sub

    '--------------------------------------------------------------------------------
    ' Procedure : EndVersionRetreival
    ' DateTime  : 03.04.2009 14:52
    ' Purpose   : Updatet die GUI
    '--------------------------------------------------------------------------------
    '     
    Private Sub EndVersionRetreival()
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf EndVersionRetreival))
        Else
            RibbonPanelUpdateLatest.Enabled = True
            RibbonButtonUpdateFromFile.Enabled = True
        End If
    End Sub

#End Region

#Region " EventHandler "

    '--------------------------------------------------------------------------------
    ' Procedure : UpdateControl_VisibleChanged
    ' DateTime  : 03.04.2009 14:54
    ' Purpose   : Datenbankversion einlesen...
    '--------------------------------------------------------------------------------
    '     
    Private Sub UpdateControl_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Each time the view becomes visible, the versions are read again in the background.
        If Me.Visible Then BeginVersionRetreival()
    End Sub

    Private Sub ListViewFiles_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListViewFiles.DoubleClick
        Try
            ' Only the first selected item is opened, and items whose Tag holds no ScriptFile are
            ' skipped.
            If ListViewFiles.SelectedItems.Count > 0 Then
                Dim LVI As ListViewItem = ListViewFiles.SelectedItems(0)
                Dim SF As BxSQLUpdate.ScriptFile = TryCast(LVI.Tag, BxSQLUpdate.ScriptFile)
                If SF IsNot Nothing Then SF.Edit()
            End If
        Catch ex As Exception
            ' Errors from opening the script go to ErrorHandler instead of escaping the event.
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub RibbonButtonUpdateToLatest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonUpdateToLatest.Click
        ' Privileges are checked before the mode is set and the worker starts.
        CheckAndElevateSQLPriviledgeLevel()
        ' Must be set before BeginUpdate, because DoWork reads it on the worker thread.
        _UpdateMode = EnumUpdateMode.toLatest
        BeginUpdate()
    End Sub

    Private Sub RibbonButtonUpdateFromFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonUpdateFromFile.Click
        CheckAndElevateSQLPriviledgeLevel()
        ' Cancelling the dialog starts nothing; on OK the chosen path stays in
        ' OpenFileDialog.FileName, which DoWork reads.
        If OpenFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            _UpdateMode = EnumUpdateMode.fromFile
            BeginUpdate()
        End If
    End Sub


    '--------------------------------------------------------------------------------
    ' Procedure : SqlConnection_InfoMessage
    ' DateTime  : 03.04.2009 14:54
    ' Purpose   : Nachrichten/Fehler der SQL-Server Verbindung in Log zeigen
    '--------------------------------------------------------------------------------
    Private Sub SqlConnection_InfoMessage(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlInfoMessageEventArgs)
        ' A class of 0 is logged as a plain message, and any other class as an error.
        For Each Err As SqlClient.SqlError In e.Errors
            If Err.Class = 0 Then
                LogMessage(Err.Message)
            Else
                LogMessage(MessageLogViewEvent.EnumEventType.Error, Err.Message)
            End If
        Next
    End Sub

    '--------------------------------------------------------------------------------
    ' Procedure : BackgroundWorkerUpdate_DoWork
    ' DateTime  : 03.04.2009 14:55
    ' Purpose   : Asynchrone Arbeit Durchführen
    '--------------------------------------------------------------------------------
    '     
    Private Sub BackgroundWorkerUpdate_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerUpdate.DoWork
        ' Runs on the worker thread; both update routines catch their own exceptions, so the
        ' version reading below follows every run.
        Select Case _UpdateMode
            Case EnumUpdateMode.fromFile
                DoUpdateFromFile(OpenFileDialog.FileName)
            Case EnumUpdateMode.toLatest
                DoUpdateToLatest()
        End Select
        ' Starts a fresh version reading so the boxes show the database version after the update.
        BeginVersionRetreival()
    End Sub

    '--------------------------------------------------------------------------------
    ' Procedure : BackgroundWorkerUpdate_RunWorkerCompleted
    ' DateTime  : 03.04.2009 14:55
    ' Purpose   : Beenden der aynchronen Arbeit
    '--------------------------------------------------------------------------------
    '     
    Private Sub BackgroundWorkerUpdate_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerUpdate.RunWorkerCompleted
        ' Runs once DoWork has returned, whatever the outcome of the update.
        EndUpdate()
    End Sub

    Private Sub BackgroundWorkerVersion_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerVersion.DoWork
        DoVersionRetreival()
    End Sub

    Private Sub BackgroundWorkerVersion_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerVersion.RunWorkerCompleted
        EndVersionRetreival()
    End Sub

    Private Sub RibbonButtonAdminPrivs_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonButtonAdminPrivs.Click
        Try
            ' Same check as before an update, but here errors are shown through ErrorHandler.
            Me.CheckAndElevateSQLPriviledgeLevel()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

#End Region

#Region " UpdateProcessor Event Handlers "

    Private Sub _UpdateProcessor_AfterScriptFileProcessing(ByVal sender As Object, ByVal e As UpdateProcessorFileEventArgs)
        ' Raised on the worker thread after each script; a failure marks the item, fills the bar
        ' and logs the exception together with the script name.
        If e.Successfull Then
            RefreshFileState(e.ScriptFile, EnumState.Success)
        Else
            RefreshFileState(e.ScriptFile, EnumState.Failure)
            LogMessage(e.Exception)
            LogMessage(MessageLogViewEvent.EnumEventType.Error, "Failed in Script-File: " & e.ScriptFile.FileName)
        End If

    End Sub

    Private Sub _UpdateProcessor_BeforeScriptFileProcessing(ByVal sender As Object, ByVal e As UpdateProcessorFileCancelEventArgs)
        ' Marks the script as running and scrolls it into view before it executes.
        RefreshFileState(e.ScriptFile, EnumState.Running)
    End Sub

    Private Sub _UpdateProcessor_ProcessingEnded(ByVal sender As Object, ByVal e As UploaderEndedEventArgs)
        ' Reports the overall result; on failure the view logs the exception and a rollback
        ' message and then shows Failure.
        If e.Successfull Then
            RefreshState(EnumState.Success)
            LogMessage(MessageLogViewEvent.EnumEventType.Info, "Update Successfully applied")
        Else
            LogMessage(MessageLogViewEvent.EnumEventType.Error, "Failed to applay update!")
            LogMessage(e.Exception)
            LogMessage("All Changes Rollbacked")
            RefreshState(EnumState.Failure)
        End If
    End Sub

    Private Sub _UpdateProcessor_ProcessingStarted(ByVal sender As Object, ByVal e As EventArgs)
        ' Leaves the bar where it is; the per-file events move it from here on.
        RefreshState(EnumState.Running)
    End Sub

#End Region

End Class
