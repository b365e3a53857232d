namespace WeldeNia {
    partial class DvAreas {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.BindingSource bC_AREASBindingSource;
        private System.Windows.Forms.DataGridViewTextBoxColumn nODataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn tEXT0DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn tEXT1DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridViewTextBoxColumn tEXT2DataGridViewTextBoxColumn;
        private System.Windows.Forms.DataGridView bC_AREASDataGridView;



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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvAreas));
            this.bC_AREASBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.bC_AREASDataGridView = new System.Windows.Forms.DataGridView();
            this.nODataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tEXT0DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tEXT1DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.tEXT2DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_AREASBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_AREASDataGridView)).BeginInit();
            this.SuspendLayout();
            // 
            // bC_AREASBindingSource
            // 
            this.bC_AREASBindingSource.DataMember = "BC_AREAS";
            this.bC_AREASBindingSource.DataSource = this.batchConfigDataSet;
            this.bC_AREASBindingSource.BindingComplete += new System.Windows.Forms.BindingCompleteEventHandler(this.bC_AREASBindingSource_BindingComplete);
            // 
            // bC_AREASDataGridView
            // 
            this.bC_AREASDataGridView.AutoGenerateColumns = false;
            this.bC_AREASDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.bC_AREASDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.nODataGridViewTextBoxColumn,
            this.tEXT0DataGridViewTextBoxColumn,
            this.tEXT1DataGridViewTextBoxColumn,
            this.tEXT2DataGridViewTextBoxColumn});
            this.bC_AREASDataGridView.DataSource = this.bC_AREASBindingSource;
            resources.ApplyResources(this.bC_AREASDataGridView, "bC_AREASDataGridView");
            this.bC_AREASDataGridView.Name = "bC_AREASDataGridView";
            // 
            // nODataGridViewTextBoxColumn
            // 
            this.nODataGridViewTextBoxColumn.DataPropertyName = "NO";
            resources.ApplyResources(this.nODataGridViewTextBoxColumn, "nODataGridViewTextBoxColumn");
            this.nODataGridViewTextBoxColumn.Name = "nODataGridViewTextBoxColumn";
            this.nODataGridViewTextBoxColumn.ReadOnly = true;
            // 
            // tEXT0DataGridViewTextBoxColumn
            // 
            this.tEXT0DataGridViewTextBoxColumn.DataPropertyName = "TEXT_0";
            resources.ApplyResources(this.tEXT0DataGridViewTextBoxColumn, "tEXT0DataGridViewTextBoxColumn");
            this.tEXT0DataGridViewTextBoxColumn.Name = "tEXT0DataGridViewTextBoxColumn";
            // 
            // tEXT1DataGridViewTextBoxColumn
            // 
            this.tEXT1DataGridViewTextBoxColumn.DataPropertyName = "TEXT_1";
            resources.ApplyResources(this.tEXT1DataGridViewTextBoxColumn, "tEXT1DataGridViewTextBoxColumn");
            this.tEXT1DataGridViewTextBoxColumn.Name = "tEXT1DataGridViewTextBoxColumn";
            // 
            // tEXT2DataGridViewTextBoxColumn
            // 
            this.tEXT2DataGridViewTextBoxColumn.DataPropertyName = "TEXT_2";
            resources.ApplyResources(this.tEXT2DataGridViewTextBoxColumn, "tEXT2DataGridViewTextBoxColumn");
            this.tEXT2DataGridViewTextBoxColumn.Name = "tEXT2DataGridViewTextBoxColumn";
            // 
            // DvAreas
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.bC_AREASDataGridView);
            this.Name = "DvAreas";
            this.Controls.SetChildIndex(this.bC_AREASDataGridView, 0);
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_AREASBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_AREASDataGridView)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

    }
}
