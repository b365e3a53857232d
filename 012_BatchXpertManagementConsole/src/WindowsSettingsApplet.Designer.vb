Partial Class WindowsSettingsApplet
    Inherits Core.ManagementAppletBase

    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents GroupBoxSetting As System.Windows.Forms.GroupBox
    Friend WithEvents LabelGeneralDescription As System.Windows.Forms.Label
    Friend WithEvents PanelSaveLoad As System.Windows.Forms.Panel
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents ltWindowsFirewall As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltPowerSettings As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltShareSettings As SeldaRio.Localization.LocalizedText
    Friend WithEvents PrivilegeElevationText1 As SeldaRio.Forms.PrivilegeElevationText
    Friend WithEvents ManagementSettingsList As Database.ManagementSettingsList

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WindowsSettingsApplet))
        Me.ManagementSettingsList = New BatchXpert_Management_Console.Database.ManagementSettingsList()
        Me.LabelGeneralDescription = New System.Windows.Forms.Label()
        Me.GroupBoxSetting = New System.Windows.Forms.GroupBox()
        Me.LabelDescription = New System.Windows.Forms.Label()
        Me.PanelSaveLoad = New System.Windows.Forms.Panel()
        Me.PrivilegeElevationText1 = New SeldaRio.Forms.PrivilegeElevationText()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.ltWindowsFirewall = New SeldaRio.Localization.LocalizedText()
        Me.ltPowerSettings = New SeldaRio.Localization.LocalizedText()
        Me.ltShareSettings = New SeldaRio.Localization.LocalizedText()
        Me.GroupBoxSetting.SuspendLayout()
        Me.PanelSaveLoad.SuspendLayout()
        Me.SuspendLayout()
        '
        'ManagementSettingsList
        '
        resources.ApplyResources(Me.ManagementSettingsList, "ManagementSettingsList")
        Me.ManagementSettingsList.GroupOrder = BatchXpert_Management_Console.Database.ManagementSettingsList.EnumGroupOrder.None
        Me.ManagementSettingsList.Name = "ManagementSettingsList"
        '
        'LabelGeneralDescription
        '
        resources.ApplyResources(Me.LabelGeneralDescription, "LabelGeneralDescription")
        Me.LabelGeneralDescription.Name = "LabelGeneralDescription"
        '
        'GroupBoxSetting
        '
        Me.GroupBoxSetting.Controls.Add(Me.LabelDescription)
        resources.ApplyResources(Me.GroupBoxSetting, "GroupBoxSetting")
        Me.GroupBoxSetting.Name = "GroupBoxSetting"
        Me.GroupBoxSetting.TabStop = False
        '
        'LabelDescription
        '
        resources.ApplyResources(Me.LabelDescription, "LabelDescription")
        Me.LabelDescription.Name = "LabelDescription"
        '
        'PanelSaveLoad
        '
        Me.PanelSaveLoad.Controls.Add(Me.PrivilegeElevationText1)
        Me.PanelSaveLoad.Controls.Add(Me.ButtonSave)
        resources.ApplyResources(Me.PanelSaveLoad, "PanelSaveLoad")
        Me.PanelSaveLoad.Name = "PanelSaveLoad"
        '
        'PrivilegeElevationText1
        '
        Me.PrivilegeElevationText1.AutoVisible = True
        resources.ApplyResources(Me.PrivilegeElevationText1, "PrivilegeElevationText1")
        Me.PrivilegeElevationText1.Name = "PrivilegeElevationText1"
        '
        'ButtonSave
        '
        resources.ApplyResources(Me.ButtonSave, "ButtonSave")
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'ltWindowsFirewall
        '
        resources.ApplyResources(Me.ltWindowsFirewall, "ltWindowsFirewall")
        '
        'ltPowerSettings
        '
        resources.ApplyResources(Me.ltPowerSettings, "ltPowerSettings")
        '
        'ltShareSettings
        '
        resources.ApplyResources(Me.ltShareSettings, "ltShareSettings")
        '
        'WindowsSettingsApplet
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelSaveLoad)
        Me.Controls.Add(Me.GroupBoxSetting)
        Me.Controls.Add(Me.ManagementSettingsList)
        Me.Controls.Add(Me.LabelGeneralDescription)
        Me.Name = "WindowsSettingsApplet"
        Me.GroupBoxSetting.ResumeLayout(False)
        Me.GroupBoxSetting.PerformLayout()
        Me.PanelSaveLoad.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
