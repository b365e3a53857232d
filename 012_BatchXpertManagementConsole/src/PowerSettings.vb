Imports System.Text.RegularExpressions
Imports SeldaRio.BatchXpert.Environment

''' <summary>
''' The station must not go to standby while it runs the plant: OK when the current power scheme
''' never sends it to standby on mains power. Saving sets that. Read and written through powercfg.exe.
''' </summary>
Public Class PowerSettings
    Inherits ManagementSettingBase

    ' Windows keeps powercfg.exe in its system folder; a system without one looks in the installation folder.
    Private Shared ReadOnly PowerCfgPath As String = IO.Path.Combine(If(Environment.SystemDirectory <> "", Environment.SystemDirectory, BxInstallation.GetBatchXpertPath), "powercfg.exe")

    Public Sub New()
        MyBase.New("Power Settings", "Windows")
    End Sub

    Public Overrides Sub DoRefresh()
        Dim Output = RunPowerCfg("/query SCHEME_CURRENT SUB_SLEEP STANDBYIDLE")
        Dim Index = Regex.Match(Output, "Current AC Power Setting Index: 0x([0-9a-fA-F]+)")
        If Not Index.Success Then Throw New InvalidOperationException(Output)

        Dim Seconds = Convert.ToInt32(Index.Groups(1).Value, 16)
        If Seconds = 0 Then
            SettingsValue = "Standby: never"
            State = EnumTaskState.OK
        Else
            SettingsValue = String.Format("Standby after {0} min", Seconds \ 60)
            State = EnumTaskState.Mismatch
        End If
    End Sub

    Public Overrides Sub DoSave()
        RunPowerCfg("/change standby-timeout-ac 0")
    End Sub

    Private Function RunPowerCfg(ByVal arguments As String) As String
        Dim Info As New ProcessStartInfo(PowerCfgPath, arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True}
        Using PowerCfg = Process.Start(Info)
            Dim Output = PowerCfg.StandardOutput.ReadToEnd()
            PowerCfg.WaitForExit()
            If PowerCfg.ExitCode <> 0 Then Throw New InvalidOperationException(Output)
            Return Output
        End Using
    End Function

End Class
