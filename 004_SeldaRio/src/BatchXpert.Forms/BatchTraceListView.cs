/*
 * Lists the transfers of one batch's tracing in a details ListView. Setting SelectedBatch loads
 * the tracing through a BatchTraceReader, and SelectedBatch, HideMaterialTransfers and
 * TransferListViewMode each rebuild the list through Fill. In the two modes with one row per
 * transfer, each row keeps its BatchTransfer in Tag. The context menu and a double-click read the
 * selected row's transfer, take the batch at its far end through LinkedBatch and raise the
 * matching event with it, doing nothing when there is no such batch.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchReport;
using SeldaRio.BatchXpert.DataBase.BatchTrace;

namespace SeldaRio.BatchXpert.Forms
{
    /// <summary>
    /// The material transfers into and out of a batch and the batches linked with it; from a row's linked batch the
    /// view jumps (follow, batch report, summary, manual operations) through its events.
    /// </summary>
    public class BatchTraceListView : UserControl
    {
        /// <summary>
        /// NoGrouping gives a flat row per transfer, GroupMaterialType puts the same rows into one
        /// ListView group per material type, and CollapseMaterialType gives one summary row per
        /// material type.
        /// </summary>
        public enum EnumTransferListViewMode
        {
            NoGrouping,
            GroupMaterialType,
            CollapseMaterialType
        }

        private readonly ListView list = new ListView { Dock = DockStyle.Fill, View = View.Details, FullRowSelect = true, HideSelection = false };
        private readonly ContextMenuStrip menu = new ContextMenuStrip();
        private Batch _SelectedBatch;
        private bool _HideMaterialTransfers;
        private EnumTransferListViewMode _TransferListViewMode = EnumTransferListViewMode.NoGrouping;

        public event EventHandler<BatchEventArgs> FollowBatch;
        public event EventHandler<BatchEventArgs> OpenBatchReport;
        public event EventHandler<BatchEventArgs> OpenBatchSummary;
        public event EventHandler<BatchEventArgs> OpenManualOpReport;

        public BatchTraceListView()
        {
            foreach (string column in new[] { "Source", "Destination", "Material", "Material type", "Quantity", "Start", "End" })
                list.Columns.Add(column, 130);
            menu.Items.Add("Follow batch", null, (s, e) => Raise(FollowBatch));
            menu.Items.Add("Batch report", null, (s, e) => Raise(OpenBatchReport));
            menu.Items.Add("Batch summary", null, (s, e) => Raise(OpenBatchSummary));
            menu.Items.Add("Manual operations", null, (s, e) => Raise(OpenManualOpReport));
            // The menu does not open at all when the selected row has no linked batch, for example
            // on a collapsed summary row, which carries no Tag.
            menu.Opening += (s, e) => e.Cancel = LinkedBatch == null;
            list.ContextMenuStrip = menu;
            list.DoubleClick += (s, e) => Raise(FollowBatch);
            Controls.Add(list);
        }

        /// <summary>
        /// Assigning this directly does not call Fill, so the list changes only at the next
        /// rebuild.
        /// </summary>
        public BatchTracing CurrentBatchTracing { get; set; }

        public Batch SelectedBatch
        {
            get { return _SelectedBatch; }
            set
            {
                _SelectedBatch = value;
                CurrentBatchTracing = value == null ? null : new BatchTraceReader().GetBatchTraceForBatch(value);
                Fill();
            }
        }

        /// <summary>hides the transfers of raw material (those without a source batch)</summary>
        public bool HideMaterialTransfers
        {
            get { return _HideMaterialTransfers; }
            set { _HideMaterialTransfers = value; Fill(); }
        }

        public EnumTransferListViewMode TransferListViewMode
        {
            get { return _TransferListViewMode; }
            set { _TransferListViewMode = value; Fill(); }
        }

        /// <summary>the batch at the other end of the selected row's transfer (seen from the selected batch)</summary>
        private Batch LinkedBatch
        {
            get
            {
                if (list.SelectedItems.Count == 0) return null;
                var transfer = list.SelectedItems[0].Tag as BatchTransfer;
                if (transfer == null) return null;
                // The source batch is the link unless its PRID is the selected batch's, and
                // otherwise the destination is: with the selected PRID 7, a transfer 3 to 7 gives
                // batch 3 and a transfer 7 to 9 gives batch 9.
                if (transfer.SourceBatch != null && (_SelectedBatch == null || transfer.SourcePRID != _SelectedBatch.Prid))
                    return transfer.SourceBatch;
                return transfer.DestinationBatch;
            }
        }

        private void Raise(EventHandler<BatchEventArgs> handler)
        {
            Batch batch = LinkedBatch;
            // Nothing is raised when there is no linked batch or no handler is subscribed.
            if (batch != null) handler?.Invoke(this, new BatchEventArgs(batch));
        }

        private static string BatchText(Batch batch)
        {
            return batch == null ? "" : batch.ToStringShort();
        }

        private void Fill()
        {
            // Redraw is suspended while all rows are rebuilt, and EndUpdate at the end redraws
            // once.
            list.BeginUpdate();
            list.Items.Clear();
            // Groups are cleared along with items so groups of material types no longer present do
            // not stay.
            list.Groups.Clear();
            // Groups are shown only in GroupMaterialType mode; in the other modes rows are never
            // given a group.
            list.ShowGroups = _TransferListViewMode == EnumTransferListViewMode.GroupMaterialType;
            if (CurrentBatchTracing != null)
            {
                IEnumerable<BatchTransfer> transfers = CurrentBatchTracing.Transfers.Where(t => !(_HideMaterialTransfers && t.SourcePRID == 0));
                if (_TransferListViewMode == EnumTransferListViewMode.CollapseMaterialType)
                {
                    // One row per material type: the sum of the values with the unit of the
                    // group's first transfer, the earliest start and the latest end, so 10 kg plus
                    // 5 kg shows "15 kg".
                    foreach (var group in transfers.GroupBy(t => t.MaterialTypeName))
                    {
                        BatchTransfer first = group.First();
                        list.Items.Add(new ListViewItem(new[]
                        {
                            "", "", "", group.Key, group.Sum(t => t.Value) + " " + first.UnitOfMeasurement,
                            group.Min(t => t.StartTime).ToString(), group.Max(t => t.EndTime).ToString()
                        }));
                    }
                }
                else
                {
                    foreach (BatchTransfer transfer in transfers)
                    {
                        var item = new ListViewItem(new[]
                        {
                            transfer.SourcePRID == 0 ? transfer.BaseMaterialName : BatchText(transfer.SourceBatch), BatchText(transfer.DestinationBatch),
                            transfer.MaterialName, transfer.MaterialTypeName, transfer.Value + " " + transfer.UnitOfMeasurement,
                            transfer.StartTime.ToString(), transfer.EndTime.ToString()
                        }) { Tag = transfer };
                        if (list.ShowGroups)
                        {
                            // A null material type goes into the group with the empty key.
                            string key = transfer.MaterialTypeName ?? "";
                            // Each group is named and headed by its material type, and it is
                            // created the first time a transfer of that type comes up.
                            item.Group = list.Groups[key] ?? list.Groups.Add(key, key);
                        }
                        list.Items.Add(item);
                    }
                }
            }
            list.EndUpdate();
        }
    }
}
