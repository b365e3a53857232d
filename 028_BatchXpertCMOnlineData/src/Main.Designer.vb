<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Dim FilterOptions1 As BatchXpert_CM_Online_Data.CMListView.FilterOptions = New BatchXpert_CM_Online_Data.CMListView.FilterOptions()
        Me.TreeView = New System.Windows.Forms.TreeView()
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.BackgroundWorkerLoadOnline = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorkerExport = New System.ComponentModel.BackgroundWorker()
        Me.RibbonMain = New System.Windows.Forms.Ribbon()
        Me.RibbonButtonSettings = New System.Windows.Forms.RibbonButton()
        Me.RibbonSeparator1 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonOrbMenuItemExit = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbOptionButtonAbout = New System.Windows.Forms.RibbonOrbOptionButton()
        Me.RibbonOrbOptionButtonLanguage = New System.Windows.Forms.RibbonOrbOptionButton()
        Me.RibbonTab1 = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelOnline = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonRefreshData = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonAutoRefresh = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonSlow = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonNormal = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonFast = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelProgressOnline = New System.Windows.Forms.RibbonPanel()
        Me.RibbonHostProgressOnline = New System.Windows.Forms.RibbonHost()
        Me.RibbonButtonCancelOnline = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanel2 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonFilter = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonFind = New System.Windows.Forms.RibbonButton()
        Me.RibbonTab2 = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanel3 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonToServer = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanel5 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonToExcel = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonToCSV = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonToXml = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanel1 = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonPrintPreview = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPrint = New System.Windows.Forms.RibbonButton()
        Me.RibbonTab3 = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelDownload = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonDownloadSelected = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelAdminPrivs = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonAdminRequired = New System.Windows.Forms.RibbonButton()
        Me.CmListView = New BatchXpert_CM_Online_Data.CMListView()
        Me.ContextMenuStripModuleList = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectNoneToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.UploadSelectedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownloadSelectedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimerAutoRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.Console = New SeldaRio.Forms.MessageLogView()
        Me.ltActuator = New SeldaRio.Localization.LocalizedText()
        Me.ltDigitalInputs = New SeldaRio.Localization.LocalizedText()
        Me.ltAnalogInputs = New SeldaRio.Localization.LocalizedText()
        Me.ltRegulator = New SeldaRio.Localization.LocalizedText()
        Me.ltUnits = New SeldaRio.Localization.LocalizedText()
        Me.ltCounters = New SeldaRio.Localization.LocalizedText()
        Me.ltMessages = New SeldaRio.Localization.LocalizedText()
        Me.ltSwitches = New SeldaRio.Localization.LocalizedText()
        Me.ltAll = New SeldaRio.Localization.LocalizedText()
        Me.ltMaterialModule = New SeldaRio.Localization.LocalizedText()
        Me.ltPolygonTable = New SeldaRio.Localization.LocalizedText()
        Me.ltConectionError = New SeldaRio.Localization.LocalizedText()
        Me.ltSpecialValues = New SeldaRio.Localization.LocalizedText()
        Me.ltFreqConv = New SeldaRio.Localization.LocalizedText()
        Me.ImageListMedium = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuStripModuleList.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeView
        '
        Me.TreeView.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "TreeViewFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.TreeView, "TreeView")
        Me.TreeView.Font = My.MySettings.Default.TreeViewFont
        Me.TreeView.HideSelection = False
        Me.TreeView.ImageList = Me.ImageList
        Me.TreeView.Name = "TreeView"
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList.Images.SetKeyName(0, "Act")
        Me.ImageList.Images.SetKeyName(1, "AIn")
        Me.ImageList.Images.SetKeyName(2, "Counter")
        Me.ImageList.Images.SetKeyName(3, "DIn")
        Me.ImageList.Images.SetKeyName(4, "FC")
        Me.ImageList.Images.SetKeyName(5, "Msg")
        Me.ImageList.Images.SetKeyName(6, "PolygonTable")
        Me.ImageList.Images.SetKeyName(7, "PID")
        Me.ImageList.Images.SetKeyName(8, "Switch")
        Me.ImageList.Images.SetKeyName(9, "Unit")
        Me.ImageList.Images.SetKeyName(10, "MM")
        Me.ImageList.Images.SetKeyName(11, "All")
        Me.ImageList.Images.SetKeyName(12, "ControlModules")
        Me.ImageList.Images.SetKeyName(13, "Value")
        Me.ImageList.Images.SetKeyName(14, "PLC")
        Me.ImageList.Images.SetKeyName(15, "FrequencyConverter")
        '
        'BackgroundWorkerLoadOnline
        '
        Me.BackgroundWorkerLoadOnline.WorkerReportsProgress = True
        Me.BackgroundWorkerLoadOnline.WorkerSupportsCancellation = True
        '
        'BackgroundWorkerExport
        '
        Me.BackgroundWorkerExport.WorkerReportsProgress = True
        Me.BackgroundWorkerExport.WorkerSupportsCancellation = True
        '
        'RibbonMain
        '
        Me.RibbonMain.CaptionBarVisible = False
        Me.RibbonMain.DataBindings.Add(New System.Windows.Forms.Binding("RibbonTabFont", My.MySettings.Default, "RibbonTabFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.RibbonMain.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "RibbonFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.RibbonMain.Font = My.MySettings.Default.RibbonFont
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
        Me.RibbonMain.OrbDropDown.MenuItems.Add(Me.RibbonButtonSettings)
        Me.RibbonMain.OrbDropDown.MenuItems.Add(Me.RibbonSeparator1)
        Me.RibbonMain.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemExit)
        Me.RibbonMain.OrbDropDown.Name = ""
        Me.RibbonMain.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonAbout)
        Me.RibbonMain.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonLanguage)
        Me.RibbonMain.OrbDropDown.Size = CType(resources.GetObject("RibbonMain.OrbDropDown.Size"), System.Drawing.Size)
        Me.RibbonMain.OrbDropDown.TabIndex = CType(resources.GetObject("RibbonMain.OrbDropDown.TabIndex"), Integer)
        Me.RibbonMain.OrbImage = Nothing
        Me.RibbonMain.OrbStyle = CType(2, System.Windows.Forms.RibbonOrbStyle)
        Me.RibbonMain.RibbonTabFont = My.MySettings.Default.RibbonTabFont
        Me.RibbonMain.Tabs.Add(Me.RibbonTab1)
        Me.RibbonMain.Tabs.Add(Me.RibbonTab2)
        Me.RibbonMain.Tabs.Add(Me.RibbonTab3)
        Me.RibbonMain.TabsMargin = New System.Windows.Forms.Padding(12, 2, 20, 0)
        Me.RibbonMain.ThemeColor = CType(1, System.Windows.Forms.RibbonTheme)
        '
        'RibbonButtonSettings
        '
        Me.RibbonButtonSettings.Image = CType(resources.GetObject("RibbonButtonSettings.Image"), System.Drawing.Image)
        Me.RibbonButtonSettings.SmallImage = CType(resources.GetObject("RibbonButtonSettings.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonSettings, "RibbonButtonSettings")
        '
        'RibbonSeparator1
        '
        '
        'RibbonOrbMenuItemExit
        '
        Me.RibbonOrbMenuItemExit.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemExit.Image = CType(resources.GetObject("RibbonOrbMenuItemExit.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemExit.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemExit.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbMenuItemExit, "RibbonOrbMenuItemExit")
        '
        'RibbonOrbOptionButtonAbout
        '
        Me.RibbonOrbOptionButtonAbout.Image = CType(resources.GetObject("RibbonOrbOptionButtonAbout.Image"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonAbout.SmallImage = CType(resources.GetObject("RibbonOrbOptionButtonAbout.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbOptionButtonAbout, "RibbonOrbOptionButtonAbout")
        '
        'RibbonOrbOptionButtonLanguage
        '
        Me.RibbonOrbOptionButtonLanguage.Image = CType(resources.GetObject("RibbonOrbOptionButtonLanguage.Image"), System.Drawing.Image)
        Me.RibbonOrbOptionButtonLanguage.SmallImage = CType(resources.GetObject("RibbonOrbOptionButtonLanguage.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbOptionButtonLanguage, "RibbonOrbOptionButtonLanguage")
        '
        'RibbonTab1
        '
        Me.RibbonTab1.Panels.Add(Me.RibbonPanelOnline)
        Me.RibbonTab1.Panels.Add(Me.RibbonPanelProgressOnline)
        Me.RibbonTab1.Panels.Add(Me.RibbonPanel2)
        resources.ApplyResources(Me.RibbonTab1, "RibbonTab1")
        '
        'RibbonPanelOnline
        '
        Me.RibbonPanelOnline.ButtonMoreEnabled = False
        Me.RibbonPanelOnline.ButtonMoreVisible = False
        Me.RibbonPanelOnline.Items.Add(Me.RibbonButtonRefreshData)
        Me.RibbonPanelOnline.Items.Add(Me.RibbonButtonAutoRefresh)
        resources.ApplyResources(Me.RibbonPanelOnline, "RibbonPanelOnline")
        '
        'RibbonButtonRefreshData
        '
        Me.RibbonButtonRefreshData.Image = CType(resources.GetObject("RibbonButtonRefreshData.Image"), System.Drawing.Image)
        Me.RibbonButtonRefreshData.SmallImage = CType(resources.GetObject("RibbonButtonRefreshData.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonRefreshData, "RibbonButtonRefreshData")
        '
        'RibbonButtonAutoRefresh
        '
        Me.RibbonButtonAutoRefresh.DropDownItems.Add(Me.RibbonButtonSlow)
        Me.RibbonButtonAutoRefresh.DropDownItems.Add(Me.RibbonButtonNormal)
        Me.RibbonButtonAutoRefresh.DropDownItems.Add(Me.RibbonButtonFast)
        Me.RibbonButtonAutoRefresh.Image = CType(resources.GetObject("RibbonButtonAutoRefresh.Image"), System.Drawing.Image)
        Me.RibbonButtonAutoRefresh.SmallImage = CType(resources.GetObject("RibbonButtonAutoRefresh.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonAutoRefresh.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        resources.ApplyResources(Me.RibbonButtonAutoRefresh, "RibbonButtonAutoRefresh")
        '
        'RibbonButtonSlow
        '
        Me.RibbonButtonSlow.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonSlow.Image = CType(resources.GetObject("RibbonButtonSlow.Image"), System.Drawing.Image)
        Me.RibbonButtonSlow.SmallImage = CType(resources.GetObject("RibbonButtonSlow.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonSlow, "RibbonButtonSlow")
        '
        'RibbonButtonNormal
        '
        Me.RibbonButtonNormal.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonNormal.Image = CType(resources.GetObject("RibbonButtonNormal.Image"), System.Drawing.Image)
        Me.RibbonButtonNormal.SmallImage = CType(resources.GetObject("RibbonButtonNormal.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonNormal, "RibbonButtonNormal")
        '
        'RibbonButtonFast
        '
        Me.RibbonButtonFast.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonFast.Image = CType(resources.GetObject("RibbonButtonFast.Image"), System.Drawing.Image)
        Me.RibbonButtonFast.SmallImage = CType(resources.GetObject("RibbonButtonFast.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonFast, "RibbonButtonFast")
        '
        'RibbonPanelProgressOnline
        '
        Me.RibbonPanelProgressOnline.ButtonMoreEnabled = False
        Me.RibbonPanelProgressOnline.ButtonMoreVisible = False
        Me.RibbonPanelProgressOnline.Items.Add(Me.RibbonHostProgressOnline)
        Me.RibbonPanelProgressOnline.Items.Add(Me.RibbonButtonCancelOnline)
        resources.ApplyResources(Me.RibbonPanelProgressOnline, "RibbonPanelProgressOnline")
        '
        'RibbonHostProgressOnline
        '
        Me.RibbonHostProgressOnline.HostedControl = Nothing
        '
        'RibbonButtonCancelOnline
        '
        Me.RibbonButtonCancelOnline.Image = CType(resources.GetObject("RibbonButtonCancelOnline.Image"), System.Drawing.Image)
        Me.RibbonButtonCancelOnline.SmallImage = CType(resources.GetObject("RibbonButtonCancelOnline.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonCancelOnline, "RibbonButtonCancelOnline")
        '
        'RibbonPanel2
        '
        Me.RibbonPanel2.ButtonMoreEnabled = False
        Me.RibbonPanel2.ButtonMoreVisible = False
        Me.RibbonPanel2.Items.Add(Me.RibbonButtonFilter)
        Me.RibbonPanel2.Items.Add(Me.RibbonButtonFind)
        resources.ApplyResources(Me.RibbonPanel2, "RibbonPanel2")
        '
        'RibbonButtonFilter
        '
        Me.RibbonButtonFilter.Image = CType(resources.GetObject("RibbonButtonFilter.Image"), System.Drawing.Image)
        Me.RibbonButtonFilter.SmallImage = CType(resources.GetObject("RibbonButtonFilter.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonFilter, "RibbonButtonFilter")
        '
        'RibbonButtonFind
        '
        Me.RibbonButtonFind.Image = CType(resources.GetObject("RibbonButtonFind.Image"), System.Drawing.Image)
        Me.RibbonButtonFind.SmallImage = CType(resources.GetObject("RibbonButtonFind.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonFind, "RibbonButtonFind")
        '
        'RibbonTab2
        '
        Me.RibbonTab2.Panels.Add(Me.RibbonPanel3)
        Me.RibbonTab2.Panels.Add(Me.RibbonPanel5)
        Me.RibbonTab2.Panels.Add(Me.RibbonPanel1)
        resources.ApplyResources(Me.RibbonTab2, "RibbonTab2")
        '
        'RibbonPanel3
        '
        Me.RibbonPanel3.ButtonMoreEnabled = False
        Me.RibbonPanel3.ButtonMoreVisible = False
        Me.RibbonPanel3.Items.Add(Me.RibbonButtonToServer)
        resources.ApplyResources(Me.RibbonPanel3, "RibbonPanel3")
        '
        'RibbonButtonToServer
        '
        Me.RibbonButtonToServer.Image = CType(resources.GetObject("RibbonButtonToServer.Image"), System.Drawing.Image)
        Me.RibbonButtonToServer.SmallImage = CType(resources.GetObject("RibbonButtonToServer.SmallImage"), System.Drawing.Image)
        '
        'RibbonPanel5
        '
        Me.RibbonPanel5.ButtonMoreEnabled = False
        Me.RibbonPanel5.ButtonMoreVisible = False
        Me.RibbonPanel5.Items.Add(Me.RibbonButtonToExcel)
        Me.RibbonPanel5.Items.Add(Me.RibbonButtonToCSV)
        Me.RibbonPanel5.Items.Add(Me.RibbonButtonToXml)
        resources.ApplyResources(Me.RibbonPanel5, "RibbonPanel5")
        '
        'RibbonButtonToExcel
        '
        Me.RibbonButtonToExcel.Image = CType(resources.GetObject("RibbonButtonToExcel.Image"), System.Drawing.Image)
        Me.RibbonButtonToExcel.SmallImage = CType(resources.GetObject("RibbonButtonToExcel.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonToExcel, "RibbonButtonToExcel")
        '
        'RibbonButtonToCSV
        '
        Me.RibbonButtonToCSV.Image = CType(resources.GetObject("RibbonButtonToCSV.Image"), System.Drawing.Image)
        Me.RibbonButtonToCSV.SmallImage = CType(resources.GetObject("RibbonButtonToCSV.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonToCSV, "RibbonButtonToCSV")
        '
        'RibbonButtonToXml
        '
        Me.RibbonButtonToXml.Image = CType(resources.GetObject("RibbonButtonToXml.Image"), System.Drawing.Image)
        Me.RibbonButtonToXml.SmallImage = CType(resources.GetObject("RibbonButtonToXml.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonToXml, "RibbonButtonToXml")
        '
        'RibbonPanel1
        '
        Me.RibbonPanel1.ButtonMoreEnabled = False
        Me.RibbonPanel1.ButtonMoreVisible = False
        Me.RibbonPanel1.Items.Add(Me.RibbonButtonPrintPreview)
        Me.RibbonPanel1.Items.Add(Me.RibbonButtonPrint)
        resources.ApplyResources(Me.RibbonPanel1, "RibbonPanel1")
        '
        'RibbonButtonPrintPreview
        '
        Me.RibbonButtonPrintPreview.Image = CType(resources.GetObject("RibbonButtonPrintPreview.Image"), System.Drawing.Image)
        Me.RibbonButtonPrintPreview.SmallImage = CType(resources.GetObject("RibbonButtonPrintPreview.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonPrintPreview, "RibbonButtonPrintPreview")
        '
        'RibbonButtonPrint
        '
        Me.RibbonButtonPrint.Image = CType(resources.GetObject("RibbonButtonPrint.Image"), System.Drawing.Image)
        Me.RibbonButtonPrint.SmallImage = CType(resources.GetObject("RibbonButtonPrint.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonPrint, "RibbonButtonPrint")
        '
        'RibbonTab3
        '
        Me.RibbonTab3.Panels.Add(Me.RibbonPanelDownload)
        Me.RibbonTab3.Panels.Add(Me.RibbonPanelAdminPrivs)
        resources.ApplyResources(Me.RibbonTab3, "RibbonTab3")
        '
        'RibbonPanelDownload
        '
        Me.RibbonPanelDownload.ButtonMoreEnabled = False
        Me.RibbonPanelDownload.ButtonMoreVisible = False
        Me.RibbonPanelDownload.Items.Add(Me.RibbonButtonDownloadSelected)
        resources.ApplyResources(Me.RibbonPanelDownload, "RibbonPanelDownload")
        '
        'RibbonButtonDownloadSelected
        '
        Me.RibbonButtonDownloadSelected.Image = CType(resources.GetObject("RibbonButtonDownloadSelected.Image"), System.Drawing.Image)
        Me.RibbonButtonDownloadSelected.MinimumSize = New System.Drawing.Size(110, 0)
        Me.RibbonButtonDownloadSelected.SmallImage = CType(resources.GetObject("RibbonButtonDownloadSelected.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonDownloadSelected, "RibbonButtonDownloadSelected")
        '
        'RibbonPanelAdminPrivs
        '
        Me.RibbonPanelAdminPrivs.ButtonMoreEnabled = False
        Me.RibbonPanelAdminPrivs.ButtonMoreVisible = False
        Me.RibbonPanelAdminPrivs.Items.Add(Me.RibbonButtonAdminRequired)
        resources.ApplyResources(Me.RibbonPanelAdminPrivs, "RibbonPanelAdminPrivs")
        '
        'RibbonButtonAdminRequired
        '
        Me.RibbonButtonAdminRequired.Image = CType(resources.GetObject("RibbonButtonAdminRequired.Image"), System.Drawing.Image)
        Me.RibbonButtonAdminRequired.MinimumSize = New System.Drawing.Size(140, 0)
        Me.RibbonButtonAdminRequired.SmallImage = CType(resources.GetObject("RibbonButtonAdminRequired.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonAdminRequired, "RibbonButtonAdminRequired")
        '
        'CmListView
        '
        Me.CmListView.ContextMenuStrip = Me.ContextMenuStripModuleList
        Me.CmListView.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "DetailViewFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.CmListView, "CmListView")
        FilterOptions1.Filter = ""
        FilterOptions1.ShowAll = True
        FilterOptions1.ShowGal = True
        FilterOptions1.ShowGalS = True
        FilterOptions1.ShowIgn = True
        FilterOptions1.ShowMaintenance = False
        FilterOptions1.ShowMaintenanceRequest = True
        FilterOptions1.ShowSim = True
        FilterOptions1.Type = ""
        Me.CmListView.Filter = FilterOptions1
        Me.CmListView.Font = My.MySettings.Default.DetailViewFont
        Me.CmListView.Name = "CmListView"
        Me.CmListView.SelectedCMList = Nothing
        '
        'ContextMenuStripModuleList
        '
        Me.ContextMenuStripModuleList.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectAllToolStripMenuItem, Me.SelectNoneToolStripMenuItem, Me.ToolStripSeparator1, Me.UploadSelectedToolStripMenuItem, Me.DownloadSelectedToolStripMenuItem})
        Me.ContextMenuStripModuleList.Name = "ContextMenuStripModuleList"
        resources.ApplyResources(Me.ContextMenuStripModuleList, "ContextMenuStripModuleList")
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        resources.ApplyResources(Me.SelectAllToolStripMenuItem, "SelectAllToolStripMenuItem")
        '
        'SelectNoneToolStripMenuItem
        '
        Me.SelectNoneToolStripMenuItem.Name = "SelectNoneToolStripMenuItem"
        resources.ApplyResources(Me.SelectNoneToolStripMenuItem, "SelectNoneToolStripMenuItem")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'UploadSelectedToolStripMenuItem
        '
        Me.UploadSelectedToolStripMenuItem.Name = "UploadSelectedToolStripMenuItem"
        resources.ApplyResources(Me.UploadSelectedToolStripMenuItem, "UploadSelectedToolStripMenuItem")
        '
        'DownloadSelectedToolStripMenuItem
        '
        Me.DownloadSelectedToolStripMenuItem.Name = "DownloadSelectedToolStripMenuItem"
        resources.ApplyResources(Me.DownloadSelectedToolStripMenuItem, "DownloadSelectedToolStripMenuItem")
        '
        'TimerAutoRefresh
        '
        Me.TimerAutoRefresh.Interval = 1000
        '
        'SplitContainer2
        '
        resources.ApplyResources(Me.SplitContainer2, "SplitContainer2")
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.CmListView)
        Me.SplitContainer2.Panel1.Controls.Add(Me.TreeView)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.Console)
        '
        'Console
        '
        resources.ApplyResources(Me.Console, "Console")
        Me.Console.ClearMessagesControlVisible = True
        Me.Console.DebugColor = System.Drawing.Color.LightBlue
        Me.Console.DetailsVisible = False
        Me.Console.DetailViewHeigth = 200
        Me.Console.ErrorColor = System.Drawing.Color.Salmon
        Me.Console.FilterOptionsControlVisible = True
        Me.Console.InfoColor = System.Drawing.Color.White
        Me.Console.MaxMessageCount = 10000
        Me.Console.MessageCountVisible = True
        Me.Console.Name = "Console"
        Me.Console.ShowHideControlVisible = True
        Me.Console.ShowTimeStampInToolbar = False
        Me.Console.SuccessColor = System.Drawing.Color.LightGreen
        Me.Console.ToolbarDebugColor = System.Drawing.Color.Blue
        Me.Console.ToolbarErrorColor = System.Drawing.Color.Red
        Me.Console.ToolbarInfoColor = System.Drawing.Color.Black
        Me.Console.ToolbarMessageVisible = True
        Me.Console.ToolbarSuccessColor = System.Drawing.Color.Green
        Me.Console.ToolbarVisible = True
        Me.Console.ToolbarWarningColor = System.Drawing.Color.Yellow
        Me.Console.WarningColor = System.Drawing.Color.Gold
        '
        'ltActuator
        '
        resources.ApplyResources(Me.ltActuator, "ltActuator")
        '
        'ltDigitalInputs
        '
        resources.ApplyResources(Me.ltDigitalInputs, "ltDigitalInputs")
        '
        'ltAnalogInputs
        '
        resources.ApplyResources(Me.ltAnalogInputs, "ltAnalogInputs")
        '
        'ltRegulator
        '
        resources.ApplyResources(Me.ltRegulator, "ltRegulator")
        '
        'ltUnits
        '
        resources.ApplyResources(Me.ltUnits, "ltUnits")
        '
        'ltCounters
        '
        resources.ApplyResources(Me.ltCounters, "ltCounters")
        '
        'ltMessages
        '
        resources.ApplyResources(Me.ltMessages, "ltMessages")
        '
        'ltSwitches
        '
        resources.ApplyResources(Me.ltSwitches, "ltSwitches")
        '
        'ltAll
        '
        resources.ApplyResources(Me.ltAll, "ltAll")
        '
        'ltMaterialModule
        '
        resources.ApplyResources(Me.ltMaterialModule, "ltMaterialModule")
        '
        'ltPolygonTable
        '
        resources.ApplyResources(Me.ltPolygonTable, "ltPolygonTable")
        '
        'ltConectionError
        '
        resources.ApplyResources(Me.ltConectionError, "ltConectionError")
        '
        'ltSpecialValues
        '
        resources.ApplyResources(Me.ltSpecialValues, "ltSpecialValues")
        '
        'ltFreqConv
        '
        resources.ApplyResources(Me.ltFreqConv, "ltFreqConv")
        '
        'ImageListMedium
        '
        Me.ImageListMedium.ImageStream = CType(resources.GetObject("ImageListMedium.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMedium.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListMedium.Images.SetKeyName(0, "Act")
        Me.ImageListMedium.Images.SetKeyName(1, "AIn")
        Me.ImageListMedium.Images.SetKeyName(2, "Counter")
        Me.ImageListMedium.Images.SetKeyName(3, "DIn")
        Me.ImageListMedium.Images.SetKeyName(4, "FC")
        Me.ImageListMedium.Images.SetKeyName(5, "Msg")
        Me.ImageListMedium.Images.SetKeyName(6, "PolygonTable")
        Me.ImageListMedium.Images.SetKeyName(7, "PID")
        Me.ImageListMedium.Images.SetKeyName(8, "Switch")
        Me.ImageListMedium.Images.SetKeyName(9, "Unit")
        Me.ImageListMedium.Images.SetKeyName(10, "MM")
        Me.ImageListMedium.Images.SetKeyName(11, "Value")
        Me.ImageListMedium.Images.SetKeyName(12, "PLC")
        Me.ImageListMedium.Images.SetKeyName(13, "ControlModules")
        Me.ImageListMedium.Images.SetKeyName(14, "FrequencyConverter")
        '
        'Main
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer2)
        Me.Controls.Add(Me.RibbonMain)
        Me.DoubleBuffered = True
        Me.Name = "Main"
        Me.ContextMenuStripModuleList.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CmListView As CMListView
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents BackgroundWorkerLoadOnline As System.ComponentModel.BackgroundWorker
    Friend WithEvents BackgroundWorkerExport As System.ComponentModel.BackgroundWorker
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents RibbonMain As System.Windows.Forms.Ribbon
    Friend WithEvents RibbonTab1 As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonTab2 As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelOnline As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonPanel2 As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonPanel3 As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonRefreshData As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanel5 As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonFilter As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonFind As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonAutoRefresh As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSlow As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonNormal As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonFast As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonToServer As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonToExcel As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonToCSV As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelProgressOnline As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonHostProgressOnline As System.Windows.Forms.RibbonHost
    Friend WithEvents RibbonButtonCancelOnline As System.Windows.Forms.RibbonButton
    Friend WithEvents TimerAutoRefresh As System.Windows.Forms.Timer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Console As SeldaRio.Forms.MessageLogView
    Friend WithEvents RibbonPanel1 As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonPrintPreview As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPrint As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonSeparator1 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents RibbonOrbMenuItemExit As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbOptionButtonAbout As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents RibbonOrbOptionButtonLanguage As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents ltActuator As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltDigitalInputs As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltAnalogInputs As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltRegulator As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltUnits As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltCounters As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltMessages As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltSwitches As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltAll As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltMaterialModule As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltPolygonTable As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltConectionError As SeldaRio.Localization.LocalizedText
    Friend WithEvents ContextMenuStripModuleList As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SelectAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectNoneToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UploadSelectedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DownloadSelectedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RibbonTab3 As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelDownload As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonDownloadSelected As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonPanelAdminPrivs As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonAdminRequired As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonToXml As System.Windows.Forms.RibbonButton
    Friend WithEvents ltSpecialValues As SeldaRio.Localization.LocalizedText
    Friend WithEvents ltFreqConv As SeldaRio.Localization.LocalizedText
    Friend WithEvents ImageListMedium As System.Windows.Forms.ImageList
    Friend WithEvents RibbonButtonSettings As System.Windows.Forms.RibbonButton

End Class
