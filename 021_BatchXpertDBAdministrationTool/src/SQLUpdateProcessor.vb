Imports SeldaRio.BatchXpert.Filesystem
Imports System.Data.SqlClient
Imports SeldaRio.Logging
Imports System.Text.RegularExpressions
Imports System.Text


Public Class SQLUpdateProcessor
    'Declare public events that the outside class can subscribe to
    Public Event BeforeScriptFileProcessing As EventHandler(Of UpdateProcessorFileCancelEventArgs)
    Public Event AfterScriptFileProcessing As EventHandler(Of UpdateProcessorFileEventArgs)
    Public Event ProcessingStarted As EventHandler
    Public Event ProcessingEnded As EventHandler(Of UploaderEndedEventArgs)

    Private _Log As Logger = New Logger("SQLUpdateProcessor")
    Private _SQLConnection As SqlClient.SqlConnection
    ''' <summary>
    ''' Shared between the InfoMessage handler and the block loop. It is reset before each block and
    ''' checked right after it.
    ''' </summary>
    Private _SQLError As SqlError = Nothing
    Private Log As Logger = New Logger(Me.GetType.Name)
    ''' <summary>
    ''' When False, a failed run is reported only through ProcessingEnded and is not rethrown to the
    ''' caller.
    ''' </summary>
    Private _ThrowException As Boolean = False
    Public Property ThrowException() As Boolean
        Get
            Return _ThrowException
        End Get
        Set(ByVal Value As Boolean)
            _ThrowException = Value
        End Set
    End Property


    ''' <summary>
    ''' Only this connection's InfoMessage is wired to the handler. The connection should be closed
    ''' on entry, because ProcessScriptFiles calls Open on it.
    ''' </summary>
    Public Sub New(ByVal sqlConnection As SqlClient.SqlConnection)
        _SQLConnection = sqlConnection
        AddHandler _SQLConnection.InfoMessage, AddressOf SqlConnection_InfoMessage
    End Sub

#Region "Private Variables"
    ''' <summary>
    ''' Names of databases created by excluded blocks during the current run.
    ''' RollbackCreatedDatabases drops them on failure.
    ''' </summary>
    Private CreatedDatabases As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Captures the run of non-whitespace after "create database " up to the next whitespace. For
    ''' example "create database bxdata\r\n" yields "bxdata". It is matched against lowercased text.
    ''' </summary>
    Private CreateDBRegEx As Regex = New Regex("(?<=create database )" & "\S+" & "(?=\s)", RegexOptions.Compiled)
