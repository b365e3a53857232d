/*
 * Event arguments for tree-grid nodes, exposing the base TreeViewEventArgs node typed as
 * TreeGridNode.
 */
using System;
using System.Windows.Forms;

namespace SeldaRio.Forms {
    public class TreeGridViewEventArgs : TreeViewEventArgs {
        public new TreeGridNode Node {
            get {
                // The cast expects the node passed to the base to be a TreeGridNode.
                TreeGridNode ret = (TreeGridNode)base.Node;
                return ret;
            }
        }


        public TreeGridViewEventArgs(TreeGridNode Node) : base(Node) { }

        public TreeGridViewEventArgs(TreeGridNode node, TreeViewAction action) : base(node, action) { }

        public TreeGridViewEventArgs(TreeViewEventArgs treeViewEventArgs) : base(treeViewEventArgs.Node, treeViewEventArgs.Action) { }
    }
}
