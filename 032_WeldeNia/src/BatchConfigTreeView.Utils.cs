/*
 * Runs the tree's context menu. On opening, the menu reloads its item texts from resources and
 * enables Edit and Delete according to the selected node. On click, it carries out delete, edit,
 * collapse, expand or find for the selection. Delete first asks for confirmation, moves the
 * selection away, then deletes the row inside a bulk update so the tree is refilled once. Edit
 * creates the node's DetailViewType and shows it in a non-modal DvDialog. Any exception is passed
 * to HandleError.
 */
using System;
using System.Windows.Forms;
using SeldaRio.BatchXpert.Utils;
using WeldeNia.UI;
using WeldeNia.Tree_View;

namespace WeldeNia
{
    partial class BatchConfigTreeView
    {
        #region Additional ContextMenuStrip-Stuff

        /// <summary>
        /// The clicked item is compared by reference with the menu fields, so at most one branch
        /// runs; exceptions are logged and shown instead of reaching the menu.
        /// </summary>
        private void contextMenuStrip_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            try
            {
                if (e.ClickedItem == toolStripMenuItemDelete)
                {
                    if (SelectedNode == null)
                        return;
                    TreeNode curSelectedNode = SelectedNode;
                    if (curSelectedNode is CustomTreeNode)
                    {
                        var curNode = (CustomTreeNode) curSelectedNode;
                        // A node with no backing row has nothing to delete, matching the Enabled
                        // rule set when the menu opens.
                        if (curNode.Row == null) return;
                        var tvdelete = new DeleteTreeNodeDialogcs(curNode);
                        if ( tvdelete.ShowDialog() != DialogResult.OK) return;
                        // Selection moves before the deletion, to the next sibling or to the
                        // parent when the node is last, so it never points at the node whose row
                        // is going away.
                        TreeNode NewSelectedNode = curNode.NextNode;
                        if (NewSelectedNode == null)
                            NewSelectedNode = curNode.Parent;
                        SelectedNode = NewSelectedNode;
                        // In bulk mode the RowDeleted handler's FillTreeView returns at once; the
                        // finally block still refills exactly once, even if Delete throws.
                        BeginBulkDataUpdate();
                        try
                        {
                            curNode.Row.Delete();
                        }
                        finally
                        {
                            EndBulkDataUpdate();
                        }
                    }
                }
                else if (e.ClickedItem == toolStripMenuItemEdit)
                {
                    if (SelectedNode == null)
                        return;
                    TreeNode curSelectedNode = SelectedNode;
                    if (curSelectedNode is CustomTreeNode)
                    {
                        var curNode = (CustomTreeNode) curSelectedNode;
                        // Set by the node's Init; null means the node has no editor, so nothing
                        // opens.
                        Type treeDetailViewType = curNode.DetailViewType;
                        if (treeDetailViewType == null)
                            return;
                        // Activator.CreateInstance(Type) needs a public parameterless constructor
                        // on the view type.
                        object o = Activator.CreateInstance(treeDetailViewType);
                        // DvBase views get the node through Init before being shown; other
                        // Controls are shown as created; any other object is created and then
                        // dropped.
                        if (o is DvBase)
                        {
                            ((DvBase) o).Init(curNode);
                            var dialog = new DvDialog((DvBase) o);
                            // Show is non-modal, so the tree stays usable while the editor is
                            // open.
                            dialog.Show();
                        }
                        else if (o is Control)
                        {
                            var dialog = new DvDialog((Control) o);
                            dialog.Show();
                        }
                    }
                }
                else if (e.ClickedItem == toolStripMenuItemCollapseAll)
                {
                    // Acts on every node of the owning TreeView, not only the selected subtree.
                    SelectedNode.TreeView.CollapseAll();
                }
                else if (e.ClickedItem == toolStripMenuItemCollapseBelow)
                {
                    // Only direct children collapse; the selected node itself keeps its state.
                    foreach (TreeNode childNode in SelectedNode.Nodes)
                    {
                        childNode.Collapse();
                    }
                }
                else if (e.ClickedItem == toolStripMenuItemExpandBelow)
                {
                    // Expands the node and each direct child, so two levels below it become
                    // visible; grandchildren's own children stay as they were.
                    SelectedNode.Expand();
                    foreach (TreeNode childNode in SelectedNode.Nodes)
                    {
                        childNode.Expand();
                    }
                }
                else if (e.ClickedItem == toolStripMenuItemFindNode)
                {
                    if (SelectedNode == null)
                        return;
                    // The finder is given the whole TreeView, not the selected node.
                    var find = new FindTreeNode(SelectedNode.TreeView);
                    find.Show();
                }
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
        }

        /// <summary>
        /// Runs each time the menu opens. Texts are reapplied through ApplyResources, which uses
        /// the current UI culture, and Edit, Delete, CollapseBelow and ExpandBelow are recomputed
        /// from the current selection; CollapseAll and FindNode are not changed here.
        /// </summary>
        private void contextMenuStrip_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BatchConfigTreeView));
            //Edit
            resources.ApplyResources(toolStripMenuItemEdit, "toolStripMenuItemEdit");

            //Delete
            resources.ApplyResources(toolStripMenuItemDelete, "toolStripMenuItemDelete");

            resources.ApplyResources(toolStripMenuItemCollapseAll, "toolStripMenuItemCollapseAll");
            resources.ApplyResources(toolStripMenuItemCollapseBelow, "toolStripMenuItemCollapseBelow");
            resources.ApplyResources(toolStripMenuItemExpandBelow, "toolStripMenuItemExpandBelow");
            resources.ApplyResources(toolStripMenuItemFindNode, "toolStripMenuItemFindNode");

            // Node selected?
            if (SelectedNode == null)
            {
                // no node selected
                toolStripMenuItemEdit.Enabled = false;
                toolStripMenuItemDelete.Enabled = false;
                toolStripMenuItemCollapseBelow.Enabled = false;
                toolStripMenuItemExpandBelow.Enabled = false;
            }
            else
            {
                TreeNode curSelectedNode = SelectedNode;
                if (curSelectedNode is CustomTreeNode)
                {
                    var curNode = (CustomTreeNode) curSelectedNode;
                    toolStripMenuItemEdit.Enabled = curNode.CanEdit();
                    // Delete needs both an editable node and a backing row, the same row check the
                    // click handler repeats.
                    toolStripMenuItemDelete.Enabled = curNode.CanEdit() && curNode.Row != null;

                    // do not allow to delete a UnitRecipe parameter
                    if (curNode.CustomParentNode != null && curNode.CustomParentNode.GetType() == typeof (ClassTreeNode))
                    {
                        // The type check is exact, so only direct children of a ClassTreeNode are
                        // blocked, not children of its subclasses, whatever CanEdit returns.
                        toolStripMenuItemDelete.Enabled = false;
                    }
                }
                else
                {
                    // A plain TreeNode has no row or editor, so neither action applies.
                    toolStripMenuItemEdit.Enabled = false;
                    toolStripMenuItemDelete.Enabled = false;
                }
            }
        }

        #endregion
    }
}
