using SeldaRio.Forms.Printing;
using System.Drawing.Printing;

namespace WeldeNia {
    partial class DvArea {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;


        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvArea));
            this.bC_AREASBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.label = new System.Windows.Forms.Label();
            this.nOTextBox = new System.Windows.Forms.TextBox();
            this.labelText0 = new System.Windows.Forms.Label();
            this.tEXT_0TextBox = new System.Windows.Forms.TextBox();
            this.labelText1 = new System.Windows.Forms.Label();
            this.tEXT_1TextBox = new System.Windows.Forms.TextBox();
            this.labelText2 = new System.Windows.Forms.Label();
            this.tEXT_2TextBox = new System.Windows.Forms.TextBox();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.bC_CLASSESDataGridView = new System.Windows.Forms.DataGridView();
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn3 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.bC_CLASSESBindingSource = new System.Windows.Forms.BindingSource(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_AREASBindingSource)).BeginInit();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.bC_CLASSESDataGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_CLASSESBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // bC_AREASBindingSource
            // 
            this.bC_AREASBindingSource.DataMember = "BC_AREAS";
            this.bC_AREASBindingSource.DataSource = this.batchConfigDataSet;
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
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
            this.nOTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_AREASBindingSource, "NO", true));
            resources.ApplyResources(this.nOTextBox, "nOTextBox");
            this.nOTextBox.Name = "nOTextBox";
            this.nOTextBox.ReadOnly = true;
            // 
            // labelText0
            // 
            resources.ApplyResources(this.labelText0, "labelText0");
            this.labelText0.Name = "labelText0";
            // 
            // tEXT_0TextBox
            // 
            this.tEXT_0TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_AREASBindingSource, "TEXT_0", true));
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
            this.tEXT_1TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_AREASBindingSource, "TEXT_1", true));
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
            this.tEXT_2TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_AREASBindingSource, "TEXT_2", true));
            resources.ApplyResources(this.tEXT_2TextBox, "tEXT_2TextBox");
            this.tEXT_2TextBox.Name = "tEXT_2TextBox";
            // 
            // tabPage2
            // 
            resources.ApplyResources(this.tabPage2, "tabPage2");
            this.tabPage2.Controls.Add(this.bC_CLASSESDataGridView);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // bC_CLASSESDataGridView
            // 
            this.bC_CLASSESDataGridView.AutoGenerateColumns = false;
            this.bC_CLASSESDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.bC_CLASSESDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.dataGridViewTextBoxColumn1,
            this.dataGridViewTextBoxColumn3,
            this.dataGridViewTextBoxColumn4,
            this.dataGridViewTextBoxColumn5});
            this.bC_CLASSESDataGridView.DataSource = this.bC_CLASSESBindingSource;
            resources.ApplyResources(this.bC_CLASSESDataGridView, "bC_CLASSESDataGridView");
            this.bC_CLASSESDataGridView.Name = "bC_CLASSESDataGridView";
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.DataPropertyName = "NO";
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            this.dataGridViewTextBoxColumn1.ReadOnly = true;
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
            // bC_CLASSESBindingSource
            // 
            this.bC_CLASSESBindingSource.DataMember = "BC_CLASSES";
            this.bC_CLASSESBindingSource.DataSource = this.batchConfigDataSet;
            // 
            // DvArea
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.tabControl1);
            this.Name = "DvArea";
            this.Controls.SetChildIndex(this.tabControl1, 0);
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_AREASBindingSource)).EndInit();
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            this.tabPage2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.bC_CLASSESDataGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_CLASSESBindingSource)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.BindingSource bC_AREASBindingSource;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.TextBox nOTextBox;
        private System.Windows.Forms.TextBox tEXT_0TextBox;
        private System.Windows.Forms.TextBox tEXT_1TextBox;
        private System.Windows.Forms.TextBox tEXT_2TextBox;
        private System.Windows.Forms.TabPage tabPage2;
        private System.Windows.Forms.DataGridView bC_CLASSESDataGridView;
        private System.Windows.Forms.Label label;
        private System.Windows.Forms.Label labelText0;
        private System.Windows.Forms.Label labelText1;
        private System.Windows.Forms.Label labelText2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn3;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
        private System.Windows.Forms.BindingSource bC_CLASSESBindingSource;
    }
}
