/*
 * Lists SQL-archive data files (*.dat) found in several folders, lets the user pick some, and
 * loads them into each archive's SQL table. ReloadList scans the configuration and data paths,
 * each archive's existing archiving folder and any folders the user added, and makes one list item
 * per file, with its time window taken from two timestamps in the file path. The OK button runs
 * ImportSelectedArchives on a worker thread while a wait dialog is shown. Inside one transaction
 * each file is bulk inserted, marker rows are added around it, and markers in gaps now covered by
 * a neighbouring file are deleted. First and last records are read straight from the file as fixed
 * 19-byte records.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data.OleDb;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mrs.Gui
{
    public class ImportForm: Form
    {
        /// <summary>
        /// Source of the archive list and of the search folders used by ReloadList.
        /// </summary>
        private readonly MainForm mainForm;

        /// <summary>
        /// One importable file bound to the SQL archive whose DataUri its file name starts with;
        /// ToString supplies the text shown in the list box.
        /// </summary>
        private class ArchiveListBoxItem
        {
            private const string TIME_STAMP_FORMAT = "yyyy-MM-dd HH.mm.ss";

            public string FileUri { get; private set; }
            public DateTime From { get; private set; }
            public DateTime To { get; private set; }
            public SqlArchive SqlArchive { get; private set; }
            public Guid Guid { get { return SqlArchive.Guid; } }
            public string Name { get { return SqlArchive.Name; } }
            public string DataUri { get { return SqlArchive.DataUri; } }

            /// <summary>
            /// The first timestamp match in the path becomes From and the second becomes To. If
            /// fewer than two match, Value is empty and ParseExact throws FormatException.
            /// AssumeUniversal alone makes ParseExact return the time converted to local time.
            /// </summary>
            public ArchiveListBoxItem(string fileUri, SqlArchive sqlArchive)
            {
                SqlArchive = sqlArchive;
                FileUri = Path.GetFullPath(fileUri);

                var temp = Regex.Match(fileUri, @"\d{4}-\d\d-\d\d \d\d.\d\d.\d\d");
                string timeStampFrom = temp.Value;
                temp = temp.NextMatch();
                string timeStampTo = temp.Value;
                From = DateTime.ParseExact(timeStampFrom, TIME_STAMP_FORMAT, null,
                                              System.Globalization.DateTimeStyles.AssumeUniversal);
                To = DateTime.ParseExact(timeStampTo, TIME_STAMP_FORMAT, null,
                                              System.Globalization.DateTimeStyles.AssumeUniversal );
            }

            public override string ToString()
            {
                return Name + ": " + From.ToString() + " - " + To.ToString();
            }
        }

        private SplitContainer splitContainer1;
        private ListBox listBox1;
        private Panel panel1;
        private Button cancelButton;
        private Button okButton;
        private Button addFolderButton;
        /// <summary>
        /// Folders added through the Add Folder button; they are kept for the life of the form so
        /// every later ReloadList searches them again.
        /// </summary>
        private List<string> additionalFolderList = new List<string>();
        private FolderBrowserDialog addFolderDialog = new FolderBrowserDialog() { ShowNewFolderButton = false };
        private IContainer components = null;

        public ImportForm(MainForm mainForm)
        {
            InitializeComponent();
            this.mainForm = mainForm;
            ReloadList();
        }

        private void ReloadList()
        {
            listBox1.Items.Clear();
            // Only SQL-mode archives, sorted by name, so the list is grouped by archive and,
            // within each group, ordered by From.
            var archives = mainForm.mrs.Archives.Where(archive => archive.StorageMode == StorageMode.Sql).OrderBy(archive => archive.Name).Select(archive => (SqlArchive)archive);

            var paths = new List<string>();
            paths.Add(mainForm.gp.ConfigPath);
            paths.Add(mainForm.mrs.DataPath);
            paths.AddRange(archives.Where(archive => !String.IsNullOrEmpty(archive.ArchivingPath) && Directory.Exists(archive.ArchivingPath)).Select(archive => archive.ArchivingPath));
            paths.AddRange(additionalFolderList);

            foreach (var archive in archives) {
                List<ArchiveListBoxItem> elements = new List<ArchiveListBoxItem>();
                foreach (var path in paths) {
                    try {
                        // The filter drops files that belong to a longer archive name with the
                        // same prefix: with archives "Data" and "DataExt", the file
                        // "DataExt_x.dat" matches "Data*.dat" but starts with "DataExt_", so it is
                        // not listed under "Data". A missing folder or an unparsable file name
                        // lands in the catch, and the remaining files of that folder for this
                        // archive are skipped.
                        elements.AddRange(Directory.GetFiles(path, archive.DataUri + "*.dat")
                            .Where(file => !archives.Any(other => other.DataUri.Length > archive.DataUri.Length
                                && other.DataUri.StartsWith(archive.DataUri, StringComparison.OrdinalIgnoreCase)
                                && Path.GetFileName(file).StartsWith(other.DataUri + "_", StringComparison.OrdinalIgnoreCase)))
                            .Select(file => new ArchiveListBoxItem(file, archive)));
                    } catch (Exception) {
                        // ignore
                    }
                }
                listBox1.Items.AddRange(elements.OrderBy(item => item.From).ToArray());
            }
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            var wd = new WaitDialog();
            // The selection is copied on the UI thread before the worker starts.
            var archiveInfos = listBox1.SelectedItems.Cast<ArchiveListBoxItem>().Select(archiveInfo => archiveInfo).ToList();
            // The import starts only once the wait dialog is visible. Any exception is carried
            // back and reported through Invoke on the dialog's thread, and Close then ends the
            // ShowDialog call below.
            wd.Shown += (s, args) => new Thread(() => {
                Exception throwOnMainThread = null;
                try {
                    ImportSelectedArchives(archiveInfos);
                } catch (Exception ex) {
                    throwOnMainThread = ex;
                }
                wd.Invoke(new MethodInvoker(() => {
                    if (throwOnMainThread != null) {
                        MessageBox.Show(Resource.ImportDataFailed + throwOnMainThread.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    } else {
                        MessageBox.Show(Resource.ImportDataSucceeded, "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                    wd.Close();
                }));
            }).Start();
            wd.ShowDialog();
            // Set after the dialog closes whether the import succeeded or failed, so the form
            // always closes with OK here.
            DialogResult = DialogResult.OK;
        }

        // auxilarary VEs 33 and 34 ensures a query returns no or few values before and after the imported values.
        private const VariableFlags auxNullFromFlags = VariableFlags.AuxillaryNullFrom;
        private const VariableFlags auxNullToFlags = VariableFlags.AuxillaryNullTo;

        // the list MUST by chronologically sorted
        private void ImportSelectedArchives(List<ArchiveListBoxItem> archiveInfos)
        {
            // All files go through one transaction. If any step throws, the transaction is
            // disposed without Commit and nothing is kept.
            if (SqlArchive.ConnectionString == null) {
                throw new InvalidOperationException(Resource.NoConnectionString);
            }
            using(var connection = new OleDbConnection(SqlArchive.ConnectionString)) {
                connection.Open();
                using (var transaction = connection.BeginTransaction()) {
                    using (var command = connection.CreateCommand())
                    using (var deleteNeighboringAuxNullPointsCommand = connection.CreateCommand())
                    using (var insertRecordCommand = connection.CreateCommand()) {
                        command.Transaction = transaction;
                        // Zero removes the time limit, since BULK INSERT of a large file can run
                        // long.
                        command.CommandTimeout = 0;

                        deleteNeighboringAuxNullPointsCommand.Transaction = transaction;
                        // OleDb binds ? placeholders by position, so these six parameters must
                        // stay in the same order as the ? marks in the DELETE text: from, to,
                        // from, to, from, to.
                        deleteNeighboringAuxNullPointsCommand.Parameters.Add("from1", OleDbType.DBTimeStamp);
                        deleteNeighboringAuxNullPointsCommand.Parameters.Add("to1", OleDbType.DBTimeStamp);
                        deleteNeighboringAuxNullPointsCommand.Parameters.Add("from2", OleDbType.DBTimeStamp);
                        deleteNeighboringAuxNullPointsCommand.Parameters.Add("to2", OleDbType.DBTimeStamp);
                        deleteNeighboringAuxNullPointsCommand.Parameters.Add("from3", OleDbType.DBTimeStamp);
                        deleteNeighboringAuxNullPointsCommand.Parameters.Add("to3", OleDbType.DBTimeStamp);

                        insertRecordCommand.Transaction = transaction;
                        // Added in the table's column order (id, timestamp, value, flags) to match
                        // INSERT ... VALUES(?, ?, ?, ?).
                        insertRecordCommand.Parameters.Add("id", OleDbType.SmallInt);
                        insertRecordCommand.Parameters.Add("timestamp", OleDbType.DBTimeStamp);
                        insertRecordCommand.Parameters.Add("value", OleDbType.Double);
                        insertRecordCommand.Parameters.Add("flags", OleDbType.UnsignedTinyInt);

                        foreach (var info in archiveInfos) {
                            // Neighbours are searched among all listed files of the same table,
                            // not only the selected ones, ordered by From.
                            var windows = listBox1.Items.Cast<ArchiveListBoxItem>().Where(ai => ai.DataUri == info.DataUri).OrderBy(ai => ai.From);
                            var prevArchiveInfo = windows.LastOrDefault(ai => ai.From < info.From);
                            var nextArchiveInfo = windows.FirstOrDefault(ai => ai.From > info.From);

                            // The file path is passed to the SQL server's BULK INSERT, so the
                            // server itself reads the file. Brackets and quotes are doubled to
                            // keep the names inside their delimiters.
                            command.CommandText = string.Format("BULK INSERT [{0}] FROM '{1}' WITH (DATAFILETYPE='widenative')", info.DataUri.Replace("]", "]]"), info.FileUri.Replace("'", "''"));
                            command.ExecuteNonQuery();

                            insertRecordCommand.CommandText = string.Format("INSERT INTO [{0}] VALUES(?, ?, ?, ?)", info.DataUri.Replace("]", "]]"));
                            // Writes one marker row with value 0 for every variable of the
                            // archive, offset from the given record's timestamp. Nothing is
                            // written if that record already carries the marker flag.
                            Action<Record, VariableFlags, double> insertAuxillaryRecord = (record, flagsToLookFor, insertOffsetInMilliseconds) => {
                                if (record.Flags == flagsToLookFor) {
                                    return;
                                }
                                foreach (var varId in info.SqlArchive.Variables.Select(v => v.Value)) {
                                    insertRecordCommand.Parameters["id"].Value = varId;
                                    insertRecordCommand.Parameters["timestamp"].Value = record.TimeStamp.AddMilliseconds(insertOffsetInMilliseconds);
                                    insertRecordCommand.Parameters["value"].Value = 0;
                                    insertRecordCommand.Parameters["flags"].Value = (byte)flagsToLookFor;
                                    insertRecordCommand.ExecuteNonQuery();
                                }
                            };
                            // A start marker 10 ms before the first record. An end marker 10 ms
                            // after the last record is added only when a later file for the same
                            // table exists.
                            insertAuxillaryRecord(GetFirstRecord(info), auxNullFromFlags, -10);
                            if (nextArchiveInfo != null) {
                                insertAuxillaryRecord(GetLastRecord(info), auxNullToFlags, +10);
                            }

                            // Deletes every start or end marker in [from, to], but only if that
                            // range holds at least one start marker and at least one end marker.
                            // This removes the pair left between two adjacent files.
                            deleteNeighboringAuxNullPointsCommand.CommandText = string.Format(@"DELETE FROM [{0}]
WHERE (SELECT COUNT(*) FROM [{0}] WHERE TIMESTAMP BETWEEN ? AND ? AND FLAGS = {1}) > 0
AND (SELECT COUNT(*) FROM [{0}] WHERE TIMESTAMP BETWEEN ? AND ? AND FLAGS = {2}) > 0
AND TIMESTAMP BETWEEN ? AND ? AND FLAGS IN ({1}, {2})", info.DataUri.Replace("]", "]]"), (int)auxNullFromFlags, (int)auxNullToFlags);
                            Action<DateTime, DateTime> removeInvalidNeighboringPoints = (from, to) => {
                                // The range is widened by one second on each side so markers
                                // placed 10 ms outside the boundary records are included.
                                deleteNeighboringAuxNullPointsCommand.Parameters["from1"].Value = 
                                    deleteNeighboringAuxNullPointsCommand.Parameters["from2"].Value = 
                                        deleteNeighboringAuxNullPointsCommand.Parameters["from3"].Value = from.AddSeconds(-1);
                                deleteNeighboringAuxNullPointsCommand.Parameters["to1"].Value = 
                                    deleteNeighboringAuxNullPointsCommand.Parameters["to2"].Value = 
                                        deleteNeighboringAuxNullPointsCommand.Parameters["to3"].Value = to.AddSeconds(+1);
                                deleteNeighboringAuxNullPointsCommand.ExecuteNonQuery();
                            };
                            // Gap before this file: from the previous file's last record to this
                            // file's first.
                            if (prevArchiveInfo != null) {
                                removeInvalidNeighboringPoints(GetLastRecord(prevArchiveInfo).TimeStamp, GetFirstRecord(info).TimeStamp);
                            }
                            // Gap after this file: from this file's last record to the next file's
                            // first.
                            if (nextArchiveInfo != null) {
                                removeInvalidNeighboringPoints(GetLastRecord(info).TimeStamp, GetFirstRecord(nextArchiveInfo).TimeStamp);
                            }
                        }
                    }
                    transaction.Commit();
                }
            }
        }

        private Record GetFirstRecord(ArchiveListBoxItem info)
        {
            return GetRecord(info, 0);
        }

        private Record GetLastRecord(ArchiveListBoxItem info)
        {
            // Index of the last whole 19-byte record: a 190-byte file gives 190/19 - 1 = 9, read
            // at offset 171. Trailing bytes short of a full record are ignored.
            return GetRecord(info, (new FileInfo(info.FileUri).Length / 19L) - 1L);
        }

        /// <summary>
        /// Opens the file on each call and reads record index as 2-byte id, 4-byte day count,
        /// 4-byte time of day, 8-byte double and 1-byte flags, 19 bytes in total.
        /// </summary>
        private Record GetRecord(ArchiveListBoxItem info, long index)
        {
            using (var reader = new BinaryReader(new FileStream(info.FileUri, FileMode.Open, FileAccess.Read, FileShare.Read))) {
                // A file without one whole record has no first or last timestamp, so the import
                // aborts and the transaction is not committed.
                if (reader.BaseStream.Length < 19L) {
                    throw new Exception("The following swap file is empty: " + info.FileUri);
                }
                var offset = index * 19L;
                reader.BaseStream.Position = offset;
                var varId = reader.ReadInt16();
                var days = reader.ReadInt32();
                var ms0_3 = reader.ReadInt32();
                // The time field counts 0.3 ms steps, so 3 steps become 3 / 0.3 = 10 ms after the
                // day start, rounded to whole milliseconds.
                var timeStamp = SqlArchive.SqlBaseDate.AddDays(days).AddMilliseconds(Math.Round(ms0_3 / 0.3));
                var value = reader.ReadDouble();
                var flags = (VariableFlags)reader.ReadByte();
                return new Record(varId, timeStamp, value, flags);
            }
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        private void addFolderButton_Click(object sender, EventArgs e)
        {
            // Only a confirmed folder choice is kept and triggers a full rescan.
            if (addFolderDialog.ShowDialog() != DialogResult.OK) {
                return;
            }
            additionalFolderList.Add(addFolderDialog.SelectedPath);
            ReloadList();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Layout comes from the form's resources. MultiExtended lets several files be selected for
        /// one import.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ImportForm));
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.listBox1 = new System.Windows.Forms.ListBox();
            this.panel1 = new System.Windows.Forms.Panel();
            this.addFolderButton = new System.Windows.Forms.Button();
            this.cancelButton = new System.Windows.Forms.Button();
            this.okButton = new System.Windows.Forms.Button();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            resources.ApplyResources(this.splitContainer1, "splitContainer1");
            this.splitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel2;
            this.splitContainer1.Name = "splitContainer1";
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.listBox1);
            // 
            // splitContainer1.Panel2
            // 
            this.splitContainer1.Panel2.Controls.Add(this.panel1);
            // 
            // listBox1
            // 
            resources.ApplyResources(this.listBox1, "listBox1");
            this.listBox1.FormattingEnabled = true;
            this.listBox1.Name = "listBox1";
            this.listBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended;
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.addFolderButton);
            this.panel1.Controls.Add(this.cancelButton);
            this.panel1.Controls.Add(this.okButton);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // addFolderButton
            // 
            resources.ApplyResources(this.addFolderButton, "addFolderButton");
            this.addFolderButton.Name = "addFolderButton";
            this.addFolderButton.UseVisualStyleBackColor = true;
            this.addFolderButton.Click += new System.EventHandler(this.addFolderButton_Click);
            // 
            // cancelButton
            // 
            resources.ApplyResources(this.cancelButton, "cancelButton");
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new System.EventHandler(this.cancelButton_Click);
            // 
            // okButton
            // 
            resources.ApplyResources(this.okButton, "okButton");
            this.okButton.Name = "okButton";
            this.okButton.UseVisualStyleBackColor = true;
            this.okButton.Click += new System.EventHandler(this.okButton_Click);
            // 
            // ImportForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Name = "ImportForm";
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }
    }
}
