Imports System.Threading
Imports SeldaRio.Tools
Imports SeldaRio.Security
Imports SeldaRio.Logging
Imports SeldaRio.Localization
Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.BatchXpert.Forms
Imports SeldaRio.BatchXpert.Environment
Imports SeldaRio.BatchXpert.Filesystem
Imports System.IO
Imports SeldaRio.SQL
Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert.DataBase

Public Class StartupManager

    ''' <summary>
    ''' Created when the type is first used. Instance always returns this object.
    ''' </summary>
    Private Shared _Instance As New StartupManager

    Public Enum StartupState
        Idle        'the Startupmanger ise ready to start if triggered
        Starting    'the Startupmanagher is in the Startup Process
        StartedUp    'BatchXpert is Started Up
        ShuttingDown  'the Startupmanagher is in the ShutDown Process
        Shutdown
    End Enum

#Region "Events"

    ''' <summary>
    ''' gives the IDs of the steps BatchXpert starts and shuts down through. 
    ''' The names can be used to localize the Progress report dialog.
    ''' </summary>
    ''' <remarks>why give an resource id instead of an translated string?? the launcher is the lowest level of software in a BatchXpert Installation. but we are using an localization infrastructure, which has to be imeplemented within this dll. thus the UI of the launcher has to be rewritten for each language, to avoid this, we give an in code string ID and ranslate them in the launchers ui layer. so there is a car response between this code and the UI part of the launcher</remarks>
    Public Event StartupStep As EventHandler(Of StartupStepEventArgs)
    Public Sub onStartupStepEvent(ByVal stepID As String)
        ' Raised synchronously on the calling thread, which is a pool thread when started
        ' through BeginStartup or BeginShutdown.
        RaiseEvent StartupStep(Me, New BatchXpert_Launcher.StartupStepEventArgs With {.StepID = stepID})
    End Sub


    Public Event StartupStarted As EventHandler
    Public Event StartupFinished As EventHandler
    ''' <summary>
    ''' Raised for a failed startup or shutdown. It is also raised for a failed HMI shutdown,
    ''' which does not stop the remaining shutdown steps.
    ''' </summary>
    Public Event ErrorOccoured As EventHandler(Of ExceptionThrownEventArgs)

    ''' <summary>
    ''' The shutdown is beginning
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ShutdownStarted As EventHandler
    ''' <summary>
    ''' The shutdown is done
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ShutdownFinished As EventHandler

