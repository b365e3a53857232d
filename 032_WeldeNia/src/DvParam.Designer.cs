namespace WeldeNia
{
    partial class DvParam
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.BindingSource bC_PARAMSBindingSource;
        private System.Windows.Forms.TextBox iDTextBox;
        private System.Windows.Forms.TextBox nOTextBox;
        private System.Windows.Forms.TextBox tEXT_0TextBox;
        private System.Windows.Forms.TextBox tEXT_1TextBox;
        private System.Windows.Forms.TextBox tEXT_2TextBox;

        private System.Windows.Forms.ComboBox bC_PARAM_TYPEComboBox;
        private System.Windows.Forms.ComboBox bC_PARAM_VISUComboBox;
        private System.Windows.Forms.BindingSource bCENGUNITSBindingSource;
        private System.Windows.Forms.Label bC_PARAM_TYPELabel;
        private System.Windows.Forms.Label label;
        private System.Windows.Forms.Label point;
        private System.Windows.Forms.Label labelText0;
        private System.Windows.Forms.Label labelText1;
        private System.Windows.Forms.Label labelText2;
        private System.Windows.Forms.Label size1;
        private System.Windows.Forms.TextBox cOMMENT_textBox;
        private SeldaRio.Localization.LocalizedText ltCopyParameters;
        private System.Windows.Forms.ToolTip toolTip;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.Panel panelValueControl;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Ribbon ribbonMain;
        private System.Windows.Forms.RibbonTab ribbonTabEdit;
        private System.Windows.Forms.RibbonPanel ribbonPanelParameters;
        private System.Windows.Forms.RibbonButton ribbonButtonCopyToParameters;
        private System.Windows.Forms.RibbonButton ribbonButtonCopyToRecipes;
        private SeldaRio.Localization.LocalizedText ltCopyRecipes;

        /// <summary>
        /// The ribbon panels that will be added to the form's ribbon.
        /// </summary>
        private System.Windows.Forms.RibbonPanel[] _EditRibbonPanels;

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvParam));
            this.bC_PARAM_TYPELabel = new System.Windows.Forms.Label();
            this.bC_PARAMSBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.iDTextBox = new System.Windows.Forms.TextBox();
            this.nOTextBox = new System.Windows.Forms.TextBox();
            this.tEXT_0TextBox = new System.Windows.Forms.TextBox();
            this.tEXT_1TextBox = new System.Windows.Forms.TextBox();
            this.tEXT_2TextBox = new System.Windows.Forms.TextBox();
            this.bC_PARAM_TYPEComboBox = new System.Windows.Forms.ComboBox();
            this.bC_PARAM_VISUComboBox = new System.Windows.Forms.ComboBox();
            this.bCENGUNITSBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.label = new System.Windows.Forms.Label();
            this.point = new System.Windows.Forms.Label();
            this.labelText0 = new System.Windows.Forms.Label();
            this.labelText1 = new System.Windows.Forms.Label();
            this.labelText2 = new System.Windows.Forms.Label();
            this.size1 = new System.Windows.Forms.Label();
            this.cOMMENT_textBox = new System.Windows.Forms.TextBox();
            this.ltCopyParameters = new SeldaRio.Localization.LocalizedText();
            this.toolTip = new System.Windows.Forms.ToolTip(this.components);
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.panelValueControl = new System.Windows.Forms.Panel();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.ltCopyRecipes = new SeldaRio.Localization.LocalizedText();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.ribbonMain = new System.Windows.Forms.Ribbon();
            this.ribbonTabEdit = new System.Windows.Forms.RibbonTab();
            this.ribbonPanelParameters = new System.Windows.Forms.RibbonPanel();
            this.ribbonButtonCopyToParameters = new System.Windows.Forms.RibbonButton();
            this.ribbonButtonCopyToRecipes = new System.Windows.Forms.RibbonButton();
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_PARAMSBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bCENGUNITSBindingSource)).BeginInit();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // bC_PARAM_TYPELabel
            // 
            resources.ApplyResources(this.bC_PARAM_TYPELabel, "bC_PARAM_TYPELabel");
            this.bC_PARAM_TYPELabel.Name = "bC_PARAM_TYPELabel";
            // 
            // bC_PARAMSBindingSource
            // 
            this.bC_PARAMSBindingSource.DataMember = "BC_PARAMS";
            this.bC_PARAMSBindingSource.DataSource = this.batchConfigDataSet;
            // 
            // iDTextBox
            // 
            this.iDTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_PARAMSBindingSource, "ID", true));
            resources.ApplyResources(this.iDTextBox, "iDTextBox");
            this.iDTextBox.Name = "iDTextBox";
            this.iDTextBox.ReadOnly = true;
            // 
            // nOTextBox
            // 
            this.nOTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_PARAMSBindingSource, "NO", true));
            resources.ApplyResources(this.nOTextBox, "nOTextBox");
            this.nOTextBox.Name = "nOTextBox";
            this.toolTip.SetToolTip(this.nOTextBox, resources.GetString("nOTextBox.ToolTip"));
            // 
            // tEXT_0TextBox
            // 
            this.tEXT_0TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_PARAMSBindingSource, "TEXT_0", true));
            resources.ApplyResources(this.tEXT_0TextBox, "tEXT_0TextBox");
            this.tEXT_0TextBox.Name = "tEXT_0TextBox";
            // 
            // tEXT_1TextBox
            // 
            this.tEXT_1TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_PARAMSBindingSource, "TEXT_1", true));
            resources.ApplyResources(this.tEXT_1TextBox, "tEXT_1TextBox");
            this.tEXT_1TextBox.Name = "tEXT_1TextBox";
            // 
            // tEXT_2TextBox
            // 
            this.tEXT_2TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_PARAMSBindingSource, "TEXT_2", true));
            resources.ApplyResources(this.tEXT_2TextBox, "tEXT_2TextBox");
            this.tEXT_2TextBox.Name = "tEXT_2TextBox";
            // 
            // bC_PARAM_TYPEComboBox
            // 
            this.bC_PARAM_TYPEComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.bC_PARAM_TYPEComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.bC_PARAM_TYPEComboBox, "bC_PARAM_TYPEComboBox");
            this.bC_PARAM_TYPEComboBox.Name = "bC_PARAM_TYPEComboBox";
            this.toolTip.SetToolTip(this.bC_PARAM_TYPEComboBox, resources.GetString("bC_PARAM_TYPEComboBox.ToolTip"));
            this.bC_PARAM_TYPEComboBox.SelectedIndexChanged += new System.EventHandler(this.bC_PARAM_TYPEComboBox_SelectedIndexChanged);
            // 
            // bC_PARAM_VISUComboBox
            // 
            this.bC_PARAM_VISUComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.bC_PARAM_VISUComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.bC_PARAM_VISUComboBox, "bC_PARAM_VISUComboBox");
            this.bC_PARAM_VISUComboBox.Name = "bC_PARAM_VISUComboBox";
            this.toolTip.SetToolTip(this.bC_PARAM_VISUComboBox, resources.GetString("bC_PARAM_VISUComboBox.ToolTip"));
            // 
            // bCENGUNITSBindingSource
            // 
            this.bCENGUNITSBindingSource.DataMember = "BC_ENG_UNITS";
            this.bCENGUNITSBindingSource.DataSource = this.batchConfigDataSet;
            // 
            // label
            // 
            resources.ApplyResources(this.label, "label");
            this.label.Name = "label";
            // 
            // point
            // 
            resources.ApplyResources(this.point, "point");
            this.point.Name = "point";
            // 
            // labelText0
            // 
            resources.ApplyResources(this.labelText0, "labelText0");
            this.labelText0.Name = "labelText0";
            // 
            // labelText1
            // 
            resources.ApplyResources(this.labelText1, "labelText1");
            this.labelText1.Name = "labelText1";
            // 
            // labelText2
            // 
            resources.ApplyResources(this.labelText2, "labelText2");
            this.labelText2.Name = "labelText2";
            // 
            // size1
            // 
            resources.ApplyResources(this.size1, "size1");
            this.size1.Name = "size1";
            // 
            // cOMMENT_textBox
            // 
            this.cOMMENT_textBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_PARAMSBindingSource, "COMMENT", true));
            resources.ApplyResources(this.cOMMENT_textBox, "cOMMENT_textBox");
            this.cOMMENT_textBox.Name = "cOMMENT_textBox";
            // 
            // ltCopyParameters
            // 
            resources.ApplyResources(this.ltCopyParameters, "ltCopyParameters");
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.tEXT_2TextBox);
            this.groupBox1.Controls.Add(this.labelText2);
            this.groupBox1.Controls.Add(this.tEXT_1TextBox);
            this.groupBox1.Controls.Add(this.labelText1);
            this.groupBox1.Controls.Add(this.tEXT_0TextBox);
            this.groupBox1.Controls.Add(this.labelText0);
            this.groupBox1.Controls.Add(this.nOTextBox);
            this.groupBox1.Controls.Add(this.point);
            this.groupBox1.Controls.Add(this.label);
            this.groupBox1.Controls.Add(this.iDTextBox);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.bC_PARAM_VISUComboBox);
            this.groupBox2.Controls.Add(this.size1);
            this.groupBox2.Controls.Add(this.bC_PARAM_TYPEComboBox);
            this.groupBox2.Controls.Add(this.bC_PARAM_TYPELabel);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.panelValueControl);
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // panelValueControl
            // 
            resources.ApplyResources(this.panelValueControl, "panelValueControl");
            this.panelValueControl.Name = "panelValueControl";
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.cOMMENT_textBox);
            resources.ApplyResources(this.groupBox4, "groupBox4");
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.TabStop = false;
            // 
            // ltCopyRecipes
            // 
            resources.ApplyResources(this.ltCopyRecipes, "ltCopyRecipes");
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.groupBox1);
            this.flowLayoutPanel1.Controls.Add(this.groupBox2);
            this.flowLayoutPanel1.Controls.Add(this.groupBox3);
            this.flowLayoutPanel1.Controls.Add(this.groupBox4);
            resources.ApplyResources(this.flowLayoutPanel1, "flowLayoutPanel1");
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            // 
            // ribbonMain
            // 
            this.ribbonMain.CaptionBarVisible = false;
            resources.ApplyResources(this.ribbonMain, "ribbonMain");
            this.ribbonMain.Minimized = false;
            this.ribbonMain.Name = "ribbonMain";
            // 
            // 
            // 
            this.ribbonMain.OrbDropDown.BorderRoundness = 8;
            this.ribbonMain.OrbDropDown.Location = ((System.Drawing.Point)(resources.GetObject("ribbonMain.OrbDropDown.Location")));
            this.ribbonMain.OrbDropDown.Name = "";
            this.ribbonMain.OrbDropDown.Size = ((System.Drawing.Size)(resources.GetObject("ribbonMain.OrbDropDown.Size")));
            this.ribbonMain.OrbDropDown.TabIndex = ((int)(resources.GetObject("ribbonMain.OrbDropDown.TabIndex")));
            this.ribbonMain.OrbImage = null;
            this.ribbonMain.OrbStyle = System.Windows.Forms.RibbonOrbStyle.Office_2013;
            this.ribbonMain.OrbVisible = false;
            this.ribbonMain.RibbonTabFont = new System.Drawing.Font("Trebuchet MS", 9F);
            this.ribbonMain.Tabs.Add(this.ribbonTabEdit);
            this.ribbonMain.TabsMargin = new System.Windows.Forms.Padding(12, 2, 20, 0);
            this.ribbonMain.ThemeColor = System.Windows.Forms.RibbonTheme.Blue;
            // 
            // ribbonTabEdit
            // 
            this.ribbonTabEdit.Panels.Add(this.ribbonPanelParameters);
            resources.ApplyResources(this.ribbonTabEdit, "ribbonTabEdit");
            // 
            // ribbonPanelParameters
            // 
            this.ribbonPanelParameters.ButtonMoreEnabled = false;
            this.ribbonPanelParameters.ButtonMoreVisible = false;
            this.ribbonPanelParameters.Items.Add(this.ribbonButtonCopyToParameters);
            this.ribbonPanelParameters.Items.Add(this.ribbonButtonCopyToRecipes);
            resources.ApplyResources(this.ribbonPanelParameters, "ribbonPanelParameters");
            // 
            // ribbonButtonCopyToParameters
            // 
            this.ribbonButtonCopyToParameters.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonCopyToParameters.Image")));
            this.ribbonButtonCopyToParameters.MinimumSize = new System.Drawing.Size(80, 0);
            this.ribbonButtonCopyToParameters.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonCopyToParameters.SmallImage")));
            resources.ApplyResources(this.ribbonButtonCopyToParameters, "ribbonButtonCopyToParameters");
            this.ribbonButtonCopyToParameters.Click += new System.EventHandler(this.buttonCopyToParameters_Click);
            // 
            // ribbonButtonCopyToRecipes
            // 
            this.ribbonButtonCopyToRecipes.Image = ((System.Drawing.Image)(resources.GetObject("ribbonButtonCopyToRecipes.Image")));
            this.ribbonButtonCopyToRecipes.MinimumSize = new System.Drawing.Size(80, 0);
            this.ribbonButtonCopyToRecipes.SmallImage = ((System.Drawing.Image)(resources.GetObject("ribbonButtonCopyToRecipes.SmallImage")));
            resources.ApplyResources(this.ribbonButtonCopyToRecipes, "ribbonButtonCopyToRecipes");
            this.ribbonButtonCopyToRecipes.Click += new System.EventHandler(this.ButtonCopyToRecipes_Click);
            // 
            // DvParam
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.flowLayoutPanel1);
            this.Controls.Add(this.ribbonMain);
            this.Name = "DvParam";
            this.Controls.SetChildIndex(this.ribbonMain, 0);
            this.Controls.SetChildIndex(this.flowLayoutPanel1, 0);
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_PARAMSBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bCENGUNITSBindingSource)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
