namespace WeldeNia
{
    partial class DvParam_Material
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label bC_ENUM_NOLabel;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button buttonBrowse;
        private System.Windows.Forms.TextBox textBoxBaseMaterial;
        private System.Windows.Forms.TextBox textBoxMaterialType;
        private System.Windows.Forms.TextBox textBoxMaterial;

        /// <summary> 
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Vom Komponenten-Designer generierter Code

        /// <summary> 
        /// Erforderliche Methode für die Designerunterstützung. 
        /// Der Inhalt der Methode darf nicht mit dem Code-Editor geändert werden.
        /// </summary>
        private void InitializeComponent()
        {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvParam_Material));
			this.bC_ENUM_NOLabel = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.buttonBrowse = new System.Windows.Forms.Button();
			this.textBoxBaseMaterial = new System.Windows.Forms.TextBox();
			this.textBoxMaterialType = new System.Windows.Forms.TextBox();
			this.textBoxMaterial = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			// 
			// bC_ENUM_NOLabel
			// 
			resources.ApplyResources(this.bC_ENUM_NOLabel, "bC_ENUM_NOLabel");
			this.bC_ENUM_NOLabel.Name = "bC_ENUM_NOLabel";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// buttonBrowse
			// 
			resources.ApplyResources(this.buttonBrowse, "buttonBrowse");
			this.buttonBrowse.Name = "buttonBrowse";
			this.buttonBrowse.UseVisualStyleBackColor = true;
			this.buttonBrowse.Click += new System.EventHandler(this.ButtonBrowse_Click);
			// 
			// textBoxBaseMaterial
			// 
			resources.ApplyResources(this.textBoxBaseMaterial, "textBoxBaseMaterial");
			this.textBoxBaseMaterial.Name = "textBoxBaseMaterial";
			this.textBoxBaseMaterial.ReadOnly = true;
			// 
			// textBoxMaterialType
			// 
			resources.ApplyResources(this.textBoxMaterialType, "textBoxMaterialType");
			this.textBoxMaterialType.Name = "textBoxMaterialType";
			this.textBoxMaterialType.ReadOnly = true;
			// 
			// textBoxMaterial
			// 
			resources.ApplyResources(this.textBoxMaterial, "textBoxMaterial");
			this.textBoxMaterial.Name = "textBoxMaterial";
			this.textBoxMaterial.ReadOnly = true;
			// 
			// DvParam_Material
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.textBoxMaterial);
			this.Controls.Add(this.buttonBrowse);
			this.Controls.Add(this.textBoxBaseMaterial);
			this.Controls.Add(this.textBoxMaterialType);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.bC_ENUM_NOLabel);
			this.Name = "DvParam_Material";
			this.ResumeLayout(false);
			this.PerformLayout();

        }

        #endregion
    }
}
