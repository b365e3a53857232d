<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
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
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        SplitContainer1 = New SplitContainer()
        FiledBusStationsListView1 = New FieldBusStationsListView()
        FieldbusStationGraphView1 = New FieldbusStationsView()
        ToolStrip1 = New ToolStrip()
        btnRefresh = New ToolStripDropDownButton()
        AutoRefreshToolStripMenuItem = New ToolStripMenuItem()
        OnceToolStripMenuItem = New ToolStripMenuItem()
        ToolStripSeparator1 = New ToolStripSeparator()
        ToolStripLabel1 = New ToolStripLabel()
        cbPlc = New ToolStripComboBox()
        ToolStripSeparator2 = New ToolStripSeparator()
        ToolStripLabel3 = New ToolStripLabel()
        cbInterface = New ToolStripComboBox()
        ToolStripSeparator3 = New ToolStripSeparator()
        ToolStripButtonProperties = New ToolStripButton()
        btnInterfaceInfo = New ToolStripButton()
        ToolStripCultureSelectionButton1 = New SeldaRio.Forms.ToolStripCultureSelectionButton()
        bwRefresh = New System.ComponentModel.BackgroundWorker()
        TimerRefresh = New Timer(components)
        CType(SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        SplitContainer1.Panel1.SuspendLayout()
        SplitContainer1.Panel2.SuspendLayout()
        SplitContainer1.SuspendLayout()
        ToolStrip1.SuspendLayout()
        SuspendLayout()
        ' 
        ' SplitContainer1
        ' 
        resources.ApplyResources(SplitContainer1, "SplitContainer1")
        SplitContainer1.Name = "SplitContainer1"
        ' 
        ' SplitContainer1.Panel1
        ' 
        SplitContainer1.Panel1.Controls.Add(FiledBusStationsListView1)
        ' 
        ' SplitContainer1.Panel2
        ' 
        SplitContainer1.Panel2.Controls.Add(FieldbusStationGraphView1)
        ' 
        ' FiledBusStationsListView1
        ' 
        resources.ApplyResources(FiledBusStationsListView1, "FiledBusStationsListView1")
        FiledBusStationsListView1.Name = "FiledBusStationsListView1"
        ' 
        ' FieldbusStationGraphView1
        ' 
        resources.ApplyResources(FieldbusStationGraphView1, "FieldbusStationGraphView1")
        FieldbusStationGraphView1.Name = "FieldbusStationGraphView1"
        ' 
        ' ToolStrip1
        ' 
        ToolStrip1.GripStyle = ToolStripGripStyle.Hidden
        ToolStrip1.Items.AddRange(New ToolStripItem() {btnRefresh, ToolStripSeparator1, ToolStripLabel1, cbPlc, ToolStripSeparator2, ToolStripLabel3, cbInterface, ToolStripSeparator3, ToolStripButtonProperties, btnInterfaceInfo, ToolStripCultureSelectionButton1})
        resources.ApplyResources(ToolStrip1, "ToolStrip1")
        ToolStrip1.Name = "ToolStrip1"
        ' 
        ' btnRefresh
        ' 
        btnRefresh.DisplayStyle = ToolStripItemDisplayStyle.Image
        btnRefresh.DropDownItems.AddRange(New ToolStripItem() {AutoRefreshToolStripMenuItem, OnceToolStripMenuItem})
        resources.ApplyResources(btnRefresh, "btnRefresh")
        btnRefresh.Name = "btnRefresh"
        ' 
        ' AutoRefreshToolStripMenuItem
        ' 
        AutoRefreshToolStripMenuItem.Name = "AutoRefreshToolStripMenuItem"
        resources.ApplyResources(AutoRefreshToolStripMenuItem, "AutoRefreshToolStripMenuItem")
        ' 
        ' OnceToolStripMenuItem
        ' 
        OnceToolStripMenuItem.Name = "OnceToolStripMenuItem"
        resources.ApplyResources(OnceToolStripMenuItem, "OnceToolStripMenuItem")
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(ToolStripSeparator1, "ToolStripSeparator1")
        ' 
        ' ToolStripLabel1
        ' 
        ToolStripLabel1.Name = "ToolStripLabel1"
        resources.ApplyResources(ToolStripLabel1, "ToolStripLabel1")
        ' 
        ' cbPlc
        ' 
        cbPlc.DropDownStyle = ComboBoxStyle.DropDownList
        cbPlc.Name = "cbPlc"
        resources.ApplyResources(cbPlc, "cbPlc")
        ' 
        ' ToolStripSeparator2
        ' 
        ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(ToolStripSeparator2, "ToolStripSeparator2")
        ' 
        ' ToolStripLabel3
        ' 
        ToolStripLabel3.Name = "ToolStripLabel3"
        resources.ApplyResources(ToolStripLabel3, "ToolStripLabel3")
        ' 
        ' cbInterface
        ' 
        cbInterface.DropDownStyle = ComboBoxStyle.DropDownList
        cbInterface.Name = "cbInterface"
        resources.ApplyResources(cbInterface, "cbInterface")
        ' 
        ' ToolStripSeparator3
        ' 
        ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(ToolStripSeparator3, "ToolStripSeparator3")
        ' 
        ' ToolStripButtonProperties
        ' 
        ToolStripButtonProperties.DisplayStyle = ToolStripItemDisplayStyle.Image
        resources.ApplyResources(ToolStripButtonProperties, "ToolStripButtonProperties")
        ToolStripButtonProperties.Name = "ToolStripButtonProperties"
        ' 
        ' btnInterfaceInfo
        ' 
        btnInterfaceInfo.DisplayStyle = ToolStripItemDisplayStyle.Image
        resources.ApplyResources(btnInterfaceInfo, "btnInterfaceInfo")
        btnInterfaceInfo.Name = "btnInterfaceInfo"
        ' 
        ' ToolStripCultureSelectionButton1
        ' 
        ToolStripCultureSelectionButton1.DisplayStyle = ToolStripItemDisplayStyle.Image
        resources.ApplyResources(ToolStripCultureSelectionButton1, "ToolStripCultureSelectionButton1")
        ToolStripCultureSelectionButton1.Name = "ToolStripCultureSelectionButton1"
        ' 
        ' TimerRefresh
        ' 
        TimerRefresh.Interval = 5000
        ' 
        ' MainForm
        ' 
        resources.ApplyResources(Me, "$this")
        AutoScaleMode = AutoScaleMode.Font
        Controls.Add(SplitContainer1)
        Controls.Add(ToolStrip1)
        Name = "MainForm"
        TopMost = True
        SplitContainer1.Panel1.ResumeLayout(False)
        SplitContainer1.Panel2.ResumeLayout(False)
        CType(SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        SplitContainer1.ResumeLayout(False)
        ToolStrip1.ResumeLayout(False)
        ToolStrip1.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents FiledBusStationsListView1 As FieldBusStationsListView
    Friend WithEvents FieldbusStationGraphView1 As FieldbusStationsView
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents ToolStripLabel1 As ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ToolStripLabel3 As ToolStripLabel
    Friend WithEvents cbInterface As ToolStripComboBox
    Friend WithEvents btnInterfaceInfo As ToolStripButton
    Friend WithEvents btnRefresh As ToolStripDropDownButton
    Friend WithEvents AutoRefreshToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents OnceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents cbPlc As ToolStripComboBox
    Friend WithEvents bwRefresh As System.ComponentModel.BackgroundWorker
    Friend WithEvents TimerRefresh As Timer
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripButtonProperties As ToolStripButton
    Friend WithEvents ToolStripCultureSelectionButton1 As SeldaRio.Forms.ToolStripCultureSelectionButton
End Class
