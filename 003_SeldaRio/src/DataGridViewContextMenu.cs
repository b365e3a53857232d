/*
 * Gives a DataGridView a right-click menu for sorting, hiding and sizing columns, finding, editing
 * and removing rows, acting on whichever grid opened the menu. Each time the menu opens, it reads
 * the grid's DataSource to enable or disable the sort, edit and remove items. The click handlers
 * find their target column or row from the grid's current selection, so the selection must be set
 * before the menu is used.
 */
using System.ComponentModel;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;

namespace SeldaRio
{
    public class DataGridViewContextMenu : ContextMenuStrip
    {
        public DataGridViewContextMenu()
        {
            // Enabling is recomputed on every open, so changes to DataSource or its capabilities
            // show up the next time the menu appears.
            this.Opened += new EventHandler(DataGridViewContextMenu_Opened);
            InitializeComponent();
        }

        internal ToolStripMenuItem SortAscendingToolStripMenuItem;

        internal ToolStripMenuItem SortDescendingToolStripMenuItem;

        internal ToolStripMenuItem ClearSortingToolStripMenuItem;

        internal ToolStripSeparator ToolStripSeparator2;

        internal ToolStripMenuItem HideColumnToolStripMenuItem;

        internal ToolStripMenuItem ChooseColumnToolStripMenuItem;

        internal ToolStripMenuItem BestFitToolStripMenuItem;

        internal ToolStripMenuItem BestFitAllToolStripMenuItem;

        internal ToolStripSeparator ToolStripSeparator3;

        internal ToolStripMenuItem FilterToolStripMenuItem;

        internal ToolStripMenuItem FindToolStripMenuItem;

        internal ToolStripSeparator ToolStripSeparator4;

        internal ToolStripMenuItem EditToolStripMenuItem;

