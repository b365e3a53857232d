Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Runs BxPlcBackup.exe on a BatchConfig database in the SQL Server stand-in (BatchXpert.config beside the program
''' points at it) whose PLCs are a PLC stand-in started here.
''' </summary>
Public Class BxPlcBackupTests
    Implements IClassFixture(Of SqlStandInFixture), IDisposable

    Private ReadOnly _Sql As SqlStandInFixture
    Private ReadOnly _Plc As Process
    Private ReadOnly _PlcPort As Integer
    Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath(), "BxPlcBackup.Tests." & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' This config sits beside the test binaries, the folder BxPlcBackup.exe runs from. It is
    ''' written for each instance and deleted in Dispose.
    ''' </summary>
    Private ReadOnly _Config As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BatchXpert.config")

    Public Sub New(sql As SqlStandInFixture)
        _Sql = sql
        Directory.CreateDirectory(_Folder)
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        _PlcPort = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        ' Seed: DB 2 of 64 bytes with 12 34 at byte 4, and DB 7 of 10 bytes. Against it, a PLC row
        ' with Slot=2 backs up and one with Slot=5 fails.
        File.WriteAllLines(Path.Combine(_Folder, "plc.seed"), {"CPU 0 2", "DB 2 64", "DATA 2 4 12 34", "DB 7 10"})
        _Plc = Start("S7Plc.exe", _PlcPort & " """ & Path.Combine(_Folder, "plc.seed") & """")
        ' Waits for the PLC process's first output line before anything connects.
        _Plc.StandardOutput.ReadLine()

        ' Only BC_PLCS is created, and only if missing. The DELETE then starts every test without
        ' PLC rows.
        _Sql.Query("master", "IF DB_ID('BatchConfig') IS NULL CREATE DATABASE BatchConfig")
        _Sql.Query("BatchConfig", "IF OBJECT_ID('BC_PLCS') IS NULL CREATE TABLE [dbo].[BC_PLCS] ([NO] int NOT NULL PRIMARY KEY, [TEXT_0] nvarchar(50), [TEXT_1] nvarchar(50), [TEXT_2] nvarchar(50), [PLC_ADDRESS] nvarchar(50), [PLC_TYPE] nvarchar(20), [PLC_CONN_PARAMS] nvarchar(255))")
        _Sql.Query("BatchConfig", "DELETE FROM BC_PLCS")
        File.WriteAllText(_Config, "<configuration><applicationSettings><BatchXpert><setting name=""BatchConfigConnectionString""><value>" &
            System.Security.SecurityElement.Escape(_Sql.ConnectionString("BatchConfig")) & "</value></setting></BatchXpert></applicationSettings></configuration>")
    End Sub

    Private Sub AddPlc(no As Integer, name As String, slot As Integer)
        ' Every PLC row points at the same loopback PLC process; only number, name and slot
        ' differ.
        _Sql.Query("BatchConfig", String.Format("INSERT INTO BC_PLCS (NO, TEXT_0, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS) VALUES ({0}, '{1}', '127.0.0.1:{2}', 'S7300', 'Interface=Eth;Rack=0;Slot={3}')", no, name, _PlcPort, slot))
    End Sub

    Private Shared Function Start(program As String, arguments As String) As Process
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, program)
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        ' Under Mono the program runs through the mono host, with its quoted path as first
        ' argument.
        Return Process.Start(New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & arguments, arguments)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
    End Function

    Private Function RunBackup(arguments As String, ByRef output As String) As Integer
        ' The folder is passed with a trailing separator. Output is read to the end before
        ' WaitForExit, so the pipe cannot fill up.
        Using p As Process = Start("BxPlcBackup.exe", "-dir=""" & _Folder & Path.DirectorySeparatorChar & """ " & arguments)
            output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub BacksUpEveryPlc()
        AddPlc(1, "Mixer", 2)
        AddPlc(2, "Dosing", 2)
        Dim output As String = Nothing

        ' An empty argument list backs up every PLC row.
        Assert.Equal(0, RunBackup("", output))

        Dim files As String() = Directory.GetFiles(_Folder, "*.s7bak")
        Assert.Equal(2, files.Length)
        Assert.Contains(files, Function(f) Path.GetFileName(f).StartsWith("PLC 1 Mixer Online Backup"))
        Assert.Contains(files, Function(f) Path.GetFileName(f).StartsWith("PLC 2 Dosing Online Backup"))
        ' The tool's file holds the blocks of the CPU.
        Dim backup As String() = File.ReadAllLines(files(0))
        Assert.Contains("DB 2 64", backup)
        ' The dump starts at byte 0, so the seeded 12 34 at byte 4 appear as the fifth and sixth
        ' bytes, with zeros around them.
        Assert.Contains("DATA 2 0 00 00 00 00 12 34 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00 00", backup)
        Assert.Contains("DB 7 10", backup)
    End Sub

    <Fact>
    Public Sub ReportsAFailingTool()
        ' No CPU sits in slot 5: the tool ends with an error code.
        AddPlc(3, "Filling", 5)
        Dim output As String = Nothing

        ' Masking with 255 keeps the low byte, so an exit code of 255 and one of -1 both give 255.
        Assert.Equal(255, RunBackup("-plc=3", output) And 255)

        Assert.Contains("The Backup tool failed to backup the plc. the error code was: 2", output)
        ' A failed backup leaves no .s7bak file behind.
        Assert.Empty(Directory.GetFiles(_Folder, "*.s7bak"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _Plc.HasExited Then _Plc.Kill()
        _Plc.WaitForExit()
        File.Delete(_Config)
        Directory.Delete(_Folder, True)
    End Sub
End Class
