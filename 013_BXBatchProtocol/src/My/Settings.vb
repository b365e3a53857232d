Option Strict On
Option Explicit On

Namespace My

    ''' <summary>
    ''' The user settings of the program: window state, the order and range of the batch tree and of the manual
    ''' operations, their columns, icon size and fonts.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        ''' <summary>
        ''' There is one shared instance, wrapped by Synchronized so that calls from different
        ''' threads lock on the same object; Default and My.Settings both return it.
        ''' </summary>
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()), MySettings)

        ''' <summary>
        ''' The name is in brackets because Default is a Visual Basic keyword.
        ''' </summary>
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
                ' The indexer returns Object, so each getter converts the stored or default value
                ' to the property's type.
                Return CType(Me("UpgradeRequired"), Boolean)
            End Get
            Set(ByVal value As Boolean)
                Me("UpgradeRequired") = value
            End Set
        End Property

        ''' <summary>
        ''' Mono writes a setting that was not set in this run as an empty value, which a String setting reads back as
        ''' "" (Enum.Parse of BatchTreeOrderBy then fails at the next start); so each one is given its value first.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(sender As Object, e As Global.System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            ' Reading PropertyValue gives the stored value or the attribute's default, and writing
            ' it back marks the entry as set and dirty; the save then writes every setting with a
            ' real value.
            For Each value As Global.System.Configuration.SettingsPropertyValue In PropertyValues
                value.PropertyValue = value.PropertyValue
            Next
        End Sub

        ''' <summary>
        ''' Mono's data bindings follow a "&lt;setting&gt;Changed" event of their source, not PropertyChanged: so the
        ''' views bound to the fonts and the icon size take a change from the settings dialog at once.
        ''' </summary>
        Public Event TreeViewImageSizeChanged As EventHandler
        Public Event TreeViewFontChanged As EventHandler
        Public Event DetailViewFontChanged As EventHandler
        Public Event RibbonFontChanged As EventHandler
        Public Event RibbonTabFontChanged As EventHandler

        ''' <summary>
        ''' The base raises PropertyChanged first, so handlers of both events see the new value.
        ''' </summary>
        Protected Overrides Sub OnPropertyChanged(sender As Object, e As Global.System.ComponentModel.PropertyChangedEventArgs)
            MyBase.OnPropertyChanged(sender, e)
            ' The names are matched as exact strings, so a renamed setting needs its Case renamed
            ' too; other settings raise no extra event.
            Select Case e.PropertyName
                Case "TreeViewImageSize" : RaiseEvent TreeViewImageSizeChanged(Me, EventArgs.Empty)
                Case "TreeViewFont" : RaiseEvent TreeViewFontChanged(Me, EventArgs.Empty)
                Case "DetailViewFont" : RaiseEvent DetailViewFontChanged(Me, EventArgs.Empty)
                Case "RibbonFont" : RaiseEvent RibbonFontChanged(Me, EventArgs.Empty)
                Case "RibbonTabFont" : RaiseEvent RibbonTabFontChanged(Me, EventArgs.Empty)
            End Select
        End Sub

        ''' <summary>
        ''' On the first run, with no user file yet, each setting takes the text of its
        ''' DefaultSettingValueAttribute, here False.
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
        ''' BatchTreeOrderBy is kept as a String; the comment above says Enum.Parse of
        ''' BatchTreeOrderBy reads it, so the default Time has to be a name of that enum.
        ''' </summary>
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

        ''' <summary>
        ''' The default is parsed as d.hh:mm:ss, so 7.00:00:00 is seven days, or 168 hours.
        ''' </summary>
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

        ''' <summary>
        ''' ManOpOrderBy is also a String, but its default byTime differs in form from
        ''' BatchTreeOrderBy's Time, so a value of one setting cannot be assumed to suit the other.
        ''' </summary>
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

        ''' <summary>
        ''' 30.00:00:00 is thirty days, or 720 hours.
        ''' </summary>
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

        ''' <summary>
        ''' ShowManOpUser and ShowManOpStation below both default to True.
        ''' </summary>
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
        ''' The icon size as the index of IconSizeType, the index of the settings dialog's choice.
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("0")>
        Public Property TreeViewImageSize() As Integer
            Get
                ' The value is stored as a plain index with a default of 0; nothing here checks
                ' that it lies within IconSizeType.
                Return CType(Me("TreeViewImageSize"), Integer)
            End Get
            Set(ByVal value As Integer)
                Me("TreeViewImageSize") = value
            End Set
        End Property

        ''' <summary>
        ''' The default text is turned into a Font by the Font type converter on first read:
        ''' Microsoft Sans Serif at 8.25 points.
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
        ''' Both ribbon fonts default to Segoe UI at 9 points, converted from their text in the same
        ''' way.
        ''' </summary>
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

    ''' <summary>
    ''' HideModuleName lets callers write My.Settings without naming this module.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module MySettingsProperty

        ''' <summary>
        ''' Settings returns the shared Default instance, so a change made through My.Settings
        ''' raises the events above on the same object that the views are bound to.
        ''' </summary>
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.BXBatchProtocol.My.MySettings
            Get
                Return Global.BXBatchProtocol.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
