namespace SeldaRio.Forms
{
    using System;
    using System.Windows.Forms;

    /// <summary>
    /// Cancel event arguments for TreeGridView that hand out the node typed as TreeGridNode.
    /// </summary>
    public class TreeGridViewCancelEventArgs : TreeViewCancelEventArgs
    {
        /// <summary>
		/// Gets the <see cref="TreeGridNode"/> the event occurred on.
		/// </summary>
		/// <value>
		/// The <see cref="TreeGridNode"/> of the event.
		/// </value>

		public new TreeGridNode Node
        {
            get
            {
                // The cast throws if the event was raised for a plain TreeNode; only TreeGridNode
                // instances should reach these arguments.
                return (TreeGridNode)base.Node;
            }
        }
        /// <summary>
        /// Initializes a new instance of the <see cref="T:SeldaRio.Forms.TreeGridViewCancelEventArgs"/> class.
        /// </summary>
        /// <param name="node">
        /// The <see cref="T:SeldaRio.Forms.TreeGridNode"/> of the event.
        /// </param>
        /// <param name="cancel">
        /// <b>true</b> to cancel the event.
        /// </param>
        /// <param name="action">
        /// One of the <see cref="T:System.Windows.Forms.TreeViewAction"/> values.
        /// </param>
        public TreeGridViewCancelEventArgs(TreeGridNode node, bool cancel, TreeViewAction action)
            : base(node, cancel, action)
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="T:SeldaRio.Forms.TreeGridViewCancelEventArgs"/> class.
        /// </summary>
        /// <param name="treeViewEventArgs">
        /// The <see cref="T:System.Windows.Forms.TreeViewCancelEventArgs"/> to copy node, cancel state and action from.
        /// </param>
        public TreeGridViewCancelEventArgs(TreeViewCancelEventArgs treeViewEventArgs)
            : base(treeViewEventArgs.Node, treeViewEventArgs.Cancel, treeViewEventArgs.Action)
        {
        }
    }
}
