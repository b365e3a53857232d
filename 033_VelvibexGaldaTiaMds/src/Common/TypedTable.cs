/*
 * Makes a DataTable that builds its rows as TRow, so each row read through the indexer is already
 * typed, and gives TRow typed getters and setters over its columns. GetRowType and
 * NewRowFromBuilder tell the DataTable which row class to create. CreateInstance keeps copies made
 * by the DataTable base class of the derived table type. In TypedRow, null and DBNull map onto
 * each other, and a Point is stored as "x;y" text.
 */
using System;
using System.Data;
using System.Drawing;
using System.Globalization;
using System.Reflection;

namespace Velvibex.GaldaTia.Ms.Common
{
    /// <summary>A DataTable whose rows are of the row class TRow (a typed DataSet table).</summary>
    public class TypedTable<TRow> : DataTable where TRow : TypedRow
    {
        public TypedTable() { }
        public TypedTable(string name, params object[] columns)
            : base(name)
        {
            // Columns come as name/type pairs: ("Title", typeof(string), "Minimum",
            // typeof(double)) gives two columns, so the array needs an even length.
            for (int i = 0; i < columns.Length; i += 2)
                Columns.Add((string)columns[i], (Type)columns[i + 1]);
        }

        public int Count { get { return Rows.Count; } }
        public TRow this[int index] { get { return (TRow)Rows[index]; } }
        protected override Type GetRowType() { return typeof(TRow); }
        protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
        {
            // NonPublic is included so that TRow's protected internal builder constructor can be
            // reached; TRow must declare one taking a DataRowBuilder.
            return (TRow)Activator.CreateInstance(typeof(TRow), BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { builder }, null);
        }
        /// <summary>
        /// The true argument allows a non-public parameterless constructor of the derived table.
        /// </summary>
        protected override DataTable CreateInstance() { return (DataTable)Activator.CreateInstance(GetType(), true); }
        public TRow NewTypedRow() { return (TRow)NewRow(); }
        public TRow FindByKey(object key) { return (TRow)Rows.Find(key); }
    }

    /// <summary>Row of a TypedTable: typed access to its columns (text columns give null for DBNull).</summary>
    public class TypedRow : DataRow
    {
        protected internal TypedRow(DataRowBuilder builder) : base(builder) { }

        protected T Get<T>(string column)
        {
            object value = this[column];
            if (value == DBNull.Value)
            {
                // For reference and nullable types, DBNull reads as null: Get<string> returns null
                // and Get<double?> returns null, but Get<double> throws.
                if (default(T) == null) return default(T);
                throw new StrongTypingException("The value of column '" + column + "' is DBNull.");
            }
            return (T)value;
        }

        protected void Set(string column, object value) { this[column] = value ?? DBNull.Value; }

        protected Point GetPoint(string column)
        {
            // Invariant culture makes "12;-4" read as Point(12, -4) under any UI culture, matching
            // SetPoint.
            var parts = Get<string>(column).Split(';');
            return new Point(int.Parse(parts[0], CultureInfo.InvariantCulture), int.Parse(parts[1], CultureInfo.InvariantCulture));
        }

        protected void SetPoint(string column, Point p) { this[column] = p.X.ToString(CultureInfo.InvariantCulture) + ";" + p.Y.ToString(CultureInfo.InvariantCulture); }
    }
}
