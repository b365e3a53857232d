/*
 * Shows and edits one enumeration row from the batch configuration dataset: its number and three
 * language texts, a grid of its values, and a read-only list of the parameters and properties that
 * refer to it. The constructor builds the controls and labels the language fields with the names
 * of the three system cultures. Init must run before the view is useful: it binds the header
 * fields to the node's row, filters the value grid to this enumeration, and hooks new-row creation
 * on the shared value table. Cleanup removes that hook again.
 */
using System;
using System.Windows.Forms;
using System.Data;
using System.Collections.Generic;

using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.Forms;

namespace WeldeNia
{
    using BatchConfigDataSet = SeldaRio.BatchXpert.DataBase.BatchConfigDataSet;
    using BVEUMSRow = SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_ENUMSRow;
    using SeldaRio.Forms.Printing;
    using PARAMSRow = SeldaRio.BatchXpert.DataBase.BatchConfigDataSet.BC_PARAMSRow;

    public class DvEnum : DvBase
    {
        #region Properties
        public override bool CanPrint
        {
            get { return true; }
        }

        /// <summary>
        /// Asks PrintHelper.PrintControl for a new document on every read, passing this control and
        /// the node's text.
        /// </summary>
        public override System.Drawing.Printing.PrintDocument PrintDocument
        {
            get { return PrintHelper.PrintControl(this, this.Node.Text); }
        }
        #endregion

        #region Construction
        public DvEnum()
        {
            InitializeComponent();

            // This runs after InitializeComponent, so the culture names replace any label or
            // header text set from resources.
            this.labelText0.Text = LanguageHelper.SystemCulture0.NativeName;
            this.labelText1.Text = LanguageHelper.SystemCulture1.NativeName;
            this.labelText2.Text = LanguageHelper.SystemCulture2.NativeName;
            this.dataGridViewTextBoxColumn3.HeaderText = LanguageHelper.SystemCulture0.NativeName;
            this.dataGridViewTextBoxColumn4.HeaderText = LanguageHelper.SystemCulture1.NativeName;
            this.dataGridViewTextBoxColumn5.HeaderText = LanguageHelper.SystemCulture2.NativeName;
        }
        #endregion

        #region Methods
        private void BC_ENUM_VALS_TableNewRow(Object sender, DataTableNewRowEventArgs e)
        {
            // A new value row gets this enumeration's NO, so it matches the grid filter set in
            // Init and stays visible after it is added.
            e.Row["BC_ENUM_NO"] = this.Node.Row["NO"];
        }

