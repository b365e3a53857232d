/*
 * Typed data set of batch records in four tables, linked batch to unit to event to event parameter
 * by relations on their key columns. The constructor adds the tables before the relations, since a
 * relation needs both of its columns in tables of the same data set. Each table class passes its
 * name and a column list to TypedDataTable, and adds a typed Add method and a lookup by key. Each
 * row class reads its columns through Field<T> and writes them through the row indexer.
 */
using System;
using System.Data;

namespace SeldaRio.BatchXpert.DataBase
{
    /// <summary>
    /// Typed data set of the batch data (catalog BDE): batches, their units, events and event parameters.
    /// </summary>
    [Serializable]
    [System.ComponentModel.DesignerCategory("code")]
    public class DsBDE : DataSet
    {
        /// <summary>
        /// The tables are created along with the data set and never replaced, so the properties
        /// below always return these same objects.
        /// </summary>
        private readonly BDE_CHARGEDataTable tableBDE_CHARGE = new BDE_CHARGEDataTable();
        private readonly BDE_UNITDataTable tableBDE_UNIT = new BDE_UNITDataTable();
        private readonly BDE_VALDataTable tableBDE_VAL = new BDE_VALDataTable();
        private readonly BDE_VAL_PARAMDataTable tableBDE_VAL_PARAM = new BDE_VAL_PARAMDataTable();

        public DsBDE()
        {
            DataSetName = "DsBDE";
            // Tables must be added first, because Relations.Add throws when a column's table does
            // not belong to this data set.
            Tables.AddRange(new DataTable[] { tableBDE_CHARGE, tableBDE_UNIT, tableBDE_VAL, tableBDE_VAL_PARAM });
            // The final false creates the relation without unique or foreign key constraints. A
            // unit row can then be held while its batch row is not loaded, and parent keys are not
            // forced unique. Unit rows point at a batch through BDE_CHARGE_PRID, which holds the
            // batch's PRID.
            Relations.Add("FK_BDE_UNIT_BDE_CHARGE", tableBDE_CHARGE.Columns["PRID"], tableBDE_UNIT.Columns["BDE_CHARGE_PRID"], false);
            // Event rows point at their unit through BDE_UNIT_ID, which holds the unit's ID.
            Relations.Add("FK_BDE_VAL_BDE_UNIT", tableBDE_UNIT.Columns["ID"], tableBDE_VAL.Columns["BDE_UNIT_ID"], false);
            // Parameter rows point at their event through BDE_VAL_ID, which holds the event's ID.
            Relations.Add("FK_BDE_VAL_PARAM_BDE_VAL", tableBDE_VAL.Columns["ID"], tableBDE_VAL_PARAM.Columns["BDE_VAL_ID"], false);
        }

        public BDE_CHARGEDataTable BDE_CHARGE { get { return tableBDE_CHARGE; } }
        public BDE_UNITDataTable BDE_UNIT { get { return tableBDE_UNIT; } }
        public BDE_VALDataTable BDE_VAL { get { return tableBDE_VAL; } }
        public BDE_VAL_PARAMDataTable BDE_VAL_PARAM { get { return tableBDE_VAL_PARAM; } }

        [Serializable]
        public class BDE_CHARGEDataTable : TypedDataTable<BDE_CHARGERow>
        {
            /// <summary>
            /// PRID, the key, comes first in the column list and is left out of AddBDE_CHARGERow,
            /// whose arguments follow the remaining columns in this order.
            /// </summary>
            public BDE_CHARGEDataTable() : base("BDE_CHARGE",
                "PRID int*+, CHARGE int, AREA_NO int, PROG_NO int, PLC_NO int, TIME_ID date, AREA_TEXT_0 string, AREA_TEXT_1 string, AREA_TEXT_2 string, " +
                "PROG_TEXT_0 string, PROG_TEXT_1 string, PROG_TEXT_2 string, BATCH_NAME string, BATCH_TYPE int") { }

            public BDE_CHARGERow AddBDE_CHARGERow(int CHARGE, int AREA_NO, int PROG_NO, int PLC_NO, DateTime TIME_ID, string AREA_TEXT_0, string AREA_TEXT_1, string AREA_TEXT_2,
                string PROG_TEXT_0, string PROG_TEXT_1, string PROG_TEXT_2, string BATCH_NAME, int BATCH_TYPE)
            {
                // Values go in the order of the column list after PRID. Reordering the parameters
                // or the list without the other shifts values into the wrong columns.
                return AddRowValues(CHARGE, AREA_NO, PROG_NO, PLC_NO, TIME_ID, AREA_TEXT_0, AREA_TEXT_1, AREA_TEXT_2, PROG_TEXT_0, PROG_TEXT_1, PROG_TEXT_2, BATCH_NAME, BATCH_TYPE);
            }

