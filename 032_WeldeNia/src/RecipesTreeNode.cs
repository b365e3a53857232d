/*
 * Tree node that holds a class's recipes, built from BC_RECIPES rows matched on BC_CLASS_NO. It
 * takes a dropped recipe or recipe text only when both sides belong to the same class. A recipe is
 * copied under a new recipe number that the user enters, and a recipe text is imported into this
 * class's area.
 */
using SeldaRio.BatchXpert.DataBase;
using System.Data;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;

namespace WeldeNia
{
	public class RecipesTreeNode : CustomTreeNode
	{
		public override bool AcceptsNode(CustomTreeNode srcn)
		{
			if (srcn.Row.GetType() == typeof(BatchConfigDataSet.BC_RECIPESRow))
            {
                // The class NO comes from the parent node's row.
                return (((BatchConfigDataSet.BC_RECIPESRow)srcn.Row).BC_CLASS_NO == (int)CustomParentNode.Row["NO"]);
            }
			else if (srcn.GetType() == typeof(RecipeTextTreeNode))
            {
                // For a recipe text, the class node sits two levels up, for the source and for
                // this node alike.
                int srcClassNo = (int)srcn.CustomParentNode.CustomParentNode.Row["NO"];
                int destClassNo = (int)CustomParentNode.CustomParentNode.Row["NO"];
                return srcClassNo == destClassNo;
            }
			return false;
		}

		public override void CopyNode(CustomTreeNode srcn, CustomTreeNode destn)
		{
			if (srcn.Row.GetType() == typeof(BatchConfigDataSet.BC_RECIPESRow))
            {
                BatchConfigDataSet.BC_RECIPESRow SrcRecipeRow = (BatchConfigDataSet.BC_RECIPESRow)srcn.Row;
                // The drop target's row is used as the class row.
                BatchConfigDataSet.BC_CLASSESRow ClassRow = (BatchConfigDataSet.BC_CLASSESRow)destn.Row;

                int RecipeNo = SrcRecipeRow.BC_RECIPE_NO;
                var dlg = new EnterNumberForm();
                dlg.laValueDesc.Text = LanguageHelper.GetLocalizedText("Recipe Number");
                dlg.udNumber.Value = RecipeNo;
                // Loops until the dialog ends with OK and a number not yet used in this class.
                // Cancel returns without copying, while a duplicate shows an error and sets Retry
                // so the dialog opens again. For example, keeping the suggested number 3 when
                // recipe 3 already exists repeats the prompt.
                while (dlg.DialogResult != DialogResult.OK)
                {
                    dlg.ShowDialog();
                    if (dlg.DialogResult == DialogResult.Cancel)
                        return;
                    RecipeNo = (int)dlg.udNumber.Value;
                    if (Data.RecipeNoExists(ClassRow.NO, RecipeNo))
                    {
                        MessageBox.Show(LanguageHelper.GetLocalizedText("Err_RecipeNotUnique"));
                        dlg.DialogResult = DialogResult.Retry;
                    }
                }
                BatchConfigImporter Importer = new BatchConfigImporter(ConfigDataSet);
                Importer.ImportUnitProcedure(SrcRecipeRow, ClassRow, RecipeNo);
            }
            else if (srcn.GetType() == typeof(RecipeTextTreeNode))
            {
                BatchConfigDataSet.BC_RECIPE_TEXTRow RecipeTextRow = (BatchConfigDataSet.BC_RECIPE_TEXTRow)srcn.Row;
                BatchConfigDataSet.BC_CLASSESRow ClassRow = (BatchConfigDataSet.BC_CLASSESRow)destn.Row;
                BatchConfigImporter Importer = new BatchConfigImporter(ConfigDataSet);
                Importer.ImportRecipeText(RecipeTextRow, ClassRow.BC_AREASRow);
            }
		}

		protected override void CreateSubNodes()
		{
			base.CreateSubNodes();
			StandardTableToNodes(Data.BC_RECIPES, "NO", "ID", "BC_CLASS_NO", typeof(RecipeTreeNode), "BC_RECIPE_NO");
		}

		public override void Init(string Text, System.Data.DataRow Row)
		{
			base.Init(Text, Row);
			DetailViewType = typeof(DvRecipes);
		}
	}
}
