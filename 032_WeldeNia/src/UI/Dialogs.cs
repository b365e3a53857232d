using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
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
            Text = view is DvBase && ((DvBase)view).Node != null ? ((DvBase)view).Node.Text : view.Text;
            Size = new Size(800, 600);
            view.Dock = DockStyle.Fill;
            Controls.Add(view);
        }

        public DvDialog(DvBase view) : this((Control)view)
        {
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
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
            Controls.Add(new PropertyGrid { Dock = DockStyle.Fill, SelectedObject = Properties.Settings.Default });
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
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
        private readonly TextBox textConnection = new TextBox { Dock = DockStyle.Fill, Text = BatchConfig.DefaultSQLConnectionString };
        private readonly BatchConfigTreeView tree = new BatchConfigTreeView { Dock = DockStyle.Fill };

        public DragSourceForm()
        {
            Text = LanguageHelper.GetLocalizedText("Drag Source");
            Size = new Size(400, 600);
            tree.InternalDragDropHandling = false;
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
            LoadTree();
        }

        private void LoadTree()
        {
            try
            {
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
    /// Exports the loaded configuration to an XML file and imports one: the imported rows are merged into the
    /// loaded configuration and reach the database with the next save.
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
            data.WriteXml(fileName, XmlWriteMode.WriteSchema);
        }

        public static void Import(BatchConfigDataSet data, string fileName)
        {
            var imported = new BatchConfigDataSet();
            imported.ReadXml(fileName, XmlReadMode.ReadSchema);
            bool limits = data.LimitValidationDisabled;
            data.LimitValidationDisabled = true;
            try
            {
                foreach (DataTable table in imported.Tables)
                {
                    DataTable target = data.Tables[table.TableName];
                    foreach (DataRow row in table.Rows)
                    {
                        DataRow existing = target.PrimaryKey.Length > 0 ? target.Rows.Find(Array.ConvertAll(target.PrimaryKey, c => row[c.ColumnName])) : null;
                        if (existing == null) target.Rows.Add(row.ItemArray);
                        else if (!Equals(string.Join("\u0001", existing.ItemArray), string.Join("\u0001", row.ItemArray))) existing.ItemArray = row.ItemArray;
                    }
                }
            }
            finally
            {
                data.LimitValidationDisabled = limits;
            }
        }

        private void Export()
        {
            using (var dlg = new SaveFileDialog { Filter = "XML|*.xml" })
                if (dlg.ShowDialog(this) == DialogResult.OK) Export(ConfigDataSetHelper.batchConfigDataSet, dlg.FileName);
        }

        private void Import()
        {
            using (var dlg = new OpenFileDialog { Filter = "XML|*.xml" })
                if (dlg.ShowDialog(this) == DialogResult.OK) Import(ConfigDataSetHelper.batchConfigDataSet, dlg.FileName);
        }
    }
}
