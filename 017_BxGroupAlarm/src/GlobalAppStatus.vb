' Holds process-wide, lazily created state: the alarm group configuration, the settings, and the
' single AlarmGroupRuntime built from that configuration. Both XML paths are formed once, when the
' class is first used, by appending a fixed file name to the GaldaTia config path without adding a
' separator. A missing file yields an empty object, and read errors are logged rather than thrown.
Imports SeldaRio.Logging
Imports Velvibex.GaldaTia.GpClientIntf

Public Class GlobalAppStatus

    Private Shared _Configuration As GroupAlarms
    Private Shared _ConfigurationFileName As String = GpHelper.GetAppIntf.ConfigPath & "AlarmGroupConfig.xml"

    Private Shared _Settings As Settings
    Private Shared _SettingsFileName As String = GpHelper.GetAppIntf.ConfigPath & "Settings.xml"

    Private Shared _Runtime As AlarmGroupRuntime

    Public Shared ReadOnly Property ConfigurationFileName As String
        Get
            Return _ConfigurationFileName
        End Get
    End Property
    Public Shared ReadOnly Property Configuration As GroupAlarms
        Get
            Try
                If _Configuration Is Nothing Then
                    ' Assigned before reading, so if ReadXml throws, the object kept here is
                    ' returned as it is and no later access reads the file again.
                    _Configuration = New GroupAlarms

                    If Not String.IsNullOrWhiteSpace(_ConfigurationFileName) Then
                        Dim Info As New IO.FileInfo(_ConfigurationFileName)

                        If Info.Exists Then
                            _Configuration.ReadXml(_ConfigurationFileName)
                        End If

                    End If
                End If
            Catch ex As Exception
                LogManager.DefLogger.Error("Could not load Configuration from file with error: {0}", ex)
            End Try
            Return _Configuration
        End Get
    End Property

    Public Shared ReadOnly Property SettingsFilename As String
        Get
            Return _SettingsFileName
        End Get
    End Property
    Public Shared ReadOnly Property Settings As Settings
        Get
            Try
                If _Settings Is Nothing Then
                    _Settings = New Settings

                    If Not String.IsNullOrWhiteSpace(_SettingsFileName) Then
                        Dim Info As New IO.FileInfo(_SettingsFileName)

                        If Info.Exists Then
                            _Settings.ReadXml(_SettingsFileName)
                        End If

                    End If
                End If
                ' Runs on every access, so the ShowRuntimeUI key exists even when the file lacks
                ' it; StartupRuntime reads that key with First, which throws when nothing matches.
                CheckSettings(_Settings)
            Catch ex As Exception
                LogManager.DefLogger.Error("Could not load Settings from file with error {0}", ex)
            End Try
            Return _Settings
        End Get
    End Property

    Public Shared ReadOnly Property Runtime As AlarmGroupRuntime
        Get
            If _Runtime Is Nothing Then
                ' Built once from the Configuration object; every later caller gets this same
                ' instance.
                _Runtime = New AlarmGroupRuntime(Configuration)
            End If
            Return _Runtime
        End Get
    End Property


    Private Shared Sub CheckSettings(Settings As Settings)
        ' Select with a filter returns plain DataRows, cast here to the typed row array; an empty
        ' array means the key is absent, and it is then added with the default True.
        Dim SItem() = CType(Settings.SettingItems.Select("Key='ShowRuntimeUI'"), Settings.SettingItemsRow())
        If SItem.Length = 0 Then
            Settings.SettingItems.AddSettingItemsRow("ShowRuntimeUI", "True")
        End If
    End Sub
End Class
