/*
 * Builds a settings dialog that is shown only after the current user's module rights include read
 * access; the user may log in again or quit. It fills the group and module lists from the
 * connected service, then restores the saved choices from the first config row. The load-type
 * handler is attached before those choices are restored so that setting the index also enables or
 * disables the URI controls. OK compares the old and new system group, rewrites the config as a
 * single row and exits; the connection is closed when the form is disposed.
 */
using System;
using System.Data;
using System.IO;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using Velvibex.GaldaTia.Mds.Common;
using Velvibex.GaldaTia.GpClientIntf;
using Microsoft.Win32;

namespace Velvibex.GaldaTia.Mds.Gui
{
    public partial class MainForm : Form
    {
        private const string OLD_CONFIG_NAME = "config.xml";
        private const string CONFIG_NAME = "config.cfg";
        private ApplicationIntf gp = new ApplicationIntf();
        private OpenFileDialog openFileDialog = new OpenFileDialog { DefaultExt = "xml", Filter = "*.xml|*.xml" };
        private MdsDConfigDb config = new MdsDConfigDb();
        private Guid guid = Guid.NewGuid();
        private string lastSavedUri = "";

        public MainForm()
        {
            // Builds a mask of the low n bits, where n is the number of Rights members: with n =
            // 3, ~0 is -1, >> 3 stays -1, << 3 gives ...11111000, and ~ leaves 7.
            uint modRights = (uint)(~(~0 >> (int)Enum.GetValues(typeof(Rights)).Length << (int)Enum.GetValues(typeof(Rights)).Length));
            Rights modRightsEnum;
            // The registry value is read as a culture LCID, so the Software\VelviBex key and its
            // LanguageD value must exist before the form is built.
            CultureInfo ci = new CultureInfo((int)Registry.CurrentUser.OpenSubKey("Software").OpenSubKey("VelviBex").GetValue("LanguageD"));

            // The UI culture is set before InitializeComponent so that the resource manager loads
            // the localized control texts.
            Thread.CurrentThread.CurrentUICulture = ci;

            InitializeComponent();

            gp.ConnectToGp();

            modRightsEnum = (Rights)((int)(gp.ModuleRights & modRights));
            // Repeats until the masked rights include CanRead; each Yes reopens the login dialog
            // and reads the rights again.
            while ((modRightsEnum & Rights.CanRead) != Rights.CanRead)
            {
                if (MessageBox.Show(Resource.ResourceManager.GetString("StartUpDenied"), this.Text, MessageBoxButtons.YesNo) == DialogResult.Yes)
                {
                    gp.ShowLoginDialog(this);
                    modRightsEnum = (Rights)((int)(gp.ModuleRights & modRights));
                }
                else
                {
                    gp.DisconnectFromGp();

                    // Exiting from Load rather than here lets the constructor finish, so
                    // Application.Run still gets a form and then shuts down as soon as it loads.
                    this.Load += delegate
                    {
                        Application.Exit();
                    };

                    // Leaves before the Disposed handler is attached and before any lists are
                    // filled.
                    return;
                }
            }
           
            this.Disposed += new EventHandler(MainForm_Disposed);

            openFileDialog.InitialDirectory = gp.ConfigPath;

            sysGroupComboBox.Items.AddRange(gp.GetGroupItemsDataSet().Tables["Group"].Select().GroupsToObjectArray());
            // SelectedIndex 0 requires at least one group row; the same holds for the visible
            // modules below.
            sysGroupComboBox.SelectedIndex = 0;

            moduleComboBox.Items.AddRange(gp.GetModuleItemsDataSet().Tables["Module"].Select("isvisible = 'True'").ModulesToObjectArray());
            moduleComboBox.SelectedIndex = 0;

            loadConfigComboBox.SelectedIndexChanged += new EventHandler(loadConfigComboBox_SelectedIndexChanged);

            // config.cfg takes precedence over config.xml; saving always writes config.cfg, so an
            // old file is carried over on the first OK.
            if (File.Exists(Path.Combine(gp.ConfigPath, CONFIG_NAME)))
            {
                using (XmlReader reader = XmlReader.Create(Path.Combine(gp.ConfigPath, CONFIG_NAME), new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null }))
                {
                    config.ReadXml(reader);
                }
            }
            else
                if (File.Exists(Path.Combine(gp.ConfigPath, OLD_CONFIG_NAME)))
            {
                using (XmlReader reader = XmlReader.Create(Path.Combine(gp.ConfigPath, OLD_CONFIG_NAME), new XmlReaderSettings { DtdProcessing = DtdProcessing.Ignore, XmlResolver = null }))
                {
                    config.ReadXml(reader);
                }
            }
            else
            {
                // With no config file, the frame index 2 and load type index 1 become the
                // defaults, and the guid stays the newly generated one.
                frameComboBox.SelectedIndex = 2;
                loadConfigComboBox.SelectedIndex = 1;
                return;
            }

