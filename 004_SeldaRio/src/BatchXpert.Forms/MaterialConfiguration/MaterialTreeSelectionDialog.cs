using System;
using System.Data;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace SeldaRio.BatchXpert.Forms.MaterialConfiguration
{
    /// <summary>
    /// Lets the user choose a material from the tree base material / material type / material of the material
    /// database, all types or the materials of one type. SelectedValue is the chosen material's NO.
    /// </summary>
    public class MaterialTreeSelectionDialog : Form
    {
        private readonly TreeView _TreeView = new TreeView { HideSelection = false };
        private MaterialDataSet.M_MATERIALRow _SelectedMaterial;

        public MaterialTreeSelectionDialog(MaterialConfig MaterialConfig) : this(MaterialConfig, null)
        {
        }

        public MaterialTreeSelectionDialog(MaterialConfig MaterialConfig, int MaterialType) : this(MaterialConfig, (int?)MaterialType)
        {
        }

        private MaterialTreeSelectionDialog(MaterialConfig MaterialConfig, int? MaterialType)
        {
            // The data set is read from the database when nobody has read it yet.
            if (MaterialConfig.DataSet.M_MATERIAL_TYPE.Count == 0)
                MaterialConfig.Load();
            string text = SelectionDialogLayout.TextField(MaterialConfig);
            foreach (MaterialDataSet.M_MATERIAL_BASICRow basic in MaterialConfig.DataSet.M_MATERIAL_BASIC.Select(null, "NO"))
            {
                var basicNode = new TreeNode(basic[text].ToString());
                foreach (MaterialDataSet.M_MATERIAL_TYPERow type in basic.GetM_MATERIAL_TYPERows())
                {
                    if (MaterialType.HasValue && type.NO != MaterialType.Value) continue;
                    var typeNode = basicNode.Nodes.Add(type[text].ToString());
                    foreach (MaterialDataSet.M_MATERIALRow material in type.GetM_MATERIALRows())
                        typeNode.Nodes.Add(new TreeNode(material.NO + " " + material[text]) { Tag = material });
                }
                if (basicNode.Nodes.Count > 0)
                    _TreeView.Nodes.Add(basicNode);
            }
            _TreeView.ExpandAll();
            // Kept while the dialog is open: Mono's tree has no selected node any more once the dialog is closed.
            _TreeView.AfterSelect += (s, e) => _SelectedMaterial = e.Node.Tag as MaterialDataSet.M_MATERIALRow;
            SelectionDialogLayout.Arrange(this, _TreeView, "Material");
        }

        /// <summary>The chosen material, Nothing when no material (or a type or base material) is selected.</summary>
        public MaterialDataSet.M_MATERIALRow SelectedMaterial
        {
            get { return _SelectedMaterial; }
        }

        /// <summary>The chosen material's NO, 0 when none is selected; setting it selects that material.</summary>
        public float SelectedValue
        {
            get { return SelectedMaterial == null ? 0 : SelectedMaterial.NO; }
            set { SelectByValue(value); }
        }

        /// <summary>Selects the material with this NO (a number of no material leaves the selection as it is).</summary>
        public void SelectByValue(float Value)
        {
            // Before the dialog is shown it has no handle to post to (Mono asks for Invoke all the same): select at once.
            if (InvokeRequired && IsHandleCreated)
            {
                BeginInvoke(new Action<float>(SelectByValue), Value);
                return;
            }
            foreach (TreeNode basicNode in _TreeView.Nodes)
                foreach (TreeNode typeNode in basicNode.Nodes)
                    foreach (TreeNode materialNode in typeNode.Nodes)
                        if (((MaterialDataSet.M_MATERIALRow)materialNode.Tag).NO == Value)
                        {
                            _TreeView.SelectedNode = materialNode;
                            return;
                        }
        }
    }
}
