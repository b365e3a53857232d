Imports System.Windows.Forms
Imports System.Drawing
Imports System.Resources
Imports SeldaRio.Localization

Partial Class RestoreBackupTool
    Inherits BatchXpert_Project_Administration_Tool.ProjectAdminToolBase

    Friend WithEvents RibbonTabBackup As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelFile As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonPanel2 As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonOpen As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRestoreToDir As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRestoreToOrginal As System.Windows.Forms.RibbonButton
    Friend WithEvents RestoreConfigView As RestoreConfigView
    Friend WithEvents RestoreToDirWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents RestoreToOriginalWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents OpenFileDialogBackupFile As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents LtAdministratorPrivs As SeldaRio.Localization.LocalizedText
    Friend WithEvents LtRestoreToSystem As SeldaRio.Localization.LocalizedText
    Friend WithEvents RibbonButtonInfo As System.Windows.Forms.RibbonButton
    Friend WithEvents Ribbon1 As System.Windows.Forms.Ribbon

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RestoreBackupTool))
        Me.Ribbon1 = New System.Windows.Forms.Ribbon()
        Me.RibbonTabBackup = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelFile = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonOpen = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanel2 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonRestoreToDir = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRestoreToOrginal = New System.Windows.Forms.RibbonButton()
        Me.RestoreConfigView = New BatchXpert_Project_Administration_Tool.RestoreConfigView()
        Me.RestoreToDirWorker = New System.ComponentModel.BackgroundWorker()
        Me.RestoreToOriginalWorker = New System.ComponentModel.BackgroundWorker()
        Me.OpenFileDialogBackupFile = New System.Windows.Forms.OpenFileDialog()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.LtAdministratorPrivs = New SeldaRio.Localization.LocalizedText()
        Me.LtRestoreToSystem = New SeldaRio.Localization.LocalizedText()
        Me.RibbonButtonInfo = New System.Windows.Forms.RibbonButton()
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
        Me.Ribbon1.Tabs.Add(Me.RibbonTabBackup)
        Me.Ribbon1.TabsMargin = New System.Windows.Forms.Padding(12, 2, 20, 0)
        Me.Ribbon1.ThemeColor = CType(1, System.Windows.Forms.RibbonTheme)
        '
        'RibbonTabBackup
        '
        Me.RibbonTabBackup.Panels.Add(Me.RibbonPanelFile)
        Me.RibbonTabBackup.Panels.Add(Me.RibbonPanel2)
        resources.ApplyResources(Me.RibbonTabBackup, "RibbonTabBackup")
        '
        'RibbonPanelFile
        '
        Me.RibbonPanelFile.ButtonMoreVisible = False
        Me.RibbonPanelFile.Items.Add(Me.RibbonButtonOpen)
        Me.RibbonPanelFile.Items.Add(Me.RibbonButtonInfo)
        resources.ApplyResources(Me.RibbonPanelFile, "RibbonPanelFile")
        '
        'RibbonButtonOpen
        '
        Me.RibbonButtonOpen.Image = CType(resources.GetObject("RibbonButtonOpen.Image"), System.Drawing.Image)
        Me.RibbonButtonOpen.SmallImage = CType(resources.GetObject("RibbonButtonOpen.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonOpen, "RibbonButtonOpen")
        '
        'RibbonPanel2
        '
        Me.RibbonPanel2.ButtonMoreVisible = False
        Me.RibbonPanel2.Items.Add(Me.RibbonButtonRestoreToDir)
        Me.RibbonPanel2.Items.Add(Me.RibbonButtonRestoreToOrginal)
        resources.ApplyResources(Me.RibbonPanel2, "RibbonPanel2")
        '
        'RibbonButtonRestoreToDir
        '
        Me.RibbonButtonRestoreToDir.Image = CType(resources.GetObject("RibbonButtonRestoreToDir.Image"), System.Drawing.Image)
        Me.RibbonButtonRestoreToDir.MinimumSize = New System.Drawing.Size(120, 0)
        Me.RibbonButtonRestoreToDir.SmallImage = CType(resources.GetObject("RibbonButtonRestoreToDir.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonRestoreToDir, "RibbonButtonRestoreToDir")
        '
        'RibbonButtonRestoreToOrginal
        '
        Me.RibbonButtonRestoreToOrginal.Image = CType(resources.GetObject("RibbonButtonRestoreToOrginal.Image"), System.Drawing.Image)
        Me.RibbonButtonRestoreToOrginal.MinimumSize = New System.Drawing.Size(130, 0)
        Me.RibbonButtonRestoreToOrginal.SmallImage = CType(resources.GetObject("RibbonButtonRestoreToOrginal.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonRestoreToOrginal, "RibbonButtonRestoreToOrginal")
        '
        'RestoreConfigView
        '
        resources.ApplyResources(Me.RestoreConfigView, "RestoreConfigView")
        Me.RestoreConfigView.Name = "RestoreConfigView"
        Me.RestoreConfigView.ProjectBackup = Nothing
        '
        'OpenFileDialogBackupFile
        '
        Me.OpenFileDialogBackupFile.FileName = "Backup.bxbak"
        resources.ApplyResources(Me.OpenFileDialogBackupFile, "OpenFileDialogBackupFile")
        Me.OpenFileDialogBackupFile.InitialDirectory = "C:\Daten\Backup"
        '
        'FolderBrowserDialog
        '
        resources.ApplyResources(Me.FolderBrowserDialog, "FolderBrowserDialog")
        '
        'LtAdministratorPrivs
        '
        resources.ApplyResources(Me.LtAdministratorPrivs, "LtAdministratorPrivs")
        '
        'LtRestoreToSystem
        '
        resources.ApplyResources(Me.LtRestoreToSystem, "LtRestoreToSystem")
        '
        'RibbonButtonInfo
        '
        Me.RibbonButtonInfo.Image = CType(resources.GetObject("RibbonButtonInfo.Image"), System.Drawing.Image)
        Me.RibbonButtonInfo.SmallImage = CType(resources.GetObject("RibbonButtonInfo.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonInfo, "RibbonButtonInfo")
        '
        'RestoreBackupTool
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.RestoreConfigView)
        Me.Controls.Add(Me.Ribbon1)
        Me.Name = "RestoreBackupTool"
        Me.ResumeLayout(False)

    End Sub

End Class
