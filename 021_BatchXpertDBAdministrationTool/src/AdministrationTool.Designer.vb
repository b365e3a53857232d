<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdministrationTool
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdministrationTool))
        Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButtonShrinkMaterialConfig = New System.Windows.Forms.Button()
        Me.TextBoxMaterialConfigSize = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ButtonShrinkBatchConfig = New System.Windows.Forms.Button()
        Me.TextBoxBatchConfigSize = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonShrinkBDE = New System.Windows.Forms.Button()
        Me.TextBoxBDESize = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBoxVersions = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ButtonShowMaterialConfigVersion = New System.Windows.Forms.Button()
        Me.TextBoxMaterialConfigVersion = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ButtonShowBatchConfigVersion = New System.Windows.Forms.Button()
        Me.ButtonShowBDEVersion = New System.Windows.Forms.Button()
        Me.TextBoxBatchConfigVersion = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxBDEVersion = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.RibbonMain = New System.Windows.Forms.Ribbon()
        Me.RibbonTab = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelRefresh = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonRefresh = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelActivities = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonActivitiesBDE = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonActivitiesBatchConfig = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonActivitiesMaterialConig = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelDatabaseLog = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonDBLog = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelAdminPrivs = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonAdminPrivs = New System.Windows.Forms.RibbonButton()
        Me.GroupBoxVersion = New System.Windows.Forms.GroupBox()
        Me.ButtonShowVersion = New System.Windows.Forms.Button()
        Me.TextBoxVersion = New System.Windows.Forms.TextBox()
        Me.GroupBoxHistoricalData = New System.Windows.Forms.GroupBox()
        Me.ButtonRemoveManOps = New System.Windows.Forms.Button()
        Me.TextBoxManOpCount = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ButtonRemoveBatches = New System.Windows.Forms.Button()
        Me.TextBoxBatchCount = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxVersions.SuspendLayout()
        Me.GroupBoxVersion.SuspendLayout()
        Me.GroupBoxHistoricalData.SuspendLayout()
        Me.SuspendLayout()
        '
        'BackgroundWorker
        '
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonShrinkMaterialConfig)
        Me.GroupBox1.Controls.Add(Me.TextBoxMaterialConfigSize)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.ButtonShrinkBatchConfig)
        Me.GroupBox1.Controls.Add(Me.TextBoxBatchConfigSize)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ButtonShrinkBDE)
        Me.GroupBox1.Controls.Add(Me.TextBoxBDESize)
        Me.GroupBox1.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'ButtonShrinkMaterialConfig
        '
        resources.ApplyResources(Me.ButtonShrinkMaterialConfig, "ButtonShrinkMaterialConfig")
        Me.ButtonShrinkMaterialConfig.Name = "ButtonShrinkMaterialConfig"
        Me.ButtonShrinkMaterialConfig.UseVisualStyleBackColor = True
        '
        'TextBoxMaterialConfigSize
        '
        resources.ApplyResources(Me.TextBoxMaterialConfigSize, "TextBoxMaterialConfigSize")
        Me.TextBoxMaterialConfigSize.Name = "TextBoxMaterialConfigSize"
        Me.TextBoxMaterialConfigSize.ReadOnly = True
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'ButtonShrinkBatchConfig
        '
        resources.ApplyResources(Me.ButtonShrinkBatchConfig, "ButtonShrinkBatchConfig")
        Me.ButtonShrinkBatchConfig.Name = "ButtonShrinkBatchConfig"
        Me.ButtonShrinkBatchConfig.UseVisualStyleBackColor = True
        '
        'TextBoxBatchConfigSize
        '
        resources.ApplyResources(Me.TextBoxBatchConfigSize, "TextBoxBatchConfigSize")
        Me.TextBoxBatchConfigSize.Name = "TextBoxBatchConfigSize"
        Me.TextBoxBatchConfigSize.ReadOnly = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ButtonShrinkBDE
        '
        resources.ApplyResources(Me.ButtonShrinkBDE, "ButtonShrinkBDE")
        Me.ButtonShrinkBDE.Name = "ButtonShrinkBDE"
        Me.ButtonShrinkBDE.UseVisualStyleBackColor = True
        '
        'TextBoxBDESize
        '
        resources.ApplyResources(Me.TextBoxBDESize, "TextBoxBDESize")
        Me.TextBoxBDESize.Name = "TextBoxBDESize"
        Me.TextBoxBDESize.ReadOnly = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'GroupBoxVersions
        '
        Me.GroupBoxVersions.BackColor = System.Drawing.Color.Salmon
        Me.GroupBoxVersions.Controls.Add(Me.Label5)
        Me.GroupBoxVersions.Controls.Add(Me.ButtonShowMaterialConfigVersion)
        Me.GroupBoxVersions.Controls.Add(Me.TextBoxMaterialConfigVersion)
        Me.GroupBoxVersions.Controls.Add(Me.Label7)
        Me.GroupBoxVersions.Controls.Add(Me.ButtonShowBatchConfigVersion)
        Me.GroupBoxVersions.Controls.Add(Me.ButtonShowBDEVersion)
        Me.GroupBoxVersions.Controls.Add(Me.TextBoxBatchConfigVersion)
        Me.GroupBoxVersions.Controls.Add(Me.Label4)
        Me.GroupBoxVersions.Controls.Add(Me.TextBoxBDEVersion)
        Me.GroupBoxVersions.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.GroupBoxVersions, "GroupBoxVersions")
        Me.GroupBoxVersions.Name = "GroupBoxVersions"
        Me.GroupBoxVersions.TabStop = False
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'ButtonShowMaterialConfigVersion
        '
        resources.ApplyResources(Me.ButtonShowMaterialConfigVersion, "ButtonShowMaterialConfigVersion")
        Me.ButtonShowMaterialConfigVersion.Name = "ButtonShowMaterialConfigVersion"
        Me.ButtonShowMaterialConfigVersion.UseVisualStyleBackColor = True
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
        'ButtonShowBatchConfigVersion
        '
        resources.ApplyResources(Me.ButtonShowBatchConfigVersion, "ButtonShowBatchConfigVersion")
        Me.ButtonShowBatchConfigVersion.Name = "ButtonShowBatchConfigVersion"
        Me.ButtonShowBatchConfigVersion.UseVisualStyleBackColor = True
        '
        'ButtonShowBDEVersion
        '
        resources.ApplyResources(Me.ButtonShowBDEVersion, "ButtonShowBDEVersion")
        Me.ButtonShowBDEVersion.Name = "ButtonShowBDEVersion"
        Me.ButtonShowBDEVersion.UseVisualStyleBackColor = True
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
        Me.RibbonMain.OrbDropDown.TabIndex = CInt(resources.GetObject("RibbonMain.OrbDropDown.TabIndex"))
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
        Me.RibbonTab.Panels.Add(Me.RibbonPanelActivities)
        Me.RibbonTab.Panels.Add(Me.RibbonPanelDatabaseLog)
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
        'RibbonPanelActivities
        '
        Me.RibbonPanelActivities.ButtonMoreVisible = False
        Me.RibbonPanelActivities.Items.Add(Me.RibbonButtonActivitiesBDE)
        Me.RibbonPanelActivities.Items.Add(Me.RibbonButtonActivitiesBatchConfig)
        Me.RibbonPanelActivities.Items.Add(Me.RibbonButtonActivitiesMaterialConig)
        resources.ApplyResources(Me.RibbonPanelActivities, "RibbonPanelActivities")
        '
        'RibbonButtonActivitiesBDE
        '
        Me.RibbonButtonActivitiesBDE.Enabled = False
        Me.RibbonButtonActivitiesBDE.Image = CType(resources.GetObject("RibbonButtonActivitiesBDE.Image"), System.Drawing.Image)
        Me.RibbonButtonActivitiesBDE.SmallImage = CType(resources.GetObject("RibbonButtonActivitiesBDE.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonActivitiesBDE, "RibbonButtonActivitiesBDE")
        '
        'RibbonButtonActivitiesBatchConfig
        '
        Me.RibbonButtonActivitiesBatchConfig.Enabled = False
        Me.RibbonButtonActivitiesBatchConfig.Image = CType(resources.GetObject("RibbonButtonActivitiesBatchConfig.Image"), System.Drawing.Image)
        Me.RibbonButtonActivitiesBatchConfig.SmallImage = CType(resources.GetObject("RibbonButtonActivitiesBatchConfig.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonActivitiesBatchConfig, "RibbonButtonActivitiesBatchConfig")
        '
        'RibbonButtonActivitiesMaterialConig
        '
        Me.RibbonButtonActivitiesMaterialConig.Enabled = False
        Me.RibbonButtonActivitiesMaterialConig.Image = CType(resources.GetObject("RibbonButtonActivitiesMaterialConig.Image"), System.Drawing.Image)
        Me.RibbonButtonActivitiesMaterialConig.SmallImage = CType(resources.GetObject("RibbonButtonActivitiesMaterialConig.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonActivitiesMaterialConig, "RibbonButtonActivitiesMaterialConig")
        '
        'RibbonPanelDatabaseLog
        '
        Me.RibbonPanelDatabaseLog.ButtonMoreVisible = False
        Me.RibbonPanelDatabaseLog.Items.Add(Me.RibbonButtonDBLog)
        resources.ApplyResources(Me.RibbonPanelDatabaseLog, "RibbonPanelDatabaseLog")
        '
        'RibbonButtonDBLog
        '
        Me.RibbonButtonDBLog.Enabled = False
        Me.RibbonButtonDBLog.Image = CType(resources.GetObject("RibbonButtonDBLog.Image"), System.Drawing.Image)
        Me.RibbonButtonDBLog.SmallImage = CType(resources.GetObject("RibbonButtonDBLog.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonDBLog, "RibbonButtonDBLog")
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
        'GroupBoxVersion
        '
        Me.GroupBoxVersion.Controls.Add(Me.ButtonShowVersion)
        Me.GroupBoxVersion.Controls.Add(Me.TextBoxVersion)
        resources.ApplyResources(Me.GroupBoxVersion, "GroupBoxVersion")
        Me.GroupBoxVersion.Name = "GroupBoxVersion"
        Me.GroupBoxVersion.TabStop = False
        '
        'ButtonShowVersion
        '
        resources.ApplyResources(Me.ButtonShowVersion, "ButtonShowVersion")
        Me.ButtonShowVersion.Name = "ButtonShowVersion"
        Me.ButtonShowVersion.UseVisualStyleBackColor = True
        '
        'TextBoxVersion
        '
        resources.ApplyResources(Me.TextBoxVersion, "TextBoxVersion")
        Me.TextBoxVersion.Name = "TextBoxVersion"
        Me.TextBoxVersion.ReadOnly = True
        '
        'GroupBoxHistoricalData
        '
        Me.GroupBoxHistoricalData.Controls.Add(Me.ButtonRemoveManOps)
        Me.GroupBoxHistoricalData.Controls.Add(Me.TextBoxManOpCount)
        Me.GroupBoxHistoricalData.Controls.Add(Me.Label9)
        Me.GroupBoxHistoricalData.Controls.Add(Me.ButtonRemoveBatches)
        Me.GroupBoxHistoricalData.Controls.Add(Me.TextBoxBatchCount)
        Me.GroupBoxHistoricalData.Controls.Add(Me.Label6)
        resources.ApplyResources(Me.GroupBoxHistoricalData, "GroupBoxHistoricalData")
        Me.GroupBoxHistoricalData.Name = "GroupBoxHistoricalData"
        Me.GroupBoxHistoricalData.TabStop = False
        '
        'ButtonRemoveManOps
        '
        resources.ApplyResources(Me.ButtonRemoveManOps, "ButtonRemoveManOps")
        Me.ButtonRemoveManOps.Name = "ButtonRemoveManOps"
        Me.ButtonRemoveManOps.UseVisualStyleBackColor = True
        '
        'TextBoxManOpCount
        '
        resources.ApplyResources(Me.TextBoxManOpCount, "TextBoxManOpCount")
        Me.TextBoxManOpCount.Name = "TextBoxManOpCount"
        Me.TextBoxManOpCount.ReadOnly = True
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'ButtonRemoveBatches
        '
        resources.ApplyResources(Me.ButtonRemoveBatches, "ButtonRemoveBatches")
        Me.ButtonRemoveBatches.Name = "ButtonRemoveBatches"
        Me.ButtonRemoveBatches.UseVisualStyleBackColor = True
        '
        'TextBoxBatchCount
        '
        resources.ApplyResources(Me.TextBoxBatchCount, "TextBoxBatchCount")
        Me.TextBoxBatchCount.Name = "TextBoxBatchCount"
        Me.TextBoxBatchCount.ReadOnly = True
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'AdministrationTool
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxHistoricalData)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBoxVersions)
        Me.Controls.Add(Me.GroupBoxVersion)
        Me.Controls.Add(Me.RibbonMain)
        Me.Name = "AdministrationTool"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxVersions.ResumeLayout(False)
        Me.GroupBoxVersions.PerformLayout()
        Me.GroupBoxVersion.ResumeLayout(False)
        Me.GroupBoxVersion.PerformLayout()
        Me.GroupBoxHistoricalData.ResumeLayout(False)
        Me.GroupBoxHistoricalData.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxBDESize As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ButtonShrinkBDE As System.Windows.Forms.Button
    Friend WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ButtonShrinkBatchConfig As System.Windows.Forms.Button
    Friend WithEvents TextBoxBatchConfigSize As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxVersions As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxBatchConfigVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxBDEVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ButtonShowBDEVersion As System.Windows.Forms.Button
    Friend WithEvents ButtonShowBatchConfigVersion As System.Windows.Forms.Button
    Friend WithEvents RibbonMain As System.Windows.Forms.Ribbon
    Friend WithEvents RibbonTab As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelRefresh As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonRefresh As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelActivities As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonActivitiesBDE As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonActivitiesBatchConfig As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelAdminPrivs As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonAdminPrivs As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelDatabaseLog As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonDBLog As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonActivitiesMaterialConig As System.Windows.Forms.RibbonButton
    Friend WithEvents ButtonShowMaterialConfigVersion As System.Windows.Forms.Button
    Friend WithEvents TextBoxMaterialConfigVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ButtonShrinkMaterialConfig As System.Windows.Forms.Button
    Friend WithEvents TextBoxMaterialConfigSize As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxVersion As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonShowVersion As System.Windows.Forms.Button
    Friend WithEvents TextBoxVersion As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxHistoricalData As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonRemoveManOps As System.Windows.Forms.Button
    Friend WithEvents TextBoxManOpCount As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ButtonRemoveBatches As System.Windows.Forms.Button
    Friend WithEvents TextBoxBatchCount As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label

End Class
