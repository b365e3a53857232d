/*
 * Shows a checkable tree of archives and their variables, so the user can pick variables. Archives
 * listed in mrsConfig.xml, in the folder derived from the given path, are read in one of two ways:
 * entries whose DataUri ends in ".gdf" are read from that file's header, and the rest are read
 * through OLE DB by GUID. Extra archives come from the list box of the DataSourcesForm, and
 * additionalArchiveUris tracks which of them are in the tree. AfterCheck keeps archive and
 * variable boxes consistent and mirrors a variable's check to every node with the same GUID. The
 * Shown handler rebuilds the tree while keeping checked variables, and it is reused by Refresh and
 * when a launched editor process exits.
 */
namespace Velvibex.GaldaTia.Mds
{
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

    public class VarSelectionForm : Form
    {
        /// <summary>
        /// First whitespace-separated token a file header must start with, or
        /// GetVariablesFromHeader rejects the file.
        /// </summary>
        private const string VELVIBEX_IDENTIFIER = "GDF";

        internal DataSourcesForm dsForm;

        /// <summary>
        /// mrsPath is the folder part of the constructor's path, with its trailing separator, and
        /// mrsConfigUri is mrsConfig.xml inside it.
        /// </summary>
        string mrsPath, mrsConfigUri;

        /// <summary>
        /// URIs of the dialog-added archives whose nodes are in the tree. The array is replaced as
        /// a whole by ReloadAdditionalArchiveUris and re-read on every reload.
        /// </summary>
        string[] additionalArchiveUris = new string[0];

        /// <summary>
        /// Set while a variable's check is propagated, so the AfterCheck events raised by that
        /// propagation return at once instead of cascading.
        /// </summary>
        volatile bool treeViewEventRaised;

        /// <summary>
        /// Editor started by mrsDButton. It is non-null only while that process is watched, and
        /// cleared on exit or when the form closes.
        /// </summary>
        Process mrsDProcess;

        private IContainer components;
        private Button okButton;
        private Button cancelButton;
        private Button archivesButton;
        internal TreeView treeView;
        private Button refreshButton;
        private Button mrsDButton;
        private TableLayoutPanel tableLayoutPanel1;

        /// <summary>
        /// Items of the data-sources list box, read elsewhere in this form as ArchiveOptions.
        /// </summary>
        internal ListBox.ObjectCollection Archives
        {
            get { return this.dsForm.listBox.Items; }
        }

        public VarSelectionForm(string mdsPath)
        {
            this.InitializeComponent();

            // The search starts at the second-to-last character, so a trailing separator is
            // ignored. "C:\a\b\f.mds" gives "C:\a\b\", "C:\a\b\" gives "C:\a\", and a path without
            // a separator gives "".
            this.mrsPath = mdsPath.Substring(0,
                mdsPath.LastIndexOf(Path.DirectorySeparatorChar, mdsPath.Length - 2) + 1);
            this.mrsConfigUri = Path.Combine(this.mrsPath, "mrsConfig.xml");

            // Created before the first load, so dsForm's list is still empty and only configured
            // archives are loaded here.
            this.dsForm = new DataSourcesForm();

            this.treeView.AfterCheck += this.treeView_AfterCheck;
            this.treeView.MouseDoubleClick += this.treeView_MouseDoubleClick;

            this.Shown += VarSelectionForm_Shown;

            // Loads the tree once at construction; Shown clears it and loads it again.
            this.GetArchivesFromMrsConfig(this.mrsConfigUri);
        }

        void VarSelectionForm_Shown(object sender, EventArgs e)
        {
            // Node Names of variables are GUID strings, so checks are remembered by variable GUID,
            // not by tree position.
            LinkedList<string> checkedVariables = new LinkedList<string>();

            // Retain which channels are selected
            foreach (TreeNode archive in this.treeView.Nodes)
                foreach (TreeNode variable in archive.Nodes)
                    if (variable.Checked)
                        checkedVariables.AddLast(variable.Name);

            // Reload variables
            this.treeView.Nodes.Clear();

            this.GetArchivesFromMrsConfig(this.mrsConfigUri);

            foreach (string archiveUri in this.additionalArchiveUris)
                this.GetVariablesFromHeader(archiveUri);

            // Retain file selection
            this.treeView.ExpandAll();

            // Setting Checked raises AfterCheck, so each restored check also reaches same-GUID
            // nodes in other archives and checks archives whose variables are all checked.
            foreach (TreeNode archive in this.treeView.Nodes)
                foreach (TreeNode variable in archive.Nodes)
                    if (checkedVariables.Contains(variable.Name))
                        variable.Checked = true;

            this.treeView.CollapseAll();
        }

