namespace WeldeNia
{
    partial class DvParam_Value
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Label labelUoM3;
        private System.Windows.Forms.Label labelUoM2;
        private System.Windows.Forms.Label labelUoM1;
        private System.Windows.Forms.TextBox vALTextBox;
        private System.Windows.Forms.TextBox mAX_VALTextBox;
        private System.Windows.Forms.TextBox mIN_VALTextBox;
        private System.Windows.Forms.Label point2;
        private System.Windows.Forms.Label mAX_VALLabel;
        private System.Windows.Forms.Label mIN_VALLabel;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TextBox textBoxFormat;
        private System.Windows.Forms.ComboBox bC_ENG_UNIT_TEXTComboBox;
        private System.Windows.Forms.Label bC_ENG_UNIT_TEXTLabel;
        private System.Windows.Forms.BindingSource bCENGUNITSBindingSource;
        private System.Windows.Forms.ToolTip toolTipParamValue;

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
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DvParam_Value));
			this.labelUoM3 = new System.Windows.Forms.Label();
			this.labelUoM2 = new System.Windows.Forms.Label();
			this.labelUoM1 = new System.Windows.Forms.Label();
			this.vALTextBox = new System.Windows.Forms.TextBox();
			this.mAX_VALTextBox = new System.Windows.Forms.TextBox();
			this.mIN_VALTextBox = new System.Windows.Forms.TextBox();
			this.point2 = new System.Windows.Forms.Label();
			this.mAX_VALLabel = new System.Windows.Forms.Label();
			this.mIN_VALLabel = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.textBoxFormat = new System.Windows.Forms.TextBox();
			this.bC_ENG_UNIT_TEXTComboBox = new System.Windows.Forms.ComboBox();
			this.bC_ENG_UNIT_TEXTLabel = new System.Windows.Forms.Label();
			this.bCENGUNITSBindingSource = new System.Windows.Forms.BindingSource(this.components);
			this.toolTipParamValue = new System.Windows.Forms.ToolTip(this.components);
			((System.ComponentModel.ISupportInitialize)(this.bCENGUNITSBindingSource)).BeginInit();
			this.SuspendLayout();
			// 
			// labelUoM3
			// 
			resources.ApplyResources(this.labelUoM3, "labelUoM3");
			this.labelUoM3.Name = "labelUoM3";
			// 
			// labelUoM2
			// 
			resources.ApplyResources(this.labelUoM2, "labelUoM2");
			this.labelUoM2.Name = "labelUoM2";
			// 
			// labelUoM1
			// 
			resources.ApplyResources(this.labelUoM1, "labelUoM1");
			this.labelUoM1.Name = "labelUoM1";
			// 
			// vALTextBox
			// 
			resources.ApplyResources(this.vALTextBox, "vALTextBox");
			this.vALTextBox.Name = "vALTextBox";
			this.toolTipParamValue.SetToolTip(this.vALTextBox, resources.GetString("vALTextBox.ToolTip"));
			// 
			// mAX_VALTextBox
			// 
			resources.ApplyResources(this.mAX_VALTextBox, "mAX_VALTextBox");
			this.mAX_VALTextBox.Name = "mAX_VALTextBox";
			// 
			// mIN_VALTextBox
			// 
			resources.ApplyResources(this.mIN_VALTextBox, "mIN_VALTextBox");
			this.mIN_VALTextBox.Name = "mIN_VALTextBox";
			// 
			// point2
			// 
			resources.ApplyResources(this.point2, "point2");
			this.point2.Name = "point2";
			// 
			// mAX_VALLabel
			// 
			resources.ApplyResources(this.mAX_VALLabel, "mAX_VALLabel");
			this.mAX_VALLabel.Name = "mAX_VALLabel";
			// 
			// mIN_VALLabel
			// 
			resources.ApplyResources(this.mIN_VALLabel, "mIN_VALLabel");
			this.mIN_VALLabel.Name = "mIN_VALLabel";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// textBoxFormat
			// 
			resources.ApplyResources(this.textBoxFormat, "textBoxFormat");
			this.textBoxFormat.Name = "textBoxFormat";
			this.toolTipParamValue.SetToolTip(this.textBoxFormat, resources.GetString("textBoxFormat.ToolTip"));
			// 
			// bC_ENG_UNIT_TEXTComboBox
			// 
			this.bC_ENG_UNIT_TEXTComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.bC_ENG_UNIT_TEXTComboBox.FormattingEnabled = true;
			resources.ApplyResources(this.bC_ENG_UNIT_TEXTComboBox, "bC_ENG_UNIT_TEXTComboBox");
			this.bC_ENG_UNIT_TEXTComboBox.Name = "bC_ENG_UNIT_TEXTComboBox";
			this.toolTipParamValue.SetToolTip(this.bC_ENG_UNIT_TEXTComboBox, resources.GetString("bC_ENG_UNIT_TEXTComboBox.ToolTip"));
			// 
			// bC_ENG_UNIT_TEXTLabel
			// 
			resources.ApplyResources(this.bC_ENG_UNIT_TEXTLabel, "bC_ENG_UNIT_TEXTLabel");
			this.bC_ENG_UNIT_TEXTLabel.Name = "bC_ENG_UNIT_TEXTLabel";
			// 
			// bCENGUNITSBindingSource
			// 
			this.bCENGUNITSBindingSource.DataMember = "BC_ENG_UNITS";
			// 
			// DvParam_Value
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.bC_ENG_UNIT_TEXTComboBox);
			this.Controls.Add(this.bC_ENG_UNIT_TEXTLabel);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.textBoxFormat);
			this.Controls.Add(this.labelUoM3);
			this.Controls.Add(this.labelUoM2);
			this.Controls.Add(this.labelUoM1);
			this.Controls.Add(this.vALTextBox);
			this.Controls.Add(this.mAX_VALTextBox);
			this.Controls.Add(this.mIN_VALTextBox);
			this.Controls.Add(this.point2);
			this.Controls.Add(this.mAX_VALLabel);
			this.Controls.Add(this.mIN_VALLabel);
			this.Name = "DvParam_Value";
			((System.ComponentModel.ISupportInitialize)(this.bCENGUNITSBindingSource)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();

        }

        #endregion       
    }
}
