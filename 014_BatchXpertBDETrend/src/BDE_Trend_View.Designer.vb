<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BDE_Trend_View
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BDE_Trend_View))
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.ImageListTree = New System.Windows.Forms.ImageList(Me.components)
        Me.Chart = New SeldaRio.Forms.Charting.AdvancedChart()
        Me.RibbonMain = New System.Windows.Forms.Ribbon()
        Me.RibbonOrbMenuItemClose = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbOptionButtonInfo = New System.Windows.Forms.RibbonOrbOptionButton()
        Me.RibbonOrbOptionButtonLanguage = New System.Windows.Forms.RibbonOrbOptionButton()
        Me.RibbonTabData = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanel1 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonLoadData = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonTimeSpan = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelExport = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonExportExcel = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonExportCSV = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonExportJpg = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelView = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonShowLabels = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonXAxis = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonTime = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonBatchNo = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelPrint = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonPrint = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPrintPreview = New System.Windows.Forms.RibbonButton()
        Me.RibbonTabEdit = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelEdit = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonSave = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonLoad = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelGroup = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonAddGroup = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRemoveGroup = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonEditGroup = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelValues = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonAddValue = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonRemoveValue = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonEditValue = New System.Windows.Forms.RibbonButton()
        Me.SaveFileDialogCSV = New System.Windows.Forms.SaveFileDialog()
        Me.SaveFileDialogXlsx = New System.Windows.Forms.SaveFileDialog()
        Me.SaveFileDialogJpg = New System.Windows.Forms.SaveFileDialog()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Chart)
        '
        'TreeView
        '
        resources.ApplyResources(Me.TreeView, "TreeView")
        Me.TreeView.ImageList = Me.ImageListTree
        Me.TreeView.Name = "TreeView"
        '
        'ImageListTree
        '
        Me.ImageListTree.ImageStream = CType(resources.GetObject("ImageListTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTree.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListTree.Images.SetKeyName(0, "Group")
        Me.ImageListTree.Images.SetKeyName(1, "Value")
        '
        'Chart
        '
        Me.Chart.BackGradientStyle = System.Windows.Forms.DataVisualization.Charting.GradientStyle.DiagonalRight
        Me.Chart.BackSecondaryColor = System.Drawing.Color.LightGray
        ChartArea1.CursorX.IsUserSelectionEnabled = True
        ChartArea1.CursorY.IsUserSelectionEnabled = True
        ChartArea1.Name = "Main"
        Me.Chart.ChartAreas.Add(ChartArea1)
        resources.ApplyResources(Me.Chart, "Chart")
        Me.Chart.EnableMouseWheelZoom = True
        Me.Chart.EnableMouseZoomingX = True
        Me.Chart.EnableMouseZoomingY = True
        Me.Chart.HorizontalRulerPosition = Double.NaN
        Me.Chart.HorizontalRulerVisible = False
        Me.Chart.HorizontalRulerXValueFormat = "{0:F2}"
        Legend1.Name = "Legend1"
        Me.Chart.Legends.Add(Legend1)
        Me.Chart.MouseWheelZoomModifier = System.Windows.Forms.Keys.None
        Me.Chart.Name = "Chart"
        Series1.ChartArea = "Main"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.Chart.Series.Add(Series1)
        '
        'RibbonMain
        '
        Me.RibbonMain.CaptionBarVisible = False
        resources.ApplyResources(Me.RibbonMain, "RibbonMain")
        Me.RibbonMain.Minimized = False
        Me.RibbonMain.Name = "RibbonMain"
        '
        '
        '
        Me.RibbonMain.OrbDropDown.BorderRoundness = 8
        Me.RibbonMain.OrbDropDown.ContentButtonsMinWidth = 289
        Me.RibbonMain.OrbDropDown.ContentRecentItemsMinWidth = 0
        Me.RibbonMain.OrbDropDown.Location = CType(resources.GetObject("RibbonMain.OrbDropDown.Location"), System.Drawing.Point)
        Me.RibbonMain.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemClose)
        Me.RibbonMain.OrbDropDown.Name = ""
        Me.RibbonMain.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonInfo)
        Me.RibbonMain.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonLanguage)
        Me.RibbonMain.OrbDropDown.Size = CType(resources.GetObject("RibbonMain.OrbDropDown.Size"), System.Drawing.Size)
        Me.RibbonMain.OrbDropDown.TabIndex = CType(resources.GetObject("RibbonMain.OrbDropDown.TabIndex"), Integer)
        Me.RibbonMain.OrbImage = Nothing
        Me.RibbonMain.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013
        Me.RibbonMain.RibbonTabFont = New System.Drawing.Font("Trebuchet MS", 9.0!)
        Me.RibbonMain.Tabs.Add(Me.RibbonTabData)
        Me.RibbonMain.Tabs.Add(Me.RibbonTabEdit)
        Me.RibbonMain.TabsMargin = New System.Windows.Forms.Padding(12, 2, 20, 0)
        Me.RibbonMain.ThemeColor = System.Windows.Forms.RibbonTheme.Blue
        '
        'RibbonOrbMenuItemClose
        '
        Me.RibbonOrbMenuItemClose.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemClose.Image = CType(resources.GetObject("RibbonOrbMenuItemClose.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemClose.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemClose.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbMenuItemClose, "RibbonOrbMenuItemClose")
        '
        'RibbonOrbOptionButtonInfo
        '
        Me.RibbonOrbOptionButtonInfo.Image = CType(resources.GetObject("RibbonOrbOptionButtonInfo.Image"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonInfo.SmallImage = CType(resources.GetObject("RibbonOrbOptionButtonInfo.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbOptionButtonInfo, "RibbonOrbOptionButtonInfo")
        '
        'RibbonOrbOptionButtonLanguage
        '
        Me.RibbonOrbOptionButtonLanguage.Image = CType(resources.GetObject("RibbonOrbOptionButtonLanguage.Image"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonLanguage.SmallImage = CType(resources.GetObject("RibbonOrbOptionButtonLanguage.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbOptionButtonLanguage, "RibbonOrbOptionButtonLanguage")
        '
        'RibbonTabData
        '
        Me.RibbonTabData.Panels.Add(Me.RibbonPanel1)
        Me.RibbonTabData.Panels.Add(Me.RibbonPanelExport)
        Me.RibbonTabData.Panels.Add(Me.RibbonPanelView)
        Me.RibbonTabData.Panels.Add(Me.RibbonPanelPrint)
        resources.ApplyResources(Me.RibbonTabData, "RibbonTabData")
        '
        'RibbonPanel1
        '
        Me.RibbonPanel1.ButtonMoreEnabled = False
        Me.RibbonPanel1.ButtonMoreVisible = False
        Me.RibbonPanel1.Items.Add(Me.RibbonButtonLoadData)
        Me.RibbonPanel1.Items.Add(Me.RibbonButtonTimeSpan)
        resources.ApplyResources(Me.RibbonPanel1, "RibbonPanel1")
        '
        'RibbonButtonLoadData
        '
        Me.RibbonButtonLoadData.Image = CType(resources.GetObject("RibbonButtonLoadData.Image"), System.Drawing.Image)
        Me.RibbonButtonLoadData.SmallImage = CType(resources.GetObject("RibbonButtonLoadData.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonLoadData, "RibbonButtonLoadData")
        '
        'RibbonButtonTimeSpan
        '
        Me.RibbonButtonTimeSpan.Image = CType(resources.GetObject("RibbonButtonTimeSpan.Image"), System.Drawing.Image)
        Me.RibbonButtonTimeSpan.MinimumSize = New System.Drawing.Size(50, 0)
        Me.RibbonButtonTimeSpan.SmallImage = CType(resources.GetObject("RibbonButtonTimeSpan.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonTimeSpan, "RibbonButtonTimeSpan")
        '
        'RibbonPanelExport
        '
        Me.RibbonPanelExport.ButtonMoreEnabled = False
        Me.RibbonPanelExport.ButtonMoreVisible = False
        Me.RibbonPanelExport.Items.Add(Me.RibbonButtonExportExcel)
        Me.RibbonPanelExport.Items.Add(Me.RibbonButtonExportCSV)
        Me.RibbonPanelExport.Items.Add(Me.RibbonButtonExportJpg)
        resources.ApplyResources(Me.RibbonPanelExport, "RibbonPanelExport")
        '
        'RibbonButtonExportExcel
        '
        Me.RibbonButtonExportExcel.Image = CType(resources.GetObject("RibbonButtonExportExcel.Image"), System.Drawing.Image)
        Me.RibbonButtonExportExcel.SmallImage = CType(resources.GetObject("RibbonButtonExportExcel.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonExportExcel, "RibbonButtonExportExcel")
        '
        'RibbonButtonExportCSV
        '
        Me.RibbonButtonExportCSV.Image = CType(resources.GetObject("RibbonButtonExportCSV.Image"), System.Drawing.Image)
        Me.RibbonButtonExportCSV.SmallImage = CType(resources.GetObject("RibbonButtonExportCSV.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonExportCSV, "RibbonButtonExportCSV")
        '
        'RibbonButtonExportJpg
        '
        Me.RibbonButtonExportJpg.Image = CType(resources.GetObject("RibbonButtonExportJpg.Image"), System.Drawing.Image)
        Me.RibbonButtonExportJpg.SmallImage = CType(resources.GetObject("RibbonButtonExportJpg.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonExportJpg, "RibbonButtonExportJpg")
        '
        'RibbonPanelView
        '
        Me.RibbonPanelView.ButtonMoreEnabled = False
        Me.RibbonPanelView.ButtonMoreVisible = False
        Me.RibbonPanelView.Items.Add(Me.RibbonButtonShowLabels)
        Me.RibbonPanelView.Items.Add(Me.RibbonButtonXAxis)
        resources.ApplyResources(Me.RibbonPanelView, "RibbonPanelView")
        '
        'RibbonButtonShowLabels
        '
        Me.RibbonButtonShowLabels.Image = CType(resources.GetObject("RibbonButtonShowLabels.Image"), System.Drawing.Image)
        Me.RibbonButtonShowLabels.SmallImage = CType(resources.GetObject("RibbonButtonShowLabels.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonShowLabels, "RibbonButtonShowLabels")
        '
        'RibbonButtonXAxis
        '
        Me.RibbonButtonXAxis.DropDownItems.Add(Me.RibbonButtonTime)
        Me.RibbonButtonXAxis.DropDownItems.Add(Me.RibbonButtonBatchNo)
        Me.RibbonButtonXAxis.Image = CType(resources.GetObject("RibbonButtonXAxis.Image"), System.Drawing.Image)
        Me.RibbonButtonXAxis.SmallImage = CType(resources.GetObject("RibbonButtonXAxis.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonXAxis.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        resources.ApplyResources(Me.RibbonButtonXAxis, "RibbonButtonXAxis")
        '
        'RibbonButtonTime
        '
        Me.RibbonButtonTime.Checked = True
        Me.RibbonButtonTime.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonTime.Image = CType(resources.GetObject("RibbonButtonTime.Image"), System.Drawing.Image)
        Me.RibbonButtonTime.SmallImage = CType(resources.GetObject("RibbonButtonTime.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonTime, "RibbonButtonTime")
        '
        'RibbonButtonBatchNo
        '
        Me.RibbonButtonBatchNo.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonBatchNo.Image = CType(resources.GetObject("RibbonButtonBatchNo.Image"), System.Drawing.Image)
        Me.RibbonButtonBatchNo.SmallImage = CType(resources.GetObject("RibbonButtonBatchNo.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonBatchNo, "RibbonButtonBatchNo")
        '
        'RibbonPanelPrint
        '
        Me.RibbonPanelPrint.ButtonMoreEnabled = False
        Me.RibbonPanelPrint.ButtonMoreVisible = False
        Me.RibbonPanelPrint.Items.Add(Me.RibbonButtonPrint)
        Me.RibbonPanelPrint.Items.Add(Me.RibbonButtonPrintPreview)
        resources.ApplyResources(Me.RibbonPanelPrint, "RibbonPanelPrint")
        '
        'RibbonButtonPrint
        '
        Me.RibbonButtonPrint.Image = CType(resources.GetObject("RibbonButtonPrint.Image"), System.Drawing.Image)
        Me.RibbonButtonPrint.SmallImage = CType(resources.GetObject("RibbonButtonPrint.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonPrint, "RibbonButtonPrint")
        '
        'RibbonButtonPrintPreview
        '
        Me.RibbonButtonPrintPreview.Image = CType(resources.GetObject("RibbonButtonPrintPreview.Image"), System.Drawing.Image)
        Me.RibbonButtonPrintPreview.SmallImage = CType(resources.GetObject("RibbonButtonPrintPreview.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonPrintPreview, "RibbonButtonPrintPreview")
        '
        'RibbonTabEdit
        '
        Me.RibbonTabEdit.Panels.Add(Me.RibbonPanelEdit)
        Me.RibbonTabEdit.Panels.Add(Me.RibbonPanelGroup)
        Me.RibbonTabEdit.Panels.Add(Me.RibbonPanelValues)
        resources.ApplyResources(Me.RibbonTabEdit, "RibbonTabEdit")
        '
        'RibbonPanelEdit
        '
        Me.RibbonPanelEdit.ButtonMoreEnabled = False
        Me.RibbonPanelEdit.ButtonMoreVisible = False
        Me.RibbonPanelEdit.Items.Add(Me.RibbonButtonSave)
        Me.RibbonPanelEdit.Items.Add(Me.RibbonButtonLoad)
        resources.ApplyResources(Me.RibbonPanelEdit, "RibbonPanelEdit")
        '
        'RibbonButtonSave
        '
        Me.RibbonButtonSave.Image = CType(resources.GetObject("RibbonButtonSave.Image"), System.Drawing.Image)
        Me.RibbonButtonSave.SmallImage = CType(resources.GetObject("RibbonButtonSave.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonSave, "RibbonButtonSave")
        '
        'RibbonButtonLoad
        '
        Me.RibbonButtonLoad.Image = CType(resources.GetObject("RibbonButtonLoad.Image"), System.Drawing.Image)
        Me.RibbonButtonLoad.SmallImage = CType(resources.GetObject("RibbonButtonLoad.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonLoad, "RibbonButtonLoad")
        '
        'RibbonPanelGroup
        '
        Me.RibbonPanelGroup.ButtonMoreEnabled = False
        Me.RibbonPanelGroup.ButtonMoreVisible = False
        Me.RibbonPanelGroup.Items.Add(Me.RibbonButtonAddGroup)
        Me.RibbonPanelGroup.Items.Add(Me.RibbonButtonRemoveGroup)
        Me.RibbonPanelGroup.Items.Add(Me.RibbonButtonEditGroup)
        resources.ApplyResources(Me.RibbonPanelGroup, "RibbonPanelGroup")
        '
        'RibbonButtonAddGroup
        '
        Me.RibbonButtonAddGroup.Image = CType(resources.GetObject("RibbonButtonAddGroup.Image"), System.Drawing.Image)
        Me.RibbonButtonAddGroup.SmallImage = CType(resources.GetObject("RibbonButtonAddGroup.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonAddGroup, "RibbonButtonAddGroup")
        '
        'RibbonButtonRemoveGroup
        '
        Me.RibbonButtonRemoveGroup.Image = CType(resources.GetObject("RibbonButtonRemoveGroup.Image"), System.Drawing.Image)
        Me.RibbonButtonRemoveGroup.SmallImage = CType(resources.GetObject("RibbonButtonRemoveGroup.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonRemoveGroup, "RibbonButtonRemoveGroup")
        '
        'RibbonButtonEditGroup
        '
        Me.RibbonButtonEditGroup.Image = CType(resources.GetObject("RibbonButtonEditGroup.Image"), System.Drawing.Image)
        Me.RibbonButtonEditGroup.SmallImage = CType(resources.GetObject("RibbonButtonEditGroup.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonEditGroup, "RibbonButtonEditGroup")
        '
        'RibbonPanelValues
        '
        Me.RibbonPanelValues.ButtonMoreEnabled = False
        Me.RibbonPanelValues.ButtonMoreVisible = False
        Me.RibbonPanelValues.Items.Add(Me.RibbonButtonAddValue)
        Me.RibbonPanelValues.Items.Add(Me.RibbonButtonRemoveValue)
        Me.RibbonPanelValues.Items.Add(Me.RibbonButtonEditValue)
        resources.ApplyResources(Me.RibbonPanelValues, "RibbonPanelValues")
        '
        'RibbonButtonAddValue
        '
        Me.RibbonButtonAddValue.Image = CType(resources.GetObject("RibbonButtonAddValue.Image"), System.Drawing.Image)
        Me.RibbonButtonAddValue.SmallImage = CType(resources.GetObject("RibbonButtonAddValue.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonAddValue, "RibbonButtonAddValue")
        '
        'RibbonButtonRemoveValue
        '
        Me.RibbonButtonRemoveValue.Image = CType(resources.GetObject("RibbonButtonRemoveValue.Image"), System.Drawing.Image)
        Me.RibbonButtonRemoveValue.SmallImage = CType(resources.GetObject("RibbonButtonRemoveValue.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonRemoveValue, "RibbonButtonRemoveValue")
        '
        'RibbonButtonEditValue
        '
        Me.RibbonButtonEditValue.Image = CType(resources.GetObject("RibbonButtonEditValue.Image"), System.Drawing.Image)
        Me.RibbonButtonEditValue.SmallImage = CType(resources.GetObject("RibbonButtonEditValue.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonEditValue, "RibbonButtonEditValue")
        '
        'SaveFileDialogCSV
        '
        resources.ApplyResources(Me.SaveFileDialogCSV, "SaveFileDialogCSV")
        '
        'SaveFileDialogXlsx
        '
        resources.ApplyResources(Me.SaveFileDialogXlsx, "SaveFileDialogXlsx")
        '
        'SaveFileDialogJpg
        '
        resources.ApplyResources(Me.SaveFileDialogJpg, "SaveFileDialogJpg")
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        '
        'BDE_Trend_View
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.RibbonMain)
        Me.Name = "BDE_Trend_View"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.Chart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents Chart As SeldaRio.Forms.Charting.AdvancedChart
    Friend WithEvents RibbonMain As System.Windows.Forms.Ribbon
    Friend WithEvents RibbonTabData As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanel1 As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonPanelExport As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonLoadData As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSave As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelGroup As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonAddGroup As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRemoveGroup As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonEditGroup As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonAddValue As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRemoveValue As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonEditValue As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonTimeSpan As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonExportExcel As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonExportCSV As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelValues As System.Windows.Forms.RibbonPanel
    Friend WithEvents ImageListTree As System.Windows.Forms.ImageList
    Friend WithEvents RibbonPanelView As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonShowLabels As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonXAxis As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonTime As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonBatchNo As System.Windows.Forms.RibbonButton
    Friend WithEvents SaveFileDialogCSV As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SaveFileDialogXlsx As System.Windows.Forms.SaveFileDialog
    Friend WithEvents RibbonOrbOptionButtonInfo As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents RibbonOrbOptionButtonLanguage As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents RibbonOrbMenuItemClose As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents SaveFileDialogJpg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents RibbonPanelPrint As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonPrint As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPrintPreview As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonExportJpg As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonTabEdit As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelEdit As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonLoad As System.Windows.Forms.RibbonButton
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip

End Class
