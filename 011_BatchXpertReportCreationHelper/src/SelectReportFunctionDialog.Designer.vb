<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectReportFunctionDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SelectReportFunctionDialog))
        Me.ReportMethodEditor1 = New BatchXpert_Report_Creation_Helper.ReportMethodsEditor()
        Me.CultureSelectionButton1 = New SeldaRio.Forms.CultureSelectionButton()
        Me.SuspendLayout()
        '
        'ReportMethodEditor1
        '
        resources.ApplyResources(Me.ReportMethodEditor1, "ReportMethodEditor1")
        Me.ReportMethodEditor1.Name = "ReportMethodEditor1"
        '
        'CultureSelectionButton1
        '
        resources.ApplyResources(Me.CultureSelectionButton1, "CultureSelectionButton1")
        Me.CultureSelectionButton1.MenuAlignment = System.Windows.Forms.ToolStripDropDownDirection.AboveLeft
        Me.CultureSelectionButton1.Name = "CultureSelectionButton1"
        '
        'SelectReportFunctionDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CultureSelectionButton1)
        Me.Controls.Add(Me.ReportMethodEditor1)
        Me.Name = "SelectReportFunctionDialog"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ReportMethodEditor1 As BatchXpert_Report_Creation_Helper.ReportMethodsEditor
    Friend WithEvents CultureSelectionButton1 As SeldaRio.Forms.CultureSelectionButton
End Class
