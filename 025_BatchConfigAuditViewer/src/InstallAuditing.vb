Imports System.Data.SqlClient
Imports System.Text

''' <summary>
''' Installs and removes the auditing of the BatchConfig database: the audit tables (AuditHeader, AuditDetail,
''' AuditSetting with its three rows), the procedure [Audit].[pAutoAuditRebuildAll] and what it writes for each
''' configuration table T: the trigger T_Audit, which records every insert, update and delete with the old and
''' new values of the changed columns, and the functions T_TableRecovery(@Date) and T_TableRecoveryRow(@Date,
''' key columns), which give the table, or one row, as it stood at a point in time. The tables and their keys
''' are those of the BatchConfigDataSet.
''' </summary>
Public Class InstallAuditing

    ''' <summary>Tables that are not audited: the export reads them as they are now.</summary>
    Private Shared ReadOnly NotAudited() As String = {"BC_LIMITS", "BC_PARAM_TYPES", "BC_PARAM_VISU", "BC_VERSION"}

    ''' <summary>
    ''' AuditHeaderID has no IDENTITY, so the trigger computes the IDs itself. A header holds up to
    ''' five key values (PrimaryKey to PrimaryKey5) as nvarchar(50), which is why AuditedTables
    ''' allows at most five key columns. Deleting a header deletes its details through ON DELETE
    ''' CASCADE.
    ''' </summary>
    Private Const Tables As String =
        "CREATE TABLE [dbo].[AuditHeader] ([AuditHeaderID] bigint NOT NULL PRIMARY KEY, [AuditDate] datetime NOT NULL, " &
        "[HostName] nvarchar(128) NOT NULL, [SysUser] nvarchar(128) NOT NULL, [Application] nvarchar(128) NOT NULL, " &
        "[TableName] nvarchar(128) NOT NULL, [Operation] nchar(1) NOT NULL, [SQLStatement] nvarchar(max) NULL, " &
        "[PrimaryKey] nvarchar(50) NOT NULL, [PrimaryKey2] nvarchar(50) NULL, [PrimaryKey3] nvarchar(50) NULL, " &
        "[PrimaryKey4] nvarchar(50) NULL, [PrimaryKey5] nvarchar(50) NULL, [RowDescription] nvarchar(max) NULL, " &
        "[SecondaryRow] nvarchar(max) NULL, [RowVersion] int NULL);" & vbCrLf &
        "CREATE TABLE [dbo].[AuditDetail] ([AuditDetailID] int IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
        "[AuditHeaderID] bigint NOT NULL REFERENCES [dbo].[AuditHeader] ([AuditHeaderID]) ON DELETE CASCADE, " &
        "[ColumnName] nvarchar(128) NOT NULL, [OldValue] nvarchar(4000) NULL, [NewValue] nvarchar(4000) NULL);" & vbCrLf &
        "CREATE TABLE [dbo].[AuditSetting] ([AuditSettingID] int NOT NULL PRIMARY KEY, [SettingName] nvarchar(128) NOT NULL, " &
        "[SettingValue] nvarchar(128) NULL, [AdditionalInfo] nvarchar(max) NULL)"

    ''' <summary>
    ''' Returns True only when both the AuditHeader table and the rebuild procedure exist; a
    ''' database that has only one of them counts as not installed.
    ''' </summary>
    Public Shared Function IsInstalled(ByVal Connection As SqlConnection) As Boolean
        Return CInt(Execute(Connection, "SELECT CASE WHEN OBJECT_ID(N'[dbo].[AuditHeader]') IS NULL OR OBJECT_ID(N'[Audit].[pAutoAuditRebuildAll]') IS NULL THEN 0 ELSE 1 END", True)) = 1
    End Function

    ''' <summary>
    ''' Order matters here. The schema comes first because the procedure is created in it. The
    ''' tables come before the procedure runs because the triggers and functions it creates refer to
    ''' them. Install expects the audit tables to be absent: an existing AuditHeader makes the
    ''' CREATE TABLE batch raise an error.
    ''' </summary>
    Public Shared Sub Install(ByVal Connection As SqlConnection)
        ' CREATE SCHEMA must be the first statement of its batch, so it is run through EXEC to sit
        ' inside the IF.
        Execute(Connection, "IF SCHEMA_ID(N'Audit') IS NULL EXEC (N'CREATE SCHEMA [Audit]')", False)
        Execute(Connection, Tables, False)
        ' The rows use the IDs from Constants. Their values are text, stored in an nvarchar
        ' column: 365 days, 3650 days and "Local".
        Dim Settings(,) As Object = {{Constants.SettingArchivAuditData, "Archive audit data after (days)", "365", "Audit entries older than this are moved to the archive."},
                                     {Constants.SettingDeleteArchivAuditData, "Delete archived audit data after (days)", "3650", "Archived audit entries older than this are deleted."},
                                     {Constants.SettingDatasourceAuditData, "Data source", "Local", "Where the audit entries are kept."}}
        ' GetUpperBound(0) is 2 for the three rows, so i runs from 0 to 2.
        For i As Integer = 0 To Settings.GetUpperBound(0)
            ' Each value is passed as a parameter, not written into the SQL text; the parameter
            ' type follows the Object's type (Integer for the ID, String for the rest).
            Execute(Connection, "INSERT INTO [dbo].[AuditSetting] ([AuditSettingID], [SettingName], [SettingValue], [AdditionalInfo]) VALUES (@ID, @Name, @Value, @Info)", False,
                    New SqlParameter("@ID", Settings(i, 0)), New SqlParameter("@Name", Settings(i, 1)), New SqlParameter("@Value", Settings(i, 2)), New SqlParameter("@Info", Settings(i, 3)))
        Next
        ' CREATE PROCEDURE must be alone in its batch, so it gets its own call.
        Execute(Connection, RebuildProcedure(), False)
        ' Runs the procedure once to create the trigger and both functions of every audited table.
        Execute(Connection, "EXECUTE [Audit].[pAutoAuditRebuildAll]", False)
    End Sub

    ''' <summary>
    ''' Every DROP is guarded by an OBJECT_ID test, so the removal also runs on a partial install or
    ''' a second time; everything goes as one batch.
    ''' </summary>
    Public Shared Sub UnInstallAuditing(ByVal Connection As SqlConnection)
        Dim Sql As New StringBuilder
        For Each Table As DataTable In AuditedTables()
            Sql.AppendFormat("IF OBJECT_ID(N'[dbo].[{0}_Audit]') IS NOT NULL DROP TRIGGER [dbo].[{0}_Audit];", Table.TableName).AppendLine()
            Sql.AppendFormat("IF OBJECT_ID(N'[dbo].[{0}_TableRecoveryRow]') IS NOT NULL DROP FUNCTION [dbo].[{0}_TableRecoveryRow];", Table.TableName).AppendLine()
            Sql.AppendFormat("IF OBJECT_ID(N'[dbo].[{0}_TableRecovery]') IS NOT NULL DROP FUNCTION [dbo].[{0}_TableRecovery];", Table.TableName).AppendLine()
        Next
        Sql.AppendLine("IF OBJECT_ID(N'[Audit].[pAutoAuditRebuildAll]') IS NOT NULL DROP PROCEDURE [Audit].[pAutoAuditRebuildAll];")
        ' AuditDetail goes before AuditHeader because its foreign key references AuditHeader.
        For Each Name As String In {"AuditDetail", "AuditHeader", "AuditSetting"}
            Sql.AppendFormat("IF OBJECT_ID(N'[dbo].[{0}]') IS NOT NULL DROP TABLE [dbo].[{0}];", Name).AppendLine()
        Next
        ' The schema goes last, after the procedure that Install put in it has been dropped.
        Sql.AppendLine("IF SCHEMA_ID(N'Audit') IS NOT NULL EXEC (N'DROP SCHEMA [Audit]')")
        Execute(Connection, Sql.ToString(), False)
    End Sub

    ''' <summary>
    ''' Locks the connection object, so calls that share one connection do not interleave. A closed
    ''' connection is opened and closed again in Finally; an open one is left open.
    ''' </summary>
    Private Shared Function Execute(ByVal Connection As SqlConnection, ByVal Sql As String, ByVal Scalar As Boolean, ByVal ParamArray Parameters() As SqlParameter) As Object
        SyncLock Connection
            Dim WasClosed As Boolean = Connection.State = ConnectionState.Closed
            If WasClosed Then Connection.Open()
            Try
                Using Command As New SqlCommand(Sql, Connection)
                    ' 180 seconds, because one batch can create or drop objects for every audited
                    ' table.
                    Command.CommandTimeout = 180
                    ' With no parameters passed, the ParamArray is empty and nothing is added.
                    Command.Parameters.AddRange(Parameters)
                    ' ExecuteScalar gives the first column of the first row; otherwise the result
                    ' is Nothing.
                    If Scalar Then Return Command.ExecuteScalar()
                    Command.ExecuteNonQuery()
                    Return Nothing
                End Using
            Finally
                If WasClosed Then Connection.Close()
            End Try
        End SyncLock
    End Function

    Private Shared Function AuditedTables() As IEnumerable(Of DataTable)
        ' The audited tables are those of BatchConfigDataSet outside NotAudited with one to five
        ' key columns. Tables without a key are skipped, since the trigger orders by the first key
        ' column; a table with six key columns is skipped because AuditHeader has five key slots.
        Return New BatchConfigDataSet().Tables.Cast(Of DataTable)().Where(Function(t) Not NotAudited.Contains(t.TableName) AndAlso t.PrimaryKey.Length > 0 AndAlso t.PrimaryKey.Length <= 5)
    End Function

    ''' <summary>The procedure that writes the triggers and functions of all audited tables anew.</summary>
    Private Shared Function RebuildProcedure() As String
        ' For each table the procedure drops the old objects and then recreates them. CREATE
        ' TRIGGER and CREATE FUNCTION must start a batch, so each one is run through EXEC.
        Dim Sql As New StringBuilder("CREATE PROCEDURE [Audit].[pAutoAuditRebuildAll] AS" & vbCrLf & "BEGIN" & vbCrLf & "SET NOCOUNT ON;" & vbCrLf)
        For Each Table As DataTable In AuditedTables()
            Dim Name As String = Table.TableName
            Sql.AppendFormat("IF OBJECT_ID(N'[dbo].[{0}_Audit]') IS NOT NULL DROP TRIGGER [dbo].[{0}_Audit];", Name).AppendLine()
            Sql.AppendFormat("IF OBJECT_ID(N'[dbo].[{0}_TableRecoveryRow]') IS NOT NULL DROP FUNCTION [dbo].[{0}_TableRecoveryRow];", Name).AppendLine()
            Sql.AppendFormat("IF OBJECT_ID(N'[dbo].[{0}_TableRecovery]') IS NOT NULL DROP FUNCTION [dbo].[{0}_TableRecovery];", Name).AppendLine()
            For Each Ddl As String In {TriggerSql(Table), RecoverySql(Table), RecoveryRowSql(Table)}
                ' Doubling the quotes keeps the literals inside the DDL intact within N'…': for
                ' example 'i' becomes ''i''.
                Sql.Append("EXEC (N'").Append(Ddl.Replace("'", "''")).AppendLine("')")
            Next
        Next
        Return Sql.Append("END").ToString()
    End Function

    ''' <summary>A column's value as text (dates in ODBC canonical form and numbers with all their digits, so they come back whole).</summary>
    Private Shared Function AsText(ByVal Column As DataColumn, ByVal Value As String) As String
        ' Dates use style 121, which FromText reads back with the same style. Float and real
        ' values use style 3; every other type uses a plain CAST.
        If Column.DataType Is GetType(DateTime) Then Return String.Format("CONVERT(nvarchar(30), {0}, 121)", Value)
        If Column.DataType Is GetType(Double) OrElse Column.DataType Is GetType(Single) Then Return String.Format("CONVERT(nvarchar(4000), {0}, 3)", Value)
        Return String.Format("CAST({0} AS nvarchar(4000))", Value)
    End Function

    ''' <summary>A text back as the column's type.</summary>
    Private Shared Function FromText(ByVal Column As DataColumn, ByVal Value As String) As String
        ' Other types, strings among them, keep the nvarchar value as it is.
        Select Case Type.GetTypeCode(Column.DataType)
            Case TypeCode.DateTime : Return String.Format("CONVERT(datetime, {0}, 121)", Value)
            Case TypeCode.Int32 : Return String.Format("CAST({0} AS int)", Value)
            Case TypeCode.Int16 : Return String.Format("CAST({0} AS smallint)", Value)
            Case TypeCode.Double : Return String.Format("CAST({0} AS float)", Value)
            Case TypeCode.Single : Return String.Format("CAST({0} AS real)", Value)
            Case TypeCode.Boolean : Return String.Format("CAST({0} AS bit)", Value)
            Case Else : Return Value
        End Select
    End Function

    ''' <summary>
    ''' Byte-array columns are left out: the trigger writes no details for them, and RecoverySql
    ''' returns their current value.
    ''' </summary>
    Private Shared Function Audited(ByVal Table As DataTable) As IEnumerable(Of DataColumn)
        Return Table.Columns.Cast(Of DataColumn)().Where(Function(c) c.DataType IsNot GetType(Byte()))
    End Function

    ''' <summary>The audit header of a row r of the table: the last one written for its key.</summary>
    Private Shared Function HeaderOf(ByVal Table As DataTable, ByVal Row As String) As String
        ' Runs inside the trigger after the header insert, so MAX gives the header just written
        ' for this key. For a key (5, 'A') the match is PrimaryKey = '5' AND PrimaryKey2 = 'A'.
        Dim Sql As New StringBuilder
        Sql.AppendFormat("(SELECT MAX(h.[AuditHeaderID]) FROM [dbo].[AuditHeader] h WHERE h.[TableName] = '[dbo].[{0}]'", Table.TableName)
        For k As Integer = 0 To Table.PrimaryKey.Length - 1
            Sql.AppendFormat(" AND h.[{0}] = CAST({1}.[{2}] AS nvarchar(50))", KeyColumn(k), Row, Table.PrimaryKey(k).ColumnName)
        Next
        Return Sql.Append(")").ToString()
    End Function

    Private Shared Function KeyColumn(ByVal k As Integer) As String
        ' Maps 0 to PrimaryKey, 1 to PrimaryKey2 and 4 to PrimaryKey5.
        Return If(k = 0, "PrimaryKey", "PrimaryKey" & (k + 1))
    End Function

    Private Shared Function TriggerSql(ByVal Table As DataTable) As String
        Dim Name As String = Table.TableName
        Dim Keys = Table.PrimaryKey.Select(Function(c) "[" & c.ColumnName & "]").ToArray()
        Dim Sql As New StringBuilder
        ' One trigger for all three operations; the inserted and deleted pseudo-tables hold the
        ' row images.
        Sql.AppendFormat("CREATE TRIGGER [dbo].[{0}_Audit] ON [dbo].[{0}] AFTER INSERT, UPDATE, DELETE AS", Name).AppendLine()
        Sql.AppendLine("BEGIN").AppendLine("SET NOCOUNT ON;")
        Sql.Append("INSERT INTO [dbo].[AuditHeader] ([AuditHeaderID], [AuditDate], [HostName], [SysUser], [Application], [TableName], [Operation]")
        For k As Integer = 0 To Keys.Length - 1
            Sql.Append(", [").Append(KeyColumn(k)).Append("]")
        Next
        ' The new IDs are the current maximum plus a row number ordered by the first key column. A
        ' statement that touches 3 rows when the maximum is 10 gets IDs 11, 12 and 13.
        Sql.AppendFormat(") SELECT (SELECT ISNULL(MAX([AuditHeaderID]), 0) FROM [dbo].[AuditHeader]) + ROW_NUMBER() OVER (ORDER BY x.{0}), ", Keys(0))
        Sql.AppendFormat("GETDATE(), ISNULL(HOST_NAME(), ''), ISNULL(SUSER_SNAME(), ''), ISNULL(APP_NAME(), ''), '[dbo].[{0}]', ", Name)
        ' The letter is chosen per statement: no deleted rows gives 'i', no inserted rows gives
        ' 'd', and both gives 'u'. All headers of one statement share the letter.
        Sql.Append("CASE WHEN NOT EXISTS (SELECT * FROM deleted) THEN 'i' WHEN NOT EXISTS (SELECT * FROM inserted) THEN 'd' ELSE 'u' END")
        For Each Key As String In Keys
            Sql.AppendFormat(", CAST(x.{0} AS nvarchar(50))", Key)
        Next
        ' UNION removes duplicates, so an update that keeps a row's key writes one header for that
        ' row.
        Sql.AppendFormat(" FROM (SELECT {0} FROM inserted UNION SELECT {0} FROM deleted) x;", String.Join(", ", Keys)).AppendLine()
        ' the details: on update the changed columns, on insert the new and on delete the old values
        Dim Join As String = String.Join(" AND ", Keys.Select(Function(k) "i." & k & " = d." & k))
        ' Three INSERTs, each a UNION ALL of one SELECT per audited column. Each SELECT's
        ' condition lets rows through only for its own operation.
        For Each Kind As String In {"u", "i", "d"}
            ' Deletes take the header from the deleted row, because inserted is empty for them.
            Dim Row As String = If(Kind = "d", "d", "i")
            Sql.Append("INSERT INTO [dbo].[AuditDetail] ([AuditHeaderID], [ColumnName], [OldValue], [NewValue])")
            Dim First As Boolean = True
            For Each Column As DataColumn In Audited(Table)
                Dim c As String = "[" & Column.ColumnName & "]"
                ' The column name is stored with brackets; RecoverySql matches on the same form.
                Sql.Append(If(First, " ", " UNION ALL ")).AppendFormat("SELECT {0}, '{1}', ", HeaderOf(Table, Row), c)
                Select Case Kind
                    Case "u"
                        ' The NULL-aware comparison also records a change from NULL to a value or
                        ' back, and unchanged columns write nothing. A row whose key changes finds
                        ' no partner in the join, so it gets no details.
                        Sql.AppendFormat("{0}, {1} FROM inserted i JOIN deleted d ON {2} WHERE (i.{3} <> d.{3} OR i.{3} IS NULL AND d.{3} IS NOT NULL OR i.{3} IS NOT NULL AND d.{3} IS NULL)",
                                         AsText(Column, "d." & c), AsText(Column, "i." & c), Join, c)
                    Case "i"
                        ' An insert records only the non-null columns, with NULL as the old value.
                        Sql.AppendFormat("NULL, {0} FROM inserted i WHERE i.{1} IS NOT NULL AND NOT EXISTS (SELECT * FROM deleted)", AsText(Column, "i." & c), c)
                    Case "d"
                        ' A delete records the non-null old values, with NULL as the new value.
                        Sql.AppendFormat("{0}, NULL FROM deleted d WHERE d.{1} IS NOT NULL AND NOT EXISTS (SELECT * FROM inserted)", AsText(Column, "d." & c), c)
                End Select
                First = False
            Next
            Sql.AppendLine(";")
        Next
        Return Sql.Append("END").ToString()
    End Function

    ''' <summary>
    ''' The rows that stood at @Date: the table's rows and those deleted since, less those inserted since; each
    ''' column's value is the old value of its first change after @Date, else the value it has now.
    ''' </summary>
    Private Shared Function RecoverySql(ByVal Table As DataTable) As String
        Dim Name As String = Table.TableName
        Dim Keys = Table.PrimaryKey
        ' Matches a header to the current row of the key set k through its text columns K0, K1 and
        ' so on.
        Dim HeaderKey = Function(h As String) String.Format("{0}.[TableName] = '[dbo].[{1}]'", h, Name) &
            String.Concat(Enumerable.Range(0, Keys.Length).Select(Function(k) String.Format(" AND {0}.[{1}] = k.[K{2}]", h, KeyColumn(k), k)))
        Dim Sql As New StringBuilder
        Sql.AppendFormat("CREATE FUNCTION [dbo].[{0}_TableRecovery] (@Date datetime) RETURNS TABLE AS RETURN (SELECT ", Name)
        Dim First As Boolean = True
        For Each Column As DataColumn In Table.Columns
            Dim c As String = "[" & Column.ColumnName & "]"
            If Not First Then Sql.Append(", ")
            First = False
            ' For rows deleted since @Date, t has no match and these columns come out NULL.
            If Column.DataType Is GetType(Byte()) Then
                Sql.AppendFormat("t.{0} AS {0}", c)
                Continue For
            End If
            ' Changed is the first header after @Date that changed this column. The old value in
            ' that header is the value at @Date; with no such header, the current value is used.
            ' Example: a column goes from A to B at 10:00 and from B to C at 11:00. @Date 09:00
            ' gives A, 10:30 gives B, and 12:00 gives C.
            Dim Changed As String = String.Format("(SELECT MIN(h.[AuditHeaderID]) FROM [dbo].[AuditHeader] h JOIN [dbo].[AuditDetail] d ON d.[AuditHeaderID] = h.[AuditHeaderID] WHERE {0} AND h.[AuditDate] > @Date AND d.[ColumnName] = '{1}')", HeaderKey("h"), c)
            Sql.AppendFormat("{0} AS {1}", FromText(Column, String.Format("CASE WHEN {0} IS NULL THEN {1} ELSE (SELECT o.[OldValue] FROM [dbo].[AuditDetail] o WHERE o.[ColumnName] = '{2}' AND o.[AuditHeaderID] = {0}) END",
                                                                      Changed, AsText(Column, "t." & c), c)), c)
        Next
        ' The key set k is the current keys as text, named K0, K1 and so on.
        Sql.Append(" FROM (SELECT ").Append(String.Join(", ", Keys.Select(Function(k, i) String.Format("CAST([{0}] AS nvarchar(50)) AS [K{1}]", k.ColumnName, i))))
        Sql.AppendFormat(" FROM [dbo].[{0}] UNION SELECT ", Name).Append(String.Join(", ", Enumerable.Range(0, Keys.Length).Select(Function(k) "[" & KeyColumn(k) & "]")))
        ' It also takes the keys deleted after @Date from their 'd' headers. UNION lists a row
        ' that was deleted and inserted again only once.
        Sql.AppendFormat(" FROM [dbo].[AuditHeader] WHERE [TableName] = '[dbo].[{0}]' AND [Operation] = 'd' AND [AuditDate] > @Date) k", Name)
        ' LEFT JOIN keeps the deleted keys, whose values then come only from the old values of
        ' their details.
        Sql.AppendFormat(" LEFT JOIN [dbo].[{0}] t ON ", Name).Append(String.Join(" AND ", Keys.Select(Function(k, i) String.Format("CAST(t.[{0}] AS nvarchar(50)) = k.[K{1}]", k.ColumnName, i))))
        ' A key is dropped when its first header after @Date is an insert, because the row did not
        ' exist yet. With no header, ISNULL gives 'u' and the row is kept. Example: a row inserted
        ' at 10:00 is absent for @Date 09:00.
        Sql.AppendFormat(" WHERE ISNULL((SELECT f.[Operation] FROM [dbo].[AuditHeader] f WHERE f.[AuditHeaderID] = (SELECT MIN(h.[AuditHeaderID]) FROM [dbo].[AuditHeader] h WHERE {0} AND h.[AuditDate] > @Date)), 'u') <> 'i')", HeaderKey("h"))
        Return Sql.ToString()
    End Function

    ''' <summary>
    ''' Used only for the key parameters of TableRecoveryRow. Types other than int, smallint and
    ''' datetime become nvarchar(4000).
    ''' </summary>
    Private Shared Function SqlType(ByVal Column As DataColumn) As String
        Select Case Type.GetTypeCode(Column.DataType)
            Case TypeCode.Int32 : Return "int"
            Case TypeCode.Int16 : Return "smallint"
            Case TypeCode.DateTime : Return "datetime"
            Case Else : Return "nvarchar(4000)"
        End Select
    End Function

    Private Shared Function RecoveryRowSql(ByVal Table As DataTable) As String
        Dim Keys = Table.PrimaryKey
        ' The parameters are named after the key columns, so a key column ID of type int gives the
        ' parameter @ID int, and the table's recovery is filtered on them.
        Return String.Format("CREATE FUNCTION [dbo].[{0}_TableRecoveryRow] (@Date datetime, {1}) RETURNS TABLE AS RETURN (SELECT * FROM [dbo].[{0}_TableRecovery](@Date) WHERE {2})",
                             Table.TableName, String.Join(", ", Keys.Select(Function(k) "@" & k.ColumnName & " " & SqlType(k))),
                             String.Join(" AND ", Keys.Select(Function(k) "[" & k.ColumnName & "] = @" & k.ColumnName)))
    End Function

End Class