        internal ToolStripMenuItem RemoveToolStripMenuItem;

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DataGridViewContextMenu));
            this.SortAscendingToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.SortDescendingToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ClearSortingToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.HideColumnToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ChooseColumnToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.BestFitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.BestFitAllToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.FilterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.FindToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.ToolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.EditToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.RemoveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.SortAscendingToolStripMenuItem,
            this.SortDescendingToolStripMenuItem,
            this.ClearSortingToolStripMenuItem,
            this.ToolStripSeparator2,
            this.HideColumnToolStripMenuItem,
            this.ChooseColumnToolStripMenuItem,
            this.BestFitToolStripMenuItem,
            this.BestFitAllToolStripMenuItem,
            this.ToolStripSeparator3,
            this.FilterToolStripMenuItem,
            this.FindToolStripMenuItem,
            this.ToolStripSeparator4,
            this.EditToolStripMenuItem,
            this.RemoveToolStripMenuItem});
            this.Name = "DataGridViewContextMenu";
            this.Size = new System.Drawing.Size(167, 286);
            // SortAscendingToolStripMenuItem
            this.SortAscendingToolStripMenuItem.Image = (System.Drawing.Image)(resources.GetObject("SortAscendingToolStripMenuItem.Image"));
            this.SortAscendingToolStripMenuItem.Name = "SortAscendingToolStripMenuItem";
            this.SortAscendingToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.SortAscendingToolStripMenuItem.Text = Conversions.ToString(resources.GetObject("SortAscendingToolStripMenuItem.Text"));
            this.SortAscendingToolStripMenuItem.Click += new System.EventHandler(this.SortAscendingToolStripMenuItem_Click);
            // SortDescendingToolStripMenuItem
            this.SortDescendingToolStripMenuItem.Image = (System.Drawing.Image)(resources.GetObject("SortDescendingToolStripMenuItem.Image"));
            this.SortDescendingToolStripMenuItem.Name = "SortDescendingToolStripMenuItem";
            this.SortDescendingToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.SortDescendingToolStripMenuItem.Text = Conversions.ToString(resources.GetObject("SortDescendingToolStripMenuItem.Text"));
            this.SortDescendingToolStripMenuItem.Click += new System.EventHandler(this.SortDescendingToolStripMenuItem_Click);
            // ClearSortingToolStripMenuItem
            this.ClearSortingToolStripMenuItem.Name = "ClearSortingToolStripMenuItem";
            this.ClearSortingToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.ClearSortingToolStripMenuItem.Text = Conversions.ToString(resources.GetObject("ClearSortingToolStripMenuItem.Text"));
            // ToolStripSeparator2
            this.ToolStripSeparator2.Name = "ToolStripSeparator2";
            this.ToolStripSeparator2.Size = new System.Drawing.Size(163, 6);
            // HideColumnToolStripMenuItem
            this.HideColumnToolStripMenuItem.Image = (System.Drawing.Image)(resources.GetObject("HideColumnToolStripMenuItem.Image"));
            this.HideColumnToolStripMenuItem.Name = "HideColumnToolStripMenuItem";
            this.HideColumnToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.HideColumnToolStripMenuItem.Text = Conversions.ToString(resources.GetObject("HideColumnToolStripMenuItem.Text"));
            this.HideColumnToolStripMenuItem.Click += new System.EventHandler(this.HideColumnToolStripMenuItem_Click);
            // ChooseColumnToolStripMenuItem
            this.ChooseColumnToolStripMenuItem.Image = (System.Drawing.Image)(resources.GetObject("ChooseColumnToolStripMenuItem.Image"));
            this.ChooseColumnToolStripMenuItem.Name = "ChooseColumnToolStripMenuItem";
            this.ChooseColumnToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.ChooseColumnToolStripMenuItem.Text = Conversions.ToString(resources.GetObject("ChooseColumnToolStripMenuItem.Text"));
            this.ChooseColumnToolStripMenuItem.Click += new System.EventHandler(this.ChooseColumnToolStripMenuItem_Click);
            // BestFitToolStripMenuItem
            this.BestFitToolStripMenuItem.Image = (System.Drawing.Image)(resources.GetObject("BestFitToolStripMenuItem.Image"));
            this.BestFitToolStripMenuItem.Name = "BestFitToolStripMenuItem";
            this.BestFitToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.BestFitToolStripMenuItem.Text = Conversions.ToString(resources.GetObject("BestFitToolStripMenuItem.Text"));
            this.BestFitToolStripMenuItem.Click += new System.EventHandler(this.BestFitToolStripMenuItem_Click);
            // BestFitAllToolStripMenuItem
            this.BestFitAllToolStripMenuItem.Image = (System.Drawing.Image)(resources.GetObject("BestFitAllToolStripMenuItem.Image"));
            this.BestFitAllToolStripMenuItem.Name = "BestFitAllToolStripMenuItem";
            this.BestFitAllToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.BestFitAllToolStripMenuItem.Text = Conversions.ToString(resources.GetObject("BestFitAllToolStripMenuItem.Text"));
            this.BestFitAllToolStripMenuItem.Click += new System.EventHandler(this.BestFitAllToolStripMenuItem_Click);
            // ToolStripSeparator3
            this.ToolStripSeparator3.Name = "ToolStripSeparator3";
            this.ToolStripSeparator3.Size = new System.Drawing.Size(163, 6);
            // FilterToolStripMenuItem
            this.FilterToolStripMenuItem.Image = (System.Drawing.Image)(resources.GetObject("FilterToolStripMenuItem.Image"));
            this.FilterToolStripMenuItem.Name = "FilterToolStripMenuItem";
            this.FilterToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.FilterToolStripMenuItem.Text = Conversions.ToString(resources.GetObject("FilterToolStripMenuItem.Text"));
            // FindToolStripMenuItem
            this.FindToolStripMenuItem.Image = (System.Drawing.Image)(resources.GetObject("FindToolStripMenuItem.Image"));
            this.FindToolStripMenuItem.Name = "FindToolStripMenuItem";
            this.FindToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.FindToolStripMenuItem.Text = Conversions.ToString(resources.GetObject("FindToolStripMenuItem.Text"));
            this.FindToolStripMenuItem.Click += new System.EventHandler(this.FindToolStripMenuItem_Click);
            // ToolStripSeparator4
            this.ToolStripSeparator4.Name = "ToolStripSeparator4";
            this.ToolStripSeparator4.Size = new System.Drawing.Size(163, 6);
            // EditToolStripMenuItem
            this.EditToolStripMenuItem.Image = (System.Drawing.Image)(resources.GetObject("EditToolStripMenuItem.Image"));
            this.EditToolStripMenuItem.Name = "EditToolStripMenuItem";
            this.EditToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.EditToolStripMenuItem.Text = Conversions.ToString(resources.GetObject("EditToolStripMenuItem.Text"));
            this.EditToolStripMenuItem.Click += new System.EventHandler(this.EditToolStripMenuItem_Click);
            // RemoveToolStripMenuItem
            this.RemoveToolStripMenuItem.Image = (System.Drawing.Image)(resources.GetObject("RemoveToolStripMenuItem.Image"));
            this.RemoveToolStripMenuItem.Name = "RemoveToolStripMenuItem";
            this.RemoveToolStripMenuItem.Size = new System.Drawing.Size(166, 22);
            this.RemoveToolStripMenuItem.Text = Conversions.ToString(resources.GetObject("RemoveToolStripMenuItem.Text"));
            this.RemoveToolStripMenuItem.Click += new System.EventHandler(this.RemoveToolStripMenuItem_Click);
        }

        /// <summary>
        /// Null when the menu was not opened from a control; the cast throws if the source control
        /// is not a DataGridView.
        /// </summary>
        private DataGridView DGV
        {
            get {
        	    return (DataGridView)this.SourceControl;
            }
        }

        private void SortAscendingToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DataGridViewColumn col = null;

            // A selected column (from header selection) takes priority; otherwise the column of
            // the first selected cell is used. With nothing selected, nothing happens. Sort
            // descending, hide and best fit resolve their column the same way.
            if (DGV.SelectedColumns.Count > 0) {
                // Column selected from column header:
                col = DGV.SelectedColumns[0];
            }
            else if (DGV.SelectedCells.Count > 0) {
                // Column selected from menu in data grid:
                col = DGV.SelectedCells[0].OwningColumn;
        	}
            else {
           	    // Leaves col unassigned only on this path, so Sort below never receives null.
           	    return ;
            }

            DGV.Sort(col, System.ComponentModel.ListSortDirection.Ascending);
        }

        private void SortDescendingToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DataGridViewColumn col = null;

            if (DGV.SelectedColumns.Count > 0) {
                // Column selected from column header:
                col = DGV.SelectedColumns[0];
            }
            else if (DGV.SelectedCells.Count > 0) {
                // Column selected from menu in data grid:
                col = DGV.SelectedCells[0].OwningColumn;
            }
            else {
            	return;
            }

            DGV.Sort(col, System.ComponentModel.ListSortDirection.Descending);
        }

        private void HideColumnToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DataGridViewColumn col = null;

            if (DGV.SelectedColumns.Count > 0) {
                // Column selected from column header:
                col = DGV.SelectedColumns[0];
            }
            else if (DGV.SelectedCells.Count > 0) {
                // Column selected from menu in data grid:
                col = DGV.SelectedCells[0].OwningColumn;
            }
            else {
                return;
            }

            // Hiding is not undone here; the column chooser dialog is the menu's other way to
            // change visibility.
            col.Visible = false;
        }

        /// <summary>
        /// Shown modally, so the grid cannot be used until the dialog closes.
        /// </summary>
        private void ChooseColumnToolStripMenuItem_Click(object sender, EventArgs e)
        {
            SelectColumns sc = new SelectColumns(DGV);
            sc.ShowDialog();
        }

        private void BestFitToolStripMenuItem_Click(object sender, EventArgs e)
        {
            DataGridViewColumn col = null;

            if (DGV.SelectedColumns.Count > 0) {
                // Column selected from column header:
                col = DGV.SelectedColumns[0];
            }
            else if (DGV.SelectedCells.Count > 0) {
                // Column selected from menu in data grid:
                col = DGV.SelectedCells[0].OwningColumn;
            }
            else {
                return;
            }

            // Resizes only the resolved column, by index, to fit its contents.
            DGV.AutoResizeColumn(col.Index);
        }

        private void BestFitAllToolStripMenuItem_Click(object sender, EventArgs e)
        {
        	DGV.AutoResizeColumns();
        }

        private void EditToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Passing true selects all of the current cell's contents when editing begins.
            DGV.BeginEdit(true);
        }

        private void RemoveToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try {
                DataGridViewRow row = null;

                // A selected row takes priority; otherwise the row of the first selected cell is
                // removed. For example, if cells in rows 3 and 5 are selected with row 3's cell
                // first in SelectedCells, only row 3 is removed.
                if (DGV.SelectedRows.Count > 0) {
                    row = DGV.SelectedRows[0];
                }
                else if (DGV.SelectedCells.Count > 0) {
                    row = DGV.SelectedCells[0].OwningRow;
                }
                else {
                    return;
                }

                DGV.Rows.Remove(row);
            }
            catch (Exception ex) {
                // Any failure from Rows.Remove, such as trying to remove a row the grid will not
                // delete, is shown to the user instead of being thrown.
                Interaction.MsgBox(ex.Message);
            }
        }

        private void DataGridViewContextMenu_Opened(object sender, EventArgs e)
        {
            bool canSort = false;
            bool canFilter = false;
            bool canSearch = false;
            bool canEdit = false;
            bool canRemove = false;

            // If no grid opened the menu, every flag stays false and the guarded items are
            // disabled.
            if (DGV != null) {
                // Sorting support comes only from an IBindingListView source; a plain list leaves
                // sorting disabled.
                IBindingListView dataView = DGV.DataSource as IBindingListView;
                if (dataView != null) {
                    canSort = dataView.SupportsSorting;
                    canFilter = dataView.SupportsFiltering;
                    canSearch = dataView.SupportsSearching;
                }
                // Edit and remove follow the IBindingList AllowEdit and AllowRemove flags, so a
                // read-only bound list disables both.
                System.ComponentModel.IBindingList bindView = DGV.DataSource as System.ComponentModel.IBindingList;
                if (bindView != null) {
                    canEdit = bindView.AllowEdit;
                    canRemove = bindView.AllowRemove;
                }
            }

            // All three sorting items share one flag.
            SortAscendingToolStripMenuItem.Enabled = canSort;
            SortDescendingToolStripMenuItem.Enabled = canSort;
            ClearSortingToolStripMenuItem.Enabled = canSort;

            // Find is enabled whatever the data source, because the find dialog works from the
            // grid itself.
            FindToolStripMenuItem.Enabled = true;
            FilterToolStripMenuItem.Enabled = false;

            EditToolStripMenuItem.Enabled = canEdit;
            RemoveToolStripMenuItem.Enabled = canRemove;
        }

        private void FindToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Shown modeless with Show, so the user can keep working in the grid while the dialog
            // is open, and each click opens a new dialog.
            DataGridViewFindDialog findDialog = new DataGridViewFindDialog(DGV);
            findDialog.Show();
        }
    }
}
