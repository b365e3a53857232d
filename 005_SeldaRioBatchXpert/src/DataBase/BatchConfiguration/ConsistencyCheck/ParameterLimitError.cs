/*
 * Flags parameter rows whose default value VAL lies outside MIN_VAL..MAX_VAL, and repairs them by
 * widening the limits. Check scans BC_PARAMS and skips deleted or detached rows and the
 * Enumeration, MaterialType and Material parameter types. It returns a ParameterLimitError for
 * each out-of-range comparison. Each error keeps the offending row. Description walks from that
 * row to its phase and, through a Select on BC_CLASSES, to its class. Repair moves whichever limit
 * was crossed onto VAL.
 */
using Microsoft.VisualBasic.CompilerServices;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck
{
	[System.Runtime.InteropServices.ComVisible(true)]
	public class ParameterLimitError : ConsistencyError
	{
		/// <summary>
		/// The flagged row, read by Description and changed in place by Repair.
		/// </summary>
		private BatchConfigDataSet.BC_PARAMSRow ParamRow;

		public override string Description
		{
			get
			{
				BatchConfigDataSet.BC_PHASESRow bC_PHASESRow = this.ParamRow.BC_PHASESRow;
				// Finds the class by the phase's BC_CLASS_NO with a Select filter; First throws if
				// no class row has that NO.
				BatchConfigDataSet.BC_CLASSESRow bC_CLASSESRow = (BatchConfigDataSet.BC_CLASSESRow)this.ParamRow.Table.DataSet.Tables["BC_CLASSES"].Select("NO=" + Conversions.ToString(bC_PHASESRow.BC_CLASS_NO)).First<DataRow>();
				string result = string.Format("The Parameter value of Class {0}, Phase {1}, Parameter {2} is out of its limit. Value is {3} and limits are {4}-{5}", new object[]
				{
					Conversions.ToString(bC_CLASSESRow.NO) + ": " + bC_CLASSESRow.TEXT_0,
					Conversions.ToString(bC_PHASESRow.NO) + ": " + bC_PHASESRow.TEXT_0,
					Conversions.ToString(this.ParamRow.NO) + ": " + this.ParamRow.TEXT_0,
					this.ParamRow.VAL,
					this.ParamRow.MIN_VAL,
					this.ParamRow.MAX_VAL
				});
				return result;
			}
		}

		public ParameterLimitError(BatchConfigDataSet.BC_PARAMSRow data) : base("Parameter Limit", ConsistencyError.ConsistencyErrorSeverety.Warning)
		{
			this.ParamRow = data;
		}

		public override bool CanRepair
		{
			get
			{
				bool result = true;
				return result;
			}
		}

		public override void Repair(BatchConfigDataSet DataSet)
		{
			// With VAL 120 and limits 0-100, MAX_VAL becomes 120 and MIN_VAL stays 0; VAL itself
			// is never changed, as RepairDetails states.
			bool flag = this.ParamRow.VAL > this.ParamRow.MAX_VAL;
			if (flag)
			{
				this.ParamRow.MAX_VAL = this.ParamRow.VAL;
			}
			bool flag2 = this.ParamRow.VAL < this.ParamRow.MIN_VAL;
			if (flag2)
			{
				this.ParamRow.MIN_VAL = this.ParamRow.VAL;
			}
		}

		public override string RepairDetails
		{
			get
			{
				string result = "Adjust Parameters Min/Max Value to fit the default Value. The default Values will NOT be changed";
				return result;
			}
		}

		public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
		{
			List<ConsistencyError> list = new List<ConsistencyError>();
			using (IEnumerator<BatchConfigDataSet.BC_PARAMSRow> enumerator = ConfigDataset.BC_PARAMS.GetEnumerator())
			{
				while (enumerator.MoveNext())
				{
					BatchConfigDataSet.BC_PARAMSRow paramRow = enumerator.Current;
					// Current values of a deleted row cannot be read, so such rows are skipped
					// before any column is accessed.
					bool flag = paramRow.RowState == DataRowState.Deleted | paramRow.RowState == DataRowState.Detached;
					if (!flag)
					{
						// The type column is read by name and cast to the enum; the three types
						// tested below are left out of the numeric range test.
						EnumParameterType enumParameterType = (EnumParameterType)Conversions.ToInteger(paramRow["BC_PARAM_TYPE"]);
						bool flag2 = enumParameterType == EnumParameterType.Enumeration;
						if (!flag2)
						{
							bool flag3 = enumParameterType == EnumParameterType.MaterialType;
							if (!flag3)
							{
								bool flag4 = enumParameterType == EnumParameterType.Material;
								if (!flag4)
								{
									// The upper and lower tests are independent, so a row for
									// which both hold produces two entries.
									bool flag5 = paramRow.VAL > paramRow.MAX_VAL;
									if (flag5)
									{
										list.Add(new ParameterLimitError(paramRow));
									}
									bool flag6 = paramRow.VAL < paramRow.MIN_VAL;
									if (flag6)
									{
										list.Add(new ParameterLimitError(paramRow));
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
