Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Starts the SCADA runtime stand-in (Gp8Komm.exe) on a free loopback port with a project of this module (MultiMon)
''' and two HMI modules (HMI1 in folder Visu1, HMI2 in Visu2), and points the module's interface at it
''' (GALDATIA_PORT, GALDATIA_MODULE); stops it after.
''' </summary>
Public NotInheritable Class GaldaTiaStandInFixture
    Implements IDisposable

    Private ReadOnly _Process As Process

    Public ReadOnly Property DataFolder As String
    Public ReadOnly Property Port As Integer

    Public Sub New()
        ' Binding to port 0 lets the system pick a free port. The listener is stopped so the
        ' started process can bind it.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        ' The folder name includes the port, so fixtures running at the same time get separate
        ' folders.
        DataFolder = Path.Combine(Path.GetTempPath(), "GPMultiMonitorTests" & Port)
        Directory.CreateDirectory(DataFolder)
        Dim project As String = Path.Combine(DataFolder, "project.gpp")
        ' The project declares $SystemCommands:ActivateModule, the variable the runtime-mode test
        ' watches. GpMainPj.XML maps each module to its folder under DataFolder.
        File.WriteAllLines(project, {"$SystemCommands:ActivateModule string"})
        File.WriteAllText(Path.Combine(DataFolder, "GpMainPj.XML"),
            "<project><module name=""MultiMon"" modtype=""Tools"" id=""1"" dir=""MultiMon""/>" &
            "<module name=""HMI1"" modtype=""Bedienen"" id=""2"" dir=""Visu1""/>" &
            "<module name=""HMI2"" modtype=""Bedienen"" id=""3"" dir=""Visu2""/></project>")
        ' These variables are set in this process, before the process starts, for the code under
        ' test in this process to read.
        Environment.SetEnvironmentVariable("GALDATIA_PORT", Port.ToString())
        Environment.SetEnvironmentVariable("GALDATIA_MODULE", "MultiMon")

        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Gp8Komm.exe")
        _Process = StartProgram(exe, """" & project & """ /PORT=" & Port)
        ' Polls by connecting until the process accepts, pausing 100 ms between tries. If the
        ' process exits or 20 s pass, it throws with the process's error output.
        Dim deadline As DateTime = DateTime.Now.AddSeconds(20)
        Do
            Try
                Using client As New TcpClient()
                    client.Connect(IPAddress.Loopback, Port)
                End Using
                Exit Do
            Catch ex As SocketException
                If _Process.HasExited OrElse DateTime.Now > deadline Then
                    Throw New InvalidOperationException("The runtime stand-in did not start: " & _Process.StandardError.ReadToEnd())
                End If
                Threading.Thread.Sleep(100)
            End Try
        Loop
    End Sub

    ''' <summary>Starts a program of the test's folder (under Mono through mono).</summary>
    Public Shared Function StartProgram(exe As String, arguments As String) As Process
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        Dim info As New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & arguments, arguments)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Return Process.Start(info)
    End Function

    ''' <summary>
    ''' Waits up to 5 s for the kill so the process releases the folder before it is deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _Process.HasExited Then
            _Process.Kill()
            _Process.WaitForExit(5000)
        End If
        Directory.Delete(DataFolder, True)
    End Sub
End Class
