/*
 * Provides the shared base for the typed tables and their adapters. Column specs become
 * DataColumns, keys and self-numbering columns, and rows of the typed class are created through
 * reflection. TableCommands derives an SqlDataAdapter from one such table, with SELECT, INSERT,
 * UPDATE and DELETE commands whose parameters follow its columns and key. TableAdapterBase builds
 * that adapter lazily from a fresh table instance and the current connection, fills tables through
 * it or through ad hoc queries, and writes changes back through it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;
using System.Runtime.Serialization;

namespace SeldaRio.BatchXpert.DataBase
{
    /// <summary>
    /// The columns of a typed table, written as "NAME type" items separated by commas. Types: int, short, double,
    /// real, string, bool, date, bytes. A "*" after the type marks a key column, a "+" an identity column that the
    /// table numbers itself (-1, -2, ... until the database gives the real value).
    /// </summary>
    internal static class TypedColumns
    {
        /// <summary>
        /// Parses the spec one item at a time. For "NO int*+", the parts are NO and int*+;
        /// stripping * and + leaves the type int, the "+" makes the column number itself from -1
        /// downward, and the "*" adds it to the key. Several "*" columns form a composite key in
        /// the order they are listed.
        /// </summary>
        public static void Add(DataTable table, string columns)
        {
            var keys = new List<DataColumn>();
            foreach (string item in columns.Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries))
            {
                // Name and type must be separated by exactly one space. A second space leaves an
                // empty type, which ColumnType rejects with an exception, and an item with no type
                // makes parts[1] throw IndexOutOfRangeException.
                string[] parts = item.Trim().Split(' ');
                string type = parts[1].TrimEnd('*', '+');
                var column = new DataColumn(parts[0], ColumnType(type));
                if (parts[1].Contains("+"))
                {
                    column.AutoIncrement = true;
                    column.AutoIncrementSeed = -1;
                    column.AutoIncrementStep = -1;
                }
                table.Columns.Add(column);
                if (parts[1].Contains("*"))
                    keys.Add(column);
            }
            // Setting PrimaryKey also makes the key columns unique and non-null.
            if (keys.Count > 0)
                table.PrimaryKey = keys.ToArray();
        }

        /// <summary>
        /// The spec word real gives float and double gives double, which match Real and Float in
        /// SqlType.
        /// </summary>
        private static Type ColumnType(string type)
        {
            switch (type)
            {
                case "int": return typeof(int);
                case "short": return typeof(short);
                case "double": return typeof(double);
                case "real": return typeof(float);
                case "string": return typeof(string);
                case "bool": return typeof(bool);
                case "date": return typeof(DateTime);
                case "bytes": return typeof(byte[]);
                default: throw new ArgumentException("unknown column type " + type);
            }
        }
    }

    /// <summary>
    /// Base of the typed tables of the data sets: builds the columns from their list and creates rows of TRow.
    /// </summary>
    [Serializable]
    public abstract class TypedDataTable<TRow> : TypedTableBase<TRow> where TRow : DataRow
    {
        protected TypedDataTable(string tableName, string columns)
        {
            TableName = tableName;
            BeginInit();
            TypedColumns.Add(this, columns);
            EndInit();
        }

        /// <summary>
        /// Used by deserialization; the columns come from the serialized data, not from a spec.
        /// </summary>
        protected TypedDataTable(SerializationInfo info, StreamingContext context) : base(info, context)
        {
        }

        public int Count
        {
            get { return Rows.Count; }
        }

        public TRow this[int index]
        {
            get { return (TRow)Rows[index]; }
        }

        internal void InitVars()
        {
        }

        /// <summary>
        /// Adds a row from the values of the columns in their order; identity columns are left out.
        /// </summary>
        protected TRow AddRowValues(params object[] values)
        {
            // For M_SUPPLIER_CONTACT, ID is skipped, so values[0] fills M_SUPPLIER_NO and
            // values[1] fills TITEL, and a null value is stored as DBNull. Passing fewer values
            // than there are non-identity columns throws IndexOutOfRangeException, and extra
            // values are ignored.
            TRow row = (TRow)NewRow();
            int i = 0;
            foreach (DataColumn column in Columns)
            {
                if (column.AutoIncrement)
                    continue;
                row[column] = values[i] ?? DBNull.Value;
                i++;
            }
            Rows.Add(row);
            return row;
        }

        protected TRow FindRow(params object[] key)
        {
            // Returns null when no row matches, and throws when the table has no primary key; the
            // key values must be given in key-column order.
            return (TRow)Rows.Find(key);
        }

        protected override Type GetRowType()
        {
            return typeof(TRow);
        }

        protected override DataRow NewRowFromBuilder(DataRowBuilder builder)
        {
            // Row constructors are internal, so both public and non-public instance constructors
            // are searched, with the builder as the only argument.
            return (TRow)Activator.CreateInstance(typeof(TRow), BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { builder }, null);
        }

        protected override DataTable CreateInstance()
        {
            // DataTable calls this when it makes a new table of the same kind, as in Clone, so the
            // copy is again of the typed subclass; the true argument allows a non-public
            // parameterless constructor.
            return (DataTable)Activator.CreateInstance(GetType(), true);
        }
    }

    /// <summary>
    /// The SqlDataAdapter of one typed table: SELECT * of the table, and INSERT, UPDATE and DELETE made from the typed
    /// table's columns and key, all values as parameters. Identity columns are neither inserted nor updated: the INSERT
    /// reads the new row back, so that the row gets the number the database gave it.
    /// </summary>
    internal static class TableCommands
    {
        public static SqlDataAdapter CreateAdapter(DataTable table, SqlConnection connection)
        {
            var columns = new List<string>();
            var values = new List<string>();
            var sets = new List<string>();
            var keys = new List<string>();
            var insert = new SqlCommand("", connection);
            var update = new SqlCommand("", connection);
            var delete = new SqlCommand("", connection);
            foreach (DataColumn column in table.Columns)
            {
                string name = column.ColumnName;
                if (column.AutoIncrement)
                    continue;
                columns.Add("[" + name + "]");
                values.Add("@" + name);
                sets.Add("[" + name + "] = @" + name);
                // Insert and update each get their own parameter objects, because an SqlParameter
                // can belong to only one collection.
                insert.Parameters.Add(Parameter("@" + name, column, DataRowVersion.Current));
                update.Parameters.Add(Parameter("@" + name, column, DataRowVersion.Current));
            }
            foreach (DataColumn column in table.PrimaryKey)
            {
                keys.Add("[" + column.ColumnName + "] = @Original_" + column.ColumnName);
                // Key parameters read the original row version, so an update that changes the key
                // still finds the row under its old value.
                update.Parameters.Add(Parameter("@Original_" + column.ColumnName, column, DataRowVersion.Original));
                delete.Parameters.Add(Parameter("@Original_" + column.ColumnName, column, DataRowVersion.Original));
            }
            string where = string.Join(" AND ", keys);
            insert.CommandText = string.Format("INSERT INTO [{0}] ({1}) VALUES ({2})", table.TableName, string.Join(", ", columns), string.Join(", ", values));
            // For an identity column, the INSERT is followed by a SELECT of the new row. Under the
            // command's default row-update setting, the returned values are written into the
            // DataRow, replacing its local -1.
            foreach (DataColumn column in table.Columns)
                if (column.AutoIncrement)
                    insert.CommandText += string.Format("; SELECT * FROM [{0}] WHERE [{1}] = SCOPE_IDENTITY()", table.TableName, column.ColumnName);
            update.CommandText = string.Format("UPDATE [{0}] SET {1} WHERE {2}", table.TableName, string.Join(", ", sets), where);
            delete.CommandText = string.Format("DELETE FROM [{0}] WHERE {1}", table.TableName, where);

            var adapter = new SqlDataAdapter(new SqlCommand("SELECT * FROM [" + table.TableName + "]", connection));
            adapter.InsertCommand = insert;
            adapter.UpdateCommand = update;
            adapter.DeleteCommand = delete;
            // Maps the default source name Table to the typed table's name, so a Fill into a
            // DataSet lands in that table.
            adapter.TableMappings.Add("Table", table.TableName);
            return adapter;
        }

        private static SqlParameter Parameter(string name, DataColumn column, DataRowVersion version)
        {
            var parameter = new SqlParameter(name, SqlType(column.DataType));
            parameter.SourceColumn = column.ColumnName;
            parameter.SourceVersion = version;
            return parameter;
        }

        private static SqlDbType SqlType(Type type)
        {
            if (type == typeof(int)) return SqlDbType.Int;
            if (type == typeof(short)) return SqlDbType.SmallInt;
            if (type == typeof(double)) return SqlDbType.Float;
            if (type == typeof(float)) return SqlDbType.Real;
            if (type == typeof(bool)) return SqlDbType.Bit;
            if (type == typeof(DateTime)) return SqlDbType.DateTime;
            if (type == typeof(byte[])) return SqlDbType.VarBinary;
            return SqlDbType.NVarChar;
        }
    }

    /// <summary>
    /// Base of the table adapters: reads one table, or the rows of a query, and writes it back through the table's
    /// TableCommands adapter.
    /// </summary>
    [DesignerCategory("code")]
    public abstract class TableAdapterBase<TTable> : Component where TTable : DataTable, new()
    {
        private SqlDataAdapter _adapter;
        private SqlConnection _connection;
        private bool _clearBeforeFill = true;

        protected abstract SqlConnection CreateDefaultConnection();

        public SqlConnection Connection
        {
            get
            {
                if (_connection == null)
                    _connection = CreateDefaultConnection();
                return _connection;
            }
            // Re-points the four commands of an adapter that already exists; an adapter built
            // later takes the connection when it is created.
            set
            {
                _connection = value;
                if (_adapter != null)
                {
                    _adapter.SelectCommand.Connection = value;
                    _adapter.InsertCommand.Connection = value;
                    _adapter.UpdateCommand.Connection = value;
                    _adapter.DeleteCommand.Connection = value;
                }
            }
        }

        /// <summary>
        /// When true, every fill empties the table first. When false, rows are added, and rows
        /// whose primary key is already present are refreshed instead.
        /// </summary>
        public bool ClearBeforeFill
        {
            get { return _clearBeforeFill; }
            set { _clearBeforeFill = value; }
        }

        internal SqlDataAdapter Adapter
        {
            get
            {
                if (_adapter == null)
                    InitAdapter();
                return _adapter;
            }
        }

        private void InitAdapter()
        {
            // A new, empty TTable is used only for its columns, key and name; the adapter then
            // serves every table that is passed to Update.
            _adapter = TableCommands.CreateAdapter(new TTable(), Connection);
        }

        public virtual int Fill(TTable dataTable)
        {
            // Runs the adapter's SELECT text through FillBy, so it honours ClearBeforeFill and
            // uses a command of its own rather than the adapter's.
            return FillBy(dataTable, Adapter.SelectCommand.CommandText);
        }

        public virtual TTable GetData()
        {
            var table = new TTable();
            Fill(table);
            return table;
        }

        /// <summary>
        /// Fills the table with the rows of a query; the arguments are the query's parameters as name, value pairs.
        /// </summary>
        protected int FillBy(TTable dataTable, string query, params object[] parameters)
        {
            // Parameters come in pairs: ("@NO", 5) adds @NO with the value 5. An odd count throws
            // IndexOutOfRangeException on the missing value, and a name that is not a string
            // throws InvalidCastException.
            var command = new SqlCommand(query, Connection);
            for (int i = 0; i < parameters.Length; i += 2)
                command.Parameters.AddWithValue((string)parameters[i], parameters[i + 1]);
            if (_clearBeforeFill)
                dataTable.Clear();
            // SqlDataAdapter opens a closed connection for the fill and closes it again. The
            // result is the number of rows added or refreshed.
            return new SqlDataAdapter(command).Fill(dataTable);
        }

        protected TTable GetDataBy(string query, params object[] parameters)
        {
            var table = new TTable();
            FillBy(table, query, parameters);
            return table;
        }

        public virtual int Update(TTable dataTable)
        {
            // Sends an INSERT, UPDATE or DELETE for each changed row according to its RowState and
            // accepts the changes of rows that succeed; unchanged rows send nothing.
            return Adapter.Update(dataTable);
        }

        public virtual int Update(DataSet dataSet)
        {
            // Picks the data set's table by the name that a fresh TTable carries.
            return Adapter.Update(dataSet, new TTable().TableName);
        }

        public virtual int Update(DataRow[] dataRows)
        {
            return Adapter.Update(dataRows);
        }

        public virtual int Update(DataRow dataRow)
        {
            return Adapter.Update(new[] { dataRow });
        }
    }
}
