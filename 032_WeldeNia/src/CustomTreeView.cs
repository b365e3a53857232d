using System;
using System.Collections.Generic;
using System.Data;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia
{
    /// <summary>
    /// A TreeView of CustomTreeNodes built from a BatchConfigDataSet. A refill reuses the nodes that stand
    /// for the same row, so expansion and selection survive it.
    /// </summary>
    public class CustomTreeView : TreeView
    {
        private BatchConfigDataSet _Data;

        public Dictionary<Type, int> ImageMap = new Dictionary<Type, int>();

        public virtual BatchConfigDataSet Data
        {
            get { return _Data; }
            set { _Data = value; }
        }

        public int GetImage(Type nodeType)
        {
            int index;
            return ImageMap.TryGetValue(nodeType, out index) ? index : 0;
        }

        public CustomTreeNode CreateNode(Type nodeType, CustomTreeNode parent, string text)
        {
            return CreateNode(nodeType, parent, text, null);
        }

        /// <summary>
        /// Returns the node of that type for that row below parent (the root when null), creating it when
        /// missing; numbers it in creation order (SortID) and (re)builds its sub-nodes.
        /// </summary>
        public CustomTreeNode CreateNode(Type nodeType, CustomTreeNode parent, string text, DataRow row)
        {
            TreeNodeCollection nodes = parent == null ? Nodes : parent.Nodes;
            CustomTreeNode node = null;
            int sortID = 0;
            foreach (TreeNode tn in nodes)
            {
                var ctn = tn as CustomTreeNode;
                if (ctn == null) continue;
                if (ctn.SortID != null) sortID = Math.Max(sortID, (int)ctn.SortID + 1);
                if (node == null && ctn.GetType() == nodeType && SameRow(ctn, row)) node = ctn;
            }
            if (node == null)
            {
                node = (CustomTreeNode)Activator.CreateInstance(nodeType);
                nodes.Add(node);
            }
            node.SortID = sortID;
            node.Init(text ?? "", row);
            return node;
        }

        private static bool SameRow(CustomTreeNode node, DataRow row)
        {
            if (ReferenceEquals(node.Row, row)) return true;
            if (node.Row == null || row == null || node.Row.Table != row.Table) return false;
            try
            {
                return node.KeyField != null && node.CompareRow(row);
            }
            catch (DeletedRowInaccessibleException)
            {
                return false;
            }
        }

        /// <summary>The first node of the given type that stands for the row, searched depth-first in nodes.</summary>
        public CustomTreeNode FindNodeByRowAndNodeType(TreeNodeCollection nodes, Type nodeType, DataRow row)
        {
            foreach (TreeNode tn in nodes)
            {
                var ctn = tn as CustomTreeNode;
                if (ctn != null && ctn.GetType() == nodeType && ReferenceEquals(ctn.Row, row)) return ctn;
                CustomTreeNode found = FindNodeByRowAndNodeType(tn.Nodes, nodeType, row);
                if (found != null) return found;
            }
            return null;
        }

        /// <summary>All nodes below nodes (recursively) that stand for the row.</summary>
        public CustomTreeNode[] FindNodesByRow(TreeNodeCollection nodes, DataRow row)
        {
            var found = new List<CustomTreeNode>();
            foreach (TreeNode tn in nodes)
            {
                var ctn = tn as CustomTreeNode;
                if (ctn != null && ReferenceEquals(ctn.Row, row)) found.Add(ctn);
                found.AddRange(FindNodesByRow(tn.Nodes, row));
            }
            return found.ToArray();
        }

        /// <summary>Checks or unchecks the node and everything below it.</summary>
        public void SetCheckState(TreeNode node, bool check)
        {
            node.Checked = check;
            foreach (TreeNode child in node.Nodes) SetCheckState(child, check);
        }
    }
}