        void treeView_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            // Toggling Checked raises AfterCheck, so a double click goes through the same
            // propagation as clicking the box.
            if (e.Clicks < 2)
                return;

            TreeNode node = this.treeView.GetNodeAt(e.X, e.Y);

            if (node == null)
                return;

            node.Checked = !node.Checked;
        }

        void treeView_AfterCheck(object sender, TreeViewEventArgs e)
        {
            if (this.treeViewEventRaised)
                return;

            // The guard is not set here, so each child's own AfterCheck runs and carries its new
            // state to same-GUID variables in other archives.
            if (e.Node.Level == 0) // archive
            {
                foreach (TreeNode node in e.Node.Nodes)
                    node.Checked = e.Node.Checked;
            }
            else if (e.Node.Level == 1) // variable
            {
                // Without the guard, unchecking one variable would uncheck its archive, and that
                // archive's handler would then uncheck all its other variables.
                this.treeViewEventRaised = true;

                try
                {
                    this.CheckParentIfAllChildrenChecked(e.Node);

                    // Select items of parent archives' siblings with the same name
                    foreach (TreeNode archive in this.treeView.Nodes)
                        // Avoid the parent archive
                        if (archive != e.Node.Parent)
                            foreach (TreeNode variable in archive.Nodes)
                            {
                                // Variable node Names are GUID strings set by both loaders, so
                                // this matches the same variable listed under another archive.
                                if (variable.Name == e.Node.Name)
                                {
                                    variable.Checked = e.Node.Checked;

                                    // Fully check the siblings' parent archive
                                    this.CheckParentIfAllChildrenChecked(variable);
                                }
                            }
                }
                finally
                {
                    // Cleared in finally so an exception during propagation doesn't leave the tree
                    // ignoring every later check.
                    this.treeViewEventRaised = false;
                }
            }
        }

        /// <summary>
        /// Unchecking a child unchecks a checked parent. Checking a child checks the parent only
        /// when every sibling is checked: with three variables of which two are checked, checking
        /// the third checks the archive. Throws on a null or root node.
        /// </summary>
        private void CheckParentIfAllChildrenChecked(TreeNode childNode)
        {
            if (childNode == null)
                throw new ArgumentNullException("childNode");

            if (childNode.Parent == null)
                throw new ArgumentException("Parameter childNode has no Parent.");

            if (!childNode.Checked && childNode.Parent.Checked) // Noncheck the parent without any checks
            {
                childNode.Parent.Checked = false;
            }
            else if (childNode.Checked && !childNode.Parent.Checked) // Check the parent if all children are checked
            {
                bool allChecked = true;

                foreach (TreeNode sibling in childNode.Parent.Nodes)
                    if (!sibling.Checked)
                    {
                        allChecked = false;

                        break;
                    }

                if (allChecked)
                    childNode.Parent.Checked = true;
            }
        }

        /// <summary>
        /// A missing config file returns quietly and adds nothing. The DataSet gets its schema from
        /// CreateMrsConfigDataSet before ReadXml fills it.
        /// </summary>
        void GetArchivesFromMrsConfig(string configUri)
        {
            DataSet mrsCfgDataSet = GaldaTiaInterface.CreateMrsConfigDataSet();

            if (!File.Exists(configUri))
                return;

            mrsCfgDataSet.ReadXml(configUri);

            string uri;
            
            foreach (DataRow drow in mrsCfgDataSet.Tables["ArchiveConfig"].Rows)
            {
                uri = (string)drow["DataUri"];

                // The ".gdf" test is case-sensitive. A relative DataUri is resolved against
                // mrsPath, while an absolute one is kept as is by Path.Combine.
                if (!uri.EndsWith(".gdf"))
                    this.GetVariablesFromDb(new Guid((string)drow["Guid"]));
                else
                    this.GetVariablesFromHeader(Path.Combine(this.mrsPath, uri));
            }
        }

        private void archivesButton_Click(object sender, EventArgs e)
        {
            // Add, remove to or update the listbox with paths to archives
            if (this.dsForm.ShowDialog() != System.Windows.Forms.DialogResult.OK)
                return;

            // The tree is updated only when the dialog returns OK.
            this.ReloadAdditionalArchiveUris();
        }

        /// <summary>
        /// Searches all levels by node key. Only variable nodes carry a GUID Name, so the first
        /// match's Tag is a VariableInfo; returns null if nothing matches.
        /// </summary>
        internal VariableInfo GetVariable(Guid guid)
        {
            TreeNode[] nodes = this.treeView.Nodes.Find(guid.ToString(), true);

            if (nodes.Length > 0)
                return nodes[0].Tag as VariableInfo;

            return null;
        }

