<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GerneralSettingsEditor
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
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ComboBoxLang2 = New BatchXpert_Management_Console.GaldaTiaLanguageIdComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ComboBoxLang1 = New BatchXpert_Management_Console.GaldaTiaLanguageIdComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.ComboBoxLang0 = New BatchXpert_Management_Console.GaldaTiaLanguageIdComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ComboBoxStartupLang = New BatchXpert_Management_Console.GaldaTiaLanguageIdComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ComboBoxLang2)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.ComboBoxLang1)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.ComboBoxLang0)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.ComboBoxStartupLang)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(472, 148)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Default Language"
        '
        'ComboBoxLang2
        '
        Me.ComboBoxLang2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLang2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ComboBoxLang2.FormattingEnabled = True
        Me.ComboBoxLang2.Location = New System.Drawing.Point(174, 115)
        Me.ComboBoxLang2.Name = "ComboBoxLang2"
        Me.ComboBoxLang2.SelectedCultureInfo = New System.Globalization.CultureInfo("en")
        Me.ComboBoxLang2.SelectedGaldaTiaLanguageID = SeldaRio.BatchXpert.Environment.GaldaTiaCultureConverter.GaldaTiaLanguageId.German
        Me.ComboBoxLang2.Size = New System.Drawing.Size(160, 21)
        Me.ComboBoxLang2.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label7.Location = New System.Drawing.Point(6, 118)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Language 2"
        '
        'ComboBoxLang1
        '
        Me.ComboBoxLang1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLang1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ComboBoxLang1.FormattingEnabled = True
        Me.ComboBoxLang1.Location = New System.Drawing.Point(174, 88)
        Me.ComboBoxLang1.Name = "ComboBoxLang1"
        Me.ComboBoxLang1.SelectedCultureInfo = New System.Globalization.CultureInfo("en")
        Me.ComboBoxLang1.SelectedGaldaTiaLanguageID = SeldaRio.BatchXpert.Environment.GaldaTiaCultureConverter.GaldaTiaLanguageId.German
        Me.ComboBoxLang1.Size = New System.Drawing.Size(160, 21)
        Me.ComboBoxLang1.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label6.Location = New System.Drawing.Point(6, 91)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Language 1"
        '
        'ComboBoxLang0
        '
        Me.ComboBoxLang0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxLang0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ComboBoxLang0.FormattingEnabled = True
        Me.ComboBoxLang0.Location = New System.Drawing.Point(174, 61)
        Me.ComboBoxLang0.Name = "ComboBoxLang0"
        Me.ComboBoxLang0.SelectedCultureInfo = New System.Globalization.CultureInfo("en")
        Me.ComboBoxLang0.SelectedGaldaTiaLanguageID = SeldaRio.BatchXpert.Environment.GaldaTiaCultureConverter.GaldaTiaLanguageId.German
        Me.ComboBoxLang0.Size = New System.Drawing.Size(160, 21)
        Me.ComboBoxLang0.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label5.Location = New System.Drawing.Point(6, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 13)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "Language 0"
        '
        'ComboBoxStartupLang
        '
        Me.ComboBoxStartupLang.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxStartupLang.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.ComboBoxStartupLang.FormattingEnabled = True
        Me.ComboBoxStartupLang.Location = New System.Drawing.Point(174, 24)
        Me.ComboBoxStartupLang.Name = "ComboBoxStartupLang"
        Me.ComboBoxStartupLang.SelectedCultureInfo = New System.Globalization.CultureInfo("en")
        Me.ComboBoxStartupLang.SelectedGaldaTiaLanguageID = SeldaRio.BatchXpert.Environment.GaldaTiaCultureConverter.GaldaTiaLanguageId.German
        Me.ComboBoxStartupLang.Size = New System.Drawing.Size(160, 21)
        Me.ComboBoxStartupLang.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label4.Location = New System.Drawing.Point(6, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(92, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Startup Language"
        '
        'GerneralSettingsEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox3)
        Me.Name = "GerneralSettingsEditor"
        Me.Size = New System.Drawing.Size(472, 352)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBoxLang2 As BatchXpert_Management_Console.GaldaTiaLanguageIdComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLang1 As BatchXpert_Management_Console.GaldaTiaLanguageIdComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLang0 As BatchXpert_Management_Console.GaldaTiaLanguageIdComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxStartupLang As BatchXpert_Management_Console.GaldaTiaLanguageIdComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label

End Class
