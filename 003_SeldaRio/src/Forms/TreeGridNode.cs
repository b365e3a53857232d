/*
 * Ties a tree node to a grid row (TreeGridSubItems) and keeps that row's position and visibility
 * in step with the node's place in the tree. Assigning TreeGridView takes the row out of the
 * previous grid and inserts it into the new grid at the node's depth-first position among all
 * nodes of its TreeView. The row is then shown or hidden according to the node's visibility.
 * Expanding a node shows its children's rows and goes on into their visible descendants, while
 * collapsing hides the rows of every descendant. Nodes builds a new TreeGridNodeCollection on each
 * call, bound to this node's grid, so nodes added through it get rows in the same grid. Disposing
 * detaches the row from the grid and disposes it.
 */
namespace SeldaRio.Forms
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Runtime.Serialization;
    using System.Threading;
    using System.Windows.Forms;

    [Serializable]
    public class TreeGridNode : AdvancedTreeNode, IDisposable
    {
        /// <summary>
        /// This is the backing delegate of the TreeGridViewChanged event, read by
        /// OnTreeGridViewChanged.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private EventHandler<EventArgs> TreeGridViewChangedEvent;

        private TreeGridSubItems _SubItems;

        private TreeGridView _TreeGridView;



        public event EventHandler<EventArgs> TreeGridViewChanged
        {
            // The combined delegate is swapped in with CompareExchange, and the loop retries when
            // another thread changed the field in between, so no subscription is lost.
            add
            {
                EventHandler<EventArgs> handler = this.TreeGridViewChangedEvent;
                EventHandler<EventArgs> comparand;
                do
                {
                    comparand = handler;
                    EventHandler<EventArgs> handler3 = (EventHandler<EventArgs>)Delegate.Combine(comparand, value);
                    handler = Interlocked.CompareExchange<EventHandler<EventArgs>>(ref this.TreeGridViewChangedEvent, handler3, comparand);
                }
                while (handler != comparand);
            }
            remove
            {
                EventHandler<EventArgs> handler = this.TreeGridViewChangedEvent;
                EventHandler<EventArgs> comparand;
                do
                {
                    comparand = handler;
                    EventHandler<EventArgs> handler3 = (EventHandler<EventArgs>)Delegate.Remove(comparand, value);
                    handler = Interlocked.CompareExchange<EventHandler<EventArgs>>(ref this.TreeGridViewChangedEvent, handler3, comparand);
                }
                while (handler != comparand);
            }
        }
        /// <summary>
        /// Gets the collection of tree nodes that are assigned to the current tree node.
        /// </summary>
        /// <value>
        /// A <see cref="T:SeldaRio.Forms.TreeGridNodeCollection" /> that represents the tree nodes assigned to the current tree node.
        /// </value>

        public new TreeGridNodeCollection Nodes
        {
            get
            {
                // Each call wraps the base node list again. Nodes added through the wrapper
                // receive this node's current grid.
                return new TreeGridNodeCollection(base.Nodes, this._TreeGridView);
            }
        }

        internal TreeGridView TreeGridView
        {
            get
            {
                return this._TreeGridView;
            }
            set
            {
                if (this._TreeGridView != null)
                {
                    // Removing the row from the previous grid first keeps the row in at most one
                    // grid's Rows.
                    this._TreeGridView.SubItems.Rows.Remove(this._SubItems);
                }
                this._TreeGridView = value;
                if (this._TreeGridView != null)
                {
                    // The index is the node's pre-order position in the whole tree. With roots A
                    // (child A1) and B, A gets 0, A1 gets 1 and B gets 2. When the node is not
                    // found, the index is -1 and no row is added.
                    int rowindex = this.CalculateGridRowIndex(this);
                    if (rowindex >= 0)
                    {
                        // When the grid has fewer rows than the index, for example while earlier
                        // nodes are still being attached, the row is appended at the end.
                        if (this._TreeGridView.SubItems.Rows.Count > rowindex)
                        {
                            this._TreeGridView.SubItems.Rows.Insert(rowindex, this._SubItems);
                        }
                        else
                        {
                            this._TreeGridView.SubItems.Rows.Add(this._SubItems);
                        }
                        // Root nodes are always shown. The non-short-circuit | evaluates both
                        // operands.
                        if (this.IsVisible | (this.Level == 0))
                        {
                            this.ShowSubItems();
                        }
                        else
                        {
                            this.HideSubItems();
                        }
                    }
                }
                // The event is raised on every assignment, null included.
                this.OnTreeGridViewChanged();
            }
        }

        public TreeGridSubItems SubItems
        {
            get
            {
                return this._SubItems;
            }
        }


        #region  Constructors
        /// <summary>
        /// Every constructor creates the node's row bound to this node, so SubItems is never null
        /// after construction.
        /// </summary>
        public TreeGridNode()
        {
            this._SubItems = new TreeGridSubItems(this);
        }


        public TreeGridNode(string text) : base(text)
        {
            this._SubItems = new TreeGridSubItems(this);
        }

        /// <summary>
        /// The row is created new rather than read from the serialized data.
        /// </summary>
        public TreeGridNode(SerializationInfo serializationInfo, StreamingContext context) : base(serializationInfo, context)
        {
            this._SubItems = new TreeGridSubItems(this);
        }
        public TreeGridNode(string text, TreeNode[] children) : base(text, children)
        {
            this._SubItems = new TreeGridSubItems(this);
        }
 
        public TreeGridNode(string text, int ImageIndex, int selectedImageIndex) : base(text, ImageIndex, selectedImageIndex)
        {
            this._SubItems = new TreeGridSubItems(this);
        }
        
        public TreeGridNode(string text, int imageIndex, int selectedImageIndex, AdvancedTreeNode[] children) : base(text, imageIndex, selectedImageIndex, children)
        {
            this._SubItems = new TreeGridSubItems(this);
        }
        #endregion

        #region  Methods

        internal void ShowSubItems()
        {
            this._SubItems.Visible = true;
            if (this._TreeGridView != null)
            {
                // The row height is matched to the tree's item height so that rows line up with
                // the tree lines.
                this._SubItems.Height = this._TreeGridView.TreeView.ItemHeight;
            }
            using (var enumerator = this.Nodes.GetEnumerator())
            {
                while (enumerator.MoveNext())
                {
                    TreeGridNode current = enumerator.Current;
                    // Only visible children are followed, so rows under collapsed branches stay
                    // hidden.
                    if (current.IsVisible)
                    {
                        current.ShowSubItems();
                    }
                }
            }
        }

        /// <summary>
        /// The whole subtree is hidden without checks, because no descendant of a hidden row can be
        /// on screen.
        /// </summary>
        internal void HideSubItems()
        {
            this._SubItems.Visible = false;
            using (var enumerator = this.Nodes.GetEnumerator())
            {
                while (enumerator.MoveNext())
                {
                    TreeGridNode current = enumerator.Current;
                    current.HideSubItems();
                }
            }
        }
        internal override void OnAfterExpand(TreeViewEventArgs e)
        {
            // Each direct child is shown, and each one continues only into its own visible
            // children.
            using (var enumerator = this.Nodes.GetEnumerator())
            {
                while (enumerator.MoveNext())
                {
                    TreeGridNode current = enumerator.Current;
                    current.ShowSubItems();
                }
            }
            base.OnAfterExpand(e);
        }
        internal override void OnAfterCollapse(TreeViewEventArgs e)
        {
            // Collapsing hides the rows of every descendant, however deep.
            using (var enumerator = this.Nodes.GetEnumerator())
            {
                while (enumerator.MoveNext())
                {
                    TreeGridNode current = enumerator.Current;
                    current.HideSubItems();
                }
            }
            base.OnAfterCollapse(e);
        }
        protected virtual void OnTreeGridViewChanged()
        {
            // Copying to a local first keeps a concurrent unsubscribe from setting the field to
            // null between the check and the call.
            EventHandler<EventArgs> treeGridViewChangedEvent = this.TreeGridViewChangedEvent;
            if (treeGridViewChangedEvent != null)
            {
                treeGridViewChangedEvent(this, EventArgs.Empty);
            }
        }

        private int CalculateGridRowIndex(TreeNode treeNode)
        {
            IEnumerator enumerator = this.TreeView.Nodes.GetEnumerator();
            // The counter starts at -1 because CountTreeNodesUnitl increments it before comparing,
            // so the first root counts as 0.
            int num = -1;
            int result;
            try
            {
                while (enumerator.MoveNext())
                {
                    TreeNode startNode = (TreeNode)enumerator.Current;
                    if (this.CountTreeNodesUnitl(treeNode, startNode, ref num))
                    {
                        result = num;
                        return result;
                    }
                }
            }
            finally
            {
                if (enumerator is IDisposable)
                {
                    (enumerator as IDisposable).Dispose();
                }
            }
            // -1 means the node does not occur under any root of the TreeView.
            result = -1;
            return result;
        }

        private bool CountTreeNodesUnitl(TreeNode treeNode, TreeNode startNode, ref int Index)
        {
            // Every visited node adds one, the target included. The result is therefore the number
            // of nodes that come before the target in pre-order.
            Index = checked(Index + 1);
            bool result;
            if (treeNode == startNode)
            {
                result = true;
            }
            else
            {
                IEnumerator enumerator = startNode.Nodes.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        TreeNode startNode2 = (TreeNode)enumerator.Current;
                        // The search stops at the first match, leaving Index at the target's
                        // position. Finding A1 under root A gives A = 0 and then A1 = 1, which is
                        // returned.
                        if (this.CountTreeNodesUnitl(treeNode, startNode2, ref Index))
                        {
						    result = true;
						    return result;
                        }
                    }
                }
                finally
                {
                    if (enumerator is IDisposable)
                    {
                        (enumerator as IDisposable).Dispose();
                    }
                }
                result = false;
            }
			return result;
        }
        #endregion
        #region IDisposable Support
        private bool disposedValue = false;

        protected virtual void Dispose(bool disposing)
        {
            if (!this.disposedValue)
            {
                if (disposing)
                {
                    // Setting null takes the row out of the grid and raises TreeGridViewChanged
                    // before the row is disposed.
                    this.TreeGridView = null;
                    this._SubItems.Dispose();
                }
            }
            // The flag is also set when disposing is false, so a later Dispose(true) does nothing.
            this.disposedValue = true;
        }

        public void Dispose()
        {
            this.Dispose(true);
            System.GC.SuppressFinalize(this);
        }
        #endregion
    }


}