        /// <summary>
        /// Checks every node with that GUID, each raising AfterCheck propagation. Throws
        /// ArgumentException if the GUID is in no node.
        /// </summary>
        internal void CheckVariable(Guid guid)
        {
            TreeNode[] nodes = this.treeView.Nodes.Find(guid.ToString(), true);

            if (nodes.Length > 0)
            {
                foreach (TreeNode node in nodes)
                    node.Checked = true;
            }
            else
                throw new ArgumentException("The provided GUID is not present in the current variables list.", "guid");
        }

        /// <summary>
        /// Three passes. The first two compare against the old array, so it is overwritten last.
        /// Example: old {A,B}, list {B,C}: C is loaded, A's first matching root node is removed,
        /// and the array becomes {B,C}.
        /// </summary>
        internal void ReloadAdditionalArchiveUris()
        {
            // Load 'new' archives
            for (int j = 0; j < this.dsForm.listBox.Items.Count; j++)
                if (!this.additionalArchiveUris.Contains(((ArchiveOptions)this.dsForm.listBox.Items[j]).Uri))
                    this.GetVariablesFromHeader(((ArchiveOptions)this.dsForm.listBox.Items[j]).Uri);

            // Remove old archives
            for (int j = 0; j < this.additionalArchiveUris.Length; j++)
                if (!ArrayContains(this.dsForm.listBox.Items, this.additionalArchiveUris[j]))
                    for (int k = 0; k < this.treeView.Nodes.Count; k++)
                        if (((ArchiveInfo)this.treeView.Nodes[k].Tag).Uri == this.additionalArchiveUris[j])
                        {
                            // break removes only the first root node with that URI, then moves on
                            // to the next old URI.
                            this.treeView.Nodes.RemoveAt(k);

                            break;
                        }

            // Update current settings
            this.additionalArchiveUris = new string[this.dsForm.listBox.Items.Count];

            for (int j = 0; j < this.additionalArchiveUris.Length; j++)
                this.additionalArchiveUris[j] = ((ArchiveOptions)this.dsForm.listBox.Items[j]).Uri;
        }

        /// <summary>
        /// Linear search by exact, case-sensitive Uri equality.
        /// </summary>
        static bool ArrayContains(ListBox.ObjectCollection array, string element)
        {
            foreach (ArchiveOptions ao in array)
                if (ao.Uri == element)
                    return true;

            return false;
        }

        /// <summary>
        /// With no connection string, or when the connection can't open, a message box is shown and
        /// nothing is added.
        /// </summary>
        private void GetVariablesFromDb(Guid archiveGuid)
        {
            if (GaldaTiaInterface.DbConnectionString == null)
            {
                MessageBox.Show(Resource.MBoxUdlNotFound);

                return;
            }

            TreeNode archive;

            using (OleDbConnection conn = new OleDbConnection(GaldaTiaInterface.DbConnectionString))
            {
                OleDbCommand cmd = new OleDbCommand("SELECT * FROM MS_ARCHIVE_CONFIG " +
                    "WHERE GUID = ?", conn);
                // OLE DB binds parameters by position, so the name "?" is only a placeholder.
                cmd.Parameters.AddWithValue("?", archiveGuid.ToString());

                try
                {
                    conn.Open();
                }
                catch (OleDbException)
                {
                    MessageBox.Show(Resource.MBoxNoDbConnection);

                    return;
                }

                // read archive from DB and add it to current settings
                ArchiveInfo tableInfo;

                using (OleDbDataReader reader = cmd.ExecuteReader(CommandBehavior.SingleRow))
                {
                    // No archive row means no node is added; the using blocks still dispose the
                    // reader and the connection.
                    if (!reader.Read())
                        return;

                    tableInfo = new ArchiveInfo(reader);
                }

                archive = new TreeNode(tableInfo.Name)
                {
                    Tag = tableInfo,
                };

                this.treeView.Nodes.Add(archive);

                // read and add related channels
                cmd.CommandText = "SELECT * FROM MS_CHANNEL_CONFIG " +
                    "WHERE ARCHIVE_GUID = ? ORDER BY NAME";

                // The command keeps its single parameter, so the same archive GUID binds to
                // ARCHIVE_GUID in the new text.
                using (OleDbDataReader reader = cmd.ExecuteReader())
                    foreach (DbDataRecord record in reader)
                    {
                        VariableInfo varInfo = new VariableInfo(record);

                        archive.Nodes.Add(new TreeNode(varInfo.Name)
                        {
                            Tag = varInfo,
                            Name = varInfo.Guid.ToString(),
                        });
                    }
            }

            archive.Expand();
        }

