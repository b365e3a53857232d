Namespace My

    ''' <summary>
    ''' The user settings of the program (kept per user by the .NET settings provider).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>Starts with the wizard instead of the advanced view.</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property StartupWizzardView() As Boolean
            Get
                Return CType(Me("StartupWizzardView"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("StartupWizzardView") = value
            End Set
        End Property

        ''' <summary>True until the settings of an earlier version have been carried over.</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property UpgradeRequired() As Boolean
            Get
                Return CType(Me("UpgradeRequired"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UpgradeRequired") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.BatchXpert_Project_Administration_Tool.My.MySettings
            Get
                Return Global.BatchXpert_Project_Administration_Tool.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
