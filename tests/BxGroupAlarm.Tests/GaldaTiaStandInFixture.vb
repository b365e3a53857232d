Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the SCADA runtime stand-in (Gp8Komm.exe) on a free loopback port with a project of two module status
''' variables, and points the module's interface at it (GALDATIA_PORT); stops it after.
''' </summary>
Public NotInheritable Class GaldaTiaStandInFixture
    Implements IDisposable

    Private ReadOnly _Process As Process

    Public ReadOnly Property DataFolder As String

    Public Sub New()
        ' Port 0 lets the system pick a free loopback port, released at once for Gp8Komm.exe to
        ' bind. The port also makes the data folder name unique.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        DataFolder = Path.Combine(Path.GetTempPath(), "BxGroupAlarmTests" & port)
        Directory.CreateDirectory(DataFolder)
        Dim project As String = Path.Combine(DataFolder, "project.gpp")
        ' The project file holds the two module status variables, both integers starting at 0.
        File.WriteAllLines(project, {"PLC01:Act0001.St int 0", "PLC01:Act0002.St int 0"})
        ' These are process-wide settings for the module's interface. GroupAlarmTests expects the
        ' module name as the configuration subfolder under DataFolder.
        Environment.SetEnvironmentVariable("GALDATIA_PORT", port.ToString())
        Environment.SetEnvironmentVariable("GALDATIA_MODULE", "Group Alarm")

        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Gp8Komm.exe")
        Dim arguments As String = """" & project & """ /PORT=" & port
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        Dim info As New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & arguments, arguments)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        _Process = Process.Start(info)
        Dim deadline As DateTime = DateTime.Now.AddSeconds(20)
        ' Retries a TCP connect every 100 ms. The first accepted connection ends the loop.
        Do
            Try
                Using client As New TcpClient()
                    client.Connect(IPAddress.Loopback, port)
                End Using
                Exit Do
            Catch ex As SocketException
                ' Gives up once the process has ended or 20 seconds have passed, putting its error
                ' output into the exception.
                If _Process.HasExited OrElse DateTime.Now > deadline Then
                    Throw New InvalidOperationException("The runtime stand-in did not start: " & _Process.StandardError.ReadToEnd())
                End If
                Threading.Thread.Sleep(100)
            End Try
        Loop
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _Process.HasExited Then
            _Process.Kill()
            ' Waits at most five seconds before the data folder is deleted.
            _Process.WaitForExit(5000)
        End If
        Directory.Delete(DataFolder, True)
    End Sub
End Class