            if (config.MdsDConfig.Count > 0)
            {
                // Keeping the stored guid means later saves reuse the same identifier.
                guid = config.MdsDConfig[0].Guid;
                frameComboBox.SelectedIndex = (int)config.MdsDConfig[0].FrameType;
                menuCheckBox.Checked = config.MdsDConfig[0].MenuVisible;
                loadConfigComboBox.SelectedIndex = (int)config.MdsDConfig[0].LoadConfigType;
                lastSavedUri = config.MdsDConfig[0].LastSavedUri ?? "";
                loadConfigUriTextBox.Text = config.MdsDConfig[0].LoadConfigUri;
                sysGroupComboBox.SelectedItem = config.MdsDConfig[0].SystemGroup;
                moduleComboBox.SelectedItem = config.MdsDConfig[0].ChangeToModule;
            }

        }

        /// <summary>
        /// Only load type index 2 uses a chosen file, so the URI box and browse button are enabled
        /// just for that choice.
        /// </summary>
        void loadConfigComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (loadConfigComboBox.SelectedIndex == 2)
            {
                loadConfigUriTextBox.Enabled = true;
                selectConfigButton.Enabled = true;
            }
            else
            {
                loadConfigUriTextBox.Enabled = false;
                selectConfigButton.Enabled = false;
            }
        }

        private void MainForm_Disposed(object sender, EventArgs e)
        {
            gp.DisconnectFromGp();
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            string sysGroup = sysGroupComboBox.SelectedItem.ToString();

            // UseCommandGroup is called only when the group changes; with no stored row the old
            // group is empty, and an empty new group makes no call.
            if (config.MdsDConfig.Rows.Count > 0)
            {
                string oldSysGroup = config.MdsDConfig[0].SystemGroup;
                if (sysGroup != oldSysGroup)
                {
                    gp.UseCommandGroup(oldSysGroup, sysGroup);
                }
            }
            else
            {
                if (sysGroup != String.Empty)
                {
                    gp.UseCommandGroup(String.Empty, sysGroup);
                }
            }

            // Clearing first keeps the written config at exactly one row.
            config.Clear();

            config.MdsDConfig.AddMdsDConfigRow(guid, (FrameType)frameComboBox.SelectedIndex, menuCheckBox.Checked, (LoadConfigType)loadConfigComboBox.SelectedIndex,
                lastSavedUri, loadConfigUriTextBox.Text, sysGroup, moduleComboBox.SelectedItem.ToString());

            config.WriteXml(Path.Combine(gp.ConfigPath, CONFIG_NAME));

            Application.Exit();
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            Application.Exit();
        }

        private void selectConfigButton_Click(object sender, EventArgs e)
        {
            if (openFileDialog.ShowDialog() == DialogResult.OK)
            {
                string filename = Path.GetFileName(openFileDialog.FileName);

                // Files chosen outside the config path (a case-insensitive prefix test) are copied
                // into it; only the bare file name is kept, so the stored URI is relative to that
                // folder.
                if (!openFileDialog.FileName.StartsWith(gp.ConfigPath, StringComparison.OrdinalIgnoreCase))
                {
                    if (!File.Exists(Path.Combine(gp.ConfigPath, filename)))
                    {
                        File.Copy(openFileDialog.FileName, Path.Combine(gp.ConfigPath, filename));
                    }
                    else
                    {
                        // An existing file with the same name is not overwritten, and the URI box
                        // keeps its old value.
                        MessageBox.Show(Resource.ResourceManager.GetString("MBoxMdsRConfigNameAlreadyExists"));
                        return;
                    }
                }
                loadConfigUriTextBox.Text = filename;
            }
        }
    }

    /// <summary>
    /// Both helpers turn the rows into their "name" values in row order, for use as combo box
    /// items.
    /// </summary>
    static class ExtensionMethods
    {
        internal static object[] GroupsToObjectArray(this DataRow[] dataRows)
        {
            object[] rv = new object[dataRows.Length];
            for (int i = 0; i < dataRows.Length; i++)
            {
                    rv[i] = dataRows[i]["name"];
            }
            return rv;
        }
        internal static object[] ModulesToObjectArray(this DataRow[] dataRows)
        {
            object[] rv = new object[dataRows.Length];
            for (int i = 0; i < dataRows.Length; i++)
            {
                    rv[i] = dataRows[i]["name"];
            }
            return rv;
        }
    }
}
