/*
 * Provides the grid row attached to one TreeGridNode, with a single text cell and no user
 * resizing. Selecting the row selects its node in the tree view.
 */
namespace SeldaRio.Forms
{
    using System;
    using System.Windows.Forms;

    [Serializable]
    public class TreeGridSubItems : DataGridViewRow
    {
        private TreeGridNode _TreeNode;

        internal TreeGridNode TreeNode
        {
            get
            {
                return this._TreeNode;
            }
            set
            {
                this._TreeNode = value;
            }
        }

        /// <summary>
        /// The internal redeclaration lets TreeGridNode show and hide the row through this type.
        /// </summary>
        new internal bool Visible
        {
            get
            {
                return base.Visible;
            }
            set
            {
                base.Visible = value;
            }
        }

        public TreeGridSubItems()
        {
            // A single text cell is added, which gives the row one column for the tree view.
            base.Resizable = DataGridViewTriState.False;
            base.Cells.Add(new DataGridViewTextBoxCell());
            base.Cells[0].ToolTipText = "Treeview Column";
        }


        /// <summary>
        /// Chaining to this() sets up the cell before the owning node is recorded.
        /// </summary>
        public TreeGridSubItems(TreeGridNode TreeNode) : this()
        {
            this._TreeNode = TreeNode;
        }

        /// <summary>
        /// Gets or sets a value that specifies whether the row is currently selected.
        /// </summary>
        public override bool Selected
        {
            get
            {
                return base.Selected;
            }
            set
            {
                base.Selected = value;
                // Only selecting the row updates the tree. Deselecting it leaves the tree's
                // SelectedNode unchanged.
                if (value)
                {
                    this._TreeNode.TreeView.SelectedNode = this._TreeNode;
                }
            }
        }
    }
}
