<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReportingScriptEditor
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportingScriptEditor))
        Me.ReportingScriptTextBox = New BatchXpert_Report_Creation_Helper.ReportingScriptTextBox()
        Me.ToolStripMain = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonPlus = New System.Windows.Forms.ToolStripSplitButton()
        Me.AdditionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SubtractionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MultiplicationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DivitionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.PowerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RootToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        Me.IfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ANDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ORToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExlusiveOrToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSplitButtonFunctions = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonBatchXpert = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonCheck = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReportingScriptTextBox
        '
        Me.ReportingScriptTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReportingScriptTextBox.Location = New System.Drawing.Point(0, 25)
        Me.ReportingScriptTextBox.Name = "ReportingScriptTextBox"
        Me.ReportingScriptTextBox.ReportFunctionContext = ReportingFunctionDescriptionProvider.BxReportFunctionFilter.BatchSummary
        Me.ReportingScriptTextBox.Size = New System.Drawing.Size(435, 329)
        Me.ReportingScriptTextBox.TabIndex = 0
        '
        'ToolStripMain
        '
        Me.ToolStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonPlus, Me.ToolStripSplitButton1, Me.ToolStripSplitButtonFunctions, Me.ToolStripSeparator1, Me.ToolStripButtonBatchXpert, Me.ToolStripSeparator5, Me.ToolStripButtonCheck})
        Me.ToolStripMain.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripMain.Name = "ToolStripMain"
        Me.ToolStripMain.Size = New System.Drawing.Size(435, 25)
        Me.ToolStripMain.TabIndex = 1
        Me.ToolStripMain.Text = "ToolStrip1"
        '
        'ToolStripButtonPlus
        '
        Me.ToolStripButtonPlus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonPlus.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AdditionToolStripMenuItem, Me.SubtractionToolStripMenuItem, Me.MultiplicationToolStripMenuItem, Me.DivitionToolStripMenuItem, Me.ToolStripSeparator4, Me.PowerToolStripMenuItem, Me.RootToolStripMenuItem})
        Me.ToolStripButtonPlus.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPlus.Name = "ToolStripButtonPlus"
        Me.ToolStripButtonPlus.Size = New System.Drawing.Size(51, 22)
        Me.ToolStripButtonPlus.Text = "Math"
        '
        'AdditionToolStripMenuItem
        '
        Me.AdditionToolStripMenuItem.Name = "AdditionToolStripMenuItem"
        Me.AdditionToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.AdditionToolStripMenuItem.Text = "Addition"
        '
        'SubtractionToolStripMenuItem
        '
        Me.SubtractionToolStripMenuItem.Name = "SubtractionToolStripMenuItem"
        Me.SubtractionToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.SubtractionToolStripMenuItem.Text = "Subtraction"
        '
        'MultiplicationToolStripMenuItem
        '
        Me.MultiplicationToolStripMenuItem.Name = "MultiplicationToolStripMenuItem"
        Me.MultiplicationToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.MultiplicationToolStripMenuItem.Text = "Multiplication"
        '
        'DivitionToolStripMenuItem
        '
        Me.DivitionToolStripMenuItem.Name = "DivitionToolStripMenuItem"
        Me.DivitionToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.DivitionToolStripMenuItem.Text = "Divition"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(145, 6)
        '
        'PowerToolStripMenuItem
        '
        Me.PowerToolStripMenuItem.Name = "PowerToolStripMenuItem"
        Me.PowerToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.PowerToolStripMenuItem.Text = "Power"
        '
        'RootToolStripMenuItem
        '
        Me.RootToolStripMenuItem.Name = "RootToolStripMenuItem"
        Me.RootToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.RootToolStripMenuItem.Text = "Root"
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IfToolStripMenuItem, Me.ToolStripSeparator3, Me.ANDToolStripMenuItem, Me.ORToolStripMenuItem, Me.ExlusiveOrToolStripMenuItem, Me.ToolStripSeparator2, Me.ToolStripMenuItem2, Me.ToolStripMenuItem3, Me.ToolStripMenuItem4, Me.ToolStripMenuItem6, Me.ToolStripMenuItem5})
        Me.ToolStripSplitButton1.Image = CType(resources.GetObject("ToolStripSplitButton1.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.Size = New System.Drawing.Size(52, 22)
        Me.ToolStripSplitButton1.Text = "Logic"
        '
        'IfToolStripMenuItem
        '
        Me.IfToolStripMenuItem.Name = "IfToolStripMenuItem"
        Me.IfToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.IfToolStripMenuItem.Text = "IF"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(129, 6)
        '
        'ANDToolStripMenuItem
        '
        Me.ANDToolStripMenuItem.Name = "ANDToolStripMenuItem"
        Me.ANDToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.ANDToolStripMenuItem.Text = "AND"
        '
        'ORToolStripMenuItem
        '
        Me.ORToolStripMenuItem.Name = "ORToolStripMenuItem"
        Me.ORToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.ORToolStripMenuItem.Text = "OR"
        '
        'ExlusiveOrToolStripMenuItem
        '
        Me.ExlusiveOrToolStripMenuItem.Name = "ExlusiveOrToolStripMenuItem"
        Me.ExlusiveOrToolStripMenuItem.Size = New System.Drawing.Size(132, 22)
        Me.ExlusiveOrToolStripMenuItem.Text = "Exlusive Or"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(129, 6)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem2.Text = ">"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem3.Text = "="
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem4.Text = "<"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem6.Text = "<="
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(132, 22)
        Me.ToolStripMenuItem5.Text = ">="
        '
        'ToolStripSplitButtonFunctions
        '
        Me.ToolStripSplitButtonFunctions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButtonFunctions.Image = CType(resources.GetObject("ToolStripSplitButtonFunctions.Image"), System.Drawing.Image)
        Me.ToolStripSplitButtonFunctions.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButtonFunctions.Name = "ToolStripSplitButtonFunctions"
        Me.ToolStripSplitButtonFunctions.Size = New System.Drawing.Size(75, 22)
        Me.ToolStripSplitButtonFunctions.Text = "Functions"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonBatchXpert
        '
        Me.ToolStripButtonBatchXpert.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButtonBatchXpert.Image = CType(resources.GetObject("ToolStripButtonBatchXpert.Image"), System.Drawing.Image)
        Me.ToolStripButtonBatchXpert.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonBatchXpert.Name = "ToolStripButtonBatchXpert"
        Me.ToolStripButtonBatchXpert.Size = New System.Drawing.Size(81, 22)
        Me.ToolStripButtonBatchXpert.Text = "BatchXpert"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonCheck
        '
        Me.ToolStripButtonCheck.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonCheck.Image = CType(resources.GetObject("ToolStripButtonCheck.Image"), System.Drawing.Image)
        Me.ToolStripButtonCheck.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCheck.Name = "ToolStripButtonCheck"
        Me.ToolStripButtonCheck.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonCheck.Text = "Check Syntax"
        '
        'ReportingScriptEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ReportingScriptTextBox)
        Me.Controls.Add(Me.ToolStripMain)
        Me.Name = "ReportingScriptEditor"
        Me.Size = New System.Drawing.Size(435, 354)
        Me.ToolStripMain.ResumeLayout(False)
        Me.ToolStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ReportingScriptTextBox As BatchXpert_Report_Creation_Helper.ReportingScriptTextBox
    Friend WithEvents ToolStripMain As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonPlus As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripSplitButton1 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripSplitButtonFunctions As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents AdditionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubtractionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MultiplicationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DivitionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PowerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RootToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ANDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ORToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExlusiveOrToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonCheck As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonBatchXpert As System.Windows.Forms.ToolStripSplitButton

End Class
