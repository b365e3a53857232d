/*
 * Shows the batches of a BDE database between fromDate and toDate as a tree whose top-level groups
 * depend on BatchOrder. LoadData reads the batches through BatchRepReader and rebuilds every node,
 * then selects the same batch again by its Prid. Batch nodes carry their Batch in Tag, while group
 * nodes carry no tag, and the selection and check properties work out which nodes are batches from
 * that. With MultiSelection on, a user's check on a group cascades to every node below it. The
 * tree's select and check events are passed on under batch-specific event names.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchReport;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// The batches of the BDE database in a time range, grouped by area, program, unit or day. One batch is selected;
    /// with MultiSelection several are checked.
    /// </summary>
    public class BatchTreeView : UserControl
    {
        public enum EnumBatchOrder
        {
            Time,
            Program,
            Unit,
            Day
        }

        private readonly TreeView tree = new TreeView { Dock = DockStyle.Fill, HideSelection = false };
        private IconSizeType _IconSize = IconSizeType.Small;

        public event TreeViewCancelEventHandler BeforeSelectedBatch;
        public event TreeViewEventHandler AfterSelectedBatch;
        public event TreeViewCancelEventHandler BeforeSelectedBatchesChanged;
        public event TreeViewEventHandler AfterSelectedBatchesChanged;

        public BatchTreeView()
        {
            Controls.Add(tree);
            // The default range is the seven days up to one hour from now. For example, a control
            // created at 10:00 reads from 11:00 seven days ago to 11:00 today.
            toDate = DateTime.Now.AddHours(1);
            fromDate = toDate.AddDays(-7);
            // Only nodes tagged with a Batch pass BeforeSelect on, so group nodes never raise
            // BeforeSelectedBatch. AfterSelect below is passed on for every node.
            tree.BeforeSelect += (s, e) => { if (e.Node != null && e.Node.Tag is Batch) BeforeSelectedBatch?.Invoke(this, e); };
            tree.AfterSelect += (s, e) => AfterSelectedBatch?.Invoke(this, e);
            tree.BeforeCheck += (s, e) => BeforeSelectedBatchesChanged?.Invoke(this, e);
            tree.AfterCheck += Tree_AfterCheck;
        }

        public BDE Bde { get; set; }

        public EnumBatchOrder BatchOrder { get; set; } = EnumBatchOrder.Time;

        public DateTime fromDate { get; set; }

        public DateTime toDate { get; set; }

        /// <summary>the length of the range; setting it moves the start, the end stays</summary>
        public TimeSpan Timespan
        {
            get { return toDate - fromDate; }
            // Only the start moves. With toDate at 11:00, setting two hours makes fromDate 09:00.
            set { fromDate = toDate - value; }
        }

        public IconSizeType IconSize
        {
            get { return _IconSize; }
            set
            {
                _IconSize = value;
                // Row heights are 18, 26 or 34 pixels for the small, medium and large sizes.
                tree.ItemHeight = value == IconSizeType.Large ? 34 : value == IconSizeType.Medium ? 26 : 18;
            }
        }

        /// <summary>batches are checked instead of selected (several at once)</summary>
        public bool MultiSelection
        {
            get { return tree.CheckBoxes; }
            set
            {
                // Setting the same value again does nothing, so existing checks stay as they are.
                if (tree.CheckBoxes == value) return;
                tree.CheckBoxes = value;
                // Switching to single selection clears every check, so old checks do not come back
                // when checkboxes are turned on again.
                if (!value)
                    foreach (TreeNode node in AllNodes(tree.Nodes)) node.Checked = false;
            }
        }

        public Batch SelectedBatch
        {
            get { return tree.SelectedNode?.Tag as Batch; }
            set
            {
                if (value == null)
                {
                    tree.SelectedNode = null;
                    return;
                }
                // The match is by Prid rather than by reference, because LoadData builds new Batch
                // objects. With the Unit order, one batch can sit under several units, and the
                // first node in depth-first order is chosen.
                TreeNode node = AllNodes(tree.Nodes).FirstOrDefault(n => n.Tag is Batch && ((Batch)n.Tag).Prid == value.Prid);
                // A batch that is not in the tree leaves the current selection unchanged.
                if (node != null) tree.SelectedNode = node;
            }
        }

        /// <summary>the checked batches (each once), or with MultiSelection off the selected one</summary>
        public List<Batch> SelectedBatches
        {
            get
            {
                var batches = new List<Batch>();
                // Without checkboxes the list holds the selected batch alone, or is empty when a
                // group or nothing is selected.
                if (!MultiSelection)
                {
                    if (SelectedBatch != null) batches.Add(SelectedBatch);
                    return batches;
                }
                foreach (TreeNode node in AllNodes(tree.Nodes))
                {
                    var batch = node.Tag as Batch;
                    // A batch appears under each of its main units in the Unit order, so
                    // duplicates are removed by Prid and each batch is listed once.
                    if (node.Checked && batch != null && !batches.Any(b => b.Prid == batch.Prid)) batches.Add(batch);
                }
                return batches;
            }
        }

        public override System.Drawing.Font Font
        {
            get { return base.Font; }
            set { base.Font = value; tree.Font = value; }
        }

        public override ContextMenuStrip ContextMenuStrip
        {
            get { return base.ContextMenuStrip; }
            set { base.ContextMenuStrip = value; tree.ContextMenuStrip = value; }
        }

        /// <summary>Reads the batches of the range anew; the selected batch stays selected when it is still there.</summary>
        public void LoadData()
        {
            // The selection is captured before the nodes are cleared, because clearing them drops
            // it.
            Batch selected = SelectedBatch;
            var reader = new BatchRepReader(Bde);
            // The reader sorts by program only for the Program order. Every other order reads by
            // time, and the Day order re-sorts its groups afterwards.
            var batches = reader.GetBatches(fromDate, toDate, BatchOrder == EnumBatchOrder.Program ? BatchRepReader.EnumBatchOrder.ByProgram : BatchRepReader.EnumBatchOrder.ByTime);

            tree.BeginUpdate();
            tree.Nodes.Clear();
            foreach (Batch batch in batches)
            {
                switch (BatchOrder)
                {
                    case EnumBatchOrder.Program:
                        // Builds three levels: area, then a group such as "12: Name" from ProgNo
                        // and ProgName, then the batch.
                        AddBatchNode(GroupNode(GroupNode(tree.Nodes, batch.AreaName).Nodes, batch.ProgNo + ": " + batch.ProgName).Nodes, batch);
                        break;
                    case EnumBatchOrder.Unit:
                        // The area group is created even when the batch has no main unit, so an
                        // area node can end up with nothing below it.
                        TreeNode area = GroupNode(tree.Nodes, batch.AreaName);
                        foreach (Unit unit in batch.Units.Where(u => u.UnitType == EnumUnitType.MainUnit))
                            AddBatchNode(GroupNode(area.Nodes, unit.Name).Nodes, batch);
                        break;
                    case EnumBatchOrder.Day:
                        // Days are grouped by their long date text in the current culture.
                        AddBatchNode(GroupNode(tree.Nodes, batch.Time.Date.ToLongDateString()).Nodes, batch);
                        break;
                    default:
                        AddBatchNode(GroupNode(tree.Nodes, batch.AreaName).Nodes, batch);
                        break;
                }
            }
            if (BatchOrder == EnumBatchOrder.Day)
                SortNodes(tree.Nodes, n => -((Batch)AllNodes(n.Nodes).First().Tag).Time.Ticks);
            // Only the top level is expanded; deeper groups, as in the Program and Unit orders,
            // stay collapsed.
            foreach (TreeNode node in tree.Nodes) node.Expand();
            tree.EndUpdate();

            // Selects the batch again if it was reloaded; the setter clears the selection when
            // nothing was selected before.
            SelectedBatch = selected;
        }

        private static void SortNodes(TreeNodeCollection nodes, Func<TreeNode, long> key)
        {
            // OrderBy is stable, so groups with equal keys keep the order in which they were
            // added.
            TreeNode[] sorted = nodes.Cast<TreeNode>().OrderBy(key).ToArray();
            nodes.Clear();
            nodes.AddRange(sorted);
        }

        private static TreeNode GroupNode(TreeNodeCollection nodes, string text)
        {
            string key = text ?? "";
            // Looks a group up by its node name, which is set to the same text as the label. A
            // null text is grouped under the empty name.
            TreeNode node = nodes[key];
            if (node == null)
            {
                node = nodes.Add(key, key);
            }
            return node;
        }

        private static void AddBatchNode(TreeNodeCollection nodes, Batch batch)
        {
            nodes.Add(new TreeNode(batch.ToString()) { Tag = batch, ToolTipText = batch.ToStringShort() });
        }

        private void Tree_AfterCheck(object sender, TreeViewEventArgs e)
        {
            // A checked group checks the batches below it.
            if (e.Action != TreeViewAction.Unknown)
                foreach (TreeNode child in AllNodes(e.Node.Nodes)) child.Checked = e.Node.Checked;
            // Raised for every check change, including each one caused by the cascade, so
            // listeners can receive many calls for a single click.
            AfterSelectedBatchesChanged?.Invoke(this, e);
        }

        private static IEnumerable<TreeNode> AllNodes(TreeNodeCollection nodes)
        {
            foreach (TreeNode node in nodes)
            {
                yield return node;
                // Walks the tree depth-first, yielding each node before its children, with a
                // nested iterator for each level.
                foreach (TreeNode child in AllNodes(node.Nodes)) yield return child;
            }
        }
    }
}
