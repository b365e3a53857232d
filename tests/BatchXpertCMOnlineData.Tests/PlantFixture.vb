Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

''' <summary>
''' A BatchConfig database in the SQL Server stand-in (BatchXpert.config of a temporary installation folder points at
''' it) naming on PLC 1 actuators 1 (M101) and 2 (M102), analog input 1 (T101), polygon table 1 and unit 1 (R1, with
''' M101), on PLC 2 actuator 1 (M201); a PLC stand-in holds PLC 1's values, PLC 2 names a port where nothing answers.
''' </summary>
Public NotInheritable Class PlantFixture
    Implements IDisposable

    Public ReadOnly Sql As New SqlStandInFixture
    ''' <summary>
    ''' A fresh folder per fixture holds the PLC seed, the config file and the export files, and is
    ''' deleted in Dispose.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "BatchXpertCMOnlineData.Tests." & Guid.NewGuid().ToString("N"))
    Private ReadOnly _Plc As Process

    Private Shared Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        FreePort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
    End Function

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Dim port As Integer = FreePort()
        ' Actuator 1 (DB16 from byte 16): On, Auto, 1500 switchings, 36000 s run time; actuator 2 (from byte 32):
        ' simulated. Analog input 1 (DB18 from byte 16): 21.5. Polygon table 1 (DB25 from byte 100): (0,0), (10,20).
        ' Unit 1 (DB26 from byte 16): Run, step 2, phase 1.
        File.WriteAllLines(Path.Combine(Folder, "plc.seed"), {"CPU 0 2", "DB 16 64", "DB 18 64", "DB 25 300", "DB 26 64",
            "DATA 26 16 00 00 00 00 01 00 00 00 00 02 00 01",
            "DATA 16 16 00 00 00 00 05 00 00 00 00 00 05 DC 00 00 8C A0",
            "DATA 16 32 00 00 04 00",
            "DATA 18 16 00 00 00 00 41 AC 00 00",
            "DATA 25 104 00 00 00 00 00 00 00 00 41 20 00 00 41 A0 00 00"})
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "S7Plc.exe")
        Dim arguments As String = port & " """ & Path.Combine(Folder, "plc.seed") & """"
        _Plc = Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        _Plc.StandardOutput.ReadLine()

        Dim root As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test binaries, one directory per pass, until the folder holding
        ' BatchXpert.sln is found, since the schema script is found relative to it.
        While Not File.Exists(Path.Combine(root, "BatchXpert.sln"))
            root = Path.GetDirectoryName(root.TrimEnd(Path.DirectorySeparatorChar))
        End While
        ' GO lines separate batches for SQL tools and are not SQL themselves, so the script is
        ' split on them and each non-empty batch runs on its own.
        For Each batch As String In Regex.Split(File.ReadAllText(Path.Combine(root, "005_SeldaRioBatchXpert", "src", "DataBase", "Sql", "BatchConfig.sql")), "^\s*GO\s*$", RegexOptions.Multiline)
            ' The batch that creates the database has to run in master, because BatchConfig does
            ' not exist yet.
            If batch.Trim().Length > 0 Then Sql.Query(If(batch.Contains("CREATE DATABASE"), "master", "BatchConfig"), batch)
        Next
        For Each statement As String In {
            "INSERT INTO BC_PLCS (NO, TEXT_0, TEXT_1, TEXT_2, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS) VALUES (1, 'PLC 1', 'SPS 1', 'PLC 1', '127.0.0.1:" & port & "', 'S7300', 'Interface=Eth;Rack=0;Slot=2')",
            "INSERT INTO BC_PLCS (NO, TEXT_0, TEXT_1, TEXT_2, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS) VALUES (2, 'PLC 2', 'SPS 2', 'PLC 2', '127.0.0.1:" & FreePort() & "', 'S7300', 'Interface=Eth;Rack=0;Slot=2')",
            "INSERT INTO BC_ACT (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, MAINT_SW, MAINT_RUNTIME) VALUES (1, 1, 'M101', 'Pump', 'Pumpe', 'Pump', 1000, 100)",
            "INSERT INTO BC_ACT (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, MAINT_SW, MAINT_RUNTIME) VALUES (1, 2, 'M102', 'Valve', 'Ventil', 'Valve', 0, 0)",
            "INSERT INTO BC_AIN (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 1, 'T101', 'Temperature', 'Temperatur', 'Temperature')",
            "INSERT INTO BC_POLYGON (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 1, 'P1', 'Curve', 'Kurve', 'Curve')",
            "INSERT INTO BC_AREAS (NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 'Production', 'Produktion', 'Production')",
            "INSERT INTO BC_CLASSES (NO, BC_AREA_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 1, 'Reactor', 'Reaktor', 'Reactor')",
            "INSERT INTO BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 1, 1, 'Filling', 'Fuellen', 'Filling')",
            "INSERT INTO BC_UNITS (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, TYPE, BC_CLASS_NO) VALUES (1, 1, 'R1', 'Reactor 1', 'Reaktor 1', 'Reactor 1', 0, 1)",
            "INSERT INTO BC_UNIT_CM (UNIT_PLC_NO, UNIT_NO, MOD_PLC_NO, MOD_NO, MOD_TYPE) VALUES (1, 1, 1, 1, 'ACT')",
            "INSERT INTO BC_ACT (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, MAINT_SW, MAINT_RUNTIME) VALUES (2, 1, 'M201', 'Stirrer', 'Ruehrer', 'Stirrer', 0, 0)"}
            Sql.Query("BatchConfig", statement)
        Next
        ' The connection string is escaped because it is written as XML element text.
        File.WriteAllText(Path.Combine(Folder, "BatchXpert.config"), "<configuration><applicationSettings><BatchXpert><setting name=""BatchConfigConnectionString""><value>" &
            System.Security.SecurityElement.Escape(Sql.ConnectionString("BatchConfig")) & "</value></setting></BatchXpert></applicationSettings></configuration>")
        ' The installation path is set in the process environment, so the window opened in this
        ' process and the programs started by Run, which inherit it, read this folder's
        ' BatchXpert.config.
        Environment.SetEnvironmentVariable("BX_INSTALLATION_PATH", Folder)
    End Sub

    ''' <summary>Runs the program with the arguments and returns its exit code and console output.</summary>
    Public Function Run(ParamArray arguments As String()) As Tuple(Of Integer, String)
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BatchXpert CM Online Data.exe")
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", arguments.Select(Function(a) """" & a & """"))) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using program As Process = Process.Start(info)
            ' Standard error is read asynchronously while standard output is read to its end, so a
            ' full pipe on either stream cannot block the child while the other is being read.
            Dim errors = program.StandardError.ReadToEndAsync()
            Dim output As String = program.StandardOutput.ReadToEnd()
            ' Allows the program 60 s; the output is returned together with the error text, output
            ' first.
            Assert.True(program.WaitForExit(60000), "the program did not end")
            Return Tuple.Create(program.ExitCode, output & errors.Result)
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _Plc.HasExited Then _Plc.Kill()
        _Plc.WaitForExit()
        Sql.Dispose()
        Directory.Delete(Folder, True)
    End Sub
End Class
