<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AuditSettingsDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AuditSettingsDialog))
        Me.BindingSourceArchiveAuditData = New System.Windows.Forms.BindingSource(Me.components)
        Me.BindingSourceDeleteAchiveData = New System.Windows.Forms.BindingSource(Me.components)
        Me.NumericUpDownArchiveData = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NumericUpDownDeleteData = New System.Windows.Forms.NumericUpDown()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonSave = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.BindingSourceDatasource = New System.Windows.Forms.BindingSource(Me.components)
        Me.ComboBoxDatasource = New System.Windows.Forms.ComboBox()
        Me.BackgroundWorkerSave = New System.ComponentModel.BackgroundWorker()
        Me.PictureBoxLoading = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        CType(Me.BindingSourceArchiveAuditData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSourceDeleteAchiveData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownArchiveData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownDeleteData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BindingSourceDatasource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxLoading, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BindingSourceArchiveAuditData
        '
        Me.BindingSourceArchiveAuditData.DataSource = GetType(Global.SeldaRio.BatchXpert.DataBase.AuditSetting)
        '
        'BindingSourceDeleteAchiveData
        '
        Me.BindingSourceDeleteAchiveData.DataSource = GetType(Global.SeldaRio.BatchXpert.DataBase.AuditSetting)
        '
        'NumericUpDownArchiveData
        '
        Me.NumericUpDownArchiveData.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BindingSourceArchiveAuditData, "SettingValue", True))
        resources.ApplyResources(Me.NumericUpDownArchiveData, "NumericUpDownArchiveData")
        Me.NumericUpDownArchiveData.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownArchiveData.Name = "NumericUpDownArchiveData"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceArchiveAuditData, "SettingName", True))
        Me.Label2.Name = "Label2"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceDeleteAchiveData, "SettingName", True))
        Me.Label5.Name = "Label5"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'NumericUpDownDeleteData
        '
        Me.NumericUpDownDeleteData.DataBindings.Add(New System.Windows.Forms.Binding("Value", Me.BindingSourceDeleteAchiveData, "SettingValue", True))
        resources.ApplyResources(Me.NumericUpDownDeleteData, "NumericUpDownDeleteData")
        Me.NumericUpDownDeleteData.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDownDeleteData.Name = "NumericUpDownDeleteData"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceArchiveAuditData, "AdditionalInfo", True))
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox2.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceDeleteAchiveData, "AdditionalInfo", True))
        resources.ApplyResources(Me.TextBox2, "TextBox2")
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        '
        'ButtonCancel
        '
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonSave
        '
        resources.ApplyResources(Me.ButtonSave, "ButtonSave")
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.UseVisualStyleBackColor = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TextBox3
        '
        Me.TextBox3.BackColor = System.Drawing.SystemColors.Control
        Me.TextBox3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox3.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceDatasource, "AdditionalInfo", True))
        resources.ApplyResources(Me.TextBox3, "TextBox3")
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        '
        'BindingSourceDatasource
        '
        Me.BindingSourceDatasource.DataSource = GetType(Global.SeldaRio.BatchXpert.DataBase.AuditSetting)
        '
        'ComboBoxDatasource
        '
        Me.ComboBoxDatasource.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.BindingSourceDatasource, "SettingValue", True))
        Me.ComboBoxDatasource.FormattingEnabled = True
        Me.ComboBoxDatasource.Items.AddRange(New Object() {resources.GetString("ComboBoxDatasource.Items"), resources.GetString("ComboBoxDatasource.Items1"), resources.GetString("ComboBoxDatasource.Items2")})
        resources.ApplyResources(Me.ComboBoxDatasource, "ComboBoxDatasource")
        Me.ComboBoxDatasource.Name = "ComboBoxDatasource"
        '
        'BackgroundWorkerSave
        '
        '
        'PictureBoxLoading
        '
        resources.ApplyResources(Me.PictureBoxLoading, "PictureBoxLoading")
        Me.PictureBoxLoading.Name = "PictureBoxLoading"
        Me.PictureBoxLoading.TabStop = False
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'AuditSettingsDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.PictureBoxLoading)
        Me.Controls.Add(Me.ComboBoxDatasource)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ButtonSave)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.NumericUpDownDeleteData)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.NumericUpDownArchiveData)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AuditSettingsDialog"
        CType(Me.BindingSourceArchiveAuditData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSourceDeleteAchiveData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownArchiveData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownDeleteData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BindingSourceDatasource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxLoading, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BindingSourceArchiveAuditData As System.Windows.Forms.BindingSource
    Friend WithEvents BindingSourceDeleteAchiveData As System.Windows.Forms.BindingSource
    Friend WithEvents NumericUpDownArchiveData As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownDeleteData As System.Windows.Forms.NumericUpDown
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonSave As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxDatasource As System.Windows.Forms.ComboBox
    Friend WithEvents BindingSourceDatasource As System.Windows.Forms.BindingSource
    Friend WithEvents BackgroundWorkerSave As System.ComponentModel.BackgroundWorker
    Friend WithEvents PictureBoxLoading As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
