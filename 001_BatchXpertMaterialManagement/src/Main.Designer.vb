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
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeView = New SeldaRio.Forms.AdvancedTreeView()
        Me.ImageListTreeViewMedium = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelView = New System.Windows.Forms.Panel()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.Console = New SeldaRio.Forms.MessageLogView()
        Me.MainMenu = New System.Windows.Forms.Ribbon()
        Me.RibbonOrbMenuItemLogIn = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbMenuItemLogOut = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonSeparator1 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonOrbMenuItemSave = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbMenuItemRefresh = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonButtonSettings = New System.Windows.Forms.RibbonButton()
        Me.RibbonSeparator2 = New System.Windows.Forms.RibbonSeparator()
        Me.RibbonOrbMenuItemClose = New System.Windows.Forms.RibbonOrbMenuItem()
        Me.RibbonOrbOptionButtonAbout = New System.Windows.Forms.RibbonOrbOptionButton()
        Me.RibbonOrbOptionButtonLanguage = New System.Windows.Forms.RibbonOrbOptionButton()
        Me.RibbonTabEdit = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelData = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonRefresh = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonSave = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelMaterial = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonMaterialGrouping = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonMGMaterialType = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonMGBaseMaterial = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonMGSupplier = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonMGStatus = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelEdit = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonNew = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonDelete = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelPrint = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonPrint = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonPreview = New System.Windows.Forms.RibbonButton()
        Me.RibbonTabUser = New System.Windows.Forms.RibbonTab()
        Me.RibbonPanelUser = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonLogin = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonLogout = New System.Windows.Forms.RibbonButton()
        Me.RibbonPanelEditUser = New System.Windows.Forms.RibbonPanel()
        Me.RibbonButtonChangePassword = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonEditUsers = New System.Windows.Forms.RibbonButton()
        Me.RibbonButtonEditRoles = New System.Windows.Forms.RibbonButton()
        Me.OrbText = New SeldaRio.Localization.LocalizedText()
        Me.RibbonButtonMGAlphabet = New System.Windows.Forms.RibbonButton()
        Me.ltUnsavedChanges = New SeldaRio.Localization.LocalizedText()
        Me.ImageListTreeView = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeView)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PanelView)
        '
        'TreeView
        '
        Me.TreeView.AllowDrop = True
        Me.TreeView.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "TreeViewFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.TreeView, "TreeView")
        Me.TreeView.Font = My.MySettings.Default.TreeViewFont
        Me.TreeView.HideSelection = False
        Me.TreeView.ImageList = Me.ImageListTreeViewMedium
        Me.TreeView.MouseMoveEventDispatching = False
        Me.TreeView.Name = "TreeView"
        '
        'ImageListTreeViewMedium
        '
        Me.ImageListTreeViewMedium.ImageStream = CType(resources.GetObject("ImageListTreeViewMedium.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTreeViewMedium.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListTreeViewMedium.Images.SetKeyName(0, "Material")
        Me.ImageListTreeViewMedium.Images.SetKeyName(1, "Materials")
        Me.ImageListTreeViewMedium.Images.SetKeyName(2, "Suppliers")
        Me.ImageListTreeViewMedium.Images.SetKeyName(3, "Supplier")
        Me.ImageListTreeViewMedium.Images.SetKeyName(4, "SupplierContact")
        Me.ImageListTreeViewMedium.Images.SetKeyName(5, "MaterialTypes")
        Me.ImageListTreeViewMedium.Images.SetKeyName(6, "MaterialType")
        Me.ImageListTreeViewMedium.Images.SetKeyName(7, "BaseMaterials")
        Me.ImageListTreeViewMedium.Images.SetKeyName(8, "BaseMaterial")
        Me.ImageListTreeViewMedium.Images.SetKeyName(9, "Settings")
        '
        'PanelView
        '
        Me.PanelView.BackColor = System.Drawing.SystemColors.Control
        Me.PanelView.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "DetailViewFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.PanelView, "PanelView")
        Me.PanelView.Font = My.MySettings.Default.DetailViewFont
        Me.PanelView.Name = "PanelView"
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
        'MainMenu
        '
        Me.MainMenu.CaptionBarVisible = False
        Me.MainMenu.DataBindings.Add(New System.Windows.Forms.Binding("RibbonTabFont", My.MySettings.Default, "RibbonTabFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.MainMenu.DataBindings.Add(New System.Windows.Forms.Binding("Font", My.MySettings.Default, "RibbonFont", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.MainMenu.Font = My.MySettings.Default.RibbonFont
        resources.ApplyResources(Me.MainMenu, "MainMenu")
        Me.MainMenu.Minimized = False
        Me.MainMenu.Name = "MainMenu"
        '
        '
        '
        Me.MainMenu.OrbDropDown.BorderRoundness = 8
        Me.MainMenu.OrbDropDown.ContentButtonsMinWidth = 289
        Me.MainMenu.OrbDropDown.ContentRecentItemsMinWidth = 0
        Me.MainMenu.OrbDropDown.Location = CType(resources.GetObject("MainMenu.OrbDropDown.Location"), System.Drawing.Point)
        Me.MainMenu.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemLogIn)
        Me.MainMenu.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemLogOut)
        Me.MainMenu.OrbDropDown.MenuItems.Add(Me.RibbonSeparator1)
        Me.MainMenu.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemSave)
        Me.MainMenu.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemRefresh)
        Me.MainMenu.OrbDropDown.MenuItems.Add(Me.RibbonButtonSettings)
        Me.MainMenu.OrbDropDown.MenuItems.Add(Me.RibbonSeparator2)
        Me.MainMenu.OrbDropDown.MenuItems.Add(Me.RibbonOrbMenuItemClose)
        Me.MainMenu.OrbDropDown.Name = ""
        Me.MainMenu.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonAbout)
        Me.MainMenu.OrbDropDown.OptionItems.Add(Me.RibbonOrbOptionButtonLanguage)
        Me.MainMenu.OrbDropDown.Size = CType(resources.GetObject("MainMenu.OrbDropDown.Size"), System.Drawing.Size)
        Me.MainMenu.OrbDropDown.TabIndex = CType(resources.GetObject("MainMenu.OrbDropDown.TabIndex"), Integer)
        Me.MainMenu.OrbImage = Nothing
        Me.MainMenu.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013
        Me.MainMenu.RibbonTabFont = My.MySettings.Default.RibbonTabFont
        Me.MainMenu.Tabs.Add(Me.RibbonTabEdit)
        Me.MainMenu.Tabs.Add(Me.RibbonTabUser)
        Me.MainMenu.TabsMargin = New System.Windows.Forms.Padding(12, 2, 20, 0)
        Me.MainMenu.ThemeColor = System.Windows.Forms.RibbonTheme.Blue
        '
        'RibbonOrbMenuItemLogIn
        '
        Me.RibbonOrbMenuItemLogIn.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemLogIn.Image = CType(resources.GetObject("RibbonOrbMenuItemLogIn.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemLogIn.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemLogIn.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbMenuItemLogIn, "RibbonOrbMenuItemLogIn")
        '
        'RibbonOrbMenuItemLogOut
        '
        Me.RibbonOrbMenuItemLogOut.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemLogOut.Image = CType(resources.GetObject("RibbonOrbMenuItemLogOut.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemLogOut.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemLogOut.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbMenuItemLogOut, "RibbonOrbMenuItemLogOut")
        '
        'RibbonOrbMenuItemSave
        '
        Me.RibbonOrbMenuItemSave.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemSave.Image = CType(resources.GetObject("RibbonOrbMenuItemSave.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemSave.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemSave.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbMenuItemSave, "RibbonOrbMenuItemSave")
        '
        'RibbonOrbMenuItemRefresh
        '
        Me.RibbonOrbMenuItemRefresh.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemRefresh.Image = CType(resources.GetObject("RibbonOrbMenuItemRefresh.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemRefresh.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemRefresh.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbMenuItemRefresh, "RibbonOrbMenuItemRefresh")
        '
        'RibbonButtonSettings
        '
        Me.RibbonButtonSettings.Image = CType(resources.GetObject("RibbonButtonSettings.Image"), System.Drawing.Image)
        Me.RibbonButtonSettings.SmallImage = CType(resources.GetObject("RibbonButtonSettings.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonSettings, "RibbonButtonSettings")
        '
        'RibbonOrbMenuItemClose
        '
        Me.RibbonOrbMenuItemClose.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonOrbMenuItemClose.Image = CType(resources.GetObject("RibbonOrbMenuItemClose.Image"), System.Drawing.Image)
        Me.RibbonOrbMenuItemClose.SmallImage = CType(resources.GetObject("RibbonOrbMenuItemClose.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonOrbMenuItemClose, "RibbonOrbMenuItemClose")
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
        'RibbonTabEdit
        '
        Me.RibbonTabEdit.Panels.Add(Me.RibbonPanelData)
        Me.RibbonTabEdit.Panels.Add(Me.RibbonPanelMaterial)
        Me.RibbonTabEdit.Panels.Add(Me.RibbonPanelEdit)
        Me.RibbonTabEdit.Panels.Add(Me.RibbonPanelPrint)
        resources.ApplyResources(Me.RibbonTabEdit, "RibbonTabEdit")
        '
        'RibbonPanelData
        '
        Me.RibbonPanelData.ButtonMoreEnabled = False
        Me.RibbonPanelData.ButtonMoreVisible = False
        Me.RibbonPanelData.Items.Add(Me.RibbonButtonRefresh)
        Me.RibbonPanelData.Items.Add(Me.RibbonButtonSave)
        resources.ApplyResources(Me.RibbonPanelData, "RibbonPanelData")
        '
        'RibbonButtonRefresh
        '
        Me.RibbonButtonRefresh.Image = CType(resources.GetObject("RibbonButtonRefresh.Image"), System.Drawing.Image)
        Me.RibbonButtonRefresh.SmallImage = CType(resources.GetObject("RibbonButtonRefresh.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonRefresh, "RibbonButtonRefresh")
        '
        'RibbonButtonSave
        '
        Me.RibbonButtonSave.Image = CType(resources.GetObject("RibbonButtonSave.Image"), System.Drawing.Image)
        Me.RibbonButtonSave.SmallImage = CType(resources.GetObject("RibbonButtonSave.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonSave, "RibbonButtonSave")
        '
        'RibbonPanelMaterial
        '
        Me.RibbonPanelMaterial.ButtonMoreEnabled = False
        Me.RibbonPanelMaterial.ButtonMoreVisible = False
        Me.RibbonPanelMaterial.Items.Add(Me.RibbonButtonMaterialGrouping)
        resources.ApplyResources(Me.RibbonPanelMaterial, "RibbonPanelMaterial")
        '
        'RibbonButtonMaterialGrouping
        '
        Me.RibbonButtonMaterialGrouping.DropDownItems.Add(Me.RibbonButtonMGMaterialType)
        Me.RibbonButtonMaterialGrouping.DropDownItems.Add(Me.RibbonButtonMGBaseMaterial)
        Me.RibbonButtonMaterialGrouping.DropDownItems.Add(Me.RibbonButtonMGSupplier)
        Me.RibbonButtonMaterialGrouping.DropDownItems.Add(Me.RibbonButtonMGStatus)
        Me.RibbonButtonMaterialGrouping.Image = CType(resources.GetObject("RibbonButtonMaterialGrouping.Image"), System.Drawing.Image)
        Me.RibbonButtonMaterialGrouping.SmallImage = CType(resources.GetObject("RibbonButtonMaterialGrouping.SmallImage"), System.Drawing.Image)
        Me.RibbonButtonMaterialGrouping.Style = System.Windows.Forms.RibbonButtonStyle.DropDown
        '
        'RibbonButtonMGMaterialType
        '
        Me.RibbonButtonMGMaterialType.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonMGMaterialType.Image = CType(resources.GetObject("RibbonButtonMGMaterialType.Image"), System.Drawing.Image)
        Me.RibbonButtonMGMaterialType.SmallImage = CType(resources.GetObject("RibbonButtonMGMaterialType.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonMGMaterialType, "RibbonButtonMGMaterialType")
        '
        'RibbonButtonMGBaseMaterial
        '
        Me.RibbonButtonMGBaseMaterial.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonMGBaseMaterial.Image = CType(resources.GetObject("RibbonButtonMGBaseMaterial.Image"), System.Drawing.Image)
        Me.RibbonButtonMGBaseMaterial.SmallImage = CType(resources.GetObject("RibbonButtonMGBaseMaterial.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonMGBaseMaterial, "RibbonButtonMGBaseMaterial")
        '
        'RibbonButtonMGSupplier
        '
        Me.RibbonButtonMGSupplier.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonMGSupplier.Image = CType(resources.GetObject("RibbonButtonMGSupplier.Image"), System.Drawing.Image)
        Me.RibbonButtonMGSupplier.SmallImage = CType(resources.GetObject("RibbonButtonMGSupplier.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonMGSupplier, "RibbonButtonMGSupplier")
        '
        'RibbonButtonMGStatus
        '
        Me.RibbonButtonMGStatus.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonMGStatus.Image = CType(resources.GetObject("RibbonButtonMGStatus.Image"), System.Drawing.Image)
        Me.RibbonButtonMGStatus.SmallImage = CType(resources.GetObject("RibbonButtonMGStatus.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonMGStatus, "RibbonButtonMGStatus")
        '
        'RibbonPanelEdit
        '
        Me.RibbonPanelEdit.ButtonMoreEnabled = False
        Me.RibbonPanelEdit.ButtonMoreVisible = False
        Me.RibbonPanelEdit.Items.Add(Me.RibbonButtonNew)
        Me.RibbonPanelEdit.Items.Add(Me.RibbonButtonDelete)
        resources.ApplyResources(Me.RibbonPanelEdit, "RibbonPanelEdit")
        '
        'RibbonButtonNew
        '
        Me.RibbonButtonNew.Image = CType(resources.GetObject("RibbonButtonNew.Image"), System.Drawing.Image)
        Me.RibbonButtonNew.SmallImage = CType(resources.GetObject("RibbonButtonNew.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonNew, "RibbonButtonNew")
        '
        'RibbonButtonDelete
        '
        Me.RibbonButtonDelete.Image = CType(resources.GetObject("RibbonButtonDelete.Image"), System.Drawing.Image)
        Me.RibbonButtonDelete.SmallImage = CType(resources.GetObject("RibbonButtonDelete.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonDelete, "RibbonButtonDelete")
        '
        'RibbonPanelPrint
        '
        Me.RibbonPanelPrint.ButtonMoreEnabled = False
        Me.RibbonPanelPrint.ButtonMoreVisible = False
        Me.RibbonPanelPrint.Items.Add(Me.RibbonButtonPrint)
        Me.RibbonPanelPrint.Items.Add(Me.RibbonButtonPreview)
        resources.ApplyResources(Me.RibbonPanelPrint, "RibbonPanelPrint")
        '
        'RibbonButtonPrint
        '
        Me.RibbonButtonPrint.Image = CType(resources.GetObject("RibbonButtonPrint.Image"), System.Drawing.Image)
        Me.RibbonButtonPrint.SmallImage = CType(resources.GetObject("RibbonButtonPrint.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonPrint, "RibbonButtonPrint")
        '
        'RibbonButtonPreview
        '
        Me.RibbonButtonPreview.Image = CType(resources.GetObject("RibbonButtonPreview.Image"), System.Drawing.Image)
        Me.RibbonButtonPreview.SmallImage = CType(resources.GetObject("RibbonButtonPreview.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonPreview, "RibbonButtonPreview")
        '
        'RibbonTabUser
        '
        Me.RibbonTabUser.Panels.Add(Me.RibbonPanelUser)
        Me.RibbonTabUser.Panels.Add(Me.RibbonPanelEditUser)
        resources.ApplyResources(Me.RibbonTabUser, "RibbonTabUser")
        '
        'RibbonPanelUser
        '
        Me.RibbonPanelUser.ButtonMoreEnabled = False
        Me.RibbonPanelUser.ButtonMoreVisible = False
        Me.RibbonPanelUser.Items.Add(Me.RibbonButtonLogin)
        Me.RibbonPanelUser.Items.Add(Me.RibbonButtonLogout)
        resources.ApplyResources(Me.RibbonPanelUser, "RibbonPanelUser")
        '
        'RibbonButtonLogin
        '
        Me.RibbonButtonLogin.Image = CType(resources.GetObject("RibbonButtonLogin.Image"), System.Drawing.Image)
        Me.RibbonButtonLogin.SmallImage = CType(resources.GetObject("RibbonButtonLogin.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonLogin, "RibbonButtonLogin")
        '
        'RibbonButtonLogout
        '
        Me.RibbonButtonLogout.Image = CType(resources.GetObject("RibbonButtonLogout.Image"), System.Drawing.Image)
        Me.RibbonButtonLogout.SmallImage = CType(resources.GetObject("RibbonButtonLogout.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonLogout, "RibbonButtonLogout")
        '
        'RibbonPanelEditUser
        '
        Me.RibbonPanelEditUser.ButtonMoreEnabled = False
        Me.RibbonPanelEditUser.ButtonMoreVisible = False
        Me.RibbonPanelEditUser.Items.Add(Me.RibbonButtonChangePassword)
        Me.RibbonPanelEditUser.Items.Add(Me.RibbonButtonEditUsers)
        Me.RibbonPanelEditUser.Items.Add(Me.RibbonButtonEditRoles)
        resources.ApplyResources(Me.RibbonPanelEditUser, "RibbonPanelEditUser")
        '
        'RibbonButtonChangePassword
        '
        Me.RibbonButtonChangePassword.Image = CType(resources.GetObject("RibbonButtonChangePassword.Image"), System.Drawing.Image)
        Me.RibbonButtonChangePassword.SmallImage = CType(resources.GetObject("RibbonButtonChangePassword.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonChangePassword, "RibbonButtonChangePassword")
        '
        'RibbonButtonEditUsers
        '
        Me.RibbonButtonEditUsers.Image = CType(resources.GetObject("RibbonButtonEditUsers.Image"), System.Drawing.Image)
        Me.RibbonButtonEditUsers.SmallImage = CType(resources.GetObject("RibbonButtonEditUsers.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonEditUsers, "RibbonButtonEditUsers")
        '
        'RibbonButtonEditRoles
        '
        Me.RibbonButtonEditRoles.Image = CType(resources.GetObject("RibbonButtonEditRoles.Image"), System.Drawing.Image)
        Me.RibbonButtonEditRoles.SmallImage = CType(resources.GetObject("RibbonButtonEditRoles.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonEditRoles, "RibbonButtonEditRoles")
        '
        'OrbText
        '
        resources.ApplyResources(Me.OrbText, "OrbText")
        '
        'RibbonButtonMGAlphabet
        '
        Me.RibbonButtonMGAlphabet.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left
        Me.RibbonButtonMGAlphabet.Image = CType(resources.GetObject("RibbonButtonMGAlphabet.Image"), System.Drawing.Image)
        Me.RibbonButtonMGAlphabet.SmallImage = CType(resources.GetObject("RibbonButtonMGAlphabet.SmallImage"), System.Drawing.Image)
        resources.ApplyResources(Me.RibbonButtonMGAlphabet, "RibbonButtonMGAlphabet")
        '
        'ltUnsavedChanges
        '
        resources.ApplyResources(Me.ltUnsavedChanges, "ltUnsavedChanges")
        '
        'ImageListTreeView
        '
        Me.ImageListTreeView.ImageStream = CType(resources.GetObject("ImageListTreeView.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListTreeView.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListTreeView.Images.SetKeyName(0, "Material")
        Me.ImageListTreeView.Images.SetKeyName(1, "Materials")
        Me.ImageListTreeView.Images.SetKeyName(2, "Suppliers")
        Me.ImageListTreeView.Images.SetKeyName(3, "Supplier")
        Me.ImageListTreeView.Images.SetKeyName(4, "SupplierContact")
        Me.ImageListTreeView.Images.SetKeyName(5, "MaterialTypes")
        Me.ImageListTreeView.Images.SetKeyName(6, "MaterialType")
        Me.ImageListTreeView.Images.SetKeyName(7, "BaseMaterials")
        Me.ImageListTreeView.Images.SetKeyName(8, "BaseMaterial")
        Me.ImageListTreeView.Images.SetKeyName(9, "Settings")
        '
        'Main
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.SplitContainer2)
        Me.Controls.Add(Me.MainMenu)
        Me.Name = "Main"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainMenu As System.Windows.Forms.Ribbon
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeView As SeldaRio.Forms.AdvancedTreeView
    Friend WithEvents ImageListTreeViewMedium As System.Windows.Forms.ImageList
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Console As SeldaRio.Forms.MessageLogView
    Friend WithEvents RibbonTabEdit As System.Windows.Forms.RibbonTab
    Friend WithEvents PanelView As System.Windows.Forms.Panel
    Friend WithEvents RibbonTabUser As System.Windows.Forms.RibbonTab
    Friend WithEvents RibbonPanelData As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonPanelUser As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonPanelEditUser As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonPanelPrint As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonPrint As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonPreview As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLogin As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonLogout As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonChangePassword As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonEditUsers As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonEditRoles As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonRefresh As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonSave As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonOrbOptionButtonAbout As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents RibbonOrbOptionButtonLanguage As System.Windows.Forms.RibbonOrbOptionButton
    Friend WithEvents OrbText As SeldaRio.Localization.LocalizedText
    Friend WithEvents RibbonPanelMaterial As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonMaterialGrouping As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMGMaterialType As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMGBaseMaterial As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMGSupplier As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMGStatus As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonMGAlphabet As System.Windows.Forms.RibbonButton
    Friend WithEvents ltUnsavedChanges As SeldaRio.Localization.LocalizedText
    Friend WithEvents RibbonPanelEdit As System.Windows.Forms.RibbonPanel
    Friend WithEvents RibbonButtonNew As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonButtonDelete As System.Windows.Forms.RibbonButton
    Friend WithEvents RibbonOrbMenuItemSave As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemRefresh As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemClose As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemLogIn As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonOrbMenuItemLogOut As System.Windows.Forms.RibbonOrbMenuItem
    Friend WithEvents RibbonSeparator1 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents RibbonSeparator2 As System.Windows.Forms.RibbonSeparator
    Friend WithEvents ImageListTreeView As System.Windows.Forms.ImageList
    Friend WithEvents RibbonButtonSettings As System.Windows.Forms.RibbonButton
End Class
