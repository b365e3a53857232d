' Attaches a project's BatchConfig, BDE and Material SQL Server databases from the project's data
' file folder when the project starts, and detaches them again at shutdown after writing version
' information back to the project file. Both TryStartProject and ShutDownProject run
' DetachProjectDatabase, which passes each database to TryDetachDatabase; startup detaches first
' so that attachments left from an earlier run do not block the attach. Every path reads the
' shared GeneralBatchXpertSettings.Instance for the project file and connection strings, and
' attach and detach are skipped when the project's database type is DataBaseStarted. An optional
' sync service process is started after the attach and stopped before the detach.
Imports SeldaRio.BatchXpert.Configuration
Imports SeldaRio.BatchXpert.Environment
Imports System.Data.SqlClient
Imports SeldaRio.SQL
Imports System.IO
Imports SeldaRio.Logging

Public Class ProjectStartupManager

    ''' <summary>
    ''' Holds the names read from PROJECT_INFORMATION. LoadProjectInfo does not set LastChanged.
    ''' </summary>
    Public Class Project
        Public Property ProjectName As String
        Public Property ProjectID As String
        Public Property ProjectStarted As Date
        Public Property LastChanged As Date
    End Class

    Private _CurrentProject As Project

    Private _Log As New Logger("ProjectStartupManager")

    Public Property CurrentProject() As Project
        Get
            Return _CurrentProject
        End Get
        Set(ByVal value As Project)
            _CurrentProject = value
        End Set
    End Property

    ''' <summary>
    ''' Returns False when no project file is loaded, and True without touching SQL Server when the
    ''' type is DataBaseStarted. Otherwise it returns True after the attach, and attach errors reach
    ''' the caller.
    ''' </summary>
    Public Function TryStartProject() As Boolean
        Dim ProjectFile As BatchXpertProjectFile = GeneralBatchXpertSettings.Instance.ProjectFile

        If ProjectFile Is Nothing Then Return False

        If ProjectFile.DatabaseType = BatchXpertProjectFile.DatabaseStartupOption.DataBaseStarted Then Return True

        ' This resets CurrentProject and removes stale attachments so the attach starts from a
        ' known state. An error thrown here escapes before the Try below.
        DetachProjectDatabase()

        Try
            ' Path.Combine returns DataFilePath unchanged when it is already an absolute path.
            Dim DatafileDirectory As New DirectoryInfo(Path.Combine(ProjectFile.ProjectPath.FullName, ProjectFile.ProjectPaths.DataFilePath))

            Dim batchConfigMdf As New FileInfo(DatafileDirectory.FullName & Path.DirectorySeparatorChar & "BatchConfig.mdf")
            Dim batchConfigldf As New FileInfo(DatafileDirectory.FullName & Path.DirectorySeparatorChar & "BatchConfig.ldf")

            ' Each database is attached through its own connection string. If a later attach
            ' fails, the earlier databases stay attached.
            SQLTools.AttachDatabase(GeneralBatchXpertSettings.Instance.BatchConfigConnection, batchConfigMdf, batchConfigldf)

            Dim BdeMdf As New FileInfo(DatafileDirectory.FullName & Path.DirectorySeparatorChar & "BDE.mdf")
            Dim BdeLdf As New FileInfo(DatafileDirectory.FullName & Path.DirectorySeparatorChar & "BDE.ldf")

            SQLTools.AttachDatabase(GeneralBatchXpertSettings.Instance.BdeConnection, BdeMdf, BdeLdf)

            Dim MatMdf As New FileInfo(DatafileDirectory.FullName & Path.DirectorySeparatorChar & "Material.mdf")
            Dim MatLdf As New FileInfo(DatafileDirectory.FullName & Path.DirectorySeparatorChar & "Material.ldf")

            SQLTools.AttachDatabase(GeneralBatchXpertSettings.Instance.MaterialConnection, MatMdf, MatLdf)

            ' LoadProjectInfo never throws, so an unreadable PROJECT_INFORMATION table still lets
            ' startup continue with an empty Project.
            CurrentProject = LoadProjectInfo()

            ' ShutDownProject later copies this value into DataBaseFileVersion, and
            ' ProjectSQLVersionError displays it as the file version.
            GeneralBatchXpertSettings.Instance.ProjectFile.LastStartedSQLServerVersion = SQLTools.GetVersionFromServer(GeneralBatchXpertSettings.Instance.BatchConfigConnection).ToString()
            GeneralBatchXpertSettings.Instance.ProjectFile.LastBatchXpertVersion = BxInstallation.GetBatchXpertVersion()

            ' A failed save is only logged, so a project whose databases are attached is still
            ' reported as started.
            Try
                GeneralBatchXpertSettings.Instance.ProjectFile.Save()
            Catch ex As Exception
                _Log.Warning("Failed to save project file: {0}", ex)
                ' fail silently
            End Try

            Try
                ' The sync service is launched without waiting for it. A launch failure is logged
                ' and does not fail startup.
                If ProjectFile.SynchronizeNodes Then
                    Process.Start(Path.Combine(BxInstallation.GetBatchXpertPath(), "BatchXpert SyncService.exe"))
                End If
            Catch ex As Exception
                _Log.Warning("Failed to Start Database Synchronization", ex)
            End Try

            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Version write-back runs first because it reads the database version through
    ''' BatchConfigConnection, which the detach at the end removes. Errors in it are only logged, so
    ''' synchronization shutdown and detach still happen.
    ''' </summary>
    Public Sub ShutDownProject()
        Try
            GeneralBatchXpertSettings.Instance.ProjectFile.DataBaseFileVersion = GeneralBatchXpertSettings.Instance.ProjectFile.LastStartedSQLServerVersion
            GeneralBatchXpertSettings.Instance.ProjectFile.DataBaseVersion = New SeldaRio.BatchXpert.DataBase.BatchConfig(GeneralBatchXpertSettings.Instance.BatchConfigConnection).GetVersion().ToString
            GeneralBatchXpertSettings.Instance.ProjectFile.Save()
        Catch ex As Exception
            _Log.Warning("Failed to actualize the database information to the project file: {0}", ex)
            'fail silently
        End Try

        ShutDownSynchronization()

        DetachProjectDatabase()
    End Sub

    ''' <summary>
    ''' CurrentProject is cleared even when the method returns early below.
    ''' </summary>
    Public Sub DetachProjectDatabase()
        CurrentProject = Nothing

        Dim ProjectFile As BatchXpertProjectFile = GeneralBatchXpertSettings.Instance.ProjectFile

        ' Databases of a DataBaseStarted project were not attached here, so they are left alone.
        If (ProjectFile Is Nothing OrElse ProjectFile.DatabaseType = BatchXpertProjectFile.DatabaseStartupOption.DataBaseStarted) Then Return

        ' The order is fixed. An exception from one detach skips the databases after it.
        TryDetachDatabase(GeneralBatchXpertSettings.Instance.BatchConfigConnection)
        TryDetachDatabase(GeneralBatchXpertSettings.Instance.BdeConnection)
        TryDetachDatabase(GeneralBatchXpertSettings.Instance.MaterialConnection)

    End Sub

    Private Sub TryDetachDatabase(connectionString As String)
        ' The builder serves only to put the catalog name into log messages and exceptions.
        Dim BatchConfig As New SqlConnectionStringBuilder(connectionString)
        Try
            ' The existence check makes detaching a database that is not attached a no-op.
            If SQLTools.DatabaseExists(connectionString) Then
                SQLTools.DetachDatabase(connectionString)
            End If
        Catch ex As SqlException
            ' Exceptions raised inside this Catch block, including a failure of the retried
            ' detach, go straight to the caller, because the following Catch only covers the Try
            ' body.
            Select Case ex.Number
                Case 5064
                    'Database Singleusermode
                    _Log.Warning("Failed to detach database '{0}'. because the database was in Single user mode. This usually happens when there was an unexpected shutdown while the project was being started up", BatchConfig.InitialCatalog)
                    _Log.Debug("Trying to set MULTI USER MODE on database '{0}'", BatchConfig.InitialCatalog)
                    SQLTools.SetDatabaseToMultiUserMode(connectionString)
                    _Log.Debug("Trying to detach database again: '{0}'", BatchConfig.InitialCatalog)
                    SQLTools.DetachDatabase(connectionString)
                Case 5120
                    'Failed to DetachDatabase
                    _Log.Error("Failed to detach database '{0}'. the error number was {1}, and the error was {2}", BatchConfig.InitialCatalog, ex.Number, ex)
                    Throw New ApplicationException(String.Format("The database '{0}' is already existing and appears to be damaged. Please contact your system administrator to check the database", BatchConfig.InitialCatalog), ex)

                Case Else
                    _Log.Error("Failed to detach database '{0}'. the error number was {1}, and the error was {2}", BatchConfig.InitialCatalog, ex.Number, ex)

                    Throw New ApplicationException(String.Format("there was an error while detaching the database '{0}'. Please contact your system administrator to check the database", BatchConfig.InitialCatalog), ex)

            End Select
        Catch ex As Exception
            ' Non-SQL errors are logged and rethrown unchanged.
            _Log.Error("Failed to detach database '{0}'. the error was {1}", BatchConfig.InitialCatalog, ex)
            Throw
        End Try

    End Sub

    Private Function LoadProjectInfo() As Project
        Try
            Using BatchConfigConnection = New SqlConnection(GeneralBatchXpertSettings.Instance.BatchConfigConnection)

                Dim PICommand As New SqlCommand("Select * from [PROJECT_INFORMATION]", BatchConfigConnection)
                Dim Adapter As New SqlDataAdapter(PICommand)
                Dim dT As New DataTable()
                BatchConfigConnection.Open()
                Adapter.Fill(dT)
                BatchConfigConnection.Close()

                ' The Value of the CLIENT_NAME row becomes ProjectName, and the Value of the
                ' PROJECT_NAME row becomes ProjectID. A missing key row makes index 0 throw, and a
                ' NULL Value makes CStr throw; both cases land in the Catch.
                Return New Project() With {
                    .ProjectName = CStr(dT.Select("KEY = 'CLIENT_NAME'")(0)("Value")),
                    .ProjectID = CStr(dT.Select("KEY = 'PROJECT_NAME'")(0)("Value")),
                    .ProjectStarted = Now
                }
            End Using
        Catch ex As Exception
            ' The fallback Project has Nothing for both names and default dates.
            Return New Project()
        End Try
    End Function

    Private Sub ShutDownSynchronization()
        Try
            ' Any failure in this method, including the lookup, is only logged, so shutdown always
            ' goes on to the detach.
            Dim running = Process.GetProcessesByName("BatchXpert SyncService")
            Try
                If (running.Length > 0) Then
                    ' A second instance is started with -shutdown. Using disposes its handle
                    ' immediately without waiting for it to end.
                    Using shutdownProcess = Process.Start(Path.Combine(BxInstallation.GetBatchXpertPath(), "BatchXpert SyncService.exe"), "-shutdown")
                    End Using

                    ' The wait is up to 120000 ms and covers only the first matching process; any
                    ' further instances are neither awaited nor killed.
                    If running(0).WaitForExit(CInt(TimeSpan.FromMinutes(2).TotalMilliseconds)) Then
                        'graceful shutdown
                    Else
                        'Synchronization didn't react, force it into shutdown
                        running(0).Kill()
                    End If
                End If
            Finally
                ' Every Process object from the lookup is disposed, whether the wait or kill
                ' succeeded or threw.
                For Each runningProcess In running
                    runningProcess.Dispose()
                Next
            End Try
        Catch ex As Exception
            _Log.Warning("Failed to shut down synchronization: {0}", ex)
        End Try
    End Sub

End Class
