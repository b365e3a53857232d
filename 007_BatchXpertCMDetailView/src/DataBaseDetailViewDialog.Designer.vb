<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataBaseDetailViewDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataBaseDetailViewDialog))
        Me.Main = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonRefresh = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonSave = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonLogin = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonLogout = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabelUserName = New System.Windows.Forms.ToolStripLabel()
        Me.ControlModuleViewvb1 = New ControlModuleView()
        Me.LocalizedTextUnsavedChanges = New SeldaRio.Localization.LocalizedText()
        Me.Main.SuspendLayout()
        Me.SuspendLayout()
        '
        'Main
        '
        Me.Main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonRefresh, Me.ToolStripButtonSave, Me.ToolStripSeparator1, Me.ToolStripButtonLogin, Me.ToolStripButtonLogout, Me.ToolStripLabelUserName})
        resources.ApplyResources(Me.Main, "Main")
        Me.Main.Name = "Main"
        '
        'ToolStripButtonRefresh
        '
        Me.ToolStripButtonRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtonRefresh, "ToolStripButtonRefresh")
        Me.ToolStripButtonRefresh.Name = "ToolStripButtonRefresh"
        '
        'ToolStripButtonSave
        '
        Me.ToolStripButtonSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtonSave, "ToolStripButtonSave")
        Me.ToolStripButtonSave.Name = "ToolStripButtonSave"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'ToolStripButtonLogin
        '
        Me.ToolStripButtonLogin.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtonLogin, "ToolStripButtonLogin")
        Me.ToolStripButtonLogin.Name = "ToolStripButtonLogin"
        '
        'ToolStripButtonLogout
        '
        Me.ToolStripButtonLogout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButtonLogout, "ToolStripButtonLogout")
        Me.ToolStripButtonLogout.Name = "ToolStripButtonLogout"
        '
        'ToolStripLabelUserName
        '
        Me.ToolStripLabelUserName.Name = "ToolStripLabelUserName"
        resources.ApplyResources(Me.ToolStripLabelUserName, "ToolStripLabelUserName")
        '
        'ControlModuleViewvb1
        '
        Me.ControlModuleViewvb1.DataRow = Nothing
        resources.ApplyResources(Me.ControlModuleViewvb1, "ControlModuleViewvb1")
        Me.ControlModuleViewvb1.Name = "ControlModuleViewvb1"
        '
        'LocalizedTextUnsavedChanges
        '
        resources.ApplyResources(Me.LocalizedTextUnsavedChanges, "LocalizedTextUnsavedChanges")
        '
        'DataBaseDetailViewDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ControlModuleViewvb1)
        Me.Controls.Add(Me.Main)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DataBaseDetailViewDialog"
        Me.TopMost = True
        Me.Main.ResumeLayout(False)
        Me.Main.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ControlModuleViewvb1 As ControlModuleView
    Friend WithEvents Main As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonLogin As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonLogout As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabelUserName As System.Windows.Forms.ToolStripLabel
    Friend WithEvents LocalizedTextUnsavedChanges As SeldaRio.Localization.LocalizedText

End Class
