namespace WeldeNia {
    public partial class DvClassUnits : DvBase {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.BindingSource bC_UNITSBindingSource;
        private System.Windows.Forms.DataGridView bC_UNITSDataGridView;
        private System.Windows.Forms.BindingSource bCCLASSESBindingSource;
        private System.Windows.Forms.DataGridViewComboBoxColumn BC_PLC_NO;
        private System.Windows.Forms.BindingSource bCPLCBindingSource;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
        private System.Windows.Forms.DataGridViewComboBoxColumn dataGridViewTextBoxColumn2;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn4;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn5;
        private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn6;
        private SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_PLCSTableAdapter bC_PLCSTableAdapter;
        private SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_PLCSTableAdapter bC_PLCSTableAdapter1;
        private SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_CLASSESTableAdapter bC_CLASSESTableAdapter;
        
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvClassUnits));
            this.bC_UNITSBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.bC_UNITSDataGridView = new System.Windows.Forms.DataGridView();
            this.BC_PLC_NO = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.bCPLCBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn2 = new System.Windows.Forms.DataGridViewComboBoxColumn();
            this.bCCLASSESBindingSource = new System.Windows.Forms.BindingSource(this.components);
            this.dataGridViewTextBoxColumn4 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn5 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridViewTextBoxColumn6 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.bC_CLASSESTableAdapter = new SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_CLASSESTableAdapter();
            this.bC_PLCSTableAdapter = new SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_PLCSTableAdapter();
            this.bC_PLCSTableAdapter1 = new SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_PLCSTableAdapter();
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_UNITSBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_UNITSDataGridView)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bCPLCBindingSource)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.bCCLASSESBindingSource)).BeginInit();
            this.SuspendLayout();
            // 
            // bC_UNITSBindingSource
            // 
            this.bC_UNITSBindingSource.DataMember = "BC_UNITS";
            this.bC_UNITSBindingSource.DataSource = this.batchConfigDataSet;
            // 
            // bC_UNITSDataGridView
            // 
            this.bC_UNITSDataGridView.AllowUserToAddRows = false;
            this.bC_UNITSDataGridView.AllowUserToDeleteRows = false;
            this.bC_UNITSDataGridView.AutoGenerateColumns = false;
            this.bC_UNITSDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.bC_UNITSDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.BC_PLC_NO,
            this.dataGridViewTextBoxColumn1,
            this.dataGridViewTextBoxColumn2,
            this.dataGridViewTextBoxColumn4,
            this.dataGridViewTextBoxColumn5,
            this.dataGridViewTextBoxColumn6});
            this.bC_UNITSDataGridView.DataSource = this.bC_UNITSBindingSource;
            resources.ApplyResources(this.bC_UNITSDataGridView, "bC_UNITSDataGridView");
            this.bC_UNITSDataGridView.Name = "bC_UNITSDataGridView";
            // 
            // BC_PLC_NO
            // 
            this.BC_PLC_NO.DataPropertyName = "BC_PLC_NO";
            this.BC_PLC_NO.DataSource = this.bCPLCBindingSource;
            this.BC_PLC_NO.DisplayMember = "TEXT_0";
            resources.ApplyResources(this.BC_PLC_NO, "BC_PLC_NO");
            this.BC_PLC_NO.Name = "BC_PLC_NO";
            this.BC_PLC_NO.ReadOnly = true;
            this.BC_PLC_NO.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.BC_PLC_NO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.BC_PLC_NO.ValueMember = "NO";
            // 
            // bCPLCBindingSource
            // 
            this.bCPLCBindingSource.DataMember = "BC_PLCS";
            this.bCPLCBindingSource.DataSource = this.batchConfigDataSet;
            // 
            // dataGridViewTextBoxColumn1
            // 
            this.dataGridViewTextBoxColumn1.DataPropertyName = "NO";
            resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
            this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
            // 
            // dataGridViewTextBoxColumn2
            // 
            this.dataGridViewTextBoxColumn2.DataPropertyName = "BC_CLASS_NO";
            this.dataGridViewTextBoxColumn2.DataSource = this.bCCLASSESBindingSource;
            this.dataGridViewTextBoxColumn2.DisplayMember = "TEXT_0";
            resources.ApplyResources(this.dataGridViewTextBoxColumn2, "dataGridViewTextBoxColumn2");
            this.dataGridViewTextBoxColumn2.Name = "dataGridViewTextBoxColumn2";
            this.dataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic;
            this.dataGridViewTextBoxColumn2.ValueMember = "NO";
            // 
            // bCCLASSESBindingSource
            // 
            this.bCCLASSESBindingSource.DataMember = "BC_CLASSES";
            this.bCCLASSESBindingSource.DataSource = this.batchConfigDataSet;
            this.bCCLASSESBindingSource.BindingComplete += new System.Windows.Forms.BindingCompleteEventHandler(this.bCCLASSESBindingSource_BindingComplete);
            // 
            // dataGridViewTextBoxColumn4
            // 
            this.dataGridViewTextBoxColumn4.DataPropertyName = "TEXT_0";
            resources.ApplyResources(this.dataGridViewTextBoxColumn4, "dataGridViewTextBoxColumn4");
            this.dataGridViewTextBoxColumn4.Name = "dataGridViewTextBoxColumn4";
            // 
            // dataGridViewTextBoxColumn5
            // 
            this.dataGridViewTextBoxColumn5.DataPropertyName = "TEXT_1";
            resources.ApplyResources(this.dataGridViewTextBoxColumn5, "dataGridViewTextBoxColumn5");
            this.dataGridViewTextBoxColumn5.Name = "dataGridViewTextBoxColumn5";
            // 
            // dataGridViewTextBoxColumn6
            // 
            this.dataGridViewTextBoxColumn6.DataPropertyName = "TEXT_2";
            resources.ApplyResources(this.dataGridViewTextBoxColumn6, "dataGridViewTextBoxColumn6");
            this.dataGridViewTextBoxColumn6.Name = "dataGridViewTextBoxColumn6";
            // 
            // bC_CLASSESTableAdapter
            // 
            this.bC_CLASSESTableAdapter.ClearBeforeFill = true;
            // 
            // bC_PLCSTableAdapter
            // 
            this.bC_PLCSTableAdapter.ClearBeforeFill = true;
            // 
            // bC_PLCSTableAdapter1
            // 
            this.bC_PLCSTableAdapter1.ClearBeforeFill = true;
            // 
            // DvClassUnits
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.bC_UNITSDataGridView);
            this.Name = "DvClassUnits";
            this.Controls.SetChildIndex(this.bC_UNITSDataGridView, 0);
            ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_UNITSBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bC_UNITSDataGridView)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bCPLCBindingSource)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.bCCLASSESBindingSource)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
