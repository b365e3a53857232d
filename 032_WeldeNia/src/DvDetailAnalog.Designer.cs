namespace WeldeNia
{
  partial class DvDetailAnalog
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
      System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvDetailAnalog));
      this.bc_BindingSource = new System.Windows.Forms.BindingSource(this.components);
      this.label4 = new System.Windows.Forms.Label();
      this.comboBox1 = new System.Windows.Forms.ComboBox();
      this.bCENGUNITSBindingSource = new System.Windows.Forms.BindingSource(this.components);
      this.textBoxFormat = new System.Windows.Forms.TextBox();
      this.groupBox4 = new System.Windows.Forms.GroupBox();
      this.panel1.SuspendLayout();
      ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.bc_BindingSource)).BeginInit();
      ((System.ComponentModel.ISupportInitialize)(this.bCENGUNITSBindingSource)).BeginInit();
      this.groupBox4.SuspendLayout();
      this.SuspendLayout();
      // 
      // panel1
      // 
      this.panel1.Controls.Add(this.groupBox4);
      resources.ApplyResources(this.panel1, "panel1");
      this.panel1.Controls.SetChildIndex(this.groupBox4, 0);
      // 
      // bc_BindingSource
      // 
      this.bc_BindingSource.DataMember = "BC_AIN";
      this.bc_BindingSource.DataSource = this.batchConfigDataSet;
      // 
      // label4
      // 
      resources.ApplyResources(this.label4, "label4");
      this.label4.Name = "label4";
      // 
      // comboBox1
      // 
      this.comboBox1.DataSource = this.bCENGUNITSBindingSource;
      this.comboBox1.DisplayMember = "TEXT_0";
      this.comboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
      this.comboBox1.FormattingEnabled = true;
      resources.ApplyResources(this.comboBox1, "comboBox1");
      this.comboBox1.Name = "comboBox1";
      this.comboBox1.ValueMember = "TEXT_0";
      // 
      // bCENGUNITSBindingSource
      // 
      this.bCENGUNITSBindingSource.DataMember = "BC_ENG_UNITS";
      this.bCENGUNITSBindingSource.DataSource = this.batchConfigDataSet;
      this.bCENGUNITSBindingSource.Position = 0;
      // 
      // textBoxFormat
      // 
      this.textBoxFormat.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bc_BindingSource, "FORMAT", true));
      resources.ApplyResources(this.textBoxFormat, "textBoxFormat");
      this.textBoxFormat.Name = "textBoxFormat";
      // 
      // groupBox4
      // 
      this.groupBox4.Controls.Add(this.textBoxFormat);
      this.groupBox4.Controls.Add(this.comboBox1);
      this.groupBox4.Controls.Add(this.label4);
      resources.ApplyResources(this.groupBox4, "groupBox4");
      this.groupBox4.Name = "groupBox4";
      this.groupBox4.TabStop = false;
      // 
      // DvDetailAnalog
      // 
      resources.ApplyResources(this, "$this");
      this.Name = "DvDetailAnalog";
      this.panel1.ResumeLayout(false);
      ((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.bc_BindingSource)).EndInit();
      ((System.ComponentModel.ISupportInitialize)(this.bCENGUNITSBindingSource)).EndInit();
      this.groupBox4.ResumeLayout(false);
      this.groupBox4.PerformLayout();
      this.ResumeLayout(false);
      this.PerformLayout();
    }

    #endregion

    private System.Windows.Forms.BindingSource bc_BindingSource;
    private System.Windows.Forms.Label label4;
    private System.Windows.Forms.ComboBox comboBox1;
    private System.Windows.Forms.TextBox textBoxFormat;
    private System.Windows.Forms.GroupBox groupBox4;
    private System.Windows.Forms.BindingSource bCENGUNITSBindingSource;
  }
}
