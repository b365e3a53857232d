/*
 * Groups manual operations that are read in the background into tree nodes, and raises
 * SelectedManOpListChanged with the chosen group. BeginLoadData copies the reader, filter and
 * grouping, queries on a thread-pool thread, and hands the result back to the UI thread, where
 * ShowGroups rebuilds the nodes. Each group node's Tag is the list of its operations, which
 * SelectedManOpList returns. For the object-and-event grouping, the second level is built from the
 * lists of the first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.ManualOperations;

namespace SeldaRio.BatchXpert.Forms.Controls
{
    /// <summary>
    /// The manual operations that the filter selects, in groups (by day, object, event, or object and event); each
    /// group node holds the list of its operations.
    /// </summary>
    public class ManOpGroupTreeView : TreeView
    {
        private IconSizeType _IconSize = IconSizeType.Small;

        public event TreeViewEventHandler SelectedManOpListChanged;

        public ManOpGroupTreeView()
        {
            HideSelection = false;
        }

        public BDE Bde { get; set; }

        /// <summary>the reader to load with; when none is set, one on Bde is made</summary>
        public ManOpReader ManOpReader { get; set; }

        public ManOpReader.EnumManOpGroupBy GroupBy { get; set; } = ManOpReader.EnumManOpGroupBy.byTime;

        public ManOpFilterOption Filter { get; set; } = new ManOpFilterOption();

        public IconSizeType IconSize
        {
            get { return _IconSize; }
            set
            {
                _IconSize = value;
                ItemHeight = value == IconSizeType.Large ? 34 : value == IconSizeType.Medium ? 26 : 18;
            }
        }

        public List<ManOpEvent> SelectedManOpList
        {
            get { return SelectedNode?.Tag as List<ManOpEvent>; }
        }

        /// <summary>
        /// Starts loading the operations anew in the background; when they are there, the groups are rebuilt and the
        /// first one is selected.
        /// </summary>
        public void BeginLoadData()
        {
            // A reader set from outside is used as it is; otherwise a new one is made on Bde for
            // each load.
            ManOpReader reader = ManOpReader ?? new ManOpReader(Bde);
            // Filter and GroupBy are copied before the work is queued, so changing them during a
            // load does not affect the running query.
            ManOpFilterOption filter = Filter;
            ManOpReader.EnumManOpGroupBy groupBy = GroupBy;
            // the window handle, which BeginInvoke needs
            IntPtr handle = Handle;
            ThreadPool.QueueUserWorkItem(state =>
            {
                try
                {
                    IList<ManOpEvent> events = reader.GetManOpEvents(filter, groupBy);
                    // BeginInvoke posts to the UI thread, because the tree's nodes may be changed
                    // only there.
                    BeginInvoke(new Action(() => ShowGroups(events)));
                }
                catch (Exception ex)
                {
                    // A failed read is rethrown on the UI thread, wrapped with a message around
                    // the original exception.
                    BeginInvoke(new Action(() => { throw new InvalidOperationException("The manual operations could not be loaded: " + ex.Message, ex); }));
                }
            });
        }

        private void ShowGroups(IList<ManOpEvent> events)
        {
            BeginUpdate();
            Nodes.Clear();
            // ShowGroups reads the current GroupBy, not the copy made in BeginLoadData.
            switch (GroupBy)
            {
                case ManOpReader.EnumManOpGroupBy.byObject:
                    AddGroups(Nodes, events, m => m.ObjectCode + "  " + m.ObjectDescription);
                    break;
                case ManOpReader.EnumManOpGroupBy.byEventID:
                    AddGroups(Nodes, events, m => m.EventName);
                    break;
                case ManOpReader.EnumManOpGroupBy.byObjectAndEvent:
                    // Object groups are built first; each object node's own list is then split by
                    // event name underneath it.
                    foreach (TreeNode objectNode in AddGroups(Nodes, events, m => m.ObjectCode + "  " + m.ObjectDescription))
                        AddGroups(objectNode.Nodes, (List<ManOpEvent>)objectNode.Tag, m => m.EventName);
                    break;
                default:
                    // The default grouping is by day, in the current culture's short date text.
                    AddGroups(Nodes, events, m => m.Time.Date.ToShortDateString());
                    break;
            }
            EndUpdate();
            // Selecting the first group goes through OnAfterSelect, which raises
            // SelectedManOpListChanged.
            SelectedNode = Nodes.Count > 0 ? Nodes[0] : null;
            // With no groups nothing gets selected, so the event is raised here with a null node
            // to let listeners clear their view.
            if (Nodes.Count == 0) SelectedManOpListChanged?.Invoke(this, new TreeViewEventArgs(null));
        }

        private static List<TreeNode> AddGroups(TreeNodeCollection nodes, IEnumerable<ManOpEvent> events, Func<ManOpEvent, string> key)
        {
            var added = new List<TreeNode>();
            // LINQ GroupBy keeps the order in which each key first appears in the events.
            foreach (var group in events.GroupBy(key))
            {
                List<ManOpEvent> list = group.ToList();
                // The label shows the key and a count. Three operations with the event name
                // "Start" give "Start  (3)".
                var node = new TreeNode(group.Key + "  (" + list.Count + ")") { Tag = list };
                nodes.Add(node);
                added.Add(node);
            }
            return added;
        }

        protected override void OnAfterSelect(TreeViewEventArgs e)
        {
            base.OnAfterSelect(e);
            // Raised after every selection, whichever level the selected group is on.
            SelectedManOpListChanged?.Invoke(this, e);
        }
    }
}
