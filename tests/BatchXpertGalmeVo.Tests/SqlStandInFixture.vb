Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>Starts the SQL Server stand-in (SqlServerStandIn.exe) on a free loopback port with an empty data folder, stops it after.</summary>
Public NotInheritable Class SqlStandInFixture
    Implements IDisposable

    Private ReadOnly _Process As Process
    Private ReadOnly _DataFolder As String = Path.Combine(Path.GetTempPath(), "SqlStandIn." & Guid.NewGuid().ToString("N"))

    Public ReadOnly Property Port As Integer

    Public Sub New()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServerStandIn.exe")
        Dim arguments As String = Port & " """ & _DataFolder & """"
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        _Process = Process.Start(New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & arguments, arguments)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        ' The stand-in writes one line once it listens.
        _Process.StandardOutput.ReadLine()
    End Sub

    Public Function ConnectionString(database As String) As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=sa", Port, database)
    End Function

    ''' <summary>Runs a batch on the given database and returns its rows.</summary>
    Public Function Query(database As String, sql As String) As List(Of Object())
        Dim rows As New List(Of Object())
        Using connection As New SqlConnection(ConnectionString(database))
            connection.Open()
            Using reader As SqlDataReader = New SqlCommand(sql, connection).ExecuteReader()
                Do
                    While reader.Read()
                        Dim row(reader.FieldCount - 1) As Object
                        reader.GetValues(row)
                        rows.Add(row)
                    End While
                Loop While reader.NextResult()
            End Using
        End Using
        Return rows
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _Process.HasExited Then _Process.Kill()
        _Process.WaitForExit()
        Directory.Delete(_DataFolder, True)
    End Sub
End Class
