/*
 * Four separate WinForms helpers that share no state. The first is a tree view that keeps its own
 * list of selected nodes and paints them in highlight colours. The second is a wait window with no
 * close box. The third is a modal error window that shows an exception's text. The fourth is a
 * column chooser that switches the visibility of a DataGridView's columns.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Velvibex.GaldaTia.Ms.Common
{
    /// <summary>A tree view in which Ctrl-click adds nodes to the selection (SelectedNodes).</summary>
    public class MultiSelectTreeView : TreeView
    {
        /// <summary>
        /// This list is the multi-selection; the base TreeView's single SelectedNode is separate
        /// from it.
        /// </summary>
        List<TreeNode> selectedNodes = new List<TreeNode>();

        public List<TreeNode> SelectedNodes
        {
            get { return selectedNodes; }
            set
            {
                // The old nodes are repainted first, so nodes dropped from the selection lose
                // their highlight; assigning null stores an empty list, so selectedNodes is never
                // null.
                MarkNodes(selectedNodes, false);
                selectedNodes = value ?? new List<TreeNode>();
                MarkNodes(selectedNodes, true);
            }
        }

        void MarkNodes(IEnumerable<TreeNode> nodes, bool selected)
        {
            foreach (var node in nodes)
            {
                // Unselected nodes take the tree's own BackColor and ForeColor, not system
                // defaults.
                node.BackColor = selected ? SystemColors.Highlight : BackColor;
                node.ForeColor = selected ? SystemColors.HighlightText : ForeColor;
            }
        }

        protected override void OnBeforeSelect(TreeViewCancelEventArgs e)
        {
            base.OnBeforeSelect(e);
            if (e.Node == null) return;
            // With Ctrl held the clicked node is toggled in a copy of the list. For example, {A,B}
            // with B Ctrl-clicked becomes {A}, and with C Ctrl-clicked becomes {A,B,C}. The copy
            // lets the setter unmark the old list before it marks the new one.
            if ((ModifierKeys & Keys.Control) == Keys.Control)
            {
                var nodes = new List<TreeNode>(selectedNodes);
                if (!nodes.Remove(e.Node)) nodes.Add(e.Node);
                SelectedNodes = nodes;
            }
            else
                SelectedNodes = new List<TreeNode> { e.Node };
        }

        protected override void OnAfterSelect(TreeViewEventArgs e)
        {
            // Whatever node the tree ends up selecting is put into the list, and it becomes the
            // only selection if it was not already in it.
            if (e.Node != null && !selectedNodes.Contains(e.Node))
                SelectedNodes = new List<TreeNode> { e.Node };
            base.OnAfterSelect(e);
        }
    }

    /// <summary>A small modal window that says to wait; the worker closes it through Invoke.</summary>
    public class WaitDialog : Form
    {
        public WaitDialog()
        {
            Text = "";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            // Without a control box the user cannot close the window; only code can.
            ControlBox = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(240, 60);
            Controls.Add(new Label { Text = "Please wait...", Dock = DockStyle.Fill, TextAlign = ContentAlignment.MiddleCenter });
            // the handle must exist before a worker thread calls Invoke on it
            CreateHandle();
        }
    }

    /// <summary>Shows a message with the exception's details below it.</summary>
    public static class ExceptionDialog
    {
        public static DialogResult ShowDialog(string message, Exception exception)
        {
            using (var form = new Form { Text = "Error", Size = new Size(560, 360), StartPosition = FormStartPosition.CenterScreen })
            {
                // A null exception gives an empty details box.
                var details = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, Dock = DockStyle.Fill, Text = exception == null ? "" : exception.ToString() };
                var ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
                // Docking is laid out from the last added control back to the first, so the Fill
                // box, added first, takes the space left between the top label and the bottom
                // button.
                form.Controls.Add(details);
                form.Controls.Add(new Label { Text = message, Dock = DockStyle.Top, Height = 48 });
                form.Controls.Add(ok);
                form.AcceptButton = ok;
                // Pressing the button returns OK; closing the window any other way returns Cancel,
                // and the using block disposes the form either way.
                return form.ShowDialog();
            }
        }
    }

    /// <summary>Lets the user tick which columns of a grid are visible.</summary>
    public class DataGridViewColumnSelection : Form
    {
        public DataGridViewColumnSelection(DataGridView grid)
        {
            Text = "Columns";
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(260, 320);
            var list = new CheckedListBox { Dock = DockStyle.Fill, CheckOnClick = true };
            // Item i of the list stands for column index i, and the Click handler relies on that
            // order.
            foreach (DataGridViewColumn column in grid.Columns)
                list.Items.Add(column.HeaderText, column.Visible);
            var ok = new Button { Text = "OK", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
            // Visibility changes only when OK is pressed; closing the window any other way leaves
            // the grid as it was.
            ok.Click += (s, e) =>
            {
                for (int i = 0; i < list.Items.Count; i++)
                    grid.Columns[i].Visible = list.GetItemChecked(i);
            };
            Controls.Add(list);
            Controls.Add(ok);
            AcceptButton = ok;
        }
    }
}
