/*
 * Shows and edits one row of the BC_PROPERTIES table: its number, its text in three cultures, a
 * comment, an engineering unit and an enumeration. The designer code binds each text box to
 * bC_PROPERTIESBindingSource. It fills both combo boxes from the BC_ENG_UNITS and BC_ENUMS tables
 * of batchConfigDataSet. Init then retargets that source to the tree node's row and binds the
 * combo selections. Printing renders the control itself.
 */
using System.Drawing.Printing;
using System.Windows.Forms;
using SeldaRio.Forms.Printing;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.Forms;
using SeldaRio.BatchXpert.Reporting;

namespace WeldeNia
{
    /// <summary>
    ///  Property Data View  
    /// </summary>
    public class DvProperty : DvBase
    {

        #region Overrides 

        /// <summary>
        /// Always true, so the print command is offered for every property view.
        /// </summary>
        public override bool CanPrint
        {
            get { return true; }
        }

        public override PrintDocument PrintDocument
        {
            get { 
                // The print job is made from this control, titled with the tree node's text.
                return PrintHelper.PrintControl(this, Node.Text);
            }
        }

        #endregion 
        #region Constructor
        /// <summary>
        ///  Default Constructor 
        /// </summary>
        public DvProperty()
        {
            InitializeComponent();

            // Each caption takes a system culture's native name, in the same order as the TEXT_0,
            // TEXT_1 and TEXT_2 boxes below it.
            labelText0.Text = LanguageHelper.SystemCulture0.NativeName;
            labelText1.Text = LanguageHelper.SystemCulture1.NativeName;
            labelText2.Text = LanguageHelper.SystemCulture2.NativeName;
        }
        #endregion

        #region Dispose

        private System.ComponentModel.IContainer components;

        /// <summary>
        ///  Dispose Data 
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion

        #region Initialize 
        /// <summary>
        ///  Init 
        /// </summary>
        public override void Init(CustomTreeNode node)
        {
            base.Init(node);

            // The bound text boxes now edit the node's row instead of the dataset table the
            // designer set.
            bC_PROPERTIESBindingSource.DataSource = node.Row;
            // The lists' values are bound here, once the lists are set, as the parameter view's enumeration list is:
            // bound in the designer, Mono sets them when the view is shown, before it fills the lists, which then show
            // their first entries.
            this.bC_ENG_UNIT_TEXTComboBox.DataBindings.Add(new System.Windows.Forms.Binding("SelectedValue", this.bC_PROPERTIESBindingSource, "BC_ENG_UNIT_TEXT", true));
            // The unit box saves the unit's TEXT_0 string into the row. The enumeration box saves
            // the enumeration's NO.
            this.bC_ENUM_NOComboBox.DataBindings.Add(new System.Windows.Forms.Binding("SelectedValue", this.bC_PROPERTIESBindingSource, "BC_ENUM_NO", true));
        }

        #endregion

