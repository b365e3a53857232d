<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RestoreDestinationDirectory
    Inherits BatchXpert_Project_Administration_Tool.ProjectBackupWizPageBase

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RestoreDestinationDirectory))
        Me.FileNameSelectionTextBox = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BackupWorker = New System.ComponentModel.BackgroundWorker()
        Me.SuspendLayout()
        '
        'FileNameSelectionTextBox
        '
        resources.ApplyResources(Me.FileNameSelectionTextBox, "FileNameSelectionTextBox")
        Me.FileNameSelectionTextBox.FileFilter = Nothing
        Me.FileNameSelectionTextBox.FileNameString = "C:\Daten\Backup\Temp"
        Me.FileNameSelectionTextBox.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelectionTextBox.Name = "FileNameSelectionTextBox"
        Me.FileNameSelectionTextBox.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.FolderSelection
        Me.FileNameSelectionTextBox.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'RestoreDestinationDirectory
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.FileNameSelectionTextBox)
        Me.Name = "RestoreDestinationDirectory"
        Me.Controls.SetChildIndex(Me.FileNameSelectionTextBox, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BackupWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents FileNameSelectionTextBox As SeldaRio.Forms.FileNameSelectionTextBox
End Class
