<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ControlModuleView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ControlModuleView))
        Me.label3 = New System.Windows.Forms.Label()
        Me.Symbol_textBox = New System.Windows.Forms.TextBox()
        Me.comment_textBox = New System.Windows.Forms.TextBox()
        Me.label2 = New System.Windows.Forms.Label()
        Me.label = New System.Windows.Forms.Label()
        Me.nOTextBox = New System.Windows.Forms.TextBox()
        Me.LabelText0 = New System.Windows.Forms.Label()
        Me.tEXT_0TextBox = New System.Windows.Forms.TextBox()
        Me.LabelText1 = New System.Windows.Forms.Label()
        Me.tEXT_1TextBox = New System.Windows.Forms.TextBox()
        Me.LabelText2 = New System.Windows.Forms.Label()
        Me.tEXT_2TextBox = New System.Windows.Forms.TextBox()
        Me.label6 = New System.Windows.Forms.Label()
        Me.IOStationName_textBox = New System.Windows.Forms.TextBox()
        Me.label5 = New System.Windows.Forms.Label()
        Me.IOStationAdress_textBox = New System.Windows.Forms.TextBox()
        Me.label4 = New System.Windows.Forms.Label()
        Me.IO_textBox = New System.Windows.Forms.TextBox()
        Me.comboBoxEngineeringUnit = New System.Windows.Forms.ComboBox()
        Me.label7 = New System.Windows.Forms.Label()
        Me.label1 = New System.Windows.Forms.Label()
        Me.IO_FB2_textBox = New System.Windows.Forms.TextBox()
        Me.IO_FB1_textBox = New System.Windows.Forms.TextBox()
        Me.numericUpDownSwitchCount = New System.Windows.Forms.NumericUpDown()
        Me.label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBoxPLCNo = New System.Windows.Forms.TextBox()
        Me.TextBoxFormat = New System.Windows.Forms.TextBox()
        Me.NumericUpDownRuntime = New System.Windows.Forms.NumericUpDown()
        CType(Me.numericUpDownSwitchCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownRuntime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'label3
        '
        resources.ApplyResources(Me.label3, "label3")
        Me.label3.Name = "label3"
        '
        'Symbol_textBox
        '
        resources.ApplyResources(Me.Symbol_textBox, "Symbol_textBox")
        Me.Symbol_textBox.Name = "Symbol_textBox"
        '
        'comment_textBox
        '
        resources.ApplyResources(Me.comment_textBox, "comment_textBox")
        Me.comment_textBox.Name = "comment_textBox"
        '
        'label2
        '
        resources.ApplyResources(Me.label2, "label2")
        Me.label2.Name = "label2"
        '
        'label
        '
        resources.ApplyResources(Me.label, "label")
        Me.label.Name = "label"
        '
        'nOTextBox
        '
        resources.ApplyResources(Me.nOTextBox, "nOTextBox")
        Me.nOTextBox.Name = "nOTextBox"
        '
        'LabelText0
        '
        resources.ApplyResources(Me.LabelText0, "LabelText0")
        Me.LabelText0.Name = "LabelText0"
        '
        'tEXT_0TextBox
        '
        resources.ApplyResources(Me.tEXT_0TextBox, "tEXT_0TextBox")
        Me.tEXT_0TextBox.Name = "tEXT_0TextBox"
        '
        'LabelText1
        '
        resources.ApplyResources(Me.LabelText1, "LabelText1")
        Me.LabelText1.Name = "LabelText1"
        '
        'tEXT_1TextBox
        '
        resources.ApplyResources(Me.tEXT_1TextBox, "tEXT_1TextBox")
        Me.tEXT_1TextBox.Name = "tEXT_1TextBox"
        '
        'LabelText2
        '
        resources.ApplyResources(Me.LabelText2, "LabelText2")
        Me.LabelText2.Name = "LabelText2"
        '
        'tEXT_2TextBox
        '
        resources.ApplyResources(Me.tEXT_2TextBox, "tEXT_2TextBox")
        Me.tEXT_2TextBox.Name = "tEXT_2TextBox"
        '
        'label6
        '
        resources.ApplyResources(Me.label6, "label6")
        Me.label6.Name = "label6"
        '
        'IOStationName_textBox
        '
        resources.ApplyResources(Me.IOStationName_textBox, "IOStationName_textBox")
        Me.IOStationName_textBox.Name = "IOStationName_textBox"
        '
        'label5
        '
        resources.ApplyResources(Me.label5, "label5")
        Me.label5.Name = "label5"
        '
        'IOStationAdress_textBox
        '
        resources.ApplyResources(Me.IOStationAdress_textBox, "IOStationAdress_textBox")
        Me.IOStationAdress_textBox.Name = "IOStationAdress_textBox"
        '
        'label4
        '
        resources.ApplyResources(Me.label4, "label4")
        Me.label4.Name = "label4"
        '
        'IO_textBox
        '
        resources.ApplyResources(Me.IO_textBox, "IO_textBox")
        Me.IO_textBox.Name = "IO_textBox"
        '
        'comboBoxEngineeringUnit
        '
        Me.comboBoxEngineeringUnit.DisplayMember = "TEXT_0"
        Me.comboBoxEngineeringUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboBoxEngineeringUnit.FormattingEnabled = True
        resources.ApplyResources(Me.comboBoxEngineeringUnit, "comboBoxEngineeringUnit")
        Me.comboBoxEngineeringUnit.Name = "comboBoxEngineeringUnit"
        Me.comboBoxEngineeringUnit.ValueMember = "TEXT_0"
        '
        'label7
        '
        resources.ApplyResources(Me.label7, "label7")
        Me.label7.Name = "label7"
        '
        'label1
        '
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.Name = "label1"
        '
        'IO_FB2_textBox
        '
        resources.ApplyResources(Me.IO_FB2_textBox, "IO_FB2_textBox")
        Me.IO_FB2_textBox.Name = "IO_FB2_textBox"
        '
        'IO_FB1_textBox
        '
        resources.ApplyResources(Me.IO_FB1_textBox, "IO_FB1_textBox")
        Me.IO_FB1_textBox.Name = "IO_FB1_textBox"
        '
        'numericUpDownSwitchCount
        '
        resources.ApplyResources(Me.numericUpDownSwitchCount, "numericUpDownSwitchCount")
        Me.numericUpDownSwitchCount.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.numericUpDownSwitchCount.Name = "numericUpDownSwitchCount"
        '
        'label8
        '
        resources.ApplyResources(Me.label8, "label8")
        Me.label8.Name = "label8"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'TextBoxPLCNo
        '
        resources.ApplyResources(Me.TextBoxPLCNo, "TextBoxPLCNo")
        Me.TextBoxPLCNo.Name = "TextBoxPLCNo"
        '
        'TextBoxFormat
        '
        resources.ApplyResources(Me.TextBoxFormat, "TextBoxFormat")
        Me.TextBoxFormat.Name = "TextBoxFormat"
        '
        'NumericUpDownRuntime
        '
        resources.ApplyResources(Me.NumericUpDownRuntime, "NumericUpDownRuntime")
        Me.NumericUpDownRuntime.Maximum = New Decimal(New Integer() {1000000, 0, 0, 0})
        Me.NumericUpDownRuntime.Name = "NumericUpDownRuntime"
        '
        'ControlModuleView
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.NumericUpDownRuntime)
        Me.Controls.Add(Me.TextBoxFormat)
        Me.Controls.Add(Me.TextBoxPLCNo)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.IO_FB2_textBox)
        Me.Controls.Add(Me.IO_FB1_textBox)
        Me.Controls.Add(Me.numericUpDownSwitchCount)
        Me.Controls.Add(Me.label8)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.comboBoxEngineeringUnit)
        Me.Controls.Add(Me.label7)
        Me.Controls.Add(Me.label6)
        Me.Controls.Add(Me.IOStationName_textBox)
        Me.Controls.Add(Me.label5)
        Me.Controls.Add(Me.IOStationAdress_textBox)
        Me.Controls.Add(Me.label4)
        Me.Controls.Add(Me.IO_textBox)
        Me.Controls.Add(Me.label3)
        Me.Controls.Add(Me.Symbol_textBox)
        Me.Controls.Add(Me.comment_textBox)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label)
        Me.Controls.Add(Me.nOTextBox)
        Me.Controls.Add(Me.LabelText0)
        Me.Controls.Add(Me.tEXT_0TextBox)
        Me.Controls.Add(Me.LabelText1)
        Me.Controls.Add(Me.tEXT_1TextBox)
        Me.Controls.Add(Me.LabelText2)
        Me.Controls.Add(Me.tEXT_2TextBox)
        Me.Name = "ControlModuleView"
        CType(Me.numericUpDownSwitchCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownRuntime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents label3 As System.Windows.Forms.Label
    Private WithEvents Symbol_textBox As System.Windows.Forms.TextBox
    Private WithEvents comment_textBox As System.Windows.Forms.TextBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label As System.Windows.Forms.Label
    Private WithEvents nOTextBox As System.Windows.Forms.TextBox
    Private WithEvents LabelText0 As System.Windows.Forms.Label
    Private WithEvents tEXT_0TextBox As System.Windows.Forms.TextBox
    Private WithEvents LabelText1 As System.Windows.Forms.Label
    Private WithEvents tEXT_1TextBox As System.Windows.Forms.TextBox
    Private WithEvents LabelText2 As System.Windows.Forms.Label
    Private WithEvents tEXT_2TextBox As System.Windows.Forms.TextBox
    Private WithEvents label6 As System.Windows.Forms.Label
    Private WithEvents IOStationName_textBox As System.Windows.Forms.TextBox
    Private WithEvents label5 As System.Windows.Forms.Label
    Private WithEvents IOStationAdress_textBox As System.Windows.Forms.TextBox
    Private WithEvents label4 As System.Windows.Forms.Label
    Private WithEvents IO_textBox As System.Windows.Forms.TextBox
    Private WithEvents comboBoxEngineeringUnit As System.Windows.Forms.ComboBox
    Private WithEvents label7 As System.Windows.Forms.Label
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents IO_FB2_textBox As System.Windows.Forms.TextBox
    Private WithEvents IO_FB1_textBox As System.Windows.Forms.TextBox
    Private WithEvents numericUpDownSwitchCount As System.Windows.Forms.NumericUpDown
    Private WithEvents label8 As System.Windows.Forms.Label
    Private WithEvents Label9 As System.Windows.Forms.Label
    Private WithEvents TextBoxPLCNo As System.Windows.Forms.TextBox
    Private WithEvents TextBoxFormat As System.Windows.Forms.TextBox
    Private WithEvents NumericUpDownRuntime As System.Windows.Forms.NumericUpDown

End Class
