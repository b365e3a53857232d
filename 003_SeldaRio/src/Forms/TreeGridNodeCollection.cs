/*
 * Wraps a TreeNodeCollection so it can be used as a typed list of TreeGridNode, and keeps grid
 * rows in step with tree membership. Every add and insert puts the node into the tree first and
 * then assigns the wrapper's grid, which places the node's row. Removal clears the grid of the
 * node and all its descendants, so their rows leave the grid. Typed enumeration works on a
 * snapshot list that leaves out plain TreeNode entries. The key overloads record their keys in a
 * dictionary held only by this wrapper instance.
 */
namespace SeldaRio.Forms
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.Windows.Forms;

	[Serializable]
    public class TreeGridNodeCollection : IList<TreeGridNode>, ICollection<TreeGridNode> , IEnumerable<TreeGridNode>
    {
        private TreeNodeCollection _TreeNodeCollection;

        private TreeGridView _TreeGridView;

        /// <summary>
        /// The dictionary is created on the first keyed add or insert. Dictionary.Add throws
        /// ArgumentException for a duplicate key before the node is added to the tree.
        /// </summary>
        private Dictionary<string, TreeNode> _Keys;


        internal TreeGridNodeCollection(TreeNodeCollection TreeNodeCollection, TreeGridView TreeGridView)
        {
            this._TreeNodeCollection = TreeNodeCollection;
            this._TreeGridView = TreeGridView;
        }

        public void Add(TreeGridNode item)
        {
            // The node must already be in the tree when its grid is assigned, because its row
            // index is found by searching the TreeView for it.
            this._TreeNodeCollection.Add(item);
            item.TreeGridView = this._TreeGridView;
        }
        public void Clear()
        {
            // The enumerator works on a snapshot, so removing items during the loop does not
            // disturb it. Remove catches its own exceptions, so a failing item does not stop the
            // loop.
            using (IEnumerator<TreeGridNode> enumerator = this.GetEnumerator())
            {
                while (enumerator.MoveNext())
                {
                    TreeGridNode item = enumerator.Current;
                    this.Remove(item);
                }
            }
        }
        public bool Contains(TreeGridNode item)
        {
            return this._TreeNodeCollection.Contains(item);
        }
        public void CopyTo(TreeGridNode[] array, int arrayIndex)
        {
            this._TreeNodeCollection.CopyTo(array, arrayIndex);
        }

        /// <summary>
        /// The count includes any plain TreeNode entries that typed enumeration leaves out.
        /// </summary>
        public int Count
        {
            get
            {
                return this._TreeNodeCollection.Count;
            }
        }

        public bool IsReadOnly
        {
            get
            {
                return this._TreeNodeCollection.IsReadOnly;
            }
        }
        /// <summary>
        /// Returns false instead of throwing when any step fails.
        /// </summary>
        public bool Remove(TreeGridNode item)
        {
            bool result;
            try
            {
                // Each child's subtree is detached first through DetachRows, then the item itself,
                // and only after that does it leave the tree.
                using (IEnumerator<TreeGridNode> enumerator = item.Nodes.GetEnumerator())
                {
                    while (enumerator.MoveNext())
                    {
                        TreeGridNode child = enumerator.Current;
                        this.DetachRows(child);
                    }
                }
                item.TreeGridView = null;
                this._TreeNodeCollection.Remove(item);
                result = true;
            }
            catch (System.Exception)
            {
				result = false;
            }
            return result;
        }
        /// <summary>
        /// Detaches in post-order: descendants first, then the node.
        /// </summary>
        private void DetachRows(TreeGridNode node)
        {
            foreach (TreeGridNode child in node.Nodes)
            {
                this.DetachRows(child);
            }
            node.TreeGridView = null;
        }

        [DebuggerStepThrough]
        public IEnumerator<TreeGridNode> GetEnumerator()
        {
            // Building a list snapshot lets callers remove nodes while they enumerate.
            // Non-TreeGridNode entries are skipped, so the count can be lower than Count.
            List<TreeGridNode> list = new List<TreeGridNode>();
            IEnumerator enumerator = this._TreeNodeCollection.GetEnumerator();
            try
            {
                while (enumerator.MoveNext())
                {
                    TreeNode treeNode = (TreeNode)enumerator.Current;
                    if (treeNode is TreeGridNode)
                    {
                        list.Add((TreeGridNode)treeNode);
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
            return list.GetEnumerator();
        }

        public int IndexOf(TreeGridNode item)
        {
            return this._TreeNodeCollection.IndexOf(item);
        }

        public void Insert(int index, TreeGridNode item)
        {
            this._TreeNodeCollection.Insert(index, item);
            item.TreeGridView = this._TreeGridView;
        }


        public TreeGridNode this[int index]
        {
            get
            {
                // The cast throws InvalidCastException when the entry at that index is a plain
                // TreeNode.
                return (TreeGridNode)this._TreeNodeCollection[index];
            }
            set
            {
                this._TreeNodeCollection[index] = value;
            }
        }
        /// <summary>
        /// Like Remove, takes the rows of the node and of all its descendants out of the grid.
        /// </summary>
        public void RemoveAt(int index)
        {
            // Unlike Remove, failures here propagate to the caller.
            TreeGridNode treeGridNode = this[index];
            this.DetachRows(treeGridNode);
            this._TreeNodeCollection.Remove(treeGridNode);
        }

        /// <summary>
        /// This enumerates the live collection, including plain TreeNode entries, and it backs the
        /// non-generic IEnumerable.GetEnumerator.
        /// </summary>
        public virtual IEnumerator GetEnumerator2()
        {
            return this._TreeNodeCollection.GetEnumerator();
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return this.GetEnumerator2();
        }


		/// <summary>
		/// Creates the node, adds it, gives it this collection's grid and returns it, in the same
		/// order as Add(TreeGridNode).
		/// </summary>
		public TreeGridNode Add(string text)
		{
			TreeGridNode treeGridNode = new TreeGridNode(text);
			this._TreeNodeCollection.Add(treeGridNode);
			treeGridNode.TreeGridView = this._TreeGridView;
			return treeGridNode;
		}
		public TreeGridNode Add(string key, string text)
		{
			TreeGridNode treeGridNode = new TreeGridNode(text);
			if (this._Keys == null)
			{
				this._Keys = new Dictionary<string, TreeNode>();
			}
			// The key is recorded before the node is added, so a duplicate key leaves the tree
			// unchanged.
			this._Keys.Add(key, treeGridNode);
			this._TreeNodeCollection.Add(treeGridNode);
			treeGridNode.TreeGridView = this._TreeGridView;
			return treeGridNode;
		}
		public TreeGridNode Add(string key, string text, int ImageIndex)
		{
			TreeGridNode treeGridNode = new TreeGridNode(text);
			// Image settings are applied before the node joins the tree. The keyed overloads below
			// follow the same steps.
			treeGridNode.ImageIndex = ImageIndex;
			if (this._Keys == null)
			{
				this._Keys = new Dictionary<string, TreeNode>();
			}
			this._Keys.Add(key, treeGridNode);
			this._TreeNodeCollection.Add(treeGridNode);
			treeGridNode.TreeGridView = this._TreeGridView;
			return treeGridNode;
		}
		public TreeGridNode Add(string key, string text, string ImageKey)
		{
			TreeGridNode treeGridNode = new TreeGridNode(text);
			treeGridNode.ImageKey = ImageKey;
			if (this._Keys == null)
			{
				this._Keys = new Dictionary<string, TreeNode>();
			}
			this._Keys.Add(key, treeGridNode);
			this._TreeNodeCollection.Add(treeGridNode);
			treeGridNode.TreeGridView = this._TreeGridView;
			return treeGridNode;
		}
		public TreeGridNode Add(string key, string text, int ImageIndex, int selectedImageIndex)
		{
			TreeGridNode treeGridNode = new TreeGridNode(text);
			treeGridNode.ImageIndex = ImageIndex;
			treeGridNode.SelectedImageIndex = selectedImageIndex;
			if (this._Keys == null)
			{
				this._Keys = new Dictionary<string, TreeNode>();
			}
			this._Keys.Add(key, treeGridNode);
			this._TreeNodeCollection.Add(treeGridNode);
			treeGridNode.TreeGridView = this._TreeGridView;
			return treeGridNode;
		}
		public TreeGridNode Add(string key, string text, string ImageKey, string selectedImageKey)
		{
			TreeGridNode treeGridNode = new TreeGridNode(text);
			treeGridNode.ImageKey = ImageKey;
			treeGridNode.SelectedImageKey = selectedImageKey;
			if (this._Keys == null)
			{
				this._Keys = new Dictionary<string, TreeNode>();
			}
			this._Keys.Add(key, treeGridNode);
			this._TreeNodeCollection.Add(treeGridNode);
			treeGridNode.TreeGridView = this._TreeGridView;
			return treeGridNode;
		}
		/// <summary>
		/// Creates the node, inserts it at the index and assigns the grid, so its row goes to the
		/// matching pre-order position.
		/// </summary>
		public TreeGridNode Insert(int index, string text)
		{
			TreeGridNode treeGridNode = new TreeGridNode(text);
			this._TreeNodeCollection.Insert(index, treeGridNode);
			treeGridNode.TreeGridView = this._TreeGridView;
			return treeGridNode;
		}
		public TreeGridNode Insert(int index, string key, string text)
		{
			TreeGridNode treeGridNode = new TreeGridNode(text);
			if (this._Keys == null)
			{
				this._Keys = new Dictionary<string, TreeNode>();
			}
			// A duplicate key throws here, before the tree is changed. The remaining Insert
			// overloads differ only in which image properties they set.
			this._Keys.Add(key, treeGridNode);
			this._TreeNodeCollection.Insert(index, treeGridNode);
			treeGridNode.TreeGridView = this._TreeGridView;
			return treeGridNode;
		}
		public TreeGridNode Insert(int index, string key, string text, int ImageIndex)
		{
			TreeGridNode treeGridNode = new TreeGridNode(text);
			treeGridNode.ImageIndex = ImageIndex;
			if (this._Keys == null)
			{
				this._Keys = new Dictionary<string, TreeNode>();
			}
			this._Keys.Add(key, treeGridNode);
			this._TreeNodeCollection.Insert(index, treeGridNode);
			treeGridNode.TreeGridView = this._TreeGridView;
			return treeGridNode;
		}
		public TreeGridNode Insert(int index, string key, string text, string ImageKey)
		{
			TreeGridNode treeGridNode = new TreeGridNode(text);
			treeGridNode.ImageKey = ImageKey;
			if (this._Keys == null)
			{
				this._Keys = new Dictionary<string, TreeNode>();
			}
			this._Keys.Add(key, treeGridNode);
			this._TreeNodeCollection.Insert(index, treeGridNode);
			treeGridNode.TreeGridView = this._TreeGridView;
			return treeGridNode;
		}
		public TreeGridNode Insert(int index, string key, string text, int ImageIndex, int selectedImageIndex)
		{
			TreeGridNode treeGridNode = new TreeGridNode(text);
			treeGridNode.ImageIndex = ImageIndex;
			treeGridNode.SelectedImageIndex = selectedImageIndex;
			if (this._Keys == null)
			{
				this._Keys = new Dictionary<string, TreeNode>();
			}
			this._Keys.Add(key, treeGridNode);
			this._TreeNodeCollection.Insert(index, treeGridNode);
			treeGridNode.TreeGridView = this._TreeGridView;
			return treeGridNode;
		}
		public TreeGridNode Insert(int index, string key, string text, string ImageKey, string selectedImageKey)
		{
			TreeGridNode treeGridNode = new TreeGridNode(text);
			treeGridNode.ImageKey = ImageKey;
			treeGridNode.SelectedImageKey = selectedImageKey;
			if (this._Keys == null)
			{
				this._Keys = new Dictionary<string, TreeNode>();
			}
			this._Keys.Add(key, treeGridNode);
			this._TreeNodeCollection.Insert(index, treeGridNode);
			treeGridNode.TreeGridView = this._TreeGridView;
			return treeGridNode;
		}
	}
}