        /// <summary>
        /// Expected layout: one text line "&lt;id&gt; &lt;int&gt; &lt;xmlLength&gt; &lt;int&gt;"
        /// ended by CR or LF, then xmlLength bytes of XML. Shared read allows files that others
        /// have open for writing or deleting.
        /// </summary>
        private void GetVariablesFromHeader(string archiveUri)
        {
            FileStream fileStream = new FileStream(archiveUri,
                FileMode.Open, FileAccess.Read, FileShare.ReadWrite | FileShare.Delete);

            DataSet headerDataSet = GaldaTiaInterface.CreateMrsConfigDataSet();

            // look for the end of the header
            int data;

            // Scans byte by byte for the first CR or LF; reaching end of file throws
            // ArgumentException.
            do
            {
                data = fileStream.ReadByte();

                if (data == -1)
                    throw new ArgumentException("The URI provided points to a file that hasn't got a valid header", "uri");
            }
            while ((ushort)data != (ushort)'\r' && (ushort)data != (ushort)'\n');

            // parse the header
            int headerEnd = (int)fileStream.Position - 1;

            // Position is one past the terminator, so headerEnd is the terminator's index. For
            // "GDF 1 250 9\r\n", '\r' is at 11 and the array holds bytes 0 to 10.
            byte[] headerRawData = new byte[headerEnd];

            fileStream.Seek(0, SeekOrigin.Begin);
            fileStream.Read(headerRawData, 0, headerEnd);

            // Split() with no arguments splits on whitespace. Fewer than four tokens throws
            // IndexOutOfRangeException.
            string[] idLengthMD5 = Encoding.UTF8.GetString(headerRawData).TrimEnd().Split();

            if (idLengthMD5[0] != VELVIBEX_IDENTIFIER)
                throw new ArgumentException("The URI provided points to a file that hasn't got a valid header", "uri");

            Convert.ToInt32(idLengthMD5[1]);
            // The third token is the XML length in bytes. The second and fourth must parse as
            // Int32, or FormatException is thrown.
            int xmlLength = Convert.ToInt32(idLengthMD5[2]);
            Convert.ToInt32(idLengthMD5[3]);

            // extract file format data from XML
            byte[] xmlRawData = new byte[xmlLength];

            // Skips the terminator; the next byte is consumed only if it is '\n'. With "\r\n" the
            // XML starts after the '\n', and with a lone '\n' or '\r' the stream steps back to the
            // first XML byte.
            fileStream.Seek(1, SeekOrigin.Current);

            if ((ushort)fileStream.ReadByte() != (ushort)'\n')
                fileStream.Seek(-1, SeekOrigin.Current);

            fileStream.Read(xmlRawData, 0, xmlLength);
            fileStream.Close();

            // The XML uses the same schema as mrsConfig.xml. Its first ArchiveConfig row describes
            // the archive, and Rows[0] throws if there is none.
            headerDataSet.ReadXml(new MemoryStream(xmlRawData));

            // add archive
            ArchiveInfo archiveInfo = new ArchiveInfo(headerDataSet.Tables["ArchiveConfig"].Rows[0], archiveUri);
            TreeNode archiveNode = new TreeNode(archiveInfo.Name) { Tag = archiveInfo };

            this.treeView.Nodes.Add(archiveNode);

            // add variables
            foreach (DataRow row in headerDataSet.Tables["MrsVariableConfig"].Select().OrderBy(r => r["Name"]))
            {
                // Rows are sorted by Name, as the database path sorts by NAME. The node's Name is
                // the GUID, which Find and AfterCheck rely on.
                VariableInfo variableInfo = new VariableInfo(row);

                archiveNode.Nodes.Add(new TreeNode(variableInfo.Name)
                {
                    Tag = variableInfo,
                    Name = variableInfo.Guid.ToString(),
                });
            }

            archiveNode.Expand();
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            // Setting DialogResult on a modal form closes it with that result.
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
        }

        private void refreshButton_Click(object sender, System.EventArgs e)
        {
            // Refresh rebuilds the tree the same way as when the form is shown, keeping checked
            // variables.
            this.VarSelectionForm_Shown(this, EventArgs.Empty);
        }

        internal void ApplyRights(Common.Rights rights)
        {
            // The editor button is enabled only when every bit of ModifyMrsFile is present in
            // rights.
            if ((rights & Common.Rights.ModifyMrsFile) == Common.Rights.ModifyMrsFile) // write permission
                this.mrsDButton.Enabled = true;
            else // only view permission
                this.mrsDButton.Enabled = false;
        }

