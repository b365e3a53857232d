/*
 * Writes configuration through the module libraries and reads it back, either directly through the
 * data sets and the recording system or by opening the editor and viewer forms on it. All tests
 * share the fixture's runtime process and temporary folder, and most of them work in a subfolder
 * of their own. The editor tests go through RecorderEditor, which prepares the environment
 * variable and registry key before the form is created and restores them afterwards. The viewer
 * test sets the same variable itself. Private form fields and protected control methods are
 * reached through reflection, so the UI is driven without real input.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Velvibex.GaldaTia.Mds;
using Velvibex.GaldaTia.Mds.Common;
using Xunit;
using Mrs = Velvibex.GaldaTia.Ms.Common;

namespace VelvibexGaldaTiaMds.Tests
{
    /// <summary>The configuration files the modules write are read back: config.cfg (030 → 034), mrsConfig.xml (035), a layout (034).</summary>
    public class ConfigTests : IClassFixture<RuntimeFixture>
    {
        /// <summary>
        /// The class fixture gives every test here the same instance, so file and folder names used
        /// inside its Folder must not collide between tests.
        /// </summary>
        readonly RuntimeFixture runtime;
        public ConfigTests(RuntimeFixture runtime) { this.runtime = runtime; }

        /// <summary>runs act on the recorder editor's main window, opened on the configuration in folder as the module opens
        /// it (the configuration path and the registry key that it reads set first), then closes it and undoes those settings</summary>
        static void RecorderEditor(string folder, Action<Assembly, Form> act)
        {
            // Recorded so that finally deletes the key only when this call created it, and leaves
            // a key that already existed untouched.
            bool newKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(@"Software\VelviBex") == null;
            // Close releases the handle from CreateSubKey at once; the handle itself is not used.
            if (newKey) Microsoft.Win32.Registry.CurrentUser.CreateSubKey(@"Software\VelviBex").Close();
            // Saved so that finally can put it back if the editor changes the working directory,
            // because later tests resolve relative paths against it.
            string cwd = Environment.CurrentDirectory;
            // Set before the form is created, so its construction already sees the folder.
            Environment.SetEnvironmentVariable("GALDATIA_CONFIGPATH", folder);
            try
            {
                Assembly editor = Assembly.Load("gp10mrsd");
                // The using block disposes the form before finally runs, so the settings are
                // undone only after the window is gone, even when act throws.
                using (var form = (Form)Activator.CreateInstance(editor.GetType("Velvibex.GaldaTia.Mrs.Gui.MainForm")))
                    act(editor, form);
            }
            finally
            {
                Environment.CurrentDirectory = cwd;
                // Passing null removes the variable from the process environment instead of
                // leaving it empty.
                Environment.SetEnvironmentVariable("GALDATIA_CONFIGPATH", null);
                if (newKey) Microsoft.Win32.Registry.CurrentUser.DeleteSubKey(@"Software\VelviBex");
            }
        }

        [Fact]
        public void SettingsWrittenByTheDialogAreReadByMeasurementView()
        {
            string file = Path.Combine(runtime.Folder, "config.cfg");
            var written = new MdsDConfigDb();
            // Arguments by position: a new row Guid, the frame type, a flag, the load mode, an
            // empty string, the layout file name, the system group and a last string. The asserts
            // below check four of them.
            written.MdsDConfig.AddMdsDConfigRow(Guid.NewGuid(), FrameType.NoFrame, false, LoadConfigType.LoadConfigUri, "", "layout003.xml", "MdsCmd", "Overview");
            written.WriteXml(file);

            var read = new MdsDConfigDb();
            // A new data set reads the file, so a column that did not survive the XML round trip
            // would come back with another value and fail an assert.
            read.ReadXml(file);

            Assert.Equal(FrameType.NoFrame, read.MdsDConfig[0].FrameType);
            Assert.Equal(LoadConfigType.LoadConfigUri, read.MdsDConfig[0].LoadConfigType);
            Assert.Equal("layout003.xml", read.MdsDConfig[0].LoadConfigUri);
            Assert.Equal("MdsCmd", read.MdsDConfig[0].SystemGroup);
            // Besides the four columns asserted one by one, DeepEquals is given the read and
            // written data sets as a whole and must return true.
            Assert.True(Velvibex.GaldaTia.Ms.Common.ExtensionMethods.DeepEquals(read, written));
        }

        [Fact]
        public void RecorderConfigurationIsSavedAndLoaded()
        {
            string folder = Path.Combine(runtime.Folder, "mrs");
            Directory.CreateDirectory(folder);
            // Null and true are passed here as in the other tests of this class. The live recorder
            // test passes a connection and false instead.
            var mrs = new Mrs.MeasurementRecordingSystem(folder, null, true);
            // The full path of the archive is given here, yet the loaded archive must report just
            // Archive.gdf as its DataUri.
            var ring = mrs.CreateRingBuffer("Archive", "", Path.Combine(folder, "Archive.gdf"), TimeSpan.FromSeconds(1), 1073741824);
            var variable = mrs.AddVariable(ring, "Plant:Temp", typeof(double));
            variable.Unit = "°C";
            variable.MaxDisplayValue = 120;
            // HasChanged must be true before saving, and false on a freshly loaded copy until an
            // edit such as the Unit change at the end.
            Assert.True(mrs.HasChanged);
            mrs.SaveCurrentConfig();

            // The static Load reads the saved folder into a second instance; all later asserts
            // look only at that copy.
            var loaded = Mrs.MeasurementRecordingSystem.Load(folder, null, true);

            Assert.False(loaded.HasChanged);
            Assert.Equal("Archive.gdf", loaded.Archives.Single().DataUri);
            Assert.Equal(1073741824, ((Mrs.RingBufferArchive)loaded.Archives.Single()).Size);
            // Assert.Same checks identity: the loaded variable must refer to the loaded archive
            // object itself, not to an equal copy.
            Assert.Same(loaded.Archives[0], loaded.Variables.Single().Archive);
            Assert.Equal(120, loaded.Variables[0].MaxDisplayValue);
            loaded.Variables[0].Unit = "K";
            Assert.True(loaded.HasChanged);
        }

        [Fact]
        public void ChannelSelectionReadsTheRecorderFolderAboveABackslashModulePath()
        {
            string rec = Path.Combine(runtime.Folder, "Rec");
            Directory.CreateDirectory(rec);
            var mrs = new Mrs.MeasurementRecordingSystem(rec, null, true);
            var ring = mrs.CreateRingBuffer("Recorder", "", Path.Combine(rec, "rec.gdf"), TimeSpan.FromSeconds(1), Mrs.GdfArchive.HeaderLength + 10 * 19);
            mrs.AddVariable(ring, "Plant:Temp", typeof(double));
            // The ring buffer is opened and closed before saving, so the folder holds its archive
            // file as well as the configuration.
            ring.Open();
            ring.Close();
            mrs.SaveCurrentConfig();

            // The form is given the mds subfolder with backslashes and a trailing backslash, as a
            // module path. It must still read the recorder configuration one level up in Rec and
            // show its one archive, Recorder, as the only root node.
            using (var form = new VarSelectionForm(Path.Combine(rec, "mds").Replace('/', '\\') + "\\"))
                Assert.Equal("Recorder", form.treeView.Nodes.Cast<TreeNode>().Single().Text);
        }

        [Fact]
        public void ChartSavesTheExtraArchiveItLoaded()
        {
            string extra = Path.Combine(runtime.Folder, "extra.gdf");
            var mrs = new Mrs.MeasurementRecordingSystem(runtime.Folder, null, true);
            var ring = mrs.CreateRingBuffer("Extra", "", extra, TimeSpan.FromSeconds(1), Mrs.GdfArchive.HeaderLength + 10 * 19);
            mrs.AddVariable(ring, "Plant:Temp", typeof(double));
            ring.Open();
            ring.Close();
            var layout = new MdsConfigDb();
            // Positional arguments: the row Guid, the title, 500, a flag, a time window from ten
            // minutes ago to now, and further settings. This test depends only on the Guid and the
            // additional archive linked next.
            var row = layout.ChartControl.AddChartControlRow(Guid.NewGuid(), "Extra", 500, false, DateTime.Now.AddMinutes(-10), DateTime.Now, false, 150, true, false, AxesPosition.Left, true);
            // Links extra.gdf to this chart row; SaveConfig must write the same path back out.
            layout.AdditionalArchive.AddAdditionalArchiveRow(row, extra);
            // The static CurrentInstance is set to a connection under the viewer's module name
            // before the chart is created, and disconnected in finally.
            GaldaTiaInterface.CurrentInstance = runtime.Connect("MeasurementView");
            try
            {
                using (var chart = new ChartControl(Path.Combine(runtime.Folder, "mds").Replace('/', '\\') + "\\"))
                {
                    // The chart is picked out of the layout by its row Guid.
                    chart.LoadConfig(layout, row.Guid, 1);
                    var saved = new MdsConfigDb();
                    chart.SaveConfig(saved);
                    // The saved path must equal the full path that was loaded, not only its file
                    // name.
                    Assert.Equal(extra, saved.AdditionalArchive[0].Uri);
                }
            }
            finally { GaldaTiaInterface.CurrentInstance.DisconnectFromGp(); }
        }

        [Fact]
        public void EnterOnTheLastChannelOfTheRecorderEditorsDetailsGridAddsNoChannel()
        {
            string folder = Path.Combine(runtime.Folder, "mrsd");
            Directory.CreateDirectory(folder);
            var saved = new Mrs.MeasurementRecordingSystem(folder, null, true);
            var ring = saved.CreateRingBuffer("Archive", "", Path.Combine(folder, "Archive.gdf"), TimeSpan.FromSeconds(1), 1073741824);
            saved.AddVariable(ring, "Plant:Temp", typeof(double));
            // Two variables, so row index 1 in the details grid is the last channel.
            saved.AddVariable(ring, "Plant:Level", typeof(int));
            saved.SaveCurrentConfig();
            RecorderEditor(folder, (editor, form) =>
            {
                Type type = form.GetType();
                Func<string, object> field = name => type.GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
                // Shown so the grid has window handles and can take focus and begin an edit; the
                // tab switch brings the details page to the front.
                form.Show();
                ((TabControl)field("tabControl1")).SelectedTab = (TabPage)field("tabPageDetails");
                var grid = (DataGridView)field("dataGridViewDetails");
                grid.Focus();
                grid.CurrentCell = grid.Rows[1].Cells["Unit"];
                grid.BeginEdit(true);
                grid.EditingControl.Text = "K";
                // ProcessDialogKey is protected, so it is invoked through reflection with Enter,
                // as the keyboard would. This commits the edit on the last row.
                typeof(DataGridView).GetMethod("ProcessDialogKey", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(grid, new object[] { Keys.Enter });
                // Pumps the message queue so that work the key press queued runs before the
                // asserts.
                Application.DoEvents();
                var mrs = (Mrs.MeasurementRecordingSystem)field("mrs");
                // The edited unit must reach the form's private recording system, and the grid
                // must still hold exactly the two saved variables.
                Assert.Equal("K", mrs.Variables[1].Unit);
                Assert.Equal(2, grid.Rows.Count);
            });
        }

        [Fact]
        public void ImportListsEachSwapFileOnlyUnderItsOwnTable()
        {
            string folder = Path.Combine(runtime.Folder, "mrsimport");
            Directory.CreateDirectory(folder);
            var saved = new Mrs.MeasurementRecordingSystem(folder, null, true);
            // Data is a prefix of Data2, so matching file names on the table name alone would also
            // list Data2's file under Data.
            saved.CreateSqlArchive("Data", "", "Data", TimeSpan.FromSeconds(1), "");
            saved.CreateSqlArchive("Data2", "", "Data2", TimeSpan.FromSeconds(1), "");
            saved.SaveCurrentConfig();
            // File names are the table name, an underscore, then start and end times.
            File.WriteAllBytes(Path.Combine(folder, "Data_2024-01-01 00.00.00_2024-01-01 01.00.00.dat"), new byte[19]);
            File.WriteAllBytes(Path.Combine(folder, "Data2_2024-01-01 00.00.00_2024-01-01 01.00.00.dat"), new byte[19]);
            RecorderEditor(folder, (editor, form) =>
            {
                // The import form receives the main form as its constructor argument. Its list box
                // is read through reflection without the form being shown.
                using (var import = (Form)Activator.CreateInstance(editor.GetType("Velvibex.GaldaTia.Mrs.Gui.ImportForm"), form))
                {
                    var items = ((ListBox)import.GetType().GetField("listBox1", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(import)).Items.Cast<object>().ToList();
                    Func<object, string, string> property = (item, name) => (string)item.GetType().GetProperty(name).GetValue(item);
                    Assert.NotEmpty(items);
                    // Each listed item's file name must begin with its own DataUri plus an
                    // underscore. Data2_… begins with Data2_ but not with Data_, so the underscore
                    // keeps Data2's file away from Data.
                    Assert.All(items, item => Assert.StartsWith(property(item, "DataUri") + "_", Path.GetFileName(property(item, "FileUri"))));
                }
            });
        }

        [Fact]
        public void RightClickOnAnArchiveMakesItTheOneTheArchiveMenuActsOn()
        {
            string folder = Path.Combine(runtime.Folder, "mrsclick");
            Directory.CreateDirectory(folder);
            var saved = new Mrs.MeasurementRecordingSystem(folder, null, true);
            saved.CreateRingBuffer("First", "", Path.Combine(folder, "First.gdf"), TimeSpan.FromSeconds(1), 1073741824);
            saved.CreateRingBuffer("Second", "", Path.Combine(folder, "Second.gdf"), TimeSpan.FromSeconds(1), 1073741824);
            saved.SaveCurrentConfig();
            RecorderEditor(folder, (editor, form) =>
            {
                Type type = form.GetType();
                form.Show();
                var tree = (TreeView)type.GetField("archiveTreeView", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form);
                // Node 0, First, is selected before the click so that the assert can only pass if
                // the click moves the selection.
                tree.SelectedNode = tree.Nodes[0];
                // The protected OnNodeMouseClick is raised for node 1 with the right button; the
                // selection must move to Second.
                typeof(TreeView).GetMethod("OnNodeMouseClick", BindingFlags.Instance | BindingFlags.NonPublic)
                    .Invoke(tree, new object[] { new TreeNodeMouseClickEventArgs(tree.Nodes[1], MouseButtons.Right, 1, 0, 0) });
                Assert.Equal("Second", tree.SelectedNode.Text);
            });
        }

        [Fact]
        public void MeasurementViewOpensItsLayoutWithAChartOfTheArchive()
        {
            string meas = Path.Combine(runtime.Folder, "meas");
            string mds = Path.Combine(meas, "mds");
            Directory.CreateDirectory(mds);
            var mrs = new Mrs.MeasurementRecordingSystem(meas, null, true);
            var ring = mrs.CreateRingBuffer("Ring", "", Path.Combine(meas, "ring.gdf"), TimeSpan.FromSeconds(1), Mrs.GdfArchive.HeaderLength + 1000 * 19);
            var variable = mrs.AddVariable(ring, "Plant:Temp", typeof(double));
            // Writes 0 to 199 at one-second steps from five minutes ago in UTC. The value 150.0,
            // which the wait loop and the assert look for, lies at start plus 150 s.
            var start = DateTime.UtcNow.AddMinutes(-5);
            ring.Open();
            for (int i = 0; i < 200; i++)
                ring.Write(variable, (double)i, start.AddSeconds(i), Mrs.VariableFlags.None);
            ring.Close();
            mrs.SaveCurrentConfig();

            var layout = new MdsConfigDb();
            Guid chartGuid = Guid.NewGuid();
            var mdsRow = layout.Mds.NewMdsRow();
            // FirstControlGuid ties the window's row to the chart row added next under chartGuid.
            mdsRow.Guid = Guid.NewGuid(); mdsRow.Height = 500; mdsRow.Width = 700; mdsRow.Location = new Point(0, 0); mdsRow.ConfigVersion = 1; mdsRow.FirstControlGuid = chartGuid;
            layout.Mds.AddMdsRow(mdsRow);
            var chartRow = layout.ChartControl.AddChartControlRow(chartGuid, "Temperature", 500, false, DateTime.Now.AddMinutes(-10), DateTime.Now, false, 150, true, false, AxesPosition.Left, true);
            // The series links the chart to the recorded variable through its Guid.
            layout.Series.AddSeriesRow(chartRow, variable.Guid, -1);
            layout.WriteXml(Path.Combine(mds, "layout000.xml"));
            var settings = new MdsDConfigDb();
            // Names layout000.xml as the layout to load; the window title asserted later ends with
            // this file name.
            settings.MdsDConfig.AddMdsDConfigRow(Guid.NewGuid(), FrameType.ThinFrame, true, LoadConfigType.LoadConfigUri, "", "layout000.xml", "", "");
            settings.WriteXml(Path.Combine(mds, "config.cfg"));

            // the module folder as the runtime gives it on Windows (MONO_IOMAP maps it)
            Environment.SetEnvironmentVariable("GALDATIA_CONFIGPATH", mds.Replace('/', '\\') + "\\");
            // The viewer's main form type is loaded by full name from the gp10mdsr assembly.
            Type mainFormType = Assembly.Load("gp10mdsr").GetType("Velvibex.GaldaTia.Mds.Gui.MainForm");
            var form = (Form)Activator.CreateInstance(mainFormType);
            try
            {
                form.Show();
                var chart = form.Controls.OfType<ChartControl>().Single();
                var tChart = (Steema.TeeChart.TChart)typeof(ChartControl).GetField("tChart1", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(chart);
                // Data arrive after Show returns, so the UI thread is pumped every 50 ms, at most
                // 400 times (about 20 s), until the first series holds 150.0.
                for (int i = 0; i < 400 && (tChart.Series.Count == 0 || !tChart.Series[0].YValues.Contains(150.0)); i++)
                {
                    Application.DoEvents();
                    System.Threading.Thread.Sleep(50);
                }
                Assert.Equal("MeasurementView - layout000.xml", form.Text);
                Assert.Equal("Temperature", chart.Title);
                Assert.Contains(150.0, tChart.Series[0].YValues);
            }
            finally
            {
                // Disposing the form and clearing the variable in finally keeps a failed assert
                // from leaking either into later tests.
                form.Dispose();
                Environment.SetEnvironmentVariable("GALDATIA_CONFIGPATH", null);
            }
        }
    }
}
