/*
 * Holds static state shared by the configuration editor: the current configuration dataset, a
 * validation switch passed on to that dataset, and a material configuration loaded during static
 * initialization. GetMaxValue finds the largest integer in a column across rows, a table or a
 * binding source, and GetNextNumber derives the next free number from it. Other helpers build a
 * class table with area names and check whether a control module is linked to a unit.
 */
using System;
using System.Data;
using System.Windows.Forms;
using SeldaRio.BatchXpert.DataBase;

namespace WeldeNia
{
	public static class ConfigDataSetHelper
	{
		/// <summary>
		/// Assigning this field does not apply the stored validation flag to the dataset, so set
		/// ValidationDisabled after the dataset is assigned.
		/// </summary>
		public static BatchConfigDataSet batchConfigDataSet;
		private static bool _validationDisabled;
		/// <summary>
		/// Loaded when the class is first used, so an exception from Load surfaces as a type
		/// initialization error.
		/// </summary>
		public static MaterialConfig MaterialConfig = LoadMaterialDataset();

		public static bool ValidationDisabled
		{
			get
			{
				return _validationDisabled;
			}
			set
			{
				_validationDisabled = value;
				if (batchConfigDataSet != null)
				{
					batchConfigDataSet.LimitValidationDisabled = value;
				}
			}
		}

		static ConfigDataSetHelper()
		{
			ValidationDisabled = false;
		}

		/// <summary>
		/// An empty array returns null, and every row's field must hold an int because a DBNull
		/// makes the cast throw.
		/// </summary>
		public static int? GetMaxValue(DataRow[] rows, string fieldName)
		{
			int? Result = null;
			foreach (DataRow row in rows)
			{
				if ((Result == null) || ((int)row[fieldName] > (int)Result))
				{
					Result = (int)row[fieldName];
				}
			}
			return Result;
		}

		public static int? GetMaxValue(DataTable table, string fieldName)
		{
			return GetMaxValue(table.Select(), fieldName);
		}

		/// <summary>
		/// Items that are not DataRowView are skipped, so a source holding no such items returns
		/// null, like an empty one.
		/// </summary>
		public static int? GetMaxValue(BindingSource source, string fieldName)
		{
			int? Result = null;
			foreach (Object obj in source)
			{
				if (obj is DataRowView)
				{
					DataRow row = ((DataRowView)obj).Row;
					if (Result == null || (int)row[fieldName] > Result)
					{
						Result = (int)row[fieldName];
					}
				}
			}
			return Result;
		}
		/// <summary>
		/// Example: values 3, 7 and 5 give 8, while no rows give firstno; the shorter overloads
		/// start at 1.
		/// </summary>
		public static int GetNextNumber(DataRow[] rows, string fieldName, int firstno)
		{
			int? MaxValue = GetMaxValue(rows, fieldName);
			if (MaxValue == null)
			{
				return firstno;
			}
			else
			{
				return (int)MaxValue + 1;
			}
		}

		public static int GetNextNumber(DataRow[] rows, string fieldName)
		{
			return GetNextNumber(rows, fieldName, 1);
		}

		public static int GetNextNumber(DataTable table, string fieldName, int firstno)
		{
			return GetNextNumber(table.Select(), fieldName, firstno);
		}

		public static int GetNextNumber(DataTable table, string fieldName)
		{
			return GetNextNumber(table, fieldName, 1);
		}

		public static int GetNextNumber(BindingSource source, string fieldName, int firstno)
		{
			int? MaxValue = GetMaxValue(source, fieldName);
			if (MaxValue == null)
			{
				return firstno;
			}
			else
			{
				return (int)MaxValue + 1;
			}
		}

		public static int GetNextNumber(BindingSource source, string fieldName)
		{
			return GetNextNumber(source, fieldName, 1);
		}

		/// <summary>
		/// Copies the class table's columns and rows into a detached table, plus a last column,
		/// NameWithArea, set to the class text, ' - ', and the parent area's text in the current
		/// language column. Each class row needs a parent area row, because indexing a missing one
		/// throws.
		/// </summary>
		public static DataTable ClassWithAreaRow(BatchConfigDataSet.BC_CLASSESDataTable Classes)
		{
			DataTable Result = new DataTable();

			foreach (DataColumn col in Classes.Columns)
			{
				Result.Columns.Add(col.ColumnName, col.DataType);
			}
			Result.Columns.Add("NameWithArea", typeof(String));
			foreach (BatchConfigDataSet.BC_CLASSESRow clsRow in Classes)
			{
				DataRow row = Result.NewRow();
				row.ItemArray = clsRow.ItemArray;
				row["NameWithArea"] = String.Format("{0} - {1}", clsRow[LanguageHelper.LanguageFieldName].ToString(), ((BatchConfigDataSet.BC_AREASRow)clsRow.BC_AREASRow)[LanguageHelper.LanguageFieldName]);
				Result.Rows.Add(row);
			}
			return Result;
		}

		public static bool ModuleHasUnitAssigned(DataRow controlModuleRow)
		{
			// ControlModule in einer CU?
			DataSet ds = controlModuleRow.Table.DataSet;
			// The module type is the table name without its first three characters, in upper case,
			// so a table named BC_xyz gives XYZ.
			string moduletype = controlModuleRow.Table.TableName.Remove(0, 3).ToUpper();
			// Any unit-to-module link with the same PLC number, module number and type counts as
			// an assignment.
			DataRow[] rs = ds.Tables["BC_UNIT_CM"].Select(string.Format("MOD_PLC_NO = {0} and MOD_NO = {1} and MOD_TYPE = '{2}'", controlModuleRow["BC_PLC_NO"].ToString(), controlModuleRow["NO"].ToString(), moduletype));
			return (rs.Length > 0);
		}
		
		private static MaterialConfig LoadMaterialDataset()
		{
			var materialDataset = new MaterialConfig();
			materialDataset.Load();
			return materialDataset;
		}

	}
}
