Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user settings of the program: window state, the order and range of the batch tree and of the manual
    ''' operations, their columns, icon size and fonts.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property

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

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Time")>
        Public Property BatchTreeOrderBy() As String
            Get
                Return CType(Me("BatchTreeOrderBy"), String)
            End Get
            Set(ByVal value As String)
                Me("BatchTreeOrderBy") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("7.00:00:00")>
        Public Property BatchTreeTimeSpan() As Global.System.TimeSpan
            Get
                Return CType(Me("BatchTreeTimeSpan"), Global.System.TimeSpan)
            End Get
            Set(ByVal value As Global.System.TimeSpan)
                Me("BatchTreeTimeSpan") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("byTime")>
        Public Property ManOpOrderBy() As String
            Get
                Return CType(Me("ManOpOrderBy"), String)
            End Get
            Set(ByVal value As String)
                Me("ManOpOrderBy") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("30.00:00:00")>
        Public Property ManOpTimeSpan() As Global.System.TimeSpan
            Get
                Return CType(Me("ManOpTimeSpan"), Global.System.TimeSpan)
            End Get
            Set(ByVal value As Global.System.TimeSpan)
                Me("ManOpTimeSpan") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property ShowManOpUser() As Boolean
            Get
                Return CType(Me("ShowManOpUser"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ShowManOpUser") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("True")>
        Public Property ShowManOpStation() As Boolean
            Get
                Return CType(Me("ShowManOpStation"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("ShowManOpStation") = value
            End Set
        End Property

        ''' <summary>
        ''' The icon size (IconSizeType) as text; the settings dialog stores the index of its choice.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property TreeViewImageSize() As String
            Get
                Return CType(Me("TreeViewImageSize"), String)
            End Get
            Set(ByVal value As String)
                Me("TreeViewImageSize") = value
            End Set
        End Property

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

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Segoe UI, 9pt")>
        Public Property RibbonFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("RibbonFont"), Global.System.Drawing.Font)
            End Get
            Set(ByVal value As Global.System.Drawing.Font)
                Me("RibbonFont") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("Segoe UI, 9pt")>
        Public Property RibbonTabFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("RibbonTabFont"), Global.System.Drawing.Font)
            End Get
            Set(ByVal value As Global.System.Drawing.Font)
                Me("RibbonTabFont") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.BXBatchProtocol.My.MySettings
            Get
                Return Global.BXBatchProtocol.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
