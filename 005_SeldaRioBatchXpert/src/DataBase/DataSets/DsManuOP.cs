/*
 * Defines a data set that holds one table of manual-operation records, whose 27 columns are
 * declared in a single spec string and built into typed columns by TypedDataTable. The table is
 * created once as a readonly field and added to the set in the constructor, so the BDE_MANUAL_OP
 * property returns the same instance that lives in Tables. The row class gives typed get and set
 * access to each column by its name. The spec marks no key and no identity column, so the table
 * has no primary key and no search by key.
 */
using System;
using System.Data;

namespace SeldaRio.BatchXpert.DataBase
{
    /// <summary>
    /// Typed data set of the manual operations recorded in the batch data (catalog BDE).
    /// </summary>
    [Serializable]
    [System.ComponentModel.DesignerCategory("code")]
    public class DsManuOP : DataSet
    {
        /// <summary>
        /// Created together with the set, so it already exists when the constructor adds it to
        /// Tables, and the property below cannot return null.
        /// </summary>
        private readonly BDE_MANUAL_OPDataTable tableBDE_MANUAL_OP = new BDE_MANUAL_OPDataTable();

        public DsManuOP()
        {
            DataSetName = "DsManuOP";
            Tables.Add(tableBDE_MANUAL_OP);
        }

        public BDE_MANUAL_OPDataTable BDE_MANUAL_OP { get { return tableBDE_MANUAL_OP; } }

        [Serializable]
        public class BDE_MANUAL_OPDataTable : TypedDataTable<BDE_MANUAL_OPRow>
        {
            /// <summary>
            /// With no "*" or "+" in the spec, the table gets no PrimaryKey and no self-numbering
            /// column. AddRowValues would therefore take a value for every column, TELEGR_NO first
            /// and BATCH_NAME last, and Rows.Find cannot be used on this table.
            /// </summary>
            public BDE_MANUAL_OPDataTable() : base("BDE_MANUAL_OP",
                "TELEGR_NO int, TIME_ID date, PLC_NO int, OBJ_NO int, OBJ_CODE string, OBJ_TYPE string, PRID int, CHARGE int, STEP int, PHASE_NO int, " +
                "VAL_OLD real, VAL_NEW real, EVENT_ID short, OBJ_TEXT_0 string, OBJ_TEXT_1 string, OBJ_TEXT_2 string, PHASE_TEXT_0 string, PHASE_TEXT_1 string, " +
                "PHASE_TEXT_2 string, EVENT_INFO_0 string, EVENT_INFO_1 string, EVENT_INFO_2 string, USER_ID string, USER_NAME string, STATION_ID string, " +
                "STATION_NAME string, BATCH_NAME string") { }
        }

        public class BDE_MANUAL_OPRow : DataRow
        {
            /// <summary>
            /// Internal, so rows come only from the table; TypedDataTable.NewRowFromBuilder reaches
            /// this constructor by reflection with non-public binding.
            /// </summary>
            internal BDE_MANUAL_OPRow(DataRowBuilder rb) : base(rb) { }
            /// <summary>
            /// This table sets no default values, so a value-type getter like this one throws
            /// InvalidCastException while the cell holds DBNull; the string getters return null
            /// instead.
            /// </summary>
            public int TELEGR_NO { get { return this.Field<int>("TELEGR_NO"); } set { this["TELEGR_NO"] = value; } }
            public DateTime TIME_ID { get { return this.Field<DateTime>("TIME_ID"); } set { this["TIME_ID"] = value; } }
            public int PLC_NO { get { return this.Field<int>("PLC_NO"); } set { this["PLC_NO"] = value; } }
            public int OBJ_NO { get { return this.Field<int>("OBJ_NO"); } set { this["OBJ_NO"] = value; } }
            public string OBJ_CODE { get { return this.Field<string>("OBJ_CODE"); } set { this["OBJ_CODE"] = value; } }
            public string OBJ_TYPE { get { return this.Field<string>("OBJ_TYPE"); } set { this["OBJ_TYPE"] = value; } }
            public int PRID { get { return this.Field<int>("PRID"); } set { this["PRID"] = value; } }
            public int CHARGE { get { return this.Field<int>("CHARGE"); } set { this["CHARGE"] = value; } }
            /// <summary>
            /// The property is named _STEP, but it reads and writes the column STEP.
            /// </summary>
            public int _STEP { get { return this.Field<int>("STEP"); } set { this["STEP"] = value; } }
            public int PHASE_NO { get { return this.Field<int>("PHASE_NO"); } set { this["PHASE_NO"] = value; } }
            /// <summary>
            /// The spec type real maps to float, so the getter must read a float;
            /// Field&lt;double&gt; would fail the unboxing cast.
            /// </summary>
            public float VAL_OLD { get { return this.Field<float>("VAL_OLD"); } set { this["VAL_OLD"] = value; } }
            public float VAL_NEW { get { return this.Field<float>("VAL_NEW"); } set { this["VAL_NEW"] = value; } }
            public short EVENT_ID { get { return this.Field<short>("EVENT_ID"); } set { this["EVENT_ID"] = value; } }
            public string OBJ_TEXT_0 { get { return this.Field<string>("OBJ_TEXT_0"); } set { this["OBJ_TEXT_0"] = value; } }
            public string OBJ_TEXT_1 { get { return this.Field<string>("OBJ_TEXT_1"); } set { this["OBJ_TEXT_1"] = value; } }
            public string OBJ_TEXT_2 { get { return this.Field<string>("OBJ_TEXT_2"); } set { this["OBJ_TEXT_2"] = value; } }
            public string PHASE_TEXT_0 { get { return this.Field<string>("PHASE_TEXT_0"); } set { this["PHASE_TEXT_0"] = value; } }
            public string PHASE_TEXT_1 { get { return this.Field<string>("PHASE_TEXT_1"); } set { this["PHASE_TEXT_1"] = value; } }
            public string PHASE_TEXT_2 { get { return this.Field<string>("PHASE_TEXT_2"); } set { this["PHASE_TEXT_2"] = value; } }
            public string EVENT_INFO_0 { get { return this.Field<string>("EVENT_INFO_0"); } set { this["EVENT_INFO_0"] = value; } }
            public string EVENT_INFO_1 { get { return this.Field<string>("EVENT_INFO_1"); } set { this["EVENT_INFO_1"] = value; } }
            public string EVENT_INFO_2 { get { return this.Field<string>("EVENT_INFO_2"); } set { this["EVENT_INFO_2"] = value; } }
            public string USER_ID { get { return this.Field<string>("USER_ID"); } set { this["USER_ID"] = value; } }
            public string USER_NAME { get { return this.Field<string>("USER_NAME"); } set { this["USER_NAME"] = value; } }
            public string STATION_ID { get { return this.Field<string>("STATION_ID"); } set { this["STATION_ID"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string BATCH_NAME { get { return this.Field<string>("BATCH_NAME"); } set { this["BATCH_NAME"] = value; } }
        }
    }
}
