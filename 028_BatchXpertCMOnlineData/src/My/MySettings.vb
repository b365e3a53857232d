Namespace My

    ''' <summary>
    ''' The settings of the program: the user's view (window state, fonts, icon size, kept per user) and the
    ''' BatchConfig connection the tag value table adapter opens when it is given none.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' A single synchronized wrapper for the process, so settings touched from several threads
        ''' go through one lock; Default and My.Settings both return it.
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
                ' A per-user store with no saved value yields the default True, so a new or reset
                ' store reads True here until False is set and saved.
                Return CType(Me("UpgradeRequired"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UpgradeRequired") = value
            End Set
        End Property

        ''' <summary>
        ''' Per-user flag for the main window's maximized state; it defaults to False, so the first
        ''' start uses the normal window size.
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

        ''' <summary>0 small, 1 medium icons.</summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property TreeViewImageSize() As Integer
            Get
                ' The stored Integer is unboxed as it is; this property applies no range to it.
                Return CType(Me("TreeViewImageSize"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("TreeViewImageSize") = value
            End Set
        End Property

        ''' <summary>
        ''' Font settings are saved as text and turned back into Font objects by the type converter
        ''' for Font; the tree and detail views both default to 8.25 points.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Microsoft Sans Serif, 8.25pt")>
        Public Property TreeViewFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("TreeViewFont"), Global.System.Drawing.Font)
            End Get
            Set(ByVal value As Global.System.Drawing.Font)
                Me("TreeViewFont") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Microsoft Sans Serif, 8.25pt")>
        Public Property DetailViewFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("DetailViewFont"), Global.System.Drawing.Font)
            End Get
            Set(ByVal value As Global.System.Drawing.Font)
                Me("DetailViewFont") = value
            End Set
        End Property

        ''' <summary>
        ''' Both ribbon fonts default to 9.25 points, one point larger than the tree and detail
        ''' fonts.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Microsoft Sans Serif, 9.25pt")>
        Public Property RibbonFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("RibbonFont"), Global.System.Drawing.Font)
            End Get
            Set(ByVal value As Global.System.Drawing.Font)
                Me("RibbonFont") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Microsoft Sans Serif, 9.25pt")>
        Public Property RibbonTabFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("RibbonTabFont"), Global.System.Drawing.Font)
            End Get
            Set(ByVal value As Global.System.Drawing.Font)
                Me("RibbonTabFont") = value
            End Set
        End Property

        ''' <summary>
        ''' Application-scoped and marked as a connection string, so every user shares one value
        ''' read from the application's configuration; the default opens the BatchConfig catalog
        ''' with Windows authentication.
        ''' </summary>
        <Global.System.Configuration.ApplicationScopedSettingAttribute(),
         Global.System.Configuration.SpecialSettingAttribute(Global.System.Configuration.SpecialSetting.ConnectionString),
         Global.System.Configuration.DefaultSettingValueAttribute("Data Source=127.0.0.1;Initial Catalog=BatchConfig;Integrated Security=True")>
        Public ReadOnly Property BatchConfigConnectionString() As String
            Get
                ' There is no setter, and application-scoped values are not written by Save, so
                ' changing the database means editing the configuration file.
                Return CType(Me("BatchConfigConnectionString"), String)
            End Get
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty
        ''' <summary>
        ''' Returns the shared Default instance, which keeps My.Settings and MySettings.Default the
        ''' same object.
        ''' </summary>
        Friend ReadOnly Property Settings() As Global.BatchXpert_CM_Online_Data.My.MySettings
            Get
                Return Global.BatchXpert_CM_Online_Data.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
