' Repairs SQL Server databases that sys.databases lists in state 4 or 5 by running a status-reset,
' CHECKDB and repair script on each. Every public operation has a connection-string overload that
' forces the master catalog, opens its own connection and delegates to a connection overload,
' which opens the connection if it is not already open. TryRepairAllDatabases drives
' GetSuspectDatabases and TryRepairDatabase, and TryRepairDatabase checks the state before and
' after the script. Success therefore means the database left those states, not that the script
' reported no errors. Server messages are routed to the log while the script runs.
Imports System.Data.SqlClient
Public Class SqlRepair

    Private Shared Log As New Logging.Logger("SqlRepair")

    Public Shared Function TryRepairAllDatabases(connectionString As String, Optional AllowDataloss As Boolean = False)
        Using conn As New SqlConnection(PrepareConnString(connectionString))
            conn.Open()
            Return TryRepairAllDatabases(conn, AllowDataloss)
        End Using
    End Function
    ''' <summary>
    ''' A failure on one database does not stop the loop: every suspect database gets an attempt,
    ''' and the result is False if any attempt failed.
    ''' </summary>
    Public Shared Function TryRepairAllDatabases(connection As SqlConnection, Optional AllowDataloss As Boolean = False)
        If connection.State <> System.Data.ConnectionState.Open Then
            connection.Open()
        End If
        Try
            Dim success As Boolean = True

            For Each DBname In SqlRepair.GetSuspectDatabases(connection)
                If Not SqlRepair.TryRepairDatabase(connection, DBname, AllowDataloss) Then
                    success = False
                End If
            Next

            Return success
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Shared Function TryRepairDatabase(connectionString As String, DatabaseName As String, Optional AllowDataloss As Boolean = False)
        Using conn As New SqlConnection(PrepareConnString(connectionString))
            conn.Open()
            Return TryRepairDatabase(conn, DatabaseName, AllowDataloss)
        End Using
    End Function

    Public Shared Function TryRepairDatabase(connection As SqlConnection, DatabaseName As String, Optional AllowDataloss As Boolean = False)
        Log.Debug("Trying to Repair Database: " & DatabaseName)
        If connection.State <> System.Data.ConnectionState.Open Then
            connection.Open()
        End If

        Try

            ' A database that is not suspect counts as repaired without running any script. An
            ' unknown name also lands here, because its count is 0.
            If Not isDatabaseSuspect(connection, DatabaseName) Then
                Return True
            End If

            ' Attached only for the script run so that CHECKDB output reaches the log; the Finally
            ' block detaches it on every exit path.
            AddHandler connection.InfoMessage, AddressOf InfoMessage

            Dim Query As String

            ' The two scripts differ in repair level and mode. REPAIR_ALLOW_DATA_LOSS is used only
            ' when the caller asks for it, in emergency mode. REPAIR_REBUILD, used otherwise, is refused
            ' in emergency mode, so that script brings the database online (recovers it) instead.
            If AllowDataloss Then
                Query = <String>
                    --Reset Status
                    EXEC sp_resetstatus '{1}'

                    --Go to Emergency Recovery Mode
                    ALTER DATABASE [{0}] SET EMERGENCY

                    --Check if there are Recoverable errors
                    DBCC CheckDB ('{1}')
                    --Last PRint was repair_allow_data_loss is the minimum repair level for the errors found by DBCC CHECKDB (Defect).

                    --Set to Single user mode
                    ALTER DATABASE [{0}] SET SINGLE_USER WITH ROLLBACK IMMEDIATE

                    --Finaly Repair Database
                    DBCC CheckDB ('{1}',REPAIR_ALLOW_DATA_LOSS) with NO_INFOMSGS  

                    --If Unrecoverable, then the only option is to restore from Backup
                    --If Successfull, then reset to multiuser 
                    ALTER DATABASE [{0}] SET MULTI_USER WITH ROLLBACK IMMEDIATE
                </String>
            Else
                Query = <String>
                    --Reset Status
                    EXEC sp_resetstatus '{1}'

                    --Recover the Database (Emergency Mode accepts no repair but REPAIR_ALLOW_DATA_LOSS)
                    ALTER DATABASE [{0}] SET ONLINE

                    --Check if there are Recoverable errors
                    DBCC CheckDB ('{1}')
                    --Last PRint was repair_allow_data_loss is the minimum repair level for the errors found by DBCC CHECKDB (Defect).

                    --Set to Single user mode
                    ALTER DATABASE [{0}] SET SINGLE_USER WITH ROLLBACK IMMEDIATE

                    --Finaly Repair Database
                    DBCC CheckDB ('{1}',REPAIR_REBUILD) with NO_INFOMSGS  

                    --If Unrecoverable, then the only option is to restore from Backup
                    --If Successfull, then reset to multiuser 
                    ALTER DATABASE [{0}] SET MULTI_USER WITH ROLLBACK IMMEDIATE
                </String>
            End If

            ' A null name becomes empty so the Replace calls cannot throw.
            Dim safeName As String = If(DatabaseName, "")
            ' {0} sits inside bracketed identifiers, so "]" is doubled; {1} sits inside
            ' single-quoted literals, so "'" is doubled. For the name a]b'c, {0} becomes a]]b'c
            ' and {1} becomes a]b''c.
            Dim command As New SqlCommand(String.Format(Query, safeName.Replace("]", "]]"), safeName.Replace("'", "''")), connection)
            ' The whole script is sent as one batch. An error that surfaces as an exception lands
            ' in the Catch and returns False.
            command.ExecuteNonQuery()
            Log.Debug("Repair Query Executed, verifying result...")

            ' The result is judged by re-reading the database state rather than by the script's
            ' messages.
            If isDatabaseSuspect(connection, DatabaseName) Then
                Log.Error("Database still suspect. Repair not successful!")
                Return False
            Else
                Log.Debug("Database '" & DatabaseName & "' successfully repaired")
            End If

            Return True

        Catch ex As Exception
            Log.Error(ex)
            Return False
        Finally
            RemoveHandler connection.InfoMessage, AddressOf InfoMessage
        End Try

    End Function


    ''' <summary>
    ''' Counts rows in sys.databases that match the name and a suspect state; any non-zero count
    ''' means suspect.
    ''' </summary>
    Public Shared Function isDatabaseSuspect(connection As SqlConnection, DatabaseName As String) As Boolean
        If connection.State <> System.Data.ConnectionState.Open Then
            connection.Open()
        End If

        ' State values 4 and 5 are what this tool treats as suspect. GetSuspectDatabases uses
        ' the same filter. A query failure propagates, so TryRepairDatabase reports a failed repair.
        Dim Query As String = "Select Count(name) from sys.databases Where name = @Name AND (state = 4 or state = 5)"
        Dim command As SqlCommand
        command = New SqlCommand(Query, connection)
        command.Parameters.Add("@Name", SqlDbType.NVarChar).Value = DatabaseName

        Return Not (command.ExecuteScalar() = 0)
    End Function

    Public Shared Function isDatabaseSuspect(connectionString As String, DatabaseName As String) As Boolean
        Using conn As New SqlConnection(PrepareConnString(connectionString))
            conn.Open()
            Return isDatabaseSuspect(conn, DatabaseName)
        End Using
    End Function

    ''' <summary>
    ''' Each message is logged at debug level, and each SqlError it carries is also logged at error
    ''' level.
    ''' </summary>
    Private Shared Sub InfoMessage(sender As Object, e As SqlInfoMessageEventArgs)
        Log.Debug(e.Message)
        For Each err As SqlError In e.Errors
            Log.Error(err.Message)
        Next
    End Sub

    Public Shared Function GetSuspectDatabases(connectionString As String) As IEnumerable(Of String)
        Using conn As New SqlConnection(PrepareConnString(connectionString))
            conn.Open()
            Return GetSuspectDatabases(conn)
        End Using
    End Function

    Public Shared Function GetSuspectDatabases(connection As SqlConnection) As IEnumerable(Of String)
        If connection.State <> System.Data.ConnectionState.Open Then
            connection.Open()
        End If

        ' This state filter must stay the same as the one in isDatabaseSuspect, or listed
        ' databases could be treated as already healthy.
        Dim Query As String = "Select name from sys.databases Where state = 4 or state = 5"
        Dim command As New SqlCommand(Query, connection)
        Dim table As New DataTable()
        Dim DataAdapter As New SqlDataAdapter(command)
        DataAdapter.Fill(table)
        Dim list As New List(Of String)()
        For Each Row As DataRow In table.Rows
            ' The names are copied into a list before returning, because the connection-string
            ' overload disposes its connection as soon as this call returns.
            list.Add(Row("name"))
        Next
        Return list
    End Function

    ''' <summary>
    ''' Every connection starts in master whatever catalog the supplied string named; all other
    ''' connection settings are kept as given.
    ''' </summary>
    Private Shared Function PrepareConnString(ConnString As String) As String
        Dim builder As New SqlConnectionStringBuilder(ConnString)
        builder.InitialCatalog = "master"
        Return builder.ToString()
    End Function

End Class
