namespace WeldeNia
{
	partial class DvEngUnits
	{
		private System.ComponentModel.IContainer components;

		#region Component Designer generated code

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvEngUnits));
			this.bC_ENG_UNITSBindingSource = new System.Windows.Forms.BindingSource(this.components);
			this.bC_ENG_UNITSDataGridView = new System.Windows.Forms.DataGridView();
			this.dataGridViewTextBoxColumn1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
			((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.bC_ENG_UNITSBindingSource)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.bC_ENG_UNITSDataGridView)).BeginInit();
			this.SuspendLayout();
			// 
			// bC_ENG_UNITSBindingSource
			// 
			this.bC_ENG_UNITSBindingSource.DataMember = "BC_ENG_UNITS";
			this.bC_ENG_UNITSBindingSource.DataSource = this.batchConfigDataSet;
			// 
			// bC_ENG_UNITSDataGridView
			// 
			this.bC_ENG_UNITSDataGridView.AutoGenerateColumns = false;
			this.bC_ENG_UNITSDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
			this.bC_ENG_UNITSDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
			this.dataGridViewTextBoxColumn1});
			this.bC_ENG_UNITSDataGridView.DataSource = this.bC_ENG_UNITSBindingSource;
			resources.ApplyResources(this.bC_ENG_UNITSDataGridView, "bC_ENG_UNITSDataGridView");
			this.bC_ENG_UNITSDataGridView.Name = "bC_ENG_UNITSDataGridView";
			// 
			// dataGridViewTextBoxColumn1
			// 
			this.dataGridViewTextBoxColumn1.DataPropertyName = "TEXT_0";
			resources.ApplyResources(this.dataGridViewTextBoxColumn1, "dataGridViewTextBoxColumn1");
			this.dataGridViewTextBoxColumn1.Name = "dataGridViewTextBoxColumn1";
			// 
			// DvEngUnits
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.bC_ENG_UNITSDataGridView);
			this.Name = "DvEngUnits";
			this.Controls.SetChildIndex(this.bC_ENG_UNITSDataGridView, 0);
			((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.bC_ENG_UNITSBindingSource)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.bC_ENG_UNITSDataGridView)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		private System.Windows.Forms.BindingSource bC_ENG_UNITSBindingSource;
		private System.Windows.Forms.DataGridView bC_ENG_UNITSDataGridView;
		private System.Windows.Forms.DataGridViewTextBoxColumn dataGridViewTextBoxColumn1;
	}
}
