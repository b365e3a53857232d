Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>Starts the SQL Server stand-in (SqlServerStandIn.exe) on a free loopback port with an empty data folder,
''' creates the databases Repairable and Lost with a table T, stops it, overwrites a page of T in each file and starts
''' it again, so that it finds both files damaged and marks the databases SUSPECT. Stops it after.</summary>
Public Class DamagedDatabasesFixture
    Implements IDisposable

    Public Const Rows As Integer = 1010
    Private _Process As Process
    Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath(), "SqlRepair.Tests." & Guid.NewGuid().ToString("N"))
    Public ReadOnly Property Port As Integer

    Public Sub New()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        StartServer()
        For Each database In {"Repairable", "Lost"}
            Using connection As New SqlConnection(ConnectionString("master"))
                connection.Open()
                ' Ten rows of 80 characters, then their three-fold cross join: a table of many pages.
                For Each statement In {"CREATE DATABASE " & database, "USE " & database, "CREATE TABLE T (ID int, NAME nvarchar(100))",
                                 "INSERT INTO T (ID, NAME) VALUES " & String.Join(", ", Enumerable.Range(1, 10).Select(Function(i) "(" & i & ", '" & New String("x"c, 80) & "')")),
                                 "INSERT INTO T (ID, NAME) SELECT a.ID, a.NAME FROM T a CROSS JOIN T b CROSS JOIN T c"}
                    Call New SqlCommand(statement, connection).ExecuteNonQuery()
                Next
            End Using
        Next
        _Process.Kill()
        _Process.WaitForExit()
        For Each file In {"Repairable", "Lost"}
            Using stream As New FileStream(Path.Combine(_Folder, file & ".mdf"), FileMode.Open)
                Dim header(17) As Byte
                stream.Read(header, 0, 18)
                Dim pageSize As Integer = header(16) * 256 + header(17)
                ' A page in the middle of the file belongs to T: its header and first cells become garbage.
                stream.Position = (stream.Length \ pageSize \ 2) * pageSize
                stream.Write(Enumerable.Repeat(CByte(&HFF), 100).ToArray(), 0, 100)
            End Using
        Next
        StartServer()
    End Sub

    Private Sub StartServer()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServerStandIn.exe")
        Dim arguments As String = Port & " """ & _Folder & """"
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        _Process = Process.Start(New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & arguments, arguments)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        ' The stand-in writes one line once it listens.
        _Process.StandardOutput.ReadLine()
    End Sub

    Public Function ConnectionString(database As String) As String
        Return String.Format("Server=127.0.0.1,{0};Database={1};UID=sa;PWD=sa;Pooling=false", Port, database)
    End Function

    Public Function Scalar(sql As String) As Object
        Using connection As New SqlConnection(ConnectionString("master"))
            connection.Open()
            Return New SqlCommand(sql, connection).ExecuteScalar()
        End Using
    End Function

    ''' <summary>Runs SqlRepair.exe on the stand-in (a connection string without blanks); its exit code (-2 reads 254 under Mono).</summary>
    Public Function RunSqlRepair(ParamArray arguments As String()) As Integer
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlRepair.exe")
        Dim line As String = "-connectionString=" & ConnectionString("master") & " " & String.Join(" ", arguments)
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        Using tool As Process = Process.Start(New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & line, line)) With {.UseShellExecute = False})
            tool.WaitForExit()
            Return If(tool.ExitCode > 127, tool.ExitCode - 256, tool.ExitCode)
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _Process.HasExited Then _Process.Kill()
        _Process.WaitForExit()
        Directory.Delete(_Folder, True)
    End Sub
End Class
