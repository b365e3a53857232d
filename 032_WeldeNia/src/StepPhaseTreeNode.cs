/*
 * Tree node for one step of a recipe, labelled with its step number and phase. Dropping a class
 * phase, or a step phase of a recipe in the same class, onto it imports that phase as a step
 * placed right after this one.
 */
using System.Linq;
using SeldaRio.BatchXpert.DataBase;
using System.Data;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;

namespace WeldeNia
{
	public class StepPhaseTreeNode : CustomTreeNode
	{
		public override bool AcceptsNode(CustomTreeNode srcn)
		{
			if (srcn.Row.GetType() == typeof(BatchConfigDataSet.BC_PHASESRow))
			{
				var PhaseClassNo = ((BatchConfigDataSet.BC_PHASESRow)srcn.Row).BC_CLASS_NO;
				// The class is taken from the recipe that owns this step.
				var RecipeClassNo = ((BatchConfigDataSet.BC_STEP_PHASESRow)Row).BC_RECIPESRow.BC_CLASS_NO;
				return PhaseClassNo == RecipeClassNo;
			}
			else if (srcn.Row.GetType() == typeof(BatchConfigDataSet.BC_STEP_PHASESRow))
			{
				var SrcRecipeRow = ((BatchConfigDataSet.BC_STEP_PHASESRow)srcn.Row).BC_RECIPESRow;
				var DstRecipeRow = ((BatchConfigDataSet.BC_STEP_PHASESRow)Row).BC_RECIPESRow;
				return SrcRecipeRow.BC_CLASS_NO == DstRecipeRow.BC_CLASS_NO;
			}
			return false;
		}

		public override void CopyNode(CustomTreeNode srcn, CustomTreeNode destn)
		{
			if (srcn.GetType() == typeof(PhaseTreeNode))
			{
				BatchConfigDataSet.BC_PHASESRow StepRow = (BatchConfigDataSet.BC_PHASESRow)srcn.Row;
				BatchConfigDataSet.BC_STEP_PHASESRow DestRow = (BatchConfigDataSet.BC_STEP_PHASESRow)destn.Row;
				BatchConfigImporter Importer = new BatchConfigImporter(ConfigDataSet);
				// The target position is this step's NO plus one, e.g. dropping onto step 4 asks
				// the importer for step 5.
				Importer.ImportRecipeStep(StepRow, DestRow.BC_RECIPESRow, DestRow.NO + 1);
			}
			else if (srcn.GetType() == typeof(StepPhaseTreeNode))
			{
				BatchConfigDataSet.BC_STEP_PHASESRow SrcRow = (BatchConfigDataSet.BC_STEP_PHASESRow)srcn.Row;
				BatchConfigDataSet.BC_STEP_PHASESRow DestRow = (BatchConfigDataSet.BC_STEP_PHASESRow)destn.Row;
				BatchConfigImporter Importer = new BatchConfigImporter(ConfigDataSet);
				Importer.ImportRecipeStep(SrcRow, DestRow.BC_RECIPESRow, DestRow.NO + 1);
			}
		}

		protected override string GetNodeText(DataRow row)
		{
			// Looks up the phase by BC_PHASE_ID. With no match only that id is shown, otherwise
			// e.g. "2: Fill [7]" for step 2 using phase NO 7.
			var rows = Data.BC_PHASES.Select(string.Format("ID = {0}", row["BC_PHASE_ID"]));
			if (rows.Length == 0)
				return row["BC_PHASE_ID"].ToString();
			return string.Format("{0}: {1} [{2}]", row["NO"], rows[0][LanguageHelper.LanguageFieldName], rows[0]["NO"]);
		}

		public override void Init(string Text, System.Data.DataRow Row)
		{
			base.Init(Text, Row);
			DetailViewType = typeof(DvStepPhase);
		}
	}
}
