using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace Velvibex.GaldaTia.Mds
{
    public partial class DataSourcesForm : Form
    {
        private OpenFileDialog fileDialog = new OpenFileDialog();
        private ArchiveOptions[] oldOptions;

        public DataSourcesForm()
        {
            InitializeComponent();

            Closing += DataSourcesForm_Closing;

            fileDialog.Filter = "Velvibex Data File (*.gdf)|*.gdf";
        }

        private void addButton_Click(object sender, EventArgs e)
        {
            if (fileDialog.ShowDialog() == DialogResult.OK)
                AddArchive(fileDialog.FileName);
        }

        internal void AddArchive(string path)
        {
            if (listBox.Items.Cast<ArchiveOptions>().Any(o => o.Uri == path))
            {
                MessageBox.Show(Resource.ResourceManager.GetString("MBoxDataSourceAlreadyAdded"), "", MessageBoxButtons.OK);
                return;
            }
            listBox.Items.Add(new ArchiveOptions(path, 200));
        }

        private void removeButton_Click(object sender, EventArgs e)
        {
            if (listBox.SelectedIndex >= 0)
                listBox.Items.RemoveAt(listBox.SelectedIndex);
        }

        private void refreshButton_Click(object sender, EventArgs e)
        {
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.OK;
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
        }

        public new DialogResult ShowDialog()
        {
            oldOptions = new ArchiveOptions[listBox.Items.Count];
            for (int i = 0; i < oldOptions.Length; i++)
            {
                oldOptions[i] = (ArchiveOptions)listBox.Items[i];
            }
            return base.ShowDialog();
        }

        void DataSourcesForm_Closing(object sender, CancelEventArgs e)
        {
            if (DialogResult != DialogResult.OK)
            {
                listBox.Items.Clear();
                foreach (var opt in oldOptions)
                {
                    listBox.Items.Add(opt);
                }
            }
        }
    }

    struct ArchiveOptions
    {
        public string Uri { get; private set; }
        public int RefreshInterval { get; private set; }

        internal ArchiveOptions(string uri, int refreshInterval)
            : this()
        {
            Uri = uri;
            RefreshInterval = refreshInterval;
        }

        public override string ToString()
        {
            return Uri;
        }
    }
}
