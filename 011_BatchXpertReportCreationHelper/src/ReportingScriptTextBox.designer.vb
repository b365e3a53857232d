<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportingScriptTextBox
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportingScriptTextBox))
        Me.FastColoredTextBox = New FastColoredTextBoxNS.FastColoredTextBox()
        Me.ImageListAutoComplete = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.FastColoredTextBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FastColoredTextBox
        '
        Me.FastColoredTextBox.AllowMacroRecording = False
        Me.FastColoredTextBox.AutoCompleteBracketsList = New Char() {Global.Microsoft.VisualBasic.ChrW(40), Global.Microsoft.VisualBasic.ChrW(41), Global.Microsoft.VisualBasic.ChrW(123), Global.Microsoft.VisualBasic.ChrW(125), Global.Microsoft.VisualBasic.ChrW(91), Global.Microsoft.VisualBasic.ChrW(93), Global.Microsoft.VisualBasic.ChrW(34), Global.Microsoft.VisualBasic.ChrW(34), Global.Microsoft.VisualBasic.ChrW(39), Global.Microsoft.VisualBasic.ChrW(39)}
        Me.FastColoredTextBox.AutoIndent = False
        Me.FastColoredTextBox.AutoIndentChars = False
        Me.FastColoredTextBox.AutoIndentExistingLines = False
        Me.FastColoredTextBox.AutoScrollMinSize = New System.Drawing.Size(27, 14)
        Me.FastColoredTextBox.BackBrush = Nothing
        Me.FastColoredTextBox.CharHeight = 14
        Me.FastColoredTextBox.CharWidth = 8
        Me.FastColoredTextBox.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FastColoredTextBox.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.FastColoredTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FastColoredTextBox.Font = New System.Drawing.Font("Courier New", 9.75!)
        Me.FastColoredTextBox.IsReplaceMode = False
        Me.FastColoredTextBox.LeftBracket = Global.Microsoft.VisualBasic.ChrW(40)
        Me.FastColoredTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FastColoredTextBox.Name = "FastColoredTextBox"
        Me.FastColoredTextBox.Paddings = New System.Windows.Forms.Padding(0)
        Me.FastColoredTextBox.RightBracket = Global.Microsoft.VisualBasic.ChrW(41)
        Me.FastColoredTextBox.SelectionColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.FastColoredTextBox.ServiceColors = CType(resources.GetObject("FastColoredTextBox.ServiceColors"), FastColoredTextBoxNS.ServiceColors)
        Me.FastColoredTextBox.Size = New System.Drawing.Size(372, 309)
        Me.FastColoredTextBox.TabIndex = 0
        Me.FastColoredTextBox.Zoom = 100
        '
        'ImageListAutoComplete
        '
        Me.ImageListAutoComplete.ImageStream = CType(resources.GetObject("ImageListAutoComplete.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListAutoComplete.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListAutoComplete.Images.SetKeyName(0, "_function_1249861.png")
        Me.ImageListAutoComplete.Images.SetKeyName(1, "descarga.png")
        '
        'ReportingScriptTextBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FastColoredTextBox)
        Me.Name = "ReportingScriptTextBox"
        Me.Size = New System.Drawing.Size(372, 309)
        CType(Me.FastColoredTextBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FastColoredTextBox As FastColoredTextBoxNS.FastColoredTextBox
    Friend WithEvents ImageListAutoComplete As System.Windows.Forms.ImageList

End Class
