Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user settings of the program: window state, material grouping, tree icon size and fonts.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' Synchronized wraps the instance so its members are thread-safe, and this single wrapped
        ''' instance is the one Default and My.Settings hand out, so every part of the program reads
        ''' and writes the same values.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

        ''' <summary>True until the settings of an earlier version have been carried over.</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property UpgradeRequired() As Boolean
            Get
                ' The indexer returns the value loaded for the current user, or the attribute's
                ' default when nothing is stored yet; setting it changes only the in-memory value
                ' until the settings are saved.
                Return CType(Me("UpgradeRequired"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UpgradeRequired") = value
            End Set
        End Property

        ''' <summary>
        ''' User-scoped like every setting here, so each Windows user keeps an own value; False
        ''' until one is saved.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("False")>
        Public Property Maximized() As Boolean
            Get
                Return CType(Me("Maximized"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("Maximized") = value
            End Set
        End Property

        ''' <summary>
        ''' The default text "ByMaterialType" is converted to MaterialGroupingOption by the settings
        ''' infrastructure, so that enum must keep a member with exactly this name for the default
        ''' to load.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("ByMaterialType")>
        Public Property MaterialGrouping() As MaterialGroupingOption
            Get
                Return CType(Me("MaterialGrouping"), MaterialGroupingOption)
            End Get
            Set(ByVal value As MaterialGroupingOption)
                Me("MaterialGrouping") = value
            End Set
        End Property

        ''' <summary>
        ''' Starts at 0 for a user who has saved no value.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property TreeViewImageSize() As Integer
            Get
                Return CType(Me("TreeViewImageSize"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("TreeViewImageSize") = value
            End Set
        End Property

        ''' <summary>
        ''' Fonts are kept as text such as "Microsoft Sans Serif, 9pt" and turned into a Font by its
        ''' type converter, both for the default and for saved values.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Microsoft Sans Serif, 9pt")>
        Public Property TreeViewFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("TreeViewFont"), Global.System.Drawing.Font)
            End Get
            Set(ByVal value As Global.System.Drawing.Font)
                Me("TreeViewFont") = value
            End Set
        End Property

        ''' <summary>
        ''' Same default as the tree font, 9 points.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Microsoft Sans Serif, 9pt")>
        Public Property DetailViewFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("DetailViewFont"), Global.System.Drawing.Font)
            End Get
            Set(ByVal value As Global.System.Drawing.Font)
                Me("DetailViewFont") = value
            End Set
        End Property

        ''' <summary>
        ''' The ribbon fonts default one point larger, at 10 points.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Microsoft Sans Serif, 10pt")>
        Public Property RibbonFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("RibbonFont"), Global.System.Drawing.Font)
            End Get
            Set(ByVal value As Global.System.Drawing.Font)
                Me("RibbonFont") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Microsoft Sans Serif, 10pt")>
        Public Property RibbonTabFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("RibbonTabFont"), Global.System.Drawing.Font)
            End Get
            Set(ByVal value As Global.System.Drawing.Font)
                Me("RibbonTabFont") = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Gives the rest of the program My.Settings, which is the shared Default instance.
    ''' </summary>
    Friend Module MySettingsProperty

        Friend ReadOnly Property Settings() As Global.BatchXpert_Material_Management.My.MySettings
            Get
                Return Global.BatchXpert_Material_Management.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
