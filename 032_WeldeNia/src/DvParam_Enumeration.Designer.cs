namespace WeldeNia
{
    partial class DvParam_Enumeration
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label point2;
        private System.Windows.Forms.ComboBox vALComboBox;
        private System.Windows.Forms.ComboBox bC_ENUM_NOComboBox;
        private System.Windows.Forms.Label bC_ENUM_NOLabel;
        private System.Windows.Forms.BindingSource bCENUMSBindingSource;
        private System.Windows.Forms.BindingSource bC_ENUM_VALSBindingSource;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
			this.components = new System.ComponentModel.Container();
			this.point2 = new System.Windows.Forms.Label();
			this.vALComboBox = new System.Windows.Forms.ComboBox();
			this.bC_ENUM_NOComboBox = new System.Windows.Forms.ComboBox();
			this.bC_ENUM_NOLabel = new System.Windows.Forms.Label();
			this.bCENUMSBindingSource = new System.Windows.Forms.BindingSource(this.components);
			this.bC_ENUM_VALSBindingSource = new System.Windows.Forms.BindingSource(this.components);
			((System.ComponentModel.ISupportInitialize)(this.bCENUMSBindingSource)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.bC_ENUM_VALSBindingSource)).BeginInit();
			this.SuspendLayout();
			// 
			// point2
			// 
			this.point2.AutoSize = true;
			this.point2.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.point2.Location = new System.Drawing.Point(3, 41);
			this.point2.Name = "point2";
			this.point2.Size = new System.Drawing.Size(74, 13);
			this.point2.TabIndex = 46;
			this.point2.Text = "Default Value:";
			// 
			// vALComboBox
			// 
			this.vALComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.vALComboBox.FormattingEnabled = true;
			this.vALComboBox.Location = new System.Drawing.Point(110, 38);
			this.vALComboBox.Name = "vALComboBox";
			this.vALComboBox.Size = new System.Drawing.Size(212, 21);
			this.vALComboBox.TabIndex = 53;
			// 
			// bC_ENUM_NOComboBox
			// 
			this.bC_ENUM_NOComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.bC_ENUM_NOComboBox.FormattingEnabled = true;
			this.bC_ENUM_NOComboBox.Location = new System.Drawing.Point(111, 11);
			this.bC_ENUM_NOComboBox.Name = "bC_ENUM_NOComboBox";
			this.bC_ENUM_NOComboBox.Size = new System.Drawing.Size(211, 21);
			this.bC_ENUM_NOComboBox.TabIndex = 55;
			this.bC_ENUM_NOComboBox.SelectedIndexChanged += new System.EventHandler(this.bC_ENUM_NOComboBox_SelectedIndexChanged);
			// 
			// bC_ENUM_NOLabel
			// 
			this.bC_ENUM_NOLabel.AutoSize = true;
			this.bC_ENUM_NOLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
			this.bC_ENUM_NOLabel.Location = new System.Drawing.Point(3, 13);
			this.bC_ENUM_NOLabel.Name = "bC_ENUM_NOLabel";
			this.bC_ENUM_NOLabel.Size = new System.Drawing.Size(93, 13);
			this.bC_ENUM_NOLabel.TabIndex = 54;
			this.bC_ENUM_NOLabel.Text = "Enumeration Type";
			// 
			// DvParam_Enumeration
			// 
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.bC_ENUM_NOComboBox);
			this.Controls.Add(this.bC_ENUM_NOLabel);
			this.Controls.Add(this.vALComboBox);
			this.Controls.Add(this.point2);
			this.Name = "DvParam_Enumeration";
			this.Size = new System.Drawing.Size(343, 83);
			((System.ComponentModel.ISupportInitialize)(this.bCENUMSBindingSource)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.bC_ENUM_VALSBindingSource)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

        }

        #endregion

       
    }
}