#End Region


    ''' <summary>
    ''' the state in which the Sta4rtupmanager currenty is
    ''' </summary>
    ''' <remarks></remarks>
    Private _State As StartupState = StartupState.Idle

    ''' <summary>
    ''' the state in which the Startupmanager currently is
    ''' </summary>
    Public ReadOnly Property State As StartupState
        Get
            Return _State
        End Get
    End Property

#Region "ProjectManager"

    Private _ProjectManager As New ProjectStartupManager

    ''' <summary>
    ''' the Manager for the BatchXpert Projectstartup
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property ProjectManager As ProjectStartupManager
        Get
            Return _ProjectManager
        End Get
        Set(ByVal value As ProjectStartupManager)
            _ProjectManager = value
        End Set
    End Property

    ''' <summary>
    ''' the currently loades Project
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property CurrentProject As ProjectStartupManager.Project
        Get
            Return ProjectManager.CurrentProject
        End Get
    End Property

#End Region

#Region "HmiManager"
    Private _HmiManager As New HmiStartupManager

    ''' <summary>
    ''' the Startupmanager for the User Interface, Concidered as the BatchXpert UI
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Property HmiManager As HmiStartupManager
        Get
            Return _HmiManager
        End Get
        Set(ByVal value As HmiStartupManager)
            _HmiManager = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' an setting to Start up The Launcher without starting a BatchXpert Project
    ''' </summary>
    ''' <remarks></remarks>
    Private _DontStartProject As Boolean

    ''' <summary>
    ''' Gets or Sets if the launcher should start a BatchXpert Project
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DontStartProject As Boolean
        Get
            Return _DontStartProject
        End Get
        Set(ByVal value As Boolean)
            _DontStartProject = value
        End Set
    End Property

#Region "Constructor and initialization"

    ''' <summary>
    ''' to enforce the singleton pattern- the reference to the only Instance of this object
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared ReadOnly Property Instance As StartupManager
        Get
            Return _Instance
        End Get
    End Property
    ''' <summary>
    ''' the Logger to put out (debug, warning, info or error )messages about the Startup and Shutdown and their state
    ''' </summary>
    ''' <remarks></remarks>
    Dim Log As New Logger(Me.GetType.Name)

    Public Sub New()

    End Sub

#End Region


    ''' <summary>
    ''' Runs the Startupmanagers startup procedure without waiting for the return. 
    ''' So the usage is inside an UI Thread. to avoid an blocking GUI, and to avoid an crash due to an cross thread operation
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BeginStartup()

        ' This returns at once. Startup runs on a pool thread, so every event is raised on
        ' that thread and UI handlers must marshal to their own thread. Step errors are caught
        ' inside Startup and reported through ErrorOccoured.
        Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                   Startup()
                                               End Sub)

    End Sub
    ''' <summary>
    ''' Runs the Startupmanagers Shutdown procedure without waiting for the return. 
    ''' So the usage is inside an UI Thread. to avoid an blocking GUI, and to avoid an crash due to an cross thread operation
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BeginShutdown()

        ' Same as BeginStartup. The events arrive on the pool thread.
        Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                   ShutDown()
                                               End Sub)
    End Sub
    ''' <summary>
    ''' the lock object used to ensure that the whole Prcoedure is filly processed, before the startup or shutdown is called again
    ''' </summary>
    ''' <remarks></remarks>
    Private _StartupShutdownLock As New Object

    ''' <summary>
    ''' the method as to run to Start up BatchXpert.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Startup()
        'Lock the whole startup procedure {using "fitting lock" lockname will lock all instance of this method
        '                                               using the same lockname even on different instances}
        SyncLock _StartupShutdownLock
            ' Startup and ShutDown share _StartupShutdownLock, so a call queued while the
            ' other runs waits until it has finished completely. Only StartedUp returns early
            ' here. After ShutDown the state is Shutdown, and startup can run again.
            If State = StartupState.StartedUp Then
                Exit Sub
            End If


            Try
                UICultureChanger.ChangeCulture(GeneralBatchXpertSettings.Instance.StartupLanguage)


                _State = StartupState.Starting 'Actions like closing BX Programs will fail if it happens to late- so the state has to be flagged here
                RaiseEvent StartupStarted(Me, EventArgs.Empty)

                Log.Info("Starting Up BatchXpert")
                'check if BatchXpert.ini is Inplace
                LoadSettings()
                'BatchXpert.ini could not be loaded. check if BatchXpert is installed completly. Check if or which project should be loaded. Start Project Administration Tool
                CheckSettings()
                'if Settings load well then See if all settings are present.
                ' check if which visu project should be started. if something fails, them load the BatchXpert project administration tool after startup and end this tool
                CheckServer()
                'Check if the SQL server is Available
                'if the server is not available, then remember the failed startup procedure. handle it at sqlrespairstartup.
                CheckServerVersion()
                'check if the sql server version is compatible with the project file version. Abort if the File verssion is newer than the server
                CheckDataBaseFiles()
                'startup of the project

                StartProject()

                'Checks if the file acess options are correct. if requested then repair them by running the BxFixACL.exe with Administration Privileges
                ' all databases are checked and, if requested and possible, then UNDO is applied to the databases. At startup!  only the BatchConfig database is locked yet, so Material and Bde can get locked. In this step we avoid this
                ' the database is checked and all related errors are written into the log file.
                CheckDatabase() '


                UpdateDatabase()

                'runs report scrip updates to store the newest report scripts into the BatchXpert DataBase


                'Runs the BxUpdateReportTokens.exe to move the report scriots to the datapath. To avoid locking the work with the reports, this is done while the reports are updateing
                UpdateProjectReports()

                '        'start BatchXpert or start the Project Administration tool if no Project could be loaded, or start nothing if the Nocrush logic is activated
                StartVisualization()

                Log.Info("BatchXpert Started")

            Catch ex As Exception
                Log.Error("Startup Failed with error {0}", ex)
                RaiseEvent ErrorOccoured(Me, New ExceptionThrownEventArgs(ex))
            Finally
                ' This runs even when a step threw, so the state ends as StartedUp after a
                ' failed startup too. A repeated Startup then returns at once until ShutDown
                ' has run.
                _State = StartupState.StartedUp
                RaiseEvent StartupFinished(Me, EventArgs.Empty)

            End Try
        End SyncLock
    End Sub


    ''' <summary>
    ''' the method as to run to Shut Down BatchXpert
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ShutDown()
        'Lock the whole startup procedure {using "fitting lock" lockname will lock all instance of this method
        '                                               using the same lockname even on different instances}


        SyncLock _StartupShutdownLock
            ' Only Shutdown returns early. A call in Idle state, or after a failed startup,
            ' still closes the HMI, the applications and the project.
            If State = StartupState.Shutdown Then
                Exit Sub
            End If
            Try
                UICultureChanger.ChangeCulture(GeneralBatchXpertSettings.Instance.StartupLanguage)


                _State = StartupState.ShuttingDown
                RaiseEvent ShutdownStarted(Me, EventArgs.Empty)


                Log.Info("Shutting down BatchXpert")
                ShutdownVisualization()
                'start to close BatchXpert
                '    'close the communication with visu
                ShutDownBatchXpertApplications()
                'shut down the projeczt, disconnnect if xemed- start backups, etc
                ShutdownProject()

            Catch ex As Exception
                Log.Error(ex)
                RaiseEvent ErrorOccoured(Me, New ExceptionThrownEventArgs(ex))

            Finally
                _State = StartupState.Shutdown
                RaiseEvent ShutdownFinished(Me, EventArgs.Empty)
                Log.Info("BatchXpert shut down")
            End Try
        End SyncLock

    End Sub

#Region "Start up Steps"

    ''' <summary>
    ''' the Global Setting Object
    ''' </summary>
    ''' <remarks></remarks>
    Dim Settings As GeneralBatchXpertSettings

    Private Sub LoadSettings()
        Log.Debug("Load Settings")
        onStartupStepEvent(My.Resources.LoadSettings)

        ' A project file load error stored in the settings is rethrown, so startup stops
        ' before any server check.
        Settings = GeneralBatchXpertSettings.Instance
        'if something went wrong while loading the Setting, then 
        If Settings.ProjectFileLoadingFailed Then
            Throw Settings.ProjectFileLoadError

        End If
    End Sub

    Private Sub CheckSettings()
        Log.Debug("Checking Settings")
        onStartupStepEvent(My.Resources.CheckSettings)

        Dim VisuProjectFile As FileInfo


        If Not (Settings.ProjectFile Is Nothing) Then
            VisuProjectFile = Settings.ProjectFile.GetVisuProjectFile
        Else
            ' Only GetVisuProjectFile can yield Nothing. This branch always gives an object,
            ' and an empty ProjectFileName makes New FileInfo throw.
            VisuProjectFile = New FileInfo(Settings.ProjectFileName)
        End If

        'check if Visualization starup is requested
        If VisuProjectFile Is Nothing Then
            'visualization startup is not requested
            Log.Info("No HMI Project was specified")

        Else

            'check if the visuprojekt File exists before the startup
            If Not VisuProjectFile.Exists Then
                Throw New FileNotFoundException(String.Format(My.Resources.VisualizationFileDoesNotExist, VisuProjectFile.FullName))
            End If
            'check if velvibex exists
            If Not (New DirectoryInfo(BxInstallation.GetVelvibexBinPath)).Exists Then
                Throw New DirectoryNotFoundException(My.Resources.VelviBexInstallationMissing)
            End If


        End If
    End Sub
    Private Sub CheckServer()
        Log.Debug("Checking Database Server Availability")
        onStartupStepEvent(My.Resources.DatabaseServerAvailability)

        ' A failure throws and ends startup here, before the version check and before the
        ' project is started.
        If Not ServerAvailabilityChecker.isServerAvailable(Settings.BatchConfigConnection, 1, TimeSpan.FromSeconds(30)) Then
            Log.Error("SQL Server was not available")
            Throw New Exception(My.Resources.SQLServerIsNotAvailable)
        End If
    End Sub

    Private Sub CheckServerVersion()

        ' The version query targets the master catalog of the same server, so it does not
        ' depend on the project databases.
        Dim ServerVersion As Version = SQLTools.GetVersionFromServer(New SqlConnectionStringBuilder(Settings.BatchConfigConnection) With {.InitialCatalog = "master"}.ToString)
        Log.Debug("Current SQL server version is: {0}", ServerVersion.ToString)

        If Not Settings.ProjectFile Is Nothing Then

            ' New Version throws on a string with fewer than two components or with
            ' non-numeric parts, and that ends startup.
            Dim FileVersion As New Version(Settings.ProjectFile.LastStartedSQLServerVersion)
            Log.Debug("Current database file version is: {0}", FileVersion.ToString)
            If Not FileVersion = New Version(0, 0, 0, 0) Then
                If CompareSQLVersions(ServerVersion, FileVersion) > 0 Then
                    Log.Warning("The sql server version is newer than the file version. Server version is {0}, File version is {1}", ServerVersion.ToString, FileVersion.ToString)
                    ' Cancel throws, so startup stops before StartProject runs.
                    If ShowSQLUpgradeLWarning(ServerVersion, FileVersion) = DialogResult.Cancel Then
                        Log.Error("The user opted out of the SQL server upgrade. The shutdown must be aborted")
                        Throw New InvalidOperationException("the SQL server has a newer version than the projects data files. the files would be upgraded, which is not reversible and the user aborted the upgrade")
                    End If
                ElseIf CompareSQLVersions(ServerVersion, FileVersion) < 0 Then
                    ' Startup goes on here, and any refusal by the server only shows up later
                    ' when the project starts.
                    Log.Warning("The projects database files where created for an newer sql server version. Try to continue anyway")
                    Log.Debug("Trying to use an probably incompatible database file. anyway try to attach it, and if the server accepts, then its fine. Otherwise the sever will throw an exception during the attachment process.")
                End If
            End If

        End If

    End Sub

    Private Function CompareSQLVersions(ByVal V1 As Version, ByVal V2 As Version) As Integer
        'the major and minor are used to identify an SQL Version
        Return New Version(V1.Major, V1.Minor).CompareTo(New Version(V2.Major, V2.Minor))

    End Function



    Private Sub StartProject()

        Try
            onStartupStepEvent(My.Resources.StartingProject)
            ' Any exception, not only access errors, triggers one check of the data file
            ' access rights and one retry. An exception from the retry leaves StartProject and
            ' ends Startup through its outer catch.
            ProjectManager.TryStartProject()

        Catch ex As AccessViolationException
            Log.Debug("Failed to Start Project due to {0}", ex)
            CheckDataBaseFiles(True)
            ProjectManager.TryStartProject()
        Catch ex As UnauthorizedAccessException
            Log.Debug("Failed to Start Project due to {0}", ex)
            CheckDataBaseFiles(True)
            ProjectManager.TryStartProject()
        Catch ex As Exception
            Log.Debug("Failed to Start Project due to {0}", ex)
            CheckDataBaseFiles(True)
            ProjectManager.TryStartProject()
        End Try

    End Sub

    Private Sub UpdateDatabase()

        Dim BatchConfigConnection As New SqlConnectionStringBuilder(Settings.BatchConfigConnection)

        'check if the databse is installed

        Try
            Using Connection As New SqlConnection(BatchConfigConnection.ConnectionString)
                Connection.Open()

            End Using
        Catch ex As SqlException
            ' 4060 is the SQL Server error for a database the login cannot open. Any other
            ' SqlException is treated as an unreachable server.
            If ex.Number = 4060 Then
                Log.Warning(String.Format("the database is not installed the requested database was {0} on server {1}", BatchConfigConnection.InitialCatalog, BatchConfigConnection.DataSource))

                Dim Dialog As New DatabaseNotAvailableDialog

                ' Invoke shows the dialog on the UI thread, because this code runs on a pool
                ' thread. It needs an open Main form and blocks until the dialog is closed.
                ' Startup continues afterwards either way.
                MainForm.Invoke(Sub()
                                    Dialog.ShowDialog()

                                End Sub)

            Else
                Log.Warning(String.Format("the database server is not available the requested database was {0} on server {1}", BatchConfigConnection.InitialCatalog, BatchConfigConnection.DataSource))

                Dim Dialog As New DatabaseServerNotAvailableDialog(BatchConfigConnection.DataSource)
                MainForm.Invoke(Sub()

                                    Dialog.ShowDialog()

                                End Sub)

            End If

        Catch ex As Exception

            Log.Warning(String.Format("the database server is not available the requested database was {0} on server {1}", BatchConfigConnection.InitialCatalog, BatchConfigConnection.DataSource))

            Dim Dialog As New DatabaseServerNotAvailableDialog(BatchConfigConnection.DataSource)
            MainForm.Invoke(Sub()

                                Dialog.ShowDialog()

                            End Sub)


        End Try
        'check if the database is Compatible for updates and so. Versions are checked and compatibility
        Dim BatchConfig As New BatchConfig(Settings.BatchConfigConnection)

        ' An incompatible version only warns. Startup carries on after the dialog closes.
        If Not BatchConfig.isCompatible Then
            Log.Warning("the BDE database is not compatible! the server versions is {0} and the required version is {1}", BatchConfig.GetVersion, BatchConfig.RequiredVersion)
            Dim Dialog As New DatabaseVersionCompatibilityWarningDialog(BatchConfig)
            MainForm.Invoke(Sub()
                                Dialog.ShowDialog()


                            End Sub)
        End If

    End Sub

    Private Sub UpdateProjectReports()
        If Not Settings.ProjectFile Is Nothing Then

            'Runs the Updatereports tool
            Dim ProcInf As New ProcessStartInfo(BxInstallation.GetBatchXpertCommandLineToolsPath + "BxUpdateReportTokens.exe", "-dir=""" & Settings.ProjectFile.ProjectPath.FullName & "\" & Settings.ProjectFile.ProjectPaths.ReportFilePath & """")
            ProcInf.CreateNoWindow = True
            ProcInf.WindowStyle = ProcessWindowStyle.Hidden
            ' WaitForExit has no timeout, so a hanging tool stalls startup while the lock is
            ' held.
            Process.Start(ProcInf).WaitForExit()

            If Settings.ProjectFile.DatabaseType = BatchXpertProjectFile.DatabaseStartupOption.Microsoft_SQL_20xx Then
                'Run updatereports for material database
                ProcInf.Arguments = "-sql"
                ' Arguments was replaced, not appended, so this second run gets -sql without
                ' -dir.
                Process.Start(ProcInf).WaitForExit()

            End If


        End If
    End Sub

    Private Sub CheckDataBaseFiles(Optional ByVal forceRepair As Boolean = False)


        Try

            Dim DatabaseDirectory As DirectoryInfo = Nothing

            If Not Settings.ProjectFile Is Nothing Then
                DatabaseDirectory = Settings.ProjectFile.ProjectPath
            ElseIf (New FileInfo(Settings.ProjectFileName)).Extension.ToLower = ".gpp" Then
                DatabaseDirectory = (New FileInfo(Settings.ProjectFileName)).Directory
            End If

            If DatabaseDirectory Is Nothing Then
                Exit Sub
            End If

            ' Elevated processes fix the rights in place. Other processes ask the user and
            ' launch BxFixACL.
            If Not FilesystemTools.GaldaTiaFileAccessesAreFixed(DatabaseDirectory) Then
                Log.Debug("Database ACL must be fixed")
                If UAC.IsElevatedProcess Then
                    Log.Debug("Running as Administrator. Fixing Database file ACL")
                    FilesystemTools.FixGaldaTiaFileAccesses(DatabaseDirectory)
                Else
                    Try
                        If Not FilesystemTools.GaldaTiaFileAccessesAreFixed(DatabaseDirectory) Then
                            Log.Debug("no Administrative Privileges. Requesting Admin Access from User")
                            If ShowVisuProjectACLWarning() = DialogResult.OK Then

                                ' Verb runas asks the shell for elevation, which needs
                                ' UseShellExecute, the default on this framework. If the
                                ' elevation prompt is declined, Process.Start throws and the
                                ' catch below logs it.
                                Dim Proc As Process = Process.Start(New ProcessStartInfo With {.Arguments = BxApplications.FixAcls.ConstructArguments(DatabaseDirectory.FullName), .FileName = BxInstallation.GetBatchXpertPath & "Tools\Commandline Tools\BxFixACL.exe", .Verb = "runas", .CreateNoWindow = True, .WindowStyle = ProcessWindowStyle.Hidden})
                                Proc.WaitForExit()

                                Log.Debug("BxFixACL exit code was: {0}", Proc.ExitCode)
                                ' Exit code 0 is read as success. Any other code is logged and
                                ' nothing more.
                                If Proc.ExitCode = 0 Then
                                    Log.Info("Fixed Database file Access control lists")
                                Else
                                    Log.Error("failed to fix  Database file Access control lists with exit code {0}", Proc.ExitCode)
                                End If

                            Else
                                Log.Debug("The user refused to repair the files")
                            End If
                        End If
                    Catch ex As Exception
                        Log.Error(ex)
                    End Try
                End If
            End If
        Catch ex As Exception
            ' All errors in this step are logged and swallowed, so access rights never stop
            ' startup from here.
            Log.Error(ex)
        End Try


    End Sub

    Private Sub CheckDatabase()
        Log.Debug("Check database integrity")


        onStartupStepEvent(My.Resources.CheckDatabaseIntegrity)

        Dim DatabaseIntact As Boolean = True

        Try

            Dim DBState As SQLTools.DatabaseState = SQLTools.GetDatabaseState(Settings.BatchConfigConnection)
            Log.Debug("Database state for BatchConfig was:   " & DBState.ToString())
            ' The first database that is not Intact throws, which skips the checks of the
            ' remaining ones. The catch below only logs, so startup continues.
            If Not DBState = SQLTools.DatabaseState.Intact Then
                Throw New Exception(My.Resources.DatabasesFailedIntegrityChecks)
            End If

            DBState = SQLTools.GetDatabaseState(Settings.BdeConnection)
            Log.Debug("Database state for BDE was: " & DBState.ToString())
            If Not DBState = SQLTools.DatabaseState.Intact Then
                Throw New Exception(My.Resources.DatabasesFailedIntegrityChecks)
            End If


            DBState = SQLTools.GetDatabaseState(Settings.MaterialConnection)
            Log.Debug("Database state for Material was: " & DBState.ToString())
            If Not DBState = SQLTools.DatabaseState.Intact Then
                Throw New Exception(My.Resources.DatabasesFailedIntegrityChecks)
            End If

        Catch ex As Exception
            Log.Error(ex)
            DatabaseIntact = False

        End Try

        Try

            'Set Databases Permissions

            Log.Debug("Set Default User Permissions")
            ' Permissions are set whether or not the integrity checks passed. Failures here
            ' are logged only.
            SeldaRio.SQL.SQLTools.SetStandardUserPermission(Settings.BatchConfigConnection)
            SeldaRio.SQL.SQLTools.SetStandardUserPermission(Settings.BdeConnection)
            SeldaRio.SQL.SQLTools.SetStandardUserPermission(Settings.MaterialConnection)

        Catch ex As Exception
            Log.Error(ex)

        End Try

        If DatabaseIntact AndAlso _
            Settings.StartupCheckDatabases Then

            Log.Info("check for Database Errors")

            'Run the sql repair console and return the information
            Dim SqlRepair As New System.IO.FileInfo(BxInstallation.GetBatchXpertCommandLineToolsPath + "SqlRepair.exe")

            Dim BatchConfigConnection As New SqlConnectionStringBuilder(Settings.BatchConfigConnection)

            Dim Proc As Process = Process.Start(New ProcessStartInfo(SqlRepair.FullName, "-connectionString=""" & BatchConfigConnection.ToString & """") With {.CreateNoWindow = True, .UseShellExecute = False})
            ' This waits at most 40 000 ms. After that SqlRepair is killed, and the wait for
            ' its end has no limit.
            Proc.WaitForExit(40000) '40 seconds

            If Not Proc.HasExited Then
                Log.Debug("SqlRepair did not finish its operation on time. Proceeding to terminate SqlRepair....")
                Proc.Kill()
                Proc.WaitForExit()
            End If
            If Proc.HasExited Then
                ' Only exit codes below -1 count as a failed repair, so -1 and above pass.
                ' Throwing here leaves CheckDatabase and aborts the rest of startup.
                If (Proc.ExitCode < -1) Then
                    Throw New Exception(My.Resources.DatabaseRepairFailed)
                End If
            Else
                Log.Debug("SqlRepair.exe did Not terminate! in 40 seconds")
            End If


        End If

    End Sub

    Private Sub StartVisualization()
        onStartupStepEvent(My.Resources.StartingVisualization)
        ' The flag is copied before every StartHMI, so a change between startups takes effect
        ' on the next one.
        HmiManager.DontStartProject = DontStartProject
        HmiManager.StartHMI()

    End Sub

#End Region

#Region "Shutdown Steps"

    Private Sub ShutdownVisualization()
        onStartupStepEvent(My.Resources.ShuttingDownVisualiztion)
        ' Errors are reported but swallowed, so the applications and the project are still
        ' shut down.
        Try
            HmiManager.ShutDownHMI()
        Catch ex As Exception
            Log.Error(ex)
            RaiseEvent ErrorOccoured(Me, New ExceptionThrownEventArgs(ex))
        End Try


    End Sub

    Private Sub ShutDownBatchXpertApplications()
        ' Without a loaded project this step is skipped, and running BatchXpert programs stay
        ' open.
        If Not Instance.CurrentProject Is Nothing Then
            Log.Info("Shutting down BatchXpert Applications")
            'Shut Down BatchXpert Applications
            onStartupStepEvent(My.Resources.ShuttingDownApplications)
            Dim InstallationDirectory As New DirectoryInfo(BxInstallation.GetBatchXpertPath)
            ' GetFiles with a pattern searches only the top directory, so programs under Tools
            ' are not matched.
            Dim Applications() As System.IO.FileInfo = InstallationDirectory.GetFiles("*.exe") ' to get only the BatchXperts executables

            Dim LauncherName As String = Process.GetCurrentProcess.ProcessName

            For Each CurrentProcess As Process In System.Diagnostics.Process.GetProcesses ' to get All processes running
                ' A process that ended since the list was taken has no name any more and is skipped.
                Dim ProcessName As String
                Try
                    ProcessName = CurrentProcess.ProcessName
                Catch ex As InvalidOperationException
                    Continue For
                End Try
                ' The launcher itself and the four named tools are left running. A process
                ' matches only when its name equals an executable's base name.
                If Not ProcessName = LauncherName Then 'do not close myself
                    If Not CurrentProcess.ProcessName = "BatchXpert Project Administration Tool" Then
                        If Not CurrentProcess.ProcessName = "BatchXpert SyncService" Then
                            If Not CurrentProcess.ProcessName = "BatchXpert Management Console" Then
                                If Not CurrentProcess.ProcessName = "Database Administration Tool" Then
                                    For Each CurrentFile As FileInfo In Applications 'iterate through all BatchXpert applicatoins
                                        If Path.GetFileNameWithoutExtension(CurrentFile.Name) = CurrentProcess.ProcessName Then 'if an BatchXpert process is running
                                            Log.Debug("Found process {0} running. Try to close its main Window", CurrentProcess.ProcessName)
                                            ' CloseMainWindow only requests closing. A process
                                            ' still running after 10 s is logged and left alive,
                                            ' and shutdown continues.
                                            CurrentProcess.CloseMainWindow()
                                            If Not CurrentProcess.WaitForExit(CInt(TimeSpan.FromSeconds(10).TotalMilliseconds)) Then
                                                Log.Warning("the process {0} did not shut down when requested, probably because there where unsaved changes", CurrentProcess.ProcessName)
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            Next

        End If
    End Sub

    Private Sub ShutdownProject()
        onStartupStepEvent(My.Resources.ShuttingDownProject)

        ProjectManager.ShutDownProject()
    End Sub

#End Region

#Region "UI interaction"


    ''' <summary>
    ''' returns the Visible Main Form
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private ReadOnly Property MainForm As Form
        Get
            ' This returns the first open form of type Main, or Nothing if none is open.
            ' Callers that Invoke on it need that form to exist.
            For Each MyForm As Form In Application.OpenForms
                If TypeOf (MyForm) Is Main Then
                    Return MyForm
                End If
            Next
            Return Nothing

        End Get
    End Property

    ''' <summary>
    ''' shows the warning that the project acl is not fittng
    ''' </summary>
    Private Function ShowVisuProjectACLWarning() As DialogResult
        Dim MainForm As Form = Me.MainForm

        ' From a worker thread this calls itself again through Invoke on the UI thread. With
        ' no Main form, the dialog is shown on the current thread without an explicit owner.
        If MainForm IsNot Nothing AndAlso MainForm.InvokeRequired Then
            Return MainForm.Invoke(New Func(Of DialogResult)(AddressOf ShowVisuProjectACLWarning))
        Else

            Dim UacWarning As New VisuProjectAclWarning

            Return UacWarning.ShowDialog(MainForm)

        End If
    End Function
    ''' <summary>
    ''' ask the user if he wants to upgrade the sql server
    ''' </summary>
    ''' <param name="ServerVersion">this is the greater version </param>
    ''' <param name="Fileversion">this is the smaler version</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ShowSQLUpgradeLWarning(ByVal ServerVersion As Version, ByVal Fileversion As Version) As DialogResult
        Dim MainForm As Form = Me.MainForm

        ' Same marshalling as ShowVisuProjectACLWarning. Both versions are passed through
        ' Invoke unchanged.
        If MainForm IsNot Nothing AndAlso MainForm.InvokeRequired Then
            Return MainForm.Invoke(New Func(Of Version, Version, DialogResult)(AddressOf ShowSQLUpgradeLWarning), ServerVersion, Fileversion)
        Else

            Dim UpgradeWarning As New ProjectSQLUpgradeWarning(ServerVersion, Fileversion)

            Return UpgradeWarning.ShowDialog(MainForm)

        End If

    End Function

#End Region

End Class
