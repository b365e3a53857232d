<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.PanelInvisible = New System.Windows.Forms.Panel()
        Me.TabControlLocalizationDummy = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.MessageLogView = New SeldaRio.Forms.MessageLogView()
        Me.RibbonMain = New System.Windows.Forms.Ribbon()
        Me.RibbonCheckBoxAdvancedView = New System.Windows.Forms.RibbonButton()
        Me.RibbonOrbMenuItemClose = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonButtonAbout = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonLanguage = New System.Windows.Forms.RibbonButton()
        Me.OrbText = New SeldaRio.Localization.LocalizedText()
        Me.SqlBatchConfigConnection = New System.Data.SqlClient.SqlConnection()
        Me.SqlBDEConnection = New System.Data.SqlClient.SqlConnection()
        Me.SqlMaterialConfigConnection = New System.Data.SqlClient.SqlConnection()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabControlLocalizationDummy.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelMain)
        Me.SplitContainer1.Panel1.Controls.Add(Me.PanelInvisible)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControlLocalizationDummy)
        Me.SplitContainer1.Panel2.Controls.Add(Me.MessageLogView)
        '
        'PanelMain
        '
        resources.ApplyResources(Me.PanelMain, "PanelMain")
        Me.PanelMain.Name = "PanelMain"
        '
        'PanelInvisible
        '
        resources.ApplyResources(Me.PanelInvisible, "PanelInvisible")
        Me.PanelInvisible.Name = "PanelInvisible"
        '
        'TabControlLocalizationDummy
        '
        Me.TabControlLocalizationDummy.Controls.Add(Me.TabPage1)
        Me.TabControlLocalizationDummy.Controls.Add(Me.TabPage2)
        resources.ApplyResources(Me.TabControlLocalizationDummy, "TabControlLocalizationDummy")
        Me.TabControlLocalizationDummy.Name = "TabControlLocalizationDummy"
        Me.TabControlLocalizationDummy.SelectedIndex = 0
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'MessageLogView
        '
        resources.ApplyResources(Me.MessageLogView, "MessageLogView")
        Me.MessageLogView.ClearMessagesControlVisible = True
        Me.MessageLogView.DebugColor = System.Drawing.Color.LightBlue
        Me.MessageLogView.DetailsVisible = False
        Me.MessageLogView.DetailViewHeigth = 150
        Me.MessageLogView.ErrorColor = System.Drawing.Color.Salmon
        Me.MessageLogView.FilterOptionsControlVisible = True
        Me.MessageLogView.InfoColor = System.Drawing.Color.White
        Me.MessageLogView.MaxMessageCount = 10000
        Me.MessageLogView.MessageCountVisible = True
        Me.MessageLogView.Name = "MessageLogView"
        Me.MessageLogView.ShowHideControlVisible = True
        Me.MessageLogView.ShowTimeStampInToolbar = False
        Me.MessageLogView.SuccessColor = System.Drawing.Color.LightGreen
        Me.MessageLogView.ToolbarDebugColor = System.Drawing.Color.Blue
        Me.MessageLogView.ToolbarErrorColor = System.Drawing.Color.Red
        Me.MessageLogView.ToolbarInfoColor = System.Drawing.Color.Black
        Me.MessageLogView.ToolbarMessageVisible = True
        Me.MessageLogView.ToolbarSuccessColor = System.Drawing.Color.Green
        Me.MessageLogView.ToolbarVisible = True
        Me.MessageLogView.ToolbarWarningColor = System.Drawing.Color.Yellow
        Me.MessageLogView.WarningColor = System.Drawing.Color.Gold
        '
        'RibbonMain
        '
        Me.RibbonMain.CaptionBarVisible = False
        Me.RibbonMain.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.RibbonMain, "RibbonMain")
        Me.RibbonMain.Minimized = False
        Me.RibbonMain.Name = "RibbonMain"
        '
        '
        '
        Me.RibbonMain.OrbDropDown.BorderRoundness = 8
        Me.RibbonMain.OrbDropDown.ContentButtonsMinWidth = 289
        Me.RibbonMain.OrbDropDown.ContentRecentItemsMinWidth = 0
        Me.RibbonMain.OrbDropDown.Location = CType(resources.GetObject("RibbonMain.OrbDropDown.Location"), System.Drawing.Point)
        Me.RibbonMain.OrbDropDown.MenuItems.Add(Me.RibbonCheckBoxAdvancedView)
        Me.RibbonMain.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemClose)
        Me.RibbonMain.OrbDropDown.Name = ""
        Me.RibbonMain.OrbDropDown.OptionItems.Add(Me.RibbonButtonAbout)
        Me.RibbonMain.OrbDropDown.OptionItems.Add(Me.RibbonButtonLanguage)
        Me.RibbonMain.OrbDropDown.Size = CType(resources.GetObject("RibbonMain.OrbDropDown.Size"), System.Drawing.Size)
        Me.RibbonMain.OrbDropDown.TabIndex = CType(resources.GetObject("RibbonMain.OrbDropDown.TabIndex"), Integer)
        Me.RibbonMain.OrbImage = Nothing
        Me.RibbonMain.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013
        Me.RibbonMain.RibbonTabFont = New System.Drawing.Font("Trebuchet MS", 9.0!)
        Me.RibbonMain.TabsMargin = New System.Windows.Forms.Padding(12, 2, 20, 0)
        Me.RibbonMain.ThemeColor = System.Windows.Forms.RibbonTheme.Office_2010_Black
        '
        'RibbonCheckBoxAdvancedView
        '
        Me.RibbonCheckBoxAdvancedView.Image = CType(resources.GetObject("RibbonCheckBoxAdvancedView.Image"), System.Drawing.Image)
        Me.RibbonCheckBoxAdvancedView.SmallImage = CType(resources.GetObject("RibbonCheckBoxAdvancedView.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonCheckBoxAdvancedView, "RibbonCheckBoxAdvancedView")
        '
        'RibbonOrbMenuItemClose
        '
        Me.RibbonOrbMenuItemClose.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemClose.Image = CType(resources.GetObject("RibbonOrbMenuItemClose.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemClose.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemClose.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbMenuItemClose, "RibbonOrbMenuItemClose")
        '
        'RibbonButtonAbout
        '
        Me.RibbonButtonAbout.Image = CType(resources.GetObject("RibbonButtonAbout.Image"), System.Drawing.Image)
        Me.RibbonButtonAbout.SmallImage = CType(resources.GetObject("RibbonButtonAbout.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonAbout, "RibbonButtonAbout")
        '
        'RibbonButtonLanguage
        '
        Me.RibbonButtonLanguage.Image = CType(resources.GetObject("RibbonButtonLanguage.Image"), System.Drawing.Image)
        Me.RibbonButtonLanguage.SmallImage = CType(resources.GetObject("RibbonButtonLanguage.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonLanguage, "RibbonButtonLanguage")
        '
        'OrbText
        '
        resources.ApplyResources(Me.OrbText, "OrbText")
        '
        'SqlBatchConfigConnection
        '
        Me.SqlBatchConfigConnection.FireInfoMessageEventOnUserErrors = False
        '
        'SqlBDEConnection
        '
        Me.SqlBDEConnection.FireInfoMessageEventOnUserErrors = False
        '
        'SqlMaterialConfigConnection
        '
        Me.SqlMaterialConfigConnection.FireInfoMessageEventOnUserErrors = False
        '
        'Main
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.RibbonMain)
        Me.Name = "Main"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabControlLocalizationDummy.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SqlBDEConnection As Global.System.Data.SqlClient.SqlConnection
    Friend WithEvents SqlBatchConfigConnection As Global.System.Data.SqlClient.SqlConnection
    Friend WithEvents RibbonMain As System.Windows.Forms.Ribbon
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControlLocalizationDummy As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents MessageLogView As SeldaRio.Forms.MessageLogView
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents PanelInvisible As System.Windows.Forms.Panel
    Friend WithEvents RibbonOrbMenuItemClose As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonButtonAbout As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLanguage As System.Windows.Forms.RibbonButton
    Friend WithEvents OrbText As SeldaRio.Localization.LocalizedText
    Friend WithEvents RibbonCheckBoxAdvancedView As System.Windows.Forms.RibbonButton
    Friend WithEvents SqlMaterialConfigConnection As System.Data.SqlClient.SqlConnection

End Class
