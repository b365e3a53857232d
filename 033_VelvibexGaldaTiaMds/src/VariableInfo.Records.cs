using System;
using System.Data;
using System.Data.Common;
using System.Drawing;
using System.Globalization;

namespace Velvibex.GaldaTia.Mds {
	/// <summary>
	/// A variable's description from the recorder configuration: a MrsVariableConfig row (mrsConfig.xml or the
	/// header of a .gdf archive, all columns text) or a MS_CHANNEL_CONFIG record of a SQL archive.
	/// </summary>
	internal partial class VariableInfo {
		
		internal VariableInfo(DataRow row)
			: this(column => row.Table.Columns.Contains(column) ? row[column] : null,
			"Guid", "ArchiveGuid", "Name", "VarName", "IdInArchive", "Unit", "MinDisplayValue", "MaxDisplayValue",
			"DisplayColor", "Type", "SampleMode", "SampleInterval", "PreprocessingExpression") {
		}
		
		internal VariableInfo(DbDataRecord record)
			: this(column => { int i = FindOrdinal(record, column); return i < 0 ? null : record.GetValue(i); },
			"GUID", "ARCHIVE_GUID", "NAME", "VAR_NAME", "ID_IN_ARCHIVE", "UNIT", "MIN_DISPLAY_VALUE", "MAX_DISPLAY_VALUE",
			"DISPLAY_COLOR", "TYPE", "SAMPLE_MODE", "SAMPLE_INTERVAL", "PREPROCESSING_EXPRESSION") {
		}
		
		VariableInfo(Func<string, object> get, params string[] c)
			: this(ToGuid(get(c[0])), ToGuid(get(c[1])), Text(get(c[2])), Text(get(c[3])), Convert.ToInt16(get(c[4]), CultureInfo.InvariantCulture),
			Text(get(c[5])), ToDouble(get(c[6])), ToDouble(get(c[7])), ToColor(get(c[8])), Type.GetType(Text(get(c[9])) ?? ""),
			Text(get(c[10])) == null ? SampleMode.Asynchronous : (SampleMode)Enum.Parse(typeof(SampleMode), Text(get(c[10]))),
			ToTimeSpan(get(c[11])), Text(get(c[12])) ?? "") {
		}
		
		static int FindOrdinal(DbDataRecord record, string column) {
			for (int i = 0; i < record.FieldCount; i++)
				if (String.Equals(record.GetName(i), column, StringComparison.OrdinalIgnoreCase))
					return i;
			return -1;
		}
		
		static string Text(object value) {
			return value == null || value == DBNull.Value ? null : Convert.ToString(value, CultureInfo.InvariantCulture);
		}
		
		static Guid ToGuid(object value) {
			if (value is Guid) return (Guid)value;
			return Text(value) == null ? Guid.Empty : new Guid(Text(value));
		}
		
		static double? ToDouble(object value) {
			string text = Text(value);
			return String.IsNullOrEmpty(text) ? (double?)null : Double.Parse(text, CultureInfo.InvariantCulture);
		}
		
		/// <summary>An HTML colour ("#RRGGBB" or a colour name); empty gives none.</summary>
		static Color? ToColor(object value) {
			string text = Text(value);
			return String.IsNullOrEmpty(text) ? (Color?)null : ColorTranslator.FromHtml(text);
		}
		
		/// <summary>A TimeSpan text ("00:00:01"), or a number of milliseconds from a SQL column.</summary>
		static TimeSpan ToTimeSpan(object value) {
			if (value == null || value == DBNull.Value) return TimeSpan.FromSeconds(1);
			if (!(value is string)) return TimeSpan.FromMilliseconds(Convert.ToDouble(value, CultureInfo.InvariantCulture));
			return TimeSpan.Parse((string)value, CultureInfo.InvariantCulture);
		}
	}
}
