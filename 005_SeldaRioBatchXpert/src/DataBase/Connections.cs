using System;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Runtime.InteropServices;
using SeldaRio.BatchXpert.Configuration;

namespace SeldaRio.BatchXpert.DataBase
{
    /// <summary>
    /// Which of the three texts (TEXT_0, TEXT_1, TEXT_2) of the databases is shown.
    /// </summary>
    [ComVisible(true)]
    public enum EnumLanguageID
    {
        LangID0 = 0,
        Lang1 = 1,
        Lang2 = 2
    }

    /// <summary>
    /// The kind of a unit (BC_UNITS.TYPE, BDE_UNIT.TYPE).
    /// </summary>
    [ComVisible(true)]
    public enum EnumUnitType
    {
        MainUnit = 0,
        AuxiliaryUnit = 1
    }

    /// <summary>
    /// Common part of the database connections BatchConfig, BDE and MaterialConfig: the connection string (by default
    /// from the BatchXpert settings), one shared SqlConnection, the text language and the schema version that the
    /// catalog's version table holds.
    /// </summary>
    [ComVisible(true)]
    [DesignerCategory("code")]
    public abstract class DatabaseConnectionBase : Component
    {
        private string _ConnectionString;
        private SqlConnection _SQLConnection;
        private EnumLanguageID _LanguageID = EnumLanguageID.LangID0;

        protected DatabaseConnectionBase(string ConnectionString)
        {
            _ConnectionString = ConnectionString;
        }

        protected DatabaseConnectionBase(SqlConnection Connection)
        {
            _SQLConnection = Connection;
            _ConnectionString = Connection.ConnectionString;
        }

        /// <summary>the table whose highest VERSION is the schema version of the catalog</summary>
        protected abstract string VersionTable { get; }

        /// <summary>the lowest schema version this library works with</summary>
        public abstract Version RequiredVersion { get; }

        public string ConnectionString
        {
            get { return _ConnectionString; }
            set
            {
                _ConnectionString = value;
                _SQLConnection = null;
            }
        }

        /// <summary>
        /// The connection every reader and writer of this database shares (they lock it while they use it).
        /// </summary>
        [Browsable(false)]
        public SqlConnection SQLConnection
        {
            get
            {
                if (_SQLConnection == null)
                    _SQLConnection = new SqlConnection(_ConnectionString);
                return _SQLConnection;
            }
        }

        public string InitialCatalog
        {
            get { return new SqlConnectionStringBuilder(_ConnectionString).InitialCatalog; }
        }

        public EnumLanguageID LanguageID
        {
            get { return _LanguageID; }
            set { _LanguageID = value; }
        }

        /// <summary>
        /// The schema version of the database: the highest VERSION of its version table, 1.0.0.0 when the database has
        /// no version table yet.
        /// </summary>
        public Version GetVersion()
        {
            var cmd = new SqlCommand("SELECT MAX(VERSION) FROM " + VersionTable, SQLConnection);
            lock (SQLConnection)
            {
                bool wasClosed = SQLConnection.State != ConnectionState.Open;
                if (wasClosed)
                    SQLConnection.Open();
                try
                {
                    object version = cmd.ExecuteScalar();
                    if (version == null || version is DBNull)
                        return new Version(1, 0, 0, 0);
                    return new Version(Convert.ToString(version));
                }
                catch (SqlException ex) when (ex.Number == 208)
                {
                    return new Version(1, 0, 0, 0);
                }
                finally
                {
                    if (wasClosed)
                        SQLConnection.Close();
                }
            }
        }

        /// <summary>
        /// True when the database's schema version is at least the required one.
        /// </summary>
        public bool isCompatible
        {
            get { return GetVersion() >= RequiredVersion; }
        }
    }

    /// <summary>
    /// The batch data database (catalog BDE): batches, units, events and manual operations.
    /// </summary>
    [ComVisible(true)]
    public class BDE : DatabaseConnectionBase
    {
        public BDE() : this(DefaultSQLConnectionString)
        {
        }

        public BDE(string ConnectionString) : base(ConnectionString)
        {
        }

        public BDE(SqlConnection Connection) : base(Connection)
        {
        }

