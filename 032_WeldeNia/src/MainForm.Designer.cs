///  Standard Designer support
/// ----------------------------
using WeldeNia.Properties;
using SeldaRio.BatchXpert.Forms;
using SeldaRio.Localization;

namespace WeldeNia
{
	partial class MainForm
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		private System.Windows.Forms.ToolStripMenuItem tsEdit;
		private System.Windows.Forms.SplitContainer scMain;
		private System.Windows.Forms.Panel paDetails;
		public BatchConfigTreeView tvMain;

		private System.Windows.Forms.Ribbon ribbonMain;
		private System.Windows.Forms.RibbonTab ribbonTabEdit;
		private System.Windows.Forms.RibbonPanel ribbonPanelLogin;
		private System.Windows.Forms.RibbonPanel ribbonPanelEngineeringTools;
		private System.Windows.Forms.RibbonButton ribbonButtonLogin;
		private System.Windows.Forms.RibbonButton ribbonButtonLogout;
		private System.Windows.Forms.RibbonButton ribbonButtonRefresh;
		private System.Windows.Forms.RibbonButton ribbonButtonCommit;
		private System.Windows.Forms.RibbonPanel ribbonPanelTools;
		private System.Windows.Forms.RibbonButton ribbonButtonReplaceTexts;
		private System.Windows.Forms.RibbonButton ribbonButtonCheckConfiguration;
		private System.Windows.Forms.RibbonButton ribbonButtonShowDragTree;
		private System.Windows.Forms.RibbonOrbMenuItem ribbonOrbMenuItemExit;
		private System.Windows.Forms.RibbonOrbOptionButton ribbonOrbOptionButtonAbout;
		private System.Windows.Forms.RibbonOrbOptionButton ribbonOrbOptionButtonLanguage;
		private System.Windows.Forms.RibbonTab ribbonTab1;
		private SeldaRio.Localization.LocalizedText LtOrbText;

