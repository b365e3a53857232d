namespace WeldeNia
{
    partial class ReplaceTextForm
    {
        private System.ComponentModel.IContainer components;

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ReplaceTextForm));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.chlTables = new System.Windows.Forms.CheckedListBox();
            this.buttonSearch = new System.Windows.Forms.Button();
            this.checkBoxIgnoreCase = new System.Windows.Forms.CheckBox();
            this.tbFindText = new System.Windows.Forms.TextBox();
            this.rbFindText2 = new System.Windows.Forms.RadioButton();
            this.rbFindText1 = new System.Windows.Forms.RadioButton();
            this.rbFindText0 = new System.Windows.Forms.RadioButton();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.radioButtonWholeText = new System.Windows.Forms.RadioButton();
            this.radioButtonReplaceMatch = new System.Windows.Forms.RadioButton();
            this.buttonReplace = new System.Windows.Forms.Button();
            this.tbReplaceText = new System.Windows.Forms.TextBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.buttonClose = new System.Windows.Forms.Button();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.listViewFoundItems = new System.Windows.Forms.ListView();
            this.Text0Column = new System.Windows.Forms.ColumnHeader();
            this.Text1Column = new System.Windows.Forms.ColumnHeader();
            this.Text2Column = new System.Windows.Forms.ColumnHeader();
            this.CommentColumn = new System.Windows.Forms.ColumnHeader();
            this.TypeColumn = new System.Windows.Forms.ColumnHeader();
            this.HierachyColumn = new System.Windows.Forms.ColumnHeader();
            this.contextMenuStripFoundItems = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.selectAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.selectNoneToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.invertSelectionToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tabControlFindBy = new System.Windows.Forms.TabControl();
            this.tabPageByText = new System.Windows.Forms.TabPage();
            this.tabPageByNumber = new System.Windows.Forms.TabPage();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.checkedListBoxByNumber = new System.Windows.Forms.CheckedListBox();
            this.buttonFindByNumber = new System.Windows.Forms.Button();
            this.textBoxNumber = new System.Windows.Forms.TextBox();
            this.ltConfirmReplace = new SeldaRio.Localization.LocalizedText();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.panel1.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.contextMenuStripFoundItems.SuspendLayout();
            this.tabControlFindBy.SuspendLayout();
            this.tabPageByText.SuspendLayout();
            this.tabPageByNumber.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.chlTables);
            this.groupBox1.Controls.Add(this.buttonSearch);
            this.groupBox1.Controls.Add(this.checkBoxIgnoreCase);
            this.groupBox1.Controls.Add(this.tbFindText);
            this.groupBox1.Controls.Add(this.rbFindText2);
            this.groupBox1.Controls.Add(this.rbFindText1);
            this.groupBox1.Controls.Add(this.rbFindText0);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // chlTables
            // 
            resources.ApplyResources(this.chlTables, "chlTables");
            this.chlTables.FormattingEnabled = true;
            this.chlTables.Name = "chlTables";
            // 
            // buttonSearch
            // 
            resources.ApplyResources(this.buttonSearch, "buttonSearch");
            this.buttonSearch.Name = "buttonSearch";
            this.buttonSearch.UseVisualStyleBackColor = true;
            this.buttonSearch.Click += new System.EventHandler(this.buttonSearch_Click);
            // 
            // checkBoxIgnoreCase
            // 
            resources.ApplyResources(this.checkBoxIgnoreCase, "checkBoxIgnoreCase");
            this.checkBoxIgnoreCase.Checked = true;
            this.checkBoxIgnoreCase.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxIgnoreCase.Name = "checkBoxIgnoreCase";
            this.checkBoxIgnoreCase.UseVisualStyleBackColor = true;
            // 
            // tbFindText
            // 
            resources.ApplyResources(this.tbFindText, "tbFindText");
            this.tbFindText.Name = "tbFindText";
            this.tbFindText.TextChanged += new System.EventHandler(this.tbFindText_TextChanged);
            this.tbFindText.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.tbFindText_KeyPress);
            // 
            // rbFindText2
            // 
            resources.ApplyResources(this.rbFindText2, "rbFindText2");
            this.rbFindText2.Name = "rbFindText2";
            this.rbFindText2.UseVisualStyleBackColor = true;
            // 
            // rbFindText1
            // 
            resources.ApplyResources(this.rbFindText1, "rbFindText1");
            this.rbFindText1.Name = "rbFindText1";
            this.rbFindText1.UseVisualStyleBackColor = true;
            // 
            // rbFindText0
            // 
            resources.ApplyResources(this.rbFindText0, "rbFindText0");
            this.rbFindText0.Checked = true;
            this.rbFindText0.Name = "rbFindText0";
            this.rbFindText0.TabStop = true;
            this.rbFindText0.UseVisualStyleBackColor = true;
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.radioButtonWholeText);
            this.groupBox2.Controls.Add(this.radioButtonReplaceMatch);
            this.groupBox2.Controls.Add(this.buttonReplace);
            this.groupBox2.Controls.Add(this.tbReplaceText);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // radioButtonWholeText
            // 
            resources.ApplyResources(this.radioButtonWholeText, "radioButtonWholeText");
            this.radioButtonWholeText.Name = "radioButtonWholeText";
            this.toolTip1.SetToolTip(this.radioButtonWholeText, resources.GetString("radioButtonWholeText.ToolTip"));
            this.radioButtonWholeText.UseVisualStyleBackColor = true;
            // 
            // radioButtonReplaceMatch
            // 
            resources.ApplyResources(this.radioButtonReplaceMatch, "radioButtonReplaceMatch");
            this.radioButtonReplaceMatch.Checked = true;
            this.radioButtonReplaceMatch.Name = "radioButtonReplaceMatch";
            this.radioButtonReplaceMatch.TabStop = true;
            this.toolTip1.SetToolTip(this.radioButtonReplaceMatch, resources.GetString("radioButtonReplaceMatch.ToolTip"));
            this.radioButtonReplaceMatch.UseVisualStyleBackColor = true;
            // 
            // buttonReplace
            // 
            resources.ApplyResources(this.buttonReplace, "buttonReplace");
            this.buttonReplace.Name = "buttonReplace";
            this.buttonReplace.UseVisualStyleBackColor = true;
            this.buttonReplace.Click += new System.EventHandler(this.buttonReplace_Click);
            // 
            // tbReplaceText
            // 
            resources.ApplyResources(this.tbReplaceText, "tbReplaceText");
            this.tbReplaceText.Name = "tbReplaceText";
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.buttonClose);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // buttonClose
            // 
            resources.ApplyResources(this.buttonClose, "buttonClose");
            this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.UseVisualStyleBackColor = true;
            this.buttonClose.Click += new System.EventHandler(this.button2_Click);
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.listViewFoundItems);
            resources.ApplyResources(this.groupBox4, "groupBox4");
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.TabStop = false;
            // 
            // listViewFoundItems
            // 
            this.listViewFoundItems.CheckBoxes = true;
            this.listViewFoundItems.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.Text0Column,
            this.Text1Column,
            this.Text2Column,
            this.CommentColumn,
            this.TypeColumn,
            this.HierachyColumn});
            this.listViewFoundItems.ContextMenuStrip = this.contextMenuStripFoundItems;
            resources.ApplyResources(this.listViewFoundItems, "listViewFoundItems");
            this.listViewFoundItems.FullRowSelect = true;
            this.listViewFoundItems.HideSelection = false;
            this.listViewFoundItems.Name = "listViewFoundItems";
            this.listViewFoundItems.UseCompatibleStateImageBehavior = false;
            this.listViewFoundItems.View = System.Windows.Forms.View.Details;
            this.listViewFoundItems.ItemChecked += new System.Windows.Forms.ItemCheckedEventHandler(this.listViewFoundItems_ItemChecked);
            // 
            // Text0Column
            // 
            resources.ApplyResources(this.Text0Column, "Text0Column");
            // 
            // Text1Column
            // 
            resources.ApplyResources(this.Text1Column, "Text1Column");
            // 
            // Text2Column
            // 
            resources.ApplyResources(this.Text2Column, "Text2Column");
            // 
            // CommentColumn
            // 
            resources.ApplyResources(this.CommentColumn, "CommentColumn");
            // 
            // TypeColumn
            // 
            resources.ApplyResources(this.TypeColumn, "TypeColumn");
            // 
            // HierachyColumn
            // 
            resources.ApplyResources(this.HierachyColumn, "HierachyColumn");
            // 
            // contextMenuStripFoundItems
            // 
            this.contextMenuStripFoundItems.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.selectAllToolStripMenuItem,
            this.selectNoneToolStripMenuItem,
            this.invertSelectionToolStripMenuItem});
            this.contextMenuStripFoundItems.Name = "contextMenuStripFoundItems";
            resources.ApplyResources(this.contextMenuStripFoundItems, "contextMenuStripFoundItems");
            // 
            // selectAllToolStripMenuItem
            // 
            this.selectAllToolStripMenuItem.Name = "selectAllToolStripMenuItem";
            resources.ApplyResources(this.selectAllToolStripMenuItem, "selectAllToolStripMenuItem");
            this.selectAllToolStripMenuItem.Click += new System.EventHandler(this.selectAllToolStripMenuItem_Click);
            // 
            // selectNoneToolStripMenuItem
            // 
            this.selectNoneToolStripMenuItem.Name = "selectNoneToolStripMenuItem";
            resources.ApplyResources(this.selectNoneToolStripMenuItem, "selectNoneToolStripMenuItem");
            this.selectNoneToolStripMenuItem.Click += new System.EventHandler(this.selectNoneToolStripMenuItem_Click);
            // 
            // invertSelectionToolStripMenuItem
            // 
            this.invertSelectionToolStripMenuItem.Name = "invertSelectionToolStripMenuItem";
            resources.ApplyResources(this.invertSelectionToolStripMenuItem, "invertSelectionToolStripMenuItem");
            this.invertSelectionToolStripMenuItem.Click += new System.EventHandler(this.invertSelectionToolStripMenuItem_Click);
            // 
            // tabControlFindBy
            // 
            this.tabControlFindBy.Controls.Add(this.tabPageByText);
            this.tabControlFindBy.Controls.Add(this.tabPageByNumber);
            resources.ApplyResources(this.tabControlFindBy, "tabControlFindBy");
            this.tabControlFindBy.Name = "tabControlFindBy";
            this.tabControlFindBy.SelectedIndex = 0;
            // 
            // tabPageByText
            // 
            this.tabPageByText.Controls.Add(this.groupBox2);
            this.tabPageByText.Controls.Add(this.groupBox1);
            resources.ApplyResources(this.tabPageByText, "tabPageByText");
            this.tabPageByText.Name = "tabPageByText";
            this.tabPageByText.UseVisualStyleBackColor = true;
            // 
            // tabPageByNumber
            // 
            this.tabPageByNumber.Controls.Add(this.groupBox3);
            resources.ApplyResources(this.tabPageByNumber, "tabPageByNumber");
            this.tabPageByNumber.Name = "tabPageByNumber";
            this.tabPageByNumber.UseVisualStyleBackColor = true;
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.checkedListBoxByNumber);
            this.groupBox3.Controls.Add(this.buttonFindByNumber);
            this.groupBox3.Controls.Add(this.textBoxNumber);
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // checkedListBoxByNumber
            // 
            resources.ApplyResources(this.checkedListBoxByNumber, "checkedListBoxByNumber");
            this.checkedListBoxByNumber.FormattingEnabled = true;
            this.checkedListBoxByNumber.Name = "checkedListBoxByNumber";
            // 
            // buttonFindByNumber
            // 
            resources.ApplyResources(this.buttonFindByNumber, "buttonFindByNumber");
            this.buttonFindByNumber.Name = "buttonFindByNumber";
            this.buttonFindByNumber.UseVisualStyleBackColor = true;
            this.buttonFindByNumber.Click += new System.EventHandler(this.buttonFindByNumber_Click);
            // 
            // textBoxNumber
            // 
            resources.ApplyResources(this.textBoxNumber, "textBoxNumber");
            this.textBoxNumber.Name = "textBoxNumber";
            // 
            // ltConfirmReplace
            // 
            resources.ApplyResources(this.ltConfirmReplace, "ltConfirmReplace");
            // 
            // ReplaceTextForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBox4);
            this.Controls.Add(this.tabControlFindBy);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            this.Name = "ReplaceTextForm";
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.groupBox4.ResumeLayout(false);
            this.contextMenuStripFoundItems.ResumeLayout(false);
            this.tabControlFindBy.ResumeLayout(false);
            this.tabPageByText.ResumeLayout(false);
            this.tabPageByNumber.ResumeLayout(false);
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.ResumeLayout(false);

        }

        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.TextBox tbFindText;
        private System.Windows.Forms.RadioButton rbFindText2;
        private System.Windows.Forms.RadioButton rbFindText1;
        private System.Windows.Forms.RadioButton rbFindText0;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.TextBox tbReplaceText;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Button buttonClose;
        private System.Windows.Forms.CheckBox checkBoxIgnoreCase;
        private System.Windows.Forms.Button buttonSearch;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.ListView listViewFoundItems;
        private System.Windows.Forms.ColumnHeader Text0Column;
        private System.Windows.Forms.ColumnHeader Text1Column;
        private System.Windows.Forms.ColumnHeader Text2Column;
        private System.Windows.Forms.ColumnHeader CommentColumn;
        private System.Windows.Forms.ColumnHeader TypeColumn;
        private System.Windows.Forms.CheckedListBox chlTables;
        private System.Windows.Forms.Button buttonReplace;
        private SeldaRio.Localization.LocalizedText ltConfirmReplace;
        private System.Windows.Forms.TabControl tabControlFindBy;
        private System.Windows.Forms.TabPage tabPageByText;
        private System.Windows.Forms.TabPage tabPageByNumber;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.CheckedListBox checkedListBoxByNumber;
        private System.Windows.Forms.Button buttonFindByNumber;
        private System.Windows.Forms.TextBox textBoxNumber;
        private System.Windows.Forms.ContextMenuStrip contextMenuStripFoundItems;
        private System.Windows.Forms.ToolStripMenuItem selectAllToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem selectNoneToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem invertSelectionToolStripMenuItem;
        private System.Windows.Forms.RadioButton radioButtonWholeText;
        private System.Windows.Forms.RadioButton radioButtonReplaceMatch;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.ColumnHeader HierachyColumn;
    }
}