            /// <summary>
            /// Looks up one batch by its PRID key through the inherited FindRow.
            /// </summary>
            public BDE_CHARGERow FindByPRID(int PRID) { return FindRow(PRID); }
        }

        /// <summary>
        /// Created only by the table through its DataRowBuilder; the internal constructor keeps
        /// callers outside the assembly from building rows directly.
        /// </summary>
        public class BDE_CHARGERow : DataRow
        {
            internal BDE_CHARGERow(DataRowBuilder rb) : base(rb) { }
            /// <summary>
            /// Field&lt;int&gt; throws when the column holds DBNull, so reading this or any other
            /// value-type column of a row whose value is unset fails. String columns return null
            /// instead.
            /// </summary>
            public int PRID { get { return this.Field<int>("PRID"); } set { this["PRID"] = value; } }
            public int CHARGE { get { return this.Field<int>("CHARGE"); } set { this["CHARGE"] = value; } }
            public int AREA_NO { get { return this.Field<int>("AREA_NO"); } set { this["AREA_NO"] = value; } }
            public int PROG_NO { get { return this.Field<int>("PROG_NO"); } set { this["PROG_NO"] = value; } }
            public int PLC_NO { get { return this.Field<int>("PLC_NO"); } set { this["PLC_NO"] = value; } }
            /// <summary>
            /// TIME_ID is declared as date in the column list and read as DateTime.
            /// </summary>
            public DateTime TIME_ID { get { return this.Field<DateTime>("TIME_ID"); } set { this["TIME_ID"] = value; } }
            public string AREA_TEXT_0 { get { return this.Field<string>("AREA_TEXT_0"); } set { this["AREA_TEXT_0"] = value; } }
            public string AREA_TEXT_1 { get { return this.Field<string>("AREA_TEXT_1"); } set { this["AREA_TEXT_1"] = value; } }
            public string AREA_TEXT_2 { get { return this.Field<string>("AREA_TEXT_2"); } set { this["AREA_TEXT_2"] = value; } }
            public string PROG_TEXT_0 { get { return this.Field<string>("PROG_TEXT_0"); } set { this["PROG_TEXT_0"] = value; } }
            public string PROG_TEXT_1 { get { return this.Field<string>("PROG_TEXT_1"); } set { this["PROG_TEXT_1"] = value; } }
            public string PROG_TEXT_2 { get { return this.Field<string>("PROG_TEXT_2"); } set { this["PROG_TEXT_2"] = value; } }
            public string BATCH_NAME { get { return this.Field<string>("BATCH_NAME"); } set { this["BATCH_NAME"] = value; } }
            public int BATCH_TYPE { get { return this.Field<int>("BATCH_TYPE"); } set { this["BATCH_TYPE"] = value; } }
        }

        [Serializable]
        public class BDE_UNITDataTable : TypedDataTable<BDE_UNITRow>
        {
            /// <summary>
            /// Follows the BDE_CHARGE pattern with ID as the first column. INFO_ID is a string here
            /// but an int in BDE_VAL, so values of the two cannot be moved between tables
            /// unchanged.
            /// </summary>
            public BDE_UNITDataTable() : base("BDE_UNIT",
                "ID int*+, BDE_CHARGE_PRID int, UNIT_NO int, PLC_NO int, TIME_ID date, INFO_ID string, UNIT_TEXT_0 string, UNIT_TEXT_1 string, UNIT_TEXT_2 string, " +
                "CLASS_NO int, IS_RUNNING bool, TYPE short") { }

            public BDE_UNITRow AddBDE_UNITRow(int BDE_CHARGE_PRID, int UNIT_NO, int PLC_NO, DateTime TIME_ID, string INFO_ID, string UNIT_TEXT_0, string UNIT_TEXT_1, string UNIT_TEXT_2,
                int CLASS_NO, bool IS_RUNNING, short TYPE)
            {
                // Arguments follow the column list after ID, with BDE_CHARGE_PRID first to link
                // the unit to its batch.
                return AddRowValues(BDE_CHARGE_PRID, UNIT_NO, PLC_NO, TIME_ID, INFO_ID, UNIT_TEXT_0, UNIT_TEXT_1, UNIT_TEXT_2, CLASS_NO, IS_RUNNING, TYPE);
            }

            public BDE_UNITRow FindByID(int ID) { return FindRow(ID); }
        }

