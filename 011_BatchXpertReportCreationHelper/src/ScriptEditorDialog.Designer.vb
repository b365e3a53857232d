<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ScriptEditorDialog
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
        Me.ReportingScriptEditor1 = New BatchXpert_Report_Creation_Helper.ReportingScriptEditor()
        Me.SuspendLayout()
        '
        'ReportingScriptEditor1
        '
        Me.ReportingScriptEditor1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReportingScriptEditor1.Location = New System.Drawing.Point(0, 0)
        Me.ReportingScriptEditor1.Name = "ReportingScriptEditor1"
        Me.ReportingScriptEditor1.Size = New System.Drawing.Size(800, 450)
        Me.ReportingScriptEditor1.TabIndex = 0
        '
        'ScriptEditorDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.ReportingScriptEditor1)
        Me.Name = "ScriptEditorDialog"
        Me.Text = "ScriptEditorDialog"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ReportingScriptEditor1 As BatchXpert_Report_Creation_Helper.ReportingScriptEditor
End Class
