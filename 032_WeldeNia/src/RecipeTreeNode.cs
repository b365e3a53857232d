/*
 * Tree node for one recipe row, whose children are the recipe's step phases. A dropped class phase
 * or step phase is accepted only when its class matches this recipe's class, and it is copied by
 * appending a recipe step through the importer. The label comes from the recipe text for the
 * parent's area. The icon and colour follow that text's type and status.
 */
using System;
using System.Linq;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;
using System.Windows.Forms;
using System.Drawing;

namespace WeldeNia
{
	public class RecipeTreeNode : CustomTreeNode
	{
		public override bool AcceptsNode(CustomTreeNode srcn)
		{
			// AcceptsNode tests the row type while CopyNode tests the node type, so a new source
			// kind needs both checks.
			if (srcn.Row.GetType() == typeof(BatchConfigDataSet.BC_PHASESRow))
			{
				var PhaseClassNo = ((BatchConfigDataSet.BC_PHASESRow)srcn.Row).BC_CLASS_NO;
				var RecipeClassNo = ((BatchConfigDataSet.BC_RECIPESRow)Row).BC_CLASS_NO;
				return (PhaseClassNo == RecipeClassNo);
			}
			else if (srcn.Row.GetType() == typeof(BatchConfigDataSet.BC_STEP_PHASESRow))
			{
				var SrcRecipeRow = ((BatchConfigDataSet.BC_STEP_PHASESRow)srcn.Row).BC_RECIPESRow;
				var DstRecipeRow = ((BatchConfigDataSet.BC_RECIPESRow)Row).BC_CLASS_NO;
				return (SrcRecipeRow.BC_CLASS_NO == DstRecipeRow);
			}
			return false;
		}

		public override void CopyNode(CustomTreeNode srcn, CustomTreeNode destn)
		{
			if (srcn.GetType() == typeof(PhaseTreeNode))
			{
				BatchConfigDataSet.BC_PHASESRow PhaseRow = (BatchConfigDataSet.BC_PHASESRow)srcn.Row;
				BatchConfigDataSet.BC_RECIPESRow RecipeRow = (BatchConfigDataSet.BC_RECIPESRow)destn.Row;
				BatchConfigImporter Importer = new BatchConfigImporter(ConfigDataSet);
				Importer.ImportRecipeStepApending(PhaseRow, RecipeRow);
			}
			else if (srcn.GetType() == typeof(StepPhaseTreeNode))
			{
				BatchConfigDataSet.BC_STEP_PHASESRow PhaseRow = (BatchConfigDataSet.BC_STEP_PHASESRow)srcn.Row;
				BatchConfigDataSet.BC_RECIPESRow RecipeRow = (BatchConfigDataSet.BC_RECIPESRow)destn.Row;
				BatchConfigImporter Importer = new BatchConfigImporter(ConfigDataSet);
				Importer.ImportRecipeStepApending(PhaseRow, RecipeRow);
			}
		}

		protected override void CreateSubNodes()
		{
			base.CreateSubNodes();
			StandardTableToNodes(Data.BC_STEP_PHASES, "ID", "ID", "BC_RECIPE_ID", typeof(StepPhaseTreeNode));
		}

		protected override string GetNodeText(System.Data.DataRow row)
		{
			// Recipe text is looked up by the parent node's BC_AREA_NO and this row's
			// BC_RECIPE_NO. With no match the bare number is shown, otherwise "NO: text", e.g. "5:
			// Mash".
			var rows = Data.BC_RECIPE_TEXT.Select(string.Format("BC_AREA_NO = {0} AND NO = {1}", CustomParentNode.Row["BC_AREA_NO"], row["BC_RECIPE_NO"]));
			if (rows.Length == 0)
				return row["BC_RECIPE_NO"].ToString();
			return string.Format("{1}: {0}", rows[0][LanguageHelper.LanguageFieldName], rows[0]["NO"]);
		}

		public override void Init(string Text, System.Data.DataRow Row)
		{
			base.Init(Text, Row);
			DetailViewType = typeof(DvRecipe);
			BatchConfigDataSet.BC_RECIPE_TEXTRow RecipeTextRow = ((BatchConfigDataSet.BC_RECIPESRow)Row).GetRecipeText();
			if (RecipeTextRow != null)
			{
				var Type = (EnumBatchType)RecipeTextRow["TYPE"];
				if (Type == EnumBatchType.CIP)
				{
					// CIP and Sterilization each move the icon one slot past the base image.
					this.ImageIndex += 1;
					this.SelectedImageIndex = this.ImageIndex;
				}
				if (Type == EnumBatchType.Sterilization)
				{
					this.ImageIndex += 1;
					this.SelectedImageIndex = this.ImageIndex;
				}

				// A negative STATUS greys the node out.
				if ((int)RecipeTextRow["STATUS"] < 0)
					this.ForeColor = Color.LightGray;
			}
		}
	}
}
