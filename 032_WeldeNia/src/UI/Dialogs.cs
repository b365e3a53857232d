/*
 * Holds the editor's dialog windows. DvDialog hosts a detail view and saves its edits when it
 * closes; SettingsForm shows the user settings in a property grid and saves them on close.
 * DragSourceForm is a second tree, loaded from any connection string, to drag nodes from.
 * ImportExportDialog writes the whole configuration data set to Excel and reads it back. Export
 * and Import are static and take the data set and file name, so they also run without the dialog;
 * its buttons pass the shared ConfigDataSetHelper.batchConfigDataSet and show any exception in a
 * message box.
 */
using System;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using OfficeOpenXml;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia.UI
{
    /// <summary>Shows a detail view in a window of its own; its edits are kept when the window closes.</summary>
    public class DvDialog : Form
    {
        private readonly Control view;

        public DvDialog(Control view)
        {
            this.view = view;
            // The window title is the node's text when the view is a DvBase with a node, otherwise
            // the control's own text.
            Text = view is DvBase && ((DvBase)view).Node != null ? ((DvBase)view).Node.Text : view.Text;
            Size = new Size(800, 600);
            view.Dock = DockStyle.Fill;
            Controls.Add(view);
        }

        /// <summary>
        /// The cast to Control selects the other constructor; without it this constructor would
        /// call itself.
        /// </summary>
        public DvDialog(DvBase view) : this((Control)view)
        {
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // SaveChanges runs before the base raises FormClosing, so edits are written however
            // the window is closed: by the title bar, by code or by its owner.
            if (view is DvBase) ((DvBase)view).SaveChanges();
            base.OnFormClosing(e);
        }
    }

    /// <summary>The editor's user settings (icon size, fonts, window state) in a property grid.</summary>
    public class SettingsForm : Form
    {
        public SettingsForm()
        {
            Text = LanguageHelper.GetLocalizedText("Settings");
            Size = new Size(450, 400);
            StartPosition = FormStartPosition.CenterParent;
            // The grid edits Settings.Default directly, so a change is visible to the rest of the
            // editor at once, before it is saved.
            Controls.Add(new PropertyGrid { Dock = DockStyle.Fill, SelectedObject = Properties.Settings.Default });
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            // Writes the user-scoped values on every close, whether or not anything changed.
            Properties.Settings.Default.Save();
            base.OnFormClosed(e);
        }
    }

    /// <summary>
    /// A second configuration tree to drag nodes from into the main tree; it loads the configuration of the
    /// database that its connection string names (by default the editor's own).
    /// </summary>
    public class DragSourceForm : Form
    {
        /// <summary>
        /// The box starts with the editor's default connection string, so the first load shows the
        /// editor's own database.
        /// </summary>
        private readonly TextBox textConnection = new TextBox { Dock = DockStyle.Fill, Text = BatchConfig.DefaultSQLConnectionString };
        private readonly BatchConfigTreeView tree = new BatchConfigTreeView { Dock = DockStyle.Fill };

        public DragSourceForm()
        {
            Text = LanguageHelper.GetLocalizedText("Drag Source");
            Size = new Size(400, 600);
            // Internal drag handling is off, so items dragged in this tree never rearrange the
            // tree itself.
            tree.InternalDragDropHandling = false;
            // Dragging an item starts a copy-only drag that carries the dragged item.
            tree.ItemDrag += (s, e) => tree.DoDragDrop(e.Item, DragDropEffects.Copy);
            var load = new Button { Text = LanguageHelper.GetLocalizedText("Load"), Dock = DockStyle.Right, AutoSize = true };
            load.Click += (s, e) => LoadTree();
            var top = new Panel { Dock = DockStyle.Top, Height = 26 };
            top.Controls.Add(textConnection);
            top.Controls.Add(load);
            Controls.Add(tree);
            Controls.Add(top);
        }

        public void Init(Form owner)
        {
            // Loads the configuration named in the connection box, as the Load button does.
            LoadTree();
        }

        private void LoadTree()
        {
            try
            {
                // Each load builds a new BatchConfig from the current text. If creating or loading
                // it throws, the tree's data is not replaced and the error is shown instead.
                var config = new BatchConfig(textConnection.Text);
                config.Load();
                tree.Data = config.DataSet;
                tree.FillTreeView();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }

    /// <summary>
    /// Exports the loaded configuration to an Excel workbook, one worksheet per table with the column names in its
    /// first row, and imports one: the imported rows are merged into the loaded configuration (by their keys) and
    /// reach the database with the next save.
    /// </summary>
    public class ImportExportDialog : Form
    {
        public ImportExportDialog()
        {
            Text = LanguageHelper.GetLocalizedText("Import / Export");
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            StartPosition = FormStartPosition.CenterParent;
            var export = new Button { Text = LanguageHelper.GetLocalizedText("Export"), AutoSize = true };
            var import = new Button { Text = LanguageHelper.GetLocalizedText("Import"), AutoSize = true };
            // Each button runs through Run, so an exception becomes an error box instead of
            // escaping the click handler.
            export.Click += (s, e) => Run(Export);
            import.Click += (s, e) => Run(Import);
            var panel = new FlowLayoutPanel { AutoSize = true, Padding = new Padding(8) };
            panel.Controls.Add(export);
            panel.Controls.Add(import);
            Controls.Add(panel);
        }

        private void Run(Action action)
        {
            try { action(); }
            catch (Exception ex) { MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error); }
        }

        public static void Export(BatchConfigDataSet data, string fileName)
        {
            using (var package = new ExcelPackage())
            {
                foreach (DataTable table in data.Tables)
                {
                    // One worksheet is named after each table; row 1 holds the column names and
                    // the data starts in row 2. For example, 3 columns and 2 rows fill A1:C3.
                    ExcelWorksheet sheet = package.Workbook.Worksheets.Add(table.TableName);
                    for (int c = 0; c < table.Columns.Count; c++)
                    {
                        sheet.Cells[1, c + 1].Value = table.Columns[c].ColumnName;
                        // Date columns get a date-time format so Excel shows the written DateTime
                        // values as dates.
                        if (table.Columns[c].DataType == typeof(DateTime)) sheet.Column(c + 1).Style.Numberformat.Format = "yyyy-mm-dd hh:mm:ss";
                    }
                    // Select() with no arguments returns only the current rows. Rows marked
                    // deleted but not yet saved are therefore left out, and reading their values
                    // here would throw.
                    DataRow[] rows = table.Select();
                    // DBNull becomes a null cell value, so the cell stays empty.
                    for (int r = 0; r < rows.Length; r++)
                        for (int c = 0; c < table.Columns.Count; c++)
                            sheet.Cells[r + 2, c + 1].Value = rows[r].IsNull(c) ? null : rows[r][c];
                }
                package.SaveAs(new FileInfo(fileName));
            }
        }

        public static void Import(BatchConfigDataSet data, string fileName)
        {
            // Limit validation is switched off for the import and restored in finally, whatever
            // happens in between.
            bool limits = data.LimitValidationDisabled;
            data.LimitValidationDisabled = true;
            try
            {
                using (var package = new ExcelPackage(new FileInfo(fileName)))
                    foreach (ExcelWorksheet sheet in package.Workbook.Worksheets)
                    {
                        // Sheets whose name matches no table are skipped, as are empty sheets
                        // (Dimension null).
                        DataTable target = data.Tables[sheet.Name];
                        if (target == null || sheet.Dimension == null) continue;
                        // Maps each sheet column to a table column by the header text in row 1, so
                        // the sheet's column order need not match the table's. A header that names
                        // no column maps to null, and its cells are ignored; for example, headers
                        // "ID, NAME, EXTRA" leave the third slot null.
                        var columns = new DataColumn[sheet.Dimension.End.Column];
                        for (int c = 0; c < columns.Length; c++) columns[c] = target.Columns[sheet.Cells[1, c + 1].Text];
                        for (int r = 2; r <= sheet.Dimension.End.Row; r++)
                        {
                            // Values are kept by table ordinal; columns missing from the sheet
                            // stay null in this array and are never assigned.
                            var values = new object[target.Columns.Count];
                            for (int c = 0; c < columns.Length; c++)
                                if (columns[c] != null) values[columns[c].Ordinal] = CellValue(sheet.Cells[r, c + 1].Value, columns[c].DataType);
                            // The key values are taken from the imported row to find an existing
                            // row with the same primary key, including composite keys.
                            DataRow existing = target.Rows.Find(Array.ConvertAll(target.PrimaryKey, k => values[k.Ordinal]));
                            // A matching row is updated in place; otherwise a new row is filled
                            // first and added only after its values are set.
                            DataRow row = existing ?? target.NewRow();
                            // Only values that differ are assigned. Assigning even an equal value
                            // would mark an unchanged row Modified. Columns missing from the sheet
                            // keep their current or default values.
                            foreach (DataColumn column in columns)
                                if (column != null && !Same(row[column], values[column.Ordinal])) row[column] = values[column.Ordinal];
                            if (existing == null) target.Rows.Add(row);
                        }
                    }
            }
            finally
            {
                data.LimitValidationDisabled = limits;
            }
        }

        /// <summary>A cell's value as the column's type; Excel keeps dates and all numbers as doubles.</summary>
        private static object CellValue(object value, Type type)
        {
            // A missing cell, or empty text in a column that is not text, becomes DBNull. Empty
            // text stays empty text in a string column.
            if (value == null || value is string && ((string)value).Length == 0 && type != typeof(string)) return DBNull.Value;
            // Excel's serial date number becomes a DateTime, with the fraction as the time of day;
            // .5 is noon.
            if (type == typeof(DateTime) && value is double) return DateTime.FromOADate((double)value);
            // Other values are converted with the invariant culture: "1.5" reads as 1.5 whatever
            // the user's locale, and a double 3 becomes int 3 for an int column. A value that
            // cannot be converted throws and ends the import, but rows merged before it stay in
            // the data set.
            return Convert.ChangeType(value, type, CultureInfo.InvariantCulture);
        }

        /// <summary>Whether an imported value is the row's: an empty cell is an empty text, a date counts to the second.</summary>
        private static bool Same(object current, object imported)
        {
            // Dates that differ by less than a second count as equal, so a round trip through
            // Excel does not rewrite them.
            if (current is DateTime && imported is DateTime) return Math.Abs(((DateTime)current - (DateTime)imported).TotalSeconds) < 1;
            // Falls back to comparing text when either side is a string. DBNull converts to empty
            // text, so an empty cell matches an empty string in the row.
            return Equals(current, imported) || (current is string || imported is string) && Convert.ToString(current) == Convert.ToString(imported);
        }

        private void Export()
        {
            // The file is written only when the user confirms a file name; cancelling does
            // nothing.
            using (var dlg = new SaveFileDialog { Filter = "Excel|*.xlsx" })
                if (dlg.ShowDialog(this) == DialogResult.OK) Export(ConfigDataSetHelper.batchConfigDataSet, dlg.FileName);
        }

        private void Import()
        {
            using (var dlg = new OpenFileDialog { Filter = "Excel|*.xlsx" })
                if (dlg.ShowDialog(this) == DialogResult.OK) Import(ConfigDataSetHelper.batchConfigDataSet, dlg.FileName);
        }
    }
}
