<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ModulesViewDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ModulesViewDialog))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.DpModulesListView1 = New Fieldbus_Diagnostic.DPModulesListView()
        Me.DpModulesView1 = New Fieldbus_Diagnostic.DPModulesView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LabelStationTitle = New System.Windows.Forms.Label()
        Me.GroupBoxCMs = New System.Windows.Forms.GroupBox()
        Me.ListViewCM = New System.Windows.Forms.ListView()
        Me.ColumnHeaderIO = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderTag = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeaderText0 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBoxCMs.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DpModulesListView1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DpModulesView1)
        '
        'DpModulesListView1
        '
        resources.ApplyResources(Me.DpModulesListView1, "DpModulesListView1")
        Me.DpModulesListView1.Name = "DpModulesListView1"
        '
        'DpModulesView1
        '
        resources.ApplyResources(Me.DpModulesView1, "DpModulesView1")
        Me.DpModulesView1.Name = "DpModulesView1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LabelStationTitle)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'LabelStationTitle
        '
        resources.ApplyResources(Me.LabelStationTitle, "LabelStationTitle")
        Me.LabelStationTitle.Name = "LabelStationTitle"
        '
        'GroupBoxCMs
        '
        Me.GroupBoxCMs.Controls.Add(Me.ListViewCM)
        resources.ApplyResources(Me.GroupBoxCMs, "GroupBoxCMs")
        Me.GroupBoxCMs.Name = "GroupBoxCMs"
        Me.GroupBoxCMs.TabStop = False
        '
        'ListViewCM
        '
        Me.ListViewCM.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeaderIO, Me.ColumnHeaderType, Me.ColumnHeaderTag, Me.ColumnHeaderText0})
        resources.ApplyResources(Me.ListViewCM, "ListViewCM")
        Me.ListViewCM.FullRowSelect = True
        Me.ListViewCM.HideSelection = False
        Me.ListViewCM.Name = "ListViewCM"
        Me.ListViewCM.UseCompatibleStateImageBehavior = False
        Me.ListViewCM.View = System.Windows.Forms.View.Details
        '
        'ColumnHeaderIO
        '
        resources.ApplyResources(Me.ColumnHeaderIO, "ColumnHeaderIO")
        '
        'ColumnHeaderType
        '
        resources.ApplyResources(Me.ColumnHeaderType, "ColumnHeaderType")
        '
        'ColumnHeaderTag
        '
        resources.ApplyResources(Me.ColumnHeaderTag, "ColumnHeaderTag")
        '
        'ColumnHeaderText0
        '
        resources.ApplyResources(Me.ColumnHeaderText0, "ColumnHeaderText0")
        '
        'SplitContainer2
        '
        resources.ApplyResources(Me.SplitContainer2, "SplitContainer2")
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.SplitContainer1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.GroupBoxCMs)
        '
        'ModulesViewDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ModulesViewDialog"
        Me.TopMost = True
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBoxCMs.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DpModulesView1 As DPModulesView
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents DpModulesListView1 As DPModulesListView
    Friend WithEvents Panel1 As Panel
    Friend WithEvents LabelStationTitle As Label
    Friend WithEvents GroupBoxCMs As GroupBox
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents ListViewCM As ListView
    Friend WithEvents ColumnHeaderIO As ColumnHeader
    Friend WithEvents ColumnHeaderType As ColumnHeader
    Friend WithEvents ColumnHeaderTag As ColumnHeader
    Friend WithEvents ColumnHeaderText0 As ColumnHeader
End Class
