<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SystemStartupApplet
    Inherits BatchXpert_Management_Console.Core.ManagementAppletBase

    'Das Formular überschreibt den Löschvorgang.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SystemStartupApplet))
        Me.GroupBoxStartup = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NumericUpDownStartupDely = New System.Windows.Forms.NumericUpDown()
        Me.CheckBoxAutomaticStartup = New System.Windows.Forms.CheckBox()
        Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ButtonShowScheduledTasks = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.GroupBoxStartup.SuspendLayout()
        CType(Me.NumericUpDownStartupDely, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBoxStartup
        '
        Me.GroupBoxStartup.Controls.Add(Me.Label1)
        Me.GroupBoxStartup.Controls.Add(Me.NumericUpDownStartupDely)
        Me.GroupBoxStartup.Controls.Add(Me.CheckBoxAutomaticStartup)
        resources.ApplyResources(Me.GroupBoxStartup, "GroupBoxStartup")
        Me.GroupBoxStartup.Name = "GroupBoxStartup"
        Me.GroupBoxStartup.TabStop = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'NumericUpDownStartupDely
        '
        resources.ApplyResources(Me.NumericUpDownStartupDely, "NumericUpDownStartupDely")
        Me.NumericUpDownStartupDely.Maximum = New Decimal(New Integer() {1200, 0, 0, 0})
        Me.NumericUpDownStartupDely.Name = "NumericUpDownStartupDely"
        '
        'CheckBoxAutomaticStartup
        '
        resources.ApplyResources(Me.CheckBoxAutomaticStartup, "CheckBoxAutomaticStartup")
        Me.CheckBoxAutomaticStartup.Name = "CheckBoxAutomaticStartup"
        Me.CheckBoxAutomaticStartup.UseVisualStyleBackColor = True
        '
        'BackgroundWorker
        '
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ButtonShowScheduledTasks)
        Me.GroupBox4.Controls.Add(Me.ButtonSave)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.TabStop = False
        '
        'ButtonShowScheduledTasks
        '
        resources.ApplyResources(Me.ButtonShowScheduledTasks, "ButtonShowScheduledTasks")
        Me.ButtonShowScheduledTasks.Name = "ButtonShowScheduledTasks"
        Me.ButtonShowScheduledTasks.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        resources.ApplyResources(Me.ButtonSave, "ButtonSave")
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'SystemStartupApplet
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBoxStartup)
        Me.Name = "SystemStartupApplet"
        Me.GroupBoxStartup.ResumeLayout(False)
        Me.GroupBoxStartup.PerformLayout()
        CType(Me.NumericUpDownStartupDely, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBoxStartup As System.Windows.Forms.GroupBox
    Friend WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonShowScheduledTasks As System.Windows.Forms.Button
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents NumericUpDownStartupDely As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxAutomaticStartup As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
