' Runs the sync node's lifecycle. Start lets only one caller through its lock, builds the node
' info, empties the sync directory and reads the project ID from the batch config database. It
' then brings up, in order, the sync server host, server discovery, the two database sync
' managers, the file transfer host and the file sync manager; Close takes them down again. A
' 60-second watchdog timer calls Start while the service is idle and otherwise rechecks the
' project ID. The sync managers' events feed the statistics, and the public query functions hand
' off to those managers.
Imports SeldaRio.BatchXpert.Environment
Imports System.IO
Imports System.Threading
Imports Microsoft.Win32
Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.Logging
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.Timers
Imports System.ComponentModel

''' <summary>
''' Manages all the syncory aspects of the BatchXpert servers
''' </summary>
Public Class SyncService
	''' <summary>
	''' The logger is named after the runtime type, so a subclass logs under its own name.
	''' </summary>
	Dim _Log As New Logger(Me.GetType.Name)

	''' <summary>
	''' Clients reads its list from this host, and Start passes this instance to it on every start.
	''' </summary>
	Private WithEvents _SyncServerHost As New SyncServerHost
	Friend ReadOnly Property SyncServerHost() As SyncServerHost
		Get
			Return _SyncServerHost
		End Get
	End Property
	''' <summary>
	''' Its PublicDir is set to SyncDirectory on every start, so files placed there are what peers
	''' can download.
	''' </summary>
	Private _FileTransferHost As New FileTransferServiceHost
	''' <summary>
	''' _StartingUp and _Running together decide whether Start proceeds; _ShuttingDown keeps Close
	''' from running twice and keeps the watchdog from calling Start during teardown.
	''' </summary>
	Private _StartingUp As Boolean = False
	Private ReadOnly _StartLock As New Object
	<Category("Status")> _
	Public ReadOnly Property StartingUp() As Boolean
		Get
			Return _StartingUp
		End Get
	End Property
	Private _ShuttingDown As Boolean = False
	<Category("Status")> _
	Public ReadOnly Property ShuttingDown() As Boolean
		Get
			Return _ShuttingDown
		End Get
	End Property
	Private _Running As Boolean = False
	<Category("Status")> _
	Public ReadOnly Property Running() As Boolean
		Get
			Return _Running
		End Get
	End Property

	Private _DatabaseSyncStatistics As New SyncStatistics
	<Category("Status")> _
	Public ReadOnly Property DatabaseSyncStatistics() As SyncStatistics
		Get
			Return _DatabaseSyncStatistics
		End Get
	End Property
	Private _FileSyncStatistics As New SyncStatistics
	<Category("Status")> _
	Public ReadOnly Property FileSyncStatistics() As SyncStatistics
		Get
			Return _FileSyncStatistics
		End Get
	End Property
	Private _ProjectID As String
	<Category("Status")> _
	Public Property ProjectID() As String
		Get
			Return _ProjectID
		End Get
		Set(ByVal value As String)
			_ProjectID = value
		End Set
	End Property
	''' <summary>
	''' These connection strings are read from the settings singleton once, when the instance is
	''' constructed.
	''' </summary>
	Private _BatchConfig As String = GeneralBatchXpertSettings.Instance.BatchConfigConnection
	<Category("Settings")> _
	Public Property BatchConfig() As String
		Get
			Return _BatchConfig
		End Get
		Set(ByVal value As String)
			_BatchConfig = value
		End Set
	End Property
	Private _MaterialConfig As String = GeneralBatchXpertSettings.Instance.MaterialConnection
	<Category("Settings")> _
	Public Property MaterialConfig() As String
		Get
			Return _MaterialConfig
		End Get
		Set(ByVal value As String)
			_MaterialConfig = value
		End Set
	End Property
	Private _BDE As String = GeneralBatchXpertSettings.Instance.BdeConnection
	<Category("Settings")> _
	Public Property BDE() As String
		Get
			Return _BDE
		End Get
		Set(ByVal value As String)
			_BDE = value
		End Set
	End Property
	Private _UserConfig As String = GeneralBatchXpertSettings.Instance.UserConfigConnection
	<Category("Settings")> _
	Public Property UserConfig() As String
		Get
			Return _UserConfig
		End Get
		Set(ByVal value As String)
			_UserConfig = value
		End Set
	End Property
	''' <summary>
	''' The field and the property have no declared type, so they are Object holding a 60-second
	''' TimeSpan.
	''' </summary>
	Private _MaxSystemTimeDifference = TimeSpan.FromSeconds(60)
	<Category("Settings")> _
	Public Property MaxSystemTimeDifference() As Object
		Get
			Return _MaxSystemTimeDifference
		End Get
		Set(ByVal value As Object)
			_MaxSystemTimeDifference = value
		End Set
	End Property

	''' <summary>
	''' This directory is emptied on every Start and is shared by the file transfer host, the
	''' database sync managers and the file sync manager.
	''' </summary>
	Private _SyncDirectory As New DirectoryInfo(BxInstallation.GetDataSyncPath)
	<Category("Settings")> _
	Public Property SyncDirectory() As DirectoryInfo
		Get
			Return _SyncDirectory
		End Get
		Set(ByVal value As DirectoryInfo)
			_SyncDirectory = value
		End Set
	End Property
	Private _AutomaticServerRestart As Boolean = True
	<Category("Settings")> _
	Public Property AutomaticServerRestart() As Boolean
		Get
			Return _AutomaticServerRestart
		End Get
		Set(ByVal value As Boolean)
			_AutomaticServerRestart = value
			' The timer starts only while the service is running or starting; otherwise the
			' Finally block in Start turns it on at the next start.
			If _AutomaticServerRestart Then
				If Running Or StartingUp Then
					CheckServerRunningTimer.Start()
				End If
			Else
				CheckServerRunningTimer.Stop()
			End If
		End Set
	End Property
	''' <summary>
	''' A new SyncNodeInfo is built on every Start, so it reflects the state at the latest start.
	''' </summary>
	Private _NodeInfo As SyncNodeInfo
	<Category("Nodes")> _
	Public ReadOnly Property NodeInfo() As SyncNodeInfo
		Get
			Return _NodeInfo
		End Get
	End Property


	''' <summary>
	''' The interval is 60 seconds, which is 60000 ms. This System.Timers timer raises Elapsed on
	''' thread-pool threads, so its handler can run at the same time as Start or Close on other
	''' threads.
	''' </summary>
	Private CheckServerRunningTimer As New System.Timers.Timer(TimeSpan.FromSeconds(60).TotalMilliseconds)
	''' <summary>
	''' This untyped field holds the time of the last successful Open of the batch config database.
	''' CheckProjectID measures its five-minute grace period from it.
	''' </summary>
	Dim _LastDatabaseDate = Now

	''' <summary>
	''' Returns Nothing when there is no manager, otherwise that manager's current local database
	''' date.
	''' </summary>
	<Category("Status")> ReadOnly Property CurrentBatchConfigDate() As Date?
		Get
			If BatchConfigSync Is Nothing Then Return Nothing Else Return BatchConfigSync.CurrentLocalDatabaseDate
		End Get
	End Property

	<Category("Status")> ReadOnly Property CurrentMaterialConfigDate() As Date?
		Get
			If MatConfigSync Is Nothing Then Return Nothing Else Return MatConfigSync.CurrentLocalDatabaseDate
		End Get
	End Property

	Private _ServerConnectionManager As New DiscoveryAndServerChannelManager(Me)
	<Category("Nodes")> _
	Public ReadOnly Property Servers() As IEnumerable(Of SyncServerChannel)
		Get
			Return _ServerConnectionManager.Servers
		End Get
	End Property
	<Category("Nodes")> _
	Public ReadOnly Property Clients() As IEnumerable(Of SyncServerClient)
		Get
			' ToList gives the caller a snapshot instead of the host's live collection.
			Return _SyncServerHost.Clients.ToList
		End Get
	End Property

	Public Sub New()

		' Restart is wrapped in the single-argument shape that ThreadPool.QueueUserWorkItem needs.
		Dim ReactivateServerTask = Sub(a As Object) Restart()
		AddHandler SystemEvents.TimeChanged, Sub(sender As Object, e As EventArgs)
												 _Log.Info("System time was changed. Time is now {0}", Now)
												 ' Restart runs on a pool thread, so the system-event
												 ' handler returns without waiting for teardown and
												 ' start-up.
												 ThreadPool.QueueUserWorkItem(ReactivateServerTask)
											 End Sub

		AddHandler CheckServerRunningTimer.Elapsed, Sub(sender As Object, e As ElapsedEventArgs)
														' The service is started only when fully idle. While
														' it runs, each tick rechecks the project ID
														' instead, which may trigger a restart.
														If Not Running And Not StartingUp And Not ShuttingDown Then
															Start()
														Else
															CheckProjectID()
														End If
														' Stopping and then starting the timer resets the
														' countdown, so the next tick comes a full interval
														' after this handler ends.
														CheckServerRunningTimer.Stop()
														CheckServerRunningTimer.Start()
													End Sub
	End Sub
	Public Sub Start()
		Try
			' Only the test-and-set of _StartingUp is locked. This is enough to let just one of
			' the watchdog tick, a time-change restart and a manual Start proceed.
			SyncLock _StartLock
				If _StartingUp Or Running Then Return
				_StartingUp = True
			End SyncLock
			_Log.Info("Starting up Sync Service...")

			_NodeInfo = New SyncNodeInfo
			_Log.Debug("Starting {0}", NodeInfo.ToString)
			_Log.Debug("Sql Server Version was {0}", _NodeInfo.SqlServerVersion)
			_Log.Debug("Current System time is {0}", Now.ToString)
			ClearSyncDirectory()
			LoadProjectID()

			StartUpSyncServerHost()
			StartUpServerDiscovery()
			StartUpDatabaseSyncronization()
			StartUpFileTransferHost()
			StartUpFileSyncronization()

			_Running = True
			_StartingUp = False
			_Log.Info("Sync Service Started")
		Catch ex As Exception
			' _Running is set to True on purpose, because Close returns early when the service is
			' not running. With the flag set, Close tears down whatever had already started and
			' then clears the flag.
			_Running = True
			_StartingUp = False
			Close()
			_Log.Critical("Failed to start up server: {0}", ex)
		Finally
			' Even after a failure the watchdog is started, so the next tick, 60 s later, finds
			' the service idle and retries Start.
			If AutomaticServerRestart Then CheckServerRunningTimer.Start()
		End Try
	End Sub
	Public Sub Close()
		Try
			' This guard is not locked. Close does not restart the watchdog, so after a plain
			' Close the service stays down until Start, FailAndScheduleRestart or the
			' AutomaticServerRestart setter turns the timer on again.
			If Not Running Or _ShuttingDown Then Return
			_ShuttingDown = True

			CheckServerRunningTimer.Stop()

			_Log.Info("Shutting down Sync Service...")
			ShutdownServerDiscovery()
			ShutDownSyncServerHost()
			ShutDownDatabaseSynchronization()
			ShutDownFileTransferHost()
			ShutDownFileSynchronization()

			_Running = False
			_ShuttingDown = False
			_Log.Info("Sync Service is fully shut down")
		Catch ex As Exception
			' The flags are reset even when teardown fails partway, so a later Start is not
			' blocked.
			_Running = False
			_ShuttingDown = False
			_Log.Critical("Failed to Shut down server: {0}", ex)
		End Try
	End Sub
	''' <summary>
	''' Close stops the watchdog, so it is restarted here whatever AutomaticServerRestart says. Its
	''' tick one interval later finds the service idle and calls Start.
	''' </summary>
	Friend Sub FailAndScheduleRestart()
		_Log.Warning("Shutting down and scheduling restart in {0}", TimeSpan.FromMilliseconds(CheckServerRunningTimer.Interval).ToString)
		Close()
		CheckServerRunningTimer.Stop()
		CheckServerRunningTimer.Start()
	End Sub
	Public Sub Restart()
		_Log.Info("Restarting Sync Service")
		' If a shutdown is already under way, Close is skipped. Start then returns at once if
		' _Running is still True.
		If Running And Not _ShuttingDown Then
			Close()
		End If
		Start()
	End Sub

#Region "common setup tasks"
	Private Sub StartUpSyncServerHost()
		_SyncServerHost.Start(Me)
	End Sub
	Private Sub ShutDownSyncServerHost()
		' The host is closed before the outgoing server channels. A failed Disconnect is only
		' logged, so the remaining channels are still disconnected.
		_SyncServerHost.Close()
		For Each Server In Servers
			Try
				Server.Disconnect()
			Catch ex As Exception
				_Log.Warning("Failed to disconnect Server channel Gracefully. {0}", ex)
			End Try
		Next
	End Sub

	Public Function GetLastDatabaseChange(ByVal dataBaseName As String) As Date
		' This is called on the DatabaseSyncManager type, not on one of the two instances.
		Return DatabaseSyncManager.GetLastDatabaseChange(dataBaseName)
	End Function

	Public Function RequestDatabaseBackup(ByVal dataBaseName As String) As BackupedFileName
		Return DatabaseSyncManager.RequestDatabaseBackup(dataBaseName)
	End Function
	Private Sub StartUpFileTransferHost()
		_FileTransferHost.Settings.PublicDir = SyncDirectory
		_FileTransferHost.Start()
	End Sub
	Private Sub ShutDownFileTransferHost()
		_FileTransferHost.Close()
	End Sub
	''' <summary>
	''' The project ID is read from the PROJECT_NAME row. A failure here propagates, so Start aborts
	''' and logs it as critical.
	''' </summary>
	Private Sub LoadProjectID()
		Dim Conn As New SqlConnection(BatchConfig)
		Try
			Dim SqlString = "Select VALUE from PROJECT_INFORMATION Where [KEY]='PROJECT_NAME'"
			Dim Command As New SqlCommand(SqlString, Conn)
			Conn.Open()
			_ProjectID = CStr(Command.ExecuteScalar)
			_LastDatabaseDate = Now
			_Log.Info("Current Project id is: {0}", ProjectID)
		Catch ex As SqlException
			' The two SQL errors whose messages say the project database was not found become an
			' ApplicationException with a readable message.
			If ex.Class = 11 And ex.Number = 4060 Then
				Throw New ApplicationException("Project database was not found. No project started")
			ElseIf ex.Class = 20 And ex.Number = 233 Then
				Throw New ApplicationException("Project database was not found. No project started, or SQL-Server is not Running")
			Else
				' A sibling Catch does not catch an exception rethrown from this Catch block, so
				' rethrown SqlExceptions are not logged here; Start logs them.
				Throw
			End If
		Catch ex As Exception
			_Log.Error("Failed to load Project ID from server with error {0}", ex)
			Throw
		Finally
			' The connection is closed whether or not Open or the query succeeded.
			Conn.Close()
		End Try
	End Sub
#End Region

	''' <summary>
	''' Files at every depth are deleted first, then each top-level directory with its contents.
	''' Errors are only logged, so a locked file does not stop Start.
	''' </summary>
	Private Sub ClearSyncDirectory()
		_Log.Debug("Clearing sync Directory {0}", SyncDirectory.FullName)
		Try
			If Not SyncDirectory.Exists Then
				SyncDirectory.Create()
				_Log.Debug("Create sync directory '{0}'", SyncDirectory.FullName)
			Else
				For Each Child In SyncDirectory.GetFiles("*.*", SearchOption.AllDirectories)
					If Child.Exists Then Child.Delete()
				Next
				For Each Child In SyncDirectory.GetDirectories("*", SearchOption.TopDirectoryOnly)
					If Child.Exists Then Child.Delete(True)
				Next
			End If
		Catch ex As Exception
			_Log.Error("Failed to clear sync Directory Content {0}", ex)
		End Try
	End Sub
	''' <summary>
	''' The timestamp is updated right after Open, before the query, so a query that fails on a
	''' reachable server still counts as contact. On any exception a restart is scheduled only once
	''' five minutes have passed since the last successful Open. For example, a failure four minutes
	''' after it is ignored, while one six minutes after it restarts the service.
	''' </summary>
	Private Sub CheckProjectID()
		Dim Conn As New SqlConnection(BatchConfig)
		Try
			Dim SqlString = "Select VALUE from PROJECT_INFORMATION Where [KEY]='PROJECT_NAME'"
			Dim Command As New SqlCommand(SqlString, Conn)
			Conn.Open()
			_LastDatabaseDate = Now
			Dim CurrentProjectID = CStr(Command.ExecuteScalar)


			' VB string comparison treats Nothing and "" as equal here. Any other difference means
			' the database now belongs to another project, so the node shuts down and restarts to
			' reload it.
			If ProjectID <> CurrentProjectID Then
				_Log.Error("Project ID changed. before {0} and now is {1}", ProjectID, CurrentProjectID)
				FailAndScheduleRestart()
			End If
		Catch ex As Exception
			If CType(Now.Subtract(_LastDatabaseDate), TimeSpan) > TimeSpan.FromMinutes(5) Then
				_Log.Error("Database could not be found anymore")
				FailAndScheduleRestart()
			End If
		Finally
			Conn.Close()
		End Try
	End Sub
	Public Event ServerRejected As EventHandler(Of ServerRejectedEventArgs)
	Private Sub StartUpServerDiscovery()
		' The handler is attached on every start and detached in ShutdownServerDiscovery, so
		' repeated restarts do not stack duplicate handlers.
		AddHandler _ServerConnectionManager.ServerRejected, AddressOf OnServerRejected
		_ServerConnectionManager.Start()
	End Sub
	Private Sub ShutdownServerDiscovery()
		_ServerConnectionManager.Close()
		RemoveHandler _ServerConnectionManager.ServerRejected, AddressOf OnServerRejected
	End Sub
	Private Sub OnServerRejected(ByVal sender As Object, ByVal e As ServerRejectedEventArgs)
		RaiseEvent ServerRejected(Me, e)
	End Sub
	''' <summary>
	''' Shared by all instances and keyed by URI text, it holds the last message logged for each
	''' URI. LogErrorOnce skips a repeat of that exact message, and a different message is logged
	''' and replaces it. LogConnectionSuccessful removes the entry, so the next error for that URI
	''' is logged again.
	''' </summary>
	Private Shared LoggedErrors As New Dictionary(Of String, String)
	Private Sub LogErrorOnce(ByVal Uri As Uri, ByVal Message As String)
		If LoggedErrors.ContainsKey(Uri.ToString) AndAlso LoggedErrors(Uri.ToString) = Message Then
			Return
		End If
		_Log.Error(Message)
		LoggedErrors(Uri.ToString) = Message
	End Sub
	Private Sub LogConnectionSuccessful(ByVal Uri As Uri)
		_Log.Debug("connected to server '{0}' with URI '{1}' ", NodeInfo.HostName, Uri.ToString)
		If LoggedErrors.ContainsKey(Uri.ToString) Then
			LoggedErrors.Remove(Uri.ToString)
		End If
	End Sub
	Private Sub LogServerList()
		' Builds a list of the connected servers' host names separated by semicolons.
		Dim ServerString As String = ""
		For Each Server In Servers
			ServerString &= Server.NodeInfo.HostName & "; "
		Next
		_Log.Debug("all currently connected servers are: {0}", ServerString.TrimEnd(";"c))
	End Sub

#Region "Database syncronization"
	''' <summary>
	''' The two managers are created during field initialisation, after the connection-string fields
	''' above are already set. The same instances are started and stopped on each restart cycle.
	''' </summary>
	Private BatchConfigSync As New DatabaseSyncManager(Me, BatchConfig)
	Private MatConfigSync As New DatabaseSyncManager(Me, MaterialConfig)
	Private VisuFileSync As New FileSyncManager(Me)

	Private Sub StartUpDatabaseSyncronization()
		' The shared sync directory is assigned before either manager starts.
		DatabaseSyncManager.SyncDirectory = SyncDirectory

		BatchConfigSync.Start()
		AddHandler BatchConfigSync.LocalDatabaseActualized, AddressOf OnDataBaseActualized

		MatConfigSync.Start()
		AddHandler MatConfigSync.LocalDatabaseActualized, AddressOf OnDataBaseActualized
	End Sub
	Private Sub ShutDownDatabaseSynchronization()
		BatchConfigSync.Stop()
		RemoveHandler BatchConfigSync.LocalDatabaseActualized, AddressOf OnDataBaseActualized

		MatConfigSync.Stop()
		RemoveHandler MatConfigSync.LocalDatabaseActualized, AddressOf OnDataBaseActualized
	End Sub
	Private Sub OnDataBaseActualized(ByVal sender As Object, ByVal e As DatabaseSyncManager.DatabaseActualizedEventArgs)
		ActualizeDatabaseStatistics(e.Database, e.HostName)
	End Sub
	''' <summary>
	''' SyncCount counts events from both databases. BytesReceived is not incremented but recomputed
	''' from the two managers' running totals.
	''' </summary>
	Private Sub ActualizeDatabaseStatistics(ByVal DatabaseName As String, ByVal ServerName As SyncNodeInfo)
		DatabaseSyncStatistics.LastSync = Now
		DatabaseSyncStatistics.LastSyncDatabase = DatabaseName
		DatabaseSyncStatistics.LastSyncMaster = ServerName
		DatabaseSyncStatistics.SyncCount += 1
		DatabaseSyncStatistics.BytesReceived = BatchConfigSync.BytesRecived + MatConfigSync.BytesRecived
		_Log.Debug("Actualized Database " & DatabaseSyncStatistics.ToString)
	End Sub
#End Region

#Region "File syncronization"
	Private Sub StartUpFileSyncronization()
		VisuFileSync.SyncDirectory = SyncDirectory
		VisuFileSync.Start()
		AddHandler VisuFileSync.LocalFileActualized, AddressOf OnLocalFileActualized
	End Sub
	Private Sub ShutDownFileSynchronization()
		VisuFileSync.Stop()
		RemoveHandler VisuFileSync.LocalFileActualized, AddressOf OnLocalFileActualized
	End Sub
	Private Sub OnLocalFileActualized(ByVal sender As Object, ByVal e As FileSyncManager.LocalFileActualizedEventArgs)
		ActualizeFileStatistics(e.FileName, e.HostName)
	End Sub
	Private Sub ActualizeFileStatistics(ByVal Filename As String, ByVal ServerName As SyncNodeInfo)
		FileSyncStatistics.LastSync = Now
		' The statistics type is shared with the database sync, so the file name is stored in
		' LastSyncDatabase.
		FileSyncStatistics.LastSyncDatabase = Filename
		FileSyncStatistics.LastSyncMaster = ServerName
		FileSyncStatistics.SyncCount += 1
		' Only the file sync manager's running total counts here.
		FileSyncStatistics.BytesReceived = VisuFileSync.BytesRecived
		_Log.Debug("Actualized Database " & FileSyncStatistics.ToString)
	End Sub

	''' <summary>
	''' This and the next three functions pass the file operations of ISyncServer to the file sync
	''' manager.
	''' </summary>
	Public Function GetLastFileChange(ByVal fileName As String) As Date
		Return VisuFileSync.GetLastFileChange(fileName)
	End Function

	Public Function RequestFileBackup(ByVal fileName As String) As BackupedFileName
		Return VisuFileSync.RequestFileBackup(fileName)
	End Function

	Public Function GetLastDirectoryChange(ByVal fileName As String) As Date
		Return VisuFileSync.GetLastDirectoryChange(fileName)
	End Function

	Public Function RequestDirectoryBackup(ByVal fileName As String) As BackupedFileName()
		Return VisuFileSync.RequestDirectoryBackup(fileName)
	End Function

#End Region

End Class

''' <summary>
''' LastSync stays Nothing until the first sync event.
''' </summary>
Public Class SyncStatistics
	Public Property LastSync As Date?
	Public Property LastSyncMaster As SyncNodeInfo = Nothing
	Public Property LastSyncDatabase As String = ""
	Public Property SyncCount As Integer = 0

	Public Property BytesReceived As Long = 0

	Public Overrides Function ToString() As String
		' Bytes are shown in MB to one decimal place. For example, 5242880 / 1024 / 1024 gives
		' 5.0, because VB's / operator always divides as floating point.
		Return String.Format("'{0}' from '{1}'. In total loaded {2:N1} MB and the Sync count was {3}'", LastSyncDatabase, LastSyncMaster, BytesReceived / 1024 / 1024, SyncCount)
	End Function
End Class
