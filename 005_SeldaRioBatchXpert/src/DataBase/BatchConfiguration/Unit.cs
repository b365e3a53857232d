/*
 * Wraps one BC_UNITS row as a unit of the batch configuration and loads its related PLC, parent
 * class and control modules from the SQL database on demand. The row is held by the base class,
 * and each read-only property reads one column of it through the typed _Data view. GetUnit builds
 * a unit from a lookup by unit number plus PLC number. Each sub-item method joins one module table
 * to BC_UNIT_CM by PLC number and module number, filtered by a module-type tag and this unit's
 * number and PLC number. GetControlModules runs all twelve of these queries in turn and
 * concatenates the results. The PLC is cached after its first access, while every module list is
 * queried again on each call.
 */
using System.Runtime.InteropServices;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;


namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration
{
    /// <summary>
    /// Exposed to COM clients. The generic argument makes Class the parent type, which
    /// CreatNewParent supplies from the row's BC_CLASS_NO.
    /// </summary>
    [ComVisible(true)]
    public class Unit : BatchConfigObjectBase<Class>
    {
        #region Prop/Methods

        /// <summary>
        /// Casts the base row back to the typed BC_UNITS row. Both constructors accept only a
        /// BC_UNITSRow, so for objects built here the cast holds and never throws.
        /// </summary>
        private BatchConfigDataSet.BC_UNITSRow _Data
        {
            get
            {
                var value = (BatchConfigDataSet.BC_UNITSRow)Data;
                return value;
            }
        }

        /// <summary>
        /// Unit number from the NO column. A unit is identified by this number together with the
        /// row's BC_PLC_NO, which is the pair GetUnit and the module queries filter on.
        /// </summary>
        public int No
        {
            get
            {
                var value = _Data.NO;
                return value;
            }
        }

        /// <summary>
        /// Read from the CODE column, not from a column named after the property.
        /// </summary>
        public string Symbol
        {
            get
            {
                var value = _Data.CODE;
                return value;
            }
        }

        public string Comment
        {
            get
            {
                var value = _Data.COMMENT;
                return value;
            }
        }

        /// <summary>
        /// Cast straight from the TYPE column without a range check. A stored number that has no
        /// EnumUnitType member comes back as an undefined enum value rather than an error.
        /// </summary>
        public EnumUnitType UnitType
        {
            get
            {
                var value = (EnumUnitType)_Data.TYPE;
                return value;
            }
        }

        /// <summary>
        /// Holds the PLC once it has been looked up. It stays null until Plc is first read.
        /// </summary>
        private PLC _Plc;
        public PLC Plc
        {
            get
            {
                // The first read looks the PLC up by the row's BC_PLC_NO, and later reads return
                // the same object. A change to BC_PLC_NO after that first read does not reach this
                // cache.
                if (_Plc == null)
                    _Plc = PLC.GetPLC(BatchConfig, _Data.BC_PLC_NO);
                var value = _Plc;
                return value;
            }
        }

        #region Onstruct

        /// <summary>
        /// The parent class may be passed in here. The two-argument overload below passes null for
        /// it.
        /// </summary>
        internal Unit(BatchConfigDataSet.BC_UNITSRow Data, BatchConfig BatchConfig, 
            Class Parent) : base(Data, BatchConfig, Parent)
        {
        }

        internal Unit(BatchConfigDataSet.BC_UNITSRow Data, BatchConfig BatchConfig) : this(Data, BatchConfig, null)
        {
        }

        /// <summary>
        /// Looks up a single unit by unit number and PLC number over the shared
        /// BatchConfig.SQLConnection. For example, GetUnit(cfg, 3, 1) selects the rows with NO=3
        /// and BC_PLC_NO=1. The unit it returns has no parent passed in.
        /// </summary>
        public static Unit GetUnit(BatchConfig BatchConfig, int UnitNO, int PLCNO)
        {
            //Create the DataTable
            var table = new BatchConfigDataSet.BC_UNITSDataTable();

            //Create command
            var command = new System.Data.SqlClient.SqlCommand("Select * " +
                                    "From BC_UNITS where NO=@UnitNO AND BC_PLC_NO=@PLCNO", BatchConfig.SQLConnection);
            // Both values are bound as typed Int parameters rather than spliced into the SQL text.
            command.Parameters.Add("@UnitNO", System.Data.SqlDbType.Int).Value = UnitNO;
            command.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = PLCNO;

            //Get the values
            var adapter = new System.Data.SqlClient.SqlDataAdapter(command);
            // SqlDataAdapter.Fill opens the connection if it is closed and restores its previous
            // state afterwards. Any SQL error propagates to the caller.
            adapter.Fill(table);

            Unit Item;
            // When several rows match, only the first is used. When none match, the method throws
            // rather than returning null, so callers must catch KeyNotFoundException to handle a
            // missing unit.
            if (table.Rows.Count > 0)
                Item = new Unit(table.Rows[0] as BatchConfigDataSet.BC_UNITSRow, BatchConfig);
            else
                throw (new System.Collections.Generic.KeyNotFoundException("The Unit could not be found"));

            return Item;
        }

        /// <summary>
        /// Supplies the parent Class by looking it up through the row's BC_CLASS_NO.
        /// </summary>
        protected override Class CreatNewParent()
        {
            var value = Class.GetClass(BatchConfig, _Data.BC_CLASS_NO);
            return value;
        }

        #endregion

        #endregion

        #region Sub Items

        /// <summary>
        /// A constant: every unit reports EnumControlModules.Unit, whatever its UnitType.
        /// </summary>
        public EnumControlModules ModuleType
        {
            get { return SeldaRio.BatchXpert.DataBase.EnumControlModules.Unit; }
        }

        /// <summary>
        /// Get the standard string module identifier,
        /// built from the module type, the module number and the PLC number
        /// </summary>
        public string GetStandardModlueIDString()
        {
            // Reading Plc here runs the lazy PLC lookup on the first call. For example, a unit
            // with No 4 on PLC 2 passes (Unit, 4, 2) to the converter.
            var plcNo = Plc.No;
            var modNo = No;
            var value = ControlModuleNameConverter.GetStandardModlueString(ModuleType,
                modNo, plcNo);
            return value;
        }


        /// <summary>
        /// Returns the actuators linked to this unit. BC_UNIT_CM maps a unit (UNIT_NO, UNIT_PLC_NO)
        /// to modules (MOD_TYPE, MOD_PLC_NO, MOD_NO), and the join matches a module by both its PLC
        /// number and its number. Only links tagged 'ACT' count, so a link with a mistyped tag is
        /// silently skipped. Results come back sorted by module NO, and an empty list is returned
        /// when nothing is linked.
        /// </summary>
        public System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.Act> GetActuators()
        {
            var Command = @"Select CM.*
                                    From BC_ACT As CM INNER Join
                                                  BC_UNIT_CM On CM.BC_PLC_NO = BC_UNIT_CM.MOD_PLC_NO And CM.NO = BC_UNIT_CM.MOD_NO
                                    Where (BC_UNIT_CM.MOD_TYPE = N'ACT' AND BC_UNIT_CM.UNIT_NO = @UnitNo AND BC_UNIT_CM.UNIT_PLC_NO = @PLCNO)
                                    Order By CM.NO ASC";
            var Table = new BatchConfigDataSet.BC_ACTDataTable();
            var cmd = new System.Data.SqlClient.SqlCommand(Command, BatchConfig.SQLConnection);
            // The unit filter uses this unit's own number and PLC number. The modules it finds may
            // still belong to whichever PLC BC_UNIT_CM names for them.
            cmd.Parameters.Add("@UnitNo", System.Data.SqlDbType.Int).Value = No;
            // The PLC number comes from the row column rather than from Plc.No, so these queries
            // never trigger the PLC lookup.
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = _Data.BC_PLC_NO;
            var Adapter = new System.Data.SqlClient.SqlDataAdapter(cmd);
            Adapter.Fill(Table);
            var Items = new System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.Act>();
            // The typed DataTable produces rows of its own row type, so the 'as' cast yields a
            // BC_ACTRow. Each module is built with a null parent.
            foreach (System.Data.DataRow r in Table.Rows)
            {
                Items.
                    Add(new DataBase.BatchConfiguration.ControlModules.Act(r as BatchConfigDataSet.BC_ACTRow, BatchConfig, null));
            }
            return Items;
        }

        /// <summary>
        /// Same join as GetActuators, over BC_DIN, restricted to links tagged 'DIN'. Results are
        /// ordered by NO.
        /// </summary>
        public System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.DIn> GetDigitalInputs()
        {
            var Command = @"Select CM.*
                                    From BC_DIN As CM INNER Join
                                                  BC_UNIT_CM On CM.BC_PLC_NO = BC_UNIT_CM.MOD_PLC_NO And CM.NO = BC_UNIT_CM.MOD_NO
                                    Where (BC_UNIT_CM.MOD_TYPE = N'DIN' AND BC_UNIT_CM.UNIT_NO = @UnitNo AND BC_UNIT_CM.UNIT_PLC_NO = @PLCNO)
                                    Order By CM.NO ASC";
            var Table = new BatchConfigDataSet.BC_DINDataTable();
            var cmd = new System.Data.SqlClient.SqlCommand(Command, BatchConfig.SQLConnection);
            cmd.Parameters.Add("@UnitNo", System.Data.SqlDbType.Int).Value = No;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = _Data.BC_PLC_NO;
            var Adapter = new System.Data.SqlClient.SqlDataAdapter(cmd);
            Adapter.Fill(Table);
            var Items = new System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.DIn>();
            foreach (System.Data.DataRow r in Table.Rows)
            {
                Items.
                    Add(new DataBase.BatchConfiguration.ControlModules.DIn(r as BatchConfigDataSet.BC_DINRow, BatchConfig, null));
            }
            return Items;
        }

        /// <summary>
        /// Same join over BC_AIN, restricted to links tagged 'AIN'.
        /// </summary>
        public System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.AIn> GetAnalogInputs()
        {
            var Command = @"Select CM.*
                                    From BC_AIN As CM INNER Join
                                                  BC_UNIT_CM On CM.BC_PLC_NO = BC_UNIT_CM.MOD_PLC_NO And CM.NO = BC_UNIT_CM.MOD_NO
                                    Where (BC_UNIT_CM.MOD_TYPE = N'AIN' AND BC_UNIT_CM.UNIT_NO = @UnitNo AND BC_UNIT_CM.UNIT_PLC_NO = @PLCNO)
                                    Order By CM.NO ASC";
            var Table = new BatchConfigDataSet.BC_AINDataTable();
            var cmd = new System.Data.SqlClient.SqlCommand(Command, BatchConfig.SQLConnection);
            cmd.Parameters.Add("@UnitNo", System.Data.SqlDbType.Int).Value = No;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = _Data.BC_PLC_NO;
            var Adapter = new System.Data.SqlClient.SqlDataAdapter(cmd);
            Adapter.Fill(Table);
            var Items = new System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.AIn>();
            foreach (System.Data.DataRow r in Table.Rows)
            {
                Items.
                    Add(new DataBase.BatchConfiguration.ControlModules.AIn(r as BatchConfigDataSet.BC_AINRow, BatchConfig, null));
            }
            return Items;
        }

        /// <summary>
        /// Same join over BC_COUNTER. The tag here is the full word 'COUNTER', not an abbreviation.
        /// </summary>
        public System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.Counter> GetCounters()
        {
            var Command = @"Select CM.*
                                    From BC_COUNTER As CM INNER Join
                                                  BC_UNIT_CM On CM.BC_PLC_NO = BC_UNIT_CM.MOD_PLC_NO And CM.NO = BC_UNIT_CM.MOD_NO
                                    Where (BC_UNIT_CM.MOD_TYPE = N'COUNTER' AND BC_UNIT_CM.UNIT_NO = @UnitNo AND BC_UNIT_CM.UNIT_PLC_NO = @PLCNO)
                                    Order By CM.NO ASC";
            var Table = new BatchConfigDataSet.BC_COUNTERDataTable();
            var cmd = new System.Data.SqlClient.SqlCommand(Command, BatchConfig.SQLConnection);
            cmd.Parameters.Add("@UnitNo", System.Data.SqlDbType.Int).Value = No;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = _Data.BC_PLC_NO;
            var Adapter = new System.Data.SqlClient.SqlDataAdapter(cmd);
            Adapter.Fill(Table);
            var Items = new System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.Counter>();
            foreach (System.Data.DataRow r in Table.Rows)
            {
                Items.
                    Add(new DataBase.BatchConfiguration.ControlModules.Counter(r as BatchConfigDataSet.BC_COUNTERRow, BatchConfig, null));
            }
            return Items;
        }

        /// <summary>
        /// Same join over BC_FC, restricted to links tagged 'FC'.
        /// </summary>
        public System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.FC> GetFrequencyConverters()
        {
            var Command = @"Select CM.*
                                    From BC_FC As CM INNER Join
                                                  BC_UNIT_CM On CM.BC_PLC_NO = BC_UNIT_CM.MOD_PLC_NO And CM.NO = BC_UNIT_CM.MOD_NO
                                    Where (BC_UNIT_CM.MOD_TYPE = N'FC' AND BC_UNIT_CM.UNIT_NO = @UnitNo AND BC_UNIT_CM.UNIT_PLC_NO = @PLCNO)
                                    Order By CM.NO ASC";
            var Table = new BatchConfigDataSet.BC_FCDataTable();
            var cmd = new System.Data.SqlClient.SqlCommand(Command, BatchConfig.SQLConnection);
            cmd.Parameters.Add("@UnitNo", System.Data.SqlDbType.Int).Value = No;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = _Data.BC_PLC_NO;
            var Adapter = new System.Data.SqlClient.SqlDataAdapter(cmd);
            Adapter.Fill(Table);
            var Items = new System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.FC>();
            foreach (System.Data.DataRow r in Table.Rows)
            {
                Items.
                    Add(new DataBase.BatchConfiguration.ControlModules.FC(r as BatchConfigDataSet.BC_FCRow, BatchConfig, null));
            }
            return Items;
        }

        /// <summary>
        /// Same join over BC_MODULX. The tag is spelled 'MODULX', matching the table name rather
        /// than the class name ModuleX.
        /// </summary>
        public System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.ModuleX> GetModuleXs()
        {
            var Command = @"Select CM.*
                                    From BC_MODULX As CM INNER Join
                                                  BC_UNIT_CM On CM.BC_PLC_NO = BC_UNIT_CM.MOD_PLC_NO And CM.NO = BC_UNIT_CM.MOD_NO
                                    Where (BC_UNIT_CM.MOD_TYPE = N'MODULX' AND BC_UNIT_CM.UNIT_NO = @UnitNo AND BC_UNIT_CM.UNIT_PLC_NO = @PLCNO)
                                    Order By CM.NO ASC";
            var Table = new BatchConfigDataSet.BC_MODULXDataTable();
            var cmd = new System.Data.SqlClient.SqlCommand(Command, BatchConfig.SQLConnection);
            cmd.Parameters.Add("@UnitNo", System.Data.SqlDbType.Int).Value = No;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = _Data.BC_PLC_NO;
            var Adapter = new System.Data.SqlClient.SqlDataAdapter(cmd);
            Adapter.Fill(Table);
            var Items = new System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.ModuleX>();
            foreach (System.Data.DataRow r in Table.Rows)
            {
                Items.
                    Add(new DataBase.BatchConfiguration.ControlModules.ModuleX(r as BatchConfigDataSet.BC_MODULXRow, BatchConfig, null));
            }
            return Items;
        }

        /// <summary>
        /// Same join over BC_MSG, restricted to links tagged 'MSG'. The rows become Msg modules.
        /// </summary>
        public System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.Msg> GetMessages()
        {
            var Command = @"Select CM.*
                                    From BC_MSG As CM INNER Join
                                                  BC_UNIT_CM On CM.BC_PLC_NO = BC_UNIT_CM.MOD_PLC_NO And CM.NO = BC_UNIT_CM.MOD_NO
                                    Where (BC_UNIT_CM.MOD_TYPE = N'MSG' AND BC_UNIT_CM.UNIT_NO = @UnitNo AND BC_UNIT_CM.UNIT_PLC_NO = @PLCNO)
                                    Order By CM.NO ASC";
            var Table = new BatchConfigDataSet.BC_MSGDataTable();
            var cmd = new System.Data.SqlClient.SqlCommand(Command, BatchConfig.SQLConnection);
            cmd.Parameters.Add("@UnitNo", System.Data.SqlDbType.Int).Value = No;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = _Data.BC_PLC_NO;
            var Adapter = new System.Data.SqlClient.SqlDataAdapter(cmd);
            Adapter.Fill(Table);
            var Items = new System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.Msg>();
            foreach (System.Data.DataRow r in Table.Rows)
            {
                Items.
                    Add(new DataBase.BatchConfiguration.ControlModules.Msg(r as BatchConfigDataSet.BC_MSGRow, BatchConfig, null));
            }
            return Items;
        }

        /// <summary>
        /// Same join over BC_PID, restricted to links tagged 'PID'. The rows become PID modules.
        /// </summary>
        public System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.PID> GetRegulators()
        {
            var Command = @"Select CM.*
                                    From BC_PID As CM INNER Join
                                                  BC_UNIT_CM On CM.BC_PLC_NO = BC_UNIT_CM.MOD_PLC_NO And CM.NO = BC_UNIT_CM.MOD_NO
                                    Where (BC_UNIT_CM.MOD_TYPE = N'PID' AND BC_UNIT_CM.UNIT_NO = @UnitNo AND BC_UNIT_CM.UNIT_PLC_NO = @PLCNO)
                                    Order By CM.NO ASC";
            var Table = new BatchConfigDataSet.BC_PIDDataTable();
            var cmd = new System.Data.SqlClient.SqlCommand(Command, BatchConfig.SQLConnection);
            cmd.Parameters.Add("@UnitNo", System.Data.SqlDbType.Int).Value = No;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = _Data.BC_PLC_NO;
            var Adapter = new System.Data.SqlClient.SqlDataAdapter(cmd);
            Adapter.Fill(Table);
            var Items = new System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.PID>();
            foreach (System.Data.DataRow r in Table.Rows)
            {
                Items.
                    Add(new DataBase.BatchConfiguration.ControlModules.PID(r as BatchConfigDataSet.BC_PIDRow, BatchConfig, null));
            }
            return Items;
        }

        /// <summary>
        /// Same join over BC_SWITCH, restricted to links tagged 'SWITCH'.
        /// </summary>
        public System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.Switch> GetSwitches()
        {
            var Command = @"Select CM.*
                                    From BC_SWITCH As CM INNER Join
                                                  BC_UNIT_CM On CM.BC_PLC_NO = BC_UNIT_CM.MOD_PLC_NO And CM.NO = BC_UNIT_CM.MOD_NO
                                    Where (BC_UNIT_CM.MOD_TYPE = N'SWITCH' AND BC_UNIT_CM.UNIT_NO = @UnitNo AND BC_UNIT_CM.UNIT_PLC_NO = @PLCNO)
                                    Order By CM.NO ASC";
            var Table = new BatchConfigDataSet.BC_SWITCHDataTable();
            var cmd = new System.Data.SqlClient.SqlCommand(Command, BatchConfig.SQLConnection);
            cmd.Parameters.Add("@UnitNo", System.Data.SqlDbType.Int).Value = No;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = _Data.BC_PLC_NO;
            var Adapter = new System.Data.SqlClient.SqlDataAdapter(cmd);
            Adapter.Fill(Table);
            var Items = new System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.Switch>();
            foreach (System.Data.DataRow r in Table.Rows)
            {
                Items.
                    Add(new DataBase.BatchConfiguration.ControlModules.Switch(r as BatchConfigDataSet.BC_SWITCHRow, BatchConfig, null));
            }
            return Items;
        }

        /// <summary>
        /// Same join over BC_VALUES. The tag is the plural 'VALUES', while each row becomes a Value
        /// module.
        /// </summary>
        public System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.Value> GetValues()
        {
            var Command = @"Select CM.*
                                    From BC_VALUES As CM INNER Join
                                                  BC_UNIT_CM On CM.BC_PLC_NO = BC_UNIT_CM.MOD_PLC_NO And CM.NO = BC_UNIT_CM.MOD_NO
                                    Where (BC_UNIT_CM.MOD_TYPE = N'VALUES' AND BC_UNIT_CM.UNIT_NO = @UnitNo AND BC_UNIT_CM.UNIT_PLC_NO = @PLCNO)
                                    Order By CM.NO ASC";
            var Table = new BatchConfigDataSet.BC_VALUESDataTable();
            var cmd = new System.Data.SqlClient.SqlCommand(Command, BatchConfig.SQLConnection);
            cmd.Parameters.Add("@UnitNo", System.Data.SqlDbType.Int).Value = No;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = _Data.BC_PLC_NO;
            var Adapter = new System.Data.SqlClient.SqlDataAdapter(cmd);
            Adapter.Fill(Table);
            var Items = new System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.Value>();
            foreach (System.Data.DataRow r in Table.Rows)
            {
                Items.
                    Add(new DataBase.BatchConfiguration.ControlModules.Value(r as BatchConfigDataSet.BC_VALUESRow, BatchConfig, null));
            }
            return Items;
        }

        /// <summary>
        /// Same join over BC_MM, restricted to links tagged 'MM'.
        /// </summary>
        public System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.MM> GetMaterialModules()
        {
            var Command = @"Select CM.*
                                    From BC_MM As CM INNER Join
                                                  BC_UNIT_CM On CM.BC_PLC_NO = BC_UNIT_CM.MOD_PLC_NO And CM.NO = BC_UNIT_CM.MOD_NO
                                    Where (BC_UNIT_CM.MOD_TYPE = N'MM' AND BC_UNIT_CM.UNIT_NO = @UnitNo AND BC_UNIT_CM.UNIT_PLC_NO = @PLCNO)
                                    Order By CM.NO ASC";
            var Table = new BatchConfigDataSet.BC_MMDataTable();
            var cmd = new System.Data.SqlClient.SqlCommand(Command, BatchConfig.SQLConnection);
            cmd.Parameters.Add("@UnitNo", System.Data.SqlDbType.Int).Value = No;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = _Data.BC_PLC_NO;
            var Adapter = new System.Data.SqlClient.SqlDataAdapter(cmd);
            Adapter.Fill(Table);
            var Items = new System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.MM>();
            foreach (System.Data.DataRow r in Table.Rows)
            {
                Items.
                    Add(new DataBase.BatchConfiguration.ControlModules.MM(r as BatchConfigDataSet.BC_MMRow, BatchConfig, null));
            }
            return Items;
        }

        /// <summary>
        /// Same join over BC_POLYGON. The tag is 'POLYGON', while each row becomes a PolygonTable
        /// module.
        /// </summary>
        public System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.PolygonTable> GetPolygonTables()
        {
            var Command = @"Select CM.*
                                    From BC_POLYGON As CM INNER Join
                                                  BC_UNIT_CM On CM.BC_PLC_NO = BC_UNIT_CM.MOD_PLC_NO And CM.NO = BC_UNIT_CM.MOD_NO
                                    Where (BC_UNIT_CM.MOD_TYPE = N'POLYGON' AND BC_UNIT_CM.UNIT_NO = @UnitNo AND BC_UNIT_CM.UNIT_PLC_NO = @PLCNO)
                                    Order By CM.NO ASC";
            var Table = new BatchConfigDataSet.BC_POLYGONDataTable();
            var cmd = new System.Data.SqlClient.SqlCommand(Command, BatchConfig.SQLConnection);
            cmd.Parameters.Add("@UnitNo", System.Data.SqlDbType.Int).Value = No;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = _Data.BC_PLC_NO;
            var Adapter = new System.Data.SqlClient.SqlDataAdapter(cmd);
            Adapter.Fill(Table);
            var Items = new System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.PolygonTable>();
            foreach (System.Data.DataRow r in Table.Rows)
            {
                Items.
                    Add(new DataBase.BatchConfiguration.ControlModules.PolygonTable(r as BatchConfigDataSet.BC_POLYGONRow, BatchConfig, null));
            }
            return Items;
        }

        /// <summary>
        /// Collects every module type linked to this unit by running all twelve queries, one
        /// database round trip each, on every call. The result is grouped by type in the order of
        /// the calls below and sorted by NO within each group. For example, actuators 7 and 5 plus
        /// digital input 1 give [Act 5, Act 7, DIn 1]. If any query throws, no partial list is
        /// returned.
        /// </summary>
        public System.Collections.Generic.IList<DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase> GetControlModules()
        {
            // A List of the common base type, so every specific module list can be appended with
            // AddRange.
            var Items = new System.Collections.Generic.List<DataBase.BatchConfiguration.ControlModules.DatabaseControlModuleBase>();
            Items.AddRange(GetActuators());
            Items.AddRange(GetDigitalInputs());
            Items.AddRange(GetAnalogInputs());
            Items.AddRange(GetCounters());
            Items.AddRange(GetFrequencyConverters());
            Items.AddRange(GetModuleXs());
            Items.AddRange(GetMessages());
            Items.AddRange(GetRegulators());
            Items.AddRange(GetSwitches());
            Items.AddRange(GetValues());
            Items.AddRange(GetMaterialModules());
            Items.AddRange(GetPolygonTables());
            return Items;
        }

        #endregion
    }
}
