/*
 * Wraps rows of the control-module tables of the SQL Server batch configuration database in typed
 * objects: analog and digital inputs, PID, counters, values, switches, messages and ModuleX.
 * DatabaseControlModuleBase reads the shared columns CODE, NO, COMMENT and BC_PLC_NO by name from
 * the underlying DataRow, DatabaseIOControlModuleBase adds the I/O address columns, and each
 * concrete class casts the row to its generated typed row for its own columns. Every concrete
 * class has a static GetModule that loads one row by module number and PLC number and wraps it
 * without passing a parent. RefreshData re-reads the row from the database and hands it to the
 * base class.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.ComponentModel;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic.CompilerServices;


namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules
{
    #region User ControlModules

    /// <summary>
    /// Analog input: an I/O module whose extra values are the engineering unit text and display
    /// format of its BC_AIN row.
    /// </summary>
    [ComVisible(true)]
    public class AIn : DatabaseIOControlModuleBase
    {
        #region Private Helper Property
        /// <summary>
        /// Hides the inherited member of the same name with a view of Data cast to BC_AINRow; the
        /// cast holds because both constructors only accept that row type.
        /// </summary>
        private new BatchConfigDataSet.BC_AINRow _Data
        {
            get
            {
                return (BatchConfigDataSet.BC_AINRow)base.Data;
            }
        }
        #endregion

        #region Public Data Properties
        public string EngineeringUnit { get { return _Data.BC_ENG_UNIT_TEXT; } }
        public string Format { get { return _Data.FORMAT; } }
        #endregion


        #region Overrides of Base Class Properties
        public override EnumControlModules ModuleType { get { return EnumControlModules.AnalogInput; } }
        #endregion

        #region Constructor
        /// <summary>
        /// A caller that already holds the parent PLC can pass it here; the two-argument overload
        /// passes null, and CreatNewParent in the base class can build the PLC from BC_PLC_NO.
        /// </summary>
        internal AIn(BatchConfigDataSet.BC_AINRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent)
        { }
        internal AIn(BatchConfigDataSet.BC_AINRow Data, BatchConfig BatchConfig)
            : this(Data, BatchConfig, null) { }
        #endregion

        #region Static Methods
        /// <summary>
        /// Gets an AIn Module
        /// </summary>
        /// <param name="batchConfig">the batch configuration</param>
        /// <param name="moduleNumber">the module number</param>
        /// <param name="plcNumber">the PLC Number that contains this module</param>
        /// <returns>The AIn module</returns>
        public static AIn GetModule(BatchConfig batchConfig, int moduleNumber, int plcNumber)
        {
            // Fills a fresh typed table rather than a shared DataSet, so the returned module's row
            // belongs to a standalone BC_AIN table.
            BatchConfigDataSet.BC_AINDataTable configTable = new BatchConfigDataSet.BC_AINDataTable();
            // NO and BC_PLC_NO together select the module; both are sent as Int parameters rather
            // than written into the SQL text.
            SqlCommand cmd = new SqlCommand("Select * From BC_AIN where NO=@NO AND BC_PLC_NO=@PLCNO", batchConfig.SQLConnection);
            cmd.Parameters.Add("@NO", System.Data.SqlDbType.Int).Value = moduleNumber;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = plcNumber;
            SqlDataAdapter a = new SqlDataAdapter(cmd);
            // SqlDataAdapter.Fill opens the connection itself when it is closed and closes it
            // again afterwards, so the caller need not open SQLConnection first.
            a.Fill(configTable);
            // If several rows match, only the first is wrapped; if none match, for example
            // moduleNumber 7 on plcNumber 2 with no such row in BC_AIN, KeyNotFoundException is
            // thrown.
            if (configTable.Rows.Count > 0) { return new AIn((BatchConfigDataSet.BC_AINRow)configTable.Rows[0], batchConfig); }
            else { throw new KeyNotFoundException("The Control-module could not be found"); }
        }

        #endregion
    }

    /// <summary>
    /// Common base for all control modules, with a PLC as parent; it reads the row only through the
    /// column names CODE, NO, COMMENT and BC_PLC_NO, so every module table used with it needs those
    /// columns.
    /// </summary>
    [ComVisible(true)]
    public abstract class DatabaseControlModuleBase : BatchConfigObjectBase<PLC>
    {
        #region Overrides of Base Class Properties
        /// <summary>
        /// Joins code and description, so CODE "AI01" and a base name "Tank level" give "AI01: Tank
        /// level".
        /// </summary>
        public override string Name
        {
            get
            {
                return Symbol + ": " + Description;
            }
        }
        #endregion

        #region Virtual API-Stable Properties
        public abstract EnumControlModules ModuleType { get; }

        /// <summary>
        /// Gets the code of this module
        /// </summary>
        public virtual string Symbol
        {
            get
            {
                return Conversions.ToString(Data["CODE"]);
            }
        }

        /// <summary>
        /// Returns base.Name, the inherited implementation, not the overridden Name above; reading
        /// this.Name here would make Name and Description call each other without end.
        /// </summary>
        public virtual string Description
        {
            get
            {
                return base.Name;
            }
        }

        /// <summary>
        /// Read through the untyped row so the same code works for every module table;
        /// Conversions.ToInteger turns the stored value into an int.
        /// </summary>
        public virtual int No
        {
            get
            {
                return Conversions.ToInteger(Data["NO"]);
            }
        }

        public virtual string Comment
        {
            get
            {
                // A database NULL (DBNull) and a plain null both become an empty string, so this
                // property never returns null.
                if (Data["COMMENT"] is DBNull)
                    return "";
                else if (Data["COMMENT"] == null)
                    return "";
                else
                    return Conversions.ToString(Data["COMMENT"]);
            }
        }
        #endregion

        #region Constructor
        internal DatabaseControlModuleBase(System.Data.DataRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent) { }
        internal DatabaseControlModuleBase(System.Data.DataRow Data, BatchConfig BatchConfig)
            : this(Data, BatchConfig, null) { }
        #endregion

        #region Overrides of Base Class function
        /// <summary>
        /// Looks up the parent PLC by the BC_PLC_NO stored in this module's own row, not through
        /// any object reference.
        /// </summary>
        protected override PLC CreatNewParent()
        {
            return PLC.GetPLC(BatchConfig, Conversions.ToInteger(Data["BC_PLC_NO"]));
        }
        /// <summary>
        /// Refreshes the internal dataobject of the module
        /// </summary>
        public void RefreshData()
        {
            // Maps the module type to its table name, which is formatted into the SQL text; only
            // the table name is inserted this way, while NO and BC_PLC_NO stay parameters.
            string modType = ControlModuleTableNameConverter.GetDataBaseTableName(this.ModuleType);
            string query = "Select * from {0} where NO=@NO AND BC_PLC_NO=@PLCNO";
            // Takes the connection from the parent PLC's own parent rather than from this object's
            // BatchConfig, so Parent must be available before this runs.
            SqlCommand cmd = new SqlCommand(string.Format(query, modType), this.Parent.Parent.BatchConfig.SQLConnection);
            cmd.Parameters.Add("@NO", System.Data.SqlDbType.Int).Value = this.No;
            // Uses the parent PLC's No rather than BC_PLC_NO from the row, so the two must agree
            // for the same row to come back.
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = this.Parent.No;
            SqlDataAdapter adp = new SqlDataAdapter(cmd);
            System.Data.DataTable dt = new System.Data.DataTable();

            // An untyped DataTable is enough because the row goes straight to the base class; if
            // no row matches, Rows[0] throws instead of refreshing anything.
            adp.Fill(dt);
            RefresInternalhData(dt.Rows[0]);
        }
        #endregion


        #region API-Stable Public functions
        /// <summary>
        /// Returns the standard module ID of this control module.
        /// </summary>
        /// <returns>The standard module ID of this control module</returns>
        public string GetStandardModlueIDString()
        {
            // Reads Parent, so the parent PLC must be available; the converter combines module
            // type, module number and PLC number into the standard ID.
            int parentmodNo = this.Parent.No;
            int modNo = this.No;
            return ControlModuleNameConverter.GetStandardModlueString(this.ModuleType, modNo, parentmodNo);
        }
        /// <summary>
        /// Returns all Units which use this module
        /// </summary>
        /// <returns>returns a list of units</returns>
        public IEnumerable<Unit> GetUnits()
        {
            // Selects every unit linked to this module through BC_UNIT_CM, matching the unit on
            // its PLC number and unit number and the module on type, number and PLC, sorted by
            // unit number.
            string query = @"Select CM.*
                                    From BC_UNITS As CM INNER Join
                                                  BC_UNIT_CM On CM.BC_PLC_NO = BC_UNIT_CM.UNIT_PLC_NO And CM.NO = BC_UNIT_CM.UNIT_NO
                                    Where (BC_UNIT_CM.MOD_TYPE =@ModType  AND BC_UNIT_CM.MOD_NO = @ModNo AND BC_UNIT_CM.MOD_PLC_NO = @PLCNO)
                                    Order By CM.NO ASC";


            BatchConfigDataSet.BC_UNITSDataTable data = new BatchConfigDataSet.BC_UNITSDataTable();

            SqlCommand cmd = new SqlCommand(query, BatchConfig.SQLConnection);
            cmd.Parameters.Add("@ModNo", System.Data.SqlDbType.Int).Value = this.No;
            // The PLC number comes straight from the row, so unlike RefreshData this method does
            // not need the parent PLC.
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = Data["BC_PLC_NO"];
            // Derives the module type by dropping the first three characters of the table name, so
            // "BC_AIN" becomes "AIN" and "BC_VALUES" becomes "VALUES"; this depends on every
            // module table name starting with a three-character prefix.
            cmd.Parameters.Add("@ModType", System.Data.SqlDbType.NVarChar).Value = Data.Table.TableName.Remove(0, 3);
            SqlDataAdapter adapter = new SqlDataAdapter(cmd);
            adapter.Fill(data);
            List<Unit> returnvalues = new List<Unit>();
            // Each result row becomes a new Unit bound to this BatchConfig; a module that no unit
            // uses yields an empty list, not null.
            foreach (DataRow row in data.Rows)
            {
                returnvalues.Add(new Unit((BatchConfigDataSet.BC_UNITSRow)row, BatchConfig));
            }
            return returnvalues;
        }
        #endregion
    }

    /// <summary>
    /// Counter module; like AIn it exposes format and engineering unit text, but it derives from
    /// the plain base and so has no I/O address values.
    /// </summary>
    [ComVisible(true)]
    public class Counter : DatabaseControlModuleBase
    {
        #region Private Helperproperty
        /// <summary>
        /// Same typed view of Data as in AIn, here cast to BC_COUNTERRow.
        /// </summary>
        private new BatchConfigDataSet.BC_COUNTERRow _Data
        {
            get
            {
                return (BatchConfigDataSet.BC_COUNTERRow)base.Data;
            }
        }
        #endregion

        #region Public DataProperties
        public string Format { get { return _Data.FORMAT; } }
        public string EngineeringUnit { get { return _Data.BC_ENG_UNIT_TEXT; } }
        #endregion

        #region Overrides of Base Class Properties
        public override EnumControlModules ModuleType { get { return EnumControlModules.Counter; } }
        #endregion

        #region Constructor
        internal Counter(BatchConfigDataSet.BC_COUNTERRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent)
        { }
        internal Counter(BatchConfigDataSet.BC_COUNTERRow Data, BatchConfig BatchConfig)
            : this(Data, BatchConfig, null) { }
        #endregion


        #region Static Methods
        /// <summary>
        /// Gets an Counter Module
        /// </summary>
        /// <param name="batchConfig">The batch configuration</param>
        /// <param name="moduleNumber">the module number</param>
        /// <param name="plcNumber">the PLC Number that contains this module</param>
        /// <returns>The Counter module</returns>
        public static Counter GetModule(BatchConfig batchConfig, int moduleNumber, int plcNumber)
        {
            BatchConfigDataSet.BC_COUNTERDataTable configTable = new BatchConfigDataSet.BC_COUNTERDataTable();
            SqlCommand cmd = new SqlCommand("Select * From BC_COUNTER where NO=@NO AND BC_PLC_NO=@PLCNO", batchConfig.SQLConnection);
            cmd.Parameters.Add("@NO", System.Data.SqlDbType.Int).Value = moduleNumber;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = plcNumber;
            SqlDataAdapter a = new SqlDataAdapter(cmd);
            a.Fill(configTable);
            // Same lookup rule as AIn.GetModule: the first matching row is wrapped and an empty
            // result throws KeyNotFoundException.
            if (configTable.Rows.Count > 0) { return new Counter((BatchConfigDataSet.BC_COUNTERRow)configTable.Rows[0], batchConfig); }
            else { throw new KeyNotFoundException("The Control-module could not be found"); }
        }
        #endregion

    }

    /// <summary>
    /// Adds the I/O addressing values; AIn, PID and DIn derive from it, so their tables need the
    /// IO_ADRESS, STATION_ADRESS and STATION_NAME columns.
    /// </summary>
    [ComVisible(true)]
    public abstract class DatabaseIOControlModuleBase : DatabaseControlModuleBase
    {
        #region Public Data Properties
        public string IOAdress
        {
            get
            {
                // As with Comment, DBNull and null both read as an empty string; StationAdress and
                // StationName below follow the same rule.
                if (Data["IO_ADRESS"] is DBNull)
                    return "";
                else if (Data["IO_ADRESS"] == null)
                    return "";
                else
                    return Conversions.ToString(Data["IO_ADRESS"]);
            }
        }
        public string StationAdress
        {
            get
            {
                if (Data["STATION_ADRESS"] is DBNull)
                    return "";
                else if (Data["STATION_ADRESS"] == null)
                    return "";
                else
                    return Conversions.ToString(Data["STATION_ADRESS"]);
            }
        }
        public string StationName
        {
            get
            {
                if (Data["STATION_NAME"] is DBNull)
                    return "";
                else if (Data["STATION_NAME"] == null)
                    return "";
                else
                    return Conversions.ToString(Data["STATION_NAME"]);
            }
        }
        #endregion

        #region Constructor
        internal DatabaseIOControlModuleBase(System.Data.DataRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent) { }
        internal DatabaseIOControlModuleBase(System.Data.DataRow Data, BatchConfig BatchConfig)
            : this(Data, BatchConfig, null) { }
        #endregion
    }

    /// <summary>
    /// Module over BC_VALUES whose only value beyond the base class is its display format.
    /// </summary>
    [ComVisible(true)]
    public class Value : DatabaseControlModuleBase
    {
        #region Private Helperproperty
        private new BatchConfigDataSet.BC_VALUESRow _Data
        {
            get
            {
                return (BatchConfigDataSet.BC_VALUESRow)base.Data;
            }
        }
        #endregion

        #region Public DataProperties
        public string Format { get { return _Data.FORMAT; } }
        #endregion

        #region Overrides of Base Class Properties
        /// <summary>
        /// RefreshData and GetStandardModlueIDString both pass this value to converters, so it has
        /// to stay matched to the BC_VALUES row this class wraps.
        /// </summary>
        public override EnumControlModules ModuleType { get { return EnumControlModules.ValueX; } }
        #endregion

        #region Constructor
        internal Value(BatchConfigDataSet.BC_VALUESRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent)
        { }
        internal Value(BatchConfigDataSet.BC_VALUESRow Data, BatchConfig BatchConfig)
            : this(Data, BatchConfig, null) { }
        #endregion


        #region Static Methods
        /// <summary>
        /// Gets an Value Module
        /// </summary>
        /// <param name="batchConfig">the batch configuration</param>
        /// <param name="moduleNumber">the module number</param>
        /// <param name="plcNumber">the PLC Number that contains this module</param>
        /// <returns>The Value module</returns>
        public static Value GetModule(BatchConfig batchConfig, int moduleNumber, int plcNumber)
        {
            BatchConfigDataSet.BC_VALUESDataTable configTable = new BatchConfigDataSet.BC_VALUESDataTable();
            SqlCommand cmd = new SqlCommand("Select * From BC_VALUES where NO=@NO AND BC_PLC_NO=@PLCNO", batchConfig.SQLConnection);
            cmd.Parameters.Add("@NO", System.Data.SqlDbType.Int).Value = moduleNumber;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = plcNumber;
            SqlDataAdapter a = new SqlDataAdapter(cmd);
            a.Fill(configTable);
            if (configTable.Rows.Count > 0) { return new Value((BatchConfigDataSet.BC_VALUESRow)configTable.Rows[0], batchConfig); }
            else { throw new KeyNotFoundException("The Control-module could not be found"); }
        }
        #endregion

    }

    /// <summary>
    /// Module over BC_MODULX with no values beyond those of the base class.
    /// </summary>
    [ComVisible(true)]
    public class ModuleX : DatabaseControlModuleBase
    {
        #region Private Helperproperty
        private new BatchConfigDataSet.BC_MODULXRow _Data
        {
            get
            {
                return (BatchConfigDataSet.BC_MODULXRow)base.Data;
            }
        }
        #endregion

        #region Overrides of Base Class Properties
        public override EnumControlModules ModuleType { get { return EnumControlModules.ModuleX; } }
        #endregion

        #region Constructor
        internal ModuleX(BatchConfigDataSet.BC_MODULXRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent)
        { }
        internal ModuleX(BatchConfigDataSet.BC_MODULXRow Data, BatchConfig BatchConfig)
            : this(Data, BatchConfig, null) { }
        #endregion

        #region Static Methods
        /// <summary>
        /// Gets an ModuleX Module
        /// </summary>
        /// <param name="batchConfig">the batch configuration</param>
        /// <param name="moduleNumber">the module number</param>
        /// <param name="plcNumber">the PLC Number that contains this module</param>
        /// <returns>The ModuleX module</returns>
        public static ModuleX GetModule(BatchConfig batchConfig, int moduleNumber, int plcNumber)
        {
            BatchConfigDataSet.BC_MODULXDataTable configTable = new BatchConfigDataSet.BC_MODULXDataTable();
            SqlCommand cmd = new SqlCommand("Select * From BC_MODULX where NO=@NO AND BC_PLC_NO=@PLCNO", batchConfig.SQLConnection);
            cmd.Parameters.Add("@NO", System.Data.SqlDbType.Int).Value = moduleNumber;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = plcNumber;
            SqlDataAdapter a = new SqlDataAdapter(cmd);
            a.Fill(configTable);
            if (configTable.Rows.Count > 0) { return new ModuleX((BatchConfigDataSet.BC_MODULXRow)configTable.Rows[0], batchConfig); }
            else { throw new KeyNotFoundException("The Controlmodule could not be found"); }
        }

        #endregion
    }

    /// <summary>
    /// Module over BC_SWITCH; like ModuleX it exposes nothing beyond the base class values.
    /// </summary>
    [ComVisible(true)]
    public class Switch : DatabaseControlModuleBase
    {
        #region Private Helperproperty
        private new BatchConfigDataSet.BC_SWITCHRow _Data
        {
            get
            {
                return (BatchConfigDataSet.BC_SWITCHRow)base.Data;
            }
        }
        #endregion

        #region Overrides of Base Class Properties
        public override EnumControlModules ModuleType { get { return EnumControlModules.Switch; } }
        #endregion

        #region Constructor
        internal Switch(BatchConfigDataSet.BC_SWITCHRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent)
        { }
        internal Switch(BatchConfigDataSet.BC_SWITCHRow Data, BatchConfig BatchConfig)
            : this(Data, BatchConfig, null) { }
        #endregion

        #region Static Methods

        /// <summary>
        /// Gets an Switch Module
        /// </summary>
        /// <param name="batchConfig">the batch configuration</param>
        /// <param name="moduleNumber">the module number</param>
        /// <param name="plcNumber">the PLC Number that contains this module</param>
        /// <returns>The Switch module</returns>
        public static Switch GetModule(BatchConfig batchConfig, int moduleNumber, int plcNumber)
        {
            BatchConfigDataSet.BC_SWITCHDataTable configTable = new BatchConfigDataSet.BC_SWITCHDataTable();
            SqlCommand cmd = new SqlCommand("Select * From BC_SWITCH where NO=@NO AND BC_PLC_NO=@PLCNO", batchConfig.SQLConnection);
            cmd.Parameters.Add("@NO", System.Data.SqlDbType.Int).Value = moduleNumber;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = plcNumber;
            SqlDataAdapter a = new SqlDataAdapter(cmd);
            a.Fill(configTable);
            if (configTable.Rows.Count > 0) { return new Switch((BatchConfigDataSet.BC_SWITCHRow)configTable.Rows[0], batchConfig); }
            else { throw new KeyNotFoundException("The Controlmodule could not be found"); }
        }
        #endregion
    }

    /// <summary>
    /// Message module over BC_MSG; Message is the type value the table-name and ID converters
    /// receive for it.
    /// </summary>
    [ComVisible(true)]
    public class Msg : DatabaseControlModuleBase
    {
        #region Private Helperproperty
        private new BatchConfigDataSet.BC_MSGRow _Data
        {
            get
            {
                return (BatchConfigDataSet.BC_MSGRow)base.Data;
            }
        }
        #endregion

        #region Overrides of Base Class Properties
        public override EnumControlModules ModuleType { get { return EnumControlModules.Message; } }
        #endregion

        #region Constructor
        internal Msg(BatchConfigDataSet.BC_MSGRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent)
        { }
        internal Msg(BatchConfigDataSet.BC_MSGRow Data, BatchConfig BatchConfig)
            : this(Data, BatchConfig, null) { }
        #endregion

        #region Static Methods
        /// <summary>
        /// Gets an Message Module
        /// </summary>
        /// <param name="batchConfig">the batch configuration</param>
        /// <param name="moduleNumber">The module number</param>
        /// <param name="plcNumber">The PLC Number that contains this module</param>
        /// <returns>The Message module</returns>
        public static Msg GetModule(BatchConfig batchConfig, int moduleNumber, int plcNumber)
        {
            BatchConfigDataSet.BC_MSGDataTable configTable = new BatchConfigDataSet.BC_MSGDataTable();
            SqlCommand cmd = new SqlCommand("Select * From BC_MSG where NO=@NO AND BC_PLC_NO=@PLCNO", batchConfig.SQLConnection);
            cmd.Parameters.Add("@NO", System.Data.SqlDbType.Int).Value = moduleNumber;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = plcNumber;
            SqlDataAdapter a = new SqlDataAdapter(cmd);
            a.Fill(configTable);
            if (configTable.Rows.Count > 0) { return new Msg((BatchConfigDataSet.BC_MSGRow)configTable.Rows[0], batchConfig); }
            else { throw new KeyNotFoundException("The Controlmodule could not be found"); }
        }
        #endregion
    }

    /// <summary>
    /// Controller module over BC_PID, reported as Regulator; it carries the I/O address values plus
    /// engineering unit and format.
    /// </summary>
    [ComVisible(true)]
    public class PID : DatabaseIOControlModuleBase
    {
        #region Private Helperproperty
        private new BatchConfigDataSet.BC_PIDRow _Data
        {
            get
            {
                return (BatchConfigDataSet.BC_PIDRow)base.Data;
            }
        }
        #endregion

        #region Public DataProperties
        public string EngineeringUnit { get { return _Data.BC_ENG_UNIT_TEXT; } }
        public string Format { get { return _Data.FORMAT; } }
        #endregion

        #region Overrides of Base Class Properties
        public override EnumControlModules ModuleType { get { return EnumControlModules.Regulator; } }
        #endregion


        #region Constructor
        internal PID(BatchConfigDataSet.BC_PIDRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent)
        { }
        internal PID(BatchConfigDataSet.BC_PIDRow Data, BatchConfig BatchConfig)
            : this(Data, BatchConfig, null) { }
        #endregion

        #region Static Methods
        /// <summary>
        /// Gets an PID Module
        /// </summary>
        /// <param name="batchConfig">the batch configuration</param>
        /// <param name="moduleNumber">the module number</param>
        /// <param name="plcNumber">the PLC Number that contains this module</param>
        /// <returns>The PID module</returns>
        public static PID GetModule(BatchConfig batchConfig, int moduleNumber, int plcNumber)
        {
            BatchConfigDataSet.BC_PIDDataTable configTable = new BatchConfigDataSet.BC_PIDDataTable();
            // Differs from the other GetModule queries only in the table name; the parameters, the
            // first-row rule and the exception on no match are the same.
            SqlCommand cmd = new SqlCommand("Select * From BC_PID where NO=@NO AND BC_PLC_NO=@PLCNO", batchConfig.SQLConnection);
            cmd.Parameters.Add("@NO", System.Data.SqlDbType.Int).Value = moduleNumber;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = plcNumber;
            SqlDataAdapter a = new SqlDataAdapter(cmd);
            a.Fill(configTable);
            if (configTable.Rows.Count > 0) { return new PID((BatchConfigDataSet.BC_PIDRow)configTable.Rows[0], batchConfig); }
            else { throw new KeyNotFoundException("The Control-module could not be found"); }
        }

        #endregion

    }

    /// <summary>
    /// Digital input over BC_DIN: the I/O address values only, with no unit or format.
    /// </summary>
    [ComVisible(true)]
    public class DIn : DatabaseIOControlModuleBase
    {
        #region Private Helperproperty
        private new BatchConfigDataSet.BC_DINRow _Data
        {
            get
            {
                return (BatchConfigDataSet.BC_DINRow)base.Data;
            }
        }
        #endregion


        #region Overrides of Base Class Properties
        public override EnumControlModules ModuleType { get { return EnumControlModules.DigitalInput; } }
        #endregion

        #region Constructor

        internal DIn(BatchConfigDataSet.BC_DINRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent)
        { }
        internal DIn(BatchConfigDataSet.BC_DINRow Data, BatchConfig BatchConfig)
            : this(Data, BatchConfig, null) { }
        #endregion

        #region Static Methods
        /// <summary>
        /// Gets an DIn Module
        /// </summary>
        /// <param name="batchConfig">the batch configuration</param>
        /// <param name="moduleNumber">the module number</param>
        /// <param name="plcNumber">the PLC Number that contains this module</param>
        /// <returns>The DIn module</returns>
        public static DIn GetModule(BatchConfig batchConfig, int moduleNumber, int plcNumber)
        {
            BatchConfigDataSet.BC_DINDataTable configTable = new BatchConfigDataSet.BC_DINDataTable();
            SqlCommand cmd = new SqlCommand("Select * From BC_DIN where NO=@NO AND BC_PLC_NO=@PLCNO", batchConfig.SQLConnection);
            cmd.Parameters.Add("@NO", System.Data.SqlDbType.Int).Value = moduleNumber;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = plcNumber;
            SqlDataAdapter a = new SqlDataAdapter(cmd);
            a.Fill(configTable);
            // All GetModule methods throw the same exception type, but the message wording varies
            // between them, so only the type is shared.
            if (configTable.Rows.Count > 0) { return new DIn((BatchConfigDataSet.BC_DINRow)configTable.Rows[0], batchConfig); }
            else { throw new KeyNotFoundException("The Controlmodule could not be found"); }
        }
        #endregion

    }
    #endregion
}
