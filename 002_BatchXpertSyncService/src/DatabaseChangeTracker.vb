''' <summary>
''' Polls a SQL Server database on a timer to find when any user table was last written, and raises
''' DatabaseChanged when that moment moves. Start queues one immediate check and starts the timer,
''' and each Elapsed tick runs CheckChanges. That method skips the tick if a check is already
''' running, runs the shared query through CheckDatabaseChange, and assigns the result to
''' DatabaseChangeDate, whose setter decides whether to raise the event. While Status is Starting, a
''' check also creates the tracking table, and the first check that adds no new exception moves
''' Status to Started and raises Started.
''' </summary>
Public Class DatabaseChangeTracker
    Private Shared ReadOnly Log As New SeldaRio.Logging.Logger("DatabaseChangeTracker")
    ''' <summary>
    ''' Takes the newest user update of any index in the current database, leaving out
    ''' CHANGE_TRACKING and BC_USERS so that the tracker's own writes do not count as changes. With
    ''' no recorded update it returns the saved value, or 1900-01-01 when the table is empty.
    ''' Otherwise it replaces the single tracking row with the new time and returns that. Index
    ''' usage statistics are cleared when the server restarts, and the saved row then supplies the
    ''' answer.
    ''' </summary>
    Private Shared ReadOnly Query As String = "  Declare @LastChange1 DateTime
                                        Declare @LastChange2 DateTime

                                        Select @LastChange1 = Max(last_user_update) FROM sys.dm_db_index_usage_stats as DBStats where (DBStats.database_id = DB_ID()) AND not (DBStats.OBJECT_ID =  object_id('CHANGE_TRACKING')) AND not (DBStats.OBJECT_ID =  isNull(object_id('BC_USERS'),0))
                                        Select @LastChange2 = Max([LAST_DB_CHANGE]) FROM [CHANGE_TRACKING]

                                        --Ensure valid Date
                                        Select @LastChange2 = isnull(@LastChange2, CONVERT(DateTime,'01/01/1900',101))

                                        --Check if database has changed. 
                                        if @LastChange1 is null --If null then the database has not changed, so return the last saved value
                                        begin
	                                        print 'has not changed'
	                                        Select @LastChange2
                                        end
                                        if not @LastChange1 is null  --If the date is not null, then something has changed
                                        begin
	                                        --Save it to the tracking table
	                                        print 'has changed'
	                                        Delete from [dbo].[CHANGE_TRACKING]
	                                        INSERT INTO [dbo].[CHANGE_TRACKING] (LAST_DB_CHANGE, LAST_DB_CHECK) Values (@LastChange1, GETDATE())

	                                        Select @LastChange1
                                        end"

    Private _Status As EnumStatus = EnumStatus.Stopped
    Public ReadOnly Property Status() As EnumStatus
        Get
            Return _Status
        End Get
    End Property

    Private _ConString As String
    Public Property ConString() As String
        Get
            Return _ConString
        End Get
        Set(value As String)
            _ConString = value
        End Set
    End Property
    Private _Exception As Exception
    Public Property Exception() As Exception
        Get
            Return _Exception
        End Get
        Set(value As Exception)
            _Exception = value
        End Set
    End Property
    ''' <summary>
    ''' Wraps the timer's interval in milliseconds, and System.Timers.Timer rejects zero or negative
    ''' values.
    ''' </summary>
    Public Property CheckInterval() As TimeSpan
        Get
            Return TimeSpan.FromMilliseconds(CheckTimer.Interval)
        End Get
        Set(value As TimeSpan)
            CheckTimer.Interval = value.TotalMilliseconds
        End Set
    End Property

    Public Event DatabaseChanged As EventHandler
    Public Event Started As EventHandler
    Public Event Failed As EventHandler

    ''' <summary>
    ''' Defaults to 10 seconds, and AutoReset makes Elapsed fire repeatedly on thread-pool threads
    ''' until Stop.
    ''' </summary>
    Dim WithEvents CheckTimer As New Timers.Timer() With {
        .Interval = TimeSpan.FromSeconds(10).TotalMilliseconds,
        .AutoReset = True
    }
    Public Property DatabaseChangeDate() As Date?
        Get
            Return _DatabaseChangeDate
        End Get
        Private Set(value As Date?)
            ' The first value stored becomes the baseline without raising the event. After that, a
            ' Nothing from a failed check is ignored and the last known date is kept. Example: a
            ' baseline of 10:00, then 10:00 again raises nothing, and then 10:05 stores the new
            ' date and raises DatabaseChanged.
            If Not _DatabaseChangeDate.HasValue Then
                _DatabaseChangeDate = value
            Else
                If value.HasValue AndAlso value.Value <> _DatabaseChangeDate.Value Then
                    _DatabaseChangeDate = value
                    RaiseEvent DatabaseChanged(Me, EventArgs.Empty)
                End If
            End If
        End Set
    End Property
    Private _DatabaseChangeDate As Date?
    Private ConnErrorsLogged As New Specialized.StringDictionary
    Private ReadOnly CheckLock As New Object


    Public Sub New()
    End Sub
    Public Sub New(Connection As String)
        Me.ConString = Connection
    End Sub

    Public Sub Start()
        ' Repeated calls while Starting or Started do nothing.
        If Not (Status = EnumStatus.Starting Or Status = EnumStatus.Started) Then
            Me._Status = EnumStatus.Starting
            Me.Exception = Nothing

            ' Runs the first check at once instead of waiting one full interval for the first
            ' tick.
            Threading.ThreadPool.QueueUserWorkItem(Sub() CheckChanges())
            Me.CheckTimer.Start()
        End If
    End Sub
    Public Sub [Stop]()
        ' Clearing the baseline makes the first reading after a restart silent again. Exception is
        ' reset only by Start.
        Me._DatabaseChangeDate = Nothing
        Me._Status = EnumStatus.Stopped
        Me.CheckTimer.Stop()
    End Sub

    Private Sub ProvisionDatabase(Con As SqlClient.SqlConnection)
        Try
            Dim Cmd As New SqlClient.SqlCommand( _
                            "if Not exists(select * from sysobjects where name='CHANGE_TRACKING' and xtype='U')
                                create table CHANGE_TRACKING (
		                            LAST_DB_CHANGE Datetime,
		                            LAST_DB_CHECK Datetime
                                )", Con)
            Dim iProvision As Integer = Cmd.ExecuteNonQuery()
            If iProvision > 0 Then
                Log.Info("database '{0}' was provisioned", Con.Database)
            End If
        Catch ex As Exception
            Log.Error("Failed to provision database '{0}' for change tracking with error: {1}", Con.Database, ex)
            Throw
        End Try
    End Sub
    
    Enum EnumStatus
        Stopped
        Starting
        Started
    End Enum

    Private Sub CheckChanges()
        ' TryEnter returns at once when another check holds the lock, so slow queries drop ticks
        ' instead of queueing them.
        If Not Threading.Monitor.TryEnter(CheckLock) Then Return
        Try
            ' CheckDatabaseChange catches its own errors and stores them in _Exception. Comparing
            ' references with this snapshot shows whether this check failed.
            Dim PrevException As Exception = Me._Exception
            DatabaseChangeDate = CheckDatabaseChange(ConString)

            ' Start clears Exception, so a first successful check finds Nothing both times and
            ' moves to Started. A failed check leaves Status at Starting, and the next tick
            ' retries, including provisioning.
            If Me.Status = EnumStatus.Starting AndAlso Me._Exception Is PrevException Then
                Me._Status = EnumStatus.Started
                RaiseEvent Started(Me, EventArgs.Empty)
            End If
        Catch ex As Exception
            Log.Error("Error during Checking Of Database Changes", ex)
        Finally
            Threading.Monitor.Exit(CheckLock)
        End Try
    End Sub
    Private Function CheckDatabaseChange(conString As String) As Date?
        Dim ConBuilder As New SqlClient.SqlConnectionStringBuilder(conString)
        Dim Con As New SqlClient.SqlConnection(conString)
        Try

            Con.Open()
            ' Provisioning runs only while Starting, so the table check happens once per
            ' successful start.
            If Me.Status = EnumStatus.Starting Then
                ProvisionDatabase(Con)
            End If
            Dim objRes As Object = (New SqlClient.SqlCommand(Query, Con)).ExecuteScalar()
            ' Both branches of the query select one date, and ExecuteScalar returns it. A DBNull
            ' or any other non-date result gives Nothing, which the property setter ignores once a
            ' baseline exists.
            If TypeOf objRes Is Date Then
                Return CDate(objRes) 'Returns the Last Change
            End If
            Return Nothing
        Catch ex As Exception
            ' Failed is raised only while no exception is stored. Only Start or the Exception
            ' setter clears it, so a run of failures logs and raises once.
            If Me._Exception Is Nothing Then
                Log.Error("Failed To Check Changes In database: " & ConBuilder.InitialCatalog, ex)
                RaiseEvent Failed(Me, EventArgs.Empty)
            End If
            Me._Exception = ex
            Return Nothing
        Finally
            If Con.State = ConnectionState.Open Then Con.Close()
        End Try
    End Function

    Private Sub CheckTimer_Tick(sender As Object, e As EventArgs) Handles CheckTimer.Elapsed
        CheckChanges()
    End Sub
    ''' <summary>
    ''' A stateless one-off reading with no provisioning, events or lock, so CHANGE_TRACKING must
    ''' already exist. It still runs the same query, which rewrites the tracking row when a change
    ''' is found. Errors are logged at debug level and give Nothing.
    ''' </summary>
    Public Shared Function GetLastDatabaseChangeDate(conString As String) As Date?
        Dim Con As New SqlClient.SqlConnection(conString)
        Try
            Dim Cmd As New SqlClient.SqlCommand(Query, Con)
            Con.Open()

            Dim objRes As Object = Cmd.ExecuteScalar()
            If TypeOf objRes Is Date Then
                Return CDate(objRes)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Dim Builder As New SqlClient.SqlConnectionStringBuilder(conString)
            Log.Debug("Failed to determine change date for database '{0}' with error: {1}", Builder.InitialCatalog, ex)
            Return Nothing
        Finally
            If Con.State = ConnectionState.Open Then Con.Close()
        End Try
    End Function

End Class
