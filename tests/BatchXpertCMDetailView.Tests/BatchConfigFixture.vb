Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

''' <summary>
''' Starts the SQL Server stand-in on a free loopback port with a BatchConfig database made from the shipped schema
''' (one controller with the actuator 1 "Valve 1" and the user "engineer" who may edit control modules), points the
''' suite's settings at it (BatchXpert.config in a temporary installation folder), stops it after.
''' </summary>
Public NotInheritable Class BatchConfigFixture
    Implements IDisposable

    Private ReadOnly _Process As Process
    Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath(), "CMDetailView.Tests." & Guid.NewGuid().ToString("N"))
    Public ReadOnly Port As Integer

    Public Sub New()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Directory.CreateDirectory(_Folder)
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SqlServerStandIn.exe")
        Dim arguments As String = Port & " """ & Path.Combine(_Folder, "sql") & """"
        Dim mono As Boolean = System.Type.GetType("Mono.Runtime") IsNot Nothing
        _Process = Process.Start(New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & arguments, arguments)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        _Process.StandardOutput.ReadLine()
        Try
            Dim script As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BatchConfig.sql"))
            For Each batch As String In Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline)
                If batch.Trim().Length > 0 Then Execute(If(batch.Contains("CREATE DATABASE"), "master", "BatchConfig"), batch)
            Next
            Execute("BatchConfig", "INSERT INTO BC_ENG_UNITS (TEXT_0, TEXT_1, TEXT_2) VALUES (@p0, @p0, @p0)", "kg")
            Execute("BatchConfig", "INSERT INTO BC_PLCS (NO, TEXT_0, TEXT_1, TEXT_2, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS) VALUES (@p0, @p1, @p1, @p1, @p2, @p3, @p4)",
                    1, "PLC 1", "127.0.0.1", "S7", "")
            Execute("BatchConfig", "INSERT INTO BC_ACT (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, MAINT_SW, MAINT_RUNTIME, MAINT_SW_VAL, MAINT_RUNTIME_VAL, COMMENT, " &
                    "IO_ADRESS, STATION_ADRESS, STATION_NAME, FBA1_IO_ADRESS, FBA2_IO_ADRESS, IO_TYPE) VALUES (@p0, @p0, @p1, @p2, @p2, @p2, @p3, @p3, @p3, @p3, @p4, @p5, @p0, @p6, @p4, @p4, @p3)",
                    1, "V1", "Valve 1", 0, "", "E1.0", "ET200")
            Execute("BatchConfig", "INSERT INTO BC_USERS (ID, USER_NAME, PASSWORD, FLAGS, DEFAULT_LANG_ID) VALUES (@p0, @p1, @p2, @p3, @p4)",
                    1, "engineer", WeldeNia.LoginHelper.GetPasswordKey(1, "secret"), 1 << (WeldeNia.LoginHelper.EditorUserLevel.PlantConfigEdit - 1), 0)
        Catch
            Dispose()
            Throw
        End Try
        File.WriteAllText(Path.Combine(_Folder, "BatchXpert.config"),
            "<configuration><applicationSettings><BatchXpert><setting name=""BatchConfigConnectionString""><value>" & ConnectionString() &
            "</value></setting></BatchXpert></applicationSettings></configuration>")
        Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", _Folder)
    End Sub

    Public Function ConnectionString(Optional database As String = "BatchConfig") As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=sa", Port, database)
    End Function

    Public Sub Execute(database As String, sql As String, ParamArray values As Object())
        Using connection As New SqlConnection(ConnectionString(database))
            connection.Open()
            Dim command As New SqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, values(i))
            Next
            command.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Scalar(sql As String) As Object
        Using connection As New SqlConnection(ConnectionString())
            connection.Open()
            Return New SqlCommand(sql, connection).ExecuteScalar()
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _Process.HasExited Then _Process.Kill()
        _Process.WaitForExit()
        Try
            Directory.Delete(_Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
