<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportParameterEditor
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.components = New System.ComponentModel.Container()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.LabelParameterValue = New System.Windows.Forms.Label()
        Me.TextBoxParameterValue = New System.Windows.Forms.TextBox()
        Me.ComboBoxParameterValue = New System.Windows.Forms.ComboBox()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.LabelParameterValue)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TextBoxParameterValue)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ComboBoxParameterValue)
        Me.SplitContainer1.Size = New System.Drawing.Size(494, 21)
        Me.SplitContainer1.SplitterDistance = 164
        Me.SplitContainer1.TabIndex = 0
        '
        'LabelParameterValue
        '
        Me.LabelParameterValue.AutoSize = True
        Me.LabelParameterValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelParameterValue.Location = New System.Drawing.Point(0, 0)
        Me.LabelParameterValue.Name = "LabelParameterValue"
        Me.LabelParameterValue.Size = New System.Drawing.Size(39, 13)
        Me.LabelParameterValue.TabIndex = 4
        Me.LabelParameterValue.Text = "Label1"
        Me.LabelParameterValue.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TextBoxParameterValue
        '
        Me.TextBoxParameterValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxParameterValue.Location = New System.Drawing.Point(0, 0)
        Me.TextBoxParameterValue.Name = "TextBoxParameterValue"
        Me.TextBoxParameterValue.Size = New System.Drawing.Size(326, 20)
        Me.TextBoxParameterValue.TabIndex = 7
        '
        'ComboBoxParameterValue
        '
        Me.ComboBoxParameterValue.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComboBoxParameterValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxParameterValue.FormattingEnabled = True
        Me.ComboBoxParameterValue.Location = New System.Drawing.Point(0, 0)
        Me.ComboBoxParameterValue.Name = "ComboBoxParameterValue"
        Me.ComboBoxParameterValue.Size = New System.Drawing.Size(326, 21)
        Me.ComboBoxParameterValue.TabIndex = 6
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'ReportParameterEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Name = "ReportParameterEditor"
        Me.Size = New System.Drawing.Size(494, 21)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents LabelParameterValue As System.Windows.Forms.Label
    Friend WithEvents TextBoxParameterValue As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxParameterValue As System.Windows.Forms.ComboBox
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider

End Class
