/*
 * Builds the chain of transfer records that link a batch to the batches it drew from and fed into,
 * by reading active rows (STATUS = 1) of the BDE_BATCH_TRANSFER table. RefreshTrace queries the
 * transfers touching the selected prid, then recursively follows upstream transfers only upstream
 * and downstream transfers only downstream, growing a private tree of items that each hold one
 * transfer row. The tree is then pruned so that a linked transfer survives only where its ID range
 * overlaps the range of the neighbouring transfer. Finally the tree is flattened into rows, each
 * distinct prid is loaded once as a Batch, and the public Transfers and Batches lists are
 * refilled.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Runtime.InteropServices;
using SeldaRio.BatchXpert.DataBase.BatchReport;
using SeldaRio.Logging;

namespace SeldaRio.BatchXpert.DataBase.BatchTrace {

    /// <summary>
    /// Marked ComVisible so COM clients can create it; the public list properties hold the result
    /// of the last refresh.
    /// </summary>
    [ComVisible(true)]
    public class BatchTracing {
        private Logger Log = new Logger("BatchTracing");

        /// <summary>
        /// One BatchTransfer per row kept after pruning, in the depth-first order produced by
        /// flattening; RefreshTrace clears it first.
        /// </summary>
        public List<BatchTransfer> Transfers {
            get {
                return _Transfers;
            }
            set {
                _Transfers = value;
            }
        }
        private List<BatchTransfer> _Transfers;

        public Batch SelectedBatch {
            get {
                return _SelectedBatch;
            }
            set {
                _SelectedBatch = value;
            }
        }
        private Batch _SelectedBatch;

        /// <summary>
        /// The selected batch comes first, then each other batch in the order its prid first
        /// appears in the flattened transfers, with no prid repeated within one refresh.
        /// </summary>
        public List<Batch> Batches {
            get {
                return _Batches;
            }
            set {
                _Batches = value;
            }
        }
        private List<Batch> _Batches;


        /// <summary>
        /// Only the two-argument constructor assigns this; the one-argument constructor passes a
        /// new default BatchTraceSettings, and after the parameterless constructor it stays null.
        /// </summary>
        public BatchTraceSettings Settings {
            get {
                return _Settings;
            }
        }
        private BatchTraceSettings _Settings;

        /// <summary>
        /// Runs the database queries immediately through RefreshTrace, so batch must not be null
        /// because its Prid and BDE are read there.
        /// </summary>
        public BatchTracing(Batch batch, BatchTraceSettings Settings) {
            Transfers = new List<BatchTransfer>();
            SelectedBatch = null;
            Batches = new List<Batch>();
            SelectedBatch = batch;
            this._Settings = Settings;
            RefreshTrace(batch);
        }

        public BatchTracing(Batch batch) : this(batch, new BatchTraceSettings()) {

        }

        /// <summary>
        /// Leaves the lists empty and Settings null; a RefreshTrace overload must be called before
        /// the lists hold anything.
        /// </summary>
        public BatchTracing() {
            Transfers = new List<BatchTransfer>();
            SelectedBatch = null;
            Batches = new List<Batch>();
        }
        /// <summary>
        /// Loads the batch by prid through Batch.GetBatch, then traces it; the queries that follow
        /// use the BDE property of the returned batch.
        /// </summary>
        public void RefreshTrace(int prid, BDE bde)
        {
			var batch = SeldaRio.BatchXpert.DataBase.BatchReport.Batch.GetBatch(bde, prid);
            RefreshTrace(batch);
        }

        /// <summary>
        /// Clearing comes first because InstantiateBatchTransfersAndBatches only appends, and
        /// pruning runs before flattening so removed branches never become BatchTransfer objects.
        /// </summary>
        public void RefreshTrace(Batch Batch) {
            Transfers.Clear();
            Batches.Clear();
            SelectedBatch = Batch;
            var outer = LoadBatchTransferHierachyFromServer(Batch.Prid, Batch.BDE);
            FilterOutTransfersByID(outer);
            FlattenAndCacheBatchHierachy(outer, Batch.BDE);

		}

        /// <summary>
        /// One instance is shared by every recursive call of a single load, so all branches see the
        /// same visited transfer IDs and prids.
        /// </summary>
        private class LoadTransferRecursionState {
            public HashSet<string> UniqueTransferIDs;
            /// <summary>
            /// The starting prid is never added, so a cycle back to it costs one more query whose
            /// rows are all skipped as known transfer IDs.
            /// </summary>
            public HashSet<int> UniquePrids;
            /// <summary>
            /// Written only after the recursion for a prid returns, so a prid still being loaded
            /// higher up the current path has no entry yet.
            /// </summary>
            public Dictionary<int, BatchTracingHierachyItem> LoadedItems;
            public LoadTransferRecursionState() {
                UniqueTransferIDs = new HashSet<string>();
                UniquePrids = new HashSet<int>();
                LoadedItems = new Dictionary<int, BatchTracingHierachyItem>();
            }
        }
        /// <summary>
        /// The root has a null Transfer and stands for the selected batch; any other node holds one
        /// transfer row, with SourceTransfers being transfers into that row's source batch and
        /// DestinationTransfers transfers out of its destination batch.
        /// </summary>
        private class BatchTracingHierachyItem {
            public BatchTracingHierachyItem () {
                SourceTransfers = new List<BatchTracingHierachyItem>();
                DestinationTransfers = new List<BatchTracingHierachyItem>();
            }
            public DataRow Transfer {
                get {
                    return _Transfer;
                }
                set {
                    _Transfer = value;
                }
            }
            private DataRow _Transfer;

            public List<BatchTracingHierachyItem> SourceTransfers {
                get {
                    return _SourceTransfers;
                }
                set {
                    _SourceTransfers = value;
                }
            }
            private List<BatchTracingHierachyItem> _SourceTransfers;

            public List<BatchTracingHierachyItem> DestinationTransfers {
                get {
                    return _DestinationTransfers;
                }
                set {
                    _DestinationTransfers = value;
                }
            }
            private List<BatchTracingHierachyItem> _DestinationTransfers;
        }
        /// <summary>
        /// Depth starts at 0 with both directions followed, so only the root collects upstream and
        /// downstream transfers together.
        /// </summary>
        private BatchTracingHierachyItem LoadBatchTransferHierachyFromServer(int prid, BDE bde) {
            BatchTracingHierachyItem RootTransfer = new BatchTracingHierachyItem ();
            LoadTransferRecursionState State = new LoadTransferRecursionState ();
            RecursiveLoadBatchTransferHierachyFromServer(prid, bde, RootTransfer, State, 0);
            return RootTransfer;
        }
        /// <summary>
        /// Attaches each newly seen row under ParentTransfer by direction, then recurses into the
        /// batch at the far end of each attached row. Upstream calls pass followDestination false
        /// and downstream calls pass followSource false. Example: from root prid 10, a row 5→10
        /// becomes a source item and prid 5 is queried; there a row 5→30 is recorded as seen but
        /// not attached, because prid 5 is its source and destinations are not followed.
        /// </summary>
        private void RecursiveLoadBatchTransferHierachyFromServer (int prid, BDE bde, BatchTracingHierachyItem ParentTransfer, LoadTransferRecursionState state, int RecursionDepth, Boolean followSource = true, Boolean followDestination = true) {
            var SQL = "Select * from BDE_BATCH_TRANSFER where STATUS = 1 and (SOURCE_PRID = " + prid + " or DEST_PRID = " + prid + ")";
			var table = new DataTable();
			var cmd = new SqlCommand(SQL, bde.SQLConnection);
			var da = new SqlDataAdapter(cmd);
			// Only the Fill runs inside the lock, so other code locking the same connection object
			// waits for the query to finish.
			lock (bde.SQLConnection)
			{
				da.Fill(table);
			}

            foreach (DataRow Transfer in table.Rows) {
                int TransferID = Convert.ToInt32(Transfer["TRANSFER_ID"]);
				// Each transfer ID gets one item in the whole tree, even when both of its batches
				// are reached, and flattening skips rows it has already added.
				bool existsAlready = state.UniqueTransferIDs.Contains(TransferID.ToString());
                if (existsAlready) {
                    continue;
                }
                state.UniqueTransferIDs.Add(TransferID.ToString());

                int SourcePrid = Convert.ToInt32(Transfer["SOURCE_PRID"]);
                int DestPrid = Convert.ToInt32(Transfer["DEST_PRID"]);

                BatchTracingHierachyItem TransferItem = new BatchTracingHierachyItem ();
                TransferItem.Transfer = Transfer;

                // A row whose source and destination both equal prid takes this first branch and
                // is treated only as downstream.
                if (prid == SourcePrid) {
                    if (followDestination)
                    {
                        ParentTransfer.DestinationTransfers.Add(TransferItem);
                    }
                }
                else if (prid == DestPrid) {
                    if (followSource) {
                        ParentTransfer.SourceTransfers.Add(TransferItem);
                    }
                }
            }

            foreach (var TransferItem in ParentTransfer.SourceTransfers) {
                DataRow Transfer = TransferItem.Transfer;
                int SourcePrid = Convert.ToInt32(Transfer["SOURCE_PRID"]);
                int DestPrid = Convert.ToInt32(Transfer["DEST_PRID"]);
                
                // Prids of zero or less are not followed; the same check later gives such a side a
                // null batch.
                if (SourcePrid > 0) {
                    if (!state.UniquePrids.Contains(SourcePrid))
                    {
                        // Marked before recursing so a path leading back to this prid stops here
                        // instead of recursing again.
                        state.UniquePrids.Add(SourcePrid);
                        if (ShouldRecurseIntoTransfer(Transfer, RecursionDepth) && followSource)
                        {
                            RecursiveLoadBatchTransferHierachyFromServer(SourcePrid, bde, TransferItem, state, RecursionDepth + 1, true, false);
                            state.LoadedItems[SourcePrid] = TransferItem;
                        }
                    }
                    else if (state.LoadedItems.ContainsKey(SourcePrid))
                    {
                        // A prid reached a second time reuses the first load's upstream children
                        // instead of querying again. The list is copied, so pruning this item's
                        // list leaves the other list unchanged, though the child items are shared.
                        // If the prid is still loading higher up, no entry exists and this item
                        // gets no children.
                        TransferItem.SourceTransfers = new List<BatchTracingHierachyItem>(state.LoadedItems[SourcePrid].SourceTransfers);
                    }
                }
            }

            foreach (var TransferItem in ParentTransfer.DestinationTransfers)
            {
                DataRow Transfer = TransferItem.Transfer;
                int SourcePrid = Convert.ToInt32(Transfer["SOURCE_PRID"]);
                int DestPrid = Convert.ToInt32(Transfer["DEST_PRID"]);

                if (DestPrid > 0)
                {
                    if (!state.UniquePrids.Contains(DestPrid))
                    {
                        state.UniquePrids.Add(DestPrid);
                        if (ShouldRecurseIntoTransfer(Transfer, RecursionDepth) && followDestination)
                        {
                            // followDestination keeps its default of true, so downstream branches
                            // continue downstream only.
                            RecursiveLoadBatchTransferHierachyFromServer(DestPrid, bde, TransferItem, state, RecursionDepth + 1, false);
                            state.LoadedItems[DestPrid] = TransferItem;
                        }
                    }
                    else if (state.LoadedItems.ContainsKey(DestPrid))
                    {
                        // Same reuse as the upstream case, copying the downstream children loaded
                        // the first time this prid was reached.
                        TransferItem.DestinationTransfers = new List<BatchTracingHierachyItem>(state.LoadedItems[DestPrid].DestinationTransfers);
                    }
                }
            }
        }

        /// <summary>
        /// Returns true for every row and depth, so how far the recursion goes depends only on the
        /// visited prids, the prid &gt; 0 checks and the direction flags.
        /// </summary>
        private Boolean ShouldRecurseIntoTransfer(DataRow Transfer, int RecursionDepth) {
            return true;
        }
        /// <summary>
        /// The root's direct children are never pruned, since the root has no row to compare ranges
        /// with; pruning starts one level down on each side.
        /// </summary>
        private void FilterOutTransfersByID(BatchTracingHierachyItem RootTransferItem) {
            foreach (var SourceTransferItem in RootTransferItem.SourceTransfers) {
                WalkUpSource(SourceTransferItem);
            }
            foreach (var DestTransferItem in RootTransferItem.DestinationTransfers) {
                WalkDownDestination(DestTransferItem);
            }
        }

        /// <summary>
        /// Keeps an upstream child only if the range it delivered (DEST_START_ID to DEST_END_ID)
        /// overlaps, both ends inclusive, the range this transfer took (SOURCE_START_ID to
        /// SOURCE_END_ID). Example: this transfer takes 100–200; a child delivering 150–250 stays,
        /// 201–300 is dropped, and 200–210 stays because 200 &gt;= 200.
        /// </summary>
        private void WalkUpSource(BatchTracingHierachyItem TransferItem) {
            int SourceStartID = Convert.ToInt32(TransferItem.Transfer["SOURCE_START_ID"]);
            int SourceEndID = Convert.ToInt32(TransferItem.Transfer["SOURCE_END_ID"]);
            int DestStartID = Convert.ToInt32(TransferItem.Transfer["DEST_START_ID"]);
            int DestEndID = Convert.ToInt32(TransferItem.Transfer["DEST_END_ID"]);

            // Removals are collected first because removing from a List while foreach enumerates
            // it throws InvalidOperationException.
            var ToRemove = new List<BatchTracingHierachyItem>();
            foreach (var upSourceTransfer in TransferItem.SourceTransfers)
            {
                int upSourceTransferDestStartID = Convert.ToInt32(upSourceTransfer.Transfer["DEST_START_ID"]);
                int upSourceTransferDestEndID = Convert.ToInt32(upSourceTransfer.Transfer["DEST_END_ID"]);
                bool hasOverlay = SourceStartID <= upSourceTransferDestEndID && SourceEndID >= upSourceTransferDestStartID;

                if (hasOverlay) {
                    continue;
                }
                else
                {
                    ToRemove.Add(upSourceTransfer);
                }
            }

            foreach (var TransferToRemove in ToRemove) {
                TransferItem.SourceTransfers.Remove(TransferToRemove);
            }

            // Only survivors are descended into, so a dropped child is discarded together with
            // everything above it.
            foreach (var deeperSoruceTransferItem in TransferItem.SourceTransfers)
            {
                WalkUpSource(deeperSoruceTransferItem);
            }

        }

        /// <summary>
        /// Mirror of WalkUpSource: a downstream child stays if the range it took from its source
        /// overlaps, inclusively, the range this transfer delivered.
        /// </summary>
        private void WalkDownDestination(BatchTracingHierachyItem TransferItem)
        {
            int DestStartID = Convert.ToInt32(TransferItem.Transfer["DEST_START_ID"]);
            int DestEndID = Convert.ToInt32(TransferItem.Transfer["DEST_END_ID"]);

            var ToRemove = new List<BatchTracingHierachyItem>();
            foreach (var downDestTransferItem in TransferItem.DestinationTransfers)
            {
                int downDestTransferSourceStartID = Convert.ToInt32(downDestTransferItem.Transfer["SOURCE_START_ID"]);
                int downDestTransferSourceEndID = Convert.ToInt32(downDestTransferItem.Transfer["SOURCE_END_ID"]);
                bool hasOverlay = DestStartID <= downDestTransferSourceEndID && DestEndID >= downDestTransferSourceStartID;

                if (hasOverlay)
                {
                    continue;
                }
                else
                {
                    ToRemove.Add(downDestTransferItem);
                }
            }

            foreach (var TransferToRemove in ToRemove)
            {
                TransferItem.DestinationTransfers.Remove(TransferToRemove);
            }

            foreach (var deeperDestTransferItem in TransferItem.DestinationTransfers)
            {
                WalkDownDestination(deeperDestTransferItem);
            }

        }


        private void FlattenAndCacheBatchHierachy(BatchTracingHierachyItem RootTransferItem, BDE bde) {
            List<DataRow> FlattenedTransfers = new List<DataRow>();
            FlattenBatchHieracy(RootTransferItem, FlattenedTransfers);
            InstantiateBatchTransfersAndBatches(FlattenedTransfers, bde);
        }

        /// <summary>
        /// Pre-order depth-first walk, upstream children before downstream ones. A row already in
        /// the list is skipped together with its subtree, which matters because items reused
        /// through LoadedItems can sit under several parents. Contains scans the list linearly on
        /// every child.
        /// </summary>
        private void FlattenBatchHieracy(BatchTracingHierachyItem TransferItem, List<DataRow> TransferList) {

            foreach (var SourceTransferItem in TransferItem.SourceTransfers) {
                if (TransferList.Contains(SourceTransferItem.Transfer)) {
                    continue;
                }
                TransferList.Add(SourceTransferItem.Transfer);
                FlattenBatchHieracy(SourceTransferItem, TransferList);
            }
            foreach (var DestTransferItem in TransferItem.DestinationTransfers) {
                if (TransferList.Contains(DestTransferItem.Transfer)) {
                    continue;
                }
                TransferList.Add(DestTransferItem.Transfer);
                FlattenBatchHieracy(DestTransferItem, TransferList);
            }

        }

        /// <summary>
        /// SelectedBatch must be set, since its Prid is read first. The dictionary is local, so
        /// prids are deduplicated only within one call; calling this directly appends to whatever
        /// the lists already hold.
        /// </summary>
        public void InstantiateBatchTransfersAndBatches(List<DataRow> FlattendTransfers, BDE bde)
        {
            Dictionary<int, Batch> UniqueBatches = new Dictionary<int, Batch> ();
            Batches.Add(SelectedBatch);
            // Seeding with the selected batch makes transfers touching it reuse this instance
            // rather than loading it again.
            UniqueBatches.Add(SelectedBatch.Prid, SelectedBatch);

            foreach (DataRow FlattendTransfer in FlattendTransfers)
            {
                int SourcePrid = Convert.ToInt32(FlattendTransfer["SOURCE_PRID"]);
                int DestPrid = Convert.ToInt32(FlattendTransfer["DEST_PRID"]);

                // A side whose prid is zero or less stays null and is passed to BatchTransfer as
                // null.
                Batch SourceBatch = null;
                Batch DestBatch = null;
                if (SourcePrid > 0)
                {
                    if (!UniqueBatches.TryGetValue(SourcePrid, out SourceBatch))
                    {
                        SourceBatch = Batch.GetBatch(bde, SourcePrid);
                        UniqueBatches.Add(SourcePrid, SourceBatch);
                        Batches.Add(SourceBatch);
                    }
                }
                if (DestPrid > 0)
                {
                    if (!UniqueBatches.TryGetValue(DestPrid, out DestBatch))
                    {
                        DestBatch = Batch.GetBatch(bde, DestPrid);
                        UniqueBatches.Add(DestPrid, DestBatch);
                        Batches.Add(DestBatch);
                    }
                }

                // Transfers through the same prid receive the same Batch instance, along with this
                // tracer.
                Transfers.Add(new BatchTransfer(FlattendTransfer, bde, this, SourceBatch, DestBatch));
            }
        }
        /// <summary>
        /// Writes the subtree's transfer IDs to the console in flattening order; SelectedBatch must
        /// be set for the header line.
        /// </summary>
        private void FlattenAndPrintTransferIDs(BatchTracingHierachyItem TransferItem) {
            List<DataRow> TransferList = new List<DataRow> ();
            FlattenBatchHieracy(TransferItem, TransferList);

            Console.WriteLine("Debug Information for BatchTransfer");
            Console.WriteLine("The Reference PRID is: " + SelectedBatch.Prid);
            Console.WriteLine("The Transfer ID's are");

            foreach (var transfer in TransferList)
            {
                Console.WriteLine(transfer["TRANSFER_ID"]);
            }

        }
        /// <summary>
        /// Prints the tree with one extra tab per level, marking upstream rows with &lt;-- and
        /// downstream rows with --&gt;.
        /// </summary>
        private void PrintTransferGraph(BatchTracingHierachyItem TransferItem) {
            Console.WriteLine("Debug Information for BatchTransfer");
            Console.WriteLine("The Reference PRID is: " + SelectedBatch.Prid);
            PrintTransferGraph(TransferItem, "");
        }
        /// <summary>
        /// Unlike flattening, repeated rows are not skipped, so items reused through LoadedItems
        /// print once under each parent.
        /// </summary>
        private void PrintTransferGraph(BatchTracingHierachyItem TransferItem, String Prefix) {
            foreach (var SourceTransferItem in TransferItem.SourceTransfers) {
                Console.WriteLine(Prefix + "<-- " + SourceTransferItem.Transfer["TRANSFER_ID"]);
                PrintTransferGraph(SourceTransferItem, Prefix + "\t");
            }
            foreach (var DestTransferItem in TransferItem.DestinationTransfers) {
                Console.WriteLine(Prefix + "--> " + DestTransferItem.Transfer["TRANSFER_ID"]);
                PrintTransferGraph(DestTransferItem, Prefix + "\t");
            }
        }

    }
}
