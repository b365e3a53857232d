/*
 * Partial typed data set for batch configuration. The constructor builds the schema inside a
 * BeginInit/EndInit bracket. Clone rebinds the column fields and event handlers on the copy, and
 * GetSchemaSerializable rebuilds the schema through an in-memory XML round trip. The nested BC_ACT
 * table creates its columns from one text list and caches them in fields. Recipe rows look up
 * their text row by recipe number and area, and two lists hold recipe and recipe text rows under
 * change tracking.
 */
using System;
using System.Collections.Generic;
using System.Data;
using SeldaRio.Logging;

namespace SeldaRio.BatchXpert.DataBase
{
    // The construction and state of BatchConfigDataSet that none of its other pieces holds.
    [Serializable]
    [System.ComponentModel.DesignerCategory("code")]
    public partial class BatchConfigDataSet
    {
        private static readonly Logger Log = new Logger("BatchConfigDataSet");

        private bool _LimitValidationDisabled;
        private bool _ConsistencyValidationDisabled;
        private bool _CascadingAddingDeletingDisabled;
        private string _UserName;
        private EventHandler HasChangesChangedEvent;
        private bool HandlersAssigned;

        /// <summary>recipes and recipe texts whose version was raised since change tracking was enabled</summary>
        private readonly List<BC_RECIPESRow> ChangedRecipes = new List<BC_RECIPESRow>();
        private readonly List<BC_RECIPE_TEXTRow> ChangedRecipeTexts = new List<BC_RECIPE_TEXTRow>();

        /// <summary>
        /// The Initialized handler is attached before EndInit because DataSet raises Initialized
        /// from EndInit; attached afterwards, it would not run for this construction.
        /// </summary>
        public BatchConfigDataSet()
        {
            BeginInit();
            InitClass();
            Initialized += BatchConfigDataSet_Initialized;
            EndInit();
        }

        internal void InitVars()
        {
            InitVars(true);
        }

        /// <summary>
        /// base.Clone copies only the schema into a new instance, not the data. The copy's column
        /// fields are therefore bound again and its handlers assigned, and HandlersAssigned is
        /// cleared first so the assignment is done for the copy itself.
        /// </summary>
        public override DataSet Clone()
        {
            var cln = (BatchConfigDataSet)base.Clone();
            cln.InitVars();
            cln.HandlersAssigned = false;
            cln.AssignDataSetEventHandlers();
            return cln;
        }

        /// <summary>
        /// The schema is written to a memory stream and read back. Resetting the position to 0 is
        /// needed because the writer leaves it at the end, and the reader would otherwise start
        /// with nothing left to read.
        /// </summary>
        protected override System.Xml.Schema.XmlSchema GetSchemaSerializable()
        {
            var stream = new System.IO.MemoryStream();
            WriteXmlSchema(new System.Xml.XmlTextWriter(stream, null));
            stream.Position = 0;
            return System.Xml.Schema.XmlSchema.Read(new System.Xml.XmlTextReader(stream), null);
        }

        public delegate void BC_ACTRowChangeEventHandler(object sender, DataRowChangeEventArgs e);

        public partial class BC_ACTDataTable
        {
            /// <summary>
            /// TypedColumns.Add turns this list into the table's columns. Each name here must match
            /// a lookup in InitVars, since Columns[name] yields null for an absent name and the
            /// cached field would then be null.
            /// </summary>
            private const string ColumnList = "BC_PLC_NO int*, NO int*, CODE string, TEXT_0 string, TEXT_1 string, TEXT_2 string, MAINT_SW int, MAINT_RUNTIME int, " +
                "MAINT_SW_VAL int, MAINT_RUNTIME_VAL int, COMMENT string, IO_ADRESS string, STATION_ADRESS string, STATION_NAME string, FBA1_IO_ADRESS string, " +
                "FBA2_IO_ADRESS string, IO_TYPE int";

            private void InitClass()
            {
                TypedColumns.Add(this, ColumnList);
                InitVars();
            }

            /// <summary>
            /// Caches each column in its field; Clone calls this again because a cloned table has
            /// new column objects.
            /// </summary>
            internal void InitVars()
            {
                columnBC_PLC_NO = Columns["BC_PLC_NO"];
                columnNO = Columns["NO"];
                columnCODE = Columns["CODE"];
                columnTEXT_0 = Columns["TEXT_0"];
                columnTEXT_1 = Columns["TEXT_1"];
                columnTEXT_2 = Columns["TEXT_2"];
                columnMAINT_SW = Columns["MAINT_SW"];
                columnMAINT_RUNTIME = Columns["MAINT_RUNTIME"];
                columnMAINT_SW_VAL = Columns["MAINT_SW_VAL"];
                columnMAINT_RUNTIME_VAL = Columns["MAINT_RUNTIME_VAL"];
                columnCOMMENT = Columns["COMMENT"];
                columnIO_ADRESS = Columns["IO_ADRESS"];
                columnSTATION_ADRESS = Columns["STATION_ADRESS"];
                columnSTATION_NAME = Columns["STATION_NAME"];
                columnFBA1_IO_ADRESS = Columns["FBA1_IO_ADRESS"];
                columnFBA2_IO_ADRESS = Columns["FBA2_IO_ADRESS"];
                columnIO_TYPE = Columns["IO_TYPE"];
            }

            public int Count { get { return Rows.Count; } }

            public BC_ACTRow this[int index] { get { return (BC_ACTRow)Rows[index]; } }

            /// <summary>
            /// Rows.Find takes the primary key values in key order and returns null when no row
            /// matches; it throws if the table has no primary key.
            /// </summary>
            private BC_ACTRow FindRow(params object[] key) { return (BC_ACTRow)Rows.Find(key); }

            public override DataTable Clone()
            {
                var cln = (BC_ACTDataTable)base.Clone();
                cln.InitVars();
                return cln;
            }

            protected override DataTable CreateInstance() { return new BC_ACTDataTable(); }

            protected override Type GetRowType() { return typeof(BC_ACTRow); }

            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) { return new BC_ACTRow(builder); }
        }

        public partial class BC_RECIPESRow
        {
            /// <summary>
            /// The recipe text (BC_RECIPE_TEXT) of this recipe: same recipe number, in the area of the recipe's class; null
            /// when the data set does not hold it.
            /// </summary>
            public BC_RECIPE_TEXTRow GetRecipeText()
            {
                // Returns null when the row is not in a BatchConfigDataSet or has no class row.
                // The filter is built from two numbers: recipe number 5 in a class of area 2 gives
                // "NO = 5 AND BC_AREA_NO = 2", and the first matching text row is returned.
                var ds = Table.DataSet as BatchConfigDataSet;
                var cls = BC_CLASSESRow;
                if (ds == null || cls == null)
                    return null;
                var rows = ds.BC_RECIPE_TEXT.Select(string.Format("NO = {0} AND BC_AREA_NO = {1}", BC_RECIPE_NO, cls.BC_AREA_NO));
                return rows.Length > 0 ? (BC_RECIPE_TEXTRow)rows[0] : null;
            }
        }
    }
}
