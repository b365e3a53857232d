Partial Public Class Main
    Inherits SplashScreen

    Friend WithEvents LtStartingSystem As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltShutdown As SeldaRio.Localization.LocalizedText
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ContextMenuStripNotifyIcon As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItemShutdownProject As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LtStartupFailed As SeldaRio.Localization.LocalizedText
    Friend WithEvents ProjectInfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ManagementConsoleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProjectBackupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenProjectFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BatchConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BatchReportingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MaterialAdministrationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserAdministrationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.LtStartingSystem = New SeldaRio.Localization.LocalizedText()
        Me.ltShutdown = New SeldaRio.Localization.LocalizedText()
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.ContextMenuStripNotifyIcon = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItemShutdownProject = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ManagementConsoleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectBackupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenProjectFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.BatchConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BatchReportingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MaterialAdministrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserAdministrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LtStartupFailed = New SeldaRio.Localization.LocalizedText()
        Me.ContextMenuStripNotifyIcon.SuspendLayout()
        Me.SuspendLayout()
        '
        'LtStartingSystem
        '
        resources.ApplyResources(Me.LtStartingSystem, "LtStartingSystem")
        '
        'ltShutdown
        '
        resources.ApplyResources(Me.ltShutdown, "ltShutdown")
        '
        'NotifyIcon
        '
        Me.NotifyIcon.ContextMenuStrip = Me.ContextMenuStripNotifyIcon
        resources.ApplyResources(Me.NotifyIcon, "NotifyIcon")
        '
        'ContextMenuStripNotifyIcon
        '
        Me.ContextMenuStripNotifyIcon.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemShutdownProject, Me.ProjectInfoToolStripMenuItem, Me.ToolStripSeparator1, Me.ManagementConsoleToolStripMenuItem, Me.ProjectBackupToolStripMenuItem, Me.OpenProjectFolderToolStripMenuItem, Me.ToolStripSeparator2, Me.BatchConfigurationToolStripMenuItem, Me.BatchReportingToolStripMenuItem, Me.MaterialAdministrationToolStripMenuItem, Me.UserAdministrationToolStripMenuItem})
        Me.ContextMenuStripNotifyIcon.Name = "ContextMenuStripNotifyIcon"
        resources.ApplyResources(Me.ContextMenuStripNotifyIcon, "ContextMenuStripNotifyIcon")
        '
        'ToolStripMenuItemShutdownProject
        '
        resources.ApplyResources(Me.ToolStripMenuItemShutdownProject, "ToolStripMenuItemShutdownProject")
        Me.ToolStripMenuItemShutdownProject.Name = "ToolStripMenuItemShutdownProject"
        '
        'ProjectInfoToolStripMenuItem
        '
        resources.ApplyResources(Me.ProjectInfoToolStripMenuItem, "ProjectInfoToolStripMenuItem")
        Me.ProjectInfoToolStripMenuItem.Name = "ProjectInfoToolStripMenuItem"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'ManagementConsoleToolStripMenuItem
        '
        resources.ApplyResources(Me.ManagementConsoleToolStripMenuItem, "ManagementConsoleToolStripMenuItem")
        Me.ManagementConsoleToolStripMenuItem.Name = "ManagementConsoleToolStripMenuItem"
        '
        'ProjectBackupToolStripMenuItem
        '
        resources.ApplyResources(Me.ProjectBackupToolStripMenuItem, "ProjectBackupToolStripMenuItem")
        Me.ProjectBackupToolStripMenuItem.Name = "ProjectBackupToolStripMenuItem"
        '
        'OpenProjectFolderToolStripMenuItem
        '
        resources.ApplyResources(Me.OpenProjectFolderToolStripMenuItem, "OpenProjectFolderToolStripMenuItem")
        Me.OpenProjectFolderToolStripMenuItem.Name = "OpenProjectFolderToolStripMenuItem"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'BatchConfigurationToolStripMenuItem
        '
        resources.ApplyResources(Me.BatchConfigurationToolStripMenuItem, "BatchConfigurationToolStripMenuItem")
        Me.BatchConfigurationToolStripMenuItem.Name = "BatchConfigurationToolStripMenuItem"
        '
        'BatchReportingToolStripMenuItem
        '
        resources.ApplyResources(Me.BatchReportingToolStripMenuItem, "BatchReportingToolStripMenuItem")
        Me.BatchReportingToolStripMenuItem.Name = "BatchReportingToolStripMenuItem"
        '
        'MaterialAdministrationToolStripMenuItem
        '
        resources.ApplyResources(Me.MaterialAdministrationToolStripMenuItem, "MaterialAdministrationToolStripMenuItem")
        Me.MaterialAdministrationToolStripMenuItem.Name = "MaterialAdministrationToolStripMenuItem"
        '
        'UserAdministrationToolStripMenuItem
        '
        resources.ApplyResources(Me.UserAdministrationToolStripMenuItem, "UserAdministrationToolStripMenuItem")
        Me.UserAdministrationToolStripMenuItem.Name = "UserAdministrationToolStripMenuItem"
        '
        'LtStartupFailed
        '
        resources.ApplyResources(Me.LtStartupFailed, "LtStartupFailed")
        '
        'Main
        '
        resources.ApplyResources(Me, "$this")
        Me.ForeColor = System.Drawing.Color.White
        Me.Name = "Main"
        Me.ContextMenuStripNotifyIcon.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
