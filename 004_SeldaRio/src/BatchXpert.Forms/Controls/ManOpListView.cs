/*
 * Shows the operations of SelectedManOpList as rows in a detail view, with optional user and
 * station columns. Fill rebuilds every row whenever the list, the column set or the search text
 * changes. A row is hidden when none of its cells contains the search text. Each row's Tag holds
 * its ManOpEvent, which SelectedManOpEvents reads back. Two events report changes to the search
 * state and to the number of visible rows.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase.ManualOperations;

namespace SeldaRio.BatchXpert.Forms.Controls
{
    /// <summary>A list of manual operations, one row each; a search text hides the rows that do not hold it.</summary>
    public class ManOpListView : ListView
    {
        private List<ManOpEvent> _SelectedManOpList;
        private string _SearchText = "";
        private bool _ShowUserColumn = true;
        private bool _ShowStationColumn = true;

        public event EventHandler IsSearchActiveChanged;
        public event EventHandler VisibleManOpEventCountChanged;

        public ManOpListView()
        {
            View = View.Details;
            FullRowSelect = true;
            HideSelection = false;
            BuildColumns();
        }

        public IconSizeType IconSize { get; set; } = IconSizeType.Small;

        public bool ShowUserColumn
        {
            get { return _ShowUserColumn; }
            // Both the columns and the rows are rebuilt, because each row must have as many cells
            // as there are columns.
            set { _ShowUserColumn = value; BuildColumns(); Fill(); }
        }

        public bool ShowStationColumn
        {
            get { return _ShowStationColumn; }
            set { _ShowStationColumn = value; BuildColumns(); Fill(); }
        }

        public List<ManOpEvent> SelectedManOpList
        {
            get { return _SelectedManOpList; }
            set { _SelectedManOpList = value; Fill(); }
        }

        public List<ManOpEvent> SelectedManOpEvents
        {
            // Returns the operations of the selected visible rows only; rows hidden by the search
            // cannot be selected.
            get { return SelectedItems.Cast<ListViewItem>().Select(i => (ManOpEvent)i.Tag).ToList(); }
        }

        public int VisibleManOpEventCount
        {
            // Counts the rows left after the search, not the whole list.
            get { return Items.Count; }
        }

        public bool IsSearchActive
        {
            get { return _SearchText.Length > 0; }
        }

        public void ClearSelection()
        {
            SelectedItems.Clear();
        }

        /// <summary>
        /// Hides ListView.Clear: this empties the rows and forgets the list but keeps the columns.
        /// A call made through a ListView reference runs the base method instead.
        /// </summary>
        public new void Clear()
        {
            _SelectedManOpList = null;
            Fill();
        }

        /// <summary>Asks for the search text; an empty text shows every row again.</summary>
        public void ShowSearchDialog()
        {
            using (var dialog = new Form { Text = "Search", FormBorderStyle = FormBorderStyle.FixedDialog, StartPosition = FormStartPosition.CenterParent, ClientSize = new Size(300, 80), MinimizeBox = false, MaximizeBox = false })
            {
                var text = new TextBox { Text = _SearchText, Location = new Point(12, 12), Width = 276 };
                var ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(132, 45) };
                var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(213, 45) };
                dialog.Controls.AddRange(new Control[] { text, ok, cancel });
                dialog.AcceptButton = ok;
                dialog.CancelButton = cancel;
                // Cancel leaves the search text and the rows as they were.
                if (dialog.ShowDialog(FindForm()) != DialogResult.OK) return;
                bool wasActive = IsSearchActive;
                // The text is trimmed, so text made only of spaces turns the search off.
                _SearchText = text.Text.Trim();
                Fill();
                // Raised only when the search switches on or off, not when one search text is
                // replaced by another.
                if (wasActive != IsSearchActive) IsSearchActiveChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        private void BuildColumns()
        {
            Columns.Clear();
            Columns.Add("Time", 130);
            Columns.Add("Object", 80);
            Columns.Add("Description", 150);
            Columns.Add("Event", 150);
            Columns.Add("Old value", 70, HorizontalAlignment.Right);
            Columns.Add("New value", 70, HorizontalAlignment.Right);
            Columns.Add("Batch", 60, HorizontalAlignment.Right);
            Columns.Add("Phase", 100);
            // The optional columns come last, so the cell list in Fill can append their values in
            // the same order.
            if (_ShowUserColumn) Columns.Add("User", 90);
            if (_ShowStationColumn) Columns.Add("Station", 90);
        }

        private void Fill()
        {
            BeginUpdate();
            Items.Clear();
            if (_SelectedManOpList != null)
            {
                foreach (ManOpEvent manOp in _SelectedManOpList)
                {
                    // The cells are in the same order as the columns. Values are formatted with
                    // ToString in the current culture.
                    var cells = new List<string>
                    {
                        manOp.Time.ToString(), manOp.ObjectCode, manOp.ObjectDescription, manOp.EventName,
                        manOp.ValueOld.ToString(), manOp.ValueNew.ToString(), manOp.Batch.ToString(), manOp.PhaseName
                    };
                    if (_ShowUserColumn) cells.Add(manOp.UserName);
                    if (_ShowStationColumn) cells.Add(manOp.StationName);
                    // The search looks only at the cells that are shown, ignoring case in the
                    // current culture. For example, "pump" matches "Pump 3". Null cells are
                    // skipped.
                    if (IsSearchActive && !cells.Any(c => c != null && c.IndexOf(_SearchText, StringComparison.CurrentCultureIgnoreCase) >= 0))
                        continue;
                    Items.Add(new ListViewItem(cells.ToArray()) { Tag = manOp });
                }
            }
            EndUpdate();
            // Raised after every fill, even when the count did not change.
            VisibleManOpEventCountChanged?.Invoke(this, EventArgs.Empty);
        }
    }
}
