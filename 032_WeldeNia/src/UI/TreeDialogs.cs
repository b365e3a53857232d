/*
 * Holds two small dialogs over a tree. FindTreeNode selects the next node whose text contains the
 * search text; each FindNext call flattens the whole tree again, so nodes added or removed since
 * the last search are taken into account. DeleteTreeNodeDialogcs asks for confirmation with the
 * node's text and returns its answer only through the DialogResult of its OK and Cancel buttons.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace WeldeNia.Tree_View
{
    /// <summary>Finds the next tree node whose text contains the search text and selects it.</summary>
    public class FindTreeNode : Form
    {
        private readonly TreeView tree;
        private readonly TextBox textSearch = new TextBox { Width = 200 };

        public FindTreeNode(TreeView tree)
        {
            this.tree = tree;
            Text = LanguageHelper.GetLocalizedText("Find");
            FormBorderStyle = FormBorderStyle.FixedToolWindow;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            var find = new Button { Text = LanguageHelper.GetLocalizedText("Find next"), AutoSize = true };
            find.Click += (s, e) => FindNext();
            var panel = new FlowLayoutPanel { AutoSize = true, Padding = new Padding(6) };
            panel.Controls.Add(textSearch);
            panel.Controls.Add(find);
            Controls.Add(panel);
            AcceptButton = find;
        }

        /// <summary>Searches depth-first after the selected node, wrapping round once; false when nothing matches.</summary>
        public bool FindNext()
        {
            string text = textSearch.Text;
            // An empty search text matches nothing and leaves the selection as it is.
            if (text.Length == 0) return false;
            var all = new System.Collections.Generic.List<TreeNode>();
            Collect(tree.Nodes, all);
            // With no selection, or a selected node not in this tree, start is -1, so the search
            // begins at the first node.
            int start = tree.SelectedNode == null ? -1 : all.IndexOf(tree.SelectedNode);
            for (int i = 1; i <= all.Count; i++)
            {
                // Walks the list as a ring that starts after the selected node. With 5 nodes and
                // the selection at index 3, i = 1..5 visits 4, 0, 1, 2, 3, so the selected node is
                // checked last. An empty tree skips the loop entirely, so the modulo never divides
                // by zero.
                TreeNode node = all[(start + i + all.Count) % all.Count];
                // Case-insensitive substring match under the current culture.
                if (node.Text.IndexOf(text, StringComparison.CurrentCultureIgnoreCase) >= 0)
                {
                    tree.SelectedNode = node;
                    // EnsureVisible expands collapsed parents and scrolls the found node into
                    // view.
                    node.EnsureVisible();
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Pre-order walk: each node comes before its children, the same order the expanded tree
        /// shows, collapsed nodes included.
        /// </summary>
        private static void Collect(TreeNodeCollection nodes, System.Collections.Generic.List<TreeNode> all)
        {
            foreach (TreeNode n in nodes)
            {
                all.Add(n);
                Collect(n.Nodes, all);
            }
        }

        public string SearchText { get { return textSearch.Text; } set { textSearch.Text = value; } }
    }

    /// <summary>Asks whether the node's row (and what hangs below it) is to be deleted.</summary>
    public class DeleteTreeNodeDialogcs : Form
    {
        public DeleteTreeNodeDialogcs(CustomTreeNode node)
        {
            Text = LanguageHelper.GetLocalizedText("Delete");
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            StartPosition = FormStartPosition.CenterParent;
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            var ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            var cancel = new Button { Text = LanguageHelper.GetLocalizedText("Cancel"), DialogResult = DialogResult.Cancel };
            var panel = new FlowLayoutPanel { AutoSize = true, FlowDirection = FlowDirection.TopDown, Padding = new Padding(8) };
            // The localized question is a format string with the node's text inserted at {0}.
            panel.Controls.Add(new Label { Text = string.Format(LanguageHelper.GetLocalizedText("Delete '{0}'?"), node.Text), AutoSize = true });
            var buttons = new FlowLayoutPanel { AutoSize = true };
            buttons.Controls.Add(ok);
            buttons.Controls.Add(cancel);
            panel.Controls.Add(buttons);
            Controls.Add(panel);
            // Enter answers OK and Esc answers Cancel.
            AcceptButton = ok;
            CancelButton = cancel;
        }
    }
}