        /// <summary>the BDE connection of the BatchXpert settings</summary>
        public static string DefaultSQLConnectionString
        {
            get { return GeneralBatchXpertSettings.Instance.BdeConnection; }
        }

        protected override string VersionTable
        {
            get { return "BDE_VERSION"; }
        }

        public override Version RequiredVersion
        {
            get { return new Version(1, 0, 0, 0); }
        }
    }

    /// <summary>
    /// The batch configuration database (catalog BatchConfig) with the data set that holds all of it while it is
    /// edited.
    /// </summary>
    [ComVisible(true)]
    public class BatchConfig : DatabaseConnectionBase
    {
        /// <summary>
        /// The tables in the order they are read and written: each after the tables it refers to.
        /// </summary>
        private static readonly string[] TableOrder =
        {
            "BC_LIMITS", "BC_VERSION", "PROJECT_INFORMATION", "BC_STATIONS", "BC_AREAS", "BC_ENG_UNITS", "BC_ENUMS", "BC_ENUM_VALS",
            "BC_PARAM_TYPES", "BC_PARAM_VISU", "BC_PLCS", "BC_CLASSES", "BC_PROPERTIES", "BC_PHASES", "BC_PARAMS", "BC_RECIPE_TEXT",
            "BC_RECIPES", "BC_STEP_PHASES", "BC_STEP_SETPOINTS", "BC_UNITS", "BC_ACT", "BC_AIN", "BC_DIN", "BC_COUNTER", "BC_PID",
            "BC_MSG", "BC_SWITCH", "BC_FC", "BC_MODULX", "BC_VALUES", "BC_MM", "BC_POLYGON", "BC_UNIT_CM"
        };

        private BatchConfigDataSet _DataSet;
        private bool _DataSetLoaded;
        private string _UserName = System.Environment.UserName;

        public event EventHandler isDirtyChanged;

        public BatchConfig() : this(DefaultSQLConnectionString)
        {
        }

        public BatchConfig(string ConnectionString) : base(ConnectionString)
        {
        }

        public BatchConfig(SqlConnection Connection) : base(Connection)
        {
        }

        /// <summary>the BatchConfig connection of the BatchXpert settings</summary>
        public static string DefaultSQLConnectionString
        {
            get { return GeneralBatchXpertSettings.Instance.BatchConfigConnection; }
        }

        protected override string VersionTable
        {
            get { return "BC_VERSION"; }
        }

        public override Version RequiredVersion
        {
            get { return new Version(1, 0, 0, 0); }
        }

        /// <summary>
        /// The user that recipe changes are recorded for.
        /// </summary>
        public string UserName
        {
            get { return _UserName; }
            set
            {
                _UserName = value;
                if (_DataSet != null)
                    _DataSet.UserName = value;
            }
        }

        /// <summary>
        /// The whole configuration, filled by Load.
        /// </summary>
        [Browsable(false)]
        public BatchConfigDataSet DataSet
        {
            get
            {
                if (_DataSet == null)
                {
                    _DataSet = new BatchConfigDataSet();
                    _DataSet.UserName = _UserName;
                    _DataSet.HasChangesChanged += (s, e) => isDirtyChanged?.Invoke(this, EventArgs.Empty);
                }
                return _DataSet;
            }
        }

        /// <summary>True while the data set holds changes that Save has not written.</summary>
        public bool isDirty
        {
            get { return _DataSet != null && _DataSet.HasChanges(); }
        }

        /// <summary>True once Load has read the configuration into DataSet.</summary>
        public bool isDataSetLoaded
        {
            get { return _DataSetLoaded; }
        }

