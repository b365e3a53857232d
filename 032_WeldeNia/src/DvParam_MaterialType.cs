/*
 * Shows and changes which material type a parameter row points to. The row's VAL, converted to an
 * integer, is looked up in M_MATERIAL_TYPE, and the names of the type and its basic material are
 * shown in the current language. The browse button opens a type selection dialog preselected with
 * VAL. On OK with a chosen type, it stores that type's NO both in VAL (as a float) and in
 * M_MATERIAL_TYPE, and its basic material's NO in M_MATERIAL_BASIC.
 */
using System;
using System.Data;
using System.Windows.Forms;

using SeldaRio.BatchXpert;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.Forms.MaterialConfiguration;

namespace WeldeNia
{
    public partial class DvParam_MaterialType : UserControl
    {
        #region members
        /// <summary>
        /// Parameter row that this panel reads and writes. It is set by the data constructor and is
        /// needed by both the refresh method and the browse handler.
        /// </summary>
        private DataRow _Row = null;
        #endregion

		#region constructors
		public DvParam_MaterialType()
        {
            InitializeComponent();
        }
        public DvParam_MaterialType(BatchConfigDataSet Ds, DataRow Row)
        {
            InitializeComponent();
            this._Row = Row;
            this.RefreshMaterialTexts();
        }
        #endregion

		#region -Events-
		private void ButtonBrowse_Click(object sender, EventArgs e)
        {
            MaterialTypeSelectionDialog matSelDlg = new MaterialTypeSelectionDialog(ConfigDataSetHelper.MaterialConfig);
            matSelDlg.SelectedValue = Convert.ToSingle(this._Row["VAL"]);
            if (matSelDlg.ShowDialog() == DialogResult.OK)
            {
                if (matSelDlg.SelectedMaterialType == null) return;
                this._Row["VAL"] = (float)matSelDlg.SelectedMaterialType.NO;
                this._Row["M_MATERIAL_TYPE"] = matSelDlg.SelectedMaterialType.NO;
                this._Row["M_MATERIAL_BASIC"] = matSelDlg.SelectedMaterialType.M_MATERIAL_BASICRow.NO;
                this.RefreshMaterialTexts();
            }
        }
        #endregion

		#region -Functions-
		private void RefreshMaterialTexts()
        {
            // A stored VAL of 4.0 gives the filter "NO = 4". When nothing matches, both text boxes
            // are blanked.
            var foundRows = ConfigDataSetHelper.MaterialConfig.DataSet.M_MATERIAL_TYPE.Select("NO = " + Convert.ToInt32(this._Row["VAL"]).ToString());
            if (foundRows.Length == 0)
            {
                this.textBoxBaseMaterial.Text = "";
                this.textBoxMaterialType.Text = "";
            }
            else
            {
                var mat = (MaterialDataSet.M_MATERIAL_TYPERow)foundRows[0];
                this.textBoxBaseMaterial.Text = mat.M_MATERIAL_BASICRow[LanguageHelper.LanguageFieldName].ToString();
                this.textBoxMaterialType.Text = mat[LanguageHelper.LanguageFieldName].ToString();
            }
        }
        #endregion
    }
}
