/*
 * Defines tree nodes for a configuration tree. Each Init passes text and its DataRow to the base,
 * then sets a detail view type or an image. A unit node accepts dropped control-module nodes and
 * records the assignment through an importer on the config data set.
 */
using System;
using System.Data;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia
{
    public class UnitTreeNode : CustomTreeNode
    {
        public override void Init(string Text, DataRow Row)
        {
            // The Text argument is ignored; a row with NO 5 and name Mixer is labelled "5: Mixer".
            string s = Row["NO"].ToString() + ": " + Row[LanguageHelper.LanguageFieldName].ToString();
            base.Init(s, Row);

            // The image is chosen by the parent node's type, so Parent must be set before Init or
            // this throws.
            int imageIndex = CustomTreeView.GetImage(this.Parent.GetType());

            ImageIndex = imageIndex;
            SelectedImageIndex = imageIndex;

            DetailViewType = typeof(DvDetailUnit);
        }

        public override bool AcceptsNode(CustomTreeNode srcn)
        {
            // This is an exact type match, so subclasses of HwControlModuleTreeNode are rejected.
            if (srcn.GetType() == typeof(HwControlModuleTreeNode))
                return true;
            return false;
        }

        public override void CopyNode(CustomTreeNode srcn, CustomTreeNode destn)
        {
            try
            {

                DataRow cmNode = (DataRow)srcn.Row;
                BatchConfigDataSet.BC_UNITSRow unitNode = (BatchConfigDataSet.BC_UNITSRow)destn.Row;
                
                
                BatchConfigImporter bci = new BatchConfigImporter(ConfigDataSet);
                bci.AddControlModuleUnitAssignment(cmNode, unitNode);
                
            }
            catch (Exception ex)
            {
                // Failures, including a destination row that is not a BC_UNITS row, are only shown
                // to the user and never rethrown.
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
        }
    }

    public class BxStationTreeNode : CustomTreeNode
    {
        public override void Init(string Text, DataRow Row)
        {
            base.Init(Text, Row);

            DetailViewType = typeof(DvBxStation);
        }
    }

    public class UnitRecipeTreeNode : RecipeTreeNode
    {
        protected override string GetNodeText(DataRow row)
        {
            // This reads the node's Row, not the row parameter; with BC_CLASS_NO 3 the filter is
            // "NO = 3".
            DataRow[] classRowColl = Data.BC_CLASSES.Select(
                string.Format("NO = {0}", Row["BC_CLASS_NO"]));

            if (classRowColl.Length == 0)
                return "???";

            return classRowColl[0][LanguageHelper.LanguageFieldName].ToString();
        }

        public override void Init(string Text, DataRow Row)
        {
            base.Init(Text, Row);

            // The fixed index 2 replaces any image the base set.
            ImageIndex = 2;
            SelectedImageIndex = ImageIndex;
        }
    }
	
	public class ProjectInfoTreeNode : CustomTreeNode
    {
        public override void Init(string Text, DataRow Row)
        {
            base.Init(Text, Row);

            DetailViewType = typeof(DvProjectInformation);
        }
    }

}
