<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DelteDatabaseTool
    Inherits ToolViewBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DelteDatabaseTool))
        Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.GroupBoxVersions = New System.Windows.Forms.GroupBox()
        Me.ButtonDelteMaterialConfig = New System.Windows.Forms.Button()
        Me.TextBoxMaterialConfigVersion = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ButtonDeleteBatchConfig = New System.Windows.Forms.Button()
        Me.ButtonDeleteBDE = New System.Windows.Forms.Button()
        Me.TextBoxBatchConfigVersion = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxBDEVersion = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.RibbonMain = New System.Windows.Forms.Ribbon()
        Me.RibbonTab = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelRefresh = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonRefresh = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelAdminPrivs = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonAdminPrivs = New System.Windows.Forms.RibbonButton()
        Me.ltDeleteWarning = New SeldaRio.Localization.LocalizedText()
        Me.LocalizedText1 = New SeldaRio.Localization.LocalizedText()
        Me.GroupBoxVersions.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxVersions
        '
        Me.GroupBoxVersions.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBoxVersions.Controls.Add(Me.ButtonDelteMaterialConfig)
        Me.GroupBoxVersions.Controls.Add(Me.TextBoxMaterialConfigVersion)
        Me.GroupBoxVersions.Controls.Add(Me.Label7)
        Me.GroupBoxVersions.Controls.Add(Me.ButtonDeleteBatchConfig)
        Me.GroupBoxVersions.Controls.Add(Me.ButtonDeleteBDE)
        Me.GroupBoxVersions.Controls.Add(Me.TextBoxBatchConfigVersion)
        Me.GroupBoxVersions.Controls.Add(Me.Label4)
        Me.GroupBoxVersions.Controls.Add(Me.TextBoxBDEVersion)
        Me.GroupBoxVersions.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.GroupBoxVersions, "GroupBoxVersions")
        Me.GroupBoxVersions.Name = "GroupBoxVersions"
        Me.GroupBoxVersions.TabStop = False
        '
        'ButtonDelteMaterialConfig
        '
        resources.ApplyResources(Me.ButtonDelteMaterialConfig, "ButtonDelteMaterialConfig")
        Me.ButtonDelteMaterialConfig.Name = "ButtonDelteMaterialConfig"
        Me.ButtonDelteMaterialConfig.UseVisualStyleBackColor = True
        '
        'TextBoxMaterialConfigVersion
        '
        resources.ApplyResources(Me.TextBoxMaterialConfigVersion, "TextBoxMaterialConfigVersion")
        Me.TextBoxMaterialConfigVersion.Name = "TextBoxMaterialConfigVersion"
        Me.TextBoxMaterialConfigVersion.ReadOnly = True
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'ButtonDeleteBatchConfig
        '
        resources.ApplyResources(Me.ButtonDeleteBatchConfig, "ButtonDeleteBatchConfig")
        Me.ButtonDeleteBatchConfig.Name = "ButtonDeleteBatchConfig"
        Me.ButtonDeleteBatchConfig.UseVisualStyleBackColor = True
        '
        'ButtonDeleteBDE
        '
        resources.ApplyResources(Me.ButtonDeleteBDE, "ButtonDeleteBDE")
        Me.ButtonDeleteBDE.Name = "ButtonDeleteBDE"
        Me.ButtonDeleteBDE.UseVisualStyleBackColor = True
        '
        'TextBoxBatchConfigVersion
        '
        resources.ApplyResources(Me.TextBoxBatchConfigVersion, "TextBoxBatchConfigVersion")
        Me.TextBoxBatchConfigVersion.Name = "TextBoxBatchConfigVersion"
        Me.TextBoxBatchConfigVersion.ReadOnly = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TextBoxBDEVersion
        '
        resources.ApplyResources(Me.TextBoxBDEVersion, "TextBoxBDEVersion")
        Me.TextBoxBDEVersion.Name = "TextBoxBDEVersion"
        Me.TextBoxBDEVersion.ReadOnly = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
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
        Me.RibbonMain.OrbDropDown.Location = CType(resources.GetObject("RibbonMain.OrbDropDown.Location"), System.Drawing.Point)
        Me.RibbonMain.OrbDropDown.Name = ""
        Me.RibbonMain.OrbDropDown.Size = CType(resources.GetObject("RibbonMain.OrbDropDown.Size"), System.Drawing.Size)
        Me.RibbonMain.OrbDropDown.TabIndex = CType(resources.GetObject("RibbonMain.OrbDropDown.TabIndex"), Integer)
        Me.RibbonMain.OrbImage = Nothing
        Me.RibbonMain.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013
        Me.RibbonMain.RibbonTabFont = New System.Drawing.Font("Trebuchet MS", 9.0!)
        Me.RibbonMain.Tabs.Add(Me.RibbonTab)
        Me.RibbonMain.TabsMargin = New System.Windows.Forms.Padding(12, 2, 20, 0)
        Me.RibbonMain.ThemeColor = System.Windows.Forms.RibbonTheme.Blue
        '
        'RibbonTab
        '
        Me.RibbonTab.Panels.Add(Me.RibbonPanelRefresh)
        Me.RibbonTab.Panels.Add(Me.RibbonPanelAdminPrivs)
        resources.ApplyResources(Me.RibbonTab, "RibbonTab")
        '
        'RibbonPanelRefresh
        '
        Me.RibbonPanelRefresh.ButtonMoreVisible = False
        Me.RibbonPanelRefresh.Items.Add(Me.RibbonButtonRefresh)
        resources.ApplyResources(Me.RibbonPanelRefresh, "RibbonPanelRefresh")
        '
        'RibbonButtonRefresh
        '
        Me.RibbonButtonRefresh.Image = CType(resources.GetObject("RibbonButtonRefresh.Image"), System.Drawing.Image)
        Me.RibbonButtonRefresh.SmallImage = CType(resources.GetObject("RibbonButtonRefresh.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonRefresh, "RibbonButtonRefresh")
        '
        'RibbonPanelAdminPrivs
        '
        Me.RibbonPanelAdminPrivs.ButtonMoreVisible = False
        Me.RibbonPanelAdminPrivs.Items.Add(Me.RibbonButtonAdminPrivs)
        resources.ApplyResources(Me.RibbonPanelAdminPrivs, "RibbonPanelAdminPrivs")
        '
        'RibbonButtonAdminPrivs
        '
        Me.RibbonButtonAdminPrivs.Image = CType(resources.GetObject("RibbonButtonAdminPrivs.Image"), System.Drawing.Image)
        Me.RibbonButtonAdminPrivs.MinimumSize = New System.Drawing.Size(150, 0)
        Me.RibbonButtonAdminPrivs.SmallImage = CType(resources.GetObject("RibbonButtonAdminPrivs.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonAdminPrivs, "RibbonButtonAdminPrivs")
        '
        'ltDeleteWarning
        '
        resources.ApplyResources(Me.ltDeleteWarning, "ltDeleteWarning")
        '
        'LocalizedText1
        '
        resources.ApplyResources(Me.LocalizedText1, "LocalizedText1")
        '
        'DelteDatabaseTool
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxVersions)
        Me.Controls.Add(Me.RibbonMain)
        Me.Name = "DelteDatabaseTool"
        Me.GroupBoxVersions.ResumeLayout(False)
        Me.GroupBoxVersions.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents GroupBoxVersions As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxBatchConfigVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxBDEVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ButtonDeleteBDE As System.Windows.Forms.Button
    Friend WithEvents ButtonDeleteBatchConfig As System.Windows.Forms.Button
    Friend WithEvents RibbonMain As System.Windows.Forms.Ribbon
    Friend WithEvents RibbonTab As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelRefresh As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonRefresh As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelAdminPrivs As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonAdminPrivs As System.Windows.Forms.RibbonButton
    Friend WithEvents ButtonDelteMaterialConfig As System.Windows.Forms.Button
    Friend WithEvents TextBoxMaterialConfigVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ltDeleteWarning As SeldaRio.Localization.LocalizedText
    Friend WithEvents LocalizedText1 As SeldaRio.Localization.LocalizedText

End Class
