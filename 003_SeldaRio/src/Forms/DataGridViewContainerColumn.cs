/*
 * Hosts an arbitrary Control inside a DataGridView and keeps it laid over this column's area, from
 * the bottom of the column headers to the bottom of the grid. Setting Control, or adding the
 * column to a grid, runs Attach. Attach unhooks the grid recorded in _PreviousDGV, then subscribes
 * to the current grid's layout events and adds the control to the grid's Controls. Each of those
 * events calls SetPositonAndSize, which recomputes the control's bounds from the column's display
 * position.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace SeldaRio.Forms {
    public class DataGridViewContainerColumn : DataGridViewColumn {

        private Control _Control;
        /// <summary>
        /// The grid last attached to, kept so Attach can unhook its events even after DataGridView
        /// has changed or become null.
        /// </summary>
        private DataGridView _PreviousDGV;

        public Control Control {
            get {
                return _Control;
            }
            set {
                // Detach runs while _Control still holds the old control, so the old control, not
                // the new one, is removed from the grid.
                Detach(DataGridView);
                _Control = value;
                Attach();
            }
        }

        public DataGridViewContainerColumn() : base(new DataGridViewTextBoxCell()) {
            _PreviousDGV = null;
        }

        /// <summary>
        /// The field is set directly, so nothing attaches here; attaching waits until the column
        /// joins a grid and OnDataGridViewChanged runs.
        /// </summary>
        public DataGridViewContainerColumn(Control Control) : this() {
            _Control = Control;
        }


        protected override void OnDataGridViewChanged() {
            base.OnDataGridViewChanged();
            Attach();
        }

        void OnDataGridViewColumnEvent(object sender, DataGridViewColumnEventArgs e) {
            // Only changes at or left of this column can move it: with this column at DisplayIndex
            // 3, widening the column at index 1 repositions the control, while one at index 5 does
            // not.
            if (e.Column.DisplayIndex <= DisplayIndex)
                SetPositonAndSize();
        }

        void OnDataGridViewGeneralEvent(object sender, EventArgs e) {
            SetPositonAndSize();
        }


        internal void SetPositonAndSize() {
            if (DataGridView.Columns.Count > 0) {
                _Control.Left = GetLeftOffset();
                if (DataGridView.RowHeadersVisible)
                    _Control.Width = Width - 1;
                else
                    _Control.Width = Width;
                _Control.Top = DataGridView.ColumnHeadersHeight;
                // Fills the grid's full height below the headers, e.g. grid 300 and headers 25
                // give 275.
                _Control.Height = DataGridView.Height - DataGridView.ColumnHeadersHeight;
                _Control.Visible = true;
                _Control.Invalidate();
            } else {
                _Control.Visible = false;
            }
        }


        /// <summary>
        /// Row header width plus the widths of every column with a lower DisplayIndex: headers 40,
        /// columns at 0 (100) and 1 (60), this at 2 gives 200.
        /// </summary>
        int GetLeftOffset() {
            int ret = 0;

            if (DataGridView.RowHeadersVisible)
                ret = DataGridView.RowHeadersWidth;

            foreach (DataGridViewColumn eachColumn in DataGridView.Columns) {
                if (eachColumn.DisplayIndex < DisplayIndex) {
                    ret += eachColumn.Width;
                }
            }

            return ret;
        }


        void Attach() {
            if (this._Control != null) {
                // Unhooking first keeps handlers from being added twice when Attach runs again on
                // the same grid.
                Detach(_PreviousDGV);
                if (DataGridView != null) {
                    DataGridView.ColumnWidthChanged += new DataGridViewColumnEventHandler(OnDataGridViewColumnEvent);
                    DataGridView.RowHeadersWidthChanged += new EventHandler(OnDataGridViewGeneralEvent);
                    DataGridView.ColumnHeadersHeightChanged += new EventHandler(OnDataGridViewGeneralEvent);
                    DataGridView.SizeChanged += new EventHandler(OnDataGridViewGeneralEvent);
                    DataGridView.ColumnAdded += new DataGridViewColumnEventHandler(OnDataGridViewColumnEvent);
                    DataGridView.ColumnRemoved += new DataGridViewColumnEventHandler(OnDataGridViewColumnEvent);
                    DataGridView.ColumnDisplayIndexChanged += new DataGridViewColumnEventHandler(OnDataGridViewColumnEvent);
                    DataGridView.VisibleChanged += new EventHandler(OnDataGridViewGeneralEvent);
                    DataGridView.Controls.Add(this._Control);
                    _Control.Visible = true;
                    SetPositonAndSize();
                    _PreviousDGV = DataGridView;
                }
            }
        }

        void Detach(DataGridView dataGridView) {
            if (_Control != null) {
                if (dataGridView != null) {
                    // Removal works with fresh delegates because delegates compare equal by target
                    // and method.
                    dataGridView.ColumnWidthChanged -= new DataGridViewColumnEventHandler(OnDataGridViewColumnEvent);
                    dataGridView.RowHeadersWidthChanged -= new EventHandler(OnDataGridViewGeneralEvent);
                    dataGridView.ColumnHeadersHeightChanged -= new EventHandler(OnDataGridViewGeneralEvent);
                    dataGridView.SizeChanged -= new EventHandler(OnDataGridViewGeneralEvent);
                    dataGridView.ColumnAdded -= new DataGridViewColumnEventHandler(OnDataGridViewColumnEvent);
                    dataGridView.ColumnRemoved -= new DataGridViewColumnEventHandler(OnDataGridViewColumnEvent);
                    dataGridView.ColumnDisplayIndexChanged -= new DataGridViewColumnEventHandler(OnDataGridViewColumnEvent);
                    dataGridView.VisibleChanged -= new EventHandler(OnDataGridViewGeneralEvent);
                    dataGridView.Controls.Remove(_Control);
                }
            }
        }
    }
}