        /// <summary>
        /// Reads every table of the database into DataSet (the licence limits in BC_LIMITS first, so that they
        /// apply to the rows read after them).
        /// </summary>
        public void Load()
        {
            BatchConfigDataSet ds = DataSet;
            ds.DisableRecipeChangeTracking();
            lock (SQLConnection)
            {
                ds.Clear();
                // rows read from the database are complete: no setpoints are added for the steps and parameters read
                bool cascading = ds.CascadingAddingDeletingDisabled;
                ds.CascadingAddingDeletingDisabled = true;
                try
                {
                    foreach (string name in TableOrder)
                        TableCommands.CreateAdapter(ds.Tables[name], SQLConnection).Fill(ds.Tables[name]);
                }
                finally
                {
                    ds.CascadingAddingDeletingDisabled = cascading;
                }
            }
            ds.AcceptChanges();
            ds.EnableRecipeChangeTracking();
            _DataSetLoaded = true;
            isDirtyChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Writes the changes of DataSet: new and changed rows parents first, deleted rows children first.
        /// </summary>
        public void Save()
        {
            BatchConfigDataSet ds = DataSet;
            lock (SQLConnection)
            {
                for (int i = TableOrder.Length - 1; i >= 0; i--)
                {
                    DataTable table = ds.Tables[TableOrder[i]];
                    DataRow[] deleted = table.Select(null, null, DataViewRowState.Deleted);
                    if (deleted.Length > 0)
                        TableCommands.CreateAdapter(table, SQLConnection).Update(deleted);
                }
                foreach (string name in TableOrder)
                {
                    DataTable table = ds.Tables[name];
                    DataRow[] changed = table.Select(null, null, DataViewRowState.Added | DataViewRowState.ModifiedCurrent);
                    if (changed.Length > 0)
                        TableCommands.CreateAdapter(table, SQLConnection).Update(changed);
                }
            }
            ds.DisableRecipeChangeTracking();
            ds.EnableRecipeChangeTracking();
            isDirtyChanged?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// Drops every change made since the last Load or Save.
        /// </summary>
        public void Reject()
        {
            DataSet.RejectChanges();
            isDirtyChanged?.Invoke(this, EventArgs.Empty);
        }
    }

    /// <summary>
    /// The material database (catalog Material) with the data set that holds it while it is edited.
    /// </summary>
    [ComVisible(true)]
    public class MaterialConfig : DatabaseConnectionBase
    {
        private MaterialDataSet _DataSet;

        public MaterialConfig() : this(DefaultSQLConnectionString)
        {
        }

        public MaterialConfig(string ConnectionString) : base(ConnectionString)
        {
        }

        public MaterialConfig(SqlConnection Connection) : base(Connection)
        {
        }

        /// <summary>the Material connection of the BatchXpert settings</summary>
        public static string DefaultSQLConnectionString
        {
            get { return GeneralBatchXpertSettings.Instance.MaterialConnection; }
        }

        protected override string VersionTable
        {
            get { return "M_VERSION"; }
        }

        public override Version RequiredVersion
        {
            get { return new Version(1, 0, 0, 0); }
        }

        [Browsable(false)]
        public MaterialDataSet DataSet
        {
            get
            {
                if (_DataSet == null)
                    _DataSet = new MaterialDataSet();
                return _DataSet;
            }
        }

        public bool isDirty
        {
            get { return _DataSet != null && _DataSet.HasChanges(); }
        }

        /// <summary>The user that edits the materials.</summary>
        public string UserName { get; set; } = System.Environment.UserName;

        /// <summary>Reads every table of the material database into DataSet.</summary>
        public void Load()
        {
            lock (SQLConnection)
            {
                DataSet.Clear();
                foreach (DataTable table in DataSet.Tables)
                    TableCommands.CreateAdapter(table, SQLConnection).Fill(table);
            }
            DataSet.AcceptChanges();
        }

        /// <summary>Writes the changes of DataSet: deleted rows children first, then new and changed rows parents first.</summary>
        public void Save()
        {
            lock (SQLConnection)
            {
                for (int i = DataSet.Tables.Count - 1; i >= 0; i--)
                {
                    DataRow[] deleted = DataSet.Tables[i].Select(null, null, DataViewRowState.Deleted);
                    if (deleted.Length > 0)
                        TableCommands.CreateAdapter(DataSet.Tables[i], SQLConnection).Update(deleted);
                }
                foreach (DataTable table in DataSet.Tables)
                {
                    DataRow[] changed = table.Select(null, null, DataViewRowState.Added | DataViewRowState.ModifiedCurrent);
                    if (changed.Length > 0)
                        TableCommands.CreateAdapter(table, SQLConnection).Update(changed);
                }
            }
        }

        /// <summary>Drops every change made since the last Load or Save.</summary>
        public void Reject()
        {
            DataSet.RejectChanges();
        }
    }
}
