/*
 * Implements a find dialog for a DataGridView: it searches the cells' displayed values, ignoring
 * case, for the text typed in its text box. A search starts from the cell after the first selected
 * cell and runs left to right, then row by row down the grid. The first match becomes the only
 * selected cell, and the grid scrolls to its row. Pressing Enter in the text box or clicking the
 * button runs the same search. When the user closes the dialog it is hidden rather than disposed,
 * so the same instance and its text can be shown again.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace SeldaRio
{
    [DesignerGenerated()]
    public class DataGridViewFindDialog : Form
    {
        public DataGridViewFindDialog()
        {
            FormClosing += FindDialog_FormClosing;
            InitializeComponent();
        }

        /// <summary>
        /// The grid passed here is the one every search reads and selects in; the parameterless
        /// constructor leaves it unset.
        /// </summary>
        public DataGridViewFindDialog(DataGridView DGV)
        {
            FormClosing += FindDialog_FormClosing;
            InitializeComponent();
            _DGV = DGV;
        }

        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                    components.Dispose();
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        // Required by the Windows Form Designer
        private IContainer components;

        // NOTE: The following procedure is required by the Windows Form Designer
        // It can be modified using the Windows Form Designer.  
        // Do not modify it using the code editor.
        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(DataGridViewFindDialog));
            TextBoxFind = new TextBox();
            ButtonFindNext = new Button();
            SuspendLayout();
            resources.ApplyResources(TextBoxFind, "TextBoxFind");
            TextBoxFind.Name = "TextBoxFind";
            resources.ApplyResources(ButtonFindNext, "ButtonFindNext");
            ButtonFindNext.Name = "ButtonFindNext";
            ButtonFindNext.UseVisualStyleBackColor = true;
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(ButtonFindNext);
            Controls.Add(TextBoxFind);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "FindDialog";
            TopMost = true;
            ResumeLayout(false);
            PerformLayout();
        }

        internal virtual TextBox TextBoxFind
        {
            get
            {
                return _TextBoxFind;
            }

            // Detaches the KeyPress handler from the previous text box before attaching it to the
            // new one, so reassigning the control never leaves two subscriptions; removal works
            // with a fresh delegate because delegates compare by method and target.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                KeyPressEventHandler value2 = new KeyPressEventHandler(TextBoxFind_KeyPress);
                var textBoxFind = _TextBoxFind;
                if (textBoxFind != null)
                {
                    textBoxFind.KeyPress -= value2;
                }

                _TextBoxFind = value;
                textBoxFind = _TextBoxFind;
                if (textBoxFind != null)
                {
                    textBoxFind.KeyPress += value2;
                }
            }
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        [AccessedThroughProperty("TextBoxFind")]
        private TextBox _TextBoxFind;
        internal virtual Button ButtonFindNext
        {
            get
            {
                return _ButtonFindNext;
            }

            // Same detach-then-attach pattern as TextBoxFind, for the Click handler.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                EventHandler value2 = new EventHandler(ButtonFindNext_Click);
                if (_ButtonFindNext != null)
                {
                    _ButtonFindNext.Click -= value2;
                }

                _ButtonFindNext = value;
                if (_ButtonFindNext != null)
                {
                    _ButtonFindNext.Click += value2;
                }
            }
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        [AccessedThroughProperty("ButtonFindNext")]
        private Button _ButtonFindNext;


        private DataGridView DGV
        {
            get
            {
                return _DGV;
            }
        }

        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private DataGridView _DGV;

        /// <summary>
        /// Works out the start position from the selection, then scans forward until a match is
        /// found. For example, with 3 columns and 5 rows and the selected cell at row 1, column 2,
        /// the next column is 3, past the end, so the search starts at row 2, column 0. If that
        /// step goes past the last row, the search starts over at row 0, column 0. A match found
        /// before the last cell is selected; otherwise the selection is left unchanged.
        /// </summary>
        private void FindNext()
        {
            int colIndex = 0;
            int rowIndex = 0;
            // Cell selection mode is forced so that a single cell can be selected as the match.
            DGV.SelectionMode = DataGridViewSelectionMode.CellSelect;
            if (DGV.SelectedCells.Count > 0)
            {
                colIndex = DGV.SelectedCells[0].ColumnIndex + 1;
                rowIndex = DGV.SelectedCells[0].RowIndex;
                if (colIndex > DGV.ColumnCount - 1)
                {
                    colIndex = 0;
                    rowIndex = rowIndex + 1;
                }

                if (rowIndex > DGV.RowCount - 1)
                {
                    colIndex = 0;
                    rowIndex = 0;
                }
            }

            for (int i = rowIndex, loopTo = DGV.RowCount - 1; i <= loopTo; i++)
            {
                for (int j = colIndex, loopTo1 = DGV.ColumnCount - 1; j <= loopTo1; j++)
                {
                    var value = DGV.Rows[i].Cells[j].Value;
                    // Empty cells are skipped; an empty search text matches the first non-empty
                    // cell it reaches.
                    if (value is null)
                        continue;
                    if (value.ToString().ToLower().Contains(TextBoxFind.Text.ToLower()))
                    {
                        DGV.ClearSelection();
                        DGV.Rows[i].Cells[j].Selected = true;
                        DGV.FirstDisplayedScrollingRowIndex = i;
                        return;
                    }
                }

                // Only the start row begins partway along; each later row is scanned from its
                // first column.
                colIndex = 0;
            }
        }

        private void ButtonFindNext_Click(object sender, EventArgs e)
        {
            FindNext();
        }

        private void TextBoxFind_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Compares the typed character with a carriage return, i.e. the Enter key.
            if (Operators.CompareString(Conversions.ToString(e.KeyChar), Microsoft.VisualBasic.Constants.vbCr, false) == 0)
            {
                FindNext();
                // Marks the key as handled so the text box does not process the Enter press any
                // further.
                e.Handled = true;
            }
        }

        private void FindDialog_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Only a close started by the user is cancelled and turned into Hide; other close
            // reasons, such as application shutdown, let the form close normally.
            if (e.CloseReason == CloseReason.UserClosing)
            {
                e.Cancel = true;
                Hide();
            }
        }
    }
}