        public class BDE_UNITRow : DataRow
        {
            internal BDE_UNITRow(DataRowBuilder rb) : base(rb) { }
            public int ID { get { return this.Field<int>("ID"); } set { this["ID"] = value; } }
            public int BDE_CHARGE_PRID { get { return this.Field<int>("BDE_CHARGE_PRID"); } set { this["BDE_CHARGE_PRID"] = value; } }
            public int UNIT_NO { get { return this.Field<int>("UNIT_NO"); } set { this["UNIT_NO"] = value; } }
            public int PLC_NO { get { return this.Field<int>("PLC_NO"); } set { this["PLC_NO"] = value; } }
            public DateTime TIME_ID { get { return this.Field<DateTime>("TIME_ID"); } set { this["TIME_ID"] = value; } }
            public string INFO_ID { get { return this.Field<string>("INFO_ID"); } set { this["INFO_ID"] = value; } }
            public string UNIT_TEXT_0 { get { return this.Field<string>("UNIT_TEXT_0"); } set { this["UNIT_TEXT_0"] = value; } }
            public string UNIT_TEXT_1 { get { return this.Field<string>("UNIT_TEXT_1"); } set { this["UNIT_TEXT_1"] = value; } }
            public string UNIT_TEXT_2 { get { return this.Field<string>("UNIT_TEXT_2"); } set { this["UNIT_TEXT_2"] = value; } }
            public int CLASS_NO { get { return this.Field<int>("CLASS_NO"); } set { this["CLASS_NO"] = value; } }
            /// <summary>
            /// IS_RUNNING is read with Field&lt;bool&gt;, so an unset value throws rather than
            /// reading as false.
            /// </summary>
            public bool IS_RUNNING { get { return this.Field<bool>("IS_RUNNING"); } set { this["IS_RUNNING"] = value; } }
            /// <summary>
            /// Field&lt;short&gt; unboxes rather than converts, so the TYPE column must hold Int16
            /// values; a boxed Int32 would throw InvalidCastException.
            /// </summary>
            public short TYPE { get { return this.Field<short>("TYPE"); } set { this["TYPE"] = value; } }
        }

        [Serializable]
        public class BDE_VALDataTable : TypedDataTable<BDE_VALRow>
        {
            /// <summary>
            /// Each event row belongs to one unit through BDE_UNIT_ID and carries a step number, a
            /// phase number and three phase texts.
            /// </summary>
            public BDE_VALDataTable() : base("BDE_VAL",
                "ID int*+, BDE_UNIT_ID int, TIME_ID date, STEP_NO int, PHASE_NO int, INFO_ID int, PHASE_TEXT_0 string, PHASE_TEXT_1 string, PHASE_TEXT_2 string, TELEGR_NO string") { }

            public BDE_VALRow AddBDE_VALRow(int BDE_UNIT_ID, DateTime TIME_ID, int STEP_NO, int PHASE_NO, int INFO_ID, string PHASE_TEXT_0, string PHASE_TEXT_1, string PHASE_TEXT_2, string TELEGR_NO)
            {
                // Values go in the order of the column list after ID, starting with the link to
                // the unit.
                return AddRowValues(BDE_UNIT_ID, TIME_ID, STEP_NO, PHASE_NO, INFO_ID, PHASE_TEXT_0, PHASE_TEXT_1, PHASE_TEXT_2, TELEGR_NO);
            }

            public BDE_VALRow FindByID(int ID) { return FindRow(ID); }
        }

        public class BDE_VALRow : DataRow
        {
            internal BDE_VALRow(DataRowBuilder rb) : base(rb) { }
            public int ID { get { return this.Field<int>("ID"); } set { this["ID"] = value; } }
            public int BDE_UNIT_ID { get { return this.Field<int>("BDE_UNIT_ID"); } set { this["BDE_UNIT_ID"] = value; } }
            public DateTime TIME_ID { get { return this.Field<DateTime>("TIME_ID"); } set { this["TIME_ID"] = value; } }
            public int STEP_NO { get { return this.Field<int>("STEP_NO"); } set { this["STEP_NO"] = value; } }
            public int PHASE_NO { get { return this.Field<int>("PHASE_NO"); } set { this["PHASE_NO"] = value; } }
            public int INFO_ID { get { return this.Field<int>("INFO_ID"); } set { this["INFO_ID"] = value; } }
            public string PHASE_TEXT_0 { get { return this.Field<string>("PHASE_TEXT_0"); } set { this["PHASE_TEXT_0"] = value; } }
            public string PHASE_TEXT_1 { get { return this.Field<string>("PHASE_TEXT_1"); } set { this["PHASE_TEXT_1"] = value; } }
            public string PHASE_TEXT_2 { get { return this.Field<string>("PHASE_TEXT_2"); } set { this["PHASE_TEXT_2"] = value; } }
            public string TELEGR_NO { get { return this.Field<string>("TELEGR_NO"); } set { this["TELEGR_NO"] = value; } }
        }

