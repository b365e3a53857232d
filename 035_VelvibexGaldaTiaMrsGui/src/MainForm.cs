/*
 * Builds the main window for editing a measurement recording setup. It connects through gp and
 * checks that the user holds the write right. It then loads the recording system from gp's config
 * path and shows its channels in a multi-select tree, a filterable grid and property grids, and
 * its archives in a second tree. Menu handlers change the shared mrs object and keep both trees in
 * step: each node carries its object in Tag, and the form follows the object's NameChanged event.
 * Saving writes a small settings file and then the recording system, and closing compares both
 * against what was loaded. Archive clean-up runs on a worker thread behind a modal WaitDialog.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Resources;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using Velvibex.GaldaTia.GpClientIntf;
using Velvibex.GaldaTia.Ms.Common;
using Microsoft.Win32;

namespace Velvibex.GaldaTia.Mrs.Gui
{
    public class MainForm : Form
    {
        /// <summary>
        /// Connection to gp. The constructor connects it, and MainForm_Disposed or the unauthorized
        /// start path disconnects it. ConfigPath and ModuleRights are read from it throughout.
        /// </summary>
        internal GpClientIntf.ApplicationIntf gp = new GpClientIntf.ApplicationIntf();
        FolderBrowserDialog newMrsDialog = new FolderBrowserDialog();
        OpenFileDialog loadMrsDialog = new OpenFileDialog();

        /// <summary>
        /// Recording system being edited. It stays null if loading fails in OpenOrCreateMrs, and
        /// newToolStripMenuItem_Click replaces it. Handlers that use it assume it was set.
        /// </summary>
        internal MeasurementRecordingSystem mrs;
        internal ResourceManager resourceManager;

        CreateArchiveForm createArchiveForm;
        GpVarSelectionForm varSelectionForm;
        /// <summary>
        /// Settings read from mrsDConfig.xml at start-up. FormClosing compares them with
        /// GetCurrentConfig to decide whether to ask about saving.
        /// </summary>
        MrsDConfig oldConfig = new MrsDConfig();

        /// <summary>
        /// Written into every Settings row that GetCurrentConfig builds.
        /// </summary>
        const int CONFIG_VERSION = 2;
        const string CONFIG_NAME = "mrsDConfig.xml";

        private IContainer components = null;
        private SplitContainer splitContainer2;
        private MenuStrip menuStrip;
        private PropertyGrid varPropertyGrid;
        private ContextMenuStrip archiveContextMenuStrip;
        private ToolStripMenuItem createNewArchiveToolStripMenuItem;
        private ToolStripMenuItem fileToolStripMenuItem;
        private ToolStripMenuItem saveToolStripMenuItem;
        private ToolStripMenuItem exitToolStripMenuItem;
        private ToolStripMenuItem helpToolStripMenuItem;
        private ToolStripMenuItem indexToolStripMenuItem;
        private ToolStripMenuItem addVariableToolStripMenuItem;
        private ToolStripMenuItem newToolStripMenuItem;
        internal MultiSelectTreeView varTreeView;
        internal ContextMenuStrip variableContextMenuStrip;
        private TabControl tabControl1;
        private TabPage channelsTabPage;
        private TabPage archivesTabPage;
        private SplitContainer splitContainer3;
        private PropertyGrid archivePropertyGrid;
        private ToolStripMenuItem variableToolStripMenuItem;
        private ToolStripMenuItem addToolStripMenuItem;
        private ToolStripMenuItem removeToolStripMenuItem;
        private ToolStripMenuItem archiveToolStripMenuItem;
        private ToolStripMenuItem createToolStripMenuItem;
        private ToolStripMenuItem deleteToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripMenuItem loginToolStripMenuItem;
        private ToolStripMenuItem logoutToolStripMenuItem;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripMenuItem runToolStripMenuItem;
        private ToolStripMenuItem startToolStripMenuItem;
        private ToolStripMenuItem stopToolStripMenuItem;
        private ToolStripMenuItem closeToolStripMenuItem;
        internal TreeView archiveTreeView;
        private ToolStripMenuItem removeChannelToolStripMenuItem;
        private ToolStripMenuItem deleteArchiveToolStripMenuItem;
        internal ContextMenuStrip delVarContextMenuStrip;
        internal ContextMenuStrip delArchiveContextMenuStrip;
        private ToolStripMenuItem emptyArchiveToolStripMenuItem;
        private ToolStripMenuItem settingsToolStripMenuItem;
        private ToolStripMenuItem checkOnSaveToolStripMenuItem;
        private ToolStripMenuItem importArchivedDataToolStripMenuItem;
        private ToolStripMenuItem removeImportedDataToolStripMenuItem;
        private TabPage tabPageDetails;
        private SplitContainer splitContainer4;
        private DataGridView dataGridViewDetails;
        private PropertyGrid propertyGridDetails;
        private ToolStrip toolStripDetails;
        private ToolStripButton toolStripButtonVisibleColumns;
        private ToolStripSeparator toolStripSeparator3;
        private ToolStripLabel toolStripLabel1;
        private ToolStripTextBox toolStripTextBoxFilterExpression;
        private ToolStripSeparator toolStripSeparator4;
        private ToolStripLabel toolStripLabel2;
        private ContextMenuStrip contextMenuStripDataGridView;
        private ToolStripMenuItem pasteAsNameToolStripMenuItem;
        private ToolStripMenuItem pasteAsUnitToolStripMenuItem;

        /// <summary>
        /// Selects which group of menu items EnableControls switches.
        /// </summary>
        enum GuiEvent
        {
            MrsCreate,
            Start,
            Stop
        }
        /// <summary>
        /// Native help entry point, used only by the Help index item with the module name, editor
        /// set to true and no chapter.
        /// </summary>
        [DllImport("GpIpc.dll")]
        static extern bool GpModuleHelp(IntPtr caller, [MarshalAs(UnmanagedType.LPStr)] string module_name, bool editor, [MarshalAs(UnmanagedType.LPStr)] string chapter);

        public MainForm()
        {
            // The UI culture is set before InitializeComponent so that ApplyResources and
            // resourceManager pick the matching language. HKCU\Software\VelviBex must exist. Only
            // a missing LanguageD value falls back to 7, and a value that is present must be an
            // integer culture identifier.
            CultureInfo ci = new CultureInfo((int)(Registry.CurrentUser.OpenSubKey("Software").OpenSubKey("VelviBex").GetValue("LanguageD") ?? 7));
            Thread.CurrentThread.CurrentUICulture = ci;

            resourceManager = new ResourceManager("Velvibex.GaldaTia.Mrs.Gui.Resource", this.GetType().Assembly);
            
            this.InitializeComponent();

            // The connection is made before the rights check, because IsStartupAuthorized reads
            // IsConnected and ModuleRights from it.
            gp.ConnectToGp();

            //Override working directory
            if (!this.IsStartupAuthorized())
            {
                // On refusal the connection is released at once, and the exit is deferred to the
                // Load event, so the form quits as soon as it would appear. None of the later
                // setup runs, so mrs stays null and FormClosing is never hooked.
                gp.DisconnectFromGp();
                this.Load += (e, v) =>
                {
                    Application.Exit();
                };
            }
            else
            {
                // From here on, relative paths resolve against gp's config folder.
                System.Environment.CurrentDirectory = gp.ConfigPath;

                createArchiveForm = new CreateArchiveForm(this);
                varSelectionForm = new GpVarSelectionForm(this);

                newMrsDialog.Description = "Select the folder where the new MRS should be created.";
                loadMrsDialog.InitialDirectory = gp.ConfigPath;
                loadMrsDialog.Filter = "MRS config (*.xml)|*.xml";

                this.varTreeView.AfterSelect += new TreeViewEventHandler(varTreeView_AfterSelect);
                this.archiveTreeView.AfterSelect += new TreeViewEventHandler(archiveTreeView_AfterSelect);
                this.archiveTreeView.NodeMouseClick += new TreeNodeMouseClickEventHandler(archiveTreeView_NodeMouseClick);

                this.FormClosing += new FormClosingEventHandler(MainForm_FormClosing);
                this.Disposed += new EventHandler(MainForm_Disposed);

                // Settings are read before the MRS loads so the Check on save flag is in place
                // before any save can happen.
                this.ApplyDesignerConfig();
                this.OpenOrCreateMrs();
                InitUI();
            }
        }

        /// <summary>
        /// Returns false at once when not connected. Otherwise it loops while the write right is
        /// missing: each Yes opens the login dialog and reads the rights again, and No ends with
        /// false. The loop exits only with the right present or by the user's refusal.
        /// </summary>
        private bool IsStartupAuthorized()
        {
            if (!gp.IsConnected())
                return false;

            Rights mRights = this.GetRights();

            while (!mRights.HasFlag(Rights.RIGHT_MRS_WRITE))
            {
                if (MessageBox.Show(resourceManager.GetString("StartUpDenied"), this.Text, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    gp.ShowLoginDialog(this);
                    mRights = this.GetRights();
                }
                else
                    return false;
            }
            return true;
        }

        private Rights GetRights()
        {
            // With n values in Rights, shifting MaxValue right then left by n clears the low n
            // bits, and the complement keeps only them. For n = 3 this gives 0x1FFFFFFF, then
            // 0xFFFFFFF8, then the mask 0x7. Bits above the enum's range are dropped. The count
            // must stay below 32, since C# takes uint shift counts modulo 32.
            uint mask = ~(uint.MaxValue >> Enum.GetValues(typeof(Rights)).Length << Enum.GetValues(typeof(Rights)).Length);
            return (Rights)(gp.ModuleRights & mask);
        }

        private void ApplyDesignerConfig()
        {
            // A missing file leaves oldConfig as the empty new MrsDConfig and the menu flag at its
            // designer default of checked.
            if (!File.Exists(Path.Combine(gp.ConfigPath, MainForm.CONFIG_NAME)))
                return;
            try
            {
                oldConfig.ReadXml(Path.Combine(gp.ConfigPath, MainForm.CONFIG_NAME));

                if (oldConfig.Settings.Count > 0)
                {
                    // Only the first Settings row is used. Any further rows are ignored.
                    checkOnSaveToolStripMenuItem.Checked = oldConfig.Settings[0].CheckOnSave;
                }
            }
            catch (Exception ex)
            {
                // A read error is only reported. Start-up goes on with whatever oldConfig holds.
                MessageBox.Show(Resource.ErrorOccurred + ex.Message);
            }
        }

        /// <summary>
        /// Fills both trees from mrs, sorts them and binds the details grid. It does nothing when
        /// loading left mrs null, so the menus then keep their designer state.
        /// </summary>
        private void InitUI()
        {
            if (mrs == null)
                return;

            foreach (ArchiveBase archive in mrs.Archives)
            {
                AddArchiveToTreeView(archive);
            }
            archiveTreeView.Sort();

            foreach (MrsVariable var in mrs.Variables)
            {
                AddMrsVarToTreeView(var);
            }
            varTreeView.Sort();
            EnableControls(GuiEvent.MrsCreate);
            InitDGV();
        }

        private void OpenOrCreateMrs()
        {
            try
            {
                // Load MRS and Dispose it when the Form is closed
                mrs = MeasurementRecordingSystem.Load(gp.ConfigPath, gp, true);
            }
            catch (Exception e)
            {
                ExceptionDialog.ShowDialog(Resource.ErrorOccurred + e.Message, e);
                // Returns before the ring-buffer check, since mrs may be null here.
                return;
            }
            // Create a ring buffer archive if no archive exists yet
            if (mrs.Archives.Count == 0)
            {
                // A fresh setup always gets one ring-buffer archive. Its name and its file name
                // under DataPath come from the same localized "Archive" string, with a 1000 ms
                // interval.
                mrs.CreateRingBuffer(resourceManager.GetString("Archive"), resourceManager.GetString("ArchiveDesc"), Path.Combine(mrs.DataPath, resourceManager.GetString("Archive") + ".gdf"), TimeSpan.FromMilliseconds(1000), 1073741824);
            }
        }

        internal void AddMrsVarToTreeView(MrsVariable variable)
        {
            // Name holds the channel's Guid so deleteArchiveToolStripMenuItem_Click can find the
            // node with Nodes.Find. Tag holds the channel itself for the name handler and the
            // property grids.
            varTreeView.Nodes.Add(new TreeNode() { Tag = variable, Name = variable.Guid.ToString(), Text = variable.Name, ContextMenuStrip = this.delVarContextMenuStrip });
            // Subscriptions are paired with the removals in RemoveChannel and the archive delete.
            // A new delegate to the same method compares equal, so -= works there.
            variable.NameChanged += new EventHandler(variable_NameChanged);
        }

        internal void AddArchiveToTreeView(ArchiveBase archive)
        {
            archiveTreeView.Nodes.Add(new TreeNode() { Tag = archive, Name = archive.Guid.ToString(), Text = archive.Name, ContextMenuStrip = this.delArchiveContextMenuStrip });
            archive.NameChanged += new EventHandler(archive_NameChanged);
        }

        /// <summary>
        /// Finds the node by reference on Tag among the top-level nodes only, and copies the new
        /// name. An unknown sender changes nothing.
        /// </summary>
        void archive_NameChanged(object sender, EventArgs e)
        {
            foreach (TreeNode _node in this.archiveTreeView.Nodes)
            {
                if (_node.Tag == sender)
                {
                    _node.Text = ((ArchiveBase)sender).Name;
                    return;
                }
            }
        }

        void variable_NameChanged(object sender, EventArgs e)
        {
            foreach (TreeNode _node in this.varTreeView.Nodes)
            {
                if (_node.Tag == sender)
                {
                    _node.Text = ((MrsVariable)sender).Name;
                    return;
                }
            }
        }

        private void MainForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Asks only for a user close with a loaded MRS, and only when the MRS reports changes
            // or the settings differ from those read at start-up.
            if ((e.CloseReason == CloseReason.UserClosing) && (mrs != null) && (mrs.HasChanged || (this.oldConfig != null && !oldConfig.DeepEquals(this.GetCurrentConfig()))))
            {
                DialogResult result = MessageBox.Show(resourceManager.GetString("SaveChangesAsk"), "", MessageBoxButtons.YesNoCancel);
                if (result == DialogResult.Cancel)
                    e.Cancel = true;
                else if (result == DialogResult.Yes)
                    this.saveToolStripMenuItem_Click(this, EventArgs.Empty);
            }
        }

        private void MainForm_Disposed(object sender, EventArgs e)
        {
            // Disposed covers every close path, including closes not started by the user, which
            // FormClosing skips.
            if (mrs != null)
                mrs.Dispose();

            gp.DisconnectFromGp();
        }

        // PropertyGrid update workaround - BEGIN
        void archiveTreeView_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            // Any mouse click, right-click included, selects the node. This lets the context
            // menu's Delete and Empty act on the node that was clicked.
            this.archiveTreeView.SelectedNode = e.Node;
            this.archivePropertyGrid.SelectedObject = e.Node.Tag;
        }

        void archiveTreeView_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // Only user selections update the grid. Assignments made by code, such as clearing
            // SelectedNode after a delete, report another action and are ignored here.
            if (e.Action == TreeViewAction.ByKeyboard || e.Action == TreeViewAction.ByMouse)
                this.archivePropertyGrid.SelectedObject = e.Node.Tag;
        }

        void varTreeView_AfterSelect(object sender, TreeViewEventArgs e)
        {
            if (e.Action == TreeViewAction.ByKeyboard || e.Action == TreeViewAction.ByMouse)
            {
                // Shows every selected channel at once, so one edit in the grid applies to all of
                // them.
                object[] _nodes = new object[this.varTreeView.SelectedNodes.Count];
                for (int _i = 0; _i < _nodes.Length; _i++)
                {
                    _nodes[_i] = this.varTreeView.SelectedNodes[_i].Tag;
                }
                this.varPropertyGrid.SelectedObjects = _nodes;
            }
        }
        // PropertyGrid update workaround - END

        private void createNewArchiveToolStripMenuItem_Click(object sender, EventArgs e)
        {
            createArchiveForm.ShowDialog();
            // Reset runs after the modal dialog returns, so the next opening starts empty.
            createArchiveForm.Reset();
        }

        private void addVariableToolStripMenuItem_Click(object sender, EventArgs e)
        {
            varSelectionForm.ShowDialog();
        }

        private void newToolStripMenuItem_Click(object sender, EventArgs e)
        {
            //Show directory selection dialog
            newMrsDialog.SelectedPath = gp.ConfigPath;
            if (newMrsDialog.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                try
                {
                    // The new system is created in the chosen folder. On failure the old mrs and
                    // trees stay as they were, because the clearing below runs only after
                    // construction succeeds.
                    mrs = new MeasurementRecordingSystem(newMrsDialog.SelectedPath, gp, true);
                    varTreeView.Nodes.Clear();
                    archiveTreeView.Nodes.Clear();
                    varTreeView.SelectedNode = null;
                    varPropertyGrid.SelectedObject = null;
                    archivePropertyGrid.SelectedObject = null;
                    EnableControls(GuiEvent.MrsCreate);
                    InitDGV();
                    this.Text = "Measurement Recording System - " + mrs.ConfigPath;
                }
                catch (Exception ex)
                {
                    MessageBox.Show(Resource.ErrorOccurred + ex.Message);
                }
            }
        }

        private void closeToolStripMenuItem_Click(object sender, EventArgs e)
        {

        }

        private void EnableControls(GuiEvent guiEvent)
        {
            // MrsCreate enables each top-level menu and each menu item in their first-level
            // drop-downs, then turns login, logout and Stop back off. Start and Stop only swap
            // those two items.
            switch (guiEvent)
            {
                case GuiEvent.MrsCreate:
                    foreach (ToolStripItem toolStripItem in this.menuStrip.Items)
                    {
                        if (toolStripItem is ToolStripMenuItem)
                        {
                            toolStripItem.Enabled = true;
                            foreach (ToolStripItem toolStripSubItem in ((ToolStripMenuItem)toolStripItem).DropDownItems)
                            {
                                if (toolStripSubItem is ToolStripMenuItem)
                                    toolStripSubItem.Enabled = true;
                            }
                        }
                    }
                    this.loginToolStripMenuItem.Enabled = this.logoutToolStripMenuItem.Enabled = false;
                    this.stopToolStripMenuItem.Enabled = false;

                    this.archiveContextMenuStrip.Enabled = true;
                    this.createNewArchiveToolStripMenuItem.Enabled = true;

                    this.variableContextMenuStrip.Enabled = true;
                    this.addVariableToolStripMenuItem.Enabled = true;
                    break;
                case GuiEvent.Start:
                    this.startToolStripMenuItem.Enabled = false;
                    this.stopToolStripMenuItem.Enabled = true;
                    break;
                case GuiEvent.Stop:
                    this.startToolStripMenuItem.Enabled = true;
                    this.stopToolStripMenuItem.Enabled = false;
                    break;
                default:
                    // Any GuiEvent added later must get its own case here.
                    throw new NotImplementedException();
            }
        }

        private void startToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The menu is switched before StartRecording is called. Stop reverses the order.
            EnableControls(GuiEvent.Start);
            mrs.StartRecording();
        }

        private void stopToolStripMenuItem_Click(object sender, EventArgs e)
        {
            mrs.StopRecording();
            EnableControls(GuiEvent.Stop);
        }

        private void deleteToolStripMenuItem_Click(object sender, EventArgs e)
        {

        }

        private void saveToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The settings write and the MRS save sit in separate try blocks, so a failed settings
            // file does not stop the MRS from being saved.
            try
            {
                GetCurrentConfig().WriteXml(Path.Combine(gp.ConfigPath, MainForm.CONFIG_NAME));
            }
            catch (Exception ex)
            {
                MessageBox.Show(Resource.ErrorOccurred + ex.Message);
            }

            try
            {
                if (this.checkOnSaveToolStripMenuItem.Checked)
                {
                    // With Check on save set, invalid channel names are listed one per line.
                    // Answering Yes removes those channels through their tree nodes before saving.
                    // Answering No saves them unchanged.
                    MrsVariable[] invalidChannels = mrs.GetInvalidChannels();
                    string msg = "";
                    foreach (MrsVariable item in invalidChannels)
                    {
                        msg += item.Name + "\r\n";
                    }
                    if (msg.Length > 0)
                    {
                        if (MessageBox.Show(string.Format(Resource.InvalidChannels, msg), "", MessageBoxButtons.YesNo) == DialogResult.Yes)
                        {
                            foreach (MrsVariable item in invalidChannels)
                            {
                                this.RemoveChannel(GetTreeNode(item));
                            }
                        } 
                    }
                }
                mrs.SaveCurrentConfig();
            }
            catch (Exception ex)
            {
                MessageBox.Show(Resource.ErrorOccurred + ex.Message);
            }
        }

        private MrsDConfig GetCurrentConfig()
        {
            // Builds a fresh config holding exactly one Settings row. This row is both written on
            // save and compared on close.
            MrsDConfig _return = new MrsDConfig();

            _return.Settings.AddSettingsRow(MainForm.CONFIG_VERSION, this.checkOnSaveToolStripMenuItem.Checked);

            return _return;
        }

        private void removeChannelToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The Variable menu's Remove item also calls this handler, so it acts only when the
            // channels tab is showing.
            if (this.tabControl1.SelectedTab != this.channelsTabPage)
                return;

            if (varTreeView.SelectedNodes == null)
                return;

            // Copying the selection first means the loop does not walk a list that the removals
            // may change.
            TreeNode[] nodes = new TreeNode[varTreeView.SelectedNodes.Count];
            varTreeView.SelectedNodes.CopyTo(nodes);
            foreach (TreeNode node in nodes)
            {
                RemoveChannel(node);
            }
            // Clearing the grid and the selection keeps it from pointing at removed channels.
            this.varPropertyGrid.SelectedObject = null;
            this.varTreeView.SelectedNode = null;
        }

        /// <summary>
        /// Linear search by reference on Tag. Returns null when no node holds the channel, and
        /// RemoveChannel then does nothing.
        /// </summary>
        private TreeNode GetTreeNode(MrsVariable variable)
        {
            foreach (TreeNode varNode in varTreeView.Nodes)
            {
                if (variable == varNode.Tag)
                    return varNode;
            }
            return null;
        }

        private void RemoveChannel(TreeNode varNode)
        {
            if (varNode == null)
                return;

            MrsVariable variable = varNode.Tag as MrsVariable;
            if (variable == null)
                return;

            // Order: the handler is detached, then the channel leaves the model, then its node
            // leaves the tree.
            variable.NameChanged -= new EventHandler(variable_NameChanged);
            mrs.RemoveVariable(variable);
            varTreeView.Nodes.Remove(varNode);
        }
        
        private void deleteArchiveToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Shared with the Archive menu's Delete item, so it acts only on the archives tab with
            // a node selected.
            if (this.tabControl1.SelectedTab != this.archivesTabPage || this.archiveTreeView.SelectedNode == null)
                return;

            TreeNode archiveNode = this.archiveTreeView.SelectedNode;
            ArchiveBase archive = (ArchiveBase)archiveNode.Tag;

            // The confirmation lists each channel whose archive has the same Guid, one per line,
            // between the two localized texts.
            string message = resourceManager.GetString("DeleteArchiveConfirm1");
            foreach (MrsVariable variable in mrs.Variables)
            {
                if (variable.Archive.Guid == archive.Guid)
                    message += Environment.NewLine + variable.Name;
            }
            message += Environment.NewLine + Environment.NewLine + resourceManager.GetString("DeleteArchiveConfirm2");
            if (MessageBox.Show(message, archive.Name, MessageBoxButtons.YesNo) == DialogResult.No)
                return;

            foreach (MrsVariable variable in mrs.Variables)
            {
                if (variable.Archive.Guid == archive.Guid)
                {
                    // Each matching channel's node is found by its Guid key. Find(...)[0] needs
                    // that node to exist, which AddMrsVarToTreeView ensures for every loaded
                    // channel.
                    varTreeView.Nodes.Remove(varTreeView.Nodes.Find(variable.Guid.ToString(), true)[0]);
                    variable.NameChanged -= new EventHandler(variable_NameChanged);
                }
            }
            mrs.DeleteArchive(archive);
            archive.NameChanged -= new EventHandler(archive_NameChanged);
            archiveTreeView.Nodes.Remove(archiveNode);
            archivePropertyGrid.SelectedObject = null;
            archiveTreeView.SelectedNode = null;
        }

        private void emptyArchiveToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (MessageBox.Show(resourceManager.GetString("EmptyArchiveConfirm"), "", MessageBoxButtons.YesNo) == DialogResult.No)
                return;

            WaitDialog wd = new WaitDialog();
            // SelectedNode is set by the node click that opened the context menu.
            ArchiveBase archive = (ArchiveBase)archiveTreeView.SelectedNode.Tag;
            // The worker starts only once the modal dialog is shown, so the dialog is on screen
            // before the work begins. ShowDialog then blocks until the worker's Invoke closes it.
            wd.Shown += delegate
            {
            new Thread(() =>
            {
                Exception exception = null;
                try
                {
                    archive.EmptyArchive();
                }
                catch (Exception e1)
                {
                    exception = e1;
                }
                // Invoke runs on the UI thread, so the error box appears there before the wait
                // dialog closes.
                wd.Invoke((MethodInvoker)delegate()
                {
                    if (exception != null)
                        MessageBox.Show(resourceManager.GetString("EmptyArchiveFailed") + Environment.NewLine + exception.Message);
                    wd.Close();
                });
            }).Start();
            };

            wd.ShowDialog();
        }

        private void exitToolStripMenuItem_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        private void indexToolStripMenuItem_Click(object sender, EventArgs e)
        {
            MainForm.GpModuleHelp(this.Handle, "MeasurementLogger", true, null);
        }

        private void importArchivedDataToolStripMenuItem_Click(object sender, EventArgs e)
        {
            new ImportForm(this).ShowDialog();
        }

        private void removeImportedDataToolStripMenuItem_Click(object sender, EventArgs e)
        {
            WaitDialog wd = new WaitDialog();
            // The worker writes this captured variable before its synchronous Invoke closes the
            // dialog, so the value is set by the time ShowDialog returns and it is checked below.
            Exception exception = null;
            wd.Shown += delegate
            {
            new Thread(() =>
            {
                try
                {
                    this.RemoveImportedData();
                }
                catch (Exception e1)
                {
                    exception = e1;
                }
                wd.Invoke((MethodInvoker)delegate()
                {
                    wd.Close();
                });
            }).Start();
            };
            wd.ShowDialog();
            if (exception != null)
                MessageBox.Show(Resource.ErrorOccurred + exception.Message);
            else
                MessageBox.Show(Resource.RemovedImportedData, "", MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// Runs on the worker thread from removeImportedDataToolStripMenuItem_Click. Throws when no
        /// connection string is set, which that handler reports as an error.
        /// </summary>
        private void RemoveImportedData()
        {
            if (SqlArchive.ConnectionString == null)
                throw new InvalidOperationException(Resource.NoConnectionString);
            else
            {
                using (DbConnection conn = SqlArchive.CreateConnection())
                {
                    if (conn == null)
                    {
                        MessageBox.Show(Resource.NoConnectionString);
                        return;
                    }
                    conn.Open();

                    using (DbCommand comm = conn.CreateCommand())
                    {
                        // Zero lifts the time limit, so large deletes are not cut off.
                        comm.CommandTimeout = 0;

                        // Only archives in SQL_ARCHIVE mode are handled, taken in name order. One
                        // command object is reused for all of them.
                        foreach (SqlArchive archive in mrs.Archives.Where(archive => archive.StorageMode == StorageMode.SQL_ARCHIVE).OrderBy(archive => archive.Name))
                        {
                            // Clearing is needed because the command is reused: the parameter from
                            // the previous archive would otherwise still be attached.
                            comm.Parameters.Clear();
                            // The table name is bracket-quoted with each ] doubled, so a DataUri
                            // of a]b becomes [a]]b]. The cut-off value goes in through the
                            // positional ? parameter.
                            comm.CommandText = String.Format("DELETE FROM [{0}] WHERE TIMESTAMP < ?", Convert.ToString((object)archive.DataUri).Replace("]", "]]"));
                            DbParameter param1 = comm.CreateParameter();
                            param1.DbType = System.Data.DbType.DateTime;
                            param1.ParameterName = "TIMESTAMP";
                            DateTime timestamp = archive.LastArchived;
                            // Rows older than LastArchived are deleted. A LastArchived earlier
                            // than SqlBaseDate is raised to that date before binding.
                            if (timestamp < SqlArchive.SqlBaseDate)
                                timestamp = SqlArchive.SqlBaseDate;
                            param1.Value = timestamp;
                            comm.Parameters.Add(param1);
                            comm.ExecuteNonQuery();
                        }
                    }
                }
            }
        }

        private void InitDGV()
        {
            // Binding first makes the grid generate one column per MrsVariable property, named
            // after the property. Each name hidden below must match one of them.
            this.ShowList(mrs.Variables);

            // Hide long columns
            this.dataGridViewDetails.Columns["HysteresisMode"].Visible = false;
            this.dataGridViewDetails.Columns["DisplayColor"].Visible = false;
            this.dataGridViewDetails.Columns["Optimize"].Visible = false;
            this.dataGridViewDetails.Columns["SampleInterval"].Visible = false;
            this.dataGridViewDetails.Columns["SampleMode"].Visible = false;
            this.dataGridViewDetails.Columns["Record"].Visible = false;
            this.dataGridViewDetails.Columns["Hysteresis"].Visible = false;
            this.dataGridViewDetails.Columns["PreprocessingExpression"].Visible = false;
            // Mono's grid adds a blank row when its own new row is entered, and a row typed there would be no
            // channel of the recorder: channels are added with Channel > Add.
            this.dataGridViewDetails.AllowUserToAddRows = false;

        }

        private void RefreshDGV()
        {
            // Rebinds only while the details tab is shown; the filter box sits on that tab. Column
            // widths are refitted in every case.
            if (this.tabControl1.SelectedTab == this.tabPageDetails)
                this.ShowList(mrs.Variables);
            this.dataGridViewDetails.AutoResizeColumns();
        }

        private void ShowList(IList<MrsVariable> List)
        {
            // A new BindingSource wraps each filtered result. Row selections do not carry over
            // from the previous binding.
            BindingSource bindingSource = new BindingSource();
            bindingSource.DataSource = this.FilterList(List, this.toolStripTextBoxFilterExpression.Text);
            this.dataGridViewDetails.DataSource = bindingSource;
        }

        private void dataGridViewDetails_ColumnHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            // Sorting starts from the full channel list, not the filtered one. It looks up the
            // property whose name equals the clicked column's name by reflection and binds the
            // sorted copy directly.
            IList<MrsVariable> tempMRSVariableList = mrs.Variables;
            string strColumnName = this.dataGridViewDetails.Columns[e.ColumnIndex].Name;
            SortOrder sortOrder = this.getSortOrder(e.ColumnIndex);


            if (sortOrder == SortOrder.Ascending)
                tempMRSVariableList = tempMRSVariableList.OrderBy(x => typeof(MrsVariable).GetProperty(strColumnName).GetValue(x, null)).ToList();
            else
                tempMRSVariableList = tempMRSVariableList.OrderByDescending(x => typeof(MrsVariable).GetProperty(strColumnName).GetValue(x, null)).ToList();

            this.dataGridViewDetails.DataSource = tempMRSVariableList;
            // getSortOrder has already set this glyph. It is set again after rebinding.
            this.dataGridViewDetails.Columns[e.ColumnIndex].HeaderCell.SortGlyphDirection = sortOrder;
        }

        private SortOrder getSortOrder(int columnIndex)
        {
            // The glyph toggles: None or Descending gives Ascending, and Ascending gives
            // Descending. A column's first click therefore always sorts ascending.
            if (this.dataGridViewDetails.Columns[columnIndex].HeaderCell.SortGlyphDirection == SortOrder.None ||
                        this.dataGridViewDetails.Columns[columnIndex].HeaderCell.SortGlyphDirection == SortOrder.Descending)
            {
                this.dataGridViewDetails.Columns[columnIndex].HeaderCell.SortGlyphDirection = SortOrder.Ascending;
                return SortOrder.Ascending;
            }
            else
            {
                this.dataGridViewDetails.Columns[columnIndex].HeaderCell.SortGlyphDirection = SortOrder.Descending;
                return SortOrder.Descending;
            }
        }

        private void dataGridViewDetails_SelectionChanged(object sender, EventArgs e)
        {
            List<MrsVariable> selected = new List<MrsVariable>();
            foreach (DataGridViewRow row in this.dataGridViewDetails.SelectedRows)
            {
                // DataBoundItem is the channel whether the grid is bound through the BindingSource
                // or the sorted list.
                selected.Add((MrsVariable)row.DataBoundItem);
            }
            this.propertyGridDetails.SelectedObjects = selected.ToArray();
        }

        private IList<MrsVariable> FilterList(IList<MrsVariable> List, string Filter)
        {
            try
            {
                List<MrsVariable> ls_temp = new List<MrsVariable>();
                // The filter text is a regular expression. An empty filter matches every channel,
                // and "^T" keeps channels whose Name, VarName or Unit starts with T.
                Regex regex = new Regex(Filter, RegexOptions.Compiled);

                foreach (MrsVariable mrsVariable in List)
                {
                    // The non-short-circuit | tests all three fields. A null field makes IsMatch
                    // throw, which falls through to the full list below.
                    if (regex.IsMatch(mrsVariable.Name) | regex.IsMatch(mrsVariable.VarName) | regex.IsMatch(mrsVariable.Unit))
                    {
                        ls_temp.Add(mrsVariable);
                    }
                }
                return ls_temp;
            }
            catch (Exception)
            {
                // An invalid pattern, such as an unclosed bracket typed partway through, shows
                // every channel.
                return mrs.Variables;
            }
        }

        private void toolStripTextBoxFilterExpression_TextChanged(object sender, EventArgs e)
        {
            this.RefreshDGV();
        }

        private void tabControl1_Selected(object sender, TabControlEventArgs e)
        {
            this.RefreshDGV();
        }

        private void dataGridViewDetails_VisibleChanged(object sender, EventArgs e)
        {
            if (this.dataGridViewDetails.Visible)
                this.dataGridViewDetails.AutoResizeColumns();
        }

        private void toolStripButtonVisibleColumns_Click(object sender, EventArgs e)
        {
            DataGridViewColumnSelection dgvcsdlg = new DataGridViewColumnSelection(this.dataGridViewDetails);
            dgvcsdlg.ShowDialog();
        }

        private void pasteAsNameToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Lines are split on Environment.NewLine and blank ones are dropped. Text with other
            // line breaks arrives as a single line.
            string[] content = Clipboard.GetText().Split(new string[] { Environment.NewLine }, StringSplitOptions.None).Where(x => !string.IsNullOrEmpty(x.Trim())).ToArray();

            int nameIndex = this.dataGridViewDetails.Columns["Name"].Index;

            DataGridViewRow[] selectedRows = new DataGridViewRow[this.dataGridViewDetails.SelectedRows.Count];
            this.dataGridViewDetails.SelectedRows.CopyTo(selectedRows, 0);
            selectedRows = selectedRows.
                Reverse().
                ToArray();

            for (int x = 0; x < selectedRows.Length; x++)
            {
                DataGridViewRow row = selectedRows[x];

                if (content.Length <= x)
                    return;

                row.Cells[nameIndex].Value = content[x].Trim();
            }
        }

        private void pasteAsUnitToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Same pairing as the name paste, but written into the Unit column.
            string[] content = Clipboard.GetText().Split(new string[] { Environment.NewLine }, StringSplitOptions.None).Where(x => !string.IsNullOrEmpty(x.Trim())).ToArray();

            int unitIndex = this.dataGridViewDetails.Columns["Unit"].Index;

            DataGridViewRow[] selectedRows = new DataGridViewRow[this.dataGridViewDetails.SelectedRows.Count];
            this.dataGridViewDetails.SelectedRows.CopyTo(selectedRows, 0);
            selectedRows = selectedRows.
                Reverse().
                ToArray();

            for (int x = 0; x < selectedRows.Length; x++)
            {
                DataGridViewRow row = selectedRows[x];

                if (content.Length <= x)
                    return;

                row.Cells[unitIndex].Value = content[x].Trim();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. ApplyResources takes localized text and layout for the culture set in
        /// the constructor. The menu items Add, Remove, Create and Delete share their handlers with
        /// the context menu items.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.splitContainer2 = new System.Windows.Forms.SplitContainer();
            this.variableContextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.addVariableToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.varPropertyGrid = new System.Windows.Forms.PropertyGrid();
            this.menuStrip = new System.Windows.Forms.MenuStrip();
            this.fileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.newToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.saveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.closeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.loginToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.logoutToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.exitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.runToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.startToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.stopToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.variableToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.addToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.removeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.archiveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.createToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.importArchivedDataToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.removeImportedDataToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.settingsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.checkOnSaveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.helpToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.indexToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.channelsTabPage = new System.Windows.Forms.TabPage();
            this.tabPageDetails = new System.Windows.Forms.TabPage();
            this.splitContainer4 = new System.Windows.Forms.SplitContainer();
            this.dataGridViewDetails = new System.Windows.Forms.DataGridView();
            this.propertyGridDetails = new System.Windows.Forms.PropertyGrid();
            this.toolStripDetails = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonVisibleColumns = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator3 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripLabel1 = new System.Windows.Forms.ToolStripLabel();
            this.toolStripTextBoxFilterExpression = new System.Windows.Forms.ToolStripTextBox();
            this.archivesTabPage = new System.Windows.Forms.TabPage();
            this.splitContainer3 = new System.Windows.Forms.SplitContainer();
            this.archiveTreeView = new System.Windows.Forms.TreeView();
            this.archiveContextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.createNewArchiveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.archivePropertyGrid = new System.Windows.Forms.PropertyGrid();
            this.delVarContextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.removeChannelToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.delArchiveContextMenuStrip = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.emptyArchiveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.deleteArchiveToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.toolStripLabel2 = new System.Windows.Forms.ToolStripLabel();
            this.contextMenuStripDataGridView = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.pasteAsNameToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.pasteAsUnitToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.varTreeView = new MultiSelectTreeView();
            this.splitContainer2.Panel1.SuspendLayout();
            this.splitContainer2.Panel2.SuspendLayout();
            this.splitContainer2.SuspendLayout();
            this.variableContextMenuStrip.SuspendLayout();
            this.menuStrip.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.channelsTabPage.SuspendLayout();
            this.tabPageDetails.SuspendLayout();
            this.splitContainer4.Panel1.SuspendLayout();
            this.splitContainer4.Panel2.SuspendLayout();
            this.splitContainer4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewDetails)).BeginInit();
            this.toolStripDetails.SuspendLayout();
            this.archivesTabPage.SuspendLayout();
            this.splitContainer3.Panel1.SuspendLayout();
            this.splitContainer3.Panel2.SuspendLayout();
            this.splitContainer3.SuspendLayout();
            this.archiveContextMenuStrip.SuspendLayout();
            this.delVarContextMenuStrip.SuspendLayout();
            this.delArchiveContextMenuStrip.SuspendLayout();
            this.contextMenuStripDataGridView.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer2
            // 
            resources.ApplyResources(this.splitContainer2, "splitContainer2");
            this.splitContainer2.Name = "splitContainer2";
            this.splitContainer2.Panel1.Controls.Add(this.varTreeView);
            this.splitContainer2.Panel2.Controls.Add(this.varPropertyGrid);
            // 
            // variableContextMenuStrip
            // 
            resources.ApplyResources(this.variableContextMenuStrip, "variableContextMenuStrip");
            this.variableContextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addVariableToolStripMenuItem});
            this.variableContextMenuStrip.Name = "variableContextMenuStrip";
            // 
            // addVariableToolStripMenuItem
            // 
            resources.ApplyResources(this.addVariableToolStripMenuItem, "addVariableToolStripMenuItem");
            this.addVariableToolStripMenuItem.Name = "addVariableToolStripMenuItem";
            this.addVariableToolStripMenuItem.Click += new System.EventHandler(this.addVariableToolStripMenuItem_Click);
            // 
            // varPropertyGrid
            // 
            resources.ApplyResources(this.varPropertyGrid, "varPropertyGrid");
            this.varPropertyGrid.Name = "varPropertyGrid";
            this.varPropertyGrid.PropertySort = System.Windows.Forms.PropertySort.Categorized;
            // 
            // menuStrip
            // 
            this.menuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.fileToolStripMenuItem,
            this.runToolStripMenuItem,
            this.variableToolStripMenuItem,
            this.archiveToolStripMenuItem,
            this.settingsToolStripMenuItem,
            this.helpToolStripMenuItem});
            resources.ApplyResources(this.menuStrip, "menuStrip");
            this.menuStrip.Name = "menuStrip";
            // 
            // fileToolStripMenuItem
            // 
            this.fileToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.newToolStripMenuItem,
            this.saveToolStripMenuItem,
            this.closeToolStripMenuItem,
            this.toolStripSeparator2,
            this.loginToolStripMenuItem,
            this.logoutToolStripMenuItem,
            this.toolStripSeparator1,
            this.exitToolStripMenuItem});
            this.fileToolStripMenuItem.Name = "fileToolStripMenuItem";
            resources.ApplyResources(this.fileToolStripMenuItem, "fileToolStripMenuItem");
            // 
            // newToolStripMenuItem
            // 
            this.newToolStripMenuItem.Name = "newToolStripMenuItem";
            resources.ApplyResources(this.newToolStripMenuItem, "newToolStripMenuItem");
            this.newToolStripMenuItem.Click += new System.EventHandler(this.newToolStripMenuItem_Click);
            // 
            // saveToolStripMenuItem
            // 
            resources.ApplyResources(this.saveToolStripMenuItem, "saveToolStripMenuItem");
            this.saveToolStripMenuItem.Name = "saveToolStripMenuItem";
            this.saveToolStripMenuItem.Click += new System.EventHandler(this.saveToolStripMenuItem_Click);
            // 
            // closeToolStripMenuItem
            // 
            resources.ApplyResources(this.closeToolStripMenuItem, "closeToolStripMenuItem");
            this.closeToolStripMenuItem.Name = "closeToolStripMenuItem";
            this.closeToolStripMenuItem.Click += new System.EventHandler(this.closeToolStripMenuItem_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            resources.ApplyResources(this.toolStripSeparator2, "toolStripSeparator2");
            // 
            // loginToolStripMenuItem
            // 
            resources.ApplyResources(this.loginToolStripMenuItem, "loginToolStripMenuItem");
            this.loginToolStripMenuItem.Name = "loginToolStripMenuItem";
            // 
            // logoutToolStripMenuItem
            // 
            resources.ApplyResources(this.logoutToolStripMenuItem, "logoutToolStripMenuItem");
            this.logoutToolStripMenuItem.Name = "logoutToolStripMenuItem";
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            resources.ApplyResources(this.toolStripSeparator1, "toolStripSeparator1");
            // 
            // exitToolStripMenuItem
            // 
            this.exitToolStripMenuItem.Name = "exitToolStripMenuItem";
            resources.ApplyResources(this.exitToolStripMenuItem, "exitToolStripMenuItem");
            this.exitToolStripMenuItem.Click += new System.EventHandler(this.exitToolStripMenuItem_Click);
            // 
            // runToolStripMenuItem
            // 
            this.runToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.startToolStripMenuItem,
            this.stopToolStripMenuItem});
            resources.ApplyResources(this.runToolStripMenuItem, "runToolStripMenuItem");
            this.runToolStripMenuItem.Name = "runToolStripMenuItem";
            // 
            // startToolStripMenuItem
            // 
            this.startToolStripMenuItem.Name = "startToolStripMenuItem";
            resources.ApplyResources(this.startToolStripMenuItem, "startToolStripMenuItem");
            this.startToolStripMenuItem.Click += new System.EventHandler(this.startToolStripMenuItem_Click);
            // 
            // stopToolStripMenuItem
            // 
            resources.ApplyResources(this.stopToolStripMenuItem, "stopToolStripMenuItem");
            this.stopToolStripMenuItem.Name = "stopToolStripMenuItem";
            this.stopToolStripMenuItem.Click += new System.EventHandler(this.stopToolStripMenuItem_Click);
            // 
            // variableToolStripMenuItem
            // 
            this.variableToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.addToolStripMenuItem,
            this.removeToolStripMenuItem});
            resources.ApplyResources(this.variableToolStripMenuItem, "variableToolStripMenuItem");
            this.variableToolStripMenuItem.Name = "variableToolStripMenuItem";
            // 
            // addToolStripMenuItem
            // 
            this.addToolStripMenuItem.Name = "addToolStripMenuItem";
            resources.ApplyResources(this.addToolStripMenuItem, "addToolStripMenuItem");
            this.addToolStripMenuItem.Click += new System.EventHandler(this.addVariableToolStripMenuItem_Click);
            // 
            // removeToolStripMenuItem
            // 
            this.removeToolStripMenuItem.Name = "removeToolStripMenuItem";
            resources.ApplyResources(this.removeToolStripMenuItem, "removeToolStripMenuItem");
            this.removeToolStripMenuItem.Click += new System.EventHandler(this.removeChannelToolStripMenuItem_Click);
            // 
            // archiveToolStripMenuItem
            // 
            this.archiveToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.createToolStripMenuItem,
            this.deleteToolStripMenuItem,
            this.importArchivedDataToolStripMenuItem,
            this.removeImportedDataToolStripMenuItem});
            resources.ApplyResources(this.archiveToolStripMenuItem, "archiveToolStripMenuItem");
            this.archiveToolStripMenuItem.Name = "archiveToolStripMenuItem";
            // 
            // createToolStripMenuItem
            // 
            this.createToolStripMenuItem.Name = "createToolStripMenuItem";
            resources.ApplyResources(this.createToolStripMenuItem, "createToolStripMenuItem");
            this.createToolStripMenuItem.Click += new System.EventHandler(this.createNewArchiveToolStripMenuItem_Click);
            // 
            // deleteToolStripMenuItem
            // 
            this.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem";
            resources.ApplyResources(this.deleteToolStripMenuItem, "deleteToolStripMenuItem");
            this.deleteToolStripMenuItem.Click += new System.EventHandler(this.deleteArchiveToolStripMenuItem_Click);
            // 
            // importArchivedDataToolStripMenuItem
            // 
            this.importArchivedDataToolStripMenuItem.Name = "importArchivedDataToolStripMenuItem";
            resources.ApplyResources(this.importArchivedDataToolStripMenuItem, "importArchivedDataToolStripMenuItem");
            this.importArchivedDataToolStripMenuItem.Click += new System.EventHandler(this.importArchivedDataToolStripMenuItem_Click);
            // 
            // removeImportedDataToolStripMenuItem
            // 
            this.removeImportedDataToolStripMenuItem.Name = "removeImportedDataToolStripMenuItem";
            resources.ApplyResources(this.removeImportedDataToolStripMenuItem, "removeImportedDataToolStripMenuItem");
            this.removeImportedDataToolStripMenuItem.Click += new System.EventHandler(this.removeImportedDataToolStripMenuItem_Click);
            // 
            // settingsToolStripMenuItem
            // 
            this.settingsToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.checkOnSaveToolStripMenuItem});
            this.settingsToolStripMenuItem.Name = "settingsToolStripMenuItem";
            resources.ApplyResources(this.settingsToolStripMenuItem, "settingsToolStripMenuItem");
            // 
            // checkOnSaveToolStripMenuItem
            // 
            this.checkOnSaveToolStripMenuItem.Checked = true;
            this.checkOnSaveToolStripMenuItem.CheckOnClick = true;
            this.checkOnSaveToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkOnSaveToolStripMenuItem.Name = "checkOnSaveToolStripMenuItem";
            resources.ApplyResources(this.checkOnSaveToolStripMenuItem, "checkOnSaveToolStripMenuItem");
            // 
            // helpToolStripMenuItem
            // 
            this.helpToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.indexToolStripMenuItem});
            this.helpToolStripMenuItem.Name = "helpToolStripMenuItem";
            resources.ApplyResources(this.helpToolStripMenuItem, "helpToolStripMenuItem");
            // 
            // indexToolStripMenuItem
            // 
            this.indexToolStripMenuItem.Name = "indexToolStripMenuItem";
            resources.ApplyResources(this.indexToolStripMenuItem, "indexToolStripMenuItem");
            this.indexToolStripMenuItem.Click += new System.EventHandler(this.indexToolStripMenuItem_Click);
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.channelsTabPage);
            this.tabControl1.Controls.Add(this.tabPageDetails);
            this.tabControl1.Controls.Add(this.archivesTabPage);
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Selected += new System.Windows.Forms.TabControlEventHandler(this.tabControl1_Selected);
            // 
            // channelsTabPage
            // 
            this.channelsTabPage.Controls.Add(this.splitContainer2);
            resources.ApplyResources(this.channelsTabPage, "channelsTabPage");
            this.channelsTabPage.Name = "channelsTabPage";
            this.channelsTabPage.UseVisualStyleBackColor = true;
            // 
            // tabPageDetails
            // 
            this.tabPageDetails.Controls.Add(this.splitContainer4);
            this.tabPageDetails.Controls.Add(this.toolStripDetails);
            resources.ApplyResources(this.tabPageDetails, "tabPageDetails");
            this.tabPageDetails.Name = "tabPageDetails";
            this.tabPageDetails.UseVisualStyleBackColor = true;
            // 
            // splitContainer4
            // 
            resources.ApplyResources(this.splitContainer4, "splitContainer4");
            this.splitContainer4.Name = "splitContainer4";
            this.splitContainer4.Panel1.Controls.Add(this.dataGridViewDetails);
            this.splitContainer4.Panel2.Controls.Add(this.propertyGridDetails);
            // 
            // dataGridViewDetails
            // 
            this.dataGridViewDetails.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            this.dataGridViewDetails.ContextMenuStrip = this.contextMenuStripDataGridView;
            resources.ApplyResources(this.dataGridViewDetails, "dataGridViewDetails");
            this.dataGridViewDetails.Name = "dataGridViewDetails";
            this.dataGridViewDetails.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect;
            this.dataGridViewDetails.ColumnHeaderMouseClick += new System.Windows.Forms.DataGridViewCellMouseEventHandler(this.dataGridViewDetails_ColumnHeaderMouseClick);
            this.dataGridViewDetails.SelectionChanged += new System.EventHandler(this.dataGridViewDetails_SelectionChanged);
            this.dataGridViewDetails.VisibleChanged += new System.EventHandler(this.dataGridViewDetails_VisibleChanged);
            // 
            // propertyGridDetails
            // 
            resources.ApplyResources(this.propertyGridDetails, "propertyGridDetails");
            this.propertyGridDetails.Name = "propertyGridDetails";
            // 
            // toolStripDetails
            // 
            this.toolStripDetails.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripDetails.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonVisibleColumns,
            this.toolStripSeparator3,
            this.toolStripLabel1,
            this.toolStripTextBoxFilterExpression,
            this.toolStripSeparator4,
            this.toolStripLabel2});
            resources.ApplyResources(this.toolStripDetails, "toolStripDetails");
            this.toolStripDetails.Name = "toolStripDetails";
            // 
            // toolStripButtonVisibleColumns
            // 
            this.toolStripButtonVisibleColumns.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            resources.ApplyResources(this.toolStripButtonVisibleColumns, "toolStripButtonVisibleColumns");
            this.toolStripButtonVisibleColumns.Name = "toolStripButtonVisibleColumns";
            this.toolStripButtonVisibleColumns.Click += new System.EventHandler(this.toolStripButtonVisibleColumns_Click);
            // 
            // toolStripSeparator3
            // 
            this.toolStripSeparator3.Name = "toolStripSeparator3";
            resources.ApplyResources(this.toolStripSeparator3, "toolStripSeparator3");
            // 
            // toolStripLabel1
            // 
            this.toolStripLabel1.Name = "toolStripLabel1";
            resources.ApplyResources(this.toolStripLabel1, "toolStripLabel1");
            // 
            // toolStripTextBoxFilterExpression
            // 
            resources.ApplyResources(this.toolStripTextBoxFilterExpression, "toolStripTextBoxFilterExpression");
            this.toolStripTextBoxFilterExpression.Name = "toolStripTextBoxFilterExpression";
            this.toolStripTextBoxFilterExpression.TextChanged += new System.EventHandler(this.toolStripTextBoxFilterExpression_TextChanged);
            // 
            // archivesTabPage
            // 
            this.archivesTabPage.Controls.Add(this.splitContainer3);
            resources.ApplyResources(this.archivesTabPage, "archivesTabPage");
            this.archivesTabPage.Name = "archivesTabPage";
            this.archivesTabPage.UseVisualStyleBackColor = true;
            // 
            // splitContainer3
            // 
            resources.ApplyResources(this.splitContainer3, "splitContainer3");
            this.splitContainer3.Name = "splitContainer3";
            this.splitContainer3.Panel1.Controls.Add(this.archiveTreeView);
            this.splitContainer3.Panel2.Controls.Add(this.archivePropertyGrid);
            // 
            // archiveTreeView
            // 
            this.archiveTreeView.ContextMenuStrip = this.archiveContextMenuStrip;
            resources.ApplyResources(this.archiveTreeView, "archiveTreeView");
            this.archiveTreeView.Name = "archiveTreeView";
            this.archiveTreeView.ShowRootLines = false;
            // 
            // archiveContextMenuStrip
            // 
            resources.ApplyResources(this.archiveContextMenuStrip, "archiveContextMenuStrip");
            this.archiveContextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.createNewArchiveToolStripMenuItem});
            this.archiveContextMenuStrip.Name = "archiveContextMenuStrip";
            // 
            // createNewArchiveToolStripMenuItem
            // 
            resources.ApplyResources(this.createNewArchiveToolStripMenuItem, "createNewArchiveToolStripMenuItem");
            this.createNewArchiveToolStripMenuItem.Name = "createNewArchiveToolStripMenuItem";
            this.createNewArchiveToolStripMenuItem.Click += new System.EventHandler(this.createNewArchiveToolStripMenuItem_Click);
            // 
            // archivePropertyGrid
            // 
            resources.ApplyResources(this.archivePropertyGrid, "archivePropertyGrid");
            this.archivePropertyGrid.Name = "archivePropertyGrid";
            this.archivePropertyGrid.PropertySort = System.Windows.Forms.PropertySort.Categorized;
            // 
            // delVarContextMenuStrip
            // 
            this.delVarContextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.removeChannelToolStripMenuItem});
            this.delVarContextMenuStrip.Name = "delVarContextMenuStrip";
            resources.ApplyResources(this.delVarContextMenuStrip, "delVarContextMenuStrip");
            // 
            // removeChannelToolStripMenuItem
            // 
            this.removeChannelToolStripMenuItem.Name = "removeChannelToolStripMenuItem";
            resources.ApplyResources(this.removeChannelToolStripMenuItem, "removeChannelToolStripMenuItem");
            this.removeChannelToolStripMenuItem.Click += new System.EventHandler(this.removeChannelToolStripMenuItem_Click);
            // 
            // delArchiveContextMenuStrip
            // 
            this.delArchiveContextMenuStrip.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.emptyArchiveToolStripMenuItem,
            this.deleteArchiveToolStripMenuItem});
            this.delArchiveContextMenuStrip.Name = "contextMenuStrip1";
            resources.ApplyResources(this.delArchiveContextMenuStrip, "delArchiveContextMenuStrip");
            // 
            // emptyArchiveToolStripMenuItem
            // 
            this.emptyArchiveToolStripMenuItem.Name = "emptyArchiveToolStripMenuItem";
            resources.ApplyResources(this.emptyArchiveToolStripMenuItem, "emptyArchiveToolStripMenuItem");
            this.emptyArchiveToolStripMenuItem.Click += new System.EventHandler(this.emptyArchiveToolStripMenuItem_Click);
            // 
            // deleteArchiveToolStripMenuItem
            // 
            this.deleteArchiveToolStripMenuItem.Name = "deleteArchiveToolStripMenuItem";
            resources.ApplyResources(this.deleteArchiveToolStripMenuItem, "deleteArchiveToolStripMenuItem");
            this.deleteArchiveToolStripMenuItem.Click += new System.EventHandler(this.deleteArchiveToolStripMenuItem_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            resources.ApplyResources(this.toolStripSeparator4, "toolStripSeparator4");
            // 
            // toolStripLabel2
            // 
            this.toolStripLabel2.Name = "toolStripLabel2";
            resources.ApplyResources(this.toolStripLabel2, "toolStripLabel2");
            // 
            // contextMenuStripDataGridView
            // 
            this.contextMenuStripDataGridView.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.pasteAsNameToolStripMenuItem,
            this.pasteAsUnitToolStripMenuItem});
            this.contextMenuStripDataGridView.Name = "contextMenuStripDataGridView";
            resources.ApplyResources(this.contextMenuStripDataGridView, "contextMenuStripDataGridView");
            // 
            // pasteAsNameToolStripMenuItem
            // 
            this.pasteAsNameToolStripMenuItem.Name = "pasteAsNameToolStripMenuItem";
            resources.ApplyResources(this.pasteAsNameToolStripMenuItem, "pasteAsNameToolStripMenuItem");
            this.pasteAsNameToolStripMenuItem.Click += new System.EventHandler(this.pasteAsNameToolStripMenuItem_Click);
            // 
            // pasteAsUnitToolStripMenuItem
            // 
            this.pasteAsUnitToolStripMenuItem.Name = "pasteAsUnitToolStripMenuItem";
            resources.ApplyResources(this.pasteAsUnitToolStripMenuItem, "pasteAsUnitToolStripMenuItem");
            this.pasteAsUnitToolStripMenuItem.Click += new System.EventHandler(this.pasteAsUnitToolStripMenuItem_Click);
            // 
            // varTreeView
            // 
            this.varTreeView.ContextMenuStrip = this.variableContextMenuStrip;
            resources.ApplyResources(this.varTreeView, "varTreeView");
            this.varTreeView.HideSelection = false;
            this.varTreeView.Name = "varTreeView";
            this.varTreeView.SelectedNodes = ((List<TreeNode>)(resources.GetObject("varTreeView.SelectedNodes")));
            this.varTreeView.ShowRootLines = false;
            // 
            // MainForm
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.menuStrip);
            this.MainMenuStrip = this.menuStrip;
            this.Name = "MainForm";
            this.splitContainer2.Panel1.ResumeLayout(false);
            this.splitContainer2.Panel2.ResumeLayout(false);
            this.splitContainer2.ResumeLayout(false);
            this.variableContextMenuStrip.ResumeLayout(false);
            this.menuStrip.ResumeLayout(false);
            this.menuStrip.PerformLayout();
            this.tabControl1.ResumeLayout(false);
            this.channelsTabPage.ResumeLayout(false);
            this.tabPageDetails.ResumeLayout(false);
            this.tabPageDetails.PerformLayout();
            this.splitContainer4.Panel1.ResumeLayout(false);
            this.splitContainer4.Panel2.ResumeLayout(false);
            this.splitContainer4.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridViewDetails)).EndInit();
            this.toolStripDetails.ResumeLayout(false);
            this.toolStripDetails.PerformLayout();
            this.archivesTabPage.ResumeLayout(false);
            this.splitContainer3.Panel1.ResumeLayout(false);
            this.splitContainer3.Panel2.ResumeLayout(false);
            this.splitContainer3.ResumeLayout(false);
            this.archiveContextMenuStrip.ResumeLayout(false);
            this.delVarContextMenuStrip.ResumeLayout(false);
            this.delArchiveContextMenuStrip.ResumeLayout(false);
            this.contextMenuStripDataGridView.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
