namespace WeldeNia
{
    partial class DvParam_MaterialType
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label bC_ENUM_NOLabel;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox textBoxMaterialType;
        private System.Windows.Forms.TextBox textBoxBaseMaterial;
        private System.Windows.Forms.Button buttonBrowse;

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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvParam_MaterialType));
			this.bC_ENUM_NOLabel = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.textBoxMaterialType = new System.Windows.Forms.TextBox();
			this.textBoxBaseMaterial = new System.Windows.Forms.TextBox();
			this.buttonBrowse = new System.Windows.Forms.Button();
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
			// textBoxMaterialType
			// 
			resources.ApplyResources(this.textBoxMaterialType, "textBoxMaterialType");
			this.textBoxMaterialType.Name = "textBoxMaterialType";
			this.textBoxMaterialType.ReadOnly = true;
			// 
			// textBoxBaseMaterial
			// 
			resources.ApplyResources(this.textBoxBaseMaterial, "textBoxBaseMaterial");
			this.textBoxBaseMaterial.Name = "textBoxBaseMaterial";
			this.textBoxBaseMaterial.ReadOnly = true;
			// 
			// buttonBrowse
			// 
			resources.ApplyResources(this.buttonBrowse, "buttonBrowse");
			this.buttonBrowse.Name = "buttonBrowse";
			this.buttonBrowse.UseVisualStyleBackColor = true;
			this.buttonBrowse.Click += new System.EventHandler(this.ButtonBrowse_Click);
			// 
			// DvParam_MaterialType
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.buttonBrowse);
			this.Controls.Add(this.textBoxBaseMaterial);
			this.Controls.Add(this.textBoxMaterialType);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.bC_ENUM_NOLabel);
			this.Name = "DvParam_MaterialType";
			this.ResumeLayout(false);
			this.PerformLayout();

        }

        #endregion
    }
}
