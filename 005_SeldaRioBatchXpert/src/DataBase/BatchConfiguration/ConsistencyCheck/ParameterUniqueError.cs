/*
 * Detects parameters that share their number NO with another parameter of the same phase. Check
 * walks every non-deleted phase, takes that phase's child parameter rows and asks IsUniqueNumber
 * about each one. Every member of a colliding group is reported, so two parameters both numbered 5
 * give two Critical entries. There is no Repair override here; Description only names the
 * parameter, its phase and its class.
 */
using Microsoft.VisualBasic.CompilerServices;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck
{
	[System.Runtime.InteropServices.ComVisible(true)]
	public class ParameterUniqueError : ConsistencyError
	{
		private BatchConfigDataSet.BC_PARAMSRow ParameterRow;

		public ParameterUniqueError(BatchConfigDataSet.BC_PARAMSRow data) : base("Unique", ConsistencyError.ConsistencyErrorSeverety.Critical)
		{
			this.ParameterRow = data;
		}

		public override string Description
		{
			get
			{
				// The class is found by a Select on BC_CLASSES by the phase's BC_CLASS_NO;
				// array[0] throws if no class matches.
				BatchConfigDataSet.BC_CLASSESRow[] array = (BatchConfigDataSet.BC_CLASSESRow[])this.ParameterRow.Table.DataSet.Tables["BC_CLASSES"].Select("NO = " + Conversions.ToString(this.ParameterRow.BC_PHASESRow.BC_CLASS_NO));
				string result = string.Format("The Parameter Number of Parameter '{0}' in Phase '{1}' of Class '{2}' is not Unique", this.ParameterRow.NO + ": " + this.ParameterRow.TEXT_0, this.ParameterRow.BC_PHASESRow.NO + ": " + this.ParameterRow.BC_PHASESRow.TEXT_0, this.ParameterRow.BC_PHASESRow.BC_CLASS_NO + ": " + array[0].TEXT_0);
				return result;
			}
		}

		public override string RepairDetails
		{
			get
			{
				string result = "No Automatic Repair Possible. Please Manually adjust the corresponding Parameter Numbers, so they no longer collide with each other";
				return result;
			}
		}

		public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
		{
			List<ConsistencyError> list = new List<ConsistencyError>();
			using (IEnumerator<BatchConfigDataSet.BC_PHASESRow> enumerator = ConfigDataset.BC_PHASES.GetEnumerator())
			{
				while (enumerator.MoveNext())
				{
					BatchConfigDataSet.BC_PHASESRow phase = enumerator.Current;
					if (phase.RowState == DataRowState.Deleted)
					{
						continue;
					}
					// Only parameters of this one phase are compared, so equal numbers in
					// different phases are allowed.
					DataRow[] bC_PARAMSRows = phase.GetBC_PARAMSRows();
					int i = 0;
					while (i < bC_PARAMSRows.Length)
					{
						DataRow param = bC_PARAMSRows[i];
						if (!ParameterUniqueError.IsUniqueNumber(bC_PARAMSRows, param))
						{
							list.Add(new ParameterUniqueError((BatchConfigDataSet.BC_PARAMSRow)param));
						}
						i++;
					}
				}
			}
			return list;
		}

		/// <summary>
		/// Compares the integer value of NO against every other row; the reference test keeps the
		/// row from matching itself, so a one-row array returns true.
		/// </summary>
		private static bool IsUniqueNumber(DataRow[] rows, DataRow row)
		{
			checked
			{
				for (int i = 0; i <= rows.Length - 1; i++)
				{
					DataRow otherRow = rows[i];
					if (!object.ReferenceEquals(otherRow, row) && Conversions.ToInteger(otherRow["NO"]) == Conversions.ToInteger(row["NO"]))
					{
						return false;
					}
				}
				return true;
			}
		}
	}
}
