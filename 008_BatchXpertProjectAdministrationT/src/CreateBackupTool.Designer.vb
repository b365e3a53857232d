Partial Class CreateBackupTool
    Inherits BatchXpert_Project_Administration_Tool.ProjectAdminToolBase

    Friend WithEvents RibbonTabBackup As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelFile As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonPanel2 As System.Windows.Forms.RibbonPanel
    Friend WithEvents BackupConfigView As BatchXpert_Project_Administration_Tool.BackupConfigView
    Friend WithEvents RibbonButtonOpen As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonNew As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSave As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonCreateBackup As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButton3 As System.Windows.Forms.RibbonButton
    Friend WithEvents SaveFileDialogBackupFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents RibbonButtonNewEmptyConfig As System.Windows.Forms.RibbonButton
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialogManifestFile As System.Windows.Forms.SaveFileDialog
    Friend WithEvents RibbonButtonNewFullSystemConfig As System.Windows.Forms.RibbonButton
    Friend WithEvents BackupWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents RibbonButtonNewVisuConfig As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonNewDatabaseConfig As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonNewTestConfig As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonProperties As System.Windows.Forms.RibbonButton
    Friend WithEvents Ribbon1 As System.Windows.Forms.Ribbon
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CreateBackupTool))
        Me.Ribbon1 = New System.Windows.Forms.Ribbon()
        Me.RibbonTabBackup = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelFile = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonOpen = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonNew = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonNewEmptyConfig = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonNewFullSystemConfig = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonNewVisuConfig = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonNewDatabaseConfig = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonSave = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanel2 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonCreateBackup = New System.Windows.Forms.RibbonButton()
        Me.BackupConfigView = New BatchXpert_Project_Administration_Tool.BackupConfigView()
        Me.RibbonButton3 = New System.Windows.Forms.RibbonButton()
        Me.SaveFileDialogBackupFile = New System.Windows.Forms.SaveFileDialog()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialogManifestFile = New System.Windows.Forms.SaveFileDialog()
        Me.BackupWorker = New System.ComponentModel.BackgroundWorker()
        Me.RibbonButtonNewTestConfig = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonProperties = New System.Windows.Forms.RibbonButton()
        Me.SuspendLayout()
        '
        'Ribbon1
        '
        Me.Ribbon1.CaptionBarVisible = false
        resources.ApplyResources(Me.Ribbon1, "Ribbon1")
        Me.Ribbon1.Minimized = false
        Me.Ribbon1.Name = "Ribbon1"
        '
        '
        '
        Me.Ribbon1.OrbDropDown.BorderRoundness = 8
        Me.Ribbon1.OrbDropDown.Location = CType(resources.GetObject("Ribbon1.OrbDropDown.Location"),System.Drawing.Point)
        Me.Ribbon1.OrbDropDown.Name = ""
        Me.Ribbon1.OrbDropDown.Size = CType(resources.GetObject("Ribbon1.OrbDropDown.Size"),System.Drawing.Size)
        Me.Ribbon1.OrbDropDown.TabIndex = CType(resources.GetObject("Ribbon1.OrbDropDown.TabIndex"),Integer)
        Me.Ribbon1.OrbImage = Nothing
        Me.Ribbon1.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013
        Me.Ribbon1.RibbonTabFont = New System.Drawing.Font("Trebuchet MS", 9!)
        Me.Ribbon1.Tabs.Add(Me.RibbonTabBackup)
        Me.Ribbon1.TabsMargin = New System.Windows.Forms.Padding(12, 2, 20, 0)
        Me.Ribbon1.ThemeColor = System.Windows.Forms.RibbonTheme.Blue
        '
        'RibbonTabBackup
        '
        Me.RibbonTabBackup.Panels.Add(Me.RibbonPanelFile)
        Me.RibbonTabBackup.Panels.Add(Me.RibbonPanel2)
        resources.ApplyResources(Me.RibbonTabBackup, "RibbonTabBackup")
        '
        'RibbonPanelFile
        '
        Me.RibbonPanelFile.ButtonMoreVisible = false
        Me.RibbonPanelFile.Items.Add(Me.RibbonButtonOpen)
        Me.RibbonPanelFile.Items.Add(Me.RibbonButtonNew)
        Me.RibbonPanelFile.Items.Add(Me.RibbonButtonSave)
        Me.RibbonPanelFile.Items.Add(Me.RibbonButtonProperties)
        resources.ApplyResources(Me.RibbonPanelFile, "RibbonPanelFile")
        '
        'RibbonButtonOpen
        '
        Me.RibbonButtonOpen.Image = CType(resources.GetObject("RibbonButtonOpen.Image"),System.Drawing.Image)
        Me.RibbonButtonOpen.SmallImage = CType(resources.GetObject("RibbonButtonOpen.SmallImage"),System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonOpen, "RibbonButtonOpen")
        '
        'RibbonButtonNew
        '
        Me.RibbonButtonNew.DropDownItems.Add(Me.RibbonButtonNewEmptyConfig)
        Me.RibbonButtonNew.DropDownItems.Add(Me.RibbonButtonNewFullSystemConfig)
        Me.RibbonButtonNew.DropDownItems.Add(Me.RibbonButtonNewVisuConfig)
        Me.RibbonButtonNew.DropDownItems.Add(Me.RibbonButtonNewDatabaseConfig)
        Me.RibbonButtonNew.Image = CType(resources.GetObject("RibbonButtonNew.Image"),System.Drawing.Image)
        Me.RibbonButtonNew.SmallImage = CType(resources.GetObject("RibbonButtonNew.SmallImage"),System.Drawing.Image)
        Me.RibbonButtonNew.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        resources.ApplyResources(Me.RibbonButtonNew, "RibbonButtonNew")
        '
        'RibbonButtonNewEmptyConfig
        '
        Me.RibbonButtonNewEmptyConfig.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonNewEmptyConfig.Image = CType(resources.GetObject("RibbonButtonNewEmptyConfig.Image"),System.Drawing.Image)
        Me.RibbonButtonNewEmptyConfig.SmallImage = CType(resources.GetObject("RibbonButtonNewEmptyConfig.SmallImage"),System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonNewEmptyConfig, "RibbonButtonNewEmptyConfig")
        '
        'RibbonButtonNewFullSystemConfig
        '
        Me.RibbonButtonNewFullSystemConfig.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonNewFullSystemConfig.Image = CType(resources.GetObject("RibbonButtonNewFullSystemConfig.Image"),System.Drawing.Image)
        Me.RibbonButtonNewFullSystemConfig.SmallImage = CType(resources.GetObject("RibbonButtonNewFullSystemConfig.SmallImage"),System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonNewFullSystemConfig, "RibbonButtonNewFullSystemConfig")
        '
        'RibbonButtonNewVisuConfig
        '
        Me.RibbonButtonNewVisuConfig.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonNewVisuConfig.Image = CType(resources.GetObject("RibbonButtonNewVisuConfig.Image"),System.Drawing.Image)
        Me.RibbonButtonNewVisuConfig.SmallImage = CType(resources.GetObject("RibbonButtonNewVisuConfig.SmallImage"),System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonNewVisuConfig, "RibbonButtonNewVisuConfig")
        '
        'RibbonButtonNewDatabaseConfig
        '
        Me.RibbonButtonNewDatabaseConfig.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonNewDatabaseConfig.Image = CType(resources.GetObject("RibbonButtonNewDatabaseConfig.Image"),System.Drawing.Image)
        Me.RibbonButtonNewDatabaseConfig.SmallImage = CType(resources.GetObject("RibbonButtonNewDatabaseConfig.SmallImage"),System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonNewDatabaseConfig, "RibbonButtonNewDatabaseConfig")
        '
        'RibbonButtonSave
        '
        Me.RibbonButtonSave.Image = CType(resources.GetObject("RibbonButtonSave.Image"),System.Drawing.Image)
        Me.RibbonButtonSave.SmallImage = CType(resources.GetObject("RibbonButtonSave.SmallImage"),System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonSave, "RibbonButtonSave")
        '
        'RibbonPanel2
        '
        Me.RibbonPanel2.ButtonMoreVisible = false
        Me.RibbonPanel2.Items.Add(Me.RibbonButtonCreateBackup)
        resources.ApplyResources(Me.RibbonPanel2, "RibbonPanel2")
        '
        'RibbonButtonCreateBackup
        '
        Me.RibbonButtonCreateBackup.Image = CType(resources.GetObject("RibbonButtonCreateBackup.Image"),System.Drawing.Image)
        Me.RibbonButtonCreateBackup.MinimumSize = New System.Drawing.Size(100, 0)
        Me.RibbonButtonCreateBackup.SmallImage = CType(resources.GetObject("RibbonButtonCreateBackup.SmallImage"),System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonCreateBackup, "RibbonButtonCreateBackup")
        '
        'BackupConfigView
        '
        resources.ApplyResources(Me.BackupConfigView, "BackupConfigView")
        Me.BackupConfigView.Name = "BackupConfigView"
        Me.BackupConfigView.ProjectBackup = Nothing
        '
        'RibbonButton3
        '
        Me.RibbonButton3.Image = CType(resources.GetObject("RibbonButton3.Image"),System.Drawing.Image)
        Me.RibbonButton3.SmallImage = CType(resources.GetObject("RibbonButton3.SmallImage"),System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButton3, "RibbonButton3")
        '
        'SaveFileDialogBackupFile
        '
        Me.SaveFileDialogBackupFile.FileName = "Backup.bxbak"
        resources.ApplyResources(Me.SaveFileDialogBackupFile, "SaveFileDialogBackupFile")
        Me.SaveFileDialogBackupFile.InitialDirectory = "C:\Daten\Backup"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "Backup.bxbakconfig"
        resources.ApplyResources(Me.OpenFileDialog, "OpenFileDialog")
        Me.OpenFileDialog.InitialDirectory = "C:\Daten\Backup"
        '
        'SaveFileDialogManifestFile
        '
        Me.SaveFileDialogManifestFile.FileName = "Backup.bxbakconfig"
        resources.ApplyResources(Me.SaveFileDialogManifestFile, "SaveFileDialogManifestFile")
        Me.SaveFileDialogManifestFile.InitialDirectory = "C:\Daten\Backup"
        '
        'BackupWorker
        '
        '
        'RibbonButtonNewTestConfig
        '
        Me.RibbonButtonNewTestConfig.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonNewTestConfig.Image = CType(resources.GetObject("RibbonButtonNewTestConfig.Image"),System.Drawing.Image)
        Me.RibbonButtonNewTestConfig.SmallImage = CType(resources.GetObject("RibbonButtonNewTestConfig.SmallImage"),System.Drawing.Image)
        '
        'RibbonButtonProperties
        '
        Me.RibbonButtonProperties.Image = CType(resources.GetObject("RibbonButtonProperties.Image"),System.Drawing.Image)
        Me.RibbonButtonProperties.SmallImage = CType(resources.GetObject("RibbonButtonProperties.SmallImage"),System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonProperties, "RibbonButtonProperties")
        '
        'CreateBackupTool
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.BackupConfigView)
        Me.Controls.Add(Me.Ribbon1)
        Me.Name = "CreateBackupTool"
        Me.ResumeLayout(false)

End Sub

End Class
