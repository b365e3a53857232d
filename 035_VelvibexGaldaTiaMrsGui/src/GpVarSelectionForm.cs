/*
 * Lets the user pick runtime variables and record them in one archive. Each time the dialog is
 * shown, it reloads the archive list and the runtime's groups and keeps the item table; a group's
 * variables are read from that table only when the group is first expanded. Add walks the checked
 * variable nodes, skips names already in the main form's tree, creates each remaining variable in
 * the chosen archive and shows it there.
 */
using System;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mrs.Gui
{
    /// <summary>
    /// Adds runtime variables to the recorder: a tree of the runtime's groups (filled when opened) with check boxes
    /// at the numeric variables, and the archive the checked ones are recorded into.
    /// </summary>
    class GpVarSelectionForm : Form
    {
        readonly MainForm mainForm;
        readonly TreeView treeView = new TreeView { Dock = DockStyle.Fill, CheckBoxes = true };
        readonly ComboBox archiveComboBox = new ComboBox { Dock = DockStyle.Top, DropDownStyle = ComboBoxStyle.DropDownList };
        DataTable items;

        internal GpVarSelectionForm(MainForm mainForm)
        {
            this.mainForm = mainForm;
            Text = "Add variables";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(360, 440);
            treeView.BeforeExpand += treeView_BeforeExpand;
            var add = new Button { Text = "Add", Dock = DockStyle.Bottom };
            add.Click += addButton_Click;
            // Docking is laid out from the last added control: the button takes the bottom, the
            // label the top, the combo box goes below the label, and the tree fills the rest.
            Controls.Add(treeView);
            Controls.Add(archiveComboBox);
            Controls.Add(new Label { Text = "Archive", Dock = DockStyle.Top, Height = 18 });
            Controls.Add(add);
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            archiveComboBox.Items.Clear();
            archiveComboBox.Items.AddRange(mainForm.mrs.Archives.Cast<object>().ToArray());
            if (archiveComboBox.Items.Count > 0) archiveComboBox.SelectedIndex = 0;
            DataSet set = mainForm.gp.GetGroupItemsDataSet();
            items = set.Tables["Item"];
            treeView.Nodes.Clear();
            treeView.Nodes.AddRange(set.Tables["Group"].Select("", "name").GroupsToTreeNodeArray());
        }

        /// <summary>A group's variables are loaded the first time it is opened (Tag false until then).</summary>
        void treeView_BeforeExpand(object sender, TreeViewCancelEventArgs e)
        {
            if (e.Node.Tag as bool? != false) return;
            e.Node.Nodes.Clear();
            // Quotes are doubled for the filter expression, so a group named Tank's becomes
            // 'Tank''s'.
            string group = e.Node.Text.Replace("'", "''");
            e.Node.Nodes.AddRange(items.Select("[group] = '" + group + "' AND datatype IN ('0', '1', '2')", "name").VariablesToTreeNodeArray());
            // Marks the group as loaded, so collapsing and reopening it keeps the nodes and their
            // check states.
            e.Node.Tag = true;
        }

        void addButton_Click(object sender, EventArgs e)
        {
            var archive = archiveComboBox.SelectedItem as ArchiveBase;
            if (archive == null) return;
            // Only two levels are walked, and nodes whose Tag is not a VarInfo are skipped, so
            // only loaded variable nodes count.
            foreach (TreeNode groupNode in treeView.Nodes)
                foreach (TreeNode node in groupNode.Nodes)
                {
                    var info = node.Tag as VarInfo;
                    if (!node.Checked || info == null) continue;
                    string varName = groupNode.Text + ":" + info.Name;
                    if (mainForm.varTreeView.Nodes.ContainsVarName(varName)) continue;
                    var variable = mainForm.mrs.AddVariable(archive, varName, info.Type);
                    // Uses the larger of the variable's refresh time and the archive's interval,
                    // in ms: a refresh of 250 with a 1 s archive gives 1000 ms.
                    variable.SampleInterval = TimeSpan.FromMilliseconds(Math.Max(info.RefreshTime, archive.SampleInterval.TotalMilliseconds));
                    mainForm.AddMrsVarToTreeView(variable);
                    node.Checked = false;
                }
            DialogResult = DialogResult.OK;
        }
    }
}
