Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The settings of the program (applicationSettings of "BatchXpert UnitRecipeView.exe.config"): the PLC the
    ''' view connects to when no PLC of the batch configuration is given.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' A single shared instance, wrapped by ApplicationSettingsBase.Synchronized so that access
        ''' from several threads is serialized; every caller of Default gets this same object.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>
        ''' Application scoped, so the property is read-only at run time: the value comes from the
        ''' applicationSettings section of the config file, else from the default "1". Program.Main
        ''' passes it as the PLC number when the command line has no /PLC.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("1")>
        Public ReadOnly Property DefaultPlcNo() As Integer
            Get
                ' The indexer looks the setting up by name and returns Object; the string must
                ' match the property name exactly, or the lookup throws
                ' SettingsPropertyNotFoundException.
                Return CType(Me("DefaultPlcNo"), Integer)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("127.0.0.1")>
        Public ReadOnly Property DefaultIPAdress() As String
            Get
                Return CType(Me("DefaultIPAdress"), String)
            End Get
        End Property

        ''' <summary>
        ''' The CPU rack number, 0 when not configured.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public ReadOnly Property DefaultCpuRack() As Integer
            Get
                Return CType(Me("DefaultCpuRack"), Integer)
            End Get
        End Property

        ''' <summary>
        ''' The CPU slot number, 2 when not configured.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("2")>
        Public ReadOnly Property DefaultCpuSlot() As Integer
            Get
                Return CType(Me("DefaultCpuSlot"), Integer)
            End Get
        End Property
    End Class
End Namespace
