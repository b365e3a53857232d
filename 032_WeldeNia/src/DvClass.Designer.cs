namespace WeldeNia
{
	partial class DvClass
	{
		private System.ComponentModel.IContainer components;

		#region Component Designer generated code

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvClass));
			this.bC_CLASSESBindingSource = new System.Windows.Forms.BindingSource(this.components);
			this.nOTextBox = new System.Windows.Forms.TextBox();
			this.tEXT_0TextBox = new System.Windows.Forms.TextBox();
			this.tEXT_1TextBox = new System.Windows.Forms.TextBox();
			this.tEXT_2TextBox = new System.Windows.Forms.TextBox();
			this.label = new System.Windows.Forms.Label();
			this.labelText0 = new System.Windows.Forms.Label();
			this.labelText1 = new System.Windows.Forms.Label();
			this.labelText2 = new System.Windows.Forms.Label();
			((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.bC_CLASSESBindingSource)).BeginInit();
			this.SuspendLayout();
			// 
			// bC_CLASSESBindingSource
			// 
			this.bC_CLASSESBindingSource.DataMember = "BC_CLASSES";
			this.bC_CLASSESBindingSource.DataSource = this.batchConfigDataSet;
			// 
			// nOTextBox
			// 
			this.nOTextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_CLASSESBindingSource, "NO", true));
			resources.ApplyResources(this.nOTextBox, "nOTextBox");
			this.nOTextBox.Name = "nOTextBox";
			this.nOTextBox.ReadOnly = true;
			// 
			// tEXT_0TextBox
			// 
			this.tEXT_0TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_CLASSESBindingSource, "TEXT_0", true));
			resources.ApplyResources(this.tEXT_0TextBox, "tEXT_0TextBox");
			this.tEXT_0TextBox.Name = "tEXT_0TextBox";
			// 
			// tEXT_1TextBox
			// 
			this.tEXT_1TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_CLASSESBindingSource, "TEXT_1", true));
			resources.ApplyResources(this.tEXT_1TextBox, "tEXT_1TextBox");
			this.tEXT_1TextBox.Name = "tEXT_1TextBox";
			// 
			// tEXT_2TextBox
			// 
			this.tEXT_2TextBox.DataBindings.Add(new System.Windows.Forms.Binding("Text", this.bC_CLASSESBindingSource, "TEXT_2", true));
			resources.ApplyResources(this.tEXT_2TextBox, "tEXT_2TextBox");
			this.tEXT_2TextBox.Name = "tEXT_2TextBox";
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
			// DvClass
			// 
			resources.ApplyResources(this, "$this");
			this.Controls.Add(this.label);
			this.Controls.Add(this.nOTextBox);
			this.Controls.Add(this.labelText0);
			this.Controls.Add(this.tEXT_0TextBox);
			this.Controls.Add(this.labelText1);
			this.Controls.Add(this.tEXT_1TextBox);
			this.Controls.Add(this.labelText2);
			this.Controls.Add(this.tEXT_2TextBox);
			this.Name = "DvClass";
			this.Controls.SetChildIndex(this.tEXT_2TextBox, 0);
			this.Controls.SetChildIndex(this.labelText2, 0);
			this.Controls.SetChildIndex(this.tEXT_1TextBox, 0);
			this.Controls.SetChildIndex(this.labelText1, 0);
			this.Controls.SetChildIndex(this.tEXT_0TextBox, 0);
			this.Controls.SetChildIndex(this.labelText0, 0);
			this.Controls.SetChildIndex(this.nOTextBox, 0);
			this.Controls.SetChildIndex(this.label, 0);
			((System.ComponentModel.ISupportInitialize)(this.batchConfigDataSet)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.bC_CLASSESBindingSource)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		private System.Windows.Forms.BindingSource bC_CLASSESBindingSource;
		private System.Windows.Forms.TextBox nOTextBox;
		private System.Windows.Forms.TextBox tEXT_0TextBox;
		private System.Windows.Forms.TextBox tEXT_1TextBox;
		private System.Windows.Forms.Label label;
		private System.Windows.Forms.Label labelText0;
		private System.Windows.Forms.Label labelText1;
		private System.Windows.Forms.Label labelText2;
		private System.Windows.Forms.TextBox tEXT_2TextBox;
	}
}
