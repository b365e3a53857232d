<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AcousticSoundPlayer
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AcousticSoundPlayer))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButtonAlarmOff = New System.Windows.Forms.Button()
        Me.ButtonMute = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LabelAccousticAlarmActive = New System.Windows.Forms.Label()
        Me.LabelAlarmDetected = New System.Windows.Forms.Label()
        Me.LabelPLCStatus = New System.Windows.Forms.Label()
        Me.NotifyIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonAlarmOff)
        Me.GroupBox1.Controls.Add(Me.ButtonMute)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'ButtonAlarmOff
        '
        resources.ApplyResources(Me.ButtonAlarmOff, "ButtonAlarmOff")
        Me.ButtonAlarmOff.Name = "ButtonAlarmOff"
        Me.ButtonAlarmOff.UseVisualStyleBackColor = True
        '
        'ButtonMute
        '
        resources.ApplyResources(Me.ButtonMute, "ButtonMute")
        Me.ButtonMute.Name = "ButtonMute"
        Me.ButtonMute.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LabelAccousticAlarmActive)
        Me.GroupBox2.Controls.Add(Me.LabelAlarmDetected)
        Me.GroupBox2.Controls.Add(Me.LabelPLCStatus)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'LabelAccousticAlarmActive
        '
        resources.ApplyResources(Me.LabelAccousticAlarmActive, "LabelAccousticAlarmActive")
        Me.LabelAccousticAlarmActive.ForeColor = System.Drawing.Color.Red
        Me.LabelAccousticAlarmActive.Name = "LabelAccousticAlarmActive"
        '
        'LabelAlarmDetected
        '
        resources.ApplyResources(Me.LabelAlarmDetected, "LabelAlarmDetected")
        Me.LabelAlarmDetected.ForeColor = System.Drawing.Color.Red
        Me.LabelAlarmDetected.Name = "LabelAlarmDetected"
        '
        'LabelPLCStatus
        '
        resources.ApplyResources(Me.LabelPLCStatus, "LabelPLCStatus")
        Me.LabelPLCStatus.Name = "LabelPLCStatus"
        '
        'NotifyIcon
        '
        resources.ApplyResources(Me.NotifyIcon, "NotifyIcon")
        '
        'AcousticSoundPlayer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.MaximizeBox = False
        Me.Name = "AcousticSoundPlayer"
        Me.ShowInTaskbar = False
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonMute As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelAccousticAlarmActive As System.Windows.Forms.Label
    Friend WithEvents LabelAlarmDetected As System.Windows.Forms.Label
    Friend WithEvents LabelPLCStatus As System.Windows.Forms.Label
    Friend WithEvents NotifyIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents ButtonAlarmOff As System.Windows.Forms.Button

End Class
