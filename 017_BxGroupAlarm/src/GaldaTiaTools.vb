' Adds, removes and checks a registry key under HKEY_LOCAL_MACHINE that lists this program as a
' module, storing its executable name, menu and flag values under the key named by ModuleName.
Imports Microsoft.Win32

Public Class GaldaTiaTools

    Private Const ModuleName As String = "Group Alarm"
    Private Const ModuleExeName As String = "BxGroupAlarm.exe"

    Public Shared Sub RegisterModule()

        Dim subkey As RegistryKey
        Dim basekey As RegistryKey

        ' Writing under HKEY_LOCAL_MACHINE requires the process to run with administrative rights.
        basekey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Default)
        ' Opened writable; the Module key must already exist, since OpenSubKey returns Nothing for
        ' a missing key.
        Dim modulekey As RegistryKey = basekey.OpenSubKey("SOFTWARE\Wow6432Node\VELVIBEX\GaldaTia\8\Module", True)
        subkey = modulekey.CreateSubKey(ModuleName)
        subkey.SetValue("Ablauf", ModuleExeName, RegistryValueKind.String)
        subkey.SetValue("Editor", ModuleExeName, RegistryValueKind.String)
        subkey.SetValue("Menu", "BatchXpert", RegistryValueKind.String)
        subkey.SetValue("Flags", &H426, RegistryValueKind.DWord)
        subkey.Close()
        modulekey.Close()
        basekey.Close()


    End Sub

    Public Shared Sub UnregisterModule()

        Dim basekey As RegistryKey
        basekey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Default)
        ' The path repeats ModuleName's value literally; DeleteSubKeyTree throws when the key is
        ' absent, so call this only when registered.
        basekey.DeleteSubKeyTree("SOFTWARE\Wow6432Node\VELVIBEX\GaldaTia\8\Module\Group Alarm")
        basekey.Close()
    End Sub

    Public Shared Function IsModuleRegistered() As Boolean
        Dim basekey As RegistryKey
        basekey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Default)
        Dim key As RegistryKey = basekey.OpenSubKey("SOFTWARE\Wow6432Node\VELVIBEX\GaldaTia\8\Module\Group Alarm", False)
        basekey.Close()
        ' A missing key yields Nothing and counts as not registered.
        If key Is Nothing Then Return False
        key.Close()
        Return True
    End Function

End Class