        private void mrsDButton_Click(object sender, EventArgs e)
        {
            // Only one editor per form is started from here; while it runs, the button just brings
            // it forward.
            if (this.mrsDProcess != null) // execute only if MRSvD isn't running already
            {
                this.mrsDProcess.BringToFront();

                return;
            }

            // create arguments for MRSvEdit
            const string Title = "Measurements";

            // Passes the module name, a fixed title and the config folder as quoted arguments.
            string args = string.Format("/N=\"{0}\" /T=\"{1}\" /E /P=\"{2}\"",
                GaldaTiaInterface.CurrentInstance.ModuleName, Title, this.mrsPath);

            // The path is lowercased so Replace, which is case-sensitive, matches the executable
            // name whatever its case.
            string mrsDPath = Assembly.GetEntryAssembly().Location.ToLower().Replace("gp8mdsr.exe", "gp8mrsd.exe");

            this.mrsDProcess = Process.Start(mrsDPath, args);
            // Exited is raised only when EnableRaisingEvents is true.
            this.mrsDProcess.EnableRaisingEvents = true;
            this.mrsDProcess.Exited += this.mrsDProcess_Exited;
        }

        /// <summary>
        /// Exited arrives on a thread other than the UI thread, so the tree rebuild is marshalled
        /// through Invoke. The field is cleared first so the button can start a new editor.
        /// </summary>
        void mrsDProcess_Exited(object sender, EventArgs e)
        {
            this.mrsDProcess.Exited -= this.mrsDProcess_Exited;
            this.mrsDProcess = null;

            this.Invoke((MethodInvoker)delegate
            {
                this.VarSelectionForm_Shown(this, EventArgs.Empty);
            });
        }

        /// <summary>
        /// Stops watching the editor so its exit no longer calls Invoke on this form; the editor
        /// process itself keeps running.
        /// </summary>
        protected override void OnClosing(CancelEventArgs e)
        {
            if (this.mrsDProcess != null) // stop watching MRSvD if it's still running
            {
                this.mrsDProcess.EnableRaisingEvents = false;
                this.mrsDProcess.Exited -= this.mrsDProcess_Exited;
                this.mrsDProcess = null;
            }

            base.OnClosing(e);
        }

        /// <summary>
        /// Disposes the designer components before the base form's cleanup.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
                this.components.Dispose();

            base.Dispose(disposing);
        }

        /// <summary>
        /// The tree sits in column 0 spanning six rows; the other buttons sit in column 1, with OK
        /// in row 4 and Cancel in row 5. Texts and sizes come from the form's resources.
        /// </summary>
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
            // 
            // okButton
            // 
            resources.ApplyResources(this.okButton, "okButton");
            this.okButton.Name = "okButton";
            this.okButton.UseVisualStyleBackColor = true;
            this.okButton.Click += this.okButton_Click;
            // 
            // cancelButton
            // 
            resources.ApplyResources(this.cancelButton, "cancelButton");
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += this.cancelButton_Click;
            // 
            // treeView
            // 
            this.treeView.CheckBoxes = true;
            resources.ApplyResources(this.treeView, "treeView");
            this.treeView.Name = "treeView";
            this.tableLayoutPanel1.SetRowSpan(this.treeView, 6);
            // 
            // archivesButton
            // 
            resources.ApplyResources(this.archivesButton, "archivesButton");
            this.archivesButton.Name = "archivesButton";
            this.archivesButton.UseVisualStyleBackColor = true;
            this.archivesButton.Click += this.archivesButton_Click;
            // 
            // refreshButton
            // 
            resources.ApplyResources(this.refreshButton, "refreshButton");
            this.refreshButton.Name = "refreshButton";
            this.refreshButton.UseVisualStyleBackColor = true;
            this.refreshButton.Click += this.refreshButton_Click;
            // 
            // mrsDButton
            // 
            resources.ApplyResources(this.mrsDButton, "mrsDButton");
            this.mrsDButton.Name = "mrsDButton";
            this.mrsDButton.UseVisualStyleBackColor = true;
            this.mrsDButton.Click += this.mrsDButton_Click;
            // 
            // tableLayoutPanel1
            // 
            resources.ApplyResources(this.tableLayoutPanel1, "tableLayoutPanel1");
            this.tableLayoutPanel1.Controls.Add(this.okButton, 1, 4);
            this.tableLayoutPanel1.Controls.Add(this.treeView, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.archivesButton, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.refreshButton, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.mrsDButton, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.cancelButton, 1, 5);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            // 
            // VarSelectionForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.tableLayoutPanel1);
            this.Name = "VarSelectionForm";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