        protected override void Cleanup()
        {
            base.Cleanup();

            // The handler sits on a table of the node's dataset, not on this view. If it stayed
            // attached, rows added after the view closed would still get this node's NO.
            this.Node.ConfigDataSet.BC_ENUM_VALS.TableNewRow -= new System.Data.DataTableNewRowEventHandler(this.BC_ENUM_VALS_TableNewRow);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void PopulateCrossRef()
        {
            listViewCrossRef.Items.Clear();
            // Node.Row is cast to an enumeration row, so this view only works for nodes whose row
            // comes from BC_ENUMS.
            BVEUMSRow row = (BVEUMSRow)this.Node.Row;

            foreach (PARAMSRow param in row.GetBC_PARAMSRows())
            {
                // Reading fields of a deleted row throws, so deleted parameters and deleted or
                // missing phases and classes are skipped before any text is read.
                if (param.RowState != DataRowState.Deleted
                    && param.BC_PHASESRow != null
                    && param.BC_PHASESRow.RowState != DataRowState.Deleted
                    && param.BC_PHASESRow.BC_CLASSESRow != null
                    && param.BC_PHASESRow.BC_CLASSESRow.RowState != DataRowState.Deleted)
                {
                    // Only parameters whose BC_PARAM_TYPE equals 4 are listed. Parameter items
                    // fill all five columns: type, class, number, text and phase.
                    if (param.BC_PARAM_TYPE == 4)
                    {
                        ListViewItem item = listViewCrossRef.Items.Add("Parameter");
                        item.SubItems.Add(param.BC_PHASESRow.BC_CLASSESRow[LanguageHelper.LanguageFieldName].ToString());
                        item.SubItems.Add(param.NO.ToString());
                        item.SubItems.Add(param[LanguageHelper.LanguageFieldName].ToString());
                        item.SubItems.Add(param.BC_PHASESRow[LanguageHelper.LanguageFieldName].ToString());
                    }
                }
            }
            foreach (BatchConfigDataSet.BC_PROPERTIESRow propRow in row.GetBC_PROPERTIESRows())
            {
                if (propRow.RowState == DataRowState.Deleted
                    || propRow.BC_CLASSESRow == null
                    || propRow.BC_CLASSESRow.RowState == DataRowState.Deleted)
                    continue;
                // Property items fill four columns and leave the phase column empty.
                ListViewItem item = listViewCrossRef.Items.Add("Property");
                item.SubItems.Add(propRow.BC_CLASSESRow[LanguageHelper.LanguageFieldName].ToString());
                item.SubItems.Add(propRow.NO.ToString());
                item.SubItems.Add(propRow[LanguageHelper.LanguageFieldName].ToString());
            }
        }

        public override void Init(CustomTreeNode node)
        {
            base.Init(node);

            // The header binding source is pointed at the single row, replacing the whole BC_ENUMS
            // table set in InitializeComponent.
            this.bC_ENUMSBindingSource.DataSource = node.Row;
            this.Node.ConfigDataSet.BC_ENUM_VALS.TableNewRow += new System.Data.DataTableNewRowEventHandler(this.BC_ENUM_VALS_TableNewRow);
            // The filter is built from NO. For example, NO 7 gives "BC_ENUM_NO = 7", so the grid
            // shows only the values of enumeration 7.
            this.bC_ENUM_VALSBindingSource.Filter = string.Format("BC_ENUM_NO = {0}", this.Node.Row["NO"]);
            PopulateCrossRef();
        }
        #endregion

        #region Component Designer generated code
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvEnum));
            this.bC_ENUM_VALSBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.label = new System.Windows.Forms.Label();
            this.nOTextBox = new System.Windows.Forms.TextBox();
            this.bC_ENUMSBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.labelText0 = new System.Windows.Forms.Label();
            this.tEXT_0TextBox = new System.Windows.Forms.TextBox();
            this.labelText1 = new System.Windows.Forms.Label();
            this.tEXT_1TextBox = new System.Windows.Forms.TextBox();
            this.labelText2 = new System.Windows.Forms.Label();
            this.tEXT_2TextBox = new System.Windows.Forms.TextBox();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.bC_ENUM_VALSDataGridView = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tabPage3 = new System.Windows.Forms.TabPage();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.listViewCrossRef = new System.Windows.Forms.ListView();
            this.columnHeaderType = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderClass = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderNo = new System.Windows.Forms.ColumnHeader();
            this.columnHeader = new System.Windows.Forms.ColumnHeader();
            this.columnHeadePhase = new System.Windows.Forms.ColumnHeader();
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_ENUM_VALSBindingSource)).BeginInit();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bC_ENUMSBindingSource)).BeginInit();
            this.tabPage2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bC_ENUM_VALSDataGridView)).BeginInit();
            this.tabPage3.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // bC_ENUM_VALSBindingSource
            // 
            this.bC_ENUM_VALSBindingSource.DataMember = "BC_ENUM_VALS";
            this.bC_ENUM_VALSBindingSource.DataSource = this.batchConfigDataSet;
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Controls.Add(this.tabPage3);
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            // 
            // tabPage1
            // 
            this.tabPage1.Controls.Add(this.label);
            this.tabPage1.Controls.Add(this.nOTextBox);
            this.tabPage1.Controls.Add(this.labelText0);
            this.tabPage1.Controls.Add(this.tEXT_0TextBox);
            this.tabPage1.Controls.Add(this.labelText1);
            this.tabPage1.Controls.Add(this.tEXT_1TextBox);
            this.tabPage1.Controls.Add(this.labelText2);
            this.tabPage1.Controls.Add(this.tEXT_2TextBox);
            resources.ApplyResources(this.tabPage1, "tabPage1");
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.UseVisualStyleBackColor = true;
            // 
            // label
            // 
            resources.ApplyResources(this.label, "label");
            this.label.Name = "label";
            // 
            // nOTextBox
            // 
            this.nOTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_ENUMSBindingSource, "NO", true));
            resources.ApplyResources(this.nOTextBox, "nOTextBox");
            this.nOTextBox.Name = "nOTextBox";
            // 
            // bC_ENUMSBindingSource
            // 
            this.bC_ENUMSBindingSource.DataMember = "BC_ENUMS";
            this.bC_ENUMSBindingSource.DataSource = this.batchConfigDataSet;
            // 
            // labelText0
            // 
            resources.ApplyResources(this.labelText0, "labelText0");
            this.labelText0.Name = "labelText0";
            // 
            // tEXT_0TextBox
            // 
            this.tEXT_0TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_ENUMSBindingSource, "TEXT_0", true));
            resources.ApplyResources(this.tEXT_0TextBox, "tEXT_0TextBox");
            this.tEXT_0TextBox.Name = "tEXT_0TextBox";
            // 
            // labelText1
            // 
            resources.ApplyResources(this.labelText1, "labelText1");
            this.labelText1.Name = "labelText1";
            // 
            // tEXT_1TextBox
            // 
            this.tEXT_1TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_ENUMSBindingSource, "TEXT_1", true));
            resources.ApplyResources(this.tEXT_1TextBox, "tEXT_1TextBox");
            this.tEXT_1TextBox.Name = "tEXT_1TextBox";
            // 
            // labelText2
            // 
            resources.ApplyResources(this.labelText2, "labelText2");
            this.labelText2.Name = "labelText2";
            // 
            // tEXT_2TextBox
            // 
            this.tEXT_2TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_ENUMSBindingSource, "TEXT_2", true));
            resources.ApplyResources(this.tEXT_2TextBox, "tEXT_2TextBox");
            this.tEXT_2TextBox.Name = "tEXT_2TextBox";
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.bC_ENUM_VALSDataGridView);
            resources.ApplyResources(this.tabPage2, "tabPage2");
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // bC_ENUM_VALSDataGridView
            // 
            this.bC_ENUM_VALSDataGridView.AutoGenerateColumns = false;
            this.bC_ENUM_VALSDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.bC_ENUM_VALSDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewTextBoxColumn1,
            this.dataGridViewTextBoxColumn3,
            this.dataGridViewTextBoxColumn4,
            this.dataGridViewTextBoxColumn5});
            this.bC_ENUM_VALSDataGridView.DataSource = this.bC_ENUM_VALSBindingSource;
            resources.ApplyResources(this.bC_ENUM_VALSDataGridView, "bC_ENUM_VALSDataGridView");
            this.bC_ENUM_VALSDataGridView.Name = "bC_ENUM_VALSDataGridView";
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.DataPropertyName = "VAL";
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            // 
            // dataGridViewTextBoxColumn3
            // 
            this.dataGridViewTextBoxColumn3.DataPropertyName = "TEXT_0";
            resources.ApplyResources(this.dataGridViewTextBoxColumn3, "dataGridViewTextBoxColumn3");
            this.dataGridViewTextBoxColumn3.Name = "dataGridViewTextBoxColumn3";
            // 
            // dataGridViewTextBoxColumn4
            // 
            this.dataGridViewTextBoxColumn4.DataPropertyName = "TEXT_1";
            resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            // 
            // dataGridViewTextBoxColumn5
            // 
            this.dataGridViewTextBoxColumn5.DataPropertyName = "TEXT_2";
            resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
            this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
            // 
            // tabPage3
            // 
            this.tabPage3.Controls.Add(this.groupBox1);
            resources.ApplyResources(this.tabPage3, "tabPage3");
            this.tabPage3.Name = "tabPage3";
            this.tabPage3.UseVisualStyleBackColor = true;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.listViewCrossRef);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // listViewCrossRef
            // 
            this.listViewCrossRef.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderType,
            this.columnHeaderClass,
            this.columnHeaderNo,
            this.columnHeader,
            this.columnHeadePhase});
            resources.ApplyResources(this.listViewCrossRef, "listViewCrossRef");
            this.listViewCrossRef.Name = "listViewCrossRef";
            this.listViewCrossRef.UseCompatibleStateImageBehavior = false;
            this.listViewCrossRef.View = System.Windows.Forms.View.Details;
            // 
            // columnHeaderType
            // 
            resources.ApplyResources(this.columnHeaderType, "columnHeaderType");
            // 
            // columnHeaderClass
            // 
            resources.ApplyResources(this.columnHeaderClass, "columnHeaderClass");
            // 
            // columnHeaderNo
            // 
            resources.ApplyResources(this.columnHeaderNo, "columnHeaderNo");
            // 
            // columnHeader
            // 
            resources.ApplyResources(this.columnHeader, "columnHeader");
            // 
            // columnHeadePhase
            // 
            resources.ApplyResources(this.columnHeadePhase, "columnHeadePhase");
            // 
            // DvEnum
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.tabControl1);
            this.Name = "DvEnum";
            this.Controls.SetChildIndex(this.tabControl1, 0);
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_ENUM_VALSBindingSource)).EndInit();
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bC_ENUMSBindingSource)).EndInit();
            this.tabPage2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.bC_ENUM_VALSDataGridView)).EndInit();
            this.tabPage3.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion

        #region Fields
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// This source is bound to the whole BC_ENUM_VALS table and only narrowed by the filter set
        /// in Init.
        /// </summary>
        private System.Windows.Forms.BindingSource bC_ENUM_VALSBindingSource;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.TextBox nOTextBox;
        private System.Windows.Forms.BindingSource bC_ENUMSBindingSource;
        private System.Windows.Forms.TextBox tEXT_0TextBox;
        private System.Windows.Forms.TextBox tEXT_1TextBox;
        private System.Windows.Forms.TextBox tEXT_2TextBox;
        private System.Windows.Forms.TabPage tabPage2;
        private System.Windows.Forms.DataGridView bC_ENUM_VALSDataGridView;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private System.Windows.Forms.Label label;
        private System.Windows.Forms.Label labelText0;
        private System.Windows.Forms.Label labelText1;
        private System.Windows.Forms.Label labelText2;
        private System.Windows.Forms.TabPage tabPage3;
        private System.Windows.Forms.GroupBox groupBox1;
        /// <summary>
        /// This list is cleared and refilled by PopulateCrossRef, which Init calls once.
        /// </summary>
        private System.Windows.Forms.ListView listViewCrossRef;
        private System.Windows.Forms.ColumnHeader columnHeaderType;
        private System.Windows.Forms.ColumnHeader columnHeaderClass;
        private System.Windows.Forms.ColumnHeader columnHeaderNo;
        private System.Windows.Forms.ColumnHeader columnHeader;
        private System.Windows.Forms.ColumnHeader columnHeadePhase;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
        #endregion
    }
}
