/*
 * Collects an archive's settings in a fixed dialog and hands them to the recorder object of the
 * main form, which creates the archive; the new archive is then added to the main form's tree. The
 * storage list's index (0, 1, 2) decides both which of the size, part length and folder fields are
 * enabled and which create call runs, so the item order and both index tests must stay aligned.
 * Reset restores the fields so that one instance can be reused for the next archive.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mrs.Gui
{
    /// <summary>
    /// Creates an archive of the recorder: a ring buffer (.gdf of a fixed size), a split archive (.gdf parts of a
    /// time span each) or a SQL archive (a table, with swap files in an archiving folder).
    /// </summary>
    class CreateArchiveForm : Form
    {
        readonly MainForm mainForm;
        readonly TextBox nameTextBox = new TextBox { Width = 220 };
        readonly TextBox descriptionTextBox = new TextBox { Width = 220 };
        readonly ComboBox modeComboBox = new ComboBox { Width = 220, DropDownStyle = ComboBoxStyle.DropDownList };
        readonly TextBox uriTextBox = new TextBox { Width = 220 };
        /// <summary>
        /// Seconds with one decimal, from 0.1 (100 ms) up to 86400 (one day).
        /// </summary>
        readonly NumericUpDown intervalNumeric = new NumericUpDown { Minimum = 0.1m, Maximum = 86400, DecimalPlaces = 1, Value = 1 };
        /// <summary>
        /// Megabytes of the ring buffer, converted to bytes on OK.
        /// </summary>
        readonly NumericUpDown sizeNumeric = new NumericUpDown { Minimum = 2, Maximum = 100000, Value = 1024 };
        /// <summary>
        /// Hours per part; 8760 is 365 days of 24 hours.
        /// </summary>
        readonly NumericUpDown splitNumeric = new NumericUpDown { Minimum = 1, Maximum = 8760, Value = 24 };
        readonly TextBox archivingPathTextBox = new TextBox { Width = 220 };

        internal CreateArchiveForm(MainForm mainForm)
        {
            this.mainForm = mainForm;
            Text = "Create archive";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(400, 300);
            // This item order gives the indexes that EnableFields and the switch in okButton_Click
            // test.
            modeComboBox.Items.AddRange(new object[] { "Ring buffer", "Split archive", "SQL archive" });
            modeComboBox.SelectedIndexChanged += (s, e) => EnableFields();

            var table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, Padding = new Padding(8) };
            Action<string, Control> row = (label, control) =>
            {
                table.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left });
                table.Controls.Add(control);
            };
            row("Name", nameTextBox);
            row("Description", descriptionTextBox);
            row("Storage", modeComboBox);
            row("File or table", uriTextBox);
            row("Sample interval (s)", intervalNumeric);
            row("Size (MB)", sizeNumeric);
            row("Part length (h)", splitNumeric);
            row("Archiving folder", archivingPathTextBox);
            var ok = new Button { Text = "OK" };
            var cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.Click += okButton_Click;
            var buttons = new FlowLayoutPanel { FlowDirection = FlowDirection.RightToLeft, Dock = DockStyle.Bottom, Height = 36 };
            buttons.Controls.Add(cancel);
            buttons.Controls.Add(ok);
            Controls.Add(table);
            Controls.Add(buttons);
            AcceptButton = ok;
            CancelButton = cancel;
            Reset();
        }

        /// <summary>Empties the fields for the next archive.</summary>
        internal void Reset()
        {
            // Size and part length are not cleared and keep their last values.
            nameTextBox.Text = descriptionTextBox.Text = uriTextBox.Text = archivingPathTextBox.Text = "";
            // Setting the index raises SelectedIndexChanged only when it changes, so the explicit
            // EnableFields call below covers the case where it was already 0.
            modeComboBox.SelectedIndex = 0;
            intervalNumeric.Value = 1;
            EnableFields();
        }

        void EnableFields()
        {
            sizeNumeric.Enabled = modeComboBox.SelectedIndex == 0;
            splitNumeric.Enabled = modeComboBox.SelectedIndex == 1;
            archivingPathTextBox.Enabled = modeComboBox.SelectedIndex == 2;
        }

        void okButton_Click(object sender, EventArgs e)
        {
            string name = nameTextBox.Text.Trim();
            string uri = uriTextBox.Text.Trim();
            // GetInvalidFileNameChars includes the directory separators, so the file or table must
            // be a bare name, even for a SQL table; both texts are trimmed first, so a field of
            // blanks counts as empty.
            if (name == "" || uri == "" || uri.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
            {
                MessageBox.Show(Resource.ErrorOccurred + "Name and file or table are needed.");
                return;
            }
            var mrs = mainForm.mrs;
            // For example, 0.5 in the field gives 500 ms.
            TimeSpan interval = TimeSpan.FromSeconds((double)intervalNumeric.Value);
            ArchiveBase archive;
            switch (modeComboBox.SelectedIndex)
            {
                case 0:
                    // ChangeExtension turns both "log" and "log.txt" into "log.gdf", placed in the
                    // recorder's data folder; the size is multiplied as a long, so 100000 MB gives
                    // 104857600000 bytes, beyond the int range.
                    archive = mrs.CreateRingBuffer(name, descriptionTextBox.Text, Path.Combine(mrs.DataPath, Path.ChangeExtension(uri, ".gdf")), interval, (long)sizeNumeric.Value * 1024 * 1024);
                    break;
                case 1:
                    // A part length of 24 gives a TimeSpan of one day.
                    archive = mrs.CreateSplitArchive(name, descriptionTextBox.Text, Path.Combine(mrs.DataPath, Path.ChangeExtension(uri, ".gdf")), interval, TimeSpan.FromHours((double)splitNumeric.Value));
                    break;
                default:
                    // The trimmed text is passed unchanged as the table name, with no folder or
                    // extension; an empty archiving folder is passed as an empty string.
                    archive = mrs.CreateSqlArchive(name, descriptionTextBox.Text, uri, interval, archivingPathTextBox.Text.Trim());
                    break;
            }
            mainForm.AddArchiveToTreeView(archive);
            // Setting DialogResult closes the form when it was opened with ShowDialog and returns
            // OK to the caller.
            DialogResult = DialogResult.OK;
        }
    }
}
