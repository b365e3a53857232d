Imports System.Diagnostics
Imports System.IO

''' <summary>
''' Runs BxFirewall.exe with its switches; the firewall stand-in keeps its rules in a file of the test's own.
''' </summary>
Public Class BxFirewallTests
    Implements IDisposable

    ''' <summary>
    ''' Per-test rules file handed to BxFirewall.exe through WINDOWS_FIREWALL_STORE. File.Delete in
    ''' Dispose does not throw if it was never created.
    ''' </summary>
    Private ReadOnly _Store As String = Path.Combine(Path.GetTempPath(), "BxFirewall.Tests." & Guid.NewGuid().ToString("N") & ".xml")

    Private Function Run(arguments As String, ByRef output As String) As Integer
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "BxFirewall.exe")
        Dim mono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing
        Dim info As New ProcessStartInfo(If(mono, "mono", exe), If(mono, """" & exe & """ " & arguments, arguments)) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory}
        info.EnvironmentVariables("WINDOWS_FIREWALL_STORE") = _Store
        Using p As Process = Process.Start(info)
            ' The whole output is read before waiting for exit, so a full output pipe cannot stall
            ' the tool.
            output = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub InstallListAndUninstallTheRules()
        Dim output As String = Nothing

        ' Before any install, the check exits with 0 and reports missing rules. After -Install,
        ' the same check in one run exits with 1.
        Assert.Equal(0, Run("-ArePortsEnabled", output))
        Assert.Contains("Not all BatchXpert firewall rules", output)

        Assert.Equal(1, Run("-Install -ListRules -ArePortsEnabled", output))
        ' The rule list pads each rule name to 50 characters before its status.
        Assert.Contains("BatchXpert Sync Service".PadRight(50) & "Enabled", output)
        Assert.Equal(1, Run("-IsEchoEnabled", output))

        Assert.Equal(0, Run("-Uninstall -ListRules -ArePortsEnabled", output))
        Assert.Contains("BatchXpert Sync Service".PadRight(50) & "Not installed", output)
        Assert.Equal(0, Run("-IsEchoEnabled", output))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(_Store)
    End Sub
End Class
