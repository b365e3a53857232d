Partial Class ProjectBackupWizPageBase
    Inherits PreviousNextWizPage

    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProjectBackupWizPageBase))
        Me.Panelheader = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBoxLogo = New System.Windows.Forms.PictureBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.CultureSelectionButton1 = New SeldaRio.Forms.CultureSelectionButton()
        Me.Panelheader.SuspendLayout()
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panelheader
        '
        Me.Panelheader.BackColor = System.Drawing.Color.White
        Me.Panelheader.Controls.Add(Me.Label1)
        Me.Panelheader.Controls.Add(Me.PictureBoxLogo)
        resources.ApplyResources(Me.Panelheader, "Panelheader")
        Me.Panelheader.Name = "Panelheader"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.Color.Yellow
        Me.Label1.Name = "Label1"
        '
        'PictureBoxLogo
        '
        resources.ApplyResources(Me.PictureBoxLogo, "PictureBoxLogo")
        Me.PictureBoxLogo.Name = "PictureBoxLogo"
        Me.PictureBoxLogo.TabStop = False
        '
        'LinkLabel1
        '
        resources.ApplyResources(Me.LinkLabel1, "LinkLabel1")
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabStop = True
        '
        'CultureSelectionButton1
        '
        resources.ApplyResources(Me.CultureSelectionButton1, "CultureSelectionButton1")
        Me.CultureSelectionButton1.MenuAlignment = System.Windows.Forms.ToolStripDropDownDirection.AboveLeft
        Me.CultureSelectionButton1.Name = "CultureSelectionButton1"
        '
        'ProjectBackupWizPageBase
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.CultureSelectionButton1)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Panelheader)
        Me.Name = "ProjectBackupWizPageBase"
        Me.Controls.SetChildIndex(Me.Panelheader, 0)
        Me.Controls.SetChildIndex(Me.LinkLabel1, 0)
        Me.Controls.SetChildIndex(Me.CultureSelectionButton1, 0)
        Me.Panelheader.ResumeLayout(False)
        CType(Me.PictureBoxLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBoxLogo As System.Windows.Forms.PictureBox
    Friend WithEvents Panelheader As System.Windows.Forms.Panel
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents CultureSelectionButton1 As SeldaRio.Forms.CultureSelectionButton
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
