<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseSettingsApplet
    Inherits BatchXpert_Management_Console.Core.ManagementAppletBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseSettingsApplet))
        Me.GroupBoxDatabaseSetting = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.SqlServerSelection = New SeldaRio.Forms.SQLServerSelection()
        Me.PanelSaveLoad = New System.Windows.Forms.Panel()
        Me.PrivilegeElevationText1 = New SeldaRio.Forms.PrivilegeElevationText()
        Me.ButtonLoad = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.GroupBoxDatabaseSetting.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.PanelSaveLoad.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxDatabaseSetting
        '
        resources.ApplyResources(Me.GroupBoxDatabaseSetting, "GroupBoxDatabaseSetting")
        Me.GroupBoxDatabaseSetting.Controls.Add(Me.Panel1)
        Me.GroupBoxDatabaseSetting.Controls.Add(Me.PanelSaveLoad)
        Me.GroupBoxDatabaseSetting.Name = "GroupBoxDatabaseSetting"
        Me.GroupBoxDatabaseSetting.TabStop = False
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.SqlServerSelection)
        Me.Panel1.Name = "Panel1"
        '
        'SqlServerSelection
        '
        resources.ApplyResources(Me.SqlServerSelection, "SqlServerSelection")
        Me.SqlServerSelection.ConnectionString = "Data Source=;Integrated Security=True;Persist Security Info=False"
        Me.SqlServerSelection.DataSource = ""
        Me.SqlServerSelection.enableCredencialSelection = True
        Me.SqlServerSelection.enableDatabaseSelection = True
        Me.SqlServerSelection.enableServerSelection = True
        Me.SqlServerSelection.Name = "SqlServerSelection"
        Me.SqlServerSelection.Password = ""
        Me.SqlServerSelection.PersistSecurityInfo = False
        Me.SqlServerSelection.sqlAuthentication = False
        Me.SqlServerSelection.UserID = ""
        Me.SqlServerSelection.windowsAuthentication = True
        '
        'PanelSaveLoad
        '
        Me.PanelSaveLoad.Controls.Add(Me.PrivilegeElevationText1)
        Me.PanelSaveLoad.Controls.Add(Me.ButtonLoad)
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
        'ButtonLoad
        '
        resources.ApplyResources(Me.ButtonLoad, "ButtonLoad")
        Me.ButtonLoad.Name = "ButtonLoad"
        Me.ButtonLoad.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        resources.ApplyResources(Me.ButtonSave, "ButtonSave")
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'DatabaseSettingsApplet
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBoxDatabaseSetting)
        Me.Name = "DatabaseSettingsApplet"
        Me.GroupBoxDatabaseSetting.ResumeLayout(False)
        Me.GroupBoxDatabaseSetting.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.PanelSaveLoad.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBoxDatabaseSetting As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonLoad As System.Windows.Forms.Button
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelSaveLoad As System.Windows.Forms.Panel
    Friend WithEvents SqlServerSelection As SeldaRio.Forms.SQLServerSelection
    Friend WithEvents PrivilegeElevationText1 As SeldaRio.Forms.PrivilegeElevationText

End Class
