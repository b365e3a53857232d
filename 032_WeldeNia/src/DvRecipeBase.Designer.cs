namespace WeldeNia {
    partial class DvRecipeBase   {

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WeldeNia.DvRecipeBase));
            this.ribbonMain = new System.Windows.Forms.Ribbon();
            this.ribbonTabEdit = new System.Windows.Forms.RibbonTab();
            this.ribbonPanelRecipe = new System.Windows.Forms.RibbonPanel();
            this.ribbonButtonCopyRecipe = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonRemoveRecipe = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonStatus = new System.Windows.Forms.RibbonButton();
            this.ltRemoveRecipe = new SeldaRio.Localization.LocalizedText();
            this.ltCopyOf = new SeldaRio.Localization.LocalizedText();
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
            this.SuspendLayout();
            // 
            // ribbonMain
            // 
            this.ribbonMain.CaptionBarVisible = false;
            this.ribbonMain.Font = new System.Drawing.Font("Segoe UI", 9F);
            this.ribbonMain.Location = new System.Drawing.Point(0, 25);
            this.ribbonMain.Minimized = false;
            this.ribbonMain.Name = "ribbonMain";
            // 
            // 
            // 
            this.ribbonMain.OrbDropDown.BorderRoundness = 8;
            this.ribbonMain.OrbDropDown.Location = new System.Drawing.Point(0, 0);
            this.ribbonMain.OrbDropDown.Name = "";
            this.ribbonMain.OrbDropDown.Size = new System.Drawing.Size(527, 447);
            this.ribbonMain.OrbDropDown.TabIndex = 0;
            this.ribbonMain.OrbImage = null;
            this.ribbonMain.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013;
            this.ribbonMain.OrbVisible = false;
            this.ribbonMain.RibbonTabFont = new System.Drawing.Font("Trebuchet MS", 9F);
            this.ribbonMain.Size = new System.Drawing.Size(802, 131);
            this.ribbonMain.TabIndex = 2;
            this.ribbonMain.Tabs.Add(this.ribbonTabEdit);
            this.ribbonMain.TabsMargin = new System.Windows.Forms.Padding(12, 2, 20, 0);
            this.ribbonMain.Text = "ribbon1";
            this.ribbonMain.ThemeColor = System.Windows.Forms.RibbonTheme.Blue;
            this.ribbonMain.Visible = false;
            // 
            // ribbonTabEdit
            // 
            this.ribbonTabEdit.Panels.Add(this.ribbonPanelRecipe);
            this.ribbonTabEdit.Text = "Edit";
            // 
            // ribbonPanelRecipe
            // 
            this.ribbonPanelRecipe.ButtonMoreEnabled = false;
            this.ribbonPanelRecipe.ButtonMoreVisible = false;
            this.ribbonPanelRecipe.Items.Add(this.ribbonButtonCopyRecipe);
            this.ribbonPanelRecipe.Items.Add(this.ribbonButtonRemoveRecipe);
            this.ribbonPanelRecipe.Items.Add(this.ribbonButtonStatus);
            this.ribbonPanelRecipe.Text = "Recipe";
            // 
            // ribbonButtonCopyRecipe
            // 
            this.ribbonButtonCopyRecipe.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonCopyRecipe.Image")));
            this.ribbonButtonCopyRecipe.MinimumSize = new System.Drawing.Size(80, 0);
            this.ribbonButtonCopyRecipe.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonCopyRecipe.SmallImage")));
            this.ribbonButtonCopyRecipe.Text = "Copy Recipe";
            this.ribbonButtonCopyRecipe.Click += new System.EventHandler(this.RibbonButtonCopyRecipe_Click);
            // 
            // ribbonButtonRemoveRecipe
            // 
            this.ribbonButtonRemoveRecipe.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonRemoveRecipe.Image")));
            this.ribbonButtonRemoveRecipe.MinimumSize = new System.Drawing.Size(80, 0);
            this.ribbonButtonRemoveRecipe.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonRemoveRecipe.SmallImage")));
            this.ribbonButtonRemoveRecipe.Text = "Delete Recipe";
            this.ribbonButtonRemoveRecipe.Click += new System.EventHandler(this.RibbonButtonRemoveRecipe_Click);
            // 
            // ribbonButtonStatus
            // 
            this.ribbonButtonStatus.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonStatus.Image")));
            this.ribbonButtonStatus.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonStatus.SmallImage")));
            this.ribbonButtonStatus.Style = System.Windows.Forms.RibbonButtonStyle.DropDown;
            this.ribbonButtonStatus.Text = "Status Released";
            // 
            // ltRemoveRecipe
            // 
            this.ltRemoveRecipe.Text = "Do you want to proceed to delete the selected recipe?";
            // 
            // ltCopyOf
            // 
            this.ltCopyOf.Text = "Copy of";
            // 
            // DvRecipeBase
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.ribbonMain);
            this.Name = "DvRecipeBase";
            this.Controls.SetChildIndex(this.ribbonMain, 0);
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
            
        }
        #endregion

        public System.Windows.Forms.RibbonTab ribbonTabEdit;
        public System.Windows.Forms.RibbonPanel ribbonPanelRecipe;
        private System.Windows.Forms.RibbonButton ribbonButtonCopyRecipe;
        private System.Windows.Forms.RibbonButton ribbonButtonRemoveRecipe;
        private System.Windows.Forms.RibbonButton ribbonButtonStatus;
        private SeldaRio.Localization.LocalizedText ltRemoveRecipe;
        private SeldaRio.Localization.LocalizedText ltCopyOf;
        public System.Windows.Forms.Ribbon ribbonMain;


    }
}