         #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvProperty));
            this.bC_PROPERTIESBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.nOTextBox = new System.Windows.Forms.TextBox();
            this.tEXT_0TextBox = new System.Windows.Forms.TextBox();
            this.tEXT_1TextBox = new System.Windows.Forms.TextBox();
            this.tEXT_2TextBox = new System.Windows.Forms.TextBox();
            this.bC_ENG_UNIT_TEXTComboBox = new System.Windows.Forms.ComboBox();
            this.bCENGUNITSBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.bC_ENUM_NOComboBox = new System.Windows.Forms.ComboBox();
            this.bCENUMSBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.textBox1 = new System.Windows.Forms.TextBox();
            this.label = new System.Windows.Forms.Label();
            this.labelText0 = new System.Windows.Forms.Label();
            this.labelText1 = new System.Windows.Forms.Label();
            this.labelText2 = new System.Windows.Forms.Label();
            this.point1 = new System.Windows.Forms.Label();
            this.size1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.cOMMENT_textBox = new System.Windows.Forms.TextBox();
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_PROPERTIESBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bCENGUNITSBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bCENUMSBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // bC_PROPERTIESBindingSource
            // 
            this.bC_PROPERTIESBindingSource.DataMember = "BC_PROPERTIES";
            this.bC_PROPERTIESBindingSource.DataSource = this.batchConfigDataSet;
            // 
            // nOTextBox
            // 
            this.nOTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_PROPERTIESBindingSource, "NO", true));
            resources.ApplyResources(this.nOTextBox, "nOTextBox");
            this.nOTextBox.Name = "nOTextBox";
            // 
            // tEXT_0TextBox
            // 
            this.tEXT_0TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_PROPERTIESBindingSource, "TEXT_0", true));
            resources.ApplyResources(this.tEXT_0TextBox, "tEXT_0TextBox");
            this.tEXT_0TextBox.Name = "tEXT_0TextBox";
            // 
            // tEXT_1TextBox
            // 
            this.tEXT_1TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_PROPERTIESBindingSource, "TEXT_1", true));
            resources.ApplyResources(this.tEXT_1TextBox, "tEXT_1TextBox");
            this.tEXT_1TextBox.Name = "tEXT_1TextBox";
            // 
            // tEXT_2TextBox
            // 
            this.tEXT_2TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_PROPERTIESBindingSource, "TEXT_2", true));
            resources.ApplyResources(this.tEXT_2TextBox, "tEXT_2TextBox");
            this.tEXT_2TextBox.Name = "tEXT_2TextBox";
            // 
            // bC_ENG_UNIT_TEXTComboBox
            // 
            this.bC_ENG_UNIT_TEXTComboBox.DataSource = this.bCENGUNITSBindingSource;
            this.bC_ENG_UNIT_TEXTComboBox.DisplayMember = "TEXT_0";
            this.bC_ENG_UNIT_TEXTComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.bC_ENG_UNIT_TEXTComboBox, "bC_ENG_UNIT_TEXTComboBox");
            this.bC_ENG_UNIT_TEXTComboBox.Name = "bC_ENG_UNIT_TEXTComboBox";
            this.bC_ENG_UNIT_TEXTComboBox.ValueMember = "TEXT_0";
            // 
            // bCENGUNITSBindingSource
            // 
            this.bCENGUNITSBindingSource.DataMember = "BC_ENG_UNITS";
            this.bCENGUNITSBindingSource.DataSource = this.batchConfigDataSet;
            // 
            // bC_ENUM_NOComboBox
            // 
            this.bC_ENUM_NOComboBox.DataSource = this.bCENUMSBindingSource;
            this.bC_ENUM_NOComboBox.DisplayMember = "TEXT_0";
            this.bC_ENUM_NOComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.bC_ENUM_NOComboBox, "bC_ENUM_NOComboBox");
            this.bC_ENUM_NOComboBox.Name = "bC_ENUM_NOComboBox";
            this.bC_ENUM_NOComboBox.ValueMember = "NO";
            // 
            // bCENUMSBindingSource
            // 
            this.bCENUMSBindingSource.DataMember = "BC_ENUMS";
            this.bCENUMSBindingSource.DataSource = this.batchConfigDataSet;
            // 
            // textBox1
            // 
            this.textBox1.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_PROPERTIESBindingSource, "ID", true));
            resources.ApplyResources(this.textBox1, "textBox1");
            this.textBox1.Name = "textBox1";
            this.textBox1.ReadOnly = true;
            // 
            // label
            // 
            resources.ApplyResources(this.label, "label");
            this.label.Name = "label";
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
            // point1
            // 
            resources.ApplyResources(this.point1, "point1");
            this.point1.Name = "point1";
            // 
            // size1
            // 
            resources.ApplyResources(this.size1, "size1");
            this.size1.Name = "size1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // cOMMENT_textBox
            // 
            this.cOMMENT_textBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_PROPERTIESBindingSource, "COMMENT", true));
            resources.ApplyResources(this.cOMMENT_textBox, "cOMMENT_textBox");
            this.cOMMENT_textBox.Name = "cOMMENT_textBox";
            // 
            // DvProperty
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.label4);
            this.Controls.Add(this.cOMMENT_textBox);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.textBox1);
            this.Controls.Add(this.label);
            this.Controls.Add(this.nOTextBox);
            this.Controls.Add(this.labelText0);
            this.Controls.Add(this.tEXT_0TextBox);
            this.Controls.Add(this.labelText1);
            this.Controls.Add(this.tEXT_1TextBox);
            this.Controls.Add(this.labelText2);
            this.Controls.Add(this.tEXT_2TextBox);
            this.Controls.Add(this.point1);
            this.Controls.Add(this.bC_ENG_UNIT_TEXTComboBox);
            this.Controls.Add(this.size1);
            this.Controls.Add(this.bC_ENUM_NOComboBox);
            this.Name = "DvProperty";
            this.Controls.SetChildIndex(this.bC_ENUM_NOComboBox, 0);
            this.Controls.SetChildIndex(this.size1, 0);
            this.Controls.SetChildIndex(this.bC_ENG_UNIT_TEXTComboBox, 0);
            this.Controls.SetChildIndex(this.point1, 0);
            this.Controls.SetChildIndex(this.tEXT_2TextBox, 0);
            this.Controls.SetChildIndex(this.labelText2, 0);
            this.Controls.SetChildIndex(this.tEXT_1TextBox, 0);
            this.Controls.SetChildIndex(this.labelText1, 0);
            this.Controls.SetChildIndex(this.tEXT_0TextBox, 0);
            this.Controls.SetChildIndex(this.labelText0, 0);
            this.Controls.SetChildIndex(this.nOTextBox, 0);
            this.Controls.SetChildIndex(this.label, 0);
            this.Controls.SetChildIndex(this.textBox1, 0);
            this.Controls.SetChildIndex(this.label2, 0);
            this.Controls.SetChildIndex(this.cOMMENT_textBox, 0);
            this.Controls.SetChildIndex(this.label4, 0);
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_PROPERTIESBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bCENGUNITSBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bCENUMSBindingSource)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        /// <summary>
        /// Every bound text box reads from and writes to this source, as do both combo selections.
        /// </summary>
        private System.Windows.Forms.BindingSource bC_PROPERTIESBindingSource;
        private System.Windows.Forms.TextBox nOTextBox;
        private System.Windows.Forms.TextBox tEXT_0TextBox;
        private System.Windows.Forms.TextBox tEXT_1TextBox;
        private System.Windows.Forms.TextBox tEXT_2TextBox;
        private System.Windows.Forms.ComboBox bC_ENG_UNIT_TEXTComboBox;
        private System.Windows.Forms.ComboBox bC_ENUM_NOComboBox;
        /// <summary>
        /// These fill the two combo lists, and each keeps the dataset as its source.
        /// </summary>
        private System.Windows.Forms.BindingSource bCENGUNITSBindingSource;
        private System.Windows.Forms.BindingSource bCENUMSBindingSource;
        private System.Windows.Forms.Label label;
        private System.Windows.Forms.Label labelText0;
        private System.Windows.Forms.Label labelText1;
        private System.Windows.Forms.Label labelText2;
        private System.Windows.Forms.Label point1;
        private System.Windows.Forms.Label size1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox cOMMENT_textBox;
        /// <summary>
        /// Shows the row's ID and is read-only.
        /// </summary>
        private System.Windows.Forms.TextBox textBox1;
    }
}
