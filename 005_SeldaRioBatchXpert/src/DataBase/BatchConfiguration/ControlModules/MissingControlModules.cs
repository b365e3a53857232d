/*
 * Wraps rows of four control-module tables of the batch configuration, BC_ACT, BC_FC, BC_MM and
 * BC_POLYGON, as control modules of a PLC. Each type casts the inherited row to its typed row,
 * exposes a few of its columns and reports its kind through ModuleType. Only Act has a static
 * reader, which finds a module by its number and its PLC number.
 */
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules
{
    /// <summary>
    /// Actuator backed by a BC_ACT row: IO address, station and the addresses of its two fieldbus feedbacks.
    /// </summary>
    [ComVisible(true)]
    public class Act : DatabaseIOControlModuleBase
    {
        /// <summary>
        /// Hides the inherited _Data with the typed BC_ACT row; the cast holds because the
        /// constructor only accepts a BC_ACTRow.
        /// </summary>
        private new BatchConfigDataSet.BC_ACTRow _Data
        {
            get { return (BatchConfigDataSet.BC_ACTRow)base.Data; }
        }

        /// <summary>IO address of the first fieldbus feedback, "" when none.</summary>
        public string FBa1 { get { return _Data.FBA1_IO_ADRESS ?? ""; } }
        /// <summary>IO address of the second fieldbus feedback, "" when none.</summary>
        public string FBa2 { get { return _Data.FBA2_IO_ADRESS ?? ""; } }

        public override EnumControlModules ModuleType { get { return EnumControlModules.Actuator; } }

        internal Act(BatchConfigDataSet.BC_ACTRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent)
        { }

        /// <summary>
        /// The module is matched by both NO and BC_PLC_NO, so the same number on another PLC is a
        /// different row; the first matching row is wrapped without a parent, and no match throws
        /// KeyNotFoundException.
        /// </summary>
        public static Act GetModule(BatchConfig batchConfig, int moduleNumber, int plcNumber)
        {
            var configTable = new BatchConfigDataSet.BC_ACTDataTable();
            SqlCommand cmd = new SqlCommand("Select * From BC_ACT where NO=@NO AND BC_PLC_NO=@PLCNO", batchConfig.SQLConnection);
            cmd.Parameters.Add("@NO", System.Data.SqlDbType.Int).Value = moduleNumber;
            cmd.Parameters.Add("@PLCNO", System.Data.SqlDbType.Int).Value = plcNumber;
            // If the connection is closed, Fill opens it and closes it again afterwards.
            new SqlDataAdapter(cmd).Fill(configTable);
            if (configTable.Rows.Count > 0) { return new Act((BatchConfigDataSet.BC_ACTRow)configTable.Rows[0], batchConfig, null); }
            else { throw new KeyNotFoundException("The Control-module could not be found"); }
        }
    }

    /// <summary>
    /// Frequency converter backed by a BC_FC row.
    /// </summary>
    [ComVisible(true)]
    public class FC : DatabaseIOControlModuleBase
    {
        private new BatchConfigDataSet.BC_FCRow _Data
        {
            get { return (BatchConfigDataSet.BC_FCRow)base.Data; }
        }

        /// <summary>
        /// The unit text and the format string come straight from the row's columns, as they do in
        /// MM and PolygonTable.
        /// </summary>
        public string EngineeringUnit { get { return _Data.BC_ENG_UNIT_TEXT; } }
        public string Format { get { return _Data.FORMAT; } }

        public override EnumControlModules ModuleType { get { return EnumControlModules.Frequencyconverter; } }

        internal FC(BatchConfigDataSet.BC_FCRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent)
        { }
    }

    /// <summary>
    /// Mixing-time module backed by a BC_MM row.
    /// </summary>
    [ComVisible(true)]
    public class MM : DatabaseControlModuleBase
    {
        private new BatchConfigDataSet.BC_MMRow _Data
        {
            get { return (BatchConfigDataSet.BC_MMRow)base.Data; }
        }

        public string EngineeringUnit { get { return _Data.BC_ENG_UNIT_TEXT; } }
        public string Format { get { return _Data.FORMAT; } }

        public override EnumControlModules ModuleType { get { return EnumControlModules.MixingTime; } }

        internal MM(BatchConfigDataSet.BC_MMRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent)
        { }
    }

    /// <summary>
    /// Polygon table backed by a BC_POLYGON row.
    /// </summary>
    [ComVisible(true)]
    public class PolygonTable : DatabaseControlModuleBase
    {
        private new BatchConfigDataSet.BC_POLYGONRow _Data
        {
            get { return (BatchConfigDataSet.BC_POLYGONRow)base.Data; }
        }

        public string EngineeringUnit { get { return _Data.BC_ENG_UNIT_TEXT; } }
        public string Format { get { return _Data.FORMAT; } }

        public override EnumControlModules ModuleType { get { return EnumControlModules.Polygon; } }

        internal PolygonTable(BatchConfigDataSet.BC_POLYGONRow Data, BatchConfig BatchConfig, PLC Parent)
            : base(Data, BatchConfig, Parent)
        { }
    }
}
