<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxLastCmd = New System.Windows.Forms.TextBox()
        Me.TextBoxLastCmdTime = New System.Windows.Forms.TextBox()
        Me.TextBoxLastErrorTime = New System.Windows.Forms.TextBox()
        Me.TextBoxLastError = New System.Windows.Forms.TextBox()
        Me.TextBoxRunCmd = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ButtonRun = New System.Windows.Forms.Button()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Last Command"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(108, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Last Failed Command"
        '
        'TextBoxLastCmd
        '
        Me.TextBoxLastCmd.Location = New System.Drawing.Point(15, 25)
        Me.TextBoxLastCmd.Name = "TextBoxLastCmd"
        Me.TextBoxLastCmd.ReadOnly = True
        Me.TextBoxLastCmd.Size = New System.Drawing.Size(270, 20)
        Me.TextBoxLastCmd.TabIndex = 2
        '
        'TextBoxLastCmdTime
        '
        Me.TextBoxLastCmdTime.Location = New System.Drawing.Point(15, 44)
        Me.TextBoxLastCmdTime.Name = "TextBoxLastCmdTime"
        Me.TextBoxLastCmdTime.ReadOnly = True
        Me.TextBoxLastCmdTime.Size = New System.Drawing.Size(270, 20)
        Me.TextBoxLastCmdTime.TabIndex = 3
        '
        'TextBoxLastErrorTime
        '
        Me.TextBoxLastErrorTime.Location = New System.Drawing.Point(12, 115)
        Me.TextBoxLastErrorTime.Name = "TextBoxLastErrorTime"
        Me.TextBoxLastErrorTime.ReadOnly = True
        Me.TextBoxLastErrorTime.Size = New System.Drawing.Size(270, 20)
        Me.TextBoxLastErrorTime.TabIndex = 5
        '
        'TextBoxLastError
        '
        Me.TextBoxLastError.Location = New System.Drawing.Point(12, 96)
        Me.TextBoxLastError.Name = "TextBoxLastError"
        Me.TextBoxLastError.ReadOnly = True
        Me.TextBoxLastError.Size = New System.Drawing.Size(270, 20)
        Me.TextBoxLastError.TabIndex = 4
        '
        'TextBoxRunCmd
        '
        Me.TextBoxRunCmd.Location = New System.Drawing.Point(12, 200)
        Me.TextBoxRunCmd.Multiline = True
        Me.TextBoxRunCmd.Name = "TextBoxRunCmd"
        Me.TextBoxRunCmd.Size = New System.Drawing.Size(273, 43)
        Me.TextBoxRunCmd.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 184)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Run Command now"
        '
        'ButtonRun
        '
        Me.ButtonRun.Location = New System.Drawing.Point(12, 249)
        Me.ButtonRun.Name = "ButtonRun"
        Me.ButtonRun.Size = New System.Drawing.Size(93, 20)
        Me.ButtonRun.TabIndex = 8
        Me.ButtonRun.Text = "Run"
        Me.ButtonRun.UseVisualStyleBackColor = True
        '
        'LabelVersion
        '
        Me.LabelVersion.AutoSize = True
        Me.LabelVersion.Location = New System.Drawing.Point(243, 9)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(40, 13)
        Me.LabelVersion.TabIndex = 9
        Me.LabelVersion.Text = "1.0.0.0"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(297, 152)
        Me.Controls.Add(Me.LabelVersion)
        Me.Controls.Add(Me.ButtonRun)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxRunCmd)
        Me.Controls.Add(Me.TextBoxLastErrorTime)
        Me.Controls.Add(Me.TextBoxLastError)
        Me.Controls.Add(Me.TextBoxLastCmdTime)
        Me.Controls.Add(Me.TextBoxLastCmd)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.Name = "Main"
        Me.Text = "BatchXpert Script Extension"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBoxLastCmd As TextBox
    Friend WithEvents TextBoxLastCmdTime As TextBox
    Friend WithEvents TextBoxLastErrorTime As TextBox
    Friend WithEvents TextBoxLastError As TextBox
    Friend WithEvents TextBoxRunCmd As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents ButtonRun As Button
    Friend WithEvents LabelVersion As Label
End Class
