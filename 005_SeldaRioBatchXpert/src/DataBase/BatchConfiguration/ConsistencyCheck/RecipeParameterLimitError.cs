/*
 * Flags recipe setpoints whose value lies outside the MIN_VAL..MAX_VAL limits of their parameter,
 * and repairs them by widening those limits. Check visits each live step and selects its
 * setpoints. It skips setpoints that are deleted or detached or have no parent parameter. It also
 * skips those whose parameter is deleted or detached, or is of type Enumeration, MaterialType or
 * Material. Each error stores the setpoint and its step. Description climbs from the step to its
 * recipe and class, and Repair edits the parameter row rather than the setpoint.
 */
using SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck
{
	[System.Runtime.InteropServices.ComVisible(true)]
	public class RecipeParameterLimitError : ConsistencyError
	{
		/// <summary>
		/// The out-of-range setpoint; its parent parameter supplies the limits that Description
		/// shows and Repair edits.
		/// </summary>
		private BatchConfigDataSet.BC_STEP_SETPOINTSRow RecipeSetpointRow;

		private BatchConfigDataSet.BC_STEP_PHASESRow StepPhaseRow;

		public override string Description
		{
			get
			{
				// Here the class is reached through the recipe, not through the phase as in the
				// parameter-level checks.
				BatchConfigDataSet.BC_RECIPESRow bC_RECIPESRow = this.StepPhaseRow.BC_RECIPESRow;
				BatchConfigDataSet.BC_CLASSESRow bC_CLASSESRow = bC_RECIPESRow.BC_CLASSESRow;
				string result = string.Format("The Setpoint value Of Class {0}, Recipe {1}, Step {2}, Parameter {3} Is out of its limit. Value Is {4} And limits are {5}-{6}", new object[]
				{
					Conversions.ToString(bC_CLASSESRow.NO) + ":  " + bC_CLASSESRow.TEXT_0,
					bC_RECIPESRow.BC_RECIPE_NO,
					this.StepPhaseRow.NO,
					this.RecipeSetpointRow.BC_PARAMSRow.TEXT_0,
					this.RecipeSetpointRow.VAL,
					this.RecipeSetpointRow.BC_PARAMSRow.MIN_VAL,
					this.RecipeSetpointRow.BC_PARAMSRow.MAX_VAL
				});
				return result;
			}
		}

		public RecipeParameterLimitError(BatchConfigDataSet.BC_STEP_SETPOINTSRow data, BatchConfigDataSet.BC_STEP_PHASESRow step) : base("Recipe Parameter Limit", ConsistencyError.ConsistencyErrorSeverety.Warning)
		{
			this.RecipeSetpointRow = data;
			this.StepPhaseRow = step;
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
				string result = "Adjust Parameters Min/Max Value to fit the Setpoints Value. The Recipe Values will NOT be changed";
				return result;
			}
		}

		/// <summary>
		/// Changes go to the parameter row that every step's setpoints for that parameter share: a
		/// setpoint of 150 against limits 0-100 raises MAX_VAL to 150 for all of them.
		/// </summary>
		public override void Repair(BatchConfigDataSet DataSet)
		{
			BatchConfigDataSet.BC_PARAMSRow bC_PARAMSRow = this.RecipeSetpointRow.BC_PARAMSRow;
			bool flag = this.RecipeSetpointRow.VAL > bC_PARAMSRow.MAX_VAL;
			if (flag)
			{
				bC_PARAMSRow.MAX_VAL = this.RecipeSetpointRow.VAL;
			}
			bool flag2 = this.RecipeSetpointRow.VAL < bC_PARAMSRow.MIN_VAL;
			if (flag2)
			{
				bC_PARAMSRow.MIN_VAL = this.RecipeSetpointRow.VAL;
			}
		}

		public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
		{
			List<ConsistencyError> list = new List<ConsistencyError>();
			using (IEnumerator<BatchConfigDataSet.BC_STEP_PHASESRow> enumerator = ConfigDataset.BC_STEP_PHASES.GetEnumerator())
			{
				while (enumerator.MoveNext())
				{
					BatchConfigDataSet.BC_STEP_PHASESRow Step = enumerator.Current;
					bool flag = Step.RowState == DataRowState.Deleted | Step.RowState == DataRowState.Detached;
					if (!flag)
					{
						BatchConfigDataSet.BC_STEP_SETPOINTSRow[] array = (BatchConfigDataSet.BC_STEP_SETPOINTSRow[])ConfigDataset.BC_STEP_SETPOINTS.Select("BC_STEP_PHASE_ID=" + Conversions.ToString(Step.ID));
						BatchConfigDataSet.BC_STEP_SETPOINTSRow[] array2 = array;
						for (int i = 0; i < array2.Length; i++)
						{
							BatchConfigDataSet.BC_STEP_SETPOINTSRow setpointRow = array2[i];
							bool flag2 = setpointRow.RowState == DataRowState.Deleted | setpointRow.RowState == DataRowState.Detached;
							if (!flag2)
							{
								// Guards the parent lookup, because the limits are read from the
								// parameter row.
								bool flag3 = setpointRow.BC_PARAMSRow == null;
								if (!flag3)
								{
									bool flag4 = setpointRow.BC_PARAMSRow.RowState == DataRowState.Deleted | setpointRow.BC_PARAMSRow.RowState == DataRowState.Detached;
									if (!flag4)
									{
										// Excludes the same three parameter types as the
										// parameter-level limit check, so both checks treat those
										// types alike.
										EnumParameterType enumParameterType = (EnumParameterType)Conversions.ToInteger(setpointRow.BC_PARAMSRow["BC_PARAM_TYPE"]);
										bool flag5 = enumParameterType == EnumParameterType.Enumeration;
										if (!flag5)
										{
											bool flag6 = enumParameterType == EnumParameterType.MaterialType;
											if (!flag6)
											{
												bool flag7 = enumParameterType == EnumParameterType.Material;
												if (!flag7)
												{
													// The two tests are independent, so a setpoint for
													// which both hold is reported twice.
													bool flag8 = setpointRow.VAL > setpointRow.BC_PARAMSRow.MAX_VAL;
													if (flag8)
													{
														list.Add(new RecipeParameterLimitError(setpointRow, Step));
													}
													bool flag9 = setpointRow.VAL < setpointRow.BC_PARAMSRow.MIN_VAL;
													if (flag9)
													{
														list.Add(new RecipeParameterLimitError(setpointRow, Step));
													}
												}
											}
										}
									}
								}
							}
						}
					}
				}
			}
			return list;
		}
	}
}
