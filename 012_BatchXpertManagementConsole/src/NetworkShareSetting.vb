Imports SeldaRio.BatchXpert.Environment

''' <summary>
''' The data folder that the station shares with the network. WindowsSettingsApplet names its
''' description but does not add it to the list.
''' </summary>
Public Class NetworkShareSetting
    Inherits ManagementSettingBase

    Public Sub New()
        MyBase.New("Network Share", "Windows")
    End Sub

    Public Overrides Sub DoRefresh()
        SettingsValue = BxInstallation.GetDataPath
        State = If(IO.Directory.Exists(SettingsValue), EnumTaskState.OK, EnumTaskState.Mismatch)
    End Sub

End Class
