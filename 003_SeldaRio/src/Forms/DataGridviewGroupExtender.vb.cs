/*
 * Makes a DataGridView show runs of equal values in chosen columns as one merged block. Once a
 * grid is assigned, its CellFormatting handler blanks a cell whose value matches the row above.
 * Its CellPainting handler removes the bottom border of a cell whose value matches the row below.
 * Both handlers use the same column index list and the same null, DBNull and equality tests.
 * Example: rows A, A, B in a grouped column display as A, blank, B, with no line between the first
 * two rows.
 */
using System;
using System.Windows.Forms;

namespace SeldaRio.Forms
{
    public class DataGridviewGroupExtender : System.ComponentModel.Component
    {

        private DataGridView _DataGridView;

        [global::System.Diagnostics.DebuggerBrowsableAttribute(global::System.Diagnostics.DebuggerBrowsableState.Never)]
        private System.Collections.Generic.List<int> _Columns;
        /// <summary>
        /// Set while FormattedValue is being compared. Reading FormattedValue raises CellFormatting
        /// for that cell, and this flag makes the nested call return at once, so it does not
        /// recurse or blank the value being compared.
        /// </summary>
        private bool _FormatReentrantTrap;

        public DataGridviewGroupExtender()
        {
            Columns = new System.Collections.Generic.List<int>();

            _FormatReentrantTrap = false;
        }

        public DataGridView DataGridView
        {
            get
            {
                return _DataGridView;
            }
            set
            {
                // Detaches from the previous grid first, so that grid stops grouping; assigning
                // null only detaches.
                if (_DataGridView != null)
                {
                    _DataGridView.CellFormatting -= new DataGridViewCellFormattingEventHandler(OnCellFormatting);
                    _DataGridView.CellPainting -= new DataGridViewCellPaintingEventHandler(OnCellPainting);
                }

                _DataGridView = value;
                if (_DataGridView != null)
                {
                    _DataGridView.CellFormatting += new DataGridViewCellFormattingEventHandler(OnCellFormatting);
                    _DataGridView.CellPainting += new DataGridViewCellPaintingEventHandler(OnCellPainting);
                }
            }
        }
        public System.Collections.Generic.List<int> Columns
        {
            get
            {
                return _Columns;
            }
            set
            {
                _Columns = value;
            }
        }

        private void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs args)
        {
            if (_FormatReentrantTrap)
                return;

            // Columns holds column indices, not names; any other column formats normally.
            if (!Columns.Contains(args.ColumnIndex))
                return;

            // Row 0 has no row above it, so it always shows its value.
            if (args.RowIndex == 0)
                return;

            if (IsPreviousCellValueSame(args.RowIndex, args.ColumnIndex))
            {
                args.Value = string.Empty;
                args.FormattingApplied = true;
            }
        }

        private bool IsPreviousCellValueSame(int rowIndex, int colIndex)
        {
            if (rowIndex <= 0)
                return false;

            DataGridViewCell Cell = DataGridView.Rows[rowIndex].Cells[colIndex];
            DataGridViewCell PrevCell = DataGridView.Rows[rowIndex - 1].Cells[colIndex];

            // Null and DBNull cells never count as equal, so empty cells are never merged with
            // their neighbours.
            if (Cell is null || PrevCell is null)
                return false;
            else if (Cell.Value is null || PrevCell.Value is null)
                return false;
            else if (Cell.Value is System.DBNull || PrevCell.Value is System.DBNull)
                return false;
            else
            {
                _FormatReentrantTrap = true;
                // Either the raw values match or their displayed text matches, for example two
                // numbers whose format produces the same text.
                if (
                    Cell.Value.Equals(PrevCell.Value) ||
                    Cell.FormattedValue.Equals(PrevCell.FormattedValue)
                    )
                {
                    _FormatReentrantTrap = false;
                    return true;
                }
                else
                {
                    _FormatReentrantTrap = false;
                    return false;
                }
            }
        }
        private bool IsNextCellValueSame(int rowIndex, int colIndex)
        {
            if (rowIndex < 0)
                return false;
            else if (rowIndex + 1 >= DataGridView.Rows.Count)
                return false;

            DataGridViewCell Cell = DataGridView.Rows[rowIndex].Cells[colIndex];
            DataGridViewCell NextCell = DataGridView.Rows[rowIndex + 1].Cells[colIndex];

            if (Cell is null || NextCell is null)
                return false;
            else if (Cell.Value is null || NextCell.Value is null)
                return false;
            else if (Cell.Value is System.DBNull || NextCell.Value is System.DBNull)
                return false;
            else
            {
                _FormatReentrantTrap = true;
                if (
                    Cell.Value.Equals(NextCell.Value) ||
                    Cell.FormattedValue.Equals(NextCell.FormattedValue)
                    )
                {
                    _FormatReentrantTrap = false;
                    return true;
                }
                else
                {
                    _FormatReentrantTrap = false;
                    return false;
                }
            }
        }

        private void OnCellPainting(object sender, DataGridViewCellPaintingEventArgs args)
        {
            if (!Columns.Contains(args.ColumnIndex))
                return;

            // A negative row index is the column header row, which is never grouped.
            if (args.RowIndex < 0)
                return;

            if (IsNextCellValueSame(args.RowIndex, args.ColumnIndex))
            {
                // Only the border is changed and Handled is not set, so the grid still paints the
                // cell itself, using this border.
                args.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None;
            }
            else
            {
                args.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.Single;
            }
        }
    }
}
