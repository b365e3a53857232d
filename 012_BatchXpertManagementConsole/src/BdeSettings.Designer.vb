<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BdeSettings
  Inherits BatchXpert_Management_Console.Core.ManagementAppletBase

  'Control overrides dispose to clean up the component list.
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

  'Required by the Control Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the Component Designer
  'It can be modified using the Component Designer.
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BdeSettings))
    Me.GroupBoxStartup = New System.Windows.Forms.GroupBox
    Me.Label2 = New System.Windows.Forms.Label
    Me.NumericUpDownManOpAge = New System.Windows.Forms.NumericUpDown
    Me.CheckBoxDeleteManOp = New System.Windows.Forms.CheckBox
    Me.Label1 = New System.Windows.Forms.Label
    Me.NumericUpDownBatchAge = New System.Windows.Forms.NumericUpDown
    Me.CheckBoxDeleteBatch = New System.Windows.Forms.CheckBox
    Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker
    Me.GroupBox4 = New System.Windows.Forms.GroupBox
    Me.PrivilegeElevationText1 = New SeldaRio.Forms.PrivilegeElevationText
    Me.ButtonShowScheduledTasks = New System.Windows.Forms.Button
    Me.ButtonSave = New System.Windows.Forms.Button
    Me.GroupBoxStartup.SuspendLayout()
    CType(Me.NumericUpDownManOpAge, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.NumericUpDownBatchAge, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox4.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBoxStartup
    '
    Me.GroupBoxStartup.Controls.Add(Me.Label2)
    Me.GroupBoxStartup.Controls.Add(Me.NumericUpDownManOpAge)
    Me.GroupBoxStartup.Controls.Add(Me.CheckBoxDeleteManOp)
    Me.GroupBoxStartup.Controls.Add(Me.Label1)
    Me.GroupBoxStartup.Controls.Add(Me.NumericUpDownBatchAge)
    Me.GroupBoxStartup.Controls.Add(Me.CheckBoxDeleteBatch)
    resources.ApplyResources(Me.GroupBoxStartup, "GroupBoxStartup")
    Me.GroupBoxStartup.Name = "GroupBoxStartup"
    Me.GroupBoxStartup.TabStop = False
    '
    'Label2
    '
    resources.ApplyResources(Me.Label2, "Label2")
    Me.Label2.Name = "Label2"
    '
    'NumericUpDownManOpAge
    '
    resources.ApplyResources(Me.NumericUpDownManOpAge, "NumericUpDownManOpAge")
    Me.NumericUpDownManOpAge.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
    Me.NumericUpDownManOpAge.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
    Me.NumericUpDownManOpAge.Name = "NumericUpDownManOpAge"
    Me.NumericUpDownManOpAge.Value = New Decimal(New Integer() {30, 0, 0, 0})
    '
    'CheckBoxDeleteManOp
    '
    resources.ApplyResources(Me.CheckBoxDeleteManOp, "CheckBoxDeleteManOp")
    Me.CheckBoxDeleteManOp.Name = "CheckBoxDeleteManOp"
    Me.CheckBoxDeleteManOp.UseVisualStyleBackColor = True
    '
    'Label1
    '
    resources.ApplyResources(Me.Label1, "Label1")
    Me.Label1.Name = "Label1"
    '
    'NumericUpDownBatchAge
    '
    resources.ApplyResources(Me.NumericUpDownBatchAge, "NumericUpDownBatchAge")
    Me.NumericUpDownBatchAge.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
    Me.NumericUpDownBatchAge.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
    Me.NumericUpDownBatchAge.Name = "NumericUpDownBatchAge"
    Me.NumericUpDownBatchAge.Value = New Decimal(New Integer() {30, 0, 0, 0})
    '
    'CheckBoxDeleteBatch
    '
    resources.ApplyResources(Me.CheckBoxDeleteBatch, "CheckBoxDeleteBatch")
    Me.CheckBoxDeleteBatch.Name = "CheckBoxDeleteBatch"
    Me.CheckBoxDeleteBatch.UseVisualStyleBackColor = True
    '
    'BackgroundWorker
    '
    '
    'GroupBox4
    '
    Me.GroupBox4.Controls.Add(Me.PrivilegeElevationText1)
    Me.GroupBox4.Controls.Add(Me.ButtonShowScheduledTasks)
    Me.GroupBox4.Controls.Add(Me.ButtonSave)
    resources.ApplyResources(Me.GroupBox4, "GroupBox4")
    Me.GroupBox4.Name = "GroupBox4"
    Me.GroupBox4.TabStop = False
    '
    'PrivilegeElevationText1
    '
    Me.PrivilegeElevationText1.AutoVisible = True
    resources.ApplyResources(Me.PrivilegeElevationText1, "PrivilegeElevationText1")
    Me.PrivilegeElevationText1.Name = "PrivilegeElevationText1"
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
    'BdeSettings
    '
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.Controls.Add(Me.GroupBox4)
    Me.Controls.Add(Me.GroupBoxStartup)
    Me.Name = "BdeSettings"
    Me.GroupBoxStartup.ResumeLayout(False)
    Me.GroupBoxStartup.PerformLayout()
    CType(Me.NumericUpDownManOpAge, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.NumericUpDownBatchAge, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox4.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents GroupBoxStartup As System.Windows.Forms.GroupBox
  Friend WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker
  Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
  Friend WithEvents ButtonShowScheduledTasks As System.Windows.Forms.Button
  Friend WithEvents ButtonSave As System.Windows.Forms.Button
  Friend WithEvents NumericUpDownBatchAge As System.Windows.Forms.NumericUpDown
  Friend WithEvents CheckBoxDeleteBatch As System.Windows.Forms.CheckBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents NumericUpDownManOpAge As System.Windows.Forms.NumericUpDown
  Friend WithEvents CheckBoxDeleteManOp As System.Windows.Forms.CheckBox
  Friend WithEvents PrivilegeElevationText1 As SeldaRio.Forms.PrivilegeElevationText
End Class
