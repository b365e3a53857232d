/*
 * Builds a checkable tree with one top-level node per archive and one child per variable, each
 * child named by its variable GUID so it can be found with Nodes.Find. Archives come from
 * mrsConfig.xml in the parent folder of the given path: non-.gdf entries are read from the
 * database over OLE DB, and .gdf entries from the file header. Further archive files picked in
 * DataSourcesForm are added and removed by ReloadAdditionalArchiveUris. Check states are kept
 * consistent across archives that share a variable GUID. The tree is rebuilt, with earlier checks
 * restored by GUID, when the form is shown, when Refresh is clicked, and when the external tool
 * started by admins exits.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using Velvibex.GaldaTia.Mds.Common;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mds
{
    public class VarSelectionForm : Form
    {
        internal ListBox.ObjectCollection Archives
        {
            get
            {
                return dsForm.listBox.Items;
            }
        }


        internal DataSourcesForm dsForm;

        string mrsPath;
        string mrsConfigUri;

        /// <summary>
        /// Set while AfterCheck changes other nodes in code, so the AfterCheck events those changes
        /// raise return at once instead of cascading again.
        /// </summary>
        volatile bool treeViewEventRaised = false;

        const string VELVIBEX_IDENTIFIER = "GDF";

        /// <summary>
        /// URIs from DataSourcesForm that are already loaded into the tree;
        /// ReloadAdditionalArchiveUris compares this snapshot with the list box to decide what to
        /// add and what to remove.
        /// </summary>
        string[] additionalArchiveUris = new string[0];

        /// <summary>
        /// The running external tool, or null when none is running; it is cleared when the tool
        /// exits or when the form closes.
        /// </summary>
        Process mrsDProcess;

        private IContainer components = null;
        private Button okButton;
        private Button cancelButton;
        private Button archivesButton;
        internal TreeView treeView;
        private Button refreshButton;
        private Button mrsDButton;
        private TableLayoutPanel tableLayoutPanel1;

        public VarSelectionForm(string mdsPath)
        {
            InitializeComponent();

            // LastIndexOfAny searches backward from Length-2, so one trailing separator is
            // skipped. For example, "C:\a\b\" (length 7) searches from index 5, finds '\' at 4 and
            // keeps "C:\a\". "C:\a\b.mds" also gives "C:\a\". A path with no separator gives an
            // empty string.
            mrsPath = mdsPath.Substring(0, mdsPath.LastIndexOfAny(new[] { '\\', '/' }, mdsPath.Length - 2) + 1);

            mrsConfigUri = Path.Combine(mrsPath, "mrsConfig.xml");

            dsForm = new DataSourcesForm();

            treeView.AfterCheck += treeView_AfterCheck;
            treeView.MouseDoubleClick += treeView_MouseDoubleClick;

            this.Shown += VarSelectionForm_Shown;

            GetArchivesFromMrsConfig(mrsConfigUri);
        }

        void VarSelectionForm_Shown(object sender, EventArgs e)
        {
            // Nodes are recreated below, so checked variable GUIDs are saved first; only level-1
            // (variable) nodes are collected.
            LinkedList<string> checkedGuids = new LinkedList<string>();

            foreach (TreeNode cb in treeView.Nodes)
            {
                foreach (TreeNode n in cb.Nodes)
                {
                    if (n.Checked)
                    {
                        checkedGuids.AddLast(n.Name);
                    }
                }
            }
            treeView.Nodes.Clear();

            // Configured archives are loaded before the additional ones, so the additional ones
            // appear after them in the tree.
            GetArchivesFromMrsConfig(mrsConfigUri);

            foreach (var uri in additionalArchiveUris)
            {
                GetVariablesFromHeader(uri);
            }

            treeView.ExpandAll();

            foreach (TreeNode cb in treeView.Nodes)
            {
                foreach (TreeNode n in cb.Nodes)// we look in all...
                {
                    // Setting Checked raises AfterCheck, so each restored check also spreads to
                    // the same GUID in other archives and can check a parent whose children are
                    // now all checked.
                    if (checkedGuids.Contains(n.Name))// ...for nodes that were checked before
                    {
                        n.Checked = true;// check them
                    }
                }
            }
            treeView.CollapseAll();
        }

        void treeView_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            // Returns early when the event reports fewer than two clicks.
            if (e.Clicks < 2)
            {
                return;
            }

            TreeNode n = treeView.GetNodeAt(e.X, e.Y);

            if (n != null)
            {
                // Toggling raises AfterCheck, so a double-click follows the same cascade rules as
                // clicking the checkbox.
                n.Checked = !n.Checked;
            }
        }

        void treeView_AfterCheck(object sender, TreeViewEventArgs e)
        {
            if (treeViewEventRaised)
            {
                return;
            }
            // archive selected
            if (e.Node.Level == 0)
            {
                // Each child change raises AfterCheck at level 1, so every child also spreads to
                // its GUID in other archives. Its own parent already matches, so
                // CheckParentIfAllChildrenChecked leaves it as it is.
                foreach (TreeNode child in e.Node.Nodes)
                {
                    child.Checked = e.Node.Checked;
                }
            }
            // variable selected
            else if (e.Node.Level == 1)
            {
                // With the flag set, a parent that CheckParentIfAllChildrenChecked unchecks does
                // not uncheck its other children. The same-GUID nodes changed below also don't
                // cascade, which is why their parents are updated explicitly.
                treeViewEventRaised = true;

                try
                {
                    CheckParentIfAllChildrenChecked(e.Node);

                    foreach (TreeNode parent in treeView.Nodes)
                    {
                        if (parent != e.Node.Parent)
                        {
                            foreach (TreeNode child in parent.Nodes)
                            {
                                if (child.Name == e.Node.Name)
                                {
                                    child.Checked = e.Node.Checked;
                                    CheckParentIfAllChildrenChecked(child);
                                }
                            }
                        }
                    }
                }
                finally { treeViewEventRaised = false; }
            }
        }

        /// <summary>
        /// An unchecked child clears a checked parent. A checked child sets the parent only when
        /// every sibling is checked; for example, with three children and two checked, checking the
        /// third checks the parent. Otherwise the parent is left alone.
        /// </summary>
        void CheckParentIfAllChildrenChecked(TreeNode childNode)
        {
            if (childNode == null)
                throw new ArgumentNullException("childNode");
            if (childNode.Parent == null)
                throw new ArgumentException("Parameter childNode has no Parent.");

            if (childNode.Checked == false && childNode.Parent.Checked == true)
            {
                childNode.Parent.Checked = false;
                return;
            }

            if (childNode.Checked == true && childNode.Parent.Checked == false)
            {
                bool allChecked = true;

                foreach (TreeNode node in childNode.Parent.Nodes)
                {
                    if (node.Checked == false)
                    {
                        allChecked = false;
                        break;
                    }
                }

                if (allChecked)
                    childNode.Parent.Checked = true;
            }
        }

        /// <summary>
        /// A missing config file adds nothing. For each ArchiveConfig row, a DataUri ending in
        /// ".gdf" (case-sensitive match) is read from the file header, resolved against mrsPath.
        /// Any other DataUri is loaded from the database by the row's Guid.
        /// </summary>
        void GetArchivesFromMrsConfig(string configUri)
        {
            var config = GaldaTiaInterface.CreateMrsConfigDataSet();

            if (!File.Exists(configUri))
            {
                return;
            }

            config.ReadXml(configUri);

            foreach (DataRow archiveConfig in config.Tables["ArchiveConfig"].Rows)
            {
                string uri = (string)archiveConfig["DataUri"];

                if (!uri.EndsWith(".gdf"))
                {
                    GetVariablesFromDb(new Guid((string)archiveConfig["Guid"]));
                }
                else
                {
                    GetVariablesFromHeader(Path.Combine(mrsPath, uri));
                }
            }
        }

        void archivesButton_Click(object sender, EventArgs e)
        {
            // Only an OK result reloads the additional archives; Cancel leaves the tree unchanged.
            if (dsForm.ShowDialog() != DialogResult.OK)
            {
                return;
            }

            ReloadAdditionalArchiveUris();
        }

        internal VariableInfo GetVariable(Guid guid)
        {
            // Searches all levels by node Name, which is the GUID string of a variable node. The
            // same GUID can sit under several archives, and the first match is returned.
            TreeNode[] nodes = treeView.Nodes.Find(guid.ToString(), true);

            if (nodes.Length > 0)
            {
                return nodes[0].Tag as VariableInfo;
            }

            return null;
        }

        /// <summary>
        /// Checks every node with this GUID, so each one raises AfterCheck; throws when the GUID
        /// matches no node.
        /// </summary>
        internal void CheckVariable(Guid guid)
        {
            TreeNode[] nodes = treeView.Nodes.Find(guid.ToString(), true);

            if (nodes.Length > 0)
            {
                foreach (var n in nodes)
                {
                    n.Checked = true;
                }
                return;
            }

            throw new ArgumentException("The provided GUID is not present in the current variables list.", "guid");
        }

        /// <summary>
        /// Works in three passes: load list entries not yet in the snapshot, remove tree nodes of
        /// snapshot URIs no longer listed, then replace the snapshot with the current list.
        /// </summary>
        internal void ReloadAdditionalArchiveUris()
        {
            for (int i = 0; i < dsForm.listBox.Items.Count; i++)
            {
                if (!additionalArchiveUris.Contains(((ArchiveOptions)dsForm.listBox.Items[i]).Uri))
                {
                    GetVariablesFromHeader(((ArchiveOptions)dsForm.listBox.Items[i]).Uri);
                }
            }

            for (int i = 0; i < additionalArchiveUris.Length; i++)
            {
                if (!ArrayContains(dsForm.listBox.Items, additionalArchiveUris[i]))
                {
                    for (int j = 0; j < treeView.Nodes.Count; j++)
                    {
                        // Only the first top-level node whose ArchiveInfo.Uri matches is removed
                        // for each dropped URI.
                        if (((ArchiveInfo)treeView.Nodes[j].Tag).Uri == additionalArchiveUris[i])
                        {
                            treeView.Nodes.RemoveAt(j);
                            break;
                        }
                    }
                }
            }

            additionalArchiveUris = new string[dsForm.listBox.Items.Count];

            for (int i = 0; i < additionalArchiveUris.Length; i++)
            {
                additionalArchiveUris[i] = ((ArchiveOptions)dsForm.listBox.Items[i]).Uri;
            }
        }

        /// <summary>
        /// Matches by the Uri of each ArchiveOptions entry, not by object identity.
        /// </summary>
        static bool ArrayContains(ListBox.ObjectCollection collection, string element)
        {
            foreach (ArchiveOptions option in collection)
            {
                if (option.Uri == element)
                {
                    return true;
                }
            }
            return false;
        }

        void GetVariablesFromDb(Guid archiveGuid)
        {
            // Without a connection string, a message is shown and no archive node is added.
            if (GaldaTiaInterface.DbConnectionString == null)
            {
                MessageBox.Show(Resource.MBoxUdlNotFound);

                return;
            }

            using (OleDbConnection connection = new OleDbConnection(GaldaTiaInterface.DbConnectionString))
            {
                OleDbCommand command = new OleDbCommand("SELECT * FROM MS_ARCHIVE_CONFIG WHERE GUID = ?", connection);
                // OLE DB binds positional "?" placeholders in order. The same parameter is reused
                // for the channel query below, so the archive GUID binds to ARCHIVE_GUID.
                command.Parameters.AddWithValue("GUID", archiveGuid);

                try
                {
                    connection.Open();
                }
                catch (OleDbException)
                {
                    MessageBox.Show(Resource.MBoxNoDbConnection);

                    return;
                }

                ArchiveInfo archive;

                using (OleDbDataReader reader = command.ExecuteReader(CommandBehavior.SingleRow))
                {
                    // No matching archive row means no node is added.
                    if (!reader.Read())
                    {
                        return;
                    }

                    archive = new ArchiveInfo(reader);
                }

                TreeNode node = new TreeNode(archive.Name) { Tag = archive };

                treeView.Nodes.Add(node);

                command.CommandText = "SELECT * FROM MS_CHANNEL_CONFIG WHERE ARCHIVE_GUID = ? ORDER BY NAME";

                // Each record becomes a child named by its GUID; the rows are already sorted by
                // NAME in the query.
                using (OleDbDataReader reader = command.ExecuteReader())
                {
                    foreach (DbDataRecord record in reader)
                    {
                        VariableInfo variable = new VariableInfo(record);

                        node.Nodes.Add(new TreeNode(variable.Name) { Tag = variable, Name = variable.Guid.ToString() });
                    }
                }

                node.Expand();
            }
        }

        /// <summary>
        /// The file starts with one text line of whitespace-separated fields (identifier, then
        /// three integers), ended by CR or LF. It is followed by configXmlLength bytes of dataset
        /// XML. Reaching end of file before the line break, or finding the wrong identifier, throws
        /// ArgumentException.
        /// </summary>
        void GetVariablesFromHeader(string archiveUri)
        {
            FileStream fileReader = new FileStream(archiveUri, FileMode.Open, FileAccess.Read, FileShare.ReadWrite | FileShare.Delete);
            DataSet dataSet = GaldaTiaInterface.CreateMrsConfigDataSet();

            int length;

            int readByte;
            do
            {
                readByte = fileReader.ReadByte();

                if (readByte == -1)
                {
                    throw new ArgumentException("The URI provided points to a file that hasn't got a valid header", "uri");
                }
            }
            while (readByte != 0x0d && readByte != 0x0a);

            // Position is just past the terminator, so subtracting 1 drops it. For example, in
            // "GDF 10 200 1\r\n" the CR is at index 12, Position is 13 and length is 12.
            length = (int)fileReader.Position - 1;

            byte[] buff = new byte[length];

            fileReader.Seek(0, SeekOrigin.Begin);
            fileReader.Read(buff, 0, length);

            string[] header = Encoding.UTF8.GetString(buff).TrimEnd().Split();

            if (header[0] != VELVIBEX_IDENTIFIER)
            {
                throw new ArgumentException("The URI provided points to a file that hasn't got a valid header", "uri");
            }

            int headerLength = Convert.ToInt32(header[1]);
            int configXmlLength = Convert.ToInt32(header[2]);
            int fileStructure = Convert.ToInt32(header[3]);

            buff = new byte[configXmlLength];

            // After reading the header, the position is on the terminator, so skipping one byte
            // passes CR or LF. If the next byte is LF (a CRLF ending) it is consumed; otherwise
            // the stream steps back so the XML starts at that byte.
            fileReader.Seek(1, SeekOrigin.Current);

            if ((ushort)fileReader.ReadByte() != 0x0a)
            {
                fileReader.Seek(-1, SeekOrigin.Current);
            }
            fileReader.Read(buff, 0, configXmlLength);

            fileReader.Close();

            dataSet.ReadXml(new MemoryStream(buff));

            // Only the first ArchiveConfig row is used, and the node keeps the file path as its
            // Uri rather than the XML DataUri.
            ArchiveInfo archive = new ArchiveInfo(dataSet.Tables["ArchiveConfig"].Rows[0], archiveUri);

            TreeNode node = new TreeNode(archive.Name) { Tag = archive };

            treeView.Nodes.Add(node);

            // Variables are added in order of their Name column.
            foreach (var record in dataSet.Tables["MrsVariableConfig"].Select().OrderBy(row => row["Name"]))
            {
                VariableInfo variable = new VariableInfo(record);

                node.Nodes.Add(new TreeNode(variable.Name) { Tag = variable, Name = variable.Guid.ToString() });
            }
            node.Expand();
        }

        void okButton_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
        }

        void cancelButton_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        private void refreshButton_Click(object sender, EventArgs e)
        {
            VarSelectionForm_Shown(this, EventArgs.Empty);
        }

        internal void ApplyRights(Rights rights)
        {
            // Only a set Admin flag enables the tool button.
            if ((rights & Rights.Admin) == Rights.Admin)
            {
                mrsDButton.Enabled = true;
            }
            else
            {
                mrsDButton.Enabled = false;
            }
        }

        private void mrsDButton_Click(object sender, EventArgs e)
        {
            // Only one tool instance is tracked; a second click calls BringToFront on it instead
            // of starting another.
            if (null != mrsDProcess)
            {
                mrsDProcess.BringToFront();
                return;
            }

            // Without the trailing separator, which would escape the closing quote.
            string arguments = string.Format("/N=\"{0}\" /T=\"Measurements\" /E /P=\"{1}\"", GaldaTiaInterface.CurrentInstance.ModuleName, mrsPath.TrimEnd('\\', '/'));

            // The tool is looked up next to the entry executable.
            string mrsDLocation = Path.Combine(Path.GetDirectoryName(Assembly.GetEntryAssembly().Location), "gp10mrsd.exe");

            mrsDProcess = Process.Start(mrsDLocation, arguments);
            

            // Exited is only raised when EnableRaisingEvents is true.
            mrsDProcess.EnableRaisingEvents = true;
            mrsDProcess.Exited += new EventHandler(mrsDProcess_Exited);
        }

        void mrsDProcess_Exited(object sender, EventArgs e)
        {
            mrsDProcess.Exited -= mrsDProcess_Exited;

            mrsDProcess = null;

            // Exited arrives off the UI thread, so Invoke runs the tree rebuild on the form's
            // thread, reloading the config with checks kept.
            this.Invoke(new MethodInvoker(() => { VarSelectionForm_Shown(this, EventArgs.Empty); }));
        }

        protected override void OnClosing(CancelEventArgs e)
        {
            if (null != mrsDProcess)
            {
                // Detaching means a later exit no longer calls Invoke on this form; the tool
                // itself is left running.
                mrsDProcess.EnableRaisingEvents = false;
                mrsDProcess.Exited -= mrsDProcess_Exited;

                mrsDProcess = null;
            }
            base.OnClosing(e);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(VarSelectionForm));
            this.okButton = new Button();
            this.cancelButton = new Button();
            this.treeView = new TreeView();
            this.archivesButton = new Button();
            this.refreshButton = new Button();
            this.mrsDButton = new Button();
            this.tableLayoutPanel1 = new TableLayoutPanel();
            this.tableLayoutPanel1.SuspendLayout();
            this.SuspendLayout();

            resources.ApplyResources(this.okButton, "okButton");
            this.okButton.Name = "okButton";
            this.okButton.UseVisualStyleBackColor = true;
            this.okButton.Click += new EventHandler(this.okButton_Click);

            resources.ApplyResources(this.cancelButton, "cancelButton");
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new EventHandler(this.cancelButton_Click);

            this.treeView.CheckBoxes = true;
            resources.ApplyResources(this.treeView, "treeView");
            this.treeView.Name = "treeView";
            this.tableLayoutPanel1.SetRowSpan(this.treeView, 6);

            resources.ApplyResources(this.archivesButton, "archivesButton");
            this.archivesButton.Name = "archivesButton";
            this.archivesButton.UseVisualStyleBackColor = true;
            this.archivesButton.Click += new EventHandler(this.archivesButton_Click);

            resources.ApplyResources(this.refreshButton, "refreshButton");
            this.refreshButton.Name = "refreshButton";
            this.refreshButton.UseVisualStyleBackColor = true;
            this.refreshButton.Click += new EventHandler(this.refreshButton_Click);

            resources.ApplyResources(this.mrsDButton, "mrsDButton");
            this.mrsDButton.Name = "mrsDButton";
            this.mrsDButton.UseVisualStyleBackColor = true;
            this.mrsDButton.Click += new EventHandler(this.mrsDButton_Click);

            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.okButton, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.treeView, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.archivesButton, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.refreshButton, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.mrsDButton, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.cancelButton, 1, 5);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";

            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "VarSelectionForm";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }

    /// <summary>
    /// Describes one archive and is stored as the Tag of each top-level node. The DataRow
    /// constructor takes the URI from its caller, while the reader constructor reads DATA_URI.
    /// StorageMode is parsed by name with Enum.Parse, which throws ArgumentException on an unknown
    /// name.
    /// </summary>
    class ArchiveInfo
    {
        internal Guid Guid
        {
            get;
            private set;
        }

        internal string Name
        {
            get;
            private set;
        }

        internal string Uri
        {
            get;
            private set;
        }

        internal StorageMode StorageMode
        {
            get;
            private set;
        }

        internal ArchiveInfo(DataRow config, string uri)
            : this(new Guid((string)config["Guid"]), uri, (StorageMode)Enum.Parse(typeof(StorageMode), (string)config["StorageMode"]), (string)config["Name"])
        {

        }

        internal ArchiveInfo(DbDataReader reader)
            : this((Guid)reader["GUID"], (string)reader["DATA_URI"], (StorageMode)Enum.Parse(typeof(StorageMode), (string)reader["STORAGE_MODE"]), (string)reader["NAME"])
        {

        }

        internal ArchiveInfo(Guid guid, string uri, StorageMode storageMode, string name)
        {
            Name = name;
            Guid = guid;
            Uri = uri;
            StorageMode = storageMode;
        }

        /// <summary>
        /// TreeNode text is set from Name directly, so ToString matters wherever the object itself
        /// is displayed.
        /// </summary>
        public override string ToString()
        {
            return Name;
        }
    }
}
