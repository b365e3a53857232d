using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia {
    public class DvDetailDigital : DvBase {
        /// <summary>
        /// Erforderliche Designervariable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.BindingSource bc_BindingSource;
        private System.Windows.Forms.TextBox nOTextBox;
        private System.Windows.Forms.TextBox tEXT_0TextBox;
        private System.Windows.Forms.TextBox tEXT_1TextBox;
        private System.Windows.Forms.Label label;
        private System.Windows.Forms.Label LabelText0;
        private System.Windows.Forms.Label LabelText1;
        private System.Windows.Forms.Label LabelText2;
        private System.Windows.Forms.TextBox tEXT_2TextBox;
        private SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_ACTTableAdapter bC_CMTableAdapter;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox Symbol_textBox;
        private System.Windows.Forms.ToolStrip toolStripNavigator;
        private System.Windows.Forms.ToolStripButton toolStripButtonFirst;
        private System.Windows.Forms.ToolStripButton toolStripButtonPrev;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripTextBox toolStripTextBoxCurrent;
        private System.Windows.Forms.ToolStripLabel toolStripLabelCount;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripButton toolStripButtonNext;
        private System.Windows.Forms.ToolStripButton toolStripButtonLast;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator3;
        private System.Windows.Forms.ToolStripButton toolStripButtonRemove;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.DataGridView dataGridViewControlModules;
        private SeldaRio.Forms.AdvancedBindingNavigator advancedBindingNavigator1;
        private SeldaRio.Forms.AdvancedBindingNavigator.ErrorHandledToolStripButton bindingNavigatorAddNewItem;
        private System.Windows.Forms.ToolStripLabel bindingNavigatorCountItem;
        private SeldaRio.Forms.AdvancedBindingNavigator.ErrorHandledToolStripButton bindingNavigatorDeleteItem;
        private System.Windows.Forms.ToolStripButton bindingNavigatorMoveFirstItem;
        private System.Windows.Forms.ToolStripButton bindingNavigatorMovePreviousItem;
        private System.Windows.Forms.ToolStripSeparator bindingNavigatorSeparator;
        private System.Windows.Forms.ToolStripTextBox bindingNavigatorPositionItem;
        private System.Windows.Forms.ToolStripSeparator bindingNavigatorSeparator1;
        private System.Windows.Forms.ToolStripButton bindingNavigatorMoveNextItem;
        private System.Windows.Forms.ToolStripButton bindingNavigatorMoveLastItem;
        private System.Windows.Forms.ToolStripSeparator bindingNavigatorSeparator2;
        private System.Windows.Forms.BindingSource bc_CM_bindingSource;
        private System.Windows.Forms.DataGridViewTextBoxColumn PLCNo_Column;
        private System.Windows.Forms.DataGridViewTextBoxColumn UnitNo_Column;
        private System.Windows.Forms.DataGridViewTextBoxColumn Tag_Column;
        private System.Windows.Forms.DataGridViewTextBoxColumn Text_Column;
        private System.Windows.Forms.ToolStripDropDownButton toolStripDropDownButtonAssignToUnit;
        private System.Windows.Forms.ToolStripMenuItem dummyToolStripMenuItem;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.GroupBox groupBox3;
        public System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ToolTip toolTip;
        private System.Windows.Forms.TextBox textBoxPLCNo;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox comment_textBox;
        public override bool CanPrint { get { return true; } }
        public override System.Drawing.Printing.PrintDocument PrintDocument {
            get {
                this.Text = Node.Text;
                return SeldaRio.Forms.Printing.PrintHelper.PrintControl(this);
            }
        }

        private Dictionary<string, int> ImageMap = new Dictionary<string, int>();

        public DvDetailDigital()
        {
            InitializeComponent();
            Navigator.Visible = false;
            LabelText0.Text = LanguageHelper.SystemCulture0.NativeName;
            LabelText1.Text = LanguageHelper.SystemCulture1.NativeName;
            LabelText2.Text = LanguageHelper.SystemCulture2.NativeName;
        }

        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        public override void Init(CustomTreeNode node)
        {
            base.Init(node);
            bc_BindingSource.DataSource = node.Row;
            toolStripLabelCount.Text = node.Row.Table.Compute("max([NO])", string.Empty).ToString();
            toolStripTextBoxCurrent.Text = node.Row["NO"].ToString();
            toolStripNavigator.Enabled = Node.CanEdit();
            toolStripDropDownButtonAssignToUnit.Enabled = Node.CanEdit();
            textBoxPLCNo.Text = node.Row["BC_PLC_NO"].ToString();
            if (node.Parent == null)
            {
                toolStripNavigator.Enabled = false;
            }
            if (node.TreeView == null)
            {
                toolStripNavigator.Enabled = false;
            }
            bc_CM_bindingSource.DataSource = InitControlModuleTable(batchConfigDataSet.BC_UNIT_CM.Select(
                string.Format("MOD_PLC_NO = {0} AND MOD_NO = {1} AND MOD_TYPE = '{2}'",
                    node.Row["BC_PLC_NO"], node.Row["NO"], node.Row.Table.TableName.Remove(0, 3).ToUpper())));
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary>
        /// Erforderliche Methode für die Designerunterstützung.
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent() {
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WeldeNia.DvDetailDigital));
			this.bc_BindingSource = new System.Windows.Forms.BindingSource(this.components);
			this.nOTextBox = new System.Windows.Forms.TextBox();
			this.tEXT_0TextBox = new System.Windows.Forms.TextBox();
			this.tEXT_1TextBox = new System.Windows.Forms.TextBox();
			this.tEXT_2TextBox = new System.Windows.Forms.TextBox();
			this.label = new System.Windows.Forms.Label();
			this.LabelText0 = new System.Windows.Forms.Label();
			this.LabelText1 = new System.Windows.Forms.Label();
			this.LabelText2 = new System.Windows.Forms.Label();
			this.comment_textBox = new System.Windows.Forms.TextBox();
			this.bC_CMTableAdapter = new SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_ACTTableAdapter();
			this.label3 = new System.Windows.Forms.Label();
			this.Symbol_textBox = new System.Windows.Forms.TextBox();
			this.toolStripNavigator = new System.Windows.Forms.ToolStrip();
			this.toolStripButtonFirst = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonPrev = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripTextBoxCurrent = new System.Windows.Forms.ToolStripTextBox();
			this.toolStripLabelCount = new System.Windows.Forms.ToolStripLabel();
			this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripButtonNext = new System.Windows.Forms.ToolStripButton();
			this.toolStripButtonLast = new System.Windows.Forms.ToolStripButton();
			this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripButtonRemove = new System.Windows.Forms.ToolStripButton();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.dataGridViewControlModules = new System.Windows.Forms.DataGridView();
			this.PLCNo_Column = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.UnitNo_Column = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Tag_Column = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.Text_Column = new System.Windows.Forms.DataGridViewTextBoxColumn();
			this.bc_CM_bindingSource = new System.Windows.Forms.BindingSource(this.components);
			this.advancedBindingNavigator1 = new SeldaRio.Forms.AdvancedBindingNavigator(this.components);
			this.bindingNavigatorAddNewItem = new SeldaRio.Forms.AdvancedBindingNavigator.ErrorHandledToolStripButton();
			this.bindingNavigatorCountItem = new System.Windows.Forms.ToolStripLabel();
			this.bindingNavigatorDeleteItem = new SeldaRio.Forms.AdvancedBindingNavigator.ErrorHandledToolStripButton();
			this.bindingNavigatorMoveFirstItem = new System.Windows.Forms.ToolStripButton();
			this.bindingNavigatorMovePreviousItem = new System.Windows.Forms.ToolStripButton();
			this.bindingNavigatorSeparator = new System.Windows.Forms.ToolStripSeparator();
			this.bindingNavigatorPositionItem = new System.Windows.Forms.ToolStripTextBox();
			this.bindingNavigatorSeparator1 = new System.Windows.Forms.ToolStripSeparator();
			this.bindingNavigatorMoveNextItem = new System.Windows.Forms.ToolStripButton();
			this.bindingNavigatorMoveLastItem = new System.Windows.Forms.ToolStripButton();
			this.bindingNavigatorSeparator2 = new System.Windows.Forms.ToolStripSeparator();
			this.toolStripDropDownButtonAssignToUnit = new System.Windows.Forms.ToolStripDropDownButton();
			this.dummyToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.textBoxPLCNo = new System.Windows.Forms.TextBox();
			this.label1 = new System.Windows.Forms.Label();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.panel1 = new System.Windows.Forms.Panel();
			this.toolTip = new System.Windows.Forms.ToolTip(this.components);
			((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.bc_BindingSource)).BeginInit();
			this.toolStripNavigator.SuspendLayout();
			this.groupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewControlModules)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.bc_CM_bindingSource)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.advancedBindingNavigator1)).BeginInit();
			this.advancedBindingNavigator1.SuspendLayout();
			this.groupBox2.SuspendLayout();
			this.groupBox3.SuspendLayout();
			this.panel1.SuspendLayout();
			this.SuspendLayout();
			// 
			// bc_BindingSource
			// 
			this.bc_BindingSource.DataMember = "BC_ACT";
			this.bc_BindingSource.DataSource = this.batchConfigDataSet;
			// 
			// nOTextBox
			// 
			this.nOTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bc_BindingSource, "NO", true));
			resources.ApplyResources(this.nOTextBox, "nOTextBox");
			this.nOTextBox.Name = "nOTextBox";
			this.toolTip.SetToolTip(this.nOTextBox, resources.GetString("nOTextBox.ToolTip"));
			// 
			// tEXT_0TextBox
			// 
			this.tEXT_0TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bc_BindingSource, "TEXT_0", true));
			resources.ApplyResources(this.tEXT_0TextBox, "tEXT_0TextBox");
			this.tEXT_0TextBox.Name = "tEXT_0TextBox";
			// 
			// tEXT_1TextBox
			// 
			this.tEXT_1TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bc_BindingSource, "TEXT_1", true));
			resources.ApplyResources(this.tEXT_1TextBox, "tEXT_1TextBox");
			this.tEXT_1TextBox.Name = "tEXT_1TextBox";
			// 
			// tEXT_2TextBox
			// 
			this.tEXT_2TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bc_BindingSource, "TEXT_2", true));
			resources.ApplyResources(this.tEXT_2TextBox, "tEXT_2TextBox");
			this.tEXT_2TextBox.Name = "tEXT_2TextBox";
			// 
			// label
			// 
			resources.ApplyResources(this.label, "label");
			this.label.Name = "label";
			// 
			// LabelText0
			// 
			resources.ApplyResources(this.LabelText0, "LabelText0");
			this.LabelText0.Name = "LabelText0";
			// 
			// LabelText1
			// 
			resources.ApplyResources(this.LabelText1, "LabelText1");
			this.LabelText1.Name = "LabelText1";
			// 
			// LabelText2
			// 
			resources.ApplyResources(this.LabelText2, "LabelText2");
			this.LabelText2.Name = "LabelText2";
			// 
			// comment_textBox
			// 
			this.comment_textBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bc_BindingSource, "COMMENT", true));
			resources.ApplyResources(this.comment_textBox, "comment_textBox");
			this.comment_textBox.Name = "comment_textBox";
			this.toolTip.SetToolTip(this.comment_textBox, resources.GetString("comment_textBox.ToolTip"));
			// 
			// bC_CMTableAdapter
			// 
			this.bC_CMTableAdapter.ClearBeforeFill = true;
			// 
			// label3
			// 
			resources.ApplyResources(this.label3, "label3");
			this.label3.Name = "label3";
			// 
			// Symbol_textBox
			// 
			this.Symbol_textBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bc_BindingSource, "CODE", true));
			resources.ApplyResources(this.Symbol_textBox, "Symbol_textBox");
			this.Symbol_textBox.Name = "Symbol_textBox";
			this.toolTip.SetToolTip(this.Symbol_textBox, resources.GetString("Symbol_textBox.ToolTip"));
			// 
			// toolStripNavigator
			// 
			this.toolStripNavigator.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonFirst,
            this.toolStripButtonPrev,
            this.toolStripSeparator1,
            this.toolStripTextBoxCurrent,
            this.toolStripLabelCount,
            this.toolStripSeparator2,
            this.toolStripButtonNext,
            this.toolStripButtonLast,
            this.toolStripSeparator3,
            this.toolStripButtonRemove});
			resources.ApplyResources(this.toolStripNavigator, "toolStripNavigator");
			this.toolStripNavigator.Name = "toolStripNavigator";
			// 
			// toolStripButtonFirst
			// 
			this.toolStripButtonFirst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.toolStripButtonFirst, "toolStripButtonFirst");
			this.toolStripButtonFirst.Name = "toolStripButtonFirst";
			this.toolStripButtonFirst.Click += new System.EventHandler(this.toolStripButtonFirst_Click);
			// 
			// toolStripButtonPrev
			// 
			this.toolStripButtonPrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.toolStripButtonPrev, "toolStripButtonPrev");
			this.toolStripButtonPrev.Name = "toolStripButtonPrev";
			this.toolStripButtonPrev.Click += new System.EventHandler(this.toolStripButtonPrev_Click);
			// 
			// toolStripSeparator1
			// 
			this.toolStripSeparator1.Name = "toolStripSeparator1";
			resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
			// 
			// toolStripTextBoxCurrent
			// 
			resources.ApplyResources(this.toolStripTextBoxCurrent, "toolStripTextBoxCurrent");
			this.toolStripTextBoxCurrent.Name = "toolStripTextBoxCurrent";
			this.toolStripTextBoxCurrent.LostFocus += new System.EventHandler(this.toolStripTextBoxCurrent_FocusLost);
			this.toolStripTextBoxCurrent.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.toolStripTextBoxCurrent_KeyPress);
			// 
			// toolStripLabelCount
			// 
			this.toolStripLabelCount.Name = "toolStripLabelCount";
			resources.ApplyResources(this.toolStripLabelCount, "toolStripLabelCount");
			// 
			// toolStripSeparator2
			// 
			this.toolStripSeparator2.Name = "toolStripSeparator2";
			resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
			// 
			// toolStripButtonNext
			// 
			this.toolStripButtonNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.toolStripButtonNext, "toolStripButtonNext");
			this.toolStripButtonNext.Name = "toolStripButtonNext";
			this.toolStripButtonNext.Click += new System.EventHandler(this.toolStripButtonNext_Click);
			// 
			// toolStripButtonLast
			// 
			this.toolStripButtonLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.toolStripButtonLast, "toolStripButtonLast");
			this.toolStripButtonLast.Name = "toolStripButtonLast";
			this.toolStripButtonLast.Click += new System.EventHandler(this.toolStripButtonLast_Click);
			// 
			// toolStripSeparator3
			// 
			this.toolStripSeparator3.Name = "toolStripSeparator3";
			resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
			// 
			// toolStripButtonRemove
			// 
			this.toolStripButtonRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.toolStripButtonRemove, "toolStripButtonRemove");
			this.toolStripButtonRemove.Name = "toolStripButtonRemove";
			this.toolStripButtonRemove.Click += new System.EventHandler(this.toolStripButtonRemove_Click);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.dataGridViewControlModules);
			this.groupBox1.Controls.Add(this.advancedBindingNavigator1);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// dataGridViewControlModules
			// 
			this.dataGridViewControlModules.AllowUserToAddRows = false;
			this.dataGridViewControlModules.AutoGenerateColumns = false;
			this.dataGridViewControlModules.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.dataGridViewControlModules.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.PLCNo_Column,
            this.UnitNo_Column,
            this.Tag_Column,
            this.Text_Column});
			this.dataGridViewControlModules.DataSource = this.bc_CM_bindingSource;
			resources.ApplyResources(this.dataGridViewControlModules, "dataGridViewControlModules");
			this.dataGridViewControlModules.Name = "dataGridViewControlModules";
			this.dataGridViewControlModules.RowHeadersVisible = false;
			this.dataGridViewControlModules.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
			// 
			// PLCNo_Column
			// 
			this.PLCNo_Column.DataPropertyName = "PLCNo";
			resources.ApplyResources(this.PLCNo_Column, "PLCNo_Column");
			this.PLCNo_Column.Name = "PLCNo_Column";
			this.PLCNo_Column.ReadOnly = true;
			// 
			// UnitNo_Column
			// 
			this.UnitNo_Column.DataPropertyName = "UnitNo";
			resources.ApplyResources(this.UnitNo_Column, "UnitNo_Column");
			this.UnitNo_Column.Name = "UnitNo_Column";
			this.UnitNo_Column.ReadOnly = true;
			// 
			// Tag_Column
			// 
			this.Tag_Column.DataPropertyName = "Tag";
			resources.ApplyResources(this.Tag_Column, "Tag_Column");
			this.Tag_Column.Name = "Tag_Column";
			this.Tag_Column.ReadOnly = true;
			// 
			// Text_Column
			// 
			this.Text_Column.DataPropertyName = "Description";
			resources.ApplyResources(this.Text_Column, "Text_Column");
			this.Text_Column.Name = "Text_Column";
			this.Text_Column.ReadOnly = true;
			// 
			// advancedBindingNavigator1
			// 
			this.advancedBindingNavigator1.AddNewItem = this.bindingNavigatorAddNewItem;
			this.advancedBindingNavigator1.BindingSource = this.bc_CM_bindingSource;
			this.advancedBindingNavigator1.CountItem = this.bindingNavigatorCountItem;
			this.advancedBindingNavigator1.DeleteItem = this.bindingNavigatorDeleteItem;
			this.advancedBindingNavigator1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.bindingNavigatorMoveFirstItem,
            this.bindingNavigatorMovePreviousItem,
            this.bindingNavigatorSeparator,
            this.bindingNavigatorPositionItem,
            this.bindingNavigatorCountItem,
            this.bindingNavigatorSeparator1,
            this.bindingNavigatorMoveNextItem,
            this.bindingNavigatorMoveLastItem,
            this.bindingNavigatorSeparator2,
            this.bindingNavigatorAddNewItem,
            this.bindingNavigatorDeleteItem,
            this.toolStripDropDownButtonAssignToUnit});
			resources.ApplyResources(this.advancedBindingNavigator1, "advancedBindingNavigator1");
			this.advancedBindingNavigator1.MoveFirstItem = this.bindingNavigatorMoveFirstItem;
			this.advancedBindingNavigator1.MoveLastItem = this.bindingNavigatorMoveLastItem;
			this.advancedBindingNavigator1.MoveNextItem = this.bindingNavigatorMoveNextItem;
			this.advancedBindingNavigator1.MovePreviousItem = this.bindingNavigatorMovePreviousItem;
			this.advancedBindingNavigator1.Name = "advancedBindingNavigator1";
			this.advancedBindingNavigator1.PositionItem = this.bindingNavigatorPositionItem;
			// 
			// bindingNavigatorAddNewItem
			// 
			this.bindingNavigatorAddNewItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.bindingNavigatorAddNewItem, "bindingNavigatorAddNewItem");
			this.bindingNavigatorAddNewItem.Name = "bindingNavigatorAddNewItem";
			// 
			// bindingNavigatorCountItem
			// 
			this.bindingNavigatorCountItem.Name = "bindingNavigatorCountItem";
			resources.ApplyResources(this.bindingNavigatorCountItem, "bindingNavigatorCountItem");
			// 
			// bindingNavigatorDeleteItem
			// 
			this.bindingNavigatorDeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.bindingNavigatorDeleteItem, "bindingNavigatorDeleteItem");
			this.bindingNavigatorDeleteItem.Name = "bindingNavigatorDeleteItem";
			// 
			// bindingNavigatorMoveFirstItem
			// 
			this.bindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.bindingNavigatorMoveFirstItem, "bindingNavigatorMoveFirstItem");
			this.bindingNavigatorMoveFirstItem.Name = "bindingNavigatorMoveFirstItem";
			// 
			// bindingNavigatorMovePreviousItem
			// 
			this.bindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.bindingNavigatorMovePreviousItem, "bindingNavigatorMovePreviousItem");
			this.bindingNavigatorMovePreviousItem.Name = "bindingNavigatorMovePreviousItem";
			// 
			// bindingNavigatorSeparator
			// 
			this.bindingNavigatorSeparator.Name = "bindingNavigatorSeparator";
			resources.ApplyResources(this.bindingNavigatorSeparator, "bindingNavigatorSeparator");
			// 
			// bindingNavigatorPositionItem
			// 
			resources.ApplyResources(this.bindingNavigatorPositionItem, "bindingNavigatorPositionItem");
			this.bindingNavigatorPositionItem.Name = "bindingNavigatorPositionItem";
			// 
			// bindingNavigatorSeparator1
			// 
			this.bindingNavigatorSeparator1.Name = "bindingNavigatorSeparator1";
			resources.ApplyResources(this.bindingNavigatorSeparator1, "bindingNavigatorSeparator1");
			// 
			// bindingNavigatorMoveNextItem
			// 
			this.bindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.bindingNavigatorMoveNextItem, "bindingNavigatorMoveNextItem");
			this.bindingNavigatorMoveNextItem.Name = "bindingNavigatorMoveNextItem";
			// 
			// bindingNavigatorMoveLastItem
			// 
			this.bindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			resources.ApplyResources(this.bindingNavigatorMoveLastItem, "bindingNavigatorMoveLastItem");
			this.bindingNavigatorMoveLastItem.Name = "bindingNavigatorMoveLastItem";
			// 
			// bindingNavigatorSeparator2
			// 
			this.bindingNavigatorSeparator2.Name = "bindingNavigatorSeparator2";
			resources.ApplyResources(this.bindingNavigatorSeparator2, "bindingNavigatorSeparator2");
			// 
			// toolStripDropDownButtonAssignToUnit
			// 
			this.toolStripDropDownButtonAssignToUnit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
			this.toolStripDropDownButtonAssignToUnit.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.dummyToolStripMenuItem});
			resources.ApplyResources(this.toolStripDropDownButtonAssignToUnit, "toolStripDropDownButtonAssignToUnit");
			this.toolStripDropDownButtonAssignToUnit.Name = "toolStripDropDownButtonAssignToUnit";
			this.toolStripDropDownButtonAssignToUnit.DropDownOpening += new System.EventHandler(this.toolStripDropDownButtonAssignToUnit_DropDownOpening);
			// 
			// dummyToolStripMenuItem
			// 
			this.dummyToolStripMenuItem.Name = "dummyToolStripMenuItem";
			resources.ApplyResources(this.dummyToolStripMenuItem, "dummyToolStripMenuItem");
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.textBoxPLCNo);
			this.groupBox2.Controls.Add(this.label1);
			this.groupBox2.Controls.Add(this.tEXT_2TextBox);
			this.groupBox2.Controls.Add(this.LabelText2);
			this.groupBox2.Controls.Add(this.tEXT_1TextBox);
			this.groupBox2.Controls.Add(this.label3);
			this.groupBox2.Controls.Add(this.LabelText1);
			this.groupBox2.Controls.Add(this.Symbol_textBox);
			this.groupBox2.Controls.Add(this.tEXT_0TextBox);
			this.groupBox2.Controls.Add(this.LabelText0);
			this.groupBox2.Controls.Add(this.nOTextBox);
			this.groupBox2.Controls.Add(this.label);
			resources.ApplyResources(this.groupBox2, "groupBox2");
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.TabStop = false;
			// 
			// textBoxPLCNo
			// 
			resources.ApplyResources(this.textBoxPLCNo, "textBoxPLCNo");
			this.textBoxPLCNo.Name = "textBoxPLCNo";
			this.textBoxPLCNo.ReadOnly = true;
			this.toolTip.SetToolTip(this.textBoxPLCNo, resources.GetString("textBoxPLCNo.ToolTip"));
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.comment_textBox);
			resources.ApplyResources(this.groupBox3, "groupBox3");
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.TabStop = false;
			// 
			// panel1
			// 
			this.panel1.Controls.Add(this.groupBox2);
			resources.ApplyResources(this.panel1, "panel1");
			this.panel1.Name = "panel1";
			// 
			// $this
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.groupBox3);
			this.Controls.Add(this.panel1);
			this.Controls.Add(this.toolStripNavigator);
			this.Name = "DvDetailDigital";
			this.Controls.SetChildIndex(this.toolStripNavigator, 0);
			this.Controls.SetChildIndex(this.panel1, 0);
			this.Controls.SetChildIndex(this.groupBox3, 0);
			this.Controls.SetChildIndex(this.groupBox1, 0);
			((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.bc_BindingSource)).EndInit();
			this.toolStripNavigator.ResumeLayout(false);
			this.toolStripNavigator.PerformLayout();
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.dataGridViewControlModules)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.bc_CM_bindingSource)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.advancedBindingNavigator1)).EndInit();
			this.advancedBindingNavigator1.ResumeLayout(false);
			this.advancedBindingNavigator1.PerformLayout();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.groupBox3.ResumeLayout(false);
			this.groupBox3.PerformLayout();
			this.panel1.ResumeLayout(false);
			this.ResumeLayout(false);
			this.PerformLayout();
		}

        #endregion

        private void toolStripButtonFirst_Click(object sender, EventArgs e)
        {
            Node.TreeView.SelectedNode = Node.Parent.Nodes[0];
        }

        private void toolStripButtonPrev_Click(object sender, EventArgs e)
        {
            if (this.Node.Index > 0)
            {
                Node.TreeView.SelectedNode = Node.Parent.Nodes[Node.Index - 1];
            }
        }

        private void toolStripTextBoxCurrent_FocusLost(object sender, EventArgs e)
        {
            try
            {
                if (toolStripTextBoxCurrent.Text == Node.Row["NO"].ToString())
                {
                    return;
                }
                int row_no;
                if (int.TryParse(toolStripTextBoxCurrent.Text, out row_no))
                {
                    DataRow[] rows = Node.Row.Table.Select(string.Format("BC_PLC_NO = {0} AND NO={1}", Node.Row["BC_PLC_NO"], row_no));
                    if (rows.Length > 0)
                    {
                        Node.TreeView.SelectedNode = (TreeNode)Node.CustomTreeView.FindNodeByRowAndNodeType(
                            Node.CustomParentNode.Nodes, Node.GetType(), rows[0]);
                    }
                    else
                    {
                        toolStripTextBoxCurrent.Text = Node.Row["NO"].ToString();
                    }
                }
                else
                {
                    toolStripTextBoxCurrent.Text = Node.Row["NO"].ToString();
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        private void toolStripButtonNext_Click(object sender, EventArgs e)
        {
            if (this.Node.Index + 1 < this.Node.Parent.Nodes.Count)
            {
                Node.TreeView.SelectedNode = Node.Parent.Nodes[Node.Index + 1];
            }
        }
        
        private void toolStripButtonLast_Click(object sender, EventArgs e)
        {
            Node.TreeView.SelectedNode = Node.Parent.Nodes[Node.Parent.Nodes.Count - 1];
        }

        private void toolStripButtonRemove_Click(object sender, EventArgs e)
        {
            Node.Row.Delete();
        }

        private void toolStripTextBoxCurrent_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (e.KeyChar == (char)13)
            {
                SendKeys.Send("{TAB}");
                e.Handled = true;
            }
        }

        private DataTable InitControlModuleTable(DataRow[] InRows)
        {
            DataTable DT = new DataTable();
            DT.Columns.Add(new DataColumn("PLCNo", typeof(Int32)));
            DT.Columns.Add(new DataColumn("UnitNo", typeof(Int32)));
            DT.Columns.Add(new DataColumn("Tag", typeof(String)));
            DT.Columns.Add(new DataColumn("Description", typeof(String)));
            DT.Columns.Add(new DataColumn("Type", typeof(String)));
            DT.Columns.Add(new DataColumn("Icon", typeof(System.Drawing.Image)));
            ImageMap.Add("UNITS", 29);
            ImageMap.Add("AIN", 22);
            ImageMap.Add("DIN", 24);
            ImageMap.Add("SWITCH", 28);
            ImageMap.Add("COUNTER", 23);
            ImageMap.Add("PID", 27);
            ImageMap.Add("ACT", 21);
            ImageMap.Add("MSG", 25);
            ImageMap.Add("VALUES", 32);
            ImageMap.Add("FC", 30);
            ImageMap.Add("MODULX", 0);
            ImageMap.Add("MATERIALS", 31);
            ImageMap.Add("POLYGON", 26);
            foreach (DataRow R in InRows)
            {
                BatchConfigDataSet.BC_UNIT_CMRow Row = (BatchConfigDataSet.BC_UNIT_CMRow)R;
                AddSingleControlModuleRow(Row, DT);
            }
            DT.RowDeleting += (object o, DataRowChangeEventArgs i) =>
            {
                DataRow[] DeleteRows = batchConfigDataSet.BC_UNIT_CM.Select(
                    string.Format("UNIT_PLC_NO = {0} AND UNIT_NO = {1} AND MOD_PLC_NO = {2} AND MOD_NO = {3} AND MOD_TYPE = '{4}'",
                        i.Row["PLCNo"], i.Row["UnitNo"], this.Node.Row["BC_PLC_NO"], this.Node.Row["NO"], i.Row["Type"]));
                foreach (DataRow DR in DeleteRows)
                {
                    DR.Delete();
                }
            };
            UnitCmRowChanged = (object o, DataRowChangeEventArgs i) =>
            {
                if (i.Action == DataRowAction.Add &&
                    this.Node.Row.RowState != DataRowState.Deleted &&
                    this.Node.Row.RowState != DataRowState.Detached)
                {
                    if ((Int32)i.Row["MOD_PLC_NO"] == (Int32)this.Node.Row["BC_PLC_NO"] &&
                        (Int32)i.Row["MOD_NO"] == (Int32)this.Node.Row["NO"] &&
                        ((string)i.Row["MOD_TYPE"]) == this.Node.Row.Table.TableName.Remove(0, 3).ToUpper())
                    {
                        this.AddSingleControlModuleRow((SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_UNIT_CMRow)i.Row, DT);
                    }
                }
            };
            batchConfigDataSet.BC_UNIT_CM.RowChanged += UnitCmRowChanged;
            return DT;
        }

        private DataRowChangeEventHandler UnitCmRowChanged;

        // The data set outlives the view: a closed view no longer lists the assignments added later.
        protected override void Cleanup()
        {
            base.Cleanup();
            batchConfigDataSet.BC_UNIT_CM.RowChanged -= UnitCmRowChanged;
        }

        private void AddSingleControlModuleRow(SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_UNIT_CMRow Row, DataTable DT)
        {
            Int32 UNIT_PLCNo = Row.UNIT_PLC_NO;
            Int32 UNIT_NO = Row.UNIT_NO;
            string UNIT_MOD_TYPE = Row.MOD_TYPE;
            DataRow[] sR = batchConfigDataSet.BC_UNITS.Select(string.Format("BC_PLC_NO = {0} AND NO = {1}", UNIT_PLCNo, UNIT_NO));
            if (sR.Length == 0) return;
            BatchConfigDataSet.BC_UNITSRow Unit = sR[0] as BatchConfigDataSet.BC_UNITSRow;
            String Description = (String)sR[0][LanguageHelper.LanguageFieldName];
            String Tag = (String)((DataRow)Unit.BC_CLASSESRow)[LanguageHelper.LanguageFieldName];
            Image Icon = (Image)Node.CustomTreeView.ImageList.Images[29];
            DT.Rows.Add(new Object[] { UNIT_PLCNo, UNIT_NO, Tag, Description, UNIT_MOD_TYPE, Icon });
        }

        private void toolStripDropDownButtonAssignToUnit_DropDownOpening(object sender, EventArgs e)
        {
            toolStripDropDownButtonAssignToUnit.DropDownItems.Clear();
            foreach (SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_AREASRow AR in Node.ConfigDataSet.BC_AREAS)
            {
                ToolStripMenuItem AreaMenu = (ToolStripMenuItem)toolStripDropDownButtonAssignToUnit.DropDownItems.Add((string)((DataRow)AR)[LanguageHelper.LanguageFieldName]);
                AreaMenu.Tag = AR;
                AreaMenu.Image = Node.CustomTreeView.ImageList.Images[1];
                foreach (SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_CLASSESRow CR in AR.GetBC_CLASSESRows())
                {
                    ToolStripMenuItem ClassMenu = (ToolStripMenuItem)AreaMenu.DropDownItems.Add((string)((DataRow)CR)[LanguageHelper.LanguageFieldName]);
                    ClassMenu.Tag = CR;
                    ClassMenu.Image = Node.CustomTreeView.ImageList.Images[2];
                    foreach (SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_UNITSRow UR in CR.GetBC_UNITSRows())
                    {
                        ToolStripMenuItem UnitMenu = (ToolStripMenuItem)ClassMenu.DropDownItems.Add((string)((DataRow)UR)[LanguageHelper.LanguageFieldName]);
                        UnitMenu.Tag = UR;
                        UnitMenu.Image = Node.CustomTreeView.ImageList.Images[29];
                        UnitMenu.Click += (object o, EventArgs i) =>
                        {
                            SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_UNITSRow urow = (SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_UNITSRow)((ToolStripItem)o).Tag;
                            SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigImporter Imp = new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigImporter((SeldaRio.BatchXpert.DataBase.BatchConfigDataSet)urow.Table.DataSet);
                            Imp.AddControlModuleUnitAssignment(this.Node.Row, urow);
                        };
                    }
                }
            }
        }
    }
}
