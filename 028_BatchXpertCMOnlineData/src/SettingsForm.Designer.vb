<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SettingsForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SettingsForm))
        Me.buttonDefault = New System.Windows.Forms.Button()
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.buttonDVFont = New System.Windows.Forms.Button()
        Me.numericUpDownDVFontSize = New System.Windows.Forms.NumericUpDown()
        Me.groupBox1 = New System.Windows.Forms.GroupBox()
        Me.comboBoxTVIconSize = New System.Windows.Forms.ComboBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.buttonSelectTVFont = New System.Windows.Forms.Button()
        Me.numericUpDownTVFontSize = New System.Windows.Forms.NumericUpDown()
        Me.buttonOK = New System.Windows.Forms.Button()
        Me.fontDialog = New System.Windows.Forms.FontDialog()
        Me.groupBox2.SuspendLayout()
        CType(Me.numericUpDownDVFontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupBox1.SuspendLayout()
        CType(Me.numericUpDownTVFontSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'buttonDefault
        '
        resources.ApplyResources(Me.buttonDefault, "buttonDefault")
        Me.buttonDefault.Name = "buttonDefault"
        Me.buttonDefault.UseVisualStyleBackColor = True
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.label4)
        Me.groupBox2.Controls.Add(Me.buttonDVFont)
        Me.groupBox2.Controls.Add(Me.numericUpDownDVFontSize)
        resources.ApplyResources(Me.groupBox2, "groupBox2")
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.TabStop = False
        '
        'label4
        '
        resources.ApplyResources(Me.label4, "label4")
        Me.label4.Name = "label4"
        '
        'buttonDVFont
        '
        resources.ApplyResources(Me.buttonDVFont, "buttonDVFont")
        Me.buttonDVFont.Name = "buttonDVFont"
        Me.buttonDVFont.UseVisualStyleBackColor = True
        '
        'numericUpDownDVFontSize
        '
        resources.ApplyResources(Me.numericUpDownDVFontSize, "numericUpDownDVFontSize")
        Me.numericUpDownDVFontSize.Name = "numericUpDownDVFontSize"
        '
        'groupBox1
        '
        Me.groupBox1.Controls.Add(Me.comboBoxTVIconSize)
        Me.groupBox1.Controls.Add(Me.label2)
        Me.groupBox1.Controls.Add(Me.label1)
        Me.groupBox1.Controls.Add(Me.buttonSelectTVFont)
        Me.groupBox1.Controls.Add(Me.numericUpDownTVFontSize)
        resources.ApplyResources(Me.groupBox1, "groupBox1")
        Me.groupBox1.Name = "groupBox1"
        Me.groupBox1.TabStop = False
        '
        'comboBoxTVIconSize
        '
        Me.comboBoxTVIconSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxTVIconSize.FormattingEnabled = True
        Me.comboBoxTVIconSize.Items.AddRange(New Object() {resources.GetString("comboBoxTVIconSize.Items"), resources.GetString("comboBoxTVIconSize.Items1")})
        resources.ApplyResources(Me.comboBoxTVIconSize, "comboBoxTVIconSize")
        Me.comboBoxTVIconSize.Name = "comboBoxTVIconSize"
        '
        'label2
        '
        resources.ApplyResources(Me.label2, "label2")
        Me.label2.Name = "label2"
        '
        'label1
        '
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.Name = "label1"
        '
        'buttonSelectTVFont
        '
        resources.ApplyResources(Me.buttonSelectTVFont, "buttonSelectTVFont")
        Me.buttonSelectTVFont.Name = "buttonSelectTVFont"
        Me.buttonSelectTVFont.UseVisualStyleBackColor = True
        '
        'numericUpDownTVFontSize
        '
        resources.ApplyResources(Me.numericUpDownTVFontSize, "numericUpDownTVFontSize")
        Me.numericUpDownTVFontSize.Name = "numericUpDownTVFontSize"
        '
        'buttonOK
        '
        resources.ApplyResources(Me.buttonOK, "buttonOK")
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.UseVisualStyleBackColor = True
        '
        'SettingsForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.buttonDefault)
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.groupBox1)
        Me.Controls.Add(Me.buttonOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "SettingsForm"
        Me.groupBox2.ResumeLayout(False)
        Me.groupBox2.PerformLayout()
        CType(Me.numericUpDownDVFontSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupBox1.ResumeLayout(False)
        Me.groupBox1.PerformLayout()
        CType(Me.numericUpDownTVFontSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents buttonDefault As Button
    Private WithEvents groupBox2 As GroupBox
    Private WithEvents label4 As Label
    Private WithEvents buttonDVFont As Button
    Private WithEvents numericUpDownDVFontSize As NumericUpDown
    Private WithEvents groupBox1 As GroupBox
    Private WithEvents comboBoxTVIconSize As ComboBox
    Private WithEvents label2 As Label
    Private WithEvents label1 As Label
    Private WithEvents buttonSelectTVFont As Button
    Private WithEvents numericUpDownTVFontSize As NumericUpDown
    Private WithEvents buttonOK As Button
    Private WithEvents fontDialog As FontDialog
End Class
