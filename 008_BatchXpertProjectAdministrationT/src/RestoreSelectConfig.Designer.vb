<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RestoreSelectConfig
    Inherits BatchXpert_Project_Administration_Tool.ProjectBackupWizPageBase

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RestoreSelectConfig))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RestoreConfigView = New BatchXpert_Project_Administration_Tool.RestoreConfigView()
        Me.SuspendLayout()
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'RestoreConfigView
        '
        resources.ApplyResources(Me.RestoreConfigView, "RestoreConfigView")
        Me.RestoreConfigView.Name = "RestoreConfigView"
        Me.RestoreConfigView.ProjectBackup = Nothing
        '
        'RestoreSelectConfig
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.RestoreConfigView)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Name = "RestoreSelectConfig"
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.Label3, 0)
        Me.Controls.SetChildIndex(Me.RestoreConfigView, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RestoreConfigView As BatchXpert_Project_Administration_Tool.RestoreConfigView
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
