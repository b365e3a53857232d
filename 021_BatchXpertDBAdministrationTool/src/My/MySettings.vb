Namespace My

    ''' <summary>
    ''' The user settings of the program (kept per user by the .NET settings provider).
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' One shared instance for the program, wrapped so that access from several threads is
        ''' serialized.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)
        ''' <summary>
        ''' Records that the Shutdown handler is attached, so that reading Default again does not
        ''' attach it twice.
        ''' </summary>
        Private Shared addedHandler As Boolean

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                ' The first read of Default hooks My.Application.Shutdown. The settings are
                ' therefore saved at exit only if Default was read at least once and
                ' SaveMySettingsOnExit is still True.
                If Not addedHandler Then
                    addedHandler = True
                    AddHandler My.Application.Shutdown, Sub(sender, e) If My.Application.SaveMySettingsOnExit Then defaultInstance.Save()
                End If
                Return defaultInstance
            End Get
        End Property

        ''' <summary>True until the settings of an earlier version have been carried over.</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property UpgradeRequired() As Boolean
            Get
                Return CType(Me("UpgradeRequired"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                ' User scoped, so the setter changes the in-memory value; it is written to the
                ' user's file only by Save, for example the Save run at shutdown.
                Me("UpgradeRequired") = value
            End Set
        End Property

        ''' <summary>Shows the Update and Delete tabs.</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property AdvancedView() As Boolean
            Get
                ' False unless the user's settings file holds True.
                Return CType(Me("AdvancedView"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("AdvancedView") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' HideModuleName lets code write My.Settings instead of naming this module.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        Friend ReadOnly Property Settings() As Global.BatchXpert_DB_Administration_Tool.My.MySettings
            Get
                ' Goes through Default, so the first use of My.Settings also attaches the
                ' save-on-shutdown handler.
                Return Global.BatchXpert_DB_Administration_Tool.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
