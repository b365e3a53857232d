<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BatchTraceView
    Inherits BXBatchProtocol.TreeReportViewBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BatchTraceView))
        Me.NoGroupingText = New SeldaRio.Localization.LocalizedText()
        Me.GroupMaterialTypeText = New SeldaRio.Localization.LocalizedText()
        Me.CollapseMaterialType = New SeldaRio.Localization.LocalizedText()
        Me.HideMaterialsText = New SeldaRio.Localization.LocalizedText()
        Me.ShowMaterialsText = New SeldaRio.Localization.LocalizedText()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.BatchTraceListView = New SeldaRio.BatchXpert.Forms.BatchTraceListView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.BatchTraceGraphView = New SeldaRio.BatchXpert.Forms.BatchTraceGraphView()
        Me.RibbonPanel5 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonTransferListViewMode = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonNoGrouping = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonGroupMaterialTypes = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonCollapseMaterialTypes = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonMaterialViewMode = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonHideMaterials = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonShowMaterials = New System.Windows.Forms.RibbonButton()
        Me.ReportclientArea.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ReportclientArea
        '
        Me.ReportclientArea.Controls.Add(Me.TabControl1)
        '
        'RibbonTabBatchReport
        '
        Me.RibbonTabBatchReport.Panels.Add(Me.RibbonPanel5)
        resources.ApplyResources(Me.RibbonTabBatchReport, "RibbonTabBatchReport")
        Me.RibbonTabBatchReport.Value = "BatchTrace"
        '
        'NoGroupingText
        '
        resources.ApplyResources(Me.NoGroupingText, "NoGroupingText")
        '
        'GroupMaterialTypeText
        '
        resources.ApplyResources(Me.GroupMaterialTypeText, "GroupMaterialTypeText")
        '
        'CollapseMaterialType
        '
        resources.ApplyResources(Me.CollapseMaterialType, "CollapseMaterialType")
        '
        'HideMaterialsText
        '
        resources.ApplyResources(Me.HideMaterialsText, "HideMaterialsText")
        '
        'ShowMaterialsText
        '
        resources.ApplyResources(Me.ShowMaterialsText, "ShowMaterialsText")
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "DetailViewFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Font = My.MySettings.Default.DetailViewFont
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.BatchTraceListView)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'BatchTraceListView
        '
        Me.BatchTraceListView.CurrentBatchTracing = Nothing
        resources.ApplyResources(Me.BatchTraceListView, "BatchTraceListView")
        Me.BatchTraceListView.HideMaterialTransfers = False
        Me.BatchTraceListView.Name = "BatchTraceListView"
        Me.BatchTraceListView.SelectedBatch = Nothing
        Me.BatchTraceListView.TransferListViewMode = SeldaRio.BatchXpert.Forms.BatchTraceListView.EnumTransferListViewMode.NoGrouping
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.BatchTraceGraphView)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'BatchTraceGraphView
        '
        Me.BatchTraceGraphView.CurrentBatchTracing = Nothing
        resources.ApplyResources(Me.BatchTraceGraphView, "BatchTraceGraphView")
        Me.BatchTraceGraphView.HideMaterialTransfers = False
        Me.BatchTraceGraphView.Name = "BatchTraceGraphView"
        Me.BatchTraceGraphView.SelectedBatch = Nothing
        '
        'RibbonPanel5
        '
        Me.RibbonPanel5.ButtonMoreEnabled = False
        Me.RibbonPanel5.ButtonMoreVisible = False
        Me.RibbonPanel5.Items.Add(Me.RibbonButtonTransferListViewMode)
        Me.RibbonPanel5.Items.Add(Me.RibbonButtonMaterialViewMode)
        resources.ApplyResources(Me.RibbonPanel5, "RibbonPanel5")
        '
        'RibbonButtonTransferListViewMode
        '
        Me.RibbonButtonTransferListViewMode.DropDownItems.Add(Me.RibbonButtonNoGrouping)
        Me.RibbonButtonTransferListViewMode.DropDownItems.Add(Me.RibbonButtonGroupMaterialTypes)
        Me.RibbonButtonTransferListViewMode.DropDownItems.Add(Me.RibbonButtonCollapseMaterialTypes)
        Me.RibbonButtonTransferListViewMode.Image = CType(resources.GetObject("RibbonButtonTransferListViewMode.Image"), System.Drawing.Image)
        Me.RibbonButtonTransferListViewMode.MinimumSize = New System.Drawing.Size(80, 0)
        Me.RibbonButtonTransferListViewMode.SmallImage = CType(resources.GetObject("RibbonButtonTransferListViewMode.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonTransferListViewMode.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        resources.ApplyResources(Me.RibbonButtonTransferListViewMode, "RibbonButtonTransferListViewMode")
        '
        'RibbonButtonNoGrouping
        '
        Me.RibbonButtonNoGrouping.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonNoGrouping.Image = CType(resources.GetObject("RibbonButtonNoGrouping.Image"), System.Drawing.Image)
        Me.RibbonButtonNoGrouping.SmallImage = CType(resources.GetObject("RibbonButtonNoGrouping.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonNoGrouping, "RibbonButtonNoGrouping")
        '
        'RibbonButtonGroupMaterialTypes
        '
        Me.RibbonButtonGroupMaterialTypes.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonGroupMaterialTypes.Image = CType(resources.GetObject("RibbonButtonGroupMaterialTypes.Image"), System.Drawing.Image)
        Me.RibbonButtonGroupMaterialTypes.SmallImage = CType(resources.GetObject("RibbonButtonGroupMaterialTypes.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonGroupMaterialTypes, "RibbonButtonGroupMaterialTypes")
        '
        'RibbonButtonCollapseMaterialTypes
        '
        Me.RibbonButtonCollapseMaterialTypes.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonCollapseMaterialTypes.Image = CType(resources.GetObject("RibbonButtonCollapseMaterialTypes.Image"), System.Drawing.Image)
        Me.RibbonButtonCollapseMaterialTypes.SmallImage = CType(resources.GetObject("RibbonButtonCollapseMaterialTypes.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonCollapseMaterialTypes, "RibbonButtonCollapseMaterialTypes")
        '
        'RibbonButtonMaterialViewMode
        '
        Me.RibbonButtonMaterialViewMode.DropDownItems.Add(Me.RibbonButtonHideMaterials)
        Me.RibbonButtonMaterialViewMode.DropDownItems.Add(Me.RibbonButtonShowMaterials)
        Me.RibbonButtonMaterialViewMode.Image = CType(resources.GetObject("RibbonButtonMaterialViewMode.Image"), System.Drawing.Image)
        Me.RibbonButtonMaterialViewMode.MinimumSize = New System.Drawing.Size(80, 0)
        Me.RibbonButtonMaterialViewMode.SmallImage = CType(resources.GetObject("RibbonButtonMaterialViewMode.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMaterialViewMode.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        resources.ApplyResources(Me.RibbonButtonMaterialViewMode, "RibbonButtonMaterialViewMode")
        '
        'RibbonButtonHideMaterials
        '
        Me.RibbonButtonHideMaterials.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonHideMaterials.Image = CType(resources.GetObject("RibbonButtonHideMaterials.Image"), System.Drawing.Image)
        Me.RibbonButtonHideMaterials.SmallImage = CType(resources.GetObject("RibbonButtonHideMaterials.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonHideMaterials, "RibbonButtonHideMaterials")
        '
        'RibbonButtonShowMaterials
        '
        Me.RibbonButtonShowMaterials.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonShowMaterials.Image = CType(resources.GetObject("RibbonButtonShowMaterials.Image"), System.Drawing.Image)
        Me.RibbonButtonShowMaterials.SmallImage = CType(resources.GetObject("RibbonButtonShowMaterials.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonShowMaterials, "RibbonButtonShowMaterials")
        '
        'BatchTraceView
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Name = "BatchTraceView"
        Me.ReportclientArea.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents NoGroupingText As SeldaRio.Localization.LocalizedText
    Friend WithEvents GroupMaterialTypeText As SeldaRio.Localization.LocalizedText
    Friend WithEvents CollapseMaterialType As SeldaRio.Localization.LocalizedText
    Friend WithEvents HideMaterialsText As SeldaRio.Localization.LocalizedText
    Friend WithEvents ShowMaterialsText As SeldaRio.Localization.LocalizedText
    Friend WithEvents TabControl1 As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents BatchTraceListView As SeldaRio.BatchXpert.Forms.BatchTraceListView
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents BatchTraceGraphView As SeldaRio.BatchXpert.Forms.BatchTraceGraphView
    Friend WithEvents RibbonPanel5 As RibbonPanel
    Friend WithEvents RibbonButtonTransferListViewMode As RibbonButton
    Friend WithEvents RibbonButtonNoGrouping As RibbonButton
    Friend WithEvents RibbonButtonGroupMaterialTypes As RibbonButton
    Friend WithEvents RibbonButtonCollapseMaterialTypes As RibbonButton
    Friend WithEvents RibbonButtonHideMaterials As RibbonButton
    Friend WithEvents RibbonButtonShowMaterials As RibbonButton
    Friend WithEvents RibbonButtonMaterialViewMode As RibbonButton
End Class
