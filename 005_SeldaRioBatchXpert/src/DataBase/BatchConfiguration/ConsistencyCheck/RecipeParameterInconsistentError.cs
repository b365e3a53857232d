/*
 * Keeps each recipe step's setpoints in line with the parameters of the phase that step runs. For
 * every live step, Check compares the phase's BC_PARAMS rows with the BC_STEP_SETPOINTS rows
 * linked to the step. A parameter with zero or several setpoints, or a setpoint whose parameter is
 * not among the phase's parameters, yields an Error-severity entry. The two constructors record
 * which side raised it, and Description picks its wording from whichever reference is set. Repair,
 * working on one step, adds a default setpoint for each parameter that lacks one and deletes
 * setpoints whose parameter is not in the phase, with limit validation switched off while it runs.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck
{
	[System.Runtime.InteropServices.ComVisible(true)]
	public class RecipeParameterInconsistentError : ConsistencyError
	{
		/// <summary>
		/// Set only by the parameter-based constructor, so it is null when the error came from a
		/// setpoint.
		/// </summary>
		private BatchConfigDataSet.BC_PARAMSRow ParameterRow;

		/// <summary>
		/// Set only by the setpoint-based constructor; Description tests ParameterRow first and
		/// this second.
		/// </summary>
		private BatchConfigDataSet.BC_STEP_SETPOINTSRow RecipeSetpointRow;

		/// <summary>
		/// Passed in by both constructors; every branch of Description reads its number, its recipe
		/// and its phase's class.
		/// </summary>
		private BatchConfigDataSet.BC_STEP_PHASESRow StepPhaseRow;

		public override string Description
		{
			get
			{
				string result;
				if (this.ParameterRow != null)
				{
					result = string.Format("Step {0} of Recipe {1} in class {2} has inconsistent Parameters for parameter id {3}", new object[]
					{
						this.StepPhaseRow.NO,
						this.StepPhaseRow.BC_RECIPESRow.BC_RECIPE_NO,
						this.StepPhaseRow.BC_PHASESRow.BC_CLASS_NO,
						Conversions.ToString(this.ParameterRow.ID) + ": " + this.ParameterRow.TEXT_0
					});
				}
				else if (this.RecipeSetpointRow != null)
				{
					result = string.Format("Step {0} of Recipe {1} in class {2} has inconsistent Parameters for parameter id {3}", new object[]
					{
						this.StepPhaseRow.NO,
						this.StepPhaseRow.BC_RECIPESRow.BC_RECIPE_NO,
						this.StepPhaseRow.BC_PHASESRow.BC_CLASS_NO,
						this.RecipeSetpointRow.BC_PARAM_ID
					});
				}
				else
				{
					// Reached only when both references are null, that is when a constructor was
					// given null data.
					result = string.Format("Step {0} of Recipe {1} in class {2} has inconsistent Parameters", this.StepPhaseRow.NO, this.StepPhaseRow.BC_RECIPESRow.BC_RECIPE_NO, this.StepPhaseRow.BC_PHASESRow.BC_CLASS_NO);
				}
				return result;
			}
		}

		public RecipeParameterInconsistentError(BatchConfigDataSet.BC_STEP_SETPOINTSRow data, BatchConfigDataSet.BC_STEP_PHASESRow step) : base("Recipe Consistency", ConsistencyError.ConsistencyErrorSeverety.Error)
		{
			this.RecipeSetpointRow = data;
			this.StepPhaseRow = step;
		}

		public RecipeParameterInconsistentError(BatchConfigDataSet.BC_PARAMSRow data, BatchConfigDataSet.BC_STEP_PHASESRow step) : base("Recipe Consistency", ConsistencyError.ConsistencyErrorSeverety.Error)
		{
			this.ParameterRow = data;
			this.StepPhaseRow = step;
		}

		/// <summary>
		/// Returns the column's MAX plus one, or 1 when MAX comes back as DBNull, as it does on an
		/// empty table; with IDs 3, 7 and 9 the next ID is 10. Rows already added during the same
		/// Repair count toward the maximum.
		/// </summary>
		private int GetNextID(DataTable Table, string IdColumn)
		{
			object maxValue = Table.Compute(string.Format("MAX({0})", IdColumn), "");
			if (maxValue == null || maxValue is DBNull)
			{
				return 1;
			}
			return Conversions.ToInteger(Operators.AddObject(maxValue, 1));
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
				string result = "Resolve Inconsistency by creating missing Setpoints with default values, and deleting orphaned values";
				return result;
			}
		}

		public override void Repair(BatchConfigDataSet DataSet)
		{
			// The earlier flag value is saved and put back in finally, so an exception during the
			// repair does not leave validation disabled on the data set.
			bool limitValidationDisabled = DataSet.LimitValidationDisabled;
			DataSet.LimitValidationDisabled = true;
			try
			{
				// paramRows holds the parameters of the step's phase, and stepSetpoints holds the
				// setpoints currently linked to this step; both are filtered by ID only.
				BatchConfigDataSet.BC_PARAMSRow[] paramRows = (BatchConfigDataSet.BC_PARAMSRow[])DataSet.BC_PARAMS.Select("BC_PHASE_ID=" + Conversions.ToString(this.StepPhaseRow.BC_PHASE_ID));
				BatchConfigDataSet.BC_STEP_SETPOINTSRow[] stepSetpoints = (BatchConfigDataSet.BC_STEP_SETPOINTSRow[])DataSet.BC_STEP_SETPOINTS.Select("BC_STEP_PHASE_ID=" + Conversions.ToString(this.StepPhaseRow.ID));
				foreach (BatchConfigDataSet.BC_PARAMSRow paramRow in paramRows)
				{
					BatchConfigDataSet.BC_STEP_SETPOINTSRow[] paramSetpoints = (BatchConfigDataSet.BC_STEP_SETPOINTSRow[])DataSet.BC_STEP_SETPOINTS.Select("BC_STEP_PHASE_ID=" + Conversions.ToString(this.StepPhaseRow.ID) + " AND BC_PARAM_ID=" + Conversions.ToString(paramRow.ID));
					if (paramSetpoints.Length == 0)
					{
						ConsistencyError.Log.Debug(string.Format("No SP for Parameter {0} found. Creating Default Setpoints", paramRow.TEXT_0));
						BatchConfigDataSet.BC_STEP_SETPOINTSRow newSetpoint = DataSet.BC_STEP_SETPOINTS.NewBC_STEP_SETPOINTSRow();
						newSetpoint.BC_PARAM_ID = paramRow.ID;
						// A new setpoint starts from the parameter's default VAL.
						newSetpoint.VAL = paramRow.VAL;
						newSetpoint.BC_STEP_PHASE_ID = this.StepPhaseRow.ID;
						newSetpoint.ID = this.GetNextID(DataSet.BC_STEP_SETPOINTS, "ID");
						DataSet.BC_STEP_SETPOINTS.AddBC_STEP_SETPOINTSRow(newSetpoint);
						// stepSetpoints is reselected so that it includes the row just added.
						stepSetpoints = (BatchConfigDataSet.BC_STEP_SETPOINTSRow[])DataSet.BC_STEP_SETPOINTS.Select("BC_STEP_PHASE_ID=" + Conversions.ToString(this.StepPhaseRow.ID));
					}
					// paramSetpoints was selected before any insertion, so for a parameter that
					// just got a default setpoint this loop visits nothing.
					foreach (BatchConfigDataSet.BC_STEP_SETPOINTSRow setpointRow in paramSetpoints)
					{
						if (!stepSetpoints.Contains(setpointRow))
						{
							ConsistencyError.Log.Debug("An orphaned Setpoint was found. Deleting...");
							setpointRow.Delete();
						}
					}
				}
				// A setpoint is deleted when its parent parameter is not one of this phase's
				// parameters, for example a parameter that belongs to another phase.
				foreach (BatchConfigDataSet.BC_STEP_SETPOINTSRow setpointRow in stepSetpoints)
				{
					if (!paramRows.Contains(setpointRow.BC_PARAMSRow))
					{
						ConsistencyError.Log.Debug("An orphaned Setpoint was found. Deleting...");
						setpointRow.Delete();
					}
				}
			}
			finally
			{
				DataSet.LimitValidationDisabled = limitValidationDisabled;
			}
		}

		public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
		{
			List<ConsistencyError> list = new List<ConsistencyError>();
			foreach (BatchConfigDataSet.BC_STEP_PHASESRow Step in ConfigDataset.BC_STEP_PHASES)
			{
				bool flag = Step.RowState == DataRowState.Deleted | Step.RowState == DataRowState.Detached;
				if (flag)
				{
					continue;
				}
				// Uses the same two selections as Repair, so Check and Repair agree on which rows
				// belong to a step.
				BatchConfigDataSet.BC_PARAMSRow[] paramRows = (BatchConfigDataSet.BC_PARAMSRow[])ConfigDataset.BC_PARAMS.Select("BC_PHASE_ID=" + Conversions.ToString(Step.BC_PHASE_ID));
				BatchConfigDataSet.BC_STEP_SETPOINTSRow[] stepSetpoints = (BatchConfigDataSet.BC_STEP_SETPOINTSRow[])ConfigDataset.BC_STEP_SETPOINTS.Select("BC_STEP_PHASE_ID=" + Conversions.ToString(Step.ID));
				foreach (BatchConfigDataSet.BC_PARAMSRow paramRow in paramRows)
				{
					BatchConfigDataSet.BC_STEP_SETPOINTSRow[] paramSetpoints = (BatchConfigDataSet.BC_STEP_SETPOINTSRow[])ConfigDataset.BC_STEP_SETPOINTS.Select("BC_STEP_PHASE_ID=" + Conversions.ToString(Step.ID) + " AND BC_PARAM_ID=" + Conversions.ToString(paramRow.ID));
					// Exactly one setpoint per parameter is expected: 0 means one is missing and 2
					// or more means duplicates. Both cases are reported against the parameter.
					if (paramSetpoints.Length != 1)
					{
						RecipeParameterInconsistentError error = new RecipeParameterInconsistentError(paramRow, Step);
						// Description is built here for the log, so the step's recipe and phase
						// parents must already be reachable at check time.
						ConsistencyError.Log.Debug(error.Description + "; There were " + Conversions.ToString(paramSetpoints.Length) + " Setpoints for an configured Step");
						list.Add(error);
					}
					else if (!stepSetpoints.Contains(paramSetpoints[0]))
					{
						RecipeParameterInconsistentError error = new RecipeParameterInconsistentError(paramRow, Step);
						ConsistencyError.Log.Debug(error.Description + "; The configured parameter did not exist as setpoint, there was an setpoint though (the wrong one)");
						list.Add(error);
					}
				}
				foreach (BatchConfigDataSet.BC_STEP_SETPOINTSRow setpointRow in stepSetpoints)
				{
					if (setpointRow.RowState == DataRowState.Deleted)
					{
						continue;
					}
					// Reported through the setpoint constructor, so Description shows the raw
					// BC_PARAM_ID rather than the parameter's text.
					if (!paramRows.Contains(setpointRow.BC_PARAMSRow))
					{
						RecipeParameterInconsistentError error = new RecipeParameterInconsistentError(setpointRow, Step);
						ConsistencyError.Log.Debug(error.Description + "; There were Setpoints that had no corresponding Configured Parameter");
						list.Add(error);
					}
				}
			}
			return list;
		}
	}
}
