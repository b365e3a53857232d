/*
 * Wraps one row of the BC_PLCS table and exposes that PLC's number, address, type and connection
 * settings, plus loaders for the configuration objects tied to it. Each static loader runs a
 * parameterized SELECT filtered on BC_PLC_NO and ordered by NO, fills a fresh typed data table,
 * and wraps every row in its object with a null parent. Each instance overload passes this
 * object's BatchConfig and No to the matching static loader, so nothing is cached and every call
 * queries the database again. GetPLC builds an instance from a single row looked up by number.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using Microsoft.VisualBasic.CompilerServices;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules;
namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration
{
    /// <summary>
    /// Makes the class visible to COM clients.
    /// </summary>
    [System.Runtime.InteropServices.ComVisible(true)]
    public class PLC : BatchConfigObjectBase<BatchConfigReader>
    {
        /// <summary>
        /// Casts the base Data to the PLC row type. The constructors only accept a BC_PLCSRow, so
        /// the cast holds as long as Data is still the row passed in.
        /// </summary>
        private BatchConfigDataSet.BC_PLCSRow _Data
        {
            get
            {
                BatchConfigDataSet.BC_PLCSRow row = (BatchConfigDataSet.BC_PLCSRow)Data;
                return row;
            }
        }

        /// <summary>
        /// This number is used as the BC_PLC_NO filter by every instance loader below.
        /// </summary>
        public int No
        {
            get
            {
                int number = _Data.NO;
                return number;
            }
        }

        public string Adress
        {
            get
            {
                string adress = _Data.PLC_ADDRESS;
                return adress;
            }
        }
        /// <summary>
        /// S7 is an alias with the same value as S7300, so both "S7" and "S7300" in PLC_TYPE parse
        /// to the same member and hit the same switch case.
        /// </summary>
        public enum EnumPlcType
        {
            S7300,
            S7 = S7300
        }
        public EnumPlcType PlcType
        {
            get
            {
                // Enum.Parse is case-sensitive and throws on unknown text. It also accepts numeric
                // text, so "0" yields S7300 and "1" yields an undefined value 1. Inside
                // ConectionParameters any such exception is rewrapped as a KeyNotFoundException.
                EnumPlcType type = (EnumPlcType)Enum.Parse(typeof(EnumPlcType), _Data.PLC_TYPE);
                return type;
            }
        }

        /// <summary>
        /// Returns the stored text as is, without parsing, so it can be read even when
        /// ConectionParameters would fail.
        /// </summary>
        public string ConnectionParametersString
        {
            get
            {
                string connectionParametersString = _Data.PLC_CONN_PARAMS;
                return connectionParametersString;
            }
        }

        /// <summary>
        /// Builds a parameters object from PLC_CONN_PARAMS. A null value yields default S7
        /// parameters. An empty string yields null. Any other text is parsed by the class chosen
        /// from PlcType, for example PLC_TYPE "S7" leads to S7PlcConnectionParameters.
        /// </summary>
        public PlcConnectionParameters ConectionParameters
        {
            get
            {
                PlcConnectionParameters conectionParameters;
                try
                {
                    // The null check has to come before IsNullOrEmpty, because IsNullOrEmpty is
                    // also true for null and would return null instead of the default parameters.
                    if (_Data.PLC_CONN_PARAMS == null)
                    {
                        conectionParameters = new S7PlcConnectionParameters();
                        return conectionParameters;
                    }
                    if (string.IsNullOrEmpty(_Data.PLC_CONN_PARAMS))
                    {
                        conectionParameters = null;
                        return conectionParameters;
                    }
                    // PlcType is read only after both checks pass, so a bad PLC_TYPE is never
                    // parsed when the parameter text is null or empty.
                    switch (PlcType)
                    {
                        case EnumPlcType.S7300:
                            conectionParameters = new S7PlcConnectionParameters(_Data.PLC_CONN_PARAMS);
                            return conectionParameters;

                        // Reached when PLC_TYPE is numeric text for a value outside the enum, such
                        // as "1". The generic base class then parses the text.
                        default:
                            conectionParameters = new PlcConnectionParameters(_Data.PLC_CONN_PARAMS);
                            return conectionParameters;
                    }
                }
                catch (Exception ex)
                {
                    // Records the exception in the Visual Basic runtime's project error state
                    // before it is rethrown.
                    ProjectData.SetProjectError(ex);
                    Exception e = ex;
                    // Every failure in the block, whether from parsing the type or the parameter
                    // text, surfaces as this exception with the original kept as InnerException.
                    throw new KeyNotFoundException("Could not load the PLC Connection settings from the database. It seems that the settings are malformed. Please reset the settings", e);
                }
            }
        }

        /// <summary>
        /// The parent may be null. The two-argument constructor below always passes null.
        /// </summary>
        internal PLC(BatchConfigDataSet.BC_PLCSRow Data, BatchConfig BatchConfig, BatchConfigReader Parent) : base(Data, BatchConfig, Parent)
        {
        }

        internal PLC(BatchConfigDataSet.BC_PLCSRow Data, BatchConfig BatchConfig) : this(Data, BatchConfig, null)
        {
        }

        /// <summary>
        /// Looks up a single PLC by its NO. If the connection is closed, Fill opens it and closes
        /// it again afterwards. When several rows match, only the first one is used.
        /// </summary>
        public static PLC GetPLC(BatchConfig BatchConfig, int PLCNo)
        {
            BatchConfigDataSet.BC_PLCSDataTable table = new BatchConfigDataSet.BC_PLCSDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_PLCS where NO=@PLCNo", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNo", System.Data.SqlDbType.Int).Value = PLCNo;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            PLC PLC;
            if (table.Rows.Count > 0)
            {
                PLC = new PLC((BatchConfigDataSet.BC_PLCSRow)table.Rows[0], BatchConfig);
            }
            else
            {
                // Zero matching rows is reported as KeyNotFoundException rather than returning
                // null, so callers must catch it to test whether a PLC exists.
                throw new KeyNotFoundException("The PLC could not be found");
            }
            return PLC;
        }

        /// <summary>
        /// Returns the units on the given PLC, sorted by NO. When none match it returns an empty
        /// list, not null. The same query, fill and wrap pattern is repeated by every loader that
        /// follows, each against its own table.
        /// </summary>
        public static List<Unit> GetUnits(BatchConfig BatchConfig, int PLCNO)
        {
            BatchConfigDataSet.BC_UNITSDataTable table = new BatchConfigDataSet.BC_UNITSDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_UNITS where BC_PLC_NO=@PLCNO order by NO", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            List<Unit> list = new List<Unit>();
            foreach (BatchConfigDataSet.BC_UNITSRow row in table.Rows)
                list.Add(new Unit(row, BatchConfig, null));
            var Units = list;
            return Units;
        }

        /// <summary>
        /// Uses this instance's No, so the result matches GetUnits(BatchConfig, No).
        /// </summary>
        public List<Unit> GetUnits()
        {
            List<Unit> units = GetUnits(BatchConfig, No);
            return units;
        }

        /// <summary>
        /// Reads BC_ACT and wraps each row as an Act.
        /// </summary>
        public static List<Act> GetActuators(BatchConfig BatchConfig, int PLCNO)
        {
            BatchConfigDataSet.BC_ACTDataTable table = new BatchConfigDataSet.BC_ACTDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_ACT where BC_PLC_NO=@PLCNO order by NO", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            List<Act> list = new List<Act>();
            foreach (BatchConfigDataSet.BC_ACTRow row in table.Rows)
                list.Add(new Act(row, BatchConfig, null));
            var Actuators = list;
            return Actuators;
        }

        /// <summary>
        /// Queries the actuators again on every call, with no caching.
        /// </summary>
        public List<Act> GetActuators()
        {
            List<Act> actuators = GetActuators(BatchConfig, No);
            return actuators;
        }

        /// <summary>
        /// Reads BC_DIN and wraps each row as a DIn.
        /// </summary>
        public static List<DIn> GetDigitalInputs(BatchConfig BatchConfig, int PLCNO)
        {
            BatchConfigDataSet.BC_DINDataTable table = new BatchConfigDataSet.BC_DINDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_DIN where BC_PLC_NO=@PLCNO order by NO", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            List<DIn> list = new List<DIn>();
            foreach (BatchConfigDataSet.BC_DINRow row in table.Rows)
                list.Add(new DIn(row, BatchConfig, null));
            var DigitalInputs = list;
            return DigitalInputs;
        }

        public List<DIn> GetDigitalInputs()
        {
            List<DIn> digitalInputs = GetDigitalInputs(BatchConfig, No);
            return digitalInputs;
        }

        /// <summary>
        /// Reads BC_AIN and wraps each row as an AIn.
        /// </summary>
        public static List<AIn> GetAnalogInputs(BatchConfig BatchConfig, int PLCNO)
        {
            BatchConfigDataSet.BC_AINDataTable table = new BatchConfigDataSet.BC_AINDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_AIN where BC_PLC_NO=@PLCNO order by NO", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            List<AIn> list = new List<AIn>();
            foreach (BatchConfigDataSet.BC_AINRow row in table.Rows)
                list.Add(new AIn(row, BatchConfig, null));
            var AnalogInputs = list;
            return AnalogInputs;
        }

        public List<AIn> GetAnalogInputs()
        {
            List<AIn> analogInputs = GetAnalogInputs(BatchConfig, No);
            return analogInputs;
        }

        /// <summary>
        /// Reads BC_COUNTER and wraps each row as a Counter.
        /// </summary>
        public static List<Counter> GetCounters(BatchConfig BatchConfig, int PLCNO)
        {
            BatchConfigDataSet.BC_COUNTERDataTable table = new BatchConfigDataSet.BC_COUNTERDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_COUNTER where BC_PLC_NO=@PLCNO order by NO", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            List<Counter> list = new List<Counter>();
            foreach (BatchConfigDataSet.BC_COUNTERRow row in table.Rows)
                list.Add(new Counter(row, BatchConfig, null));
            var Counters = list;
            return Counters;
        }

        public List<Counter> GetCounters()
        {
            List<Counter> counters = GetCounters(BatchConfig, No);
            return counters;
        }

        /// <summary>
        /// Reads BC_FC and wraps each row as an FC.
        /// </summary>
        public static List<FC> GetFrequencyConverters(BatchConfig BatchConfig, int PLCNO)
        {
            BatchConfigDataSet.BC_FCDataTable table = new BatchConfigDataSet.BC_FCDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_FC where BC_PLC_NO=@PLCNO order by NO", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            List<FC> list = new List<FC>();
            foreach (BatchConfigDataSet.BC_FCRow row in table.Rows)
                list.Add(new FC(row, BatchConfig, null));
            var FrequencyConverters = list;
            return FrequencyConverters;
        }

        public List<FC> GetFrequencyConverters()
        {
            List<FC> frequencyConverters = GetFrequencyConverters(BatchConfig, No);
            return frequencyConverters;
        }

        /// <summary>
        /// Reads BC_MODULX and wraps each row as a ModuleX.
        /// </summary>
        public static List<ModuleX> GetModuleXs(BatchConfig BatchConfig, int PLCNO)
        {
            BatchConfigDataSet.BC_MODULXDataTable table = new BatchConfigDataSet.BC_MODULXDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_MODULX where BC_PLC_NO=@PLCNO order by NO", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            List<ModuleX> list = new List<ModuleX>();
            foreach (BatchConfigDataSet.BC_MODULXRow row in table.Rows)
                list.Add(new ModuleX(row, BatchConfig, null));
            var ModuleXs = list;
            return ModuleXs;
        }

        public List<ModuleX> GetModuleXs()
        {
            List<ModuleX> moduleXs = GetModuleXs(BatchConfig, No);
            return moduleXs;
        }

        /// <summary>
        /// Reads BC_MSG and wraps each row as a Msg.
        /// </summary>
        public static List<Msg> GetMessages(BatchConfig BatchConfig, int PLCNO)
        {
            BatchConfigDataSet.BC_MSGDataTable table = new BatchConfigDataSet.BC_MSGDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_MSG where BC_PLC_NO=@PLCNO order by NO", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            List<Msg> list = new List<Msg>();
            foreach (BatchConfigDataSet.BC_MSGRow row in table.Rows)
                list.Add(new Msg(row, BatchConfig, null));
            var Messages = list;
            return Messages;
        }

        public List<Msg> GetMessages()
        {
            List<Msg> messages = GetMessages(BatchConfig, No);
            return messages;
        }

        /// <summary>
        /// Reads BC_PID and wraps each row as a PID.
        /// </summary>
        public static List<PID> GetRegulators(BatchConfig BatchConfig, int PLCNO)
        {
            BatchConfigDataSet.BC_PIDDataTable table = new BatchConfigDataSet.BC_PIDDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_PID where BC_PLC_NO=@PLCNO order by NO", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            List<PID> list = new List<PID>();
            foreach (BatchConfigDataSet.BC_PIDRow row in table.Rows)
                list.Add(new PID(row, BatchConfig, null));
            var Regulators = list;
            return Regulators;
        }

        public List<PID> GetRegulators()
        {
            List<PID> regulators = GetRegulators(BatchConfig, No);
            return regulators;
        }

        /// <summary>
        /// Reads BC_SWITCH and wraps each row as a Switch.
        /// </summary>
        public static List<Switch> GetSwitches(BatchConfig BatchConfig, int PLCNO)
        {
            BatchConfigDataSet.BC_SWITCHDataTable table = new BatchConfigDataSet.BC_SWITCHDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_SWITCH where BC_PLC_NO=@PLCNO order by NO", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            List<Switch> list = new List<Switch>();
            foreach (BatchConfigDataSet.BC_SWITCHRow row in table.Rows)
                list.Add(new Switch(row, BatchConfig, null));
            var Switches = list;
            return Switches;
        }

        public List<Switch> GetSwitches()
        {
            List<Switch> switches = GetSwitches(BatchConfig, No);
            return switches;
        }

        /// <summary>
        /// Reads BC_VALUES and wraps each row as a Value.
        /// </summary>
        public static List<Value> GetValues(BatchConfig BatchConfig, int PLCNO)
        {
            BatchConfigDataSet.BC_VALUESDataTable table = new BatchConfigDataSet.BC_VALUESDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_VALUES where BC_PLC_NO=@PLCNO order by NO", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            List<Value> list = new List<Value>();
            foreach (BatchConfigDataSet.BC_VALUESRow row in table.Rows)
                list.Add(new Value(row, BatchConfig, null));
            var Values = list;
            return Values;
        }

        public List<Value> GetValues()
        {
            List<Value> values = GetValues(BatchConfig, No);
            return values;
        }

        /// <summary>
        /// Reads BC_MM and wraps each row as an MM.
        /// </summary>
        public static List<MM> GetMaterialModules(BatchConfig BatchConfig, int PLCNO)
        {
            BatchConfigDataSet.BC_MMDataTable table = new BatchConfigDataSet.BC_MMDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_MM where BC_PLC_NO=@PLCNO order by NO", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            List<MM> list = new List<MM>();
            foreach (BatchConfigDataSet.BC_MMRow row in table.Rows)
                list.Add(new MM(row, BatchConfig, null));
            var Material = list;
            return Material;
        }

        public List<MM> GetMaterialModules()
        {
            List<MM> material = GetMaterialModules(BatchConfig, No);
            return material;
        }

        /// <summary>
        /// Reads BC_POLYGON and wraps each row as a PolygonTable.
        /// </summary>
        public static List<PolygonTable> GetPolygonTables(BatchConfig BatchConfig, int PLCNO)
        {
            BatchConfigDataSet.BC_POLYGONDataTable table = new BatchConfigDataSet.BC_POLYGONDataTable();
            SqlCommand sqlCommand = new SqlCommand("Select * From BC_POLYGON where BC_PLC_NO=@PLCNO order by NO", BatchConfig.SQLConnection);
            sqlCommand.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;
            SqlDataAdapter a = new SqlDataAdapter(sqlCommand);
            a.Fill(table);
            List<PolygonTable> list = new List<PolygonTable>();
            foreach (BatchConfigDataSet.BC_POLYGONRow row in table.Rows)
                list.Add(new PolygonTable(row, BatchConfig, null));
            var PolygonTables = list;
            return PolygonTables;
        }

        public List<PolygonTable> GetPolygonTables()
        {
            List<PolygonTable> polygonTables = GetPolygonTables(BatchConfig, No);
            return polygonTables;
        }

        /// <summary>
        /// Concatenates twelve loader results into one list, running one query per kind. The groups
        /// appear in the order of the calls, and each group is sorted by NO. Units are not included
        /// because they are not added here.
        /// </summary>
        private IList<DatabaseControlModuleBase> GetControlModules()
        {
            List<DatabaseControlModuleBase> list = new List<DatabaseControlModuleBase>();
            // Adding the derived-type lists to a list of DatabaseControlModuleBase requires each
            // of these types to derive from that base.
            list.AddRange(GetActuators());
            list.AddRange(GetDigitalInputs());
            list.AddRange(GetAnalogInputs());
            list.AddRange(GetCounters());
            list.AddRange(GetFrequencyConverters());
            list.AddRange(GetModuleXs());
            list.AddRange(GetMessages());
            list.AddRange(GetRegulators());
            list.AddRange(GetSwitches());
            list.AddRange(GetValues());
            list.AddRange(GetMaterialModules());
            list.AddRange(GetPolygonTables());
            var controlModules = list;
            return controlModules;
        }

        /// <summary>
        /// Supplies a new BatchConfigReader over the same BatchConfig when the base class asks for
        /// a parent.
        /// </summary>
        protected override BatchConfigReader CreatNewParent()
        {
            var Reader = new BatchConfigReader(BatchConfig);
            return Reader;
        }
    }

}