#End Region

    Public Sub ProcessUpdateFile(ByVal updateFile As BxSQLUpdate.SQLUpdateFile)
        ProcessScriptFiles(updateFile.ScriptFiles)
    End Sub
    ''' <summary>
    ''' Script files of all updates are concatenated in enumeration order and then run under one
    ''' transaction, so one failure undoes all the updates together.
    ''' </summary>
    Public Sub ProcessUpdateFiles(ByVal updateFiles As IEnumerable(Of BxSQLUpdate.SQLUpdateFile))
        Dim ScriptFiles As List(Of BxSQLUpdate.ScriptFile) = New List(Of BxSQLUpdate.ScriptFile)
        For Each Updatefile As BxSQLUpdate.SQLUpdateFile In updateFiles
            ScriptFiles.AddRange(Updatefile.ScriptFiles)
        Next
        ProcessScriptFiles(ScriptFiles)
    End Sub


    Private Sub ProcessScriptFiles(ByVal scriptfiles As IEnumerable(Of BxSQLUpdate.ScriptFile))
        Log.Debug("Starting to Update database")
        RaiseEvent ProcessingStarted(Me, EventArgs.Empty)


        Dim conn As SqlConnection = _SQLConnection
        Dim cmd As SqlCommand = Nothing
        CreatedDatabases.Clear()
        Try
            conn.Open()
            cmd = New SqlCommand("", conn)
            cmd.CommandTimeout = 120
            'Begin Transaction
            Try
                ' The transaction is opened as plain T-SQL on the shared command. Every later
                ' command sent through cmd on this connection therefore runs inside it until the
                ' commit or rollback below.
                cmd.CommandText = "Begin Transaction"
                cmd.ExecuteNonQuery()


                For Each f As BxSQLUpdate.ScriptFile In scriptfiles
                    Try


                        Dim e As UpdateProcessorFileCancelEventArgs = New UpdateProcessorFileCancelEventArgs(f)
                        RaiseEvent BeforeScriptFileProcessing(Me, e)

                        ' A subscriber sets Canceled during BeforeScriptFileProcessing. The
                        ' exception thrown here reaches the outer catch, so cancelling rolls back
                        ' every file already processed.
                        If e.Canceled Then
                            Log.Error("Aborted by User")
                            Throw New OperationCanceledException("Update was aborted by user")
                        End If

                        Log.Debug("Processing Script file: " & f.FileName)

                        Dim fileConn As SqlConnection = conn
                        Dim fileCmd As SqlCommand = cmd


                        ' An excluded file gets its own connection with no transaction. Its
                        ' statements stay applied even if a later file fails.
                        If f.ExcludeFromTransaction Then
                            Log.Debug(String.Format("Excluding script file '{0}' from Transaction", f.FileName))
                            fileConn = New SqlConnection(_SQLConnection.ConnectionString)
                            fileCmd = New SqlCommand("", fileConn)
                            fileCmd.CommandTimeout = 120
                            Log.Debug("Opening Temporary Connection of excluded script file")
                            fileConn.Open()
                        End If


                        'Begin File Processing
                        f.ScriptContent = Regex.Replace(f.ScriptContent, "(/\*(.|[\r\n])*?\*/)", "")
                        ' Block comments are stripped first, non-greedily and across lines, and
                        ' this rewrites f.ScriptContent itself. The split then cuts on "go" at a
                        ' word start followed by one non-letter, which is consumed. A "go" after
                        ' "--" on the same line does not split. vbCrLf is appended so a final GO
                        ' still has a following character.
                        Dim Blocks As String() = System.Text.RegularExpressions.Regex.Split(f.ScriptContent & vbCrLf, "(?i-msnx:\b(?<!-{2,}.*)go[^a-zA-Z])", RegexOptions.IgnoreCase)
                        Log.Debug("Splitting Script into " & Blocks.Length & " Blocks")
                        Try
                            For Each s As String In Blocks
                                Dim blockConn As SqlConnection = fileConn
                                Dim blockCmd As SqlCommand = fileCmd
                                ' CREATE or ALTER DATABASE cannot run inside a user transaction in
                                ' SQL Server, so such a block is sent on its own short-lived
                                ' connection.
                                Dim excludeBlock As Boolean = ScriptBlockMustExcludeFromTransaction(s)

                                If excludeBlock Then
                                    blockConn = New SqlConnection(_SQLConnection.ConnectionString)
                                    blockCmd = New SqlCommand("", blockConn)
                                    blockCmd.CommandTimeout = 120
                                    Log.Debug("Opening Temporary Connection of excluded script block")
                                    blockConn.Open()
                                End If

                                _SQLError = Nothing

                                blockCmd.CommandText = s
                                ' NotificationAutoEnlist is set only when not running on Mono.
                                If Type.GetType("Mono.Runtime") Is Nothing Then blockCmd.NotificationAutoEnlist = True ' not implemented by Mono's SqlClient

                                Try
                                    blockCmd.ExecuteNonQuery()
                                Catch
                                    ' The temporary block connection is closed before the error
                                    ' propagates, so it is not left open.
                                    If excludeBlock AndAlso blockConn.State = ConnectionState.Open Then blockConn.Close()
                                    Throw
                                End Try

                                If excludeBlock Then
                                    Log.Debug("Closing Temporary Connection of excluded script block")
                                    ' The database name is recorded only for excluded blocks,
                                    ' because those are the only statements that rollback cannot
                                    ' undo.
                                    CheckIfDatabaseWasCreated(blockCmd)
                                    If blockConn.State = ConnectionState.Open Then blockConn.Close()
                                End If

                                ' An InfoMessage with nonzero severity does not throw by itself,
                                ' so it is turned into an exception here to fail the file.
                                If Not _SQLError Is Nothing Then
                                    Log.Debug("SQL Message returned Error")
                                    Throw New Exception(_SQLError.Message)
                                End If
                            Next
                        Finally
                            If f.ExcludeFromTransaction Then
                                Log.Debug("Closing Temporary Connection of excluded script file")
                                If fileConn.State = ConnectionState.Open Then fileConn.Close()
                            End If
                        End Try

                        RaiseEvent AfterScriptFileProcessing(Me, New UpdateProcessorFileEventArgs(f, True))
                    Catch ex As Exception
                        RaiseEvent AfterScriptFileProcessing(Me, New UpdateProcessorFileEventArgs(f, ex))
                        Throw
                    End Try
                Next

                ' The @@TRANCOUNT guard covers scripts that committed or rolled back on their own,
                ' or a transaction the server already aborted. Without it, COMMIT would raise an
                ' error.
                cmd.CommandText = "if @@TRANCOUNT > 0 begin Commit Transaction end "
                cmd.ExecuteNonQuery()

                RaiseEvent ProcessingEnded(Me, New UploaderEndedEventArgs)
            Catch ex As Exception
                Log.Error(ex)
                ' The rollback runs on the shared command, which still carries the transaction.
                ' Created databases are dropped afterwards, on a fresh connection.
                cmd.CommandText = "if @@TRANCOUNT > 0 begin Rollback Transaction end "
                cmd.ExecuteNonQuery()

                RollbackCreatedDatabases()

                RaiseEvent ProcessingEnded(Me, New UploaderEndedEventArgs(ex))
                ' Either way, ProcessingEnded has already been raised with the exception.
                If ThrowException Then Throw
            End Try


        Finally
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
    End Sub

    Private Sub SqlConnection_InfoMessage(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlInfoMessageEventArgs)
        For Each msg As SqlClient.SqlError In e.Errors
            ' SqlError.Class is the severity. Class 0 messages, such as PRINT output, are only
            ' logged at debug level.
            If msg.Class <> 0 Then
                _SQLError = msg
                _Log.Error(msg.Message)
            Else
                _Log.Debug(msg.Message)
            End If
        Next
    End Sub

