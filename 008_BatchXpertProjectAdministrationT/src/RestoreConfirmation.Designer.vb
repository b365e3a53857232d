<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RestoreConfirmation
    Inherits BatchXpert_Project_Administration_Tool.ProjectBackupWizPageBase

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RestoreConfirmation))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BackupWorker = New System.ComponentModel.BackgroundWorker()
        Me.PrivilegeElevationButton1 = New SeldaRio.Forms.PrivilegeElevationButton()
        Me.SuspendLayout()
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'PrivilegeElevationButton1
        '
        resources.ApplyResources(Me.PrivilegeElevationButton1, "PrivilegeElevationButton1")
        Me.PrivilegeElevationButton1.Name = "PrivilegeElevationButton1"
        '
        'RestoreConfirmation
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PrivilegeElevationButton1)
        Me.Controls.Add(Me.Label2)
        Me.Name = "RestoreConfirmation"
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.PrivilegeElevationButton1, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents BackupWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents PrivilegeElevationButton1 As SeldaRio.Forms.PrivilegeElevationButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
