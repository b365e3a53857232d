Partial Class BackupRestoreTool
    Inherits ToolViewBase

    Friend WithEvents RibbonButtonBackup As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRestore As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonBackupAll As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonBackupBDE As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonBackupBC As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonBackupMaterial As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRestoreAll As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRestoreBDE As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRestoreBC As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRestoreMaterial As System.Windows.Forms.RibbonButton
    Friend WithEvents OpenFileDialogBxBak As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialogBxBak As System.Windows.Forms.SaveFileDialog

    Friend WithEvents RibbonTab As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelBackup As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonPanelRestore As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonPanelRestoreAdminNeeded As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButton1 As System.Windows.Forms.RibbonButton
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents BackupSuccessfullMessage As SeldaRio.Localization.LocalizedText
    Friend WithEvents BackupingMessage As SeldaRio.Localization.LocalizedText
    Friend WithEvents RestoringMessage As SeldaRio.Localization.LocalizedText
    Friend WithEvents DatabaseInUseWarning As SeldaRio.Localization.LocalizedText
    Friend WithEvents RestoreSuccessfullMessage As SeldaRio.Localization.LocalizedText
    Friend WithEvents RestoreWarningMessage As SeldaRio.Localization.LocalizedText
    Friend WithEvents WrongDatabaseWarning As SeldaRio.Localization.LocalizedText
    Friend WithEvents CreateDatabaseMessage As SeldaRio.Localization.LocalizedText
    Friend WithEvents PanelMain As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelInfoAdminPrivs As System.Windows.Forms.Label
    Friend WithEvents Ribbon1 As System.Windows.Forms.Ribbon

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BackupRestoreTool))
        Me.Ribbon1 = New System.Windows.Forms.Ribbon()
        Me.RibbonTab = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelBackup = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonBackup = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonBackupAll = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonBackupBDE = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonBackupBC = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonBackupMaterial = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelRestore = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonRestore = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRestoreAll = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRestoreBDE = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRestoreBC = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRestoreMaterial = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelRestoreAdminNeeded = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButton1 = New System.Windows.Forms.RibbonButton()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.BackupSuccessfullMessage = New SeldaRio.Localization.LocalizedText()
        Me.BackupingMessage = New SeldaRio.Localization.LocalizedText()
        Me.RestoringMessage = New SeldaRio.Localization.LocalizedText()
        Me.DatabaseInUseWarning = New SeldaRio.Localization.LocalizedText()
        Me.RestoreSuccessfullMessage = New SeldaRio.Localization.LocalizedText()
        Me.RestoreWarningMessage = New SeldaRio.Localization.LocalizedText()
        Me.WrongDatabaseWarning = New SeldaRio.Localization.LocalizedText()
        Me.CreateDatabaseMessage = New SeldaRio.Localization.LocalizedText()
        Me.PanelMain = New System.Windows.Forms.Panel()
        Me.LabelInfoAdminPrivs = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.OpenFileDialogBxBak = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialogBxBak = New System.Windows.Forms.SaveFileDialog()
        Me.PanelMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'Ribbon1
        '
        Me.Ribbon1.CaptionBarVisible = False
        resources.ApplyResources(Me.Ribbon1, "Ribbon1")
        Me.Ribbon1.Minimized = False
        Me.Ribbon1.Name = "Ribbon1"
        '
        '
        '
        Me.Ribbon1.OrbDropDown.BorderRoundness = 8
        Me.Ribbon1.OrbDropDown.Location = CType(resources.GetObject("Ribbon1.OrbDropDown.Location"), System.Drawing.Point)
        Me.Ribbon1.OrbDropDown.Name = ""
        Me.Ribbon1.OrbDropDown.Size = CType(resources.GetObject("Ribbon1.OrbDropDown.Size"), System.Drawing.Size)
        Me.Ribbon1.OrbDropDown.TabIndex = CType(resources.GetObject("Ribbon1.OrbDropDown.TabIndex"), Integer)
        Me.Ribbon1.OrbImage = Nothing
        Me.Ribbon1.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013
        Me.Ribbon1.RibbonTabFont = New System.Drawing.Font("Trebuchet MS", 9.0!)
        Me.Ribbon1.Tabs.Add(Me.RibbonTab)
        Me.Ribbon1.TabsMargin = New System.Windows.Forms.Padding(12, 2, 20, 0)
        Me.Ribbon1.ThemeColor = System.Windows.Forms.RibbonTheme.Blue
        '
        'RibbonTab
        '
        Me.RibbonTab.Panels.Add(Me.RibbonPanelBackup)
        Me.RibbonTab.Panels.Add(Me.RibbonPanelRestore)
        Me.RibbonTab.Panels.Add(Me.RibbonPanelRestoreAdminNeeded)
        resources.ApplyResources(Me.RibbonTab, "RibbonTab")
        '
        'RibbonPanelBackup
        '
        Me.RibbonPanelBackup.ButtonMoreVisible = False
        Me.RibbonPanelBackup.Items.Add(Me.RibbonButtonBackup)
        resources.ApplyResources(Me.RibbonPanelBackup, "RibbonPanelBackup")
        '
        'RibbonButtonBackup
        '
        Me.RibbonButtonBackup.DropDownItems.Add(Me.RibbonButtonBackupAll)
        Me.RibbonButtonBackup.DropDownItems.Add(Me.RibbonButtonBackupBDE)
        Me.RibbonButtonBackup.DropDownItems.Add(Me.RibbonButtonBackupBC)
        Me.RibbonButtonBackup.DropDownItems.Add(Me.RibbonButtonBackupMaterial)
        Me.RibbonButtonBackup.Image = CType(resources.GetObject("RibbonButtonBackup.Image"), System.Drawing.Image)
        Me.RibbonButtonBackup.SmallImage = CType(resources.GetObject("RibbonButtonBackup.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonBackup.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        resources.ApplyResources(Me.RibbonButtonBackup, "RibbonButtonBackup")
        '
        'RibbonButtonBackupAll
        '
        Me.RibbonButtonBackupAll.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonBackupAll.Image = CType(resources.GetObject("RibbonButtonBackupAll.Image"), System.Drawing.Image)
        Me.RibbonButtonBackupAll.SmallImage = CType(resources.GetObject("RibbonButtonBackupAll.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonBackupAll, "RibbonButtonBackupAll")
        '
        'RibbonButtonBackupBDE
        '
        Me.RibbonButtonBackupBDE.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonBackupBDE.Image = CType(resources.GetObject("RibbonButtonBackupBDE.Image"), System.Drawing.Image)
        Me.RibbonButtonBackupBDE.SmallImage = CType(resources.GetObject("RibbonButtonBackupBDE.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonBackupBDE, "RibbonButtonBackupBDE")
        '
        'RibbonButtonBackupBC
        '
        Me.RibbonButtonBackupBC.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonBackupBC.Image = CType(resources.GetObject("RibbonButtonBackupBC.Image"), System.Drawing.Image)
        Me.RibbonButtonBackupBC.SmallImage = CType(resources.GetObject("RibbonButtonBackupBC.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonBackupBC, "RibbonButtonBackupBC")
        '
        'RibbonButtonBackupMaterial
        '
        Me.RibbonButtonBackupMaterial.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonBackupMaterial.Image = CType(resources.GetObject("RibbonButtonBackupMaterial.Image"), System.Drawing.Image)
        Me.RibbonButtonBackupMaterial.SmallImage = CType(resources.GetObject("RibbonButtonBackupMaterial.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonBackupMaterial, "RibbonButtonBackupMaterial")
        '
        'RibbonPanelRestore
        '
        Me.RibbonPanelRestore.ButtonMoreVisible = False
        Me.RibbonPanelRestore.Items.Add(Me.RibbonButtonRestore)
        resources.ApplyResources(Me.RibbonPanelRestore, "RibbonPanelRestore")
        '
        'RibbonButtonRestore
        '
        Me.RibbonButtonRestore.DropDownItems.Add(Me.RibbonButtonRestoreAll)
        Me.RibbonButtonRestore.DropDownItems.Add(Me.RibbonButtonRestoreBDE)
        Me.RibbonButtonRestore.DropDownItems.Add(Me.RibbonButtonRestoreBC)
        Me.RibbonButtonRestore.DropDownItems.Add(Me.RibbonButtonRestoreMaterial)
        Me.RibbonButtonRestore.Image = CType(resources.GetObject("RibbonButtonRestore.Image"), System.Drawing.Image)
        Me.RibbonButtonRestore.SmallImage = CType(resources.GetObject("RibbonButtonRestore.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonRestore.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        resources.ApplyResources(Me.RibbonButtonRestore, "RibbonButtonRestore")
        '
        'RibbonButtonRestoreAll
        '
        Me.RibbonButtonRestoreAll.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRestoreAll.Image = CType(resources.GetObject("RibbonButtonRestoreAll.Image"), System.Drawing.Image)
        Me.RibbonButtonRestoreAll.SmallImage = CType(resources.GetObject("RibbonButtonRestoreAll.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonRestoreAll, "RibbonButtonRestoreAll")
        '
        'RibbonButtonRestoreBDE
        '
        Me.RibbonButtonRestoreBDE.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRestoreBDE.Image = CType(resources.GetObject("RibbonButtonRestoreBDE.Image"), System.Drawing.Image)
        Me.RibbonButtonRestoreBDE.SmallImage = CType(resources.GetObject("RibbonButtonRestoreBDE.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonRestoreBDE, "RibbonButtonRestoreBDE")
        '
        'RibbonButtonRestoreBC
        '
        Me.RibbonButtonRestoreBC.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRestoreBC.Image = CType(resources.GetObject("RibbonButtonRestoreBC.Image"), System.Drawing.Image)
        Me.RibbonButtonRestoreBC.SmallImage = CType(resources.GetObject("RibbonButtonRestoreBC.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonRestoreBC, "RibbonButtonRestoreBC")
        '
        'RibbonButtonRestoreMaterial
        '
        Me.RibbonButtonRestoreMaterial.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonRestoreMaterial.Image = CType(resources.GetObject("RibbonButtonRestoreMaterial.Image"), System.Drawing.Image)
        Me.RibbonButtonRestoreMaterial.SmallImage = CType(resources.GetObject("RibbonButtonRestoreMaterial.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonRestoreMaterial, "RibbonButtonRestoreMaterial")
        '
        'RibbonPanelRestoreAdminNeeded
        '
        Me.RibbonPanelRestoreAdminNeeded.ButtonMoreVisible = False
        Me.RibbonPanelRestoreAdminNeeded.Items.Add(Me.RibbonButton1)
        resources.ApplyResources(Me.RibbonPanelRestoreAdminNeeded, "RibbonPanelRestoreAdminNeeded")
        '
        'RibbonButton1
        '
        Me.RibbonButton1.Image = CType(resources.GetObject("RibbonButton1.Image"), System.Drawing.Image)
        Me.RibbonButton1.MinimumSize = New System.Drawing.Size(150, 0)
        Me.RibbonButton1.SmallImage = CType(resources.GetObject("RibbonButton1.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButton1, "RibbonButton1")
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog1"
        resources.ApplyResources(Me.OpenFileDialog, "OpenFileDialog")
        '
        'SaveFileDialog
        '
        resources.ApplyResources(Me.SaveFileDialog, "SaveFileDialog")
        '
        'BackupSuccessfullMessage
        '
        resources.ApplyResources(Me.BackupSuccessfullMessage, "BackupSuccessfullMessage")
        '
        'BackupingMessage
        '
        resources.ApplyResources(Me.BackupingMessage, "BackupingMessage")
        '
        'RestoringMessage
        '
        resources.ApplyResources(Me.RestoringMessage, "RestoringMessage")
        '
        'DatabaseInUseWarning
        '
        resources.ApplyResources(Me.DatabaseInUseWarning, "DatabaseInUseWarning")
        '
        'RestoreSuccessfullMessage
        '
        resources.ApplyResources(Me.RestoreSuccessfullMessage, "RestoreSuccessfullMessage")
        '
        'RestoreWarningMessage
        '
        resources.ApplyResources(Me.RestoreWarningMessage, "RestoreWarningMessage")
        '
        'WrongDatabaseWarning
        '
        resources.ApplyResources(Me.WrongDatabaseWarning, "WrongDatabaseWarning")
        '
        'CreateDatabaseMessage
        '
        resources.ApplyResources(Me.CreateDatabaseMessage, "CreateDatabaseMessage")
        '
        'PanelMain
        '
        Me.PanelMain.Controls.Add(Me.LabelInfoAdminPrivs)
        Me.PanelMain.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.PanelMain, "PanelMain")
        Me.PanelMain.Name = "PanelMain"
        '
        'LabelInfoAdminPrivs
        '
        resources.ApplyResources(Me.LabelInfoAdminPrivs, "LabelInfoAdminPrivs")
        Me.LabelInfoAdminPrivs.BackColor = System.Drawing.Color.Transparent
        Me.LabelInfoAdminPrivs.Name = "LabelInfoAdminPrivs"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Name = "Label2"
        '
        'OpenFileDialogBxBak
        '
        Me.OpenFileDialogBxBak.FileName = "OpenFileDialog1"
        resources.ApplyResources(Me.OpenFileDialogBxBak, "OpenFileDialogBxBak")
        '
        'SaveFileDialogBxBak
        '
        resources.ApplyResources(Me.SaveFileDialogBxBak, "SaveFileDialogBxBak")
        '
        'BackupRestoreTool
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PanelMain)
        Me.Controls.Add(Me.Ribbon1)
        Me.Name = "BackupRestoreTool"
        Me.PanelMain.ResumeLayout(False)
        Me.PanelMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
