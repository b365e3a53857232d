<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportMethodEditor
    Inherits System.Windows.Forms.UserControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportMethodEditor))
        Me.TextBoxComment = New System.Windows.Forms.TextBox()
        Me.PanelParameters = New System.Windows.Forms.Panel()
        Me.TextBoxCommand = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.ButtonBrowseParameters = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ArrowShape1 = New SeldaRio.Forms.ArrowShape()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBoxComment
        '
        resources.ApplyResources(Me.TextBoxComment, "TextBoxComment")
        Me.TextBoxComment.Name = "TextBoxComment"
        Me.TextBoxComment.ReadOnly = True
        '
        'PanelParameters
        '
        resources.ApplyResources(Me.PanelParameters, "PanelParameters")
        Me.PanelParameters.Name = "PanelParameters"
        '
        'TextBoxCommand
        '
        resources.ApplyResources(Me.TextBoxCommand, "TextBoxCommand")
        Me.TextBoxCommand.Name = "TextBoxCommand"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBoxComment)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PanelParameters)
        Me.GroupBox2.Controls.Add(Me.PanelButtons)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.ButtonBrowseParameters)
        resources.ApplyResources(Me.PanelButtons, "PanelButtons")
        Me.PanelButtons.Name = "PanelButtons"
        '
        'ButtonBrowseParameters
        '
        resources.ApplyResources(Me.ButtonBrowseParameters, "ButtonBrowseParameters")
        Me.ButtonBrowseParameters.Name = "ButtonBrowseParameters"
        Me.ButtonBrowseParameters.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GroupBox3.Controls.Add(Me.TextBoxCommand)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'ArrowShape1
        '
        Me.ArrowShape1.ArrowDirection = System.Windows.Forms.ArrowDirection.Up
        Me.ArrowShape1.ArrowHeadSize = 10
        resources.ApplyResources(Me.ArrowShape1, "ArrowShape1")
        Me.ArrowShape1.LineWidth = 5
        Me.ArrowShape1.Name = "ArrowShape1"
        '
        'ReportMethodEditor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ArrowShape1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "ReportMethodEditor"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.PanelButtons.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TextBoxComment As System.Windows.Forms.TextBox
    Friend WithEvents PanelParameters As System.Windows.Forms.Panel
    Friend WithEvents TextBoxCommand As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonBrowseParameters As System.Windows.Forms.Button
    Friend WithEvents ArrowShape1 As SeldaRio.Forms.ArrowShape
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel

End Class
