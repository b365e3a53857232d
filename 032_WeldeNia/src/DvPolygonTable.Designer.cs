namespace WeldeNia
{
  partial class DvPolygonTable
  {
    /// <summary>
    /// Erforderliche Designervariable.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    #region Vom Komponenten-Designer generierter Code

    /// <summary>
    /// Erforderliche Methode für die Designerunterstützung.
    /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvPolygonTable));
      this.bC_POLYGONBindingSource = new System.Windows.Forms.BindingSource(this.components);
      this.bC_MSGDataGridView = new System.Windows.Forms.DataGridView();
      this.nODataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.cODEDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.tEXT0DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.tEXT1DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.tEXT3DataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.cOMMENTDataGridViewTextBoxColumn = new System.Windows.Forms.DataGridViewTextBoxColumn();
      this.cmListContextMenu = new CMListContextMenu();
      ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.bC_POLYGONBindingSource)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.bC_MSGDataGridView)).BeginInit();
      this.SuspendLayout();
      // 
      // bC_POLYGONBindingSource
      // 
      this.bC_POLYGONBindingSource.DataMember = "BC_POLYGON";
      this.bC_POLYGONBindingSource.DataSource = this.batchConfigDataSet;
      // 
      // bC_MSGDataGridView
      // 
      this.bC_MSGDataGridView.AutoGenerateColumns = false;
      this.bC_MSGDataGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
      this.bC_MSGDataGridView.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.nODataGridViewTextBoxColumn,
            this.cODEDataGridViewTextBoxColumn,
            this.tEXT0DataGridViewTextBoxColumn,
            this.tEXT1DataGridViewTextBoxColumn,
            this.tEXT3DataGridViewTextBoxColumn,
            this.cOMMENTDataGridViewTextBoxColumn});
      this.bC_MSGDataGridView.ContextMenuStrip = this.cmListContextMenu;
      this.bC_MSGDataGridView.DataSource = this.bC_POLYGONBindingSource;
      resources.ApplyResources(this.bC_MSGDataGridView, "bC_MSGDataGridView");
      this.bC_MSGDataGridView.Name = "bC_MSGDataGridView";
      this.bC_MSGDataGridView.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
      // 
      // nODataGridViewTextBoxColumn
      // 
      this.nODataGridViewTextBoxColumn.DataPropertyName = "NO";
      resources.ApplyResources(this.nODataGridViewTextBoxColumn, "nODataGridViewTextBoxColumn");
      this.nODataGridViewTextBoxColumn.Name = "nODataGridViewTextBoxColumn";
      // 
      // cODEDataGridViewTextBoxColumn
      // 
      this.cODEDataGridViewTextBoxColumn.DataPropertyName = "CODE";
      resources.ApplyResources(this.cODEDataGridViewTextBoxColumn, "cODEDataGridViewTextBoxColumn");
      this.cODEDataGridViewTextBoxColumn.Name = "cODEDataGridViewTextBoxColumn";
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
      // tEXT3DataGridViewTextBoxColumn
      // 
      this.tEXT3DataGridViewTextBoxColumn.DataPropertyName = "TEXT_2";
      resources.ApplyResources(this.tEXT3DataGridViewTextBoxColumn, "tEXT3DataGridViewTextBoxColumn");
      this.tEXT3DataGridViewTextBoxColumn.Name = "tEXT3DataGridViewTextBoxColumn";
      // 
      // cOMMENTDataGridViewTextBoxColumn
      // 
      this.cOMMENTDataGridViewTextBoxColumn.DataPropertyName = "COMMENT";
      resources.ApplyResources(this.cOMMENTDataGridViewTextBoxColumn, "cOMMENTDataGridViewTextBoxColumn");
      this.cOMMENTDataGridViewTextBoxColumn.Name = "cOMMENTDataGridViewTextBoxColumn";
      // 
      // cmListContextMenu
      // 
      this.cmListContextMenu.Name = "cmListContextMenu";
      resources.ApplyResources(this.cmListContextMenu, "cmListContextMenu");
      // 
      // DvPolygonTable
      // 
      resources.ApplyResources(this, "$this");
      this.Controls.Add(this.bC_MSGDataGridView);
      this.Name = "DvPolygonTable";
      this.Controls.SetChildIndex(this.bC_MSGDataGridView, 0);
      ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.bC_POLYGONBindingSource)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.bC_MSGDataGridView)).EndInit();
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    #endregion

    private System.Windows.Forms.BindingSource bC_POLYGONBindingSource;
    private System.Windows.Forms.DataGridViewTextBoxColumn nODataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn cODEDataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn tEXT0DataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn tEXT1DataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn tEXT3DataGridViewTextBoxColumn;
    private System.Windows.Forms.DataGridViewTextBoxColumn cOMMENTDataGridViewTextBoxColumn;
    private CMListContextMenu cmListContextMenu;
    private System.Windows.Forms.DataGridView bC_MSGDataGridView;
  }
}