#Region "Create Database Processing"
    Private Sub CheckIfDatabaseWasCreated(ByVal SQLCommand As SqlCommand)
        ' A trailing space is appended so a name at the very end of the block still has the
        ' whitespace the regex lookahead needs.
        Dim m As Match = CreateDBRegEx.Match(SQLCommand.CommandText.ToLower & " ")
        If m.Success Then CreatedDatabases.Add(m.Value.Trim)
    End Sub

    Private Sub RollbackCreatedDatabases()
        If CreatedDatabases.Count = 0 Then Exit Sub
        Dim conn As SqlConnection = New SqlConnection(_SQLConnection.ConnectionString)
        Dim cmd As SqlCommand = New SqlCommand("", conn)
        ' SINGLE_USER WITH ROLLBACK IMMEDIATE disconnects other sessions so the DROP can proceed.
        ' Each name is inserted into the SQL as captured.
        Dim s As String = "ALTER DATABASE {0} SET SINGLE_USER WITH ROLLBACK IMMEDIATE Drop database {0}"
        Try
            conn.Open()
            For Each db As String In CreatedDatabases
                cmd.CommandText = String.Format(s, db)
                cmd.ExecuteNonQuery()
            Next
        Catch ex As Exception
            Throw
        Finally
            ' The list is cleared even when a drop fails, so a later run starts with no stale
            ' names.
            CreatedDatabases.Clear()
            If conn.State = ConnectionState.Open Then conn.Close()
        End Try
    End Sub

    ''' <summary>
    ''' A case-insensitive substring test. For example, "ALTER DATABASE x SET RECOVERY SIMPLE"
    ''' returns True. The phrase must be followed by a space.
    ''' </summary>
    Private Function ScriptBlockMustExcludeFromTransaction(ByVal ScriptBlock As String)
        If ScriptBlock.ToLower.Contains("create database ") Then
            Log.Debug("Found create database statement. Script Block must be excluded from transaction")
            Return True
        ElseIf ScriptBlock.ToLower.Contains("alter database ") Then
            Log.Debug("Found alter database statement. Script Block must be excluded from transaction")
            Return True
        Else
            Return False
        End If
    End Function
#End Region
End Class
''' <summary>
''' Successfull is True only through the parameterless constructor. The exception constructor sets
''' it False and keeps the exception.
''' </summary>
Public Class UpdateProcessorEndedEventArgs
    Inherits EventArgs
    Private _Successfull As Boolean = False
    Public ReadOnly Property Successfull() As Boolean
        Get
            Return _Successfull
        End Get
    End Property

    Private _Exception As Exception
    Public ReadOnly Property Exception() As Exception
        Get
            Return _Exception
        End Get
    End Property

    Public Sub New()
        _Successfull = True
    End Sub
    Public Sub New(ByVal exception As Exception)
        _Exception = exception
        _Successfull = False
    End Sub
End Class
Public Class UpdateProcessorFileCancelEventArgs
    Inherits UpdateProcessorFileEventArgs

    ''' <summary>
    ''' Read by ProcessScriptFiles after the event returns. Any handler setting it to True aborts
    ''' the whole run.
    ''' </summary>
    Private _Canceled As Boolean = False
    Public Property Canceled() As Boolean
        Get
            Return _Canceled
        End Get
        Set(ByVal Value As Boolean)
            _Canceled = Value
        End Set
    End Property

    Public Sub New(ByVal scriptFile As BxSQLUpdate.ScriptFile)
        MyBase.New(scriptFile)
    End Sub
End Class
