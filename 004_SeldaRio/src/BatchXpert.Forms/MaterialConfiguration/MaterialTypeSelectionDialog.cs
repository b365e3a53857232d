using System;
using System.Data;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace SeldaRio.BatchXpert.Forms.MaterialConfiguration
{
    /// <summary>
    /// Lets the user choose a material type of the material database (number, name, base material). SelectedValue is
    /// the chosen type's NO.
    /// </summary>
    public class MaterialTypeSelectionDialog : Form
    {
        private readonly NonUnselectableListView _ListView = new NonUnselectableListView
        {
            View = View.Details, FullRowSelect = true, HideSelection = false, MultiSelect = false
        };

        public MaterialTypeSelectionDialog(MaterialConfig MaterialConfig)
        {
            // The data set is read from the database when nobody has read it yet.
            if (MaterialConfig.DataSet.M_MATERIAL_TYPE.Count == 0)
                MaterialConfig.Load();
            string text = SelectionDialogLayout.TextField(MaterialConfig);
            _ListView.Columns.Add("No", 60);
            _ListView.Columns.Add("Material Type", 160);
            _ListView.Columns.Add("Base Material", 140);
            foreach (MaterialDataSet.M_MATERIAL_TYPERow type in MaterialConfig.DataSet.M_MATERIAL_TYPE.Select(null, "NO"))
            {
                var item = new ListViewItem(type.NO.ToString()) { Tag = type };
                item.SubItems.Add(type[text].ToString());
                item.SubItems.Add(type.M_MATERIAL_BASICRow == null ? "" : type.M_MATERIAL_BASICRow[text].ToString());
                _ListView.Items.Add(item);
            }
            SelectionDialogLayout.Arrange(this, _ListView, "Material Type");
        }

        /// <summary>The chosen type, Nothing when none is selected.</summary>
        public MaterialDataSet.M_MATERIAL_TYPERow SelectedMaterialType
        {
            get { return _ListView.SelectedItems.Count == 0 ? null : (MaterialDataSet.M_MATERIAL_TYPERow)_ListView.SelectedItems[0].Tag; }
        }

        /// <summary>The chosen type's NO, 0 when none is selected; setting it selects that type.</summary>
        public float SelectedValue
        {
            get { return SelectedMaterialType == null ? 0 : SelectedMaterialType.NO; }
            set { SelectByValue(value); }
        }

        /// <summary>Selects the type with this NO (a number of no type leaves the selection as it is).</summary>
        public void SelectByValue(float Value)
        {
            // Before the dialog is shown it has no handle to post to (Mono asks for Invoke all the same): select at once.
            if (InvokeRequired && IsHandleCreated)
            {
                BeginInvoke(new Action<float>(SelectByValue), Value);
                return;
            }
            foreach (ListViewItem item in _ListView.Items)
            {
                if (((MaterialDataSet.M_MATERIAL_TYPERow)item.Tag).NO != Value) continue;
                item.Selected = true;
                item.EnsureVisible();
                return;
            }
        }
    }
}
