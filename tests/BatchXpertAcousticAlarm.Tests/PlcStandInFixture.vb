Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>Starts the PLC stand-in (S7Plc.exe) on a free loopback port with DB2 for the alarm bit, stops it after.</summary>
Public NotInheritable Class PlcStandInFixture
    Implements IDisposable

    Private ReadOnly _Process As Process
    Private ReadOnly _SeedFile As String

    Public ReadOnly Property Port As Integer

    Public Sub New()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        _SeedFile = Path.GetTempFileName()
        File.WriteAllLines(_SeedFile, {"CPU 0 2", "DB 2 64"})
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "S7Plc.exe")
        Dim arguments As String = Port & " """ & _SeedFile & """"
        ' Under Mono the exe is run through the mono host, with its path as the first argument.
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        Dim info As New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & arguments, arguments)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        _Process = Process.Start(info)
        Dim line As String = _Process.StandardOutput.ReadLine()
        If line Is Nothing OrElse Not line.Contains("listening") Then
            Throw New InvalidOperationException("The PLC stand-in did not start: " & _Process.StandardError.ReadToEnd())
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _Process.HasExited Then
            _Process.Kill()
            _Process.WaitForExit(5000)
        End If
        File.Delete(_SeedFile)
    End Sub
End Class
