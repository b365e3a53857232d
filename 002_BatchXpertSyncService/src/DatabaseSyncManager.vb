' Keeps one local SQL Server database in step with the newest copy held by other sync nodes, and
' also serves backups to other nodes. Start begins local change tracking and a background thread
' that, every ActualizationIntervall, asks each open server channel for its last change date. It
' then requests a backup from the newest server, downloads it in fragments into SyncDirectory and
' restores it. The shared members are the serving side: a backup is built asynchronously under a
' date-stamped name, so requesters get Nothing until it exists and retry on a later pass.
Imports SeldaRio.Logging
Imports System.ServiceModel
Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert.Configuration

Public Class DatabaseSyncManager
    Private Shared _Log As New Logger("DatabaseSyncManager")
    Private _DBChangeTracker As DatabaseChangeTracker
    Private _DBName As String
    Private _Running As Boolean = False
    Private _SyncService As SyncService
    ''' <summary>
    ''' Counts decoded bytes across all transfers since the last Start; it is only reset there.
    ''' </summary>
    Private _BytesRecived As Long

    Public Class DatabaseActualizedEventArgs
        Inherits EventArgs
        Public HostName As SyncNodeInfo
        Public Database As String
    End Class

    Public Property Running() As Boolean
        Get
            Return _Running
        End Get
        Set(value As Boolean)
            _Running = value
        End Set
    End Property

    Private Property SyncService As SyncService
        Get
            Return _SyncService
        End Get
        Set(value As SyncService)
            _SyncService = value
        End Set
    End Property

    Public ReadOnly Property BytesRecived As Long
        Get
            Return _BytesRecived
        End Get
    End Property

    Public Property ConString As String
        Get
            Return _DBChangeTracker.ConString
        End Get
        Set(value As String)
            ' The catalog name becomes _DBName, which is used for every server request, backup
            ' name and log line; with the single-argument constructor it stays Nothing until this
            ' is set.
            Me._DBChangeTracker.ConString = value
            Dim ConStringBuilder As New SqlConnectionStringBuilder(value)
            _DBName = ConStringBuilder.InitialCatalog
        End Set
    End Property

    Public Sub New(Sync As SyncService, sql As String)
        Me.New(Sync)
        Me.ConString = sql
    End Sub
    Public Sub New(Sync As SyncService)
        Me._SyncService = Sync
        Me._DBChangeTracker = New DatabaseChangeTracker
    End Sub

    Public Sub Start()
        ' A second Start while running does nothing, so only one actualization thread is launched.
        If Not Me.Running Then
            Me._Running = True
            ' reset Property
            Me._BytesRecived = 0
            BeginLocalDatabaseChangeTracking()
            BeginActualizeDatabase()
        End If
    End Sub

    ''' <summary>
    ''' Stop does not check Running: the wait handle starts signalled, so stopping a manager that
    ''' never started returns at once.
    ''' </summary>
    Public Sub [Stop]()
        StopLocalDatabaseChangeTracking()
        StopActualizeDatabase()
        Me._Running = False
    End Sub

    Public ReadOnly Property CurrentLocalDatabaseDate() As Date?
        Get
            ' Nothing here, either from a missing tracker or an unknown date, makes
            ' FindCurrentDatabase skip the pass.
            Return Me._DBChangeTracker?.DatabaseChangeDate
        End Get
    End Property


    Public Sub BeginLocalDatabaseChangeTracking()
        Try
            Me._DBChangeTracker.Start()
            AddHandler _DBChangeTracker.DatabaseChanged, AddressOf OnDatabaseChanged
            _Log.Debug("started Database Change tracker for database '{0}'", Me._DBName)
        Catch ex As Exception
            _Log.Error("Error while starting Database Synchronization for '{0}' with error: {1}", Me._DBName, ex)
        End Try
    End Sub

    Public Sub StopLocalDatabaseChangeTracking()
        Try
            If Me._DBChangeTracker IsNot Nothing Then
                Me._DBChangeTracker.[Stop]()
                RemoveHandler _DBChangeTracker.DatabaseChanged, AddressOf OnDatabaseChanged
            End If
            _Log.Debug("stopped Database Change tracker for database '{0}'", Me._DBName)
        Catch ex As Exception
            _Log.Error("Error while stopping Database Synchronization for '{0}' with error: {1}", Me._DBName, ex)
        End Try
    End Sub

    Public Event LocalDatabaseActualized As EventHandler(Of DatabaseActualizedEventArgs)


    Private _ActualizationIntervall As TimeSpan = TimeSpan.FromMinutes(1)
    Public Property ActualizationIntervall As TimeSpan
        Get
            Return Me._ActualizationIntervall
        End Get
        Set(value As TimeSpan)
            Me._ActualizationIntervall = value
        End Set
    End Property

    Dim _ActualizeThread As Threading.Thread
    ''' <summary>
    ''' Signalled while no actualization thread is running; ActualizeDatabase resets it on entry and
    ''' sets it on exit, so Begin and Stop can wait for a previous thread to finish.
    ''' </summary>
    Private _ActualizeShutDownWaitHandle As Threading.EventWaitHandle = New Threading.EventWaitHandle(True, Threading.EventResetMode.ManualReset)
    Dim _ActualizeCTs As Threading.CancellationTokenSource = New Threading.CancellationTokenSource

    Private Sub BeginActualizeDatabase()
        Me._ActualizeShutDownWaitHandle.WaitOne()

        _ActualizeThread = New Threading.Thread(AddressOf ActualizeDatabase)
        ' A fresh token source is needed for each thread, because the previous one may already be
        ' cancelled by StopActualizeDatabase.
        Me._ActualizeCTs = New Threading.CancellationTokenSource
        _ActualizeThread.Start(Me._ActualizeCTs.Token)
    End Sub

    Private Sub StopActualizeDatabase()
        Me._ActualizeCTs.Cancel()
        Me._ActualizeShutDownWaitHandle.WaitOne()
        Me._ActualizeThread = Nothing
    End Sub

    Public Sub ActualizeDatabase(ct As System.Threading.CancellationToken)
        Me._ActualizeShutDownWaitHandle.Reset()
        _Log.Info("Started Sync Service Database for database {0}", Me._DBName)
        ' The loop ends when Running is cleared or the token is cancelled; either way the wait
        ' handle is set at the end.
        While Me.Running
            If ct.IsCancellationRequested Then Exit While
            Try
                Dim Server As SyncServerChannel = FindCurrentDatabase()
                If Server IsNot Nothing Then
                    _Log.Info("More Current '{1}' database detected on server {0}", Server.NodeInfo.HostName, Me._DBName)
                    ActualizeDatabaseFrom(Server)
                End If
            Catch e As Threading.ThreadAbortException
                Exit While
            Catch ex As Exception
                _Log.Error(ex)
            Finally
                ' Sleeps for the interval (60000 ms with the default of one minute) but wakes at
                ' once when the token is cancelled, so Stop does not wait out a full interval.
                ct.WaitHandle.WaitOne(CInt(ActualizationIntervall.TotalMilliseconds))
            End Try
        End While
        _Log.Debug("Database Actualization stopped for database {0}", Me._DBName)
        Me._ActualizeShutDownWaitHandle.Set()
    End Sub

    Private Function FindCurrentDatabase() As SyncServerChannel
        ' The local date is the baseline a server must beat; it is raised for each better server,
        ' so the newest strictly later date wins.
        Dim LocalDatabaseDate As Date? = Me.CurrentLocalDatabaseDate
        If Not LocalDatabaseDate.HasValue Then
            _Log.Debug("Local Database change time could not be determined for database '{0}'", Me._DBName)
            Return Nothing
        End If

        Dim MoreCurrentServerChannel As SyncServerChannel = Nothing
        ' Example: local 10:00, server A reports 10:05, server B 10:03, so A is chosen; a server
        ' reporting exactly 10:00 is never chosen.
        For Each Server As SyncServerChannel In Me.SyncService.Servers
            If Server.State <> System.ServiceModel.CommunicationState.Opened Then
                _Log.Debug("Encountered Unavailable ServerChannel while actualizing Database. The servers state was {0}", Server.State.ToString)
                Continue For
            End If
            Dim servers_last_db_change As Date = Server.SyncServer.GetLastDatabaseChange(Me._DBName)
            If servers_last_db_change > LocalDatabaseDate Then
                ' this server has a more current version. update requiered
                MoreCurrentServerChannel = Server
                LocalDatabaseDate = servers_last_db_change
            End If
        Next

        Return MoreCurrentServerChannel
    End Function


    Private Sub ActualizeDatabaseFrom(Server As SyncServerChannel)
        Dim ftc As FileTransferChannel = Nothing
        Try
            Dim file As BackupedFileName = Server.SyncServer.RequestDatabaseBackup(Me._DBName)
            ' Nothing means the server has only just queued the backup; this pass ends and the
            ' next interval asks again. The Finally block still runs on this exit.
            If file Is Nothing Then Exit Sub

            _Log.Debug("Starting to actualize database '{1}' from server '{0}'", Server.NodeInfo.HostName, Me._DBName)
            ftc = New FileTransferChannel
            _Log.Debug("Connecting to File transfer Service...")
            Dim Connection As IFileTransferService = ftc.Connect(Server.NodeInfo.HostName, Server.NodeInfo.FileTransferPort)

            Dim syncRoot As String = IO.Path.GetFullPath(Me.SyncDirectory.FullName)
            ' The trailing separator keeps the prefix check below from accepting a sibling folder,
            ' for example ...\Data Sync2, when the root is ...\Data Sync.
            If Not syncRoot.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
                syncRoot += IO.Path.DirectorySeparatorChar
            End If
            Dim targetFilename As String = IO.Path.GetFullPath(IO.Path.Combine(syncRoot, file.BackupName))
            ' Rejects backup names such as ..\x.bak that resolve outside the sync directory after
            ' normalisation.
            If Not targetFilename.StartsWith(syncRoot, StringComparison.OrdinalIgnoreCase) Then
                Throw New InvalidOperationException(String.Format("Backup file name '{0}' does not resolve to a location inside the sync directory", file.BackupName))
            End If

            ' make sure target directory exists
            If Not Me.SyncDirectory.Exists Then
                Me.SyncDirectory.Create()
            End If

            TransferFile(Connection, file.BackupName, targetFilename)

            ftc.Disconnect()
            _Log.Info("Database backup file transfered successfully to {0}", targetFilename)

            'from this point on, we need to prevent the database from being actualized again, since we
            'are about to induce a database change by actualizing the current database.
            Me._DBChangeTracker.Stop()

            _Log.Debug("Starting to restore database {0}", Me._DBName)
            SeldaRio.SQL.SQLTools.RestoreDatabaseFromFile(Me.ConString, targetFilename)
            _Log.Info("Database {0} successfully Actualized", Me._DBName)

            ' Only raised after a successful restore; handlers run on the actualization thread.
            RaiseEvent LocalDatabaseActualized(Me, New DatabaseActualizedEventArgs With {.Database = Me._DBName, .HostName = Server.NodeInfo})
        Catch tae As Threading.ThreadAbortException
            Throw
        Catch ex As Exception
            _Log.Error("Failed to Actualize database {2} from server {0} with error {1}", Server.NodeInfo.HostName, ex, Me._DBName)
            If ftc IsNot Nothing Then ftc.Disconnect()
        Finally
            ' Runs on every outcome, so change tracking resumes after the restore, after a failure
            ' and after the early exit when no backup was ready.
            Me._DBChangeTracker.Start()
        End Try
    End Sub

    ''' <summary>
    ''' The first fragment comes from BeginFileDownload and carries the token; later fragments are
    ''' fetched with that token until one reports MoreData as False. Each fragment's data arrives
    ''' Base64-encoded and is decoded before writing.
    ''' </summary>
    Private Sub TransferFile(srv As IFileTransferService, sourceFileName As String, destinationFilename As String)
        _Log.Debug("Beginning to transfer file '{0}' from server", sourceFileName)
        Dim FirstFragment As FileFragment = srv.BeginFileDownload(sourceFileName)
        Dim targetfile As New IO.FileInfo(destinationFilename)
        ' Closed also when a fragment fails, so the next transfer can write the file again.
        Using TargetStream As IO.FileStream = targetfile.Create()

            Dim data As Byte()
            data = Convert.FromBase64String(FirstFragment.DataBase64)
            TargetStream.Write(data, FirstFragment.FragmentOffset, data.Length)
            _BytesRecived += data.Length
            While FirstFragment.MoreData
                FirstFragment = srv.DownloadFragment(FirstFragment.token)
                data = Convert.FromBase64String(FirstFragment.DataBase64)
                TargetStream.Write(data, 0, data.Length)
                _BytesRecived += data.Length
            End While
        End Using
        _Log.Debug("Transfer finished for file '{0}' from server and saved as '{1}'", sourceFileName, destinationFilename)
    End Sub


    ''' <summary>
    ''' The Directory used to store Database backups in
    ''' </summary>
    Public Shared Property SyncDirectory As IO.DirectoryInfo = New IO.DirectoryInfo("C:\Daten\Transfer\Data Sync")


    ''' <summary>
    ''' Gets the last database change Date by determining the Backup file Date. This Date is used by clients
    ''' to determine wether the database is to be updated from the Sync server
    ''' </summary>
    Public Shared Function GetLastDatabaseChange(dataBaseName As String) As Date

        Dim ConStringBuilder = New SqlConnectionStringBuilder(GeneralBatchXpertSettings.Instance.BatchConfigConnection)
        ConStringBuilder.InitialCatalog = dataBaseName

        Dim change_date = DatabaseChangeTracker.GetLastDatabaseChangeDate(ConStringBuilder.ToString)
        If change_date.HasValue Then
            Return change_date.Value
        Else
            Return New Date
        End If
    End Function

    Private Shared _BackupingLock As Object = New Object

    ''' <summary>
    ''' Creates backups of the requested Database and returns a file info that can be used to transfer the file to the 
    ''' caller once the Backup has finished. If the file is already being created or exists from a previous call, then that file
    ''' is returned. Otherwise a file is created for historical retrieval and automatically deleted.
    ''' </summary>
    Public Shared Function RequestDatabaseBackup(dataBaseName As String) As BackupedFileName
        Try
            Dim file = GetCurrentBackupFileName(dataBaseName)
            If file.Exists Then
                Return BackupedFileName.FromFileInfo(file)
            Else

                _Log.Debug("An backup for database '{0}' is being requested. Triggering Backup Process", dataBaseName)
                Threading.ThreadPool.QueueUserWorkItem(Sub(a) CreateBackup(a), dataBaseName)
                Return Nothing
            End If
        Catch ex As Exception
            _Log.Error("Error while starting to create an Backup for database '{0}' with error: {1}", dataBaseName, ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Gets the currently valid file Name for the database Backup file for the given database.
    ''' </summary>
    Private Shared Function GetCurrentBackupFileName(databaseName As String) As IO.FileInfo
        ' A newer change date gives a new file name, which is what makes older backups obsolete.
        Dim backupDate = GetLastDatabaseChange(databaseName)

        Dim fileName As String = databaseName + ".bak"
        fileName = SeldaRio.FileSystem.FileTools.ApendFileNameDate(fileName, backupDate)

        Dim backupfile As New IO.FileInfo(IO.Path.Combine(SyncDirectory.FullName, fileName))
        Return backupfile
    End Function

    ''' <summary>
    ''' Deletes both finished .bak files and partial .tmp files for the database; files still locked
    ''' raise IOException and are left for a later call.
    ''' </summary>
    Private Shared Sub DeleteObsoleteBackups(databaseName As String)
        If SyncDirectory.Exists Then
            _Log.Debug("Removing all files in the Backup directory for database '{0}'", databaseName)
            For Each backup As IO.FileInfo In SyncDirectory.GetFiles($"{databaseName}*.bak")
                Try
                    backup.Delete()
                Catch ioe As IO.IOException
                    _Log.Debug("failed to delete obsolete backup file '{0}'. It was either being transfered to an client or being created. the error was {1}", backup.Name, ioe)
                Catch ex As Exception
                    _Log.Error("Error while deleting obsolete database backups for database '{0}' with error: {1}", databaseName, ex)
                End Try
            Next
            For Each backup As IO.FileInfo In SyncDirectory.GetFiles($"{databaseName}*.tmp")
                Try
                    backup.Delete()
                Catch ioe As IO.IOException
                    _Log.Debug("failed to delete obsolete backup file '{0}'. It was either being transfered to an client or being created. the error was {1}", backup.Name, ioe)
                Catch ex As Exception
                    _Log.Error("Error while deleting obsolete database backups for database '{0}' with error: {1}", databaseName, ex)
                End Try
            Next
        End If
    End Sub


    Private Shared Sub CreateBackup(databaseName As String)
        Try
            If Not SyncDirectory.Exists Then
                SyncDirectory.Create()
            End If
            'making sure that the Backup was actually deleted on disk
            Threading.Thread.Sleep(TimeSpan.FromMinutes(1))

            ' The lock is shared by all databases, so only one backup runs at a time. The
            ' existence check inside it makes duplicate queued requests for the same change date
            ' do nothing.
            SyncLock _BackupingLock
                Dim backupfile As IO.FileInfo = GetCurrentBackupFileName(databaseName)
                If backupfile.Exists Then Exit Sub

                DeleteObsoleteBackups(databaseName)
                _Log.Debug("Creating Backup for Database {0}", databaseName)
                Dim ConStringBuilder As New SqlConnectionStringBuilder(GeneralBatchXpertSettings.Instance.BatchConfigConnection)
                ConStringBuilder.InitialCatalog = databaseName

                ' to ensure that the backup was completed by the time the client begins to transfer it, first create an tmp file
                ' and then rename it after it was created.
                Dim tmpfile As New IO.FileInfo(IO.Path.ChangeExtension(backupfile.FullName, ".tmp"))
                Try
                    SeldaRio.SQL.SQLTools.BackupDatabaseToFile(ConStringBuilder.ToString, tmpfile.FullName)
                    ' The file appears under the .bak name only once the backup is complete, so
                    ' RequestDatabaseBackup's Exists check never hands out a partial file.
                    tmpfile.MoveTo(backupfile.FullName)
                Catch ex As Exception
                    Throw
                End Try
                _Log.Info("Created backup file as: {0}", backupfile.Name)
            End SyncLock
        Catch ex As Exception
            _Log.Error("Failed to create backup for database {1} with error {0}", ex, databaseName)
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the tracker on a local change; removing the stored backups makes the next request
    ''' build one from the changed database.
    ''' </summary>
    Private Sub OnDatabaseChanged(sender As Object, e As EventArgs)
        _Log.Info("database '{1}' was changed. Current date is {0}", _DBChangeTracker.DatabaseChangeDate, _DBName)
        DeleteObsoleteBackups(_DBName)
    End Sub

End Class