        [Serializable]
        public class BDE_VAL_PARAMDataTable : TypedDataTable<BDE_VAL_PARAMRow>
        {
            /// <summary>
            /// BDE_VAL_ID, the link to the event, sits in the middle of this column list, with the
            /// text and unit columns 1 and 2 after it.
            /// </summary>
            public BDE_VAL_PARAMDataTable() : base("BDE_VAL_PARAM",
                "ID int*+, PARAM_TYPE int, PARAM_VAL double, PARAM_SP double, PARAM_TEXT_0 string, PARAM_UNIT_0 string, PARAM_NO int, BDE_VAL_ID int, " +
                "PARAM_TEXT_1 string, PARAM_TEXT_2 string, PARAM_NAME string, PARAM_UNIT_1 string, PARAM_UNIT_2 string") { }

            /// <summary>
            /// The argument order follows the column list, not the grouping of properties in
            /// BDE_VAL_PARAMRow. So PARAM_UNIT_0 comes before PARAM_NO and BDE_VAL_ID, and
            /// PARAM_NAME comes between the texts and the remaining units.
            /// </summary>
            public BDE_VAL_PARAMRow AddBDE_VAL_PARAMRow(int PARAM_TYPE, double PARAM_VAL, double PARAM_SP, string PARAM_TEXT_0, string PARAM_UNIT_0, int PARAM_NO, int BDE_VAL_ID,
                string PARAM_TEXT_1, string PARAM_TEXT_2, string PARAM_NAME, string PARAM_UNIT_1, string PARAM_UNIT_2)
            {
                return AddRowValues(PARAM_TYPE, PARAM_VAL, PARAM_SP, PARAM_TEXT_0, PARAM_UNIT_0, PARAM_NO, BDE_VAL_ID, PARAM_TEXT_1, PARAM_TEXT_2, PARAM_NAME, PARAM_UNIT_1, PARAM_UNIT_2);
            }

            public BDE_VAL_PARAMRow FindByID(int ID) { return FindRow(ID); }
        }

        public class BDE_VAL_PARAMRow : DataRow
        {
            internal BDE_VAL_PARAMRow(DataRowBuilder rb) : base(rb) { }
            public int ID { get { return this.Field<int>("ID"); } set { this["ID"] = value; } }
            public int PARAM_TYPE { get { return this.Field<int>("PARAM_TYPE"); } set { this["PARAM_TYPE"] = value; } }
            /// <summary>
            /// PARAM_VAL and PARAM_SP are doubles; reading either from a row where it is unset
            /// throws, like the other value-type columns.
            /// </summary>
            public double PARAM_VAL { get { return this.Field<double>("PARAM_VAL"); } set { this["PARAM_VAL"] = value; } }
            public double PARAM_SP { get { return this.Field<double>("PARAM_SP"); } set { this["PARAM_SP"] = value; } }
            public string PARAM_TEXT_0 { get { return this.Field<string>("PARAM_TEXT_0"); } set { this["PARAM_TEXT_0"] = value; } }
            public string PARAM_TEXT_1 { get { return this.Field<string>("PARAM_TEXT_1"); } set { this["PARAM_TEXT_1"] = value; } }
            public string PARAM_TEXT_2 { get { return this.Field<string>("PARAM_TEXT_2"); } set { this["PARAM_TEXT_2"] = value; } }
            public string PARAM_UNIT_0 { get { return this.Field<string>("PARAM_UNIT_0"); } set { this["PARAM_UNIT_0"] = value; } }
            public string PARAM_UNIT_1 { get { return this.Field<string>("PARAM_UNIT_1"); } set { this["PARAM_UNIT_1"] = value; } }
            public string PARAM_UNIT_2 { get { return this.Field<string>("PARAM_UNIT_2"); } set { this["PARAM_UNIT_2"] = value; } }
            public int PARAM_NO { get { return this.Field<int>("PARAM_NO"); } set { this["PARAM_NO"] = value; } }
            public int BDE_VAL_ID { get { return this.Field<int>("BDE_VAL_ID"); } set { this["BDE_VAL_ID"] = value; } }
        }
    }
}
