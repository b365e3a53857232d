Imports SeldaRio.BatchXpert.Utils

''' <summary>
''' The suite's exceptions in the Windows firewall: OK when every rule is installed and enabled.
''' Saving installs them anew.
''' </summary>
Public Class FirewallSettings
    Inherits ManagementSettingBase

    Private Manager As New BatchXpertFirewallManager()

    Public Sub New()
        MyBase.New("Windows Firewall", "Windows")
    End Sub

    Public Overrides Sub DoRefresh()
        Dim Missing = (From s In Manager.GetRuleInstallStatus() Where Not s.isInstalled OrElse Not s.FirewallRule.IsEnable Select s.Definition.Name).ToList
        If Missing.Count = 0 Then
            SettingsValue = "All exceptions installed"
            State = EnumTaskState.OK
        Else
            SettingsValue = "Missing: " & String.Join(", ", Missing)
            State = EnumTaskState.Mismatch
        End If
    End Sub

    Public Overrides Sub DoSave()
        Manager.InstallExceptions()
    End Sub

End Class
