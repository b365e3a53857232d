namespace WeldeNia
{
  partial class DvDetailAct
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
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvDetailAct));
      this.bc_BindingSource = new System.Windows.Forms.BindingSource(this.components);
      this.bC_ACTTableAdapter = new SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_ACTTableAdapter();
      this.label7 = new System.Windows.Forms.Label();
      this.label8 = new System.Windows.Forms.Label();
      this.numericUpDown1 = new System.Windows.Forms.NumericUpDown();
      this.IO_FB2_textBox = new System.Windows.Forms.TextBox();
      this.IO_FB1_textBox = new System.Windows.Forms.TextBox();
      this.label1 = new System.Windows.Forms.Label();
      this.numericUpDown2 = new System.Windows.Forms.NumericUpDown();
      this.label9 = new System.Windows.Forms.Label();
      this.groupBox5 = new System.Windows.Forms.GroupBox();
      this.toolTipAct = new System.Windows.Forms.ToolTip(this.components);
      this.groupBox4.SuspendLayout();
      this.panel1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.bc_BindingSource)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.numericUpDown1)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.numericUpDown2)).BeginInit();
      this.groupBox5.SuspendLayout();
      this.SuspendLayout();
      // 
      // groupBox4
      // 
      this.groupBox4.Controls.Add(this.label1);
      this.groupBox4.Controls.Add(this.IO_FB2_textBox);
      this.groupBox4.Controls.Add(this.IO_FB1_textBox);
      this.groupBox4.Controls.SetChildIndex(this.IO_FB1_textBox, 0);
      this.groupBox4.Controls.SetChildIndex(this.IO_FB2_textBox, 0);
      this.groupBox4.Controls.SetChildIndex(this.label1, 0);
      // 
      // panel1
      // 
      this.panel1.Controls.Add(this.groupBox5);
      resources.ApplyResources(this.panel1, "panel1");
      this.panel1.Controls.SetChildIndex(this.groupBox4, 0);
      this.panel1.Controls.SetChildIndex(this.groupBox5, 0);
      // 
      // bc_BindingSource
      // 
      this.bc_BindingSource.DataMember = "BC_ACT";
      this.bc_BindingSource.DataSource = this.batchConfigDataSet;
      // 
      // bC_ACTTableAdapter
      // 
      this.bC_ACTTableAdapter.ClearBeforeFill = true;
      // 
      // label7
      // 
      resources.ApplyResources(this.label7, "label7");
      this.label7.Name = "label7";
      // 
      // label8
      // 
      resources.ApplyResources(this.label8, "label8");
      this.label8.Name = "label8";
      // 
      // numericUpDown1
      // 
      this.numericUpDown1.DataBindings.Add(new System.Windows.Forms.Binding("Value", this.bc_BindingSource, "MAINT_SW", true));
      resources.ApplyResources(this.numericUpDown1, "numericUpDown1");
      this.numericUpDown1.Maximum = new decimal(new int[] {
            1000000,
            0,
            0,
            0});
      this.numericUpDown1.Name = "numericUpDown1";
      this.toolTipAct.SetToolTip(this.numericUpDown1, resources.GetString("numericUpDown1.ToolTip"));
      // 
      // IO_FB2_textBox
      // 
      this.IO_FB2_textBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bc_BindingSource, "FBA2_IO_ADRESS", true));
      resources.ApplyResources(this.IO_FB2_textBox, "IO_FB2_textBox");
      this.IO_FB2_textBox.Name = "IO_FB2_textBox";
      this.toolTipAct.SetToolTip(this.IO_FB2_textBox, resources.GetString("IO_FB2_textBox.ToolTip"));
      // 
      // IO_FB1_textBox
      // 
      this.IO_FB1_textBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bc_BindingSource, "FBA1_IO_ADRESS", true));
      resources.ApplyResources(this.IO_FB1_textBox, "IO_FB1_textBox");
      this.IO_FB1_textBox.Name = "IO_FB1_textBox";
      this.toolTipAct.SetToolTip(this.IO_FB1_textBox, resources.GetString("IO_FB1_textBox.ToolTip"));
      // 
      // label1
      // 
      resources.ApplyResources(this.label1, "label1");
      this.label1.Name = "label1";
      //
      // numericUpDown2
      //
      this.numericUpDown2.DataBindings.Add(new System.Windows.Forms.Binding("Value", this.bc_BindingSource, "MAINT_RUNTIME", true));
      resources.ApplyResources(this.numericUpDown2, "numericUpDown2");
      this.numericUpDown2.Maximum = new decimal(new int[] {
            1000000,
            0,
            0,
            0});
      this.numericUpDown2.Name = "numericUpDown2";
      this.toolTipAct.SetToolTip(this.numericUpDown2, resources.GetString("numericUpDown2.ToolTip"));
      // 
      // label9
      // 
      resources.ApplyResources(this.label9, "label9");
      this.label9.Name = "label9";
      // 
      // groupBox5
      // 
      this.groupBox5.Controls.Add(this.label9);
      this.groupBox5.Controls.Add(this.numericUpDown2);
      this.groupBox5.Controls.Add(this.label7);
      this.groupBox5.Controls.Add(this.label8);
      this.groupBox5.Controls.Add(this.numericUpDown1);
      resources.ApplyResources(this.groupBox5, "groupBox5");
      this.groupBox5.Name = "groupBox5";
      this.groupBox5.TabStop = false;
      // 
      // DvDetailAct
      // 
      resources.ApplyResources(this, "$this");
      this.Name = "DvDetailAct";
      this.groupBox4.ResumeLayout(false);
      this.groupBox4.PerformLayout();
      this.panel1.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.bc_BindingSource)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.numericUpDown1)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.numericUpDown2)).EndInit();
      this.groupBox5.ResumeLayout(false);
      this.groupBox5.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    #endregion

    private System.Windows.Forms.BindingSource bc_BindingSource;
    private SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters.BC_ACTTableAdapter bC_ACTTableAdapter;
    private System.Windows.Forms.Label label7;
    private System.Windows.Forms.Label label8;
    private System.Windows.Forms.NumericUpDown numericUpDown1;
    private System.Windows.Forms.TextBox IO_FB2_textBox;
    private System.Windows.Forms.TextBox IO_FB1_textBox;
    private System.Windows.Forms.Label label1;
    private System.Windows.Forms.NumericUpDown numericUpDown2;
    private System.Windows.Forms.Label label9;
    private System.Windows.Forms.GroupBox groupBox5;
    private System.Windows.Forms.ToolTip toolTipAct;
  }
}