		private System.Windows.Forms.RibbonTab ribbonTab2;
		private System.Windows.Forms.RibbonPanel ribbonPanel3;
		private System.Windows.Forms.RibbonButton ribbonButtonPrint;
		private System.Windows.Forms.RibbonButton ribbonButtonPrintPreview;
		private System.Windows.Forms.RibbonPanel ribbonPanel4;
		private System.Windows.Forms.RibbonButton ribbonButtonEditRecipePrintTemplates;
        private System.Windows.Forms.RibbonOrbMenuItem ribbonOrbMenuItemLogin;        
        private System.Windows.Forms.RibbonOrbMenuItem ribbonOrbMenuItemLogout;  
        private System.Windows.Forms.RibbonSeparator ribbonSeparator1;
        private System.Windows.Forms.RibbonOrbMenuItem ribbonOrbMenuItemSave;
        private System.Windows.Forms.RibbonOrbMenuItem ribbonOrbMenuItemLoad;
        private System.Windows.Forms.RibbonSeparator ribbonSeparator2;
		private System.Windows.Forms.RibbonPanel ribbonPanel5;
		private System.Windows.Forms.RibbonButton ribbonButtonProjectEngineringTool;
		private System.Windows.Forms.RibbonButton ribbonButtonS7Backup;
		private System.Windows.Forms.RibbonButton ribbonButtonSettings;
		private System.Windows.Forms.RibbonPanel ribbonPanelProcessTools;
		private System.Windows.Forms.RibbonButton ribbonButtonRecipeEditor;
		private System.Windows.Forms.RibbonButton ribbonButtonMaterialEditor;
        private System.Windows.Forms.RibbonPanel ribbonPanel2;
        private System.Windows.Forms.RibbonButton ribbonButtonPropertyWindow;
        private SeldaRio.Localization.LocalizedText ltUnsavedChanges;
        private System.Windows.Forms.RibbonButton ribbonButtonImport;
        private LocalizedText ltDataLoadError;
        private System.Windows.Forms.RibbonButton ribbonButtonAudit;
        private System.Windows.Forms.RibbonButton ribbonButtonOrbSettings;
        private System.Windows.Forms.RibbonSeparator ribbonSeparator3;

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.scMain = new System.Windows.Forms.SplitContainer();
            this.tvMain = new BatchConfigTreeView();
            this.paDetails = new System.Windows.Forms.Panel();
            this.tsEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.ribbonMain = new System.Windows.Forms.Ribbon();
            this.ribbonOrbMenuItemLogin = new System.Windows.Forms.RibbonOrbMenuItem();
            this.ribbonOrbMenuItemLogout = new System.Windows.Forms.RibbonOrbMenuItem();
            this.ribbonSeparator1 = new System.Windows.Forms.RibbonSeparator();
            this.ribbonOrbMenuItemSave = new System.Windows.Forms.RibbonOrbMenuItem();
            this.ribbonOrbMenuItemLoad = new System.Windows.Forms.RibbonOrbMenuItem();
            this.ribbonSeparator2 = new System.Windows.Forms.RibbonSeparator();
            this.ribbonOrbMenuItemExit = new System.Windows.Forms.RibbonOrbMenuItem();
            this.ribbonOrbOptionButtonAbout = new System.Windows.Forms.RibbonOrbOptionButton();
            this.ribbonOrbOptionButtonLanguage = new System.Windows.Forms.RibbonOrbOptionButton();
            this.ribbonTabEdit = new System.Windows.Forms.RibbonTab();
            this.ribbonPanelLogin = new System.Windows.Forms.RibbonPanel();
            this.ribbonButtonLogin = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonLogout = new System.Windows.Forms.RibbonButton();
            this.ribbonPanelEngineeringTools = new System.Windows.Forms.RibbonPanel();
            this.ribbonButtonRefresh = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonCommit = new System.Windows.Forms.RibbonButton();
            this.ribbonPanel2 = new System.Windows.Forms.RibbonPanel();
            this.ribbonButtonPropertyWindow = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonShowDragTree = new System.Windows.Forms.RibbonButton();
            this.ribbonTab2 = new System.Windows.Forms.RibbonTab();
            this.ribbonPanel3 = new System.Windows.Forms.RibbonPanel();
            this.ribbonButtonPrint = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonPrintPreview = new System.Windows.Forms.RibbonButton();
            this.ribbonPanel4 = new System.Windows.Forms.RibbonPanel();
            this.ribbonButtonEditRecipePrintTemplates = new System.Windows.Forms.RibbonButton();
            this.ribbonTab1 = new System.Windows.Forms.RibbonTab();
            this.ribbonPanelTools = new System.Windows.Forms.RibbonPanel();
            this.ribbonButtonReplaceTexts = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonCheckConfiguration = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonSettings = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonImport = new System.Windows.Forms.RibbonButton();
            this.ribbonPanelProcessTools = new System.Windows.Forms.RibbonPanel();
            this.ribbonButtonRecipeEditor = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonMaterialEditor = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonAudit = new System.Windows.Forms.RibbonButton();
            this.ribbonPanel5 = new System.Windows.Forms.RibbonPanel();
            this.ribbonButtonProjectEngineringTool = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonS7Backup = new System.Windows.Forms.RibbonButton();
            this.LtOrbText = new SeldaRio.Localization.LocalizedText();
            this.ltUnsavedChanges = new SeldaRio.Localization.LocalizedText();
            this.ltDataLoadError = new SeldaRio.Localization.LocalizedText();
            this.ribbonButtonOrbSettings = new System.Windows.Forms.RibbonButton();
            this.ribbonSeparator3 = new System.Windows.Forms.RibbonSeparator();
            ((System.ComponentModel.ISupportInitialize)(this.scMain)).BeginInit();
            this.scMain.Panel1.SuspendLayout();
            this.scMain.Panel2.SuspendLayout();
            this.scMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // scMain
            // 
            resources.ApplyResources(this.scMain, "scMain");
            this.scMain.Name = "scMain";
            // 
            // scMain.Panel1
            // 
            this.scMain.Panel1.Controls.Add(this.tvMain);
            // 
            // scMain.Panel2
            // 
            resources.ApplyResources(this.scMain.Panel2, "scMain.Panel2");
            this.scMain.Panel2.Controls.Add(this.paDetails);
            // 
            // tvMain
            // 
            this.tvMain.AllowDrop = true;
            this.tvMain.Data = null;
            this.tvMain.DataBindings.Add(new System.Windows.Forms.Binding("Font", global::WeldeNia.Properties.Settings.Default, "TreeViewFont", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            resources.ApplyResources(this.tvMain, "tvMain");
            this.tvMain.Font = global::WeldeNia.Properties.Settings.Default.TreeViewFont;
            this.tvMain.HideSelection = false;
            this.tvMain.iconSize = SeldaRio.BatchXpert.Forms.IconSizeType.Small;
            this.tvMain.InternalDragDropHandling = true;
            this.tvMain.Name = "tvMain";
            this.tvMain.BeginBulkUpdateEvent += new System.EventHandler(this.tvMain_BeginBulkUpdateEvent);
            this.tvMain.EndBulkUpdateEvent += new System.EventHandler(this.tvMain_EndBulkUpdateEvent);
            this.tvMain.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.tvMain_AfterSelect);
            // 
            // paDetails
            // 
            resources.ApplyResources(this.paDetails, "paDetails");
            this.paDetails.DataBindings.Add(new System.Windows.Forms.Binding("Font", global::WeldeNia.Properties.Settings.Default, "DetailViewFont", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.paDetails.Font = global::WeldeNia.Properties.Settings.Default.DetailViewFont;
            this.paDetails.Name = "paDetails";
            // 
            // tsEdit
            // 
            this.tsEdit.Name = "tsEdit";
            resources.ApplyResources(this.tsEdit, "tsEdit");
            // 
            // ribbonMain
            // 
            this.ribbonMain.CaptionBarVisible = false;
            this.ribbonMain.DataBindings.Add(new System.Windows.Forms.Binding("Font", global::WeldeNia.Properties.Settings.Default, "DetailViewFont", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.ribbonMain.DataBindings.Add(new System.Windows.Forms.Binding("RibbonTabFont", global::WeldeNia.Properties.Settings.Default, "RibbonTabFont", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.ribbonMain.Font = global::WeldeNia.Properties.Settings.Default.DetailViewFont;
            resources.ApplyResources(this.ribbonMain, "ribbonMain");
            this.ribbonMain.Minimized = false;
            this.ribbonMain.Name = "ribbonMain";
            // 
            // 
            // 
            this.ribbonMain.OrbDropDown.BorderRoundness = 8;
            this.ribbonMain.OrbDropDown.ContentButtonsMinWidth = 288;
            this.ribbonMain.OrbDropDown.ContentRecentItemsMinWidth = 0;
            this.ribbonMain.OrbDropDown.Location = ((System.Drawing.Point)(resources.GetObject("ribbonMain.OrbDropDown.Location")));
            this.ribbonMain.OrbDropDown.MenuItems.Add(this.ribbonOrbMenuItemLogin);
            this.ribbonMain.OrbDropDown.MenuItems.Add(this.ribbonOrbMenuItemLogout);
            this.ribbonMain.OrbDropDown.MenuItems.Add(this.ribbonSeparator1);
            this.ribbonMain.OrbDropDown.MenuItems.Add(this.ribbonOrbMenuItemSave);
            this.ribbonMain.OrbDropDown.MenuItems.Add(this.ribbonOrbMenuItemLoad);
            this.ribbonMain.OrbDropDown.MenuItems.Add(this.ribbonSeparator2);
            this.ribbonMain.OrbDropDown.MenuItems.Add(this.ribbonButtonOrbSettings);
            this.ribbonMain.OrbDropDown.MenuItems.Add(this.ribbonSeparator3);
            this.ribbonMain.OrbDropDown.MenuItems.Add(this.ribbonOrbMenuItemExit);
            this.ribbonMain.OrbDropDown.Name = "";
            this.ribbonMain.OrbDropDown.OptionItems.Add(this.ribbonOrbOptionButtonAbout);
            this.ribbonMain.OrbDropDown.OptionItems.Add(this.ribbonOrbOptionButtonLanguage);
            this.ribbonMain.OrbDropDown.Size = ((System.Drawing.Size)(resources.GetObject("ribbonMain.OrbDropDown.Size")));
            this.ribbonMain.OrbDropDown.TabIndex = ((int)(resources.GetObject("ribbonMain.OrbDropDown.TabIndex")));
            this.ribbonMain.OrbImage = null;
            this.ribbonMain.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013;
            this.ribbonMain.RibbonTabFont = global::WeldeNia.Properties.Settings.Default.RibbonTabFont;
            this.ribbonMain.Tabs.Add(this.ribbonTabEdit);
            this.ribbonMain.Tabs.Add(this.ribbonTab2);
            this.ribbonMain.Tabs.Add(this.ribbonTab1);
            this.ribbonMain.TabsMargin = new System.Windows.Forms.Padding(12, 2, 20, 0);
            this.ribbonMain.ThemeColor = System.Windows.Forms.RibbonTheme.Blue;
            // 
            // ribbonOrbMenuItemLogin
            // 
            this.ribbonOrbMenuItemLogin.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left;
            this.ribbonOrbMenuItemLogin.Image = ((System.Drawing.Image)(resources.GetObject("ribbonOrbMenuItemLogin.Image")));
            this.ribbonOrbMenuItemLogin.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonOrbMenuItemLogin.SmallImage")));
            resources.ApplyResources(this.ribbonOrbMenuItemLogin, "ribbonOrbMenuItemLogin");
            this.ribbonOrbMenuItemLogin.Click += new System.EventHandler(this.ribbonOrbMenuItemLogin_Click);
            // 
            // ribbonOrbMenuItemLogout
            // 
            this.ribbonOrbMenuItemLogout.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left;
            this.ribbonOrbMenuItemLogout.Image = ((System.Drawing.Image)(resources.GetObject("ribbonOrbMenuItemLogout.Image")));
            this.ribbonOrbMenuItemLogout.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonOrbMenuItemLogout.SmallImage")));
            resources.ApplyResources(this.ribbonOrbMenuItemLogout, "ribbonOrbMenuItemLogout");
            this.ribbonOrbMenuItemLogout.Click += new System.EventHandler(this.ribbonOrbMenuItemLogout_Click);
            // 
            // ribbonOrbMenuItemSave
            // 
            this.ribbonOrbMenuItemSave.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left;
            this.ribbonOrbMenuItemSave.Image = ((System.Drawing.Image)(resources.GetObject("ribbonOrbMenuItemSave.Image")));
            this.ribbonOrbMenuItemSave.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonOrbMenuItemSave.SmallImage")));
            resources.ApplyResources(this.ribbonOrbMenuItemSave, "ribbonOrbMenuItemSave");
            this.ribbonOrbMenuItemSave.Click += new System.EventHandler(this.ribbonOrbMenuItemSave_Click);
            // 
            // ribbonOrbMenuItemLoad
            // 
            this.ribbonOrbMenuItemLoad.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left;
            this.ribbonOrbMenuItemLoad.Image = ((System.Drawing.Image)(resources.GetObject("ribbonOrbMenuItemLoad.Image")));
            this.ribbonOrbMenuItemLoad.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonOrbMenuItemLoad.SmallImage")));
            resources.ApplyResources(this.ribbonOrbMenuItemLoad, "ribbonOrbMenuItemLoad");
            this.ribbonOrbMenuItemLoad.Click += new System.EventHandler(this.ribbonOrbMenuItemLoad_Click);
            // 
            // ribbonOrbMenuItemExit
            // 
            this.ribbonOrbMenuItemExit.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left;
            this.ribbonOrbMenuItemExit.Image = ((System.Drawing.Image)(resources.GetObject("ribbonOrbMenuItemExit.Image")));
            this.ribbonOrbMenuItemExit.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonOrbMenuItemExit.SmallImage")));
            resources.ApplyResources(this.ribbonOrbMenuItemExit, "ribbonOrbMenuItemExit");
            this.ribbonOrbMenuItemExit.Click += new System.EventHandler(this.ribbonOrbMenuItemExit_Click);
            // 
            // ribbonOrbOptionButtonAbout
            // 
            this.ribbonOrbOptionButtonAbout.Image = ((System.Drawing.Image)(resources.GetObject("ribbonOrbOptionButtonAbout.Image")));
            this.ribbonOrbOptionButtonAbout.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonOrbOptionButtonAbout.SmallImage")));
            resources.ApplyResources(this.ribbonOrbOptionButtonAbout, "ribbonOrbOptionButtonAbout");
            this.ribbonOrbOptionButtonAbout.Click += new System.EventHandler(this.ribbonOrbOptionButtonAbout_Click);
            // 
            // ribbonOrbOptionButtonLanguage
            // 
            this.ribbonOrbOptionButtonLanguage.DropDownArrowDirection = System.Windows.Forms.RibbonArrowDirection.Left;
            this.ribbonOrbOptionButtonLanguage.Image = ((System.Drawing.Image)(resources.GetObject("ribbonOrbOptionButtonLanguage.Image")));
            this.ribbonOrbOptionButtonLanguage.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonOrbOptionButtonLanguage.SmallImage")));
            resources.ApplyResources(this.ribbonOrbOptionButtonLanguage, "ribbonOrbOptionButtonLanguage");
            this.ribbonOrbOptionButtonLanguage.Click += new System.EventHandler(this.ribbonOrbOptionButtonLanguage_Click);
            // 
            // ribbonTabEdit
            // 
            this.ribbonTabEdit.Panels.Add(this.ribbonPanelLogin);
            this.ribbonTabEdit.Panels.Add(this.ribbonPanelEngineeringTools);
            this.ribbonTabEdit.Panels.Add(this.ribbonPanel2);
            resources.ApplyResources(this.ribbonTabEdit, "ribbonTabEdit");
            // 
            // ribbonPanelLogin
            // 
            this.ribbonPanelLogin.ButtonMoreVisible = false;
            this.ribbonPanelLogin.Items.Add(this.ribbonButtonLogin);
            this.ribbonPanelLogin.Items.Add(this.ribbonButtonLogout);
            resources.ApplyResources(this.ribbonPanelLogin, "ribbonPanelLogin");
            // 
            // ribbonButtonLogin
            // 
            this.ribbonButtonLogin.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonLogin.Image")));
            this.ribbonButtonLogin.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonLogin.SmallImage")));
            resources.ApplyResources(this.ribbonButtonLogin, "ribbonButtonLogin");
            this.ribbonButtonLogin.Click += new System.EventHandler(this.ribbonButtonLogin_Click);
            // 
            // ribbonButtonLogout
            // 
            this.ribbonButtonLogout.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonLogout.Image")));
            this.ribbonButtonLogout.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonLogout.SmallImage")));
            resources.ApplyResources(this.ribbonButtonLogout, "ribbonButtonLogout");
            this.ribbonButtonLogout.Click += new System.EventHandler(this.ribbonButtonLogout_Click);
            // 
            // ribbonPanelEngineeringTools
            // 
            this.ribbonPanelEngineeringTools.ButtonMoreVisible = false;
            this.ribbonPanelEngineeringTools.Items.Add(this.ribbonButtonRefresh);
            this.ribbonPanelEngineeringTools.Items.Add(this.ribbonButtonCommit);
            resources.ApplyResources(this.ribbonPanelEngineeringTools, "ribbonPanelEngineeringTools");
            // 
            // ribbonButtonRefresh
            // 
            this.ribbonButtonRefresh.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonRefresh.Image")));
            this.ribbonButtonRefresh.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonRefresh.SmallImage")));
            resources.ApplyResources(this.ribbonButtonRefresh, "ribbonButtonRefresh");
            this.ribbonButtonRefresh.Click += new System.EventHandler(this.ribbonButtonRefresh_Click);
            // 
            // ribbonButtonCommit
            // 
            this.ribbonButtonCommit.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonCommit.Image")));
            this.ribbonButtonCommit.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonCommit.SmallImage")));
            resources.ApplyResources(this.ribbonButtonCommit, "ribbonButtonCommit");
            this.ribbonButtonCommit.Click += new System.EventHandler(this.ribbonButtonCommit_Click);
            // 
            // ribbonPanel2
            // 
            this.ribbonPanel2.ButtonMoreEnabled = false;
            this.ribbonPanel2.ButtonMoreVisible = false;
            this.ribbonPanel2.Items.Add(this.ribbonButtonPropertyWindow);
            this.ribbonPanel2.Items.Add(this.ribbonButtonShowDragTree);
            resources.ApplyResources(this.ribbonPanel2, "ribbonPanel2");
            // 
            // ribbonButtonPropertyWindow
            // 
            this.ribbonButtonPropertyWindow.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonPropertyWindow.Image")));
            this.ribbonButtonPropertyWindow.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonPropertyWindow.SmallImage")));
            resources.ApplyResources(this.ribbonButtonPropertyWindow, "ribbonButtonPropertyWindow");
            this.ribbonButtonPropertyWindow.Click += new System.EventHandler(this.ribbonButtonPropertyWindow_Click);
            // 
            // ribbonButtonShowDragTree
            // 
            this.ribbonButtonShowDragTree.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonShowDragTree.Image")));
            this.ribbonButtonShowDragTree.MinimumSize = new System.Drawing.Size(80, 0);
            this.ribbonButtonShowDragTree.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonShowDragTree.SmallImage")));
            resources.ApplyResources(this.ribbonButtonShowDragTree, "ribbonButtonShowDragTree");
            this.ribbonButtonShowDragTree.Click += new System.EventHandler(this.ribbonButtonShowDragTree_Click);
            // 
            // ribbonTab2
            // 
            this.ribbonTab2.Panels.Add(this.ribbonPanel3);
            this.ribbonTab2.Panels.Add(this.ribbonPanel4);
            resources.ApplyResources(this.ribbonTab2, "ribbonTab2");
            // 
            // ribbonPanel3
            // 
            this.ribbonPanel3.ButtonMoreVisible = false;
            this.ribbonPanel3.Items.Add(this.ribbonButtonPrint);
            this.ribbonPanel3.Items.Add(this.ribbonButtonPrintPreview);
            resources.ApplyResources(this.ribbonPanel3, "ribbonPanel3");
            // 
            // ribbonButtonPrint
            // 
            this.ribbonButtonPrint.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonPrint.Image")));
            this.ribbonButtonPrint.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonPrint.SmallImage")));
            resources.ApplyResources(this.ribbonButtonPrint, "ribbonButtonPrint");
            this.ribbonButtonPrint.Click += new System.EventHandler(this.ribbonButtonPrint_Click);
            // 
            // ribbonButtonPrintPreview
            // 
            this.ribbonButtonPrintPreview.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonPrintPreview.Image")));
            this.ribbonButtonPrintPreview.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonPrintPreview.SmallImage")));
            resources.ApplyResources(this.ribbonButtonPrintPreview, "ribbonButtonPrintPreview");
            this.ribbonButtonPrintPreview.Click += new System.EventHandler(this.ribbonButtonPrintPreview_Click);
            // 
            // ribbonPanel4
            // 
            this.ribbonPanel4.ButtonMoreVisible = false;
            this.ribbonPanel4.Items.Add(this.ribbonButtonEditRecipePrintTemplates);
            resources.ApplyResources(this.ribbonPanel4, "ribbonPanel4");
            // 
            // ribbonButtonEditRecipePrintTemplates
            // 
            this.ribbonButtonEditRecipePrintTemplates.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonEditRecipePrintTemplates.Image")));
            this.ribbonButtonEditRecipePrintTemplates.MinimumSize = new System.Drawing.Size(120, 0);
            this.ribbonButtonEditRecipePrintTemplates.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonEditRecipePrintTemplates.SmallImage")));
            resources.ApplyResources(this.ribbonButtonEditRecipePrintTemplates, "ribbonButtonEditRecipePrintTemplates");
            this.ribbonButtonEditRecipePrintTemplates.Click += new System.EventHandler(this.ribbonButtonEditRecipePrintTemplates_Click);
            // 
            // ribbonTab1
            // 
            this.ribbonTab1.Panels.Add(this.ribbonPanelTools);
            this.ribbonTab1.Panels.Add(this.ribbonPanelProcessTools);
            this.ribbonTab1.Panels.Add(this.ribbonPanel5);
            resources.ApplyResources(this.ribbonTab1, "ribbonTab1");
            // 
            // ribbonPanelTools
            // 
            this.ribbonPanelTools.ButtonMoreVisible = false;
            this.ribbonPanelTools.Items.Add(this.ribbonButtonReplaceTexts);
            this.ribbonPanelTools.Items.Add(this.ribbonButtonCheckConfiguration);
            this.ribbonPanelTools.Items.Add(this.ribbonButtonSettings);
            this.ribbonPanelTools.Items.Add(this.ribbonButtonImport);
            resources.ApplyResources(this.ribbonPanelTools, "ribbonPanelTools");
            // 
            // ribbonButtonReplaceTexts
            // 
            this.ribbonButtonReplaceTexts.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonReplaceTexts.Image")));
            this.ribbonButtonReplaceTexts.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonReplaceTexts.SmallImage")));
            resources.ApplyResources(this.ribbonButtonReplaceTexts, "ribbonButtonReplaceTexts");
            this.ribbonButtonReplaceTexts.Click += new System.EventHandler(this.ribbonButtonReplaceTexts_Click);
            // 
            // ribbonButtonCheckConfiguration
            // 
            this.ribbonButtonCheckConfiguration.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonCheckConfiguration.Image")));
            this.ribbonButtonCheckConfiguration.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonCheckConfiguration.SmallImage")));
            resources.ApplyResources(this.ribbonButtonCheckConfiguration, "ribbonButtonCheckConfiguration");
            this.ribbonButtonCheckConfiguration.Click += new System.EventHandler(this.ribbonButtonCheckConfiguration_Click);
            // 
            // ribbonButtonSettings
            // 
            this.ribbonButtonSettings.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonSettings.Image")));
            this.ribbonButtonSettings.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonSettings.SmallImage")));
            resources.ApplyResources(this.ribbonButtonSettings, "ribbonButtonSettings");
            this.ribbonButtonSettings.Click += new System.EventHandler(this.ribbonButtonSettings_Click);
            // 
            // ribbonButtonImport
            // 
            this.ribbonButtonImport.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonImport.Image")));
            this.ribbonButtonImport.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonImport.SmallImage")));
            resources.ApplyResources(this.ribbonButtonImport, "ribbonButtonImport");
            this.ribbonButtonImport.Click += new System.EventHandler(this.ribbonButtonImport_Click);
            // 
            // ribbonPanelProcessTools
            // 
            this.ribbonPanelProcessTools.ButtonMoreEnabled = false;
            this.ribbonPanelProcessTools.ButtonMoreVisible = false;
            this.ribbonPanelProcessTools.Items.Add(this.ribbonButtonRecipeEditor);
            this.ribbonPanelProcessTools.Items.Add(this.ribbonButtonMaterialEditor);
            this.ribbonPanelProcessTools.Items.Add(this.ribbonButtonAudit);
            resources.ApplyResources(this.ribbonPanelProcessTools, "ribbonPanelProcessTools");
            // 
            // ribbonButtonRecipeEditor
            // 
            this.ribbonButtonRecipeEditor.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonRecipeEditor.Image")));
            this.ribbonButtonRecipeEditor.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonRecipeEditor.SmallImage")));
            resources.ApplyResources(this.ribbonButtonRecipeEditor, "ribbonButtonRecipeEditor");
            this.ribbonButtonRecipeEditor.Click += new System.EventHandler(this.ribbonButtonRecipeEditor_Click);
            // 
            // ribbonButtonMaterialEditor
            // 
            this.ribbonButtonMaterialEditor.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonMaterialEditor.Image")));
            this.ribbonButtonMaterialEditor.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonMaterialEditor.SmallImage")));
            resources.ApplyResources(this.ribbonButtonMaterialEditor, "ribbonButtonMaterialEditor");
            this.ribbonButtonMaterialEditor.Click += new System.EventHandler(this.ribbonButtonMaterialEditor_Click);
            // 
            // ribbonButtonAudit
            // 
            this.ribbonButtonAudit.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonAudit.Image")));
            this.ribbonButtonAudit.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonAudit.SmallImage")));
            resources.ApplyResources(this.ribbonButtonAudit, "ribbonButtonAudit");
            this.ribbonButtonAudit.Click += new System.EventHandler(this.RibbonButtonAudit_Click);
            // 
            // ribbonPanel5
            // 
            this.ribbonPanel5.ButtonMoreEnabled = false;
            this.ribbonPanel5.ButtonMoreVisible = false;
            this.ribbonPanel5.Items.Add(this.ribbonButtonProjectEngineringTool);
            this.ribbonPanel5.Items.Add(this.ribbonButtonS7Backup);
            resources.ApplyResources(this.ribbonPanel5, "ribbonPanel5");
            // 
            // ribbonButtonProjectEngineringTool
            // 
            this.ribbonButtonProjectEngineringTool.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonProjectEngineringTool.Image")));
            this.ribbonButtonProjectEngineringTool.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonProjectEngineringTool.SmallImage")));
            resources.ApplyResources(this.ribbonButtonProjectEngineringTool, "ribbonButtonProjectEngineringTool");
            this.ribbonButtonProjectEngineringTool.Click += new System.EventHandler(this.ribbonButtonProjectEngineringTool_Click);
            // 
            // ribbonButtonS7Backup
            // 
            this.ribbonButtonS7Backup.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonS7Backup.Image")));
            this.ribbonButtonS7Backup.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonS7Backup.SmallImage")));
            resources.ApplyResources(this.ribbonButtonS7Backup, "ribbonButtonS7Backup");
            this.ribbonButtonS7Backup.Click += new System.EventHandler(this.ribbonButtonS7Backup_Click);
            // 
            // LtOrbText
            // 
            resources.ApplyResources(this.LtOrbText, "LtOrbText");
            // 
            // ltUnsavedChanges
            // 
            resources.ApplyResources(this.ltUnsavedChanges, "ltUnsavedChanges");
            // 
            // ltDataLoadError
            // 
            resources.ApplyResources(this.ltDataLoadError, "ltDataLoadError");
            // 
            // ribbonButtonOrbSettings
            // 
            this.ribbonButtonOrbSettings.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonOrbSettings.Image")));
            this.ribbonButtonOrbSettings.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonOrbSettings.SmallImage")));
            resources.ApplyResources(this.ribbonButtonOrbSettings, "ribbonButtonOrbSettings");
            this.ribbonButtonOrbSettings.Click += new System.EventHandler(this.ribbonButtonSettings_Click);
            // 
            // MainForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.scMain);
            this.Controls.Add(this.ribbonMain);
            this.DataBindings.Add(new System.Windows.Forms.Binding("Font", global::WeldeNia.Properties.Settings.Default, "DetailViewFont", true, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged));
            this.Font = global::WeldeNia.Properties.Settings.Default.DetailViewFont;
            this.Name = "MainForm";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.MainForm_FormClosing);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.MainForm_FormClosed);
            this.Load += new System.EventHandler(this.MainForm_Load);
            this.scMain.Panel1.ResumeLayout(false);
            this.scMain.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.scMain)).EndInit();
            this.scMain.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

    }
}
