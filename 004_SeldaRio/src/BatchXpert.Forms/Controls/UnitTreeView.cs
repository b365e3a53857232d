/*
 * Lists the units of SelectedBatch, each with its events as child nodes. Unit nodes carry the Unit
 * in Tag and event nodes carry the UnitEvent, so SelectedSequence and SelectedEvent can read
 * either from the selected node. Running or aborted units can be coloured, and every selection
 * raises two events.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchReport;

namespace SeldaRio.BatchXpert.Forms.Controls
{
    /// <summary>The units of a batch, each with its events below it; running and aborted units can be marked by colour.</summary>
    public class UnitTreeView : TreeView
    {
        private Batch _SelectedBatch;
        private IconSizeType _IconSize = IconSizeType.Small;

        /// <summary>raised after a unit or an event was selected (SelectedSequence is the unit)</summary>
        public event TreeViewEventHandler AfterSelectedSequence;
        /// <summary>raised after a unit or an event was selected (SelectedEvent is the event, or null for a unit)</summary>
        public event TreeViewEventHandler AfterSelectedSeqEvent;

        public UnitTreeView()
        {
            HideSelection = false;
        }

        public BDE Bde { get; set; }
        public bool MarkRunningUnits { get; set; } = true;
        public bool MarkAbortedUnits { get; set; } = true;
        public Color RunningUnitColor { get; set; } = Color.Green;
        public Color AbortedUnitColor { get; set; } = Color.Gray;

        public IconSizeType IconSize
        {
            get { return _IconSize; }
            set
            {
                _IconSize = value;
                ItemHeight = value == IconSizeType.Large ? 34 : value == IconSizeType.Medium ? 26 : 18;
            }
        }

        public Batch SelectedBatch
        {
            get { return _SelectedBatch; }
            set
            {
                _SelectedBatch = value;
                BeginUpdate();
                Nodes.Clear();
                if (value != null)
                {
                    foreach (Unit unit in value.Units)
                    {
                        // The label shows the unit's name with its start and end times in
                        // brackets.
                        var unitNode = new TreeNode(unit.Name + "  (" + unit.StartTime + " - " + unit.EndTime + ")") { Tag = unit };
                        // Running takes precedence: a unit that is running is never given the
                        // aborted colour.
                        if (MarkRunningUnits && unit.IsRunning)
                            unitNode.ForeColor = RunningUnitColor;
                        else if (MarkAbortedUnits && unit.WasAborted())
                            unitNode.ForeColor = AbortedUnitColor;
                        foreach (UnitEvent unitEvent in unit.Events)
                            unitNode.Nodes.Add(new TreeNode(unitEvent.Time.ToLongTimeString() + "  " + unitEvent.Name) { Tag = unitEvent });
                        Nodes.Add(unitNode);
                    }
                }
                EndUpdate();
            }
        }

        public Unit SelectedSequence
        {
            get
            {
                if (SelectedNode == null) return null;
                // A unit node gives its unit, and an event node gives the event's parent unit.
                return SelectedNode.Tag as Unit ?? (SelectedNode.Tag as UnitEvent)?.Parent;
            }
        }

        public UnitEvent SelectedEvent
        {
            get { return SelectedNode?.Tag as UnitEvent; }
        }

        public void Clear()
        {
            _SelectedBatch = null;
            // Clears the nodes without going through the SelectedBatch setter.
            Nodes.Clear();
        }

        protected override void OnAfterSelect(TreeViewEventArgs e)
        {
            base.OnAfterSelect(e);
            // Both events are raised for every selection, with the same arguments.
            AfterSelectedSequence?.Invoke(this, e);
            AfterSelectedSeqEvent?.Invoke(this, e);
        }
    }
}
