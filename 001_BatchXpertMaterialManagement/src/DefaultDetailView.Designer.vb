Partial Class DefaultDetailView
    Inherits DetailViewBase

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PropertyGrid As SeldaRio.Forms.ReadOnlyPropertyGrid

    Private Sub InitializeComponent()
        Me.PropertyGrid = New SeldaRio.Forms.ReadOnlyPropertyGrid()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'PropertyGrid
        '
        Me.PropertyGrid.CategoryForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.PropertyGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGrid.Location = New System.Drawing.Point(0, 16)
        Me.PropertyGrid.Name = "PropertyGrid"
        Me.PropertyGrid.ReadOnly = True
        Me.PropertyGrid.Size = New System.Drawing.Size(150, 134)
        Me.PropertyGrid.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(55, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Label1"
        '
        'DefaultDetailView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.PropertyGrid)
        Me.Controls.Add(Me.Label1)
        Me.Name = "DefaultDetailView"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
