namespace Velvibex.GaldaTia.Mds.Gui
{
    partial class MainForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.frameComboBox = new System.Windows.Forms.ComboBox();
            this.menuCheckBox = new System.Windows.Forms.CheckBox();
            this.label1 = new System.Windows.Forms.Label();
            this.sysGroupComboBox = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.moduleComboBox = new System.Windows.Forms.ComboBox();
            this.label3 = new System.Windows.Forms.Label();
            this.okButton = new System.Windows.Forms.Button();
            this.cancelButton = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.loadConfigComboBox = new System.Windows.Forms.ComboBox();
            this.loadConfigUriTextBox = new System.Windows.Forms.TextBox();
            this.selectConfigButton = new System.Windows.Forms.Button();
            this.label5 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // frameComboBox
            // 
            this.frameComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.frameComboBox.FormattingEnabled = true;
            this.frameComboBox.Items.AddRange(new object[] {
            resources.GetString("frameComboBox.Items"),
            resources.GetString("frameComboBox.Items1"),
            resources.GetString("frameComboBox.Items2")});
            resources.ApplyResources(this.frameComboBox, "frameComboBox");
            this.frameComboBox.Name = "frameComboBox";
            // 
            // menuCheckBox
            // 
            resources.ApplyResources(this.menuCheckBox, "menuCheckBox");
            this.menuCheckBox.Checked = true;
            this.menuCheckBox.CheckState = System.Windows.Forms.CheckState.Checked;
            this.menuCheckBox.Name = "menuCheckBox";
            this.menuCheckBox.UseVisualStyleBackColor = true;
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // sysGroupComboBox
            // 
            this.sysGroupComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.sysGroupComboBox.FormattingEnabled = true;
            this.sysGroupComboBox.Items.AddRange(new object[] {
            resources.GetString("sysGroupComboBox.Items")});
            resources.ApplyResources(this.sysGroupComboBox, "sysGroupComboBox");
            this.sysGroupComboBox.Name = "sysGroupComboBox";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // moduleComboBox
            // 
            this.moduleComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.moduleComboBox.FormattingEnabled = true;
            this.moduleComboBox.Items.AddRange(new object[] {
            resources.GetString("moduleComboBox.Items")});
            resources.ApplyResources(this.moduleComboBox, "moduleComboBox");
            this.moduleComboBox.Name = "moduleComboBox";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // okButton
            // 
            resources.ApplyResources(this.okButton, "okButton");
            this.okButton.Name = "okButton";
            this.okButton.UseVisualStyleBackColor = true;
            this.okButton.Click += new System.EventHandler(this.okButton_Click);
            // 
            // cancelButton
            // 
            this.cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.cancelButton, "cancelButton");
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new System.EventHandler(this.cancelButton_Click);
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // loadConfigComboBox
            // 
            this.loadConfigComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.loadConfigComboBox.FormattingEnabled = true;
            this.loadConfigComboBox.Items.AddRange(new object[] {
            resources.GetString("loadConfigComboBox.Items"),
            resources.GetString("loadConfigComboBox.Items1"),
            resources.GetString("loadConfigComboBox.Items2")});
            resources.ApplyResources(this.loadConfigComboBox, "loadConfigComboBox");
            this.loadConfigComboBox.Name = "loadConfigComboBox";
            // 
            // loadConfigUriTextBox
            // 
            resources.ApplyResources(this.loadConfigUriTextBox, "loadConfigUriTextBox");
            this.loadConfigUriTextBox.Name = "loadConfigUriTextBox";
            this.loadConfigUriTextBox.ReadOnly = true;
            // 
            // selectConfigButton
            // 
            resources.ApplyResources(this.selectConfigButton, "selectConfigButton");
            this.selectConfigButton.Name = "selectConfigButton";
            this.selectConfigButton.UseVisualStyleBackColor = true;
            this.selectConfigButton.Click += new System.EventHandler(this.selectConfigButton_Click);
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // MainForm
            // 
            this.AcceptButton = this.okButton;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.cancelButton;
            this.Controls.Add(this.label5);
            this.Controls.Add(this.selectConfigButton);
            this.Controls.Add(this.loadConfigUriTextBox);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.loadConfigComboBox);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.okButton);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.moduleComboBox);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.sysGroupComboBox);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.menuCheckBox);
            this.Controls.Add(this.frameComboBox);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.Name = "MainForm";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.ComboBox frameComboBox;
        private System.Windows.Forms.CheckBox menuCheckBox;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.ComboBox sysGroupComboBox;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.ComboBox moduleComboBox;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Button okButton;
        private System.Windows.Forms.Button cancelButton;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.ComboBox loadConfigComboBox;
        private System.Windows.Forms.TextBox loadConfigUriTextBox;
        private System.Windows.Forms.Button selectConfigButton;
        private System.Windows.Forms.Label label5;
    }
}
