/*
 * Shows and changes which material a parameter row points to. The row's VAL is looked up in the
 * shared material configuration, and the names of the material, its material type and its basic
 * material are shown read-only in the current language column. The browse button opens a tree
 * dialog preselected with the current VAL. On OK it writes the chosen material's NO, type NO and
 * basic NO back into the row and refreshes the texts.
 */
using System;
using System.Data;
using System.Windows.Forms;

using SeldaRio.BatchXpert;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.Forms.MaterialConfiguration;

namespace WeldeNia
{
    public partial class DvParam_Material : UserControl
    {
        #region members
        /// <summary>
        /// Row this panel edits. VAL holds the selected material NO stored as a float.
        /// </summary>
        private DataRow _Row = null;
        #endregion

		#region constructors
		public DvParam_Material()
        {
            InitializeComponent();
        }
        /// <summary>
        /// The row must be stored before RefreshMaterialTexts runs, because that method reads its
        /// VAL.
        /// </summary>
        public DvParam_Material(BatchConfigDataSet Ds, DataRow Row)
        {
            InitializeComponent();
            this._Row = Row;
            this.RefreshMaterialTexts();
        }
        #endregion

		#region -Events-
		private void ButtonBrowse_Click(object sender, EventArgs e)
        {
            MaterialTreeSelectionDialog matTreeSelDlg = new MaterialTreeSelectionDialog(ConfigDataSetHelper.MaterialConfig);
            matTreeSelDlg.SelectedValue = Convert.ToSingle(this._Row["VAL"]);
            if (matTreeSelDlg.ShowDialog() == DialogResult.OK)
            {
                // Cancel, or OK without a chosen material, leaves the row and the texts unchanged.
                if (matTreeSelDlg.SelectedMaterial == null) return;
                this._Row["VAL"] = (float)matTreeSelDlg.SelectedMaterial.NO;
                // M_MATERIAL_TYPE and M_MATERIAL_BASIC are taken from the parent rows of the
                // chosen material, so all three columns describe the same material as VAL.
                this._Row["M_MATERIAL_TYPE"] = matTreeSelDlg.SelectedMaterial.M_MATERIAL_TYPERow.NO;
                this._Row["M_MATERIAL_BASIC"] = matTreeSelDlg.SelectedMaterial.M_MATERIAL_TYPERow.M_MATERIAL_BASICRow.NO;
                this.RefreshMaterialTexts();
            }
        }
        #endregion

		#region -Functions-
		private void RefreshMaterialTexts()
        {
            // VAL is converted to an integer, so a stored 7.0 gives the filter "NO = 7".
            var foundRows = ConfigDataSetHelper.MaterialConfig.DataSet.M_MATERIAL.Select("NO = " + Convert.ToInt32(this._Row["VAL"]));
            if (foundRows.Length == 0)
            {
                this.textBoxBaseMaterial.Text = "";
                this.textBoxMaterialType.Text = "";
            }
            else
            {
                // Only the first matching row is used. The type and basic names are reached
                // through that row's parent relations.
                var mat = (MaterialDataSet.M_MATERIALRow)foundRows[0];
                this.textBoxMaterial.Text = mat[LanguageHelper.LanguageFieldName].ToString();
                this.textBoxMaterialType.Text = mat.M_MATERIAL_TYPERow[LanguageHelper.LanguageFieldName].ToString();
                this.textBoxBaseMaterial.Text = mat.M_MATERIAL_TYPERow.M_MATERIAL_BASICRow[LanguageHelper.LanguageFieldName].ToString();
            }
        }
        #endregion
    }
}
