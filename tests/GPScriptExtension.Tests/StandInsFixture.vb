Imports System.Data.SqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the SQL Server stand-in with a BatchConfig database holding enumeration 5 "Colour" (1 Red, 2 Green,
''' 3 Blue) and the SCADA runtime stand-in with the variable Plant:Colour (1), each on a free loopback port, and
''' points the library's BatchConfig connection and the module's interface (GALDATIA_PORT) at them; stops both after.
''' </summary>
Public NotInheritable Class StandInsFixture
    Implements IDisposable

    Private ReadOnly _Sql As Process
    Private ReadOnly _Runtime As Process
    Private ReadOnly _DataFolder As String = Path.Combine(Path.GetTempPath(), "GPScriptExtensionTests." & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_DataFolder)
        Dim sqlPort As Integer = FreePort()
        _Sql = Start("SqlServerStandIn.exe", sqlPort & " """ & Path.Combine(_DataFolder, "sql") & """")
        _Sql.StandardOutput.ReadLine()
        Dim connection As String = String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=sa;Pooling=false", sqlPort, "{0}")
        Execute(String.Format(connection, "master"), "CREATE DATABASE [BatchConfig]")
        Dim batchConfig As String = String.Format(connection, "BatchConfig")
        Execute(batchConfig, "CREATE TABLE [BC_ENUMS] ([NO] int NOT NULL, [TEXT_0] nvarchar(100) NULL, [TEXT_1] nvarchar(100) NULL, [TEXT_2] nvarchar(100) NULL, PRIMARY KEY ([NO]))")
        Execute(batchConfig, "CREATE TABLE [BC_ENUM_VALS] ([BC_ENUM_NO] int NOT NULL, [NO] int NOT NULL, [TEXT_0] nvarchar(100) NULL, [TEXT_1] nvarchar(100) NULL, [TEXT_2] nvarchar(100) NULL, PRIMARY KEY ([BC_ENUM_NO], [NO]))")
        Execute(batchConfig, "INSERT INTO BC_ENUMS (NO, TEXT_0) VALUES (5, 'Colour')")
        For Each value In {"1, 'Red'", "2, 'Green'", "3, 'Blue'"}
            Execute(batchConfig, "INSERT INTO BC_ENUM_VALS (BC_ENUM_NO, NO, TEXT_0) VALUES (5, " & value & ")")
        Next
        SeldaRio.BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.BatchConfigConnection = batchConfig

        Dim runtimePort As Integer = FreePort()
        Dim project As String = Path.Combine(_DataFolder, "plant.gpp")
        File.WriteAllLines(project, {"$ScriptExtension:Execute string", "SysIntern:Language int 0", "Plant:Colour int 1"})
        Environment.SetEnvironmentVariable("GALDATIA_PORT", runtimePort.ToString())
        Environment.SetEnvironmentVariable("GALDATIA_MODULE", "ScriptExt")
        _Runtime = Start("Gp8Komm.exe", """" & project & """ /PORT=" & runtimePort)
        _Runtime.StandardOutput.ReadLine()
    End Sub

    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Private Shared Function Start(program As String, arguments As String) As Process
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program)
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        Return Process.Start(New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & arguments, arguments)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
    End Function

    Private Shared Sub Execute(connectionString As String, sql As String)
        Using connection As New SqlConnection(connectionString)
            connection.Open()
            Call New SqlCommand(sql, connection).ExecuteNonQuery()
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each server In {_Runtime, _Sql}
            If Not server.HasExited Then server.Kill()
            server.WaitForExit(5000)
        Next
        Directory.Delete(_DataFolder, True)
    End Sub
End Class
