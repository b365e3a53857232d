<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvancedMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdvancedMain))
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.RibbonMain = New System.Windows.Forms.Ribbon()
        Me.RibbonOrbMenuItemWizzardView = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbMenuItemExit = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbOptionButtonInfo = New System.Windows.Forms.RibbonOrbOptionButton()
        Me.RibbonOrbOptionButtonLanguage = New System.Windows.Forms.RibbonOrbOptionButton()
        Me.PanelInvisible = New System.Windows.Forms.Panel()
        Me.LtOrbText = New SeldaRio.Localization.LocalizedText()
        Me.SuspendLayout()
        '
        'PanelMain
        '
        resources.ApplyResources(Me.PanelMain, "PanelMain")
        Me.PanelMain.Name = "PanelMain"
        '
        'RibbonMain
        '
        Me.RibbonMain.CaptionBarVisible = False
        resources.ApplyResources(Me.RibbonMain, "RibbonMain")
        Me.RibbonMain.Minimized = False
        Me.RibbonMain.Name = "RibbonMain"
        '
        '
        '
        Me.RibbonMain.OrbDropDown.BorderRoundness = 8
        Me.RibbonMain.OrbDropDown.ContentButtonsMinWidth = 288
        Me.RibbonMain.OrbDropDown.ContentRecentItemsMinWidth = 0
        Me.RibbonMain.OrbDropDown.Location = CType(resources.GetObject("RibbonMain.OrbDropDown.Location"), System.Drawing.Point)
        Me.RibbonMain.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemWizzardView)
        Me.RibbonMain.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemExit)
        Me.RibbonMain.OrbDropDown.Name = ""
        Me.RibbonMain.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonInfo)
        Me.RibbonMain.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonLanguage)
        Me.RibbonMain.OrbDropDown.Size = CType(resources.GetObject("RibbonMain.OrbDropDown.Size"), System.Drawing.Size)
        Me.RibbonMain.OrbDropDown.TabIndex = CType(resources.GetObject("RibbonMain.OrbDropDown.TabIndex"), Integer)
        Me.RibbonMain.OrbImage = Nothing
        Me.RibbonMain.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013
        Me.RibbonMain.RibbonTabFont = New System.Drawing.Font("Trebuchet MS", 9.0!)
        Me.RibbonMain.TabsMargin = New System.Windows.Forms.Padding(12, 2, 20, 0)
        Me.RibbonMain.ThemeColor = System.Windows.Forms.RibbonTheme.Blue
        '
        'RibbonOrbMenuItemWizzardView
        '
        Me.RibbonOrbMenuItemWizzardView.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemWizzardView.Image = CType(resources.GetObject("RibbonOrbMenuItemWizzardView.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemWizzardView.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemWizzardView.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbMenuItemWizzardView, "RibbonOrbMenuItemWizzardView")
        '
        'RibbonOrbMenuItemExit
        '
        Me.RibbonOrbMenuItemExit.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemExit.Image = CType(resources.GetObject("RibbonOrbMenuItemExit.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemExit.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemExit.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbMenuItemExit, "RibbonOrbMenuItemExit")
        '
        'RibbonOrbOptionButtonInfo
        '
        Me.RibbonOrbOptionButtonInfo.Image = CType(resources.GetObject("RibbonOrbOptionButtonInfo.Image"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonInfo.SmallImage = CType(resources.GetObject("RibbonOrbOptionButtonInfo.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbOptionButtonInfo, "RibbonOrbOptionButtonInfo")
        '
        'RibbonOrbOptionButtonLanguage
        '
        Me.RibbonOrbOptionButtonLanguage.Image = CType(resources.GetObject("RibbonOrbOptionButtonLanguage.Image"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonLanguage.SmallImage = CType(resources.GetObject("RibbonOrbOptionButtonLanguage.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbOptionButtonLanguage, "RibbonOrbOptionButtonLanguage")
        '
        'PanelInvisible
        '
        resources.ApplyResources(Me.PanelInvisible, "PanelInvisible")
        Me.PanelInvisible.Name = "PanelInvisible"
        '
        'LtOrbText
        '
        resources.ApplyResources(Me.LtOrbText, "LtOrbText")
        '
        'AdvancedMain
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.PanelInvisible)
        Me.Controls.Add(Me.RibbonMain)
        Me.Name = "AdvancedMain"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents RibbonMain As System.Windows.Forms.Ribbon
    Friend WithEvents PanelInvisible As System.Windows.Forms.Panel
    Friend WithEvents RibbonOrbMenuItemWizzardView As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemExit As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbOptionButtonInfo As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents RibbonOrbOptionButtonLanguage As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents LtOrbText As SeldaRio.Localization.LocalizedText
End Class
