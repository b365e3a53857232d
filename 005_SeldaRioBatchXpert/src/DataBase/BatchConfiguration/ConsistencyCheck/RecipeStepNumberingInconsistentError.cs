/*
 * Checks that the steps of every recipe are numbered 0, 1, 2 and onward without gaps or repeats,
 * and hands the repair to the data set's EnsureStepNumbersOfRecipe. Check reports each recipe at
 * most once, at its first mismatch.
 */
using Microsoft.VisualBasic.CompilerServices;
using System.Collections.Generic;
using System.Data;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck
{
	[System.Runtime.InteropServices.ComVisible(true)]
	public class RecipeStepNumberingInconsistentError : ConsistencyError
	{
		private BatchConfigDataSet.BC_RECIPESRow Recipe;

		public override string Description
		{
			get
			{
				string result = string.Format("The recipe number {0} of Class {1} has inconsistent Step numbering", this.Recipe.BC_RECIPE_NO, this.Recipe.BC_CLASSESRow.TEXT_0);
				return result;
			}
		}

		public RecipeStepNumberingInconsistentError(BatchConfigDataSet.BC_RECIPESRow data) : base("Recipe Consistency", ConsistencyError.ConsistencyErrorSeverety.Error)
		{
			this.Recipe = data;
		}

		public override bool CanRepair
		{
			get
			{
				bool result = true;
				return result;
			}
		}

		public override string RepairDetails
		{
			get
			{
				string result = "Step numbers must be readjusted";
				return result;
			}
		}

		public override void Repair(BatchConfigDataSet DataSet)
		{
			// Renumbering is done by the data set, keyed by the recipe's ID.
			DataSet.EnsureStepNumbersOfRecipe(this.Recipe.ID);
		}

		public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
		{
			List<ConsistencyError> list = new List<ConsistencyError>();
			using (IEnumerator<BatchConfigDataSet.BC_RECIPESRow> enumerator = ConfigDataset.BC_RECIPES.GetEnumerator())
			{
				while (enumerator.MoveNext())
				{
					BatchConfigDataSet.BC_RECIPESRow Recipe = enumerator.Current;
					if (Recipe.RowState == DataRowState.Deleted)
					{
						continue;
					}
					// Takes only the recipe's current, non-deleted steps, sorted by NO so they can
					// be compared with a running counter.
					DataRow[] steps = ConfigDataset.BC_STEP_PHASES.Select(string.Format("BC_RECIPE_ID = {0}", Recipe.ID), "NO", DataViewRowState.CurrentRows);
					int num = 0;
					for (int i = 0; i < steps.Length; i++)
					{
						DataRow step = steps[i];
						// Steps 0, 1, 3 fail at the third step because 3 differs from the expected
						// 2, and 0, 1, 1 fail there too; a recipe with no steps is not reported.
						if (Operators.ConditionalCompareObjectNotEqual(step["NO"], num, false))
						{
							list.Add(new RecipeStepNumberingInconsistentError(Recipe));
							break;
						}
						num++;
					}
				}
			}
			return list;
		}
	}
}
