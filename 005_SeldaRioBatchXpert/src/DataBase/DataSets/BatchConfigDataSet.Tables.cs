/*
 * Defines the typed in-memory schema of a batch configuration dataset: thirty-three tables, each
 * with its own typed row class, and thirty-three parent-child DataRelations that join them.
 * InitClass names the set, adds every table, then builds each relation by looking up tables and
 * columns by name, so the tables must exist before any relation is made. Row classes read and
 * write columns through Field<T> and the row indexer. They reach related rows by fetching a
 * relation by its name string from their table's ParentRelations or ChildRelations. All relations
 * are created without constraints, so they serve navigation only and bring no uniqueness,
 * foreign-key or cascade rules. Thirteen tables hang off BC_PLCS through a BC_PLC_NO column, while
 * recipes, step phases, setpoints, parameters, phases, classes and areas form a chain of their
 * own.
 */
using System;
using System.Data;

namespace SeldaRio.BatchXpert.DataBase
{
    // The tables, rows and relations of BatchConfigDataSet (its other pieces: BatchConfigDataSet.Designer.cs,
    // .Checks.cs, .RowEvents.cs and BatchConfigDataSet.cs).
    public partial class BatchConfigDataSet
    {
        /// <summary>
        /// Typed references to the tables that InitClass adds. InitClass never assigns these fields
        /// itself; the properties further down simply return whatever they hold, so they read null
        /// until something sets them.
        /// </summary>
        private BC_ACTDataTable tableBC_ACT;
        private BC_AINDataTable tableBC_AIN;
        private BC_AREASDataTable tableBC_AREAS;
        private BC_CLASSESDataTable tableBC_CLASSES;
        private BC_COUNTERDataTable tableBC_COUNTER;
        private BC_DINDataTable tableBC_DIN;
        private BC_ENG_UNITSDataTable tableBC_ENG_UNITS;
        private BC_ENUM_VALSDataTable tableBC_ENUM_VALS;
        private BC_ENUMSDataTable tableBC_ENUMS;
        private BC_LIMITSDataTable tableBC_LIMITS;
        private BC_MSGDataTable tableBC_MSG;
        private BC_PARAM_TYPESDataTable tableBC_PARAM_TYPES;
        private BC_PARAM_VISUDataTable tableBC_PARAM_VISU;
        private BC_PARAMSDataTable tableBC_PARAMS;
        private BC_PHASESDataTable tableBC_PHASES;
        private BC_PIDDataTable tableBC_PID;
        private BC_PLCSDataTable tableBC_PLCS;
        private BC_PROPERTIESDataTable tableBC_PROPERTIES;
        private BC_RECIPE_TEXTDataTable tableBC_RECIPE_TEXT;
        private BC_RECIPESDataTable tableBC_RECIPES;
        private BC_STEP_PHASESDataTable tableBC_STEP_PHASES;
        private BC_STEP_SETPOINTSDataTable tableBC_STEP_SETPOINTS;
        private BC_SWITCHDataTable tableBC_SWITCH;
        private BC_UNITSDataTable tableBC_UNITS;
        private BC_FCDataTable tableBC_FC;
        private BC_MODULXDataTable tableBC_MODULX;
        private BC_VALUESDataTable tableBC_VALUES;
        private PROJECT_INFORMATIONDataTable tablePROJECT_INFORMATION;
        private BC_MMDataTable tableBC_MM;
        private BC_STATIONSDataTable tableBC_STATIONS;
        private BC_VERSIONDataTable tableBC_VERSION;
        private BC_POLYGONDataTable tableBC_POLYGON;
        private BC_UNIT_CMDataTable tableBC_UNIT_CM;
        /// <summary>
        /// Relation fields, one per relation added in InitClass. The row classes in this file do
        /// not use these fields: they fetch each relation by its name string through
        /// Table.ParentRelations or Table.ChildRelations, so those strings, not these field names,
        /// are what must match InitClass.
        /// </summary>
        private DataRelation relationFK_BC_CLASSES_BC_AREAS;
        private DataRelation relationFK_BC_CLASSES_BC_PHASES;
        private DataRelation relationFK_BC_ACT_BC_PLCS;
        private DataRelation relationFK_BC_AIN_BC_PLCS;
        private DataRelation relationFK_BC_COUNTER_BC_PLCS;
        private DataRelation relationFK_BC_DIN_BC_PLCS;
        private DataRelation relationFK_BC_MSG_BC_PLCS;
        private DataRelation relationFK_BC_PID_BC_PLCS;
        private DataRelation relationFK_BC_SWITCH_BC_PLCS;
        private DataRelation relationFK_BC_UNITS_BC_PLCS;
        private DataRelation relationFK_BC_MODULX_BC_PLCS;
        private DataRelation relationFK_BC_FUS_BC_PLCS;
        private DataRelation relationFK_BC_VALUES_BC_PLCS;
        private DataRelation relationFK_BC_ENUM_VALS_BC_ENUMS;
        private DataRelation relationFK_BC_PARAMS_BC_ENG_UNITS;
        private DataRelation relationFK_BC_PARAMS_BC_ENUMS;
        private DataRelation relationFK_BC_PARAMS_BC_PARA_VISU;
        private DataRelation relationFK_BC_PARAMS_BC_PARAM_TYPES;
        private DataRelation relationFK_BC_PARAMS_BC_PHASES;
        private DataRelation relationFK_BC_PROPERTIES_BC_CLASSES;
        private DataRelation relationFK_BC_PROPERTIES_BC_ENG_UNITS;
        private DataRelation relationFK_BC_PROPERTIES_BC_ENUMS;
        private DataRelation relationFK_BC_RECIPE_TEXT_BC_AREAS;
        private DataRelation relationFK_BC_RECIPES_BC_CLASSES;
        private DataRelation relationFK_BC_STEP_PHASES_BC_PHASES;
        private DataRelation relationFK_BC_STEP_PHASES_BC_RECIPES;
        private DataRelation relationFK_BC_STEP_SETPOINTS_BC_PARAMS;
        private DataRelation relationFK_BC_STEP_SETPOINTS_BC_STEP_PHASES;
        private DataRelation relationFK_BC_UNITS_BC_CLASSES;
        private DataRelation relationFK_BC_COUNTER_BC_ENG_UNITS;
        private DataRelation relationFK_BC_VALUES_BC_ENG_UNITS;
        private DataRelation relationBC_PLCS_BC_MM;
        private DataRelation relationBC_PLCS_BC_POLYGON;

        /// <summary>
        /// Builds the schema in a fixed order: dataset name, then all tables, then all relations,
        /// then InitVars. Each relation looks up its tables with base.Tables["..."]; if a table
        /// were added after its relation, that lookup would return null and the .Columns access
        /// would throw, so new tables must go in the first block and their relations in the second.
        /// </summary>
        private void InitClass()
        {
            // Sets the name the dataset carries, for example as the root element name when it is
            // written out as XML.
            DataSetName = "BatchConfigDataSet";
            // Each table is created with its parameterless constructor, which fixes its name and
            // columns. The relation block below finds the tables by those names, so a table's name
            // string and the names used here must agree exactly.
            base.Tables.Add(new BC_ACTDataTable());
            base.Tables.Add(new BC_AINDataTable());
            base.Tables.Add(new BC_AREASDataTable());
            base.Tables.Add(new BC_CLASSESDataTable());
            base.Tables.Add(new BC_COUNTERDataTable());
            base.Tables.Add(new BC_DINDataTable());
            base.Tables.Add(new BC_ENG_UNITSDataTable());
            base.Tables.Add(new BC_ENUM_VALSDataTable());
            base.Tables.Add(new BC_ENUMSDataTable());
            base.Tables.Add(new BC_LIMITSDataTable());
            base.Tables.Add(new BC_MSGDataTable());
            base.Tables.Add(new BC_PARAM_TYPESDataTable());
            base.Tables.Add(new BC_PARAM_VISUDataTable());
            base.Tables.Add(new BC_PARAMSDataTable());
            base.Tables.Add(new BC_PHASESDataTable());
            base.Tables.Add(new BC_PIDDataTable());
            base.Tables.Add(new BC_PLCSDataTable());
            base.Tables.Add(new BC_PROPERTIESDataTable());
            base.Tables.Add(new BC_RECIPE_TEXTDataTable());
            base.Tables.Add(new BC_RECIPESDataTable());
            base.Tables.Add(new BC_STEP_PHASESDataTable());
            base.Tables.Add(new BC_STEP_SETPOINTSDataTable());
            base.Tables.Add(new BC_SWITCHDataTable());
            base.Tables.Add(new BC_UNITSDataTable());
            base.Tables.Add(new BC_FCDataTable());
            base.Tables.Add(new BC_MODULXDataTable());
            base.Tables.Add(new BC_VALUESDataTable());
            base.Tables.Add(new PROJECT_INFORMATIONDataTable());
            base.Tables.Add(new BC_MMDataTable());
            base.Tables.Add(new BC_STATIONSDataTable());
            base.Tables.Add(new BC_VERSIONDataTable());
            base.Tables.Add(new BC_POLYGONDataTable());
            base.Tables.Add(new BC_UNIT_CMDataTable());
            // Every relation passes false as its last argument, so no UniqueConstraint on the
            // parent column and no ForeignKeyConstraint on the child column is created. A child
            // may therefore name a parent that does not exist, deleting a parent leaves its
            // children in place, and changing a parent key does not cascade to the children.
            base.Relations.Add(new DataRelation("FK_BC_CLASSES_BC_AREAS", new[] { base.Tables["BC_AREAS"].Columns["NO"] }, new[] { base.Tables["BC_CLASSES"].Columns["BC_AREA_NO"] }, false));
            // The name puts BC_CLASSES first, but BC_CLASSES.NO is the parent side and
            // BC_PHASES.BC_CLASS_NO is the child side. The row classes look this relation up by
            // exactly this string.
            base.Relations.Add(new DataRelation("FK_BC_CLASSES_BC_PHASES", new[] { base.Tables["BC_CLASSES"].Columns["NO"] }, new[] { base.Tables["BC_PHASES"].Columns["BC_CLASS_NO"] }, false));
            // From here through the BC_VALUES relation, each BC_PLCS-based relation joins
            // BC_PLCS.NO to a child table's BC_PLC_NO. For example, a BC_ACT row with BC_PLC_NO =
            // 2 belongs to the BC_PLCS row whose NO is 2.
            base.Relations.Add(new DataRelation("FK_BC_ACT_BC_PLCS", new[] { base.Tables["BC_PLCS"].Columns["NO"] }, new[] { base.Tables["BC_ACT"].Columns["BC_PLC_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_AIN_BC_PLCS", new[] { base.Tables["BC_PLCS"].Columns["NO"] }, new[] { base.Tables["BC_AIN"].Columns["BC_PLC_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_COUNTER_BC_PLCS", new[] { base.Tables["BC_PLCS"].Columns["NO"] }, new[] { base.Tables["BC_COUNTER"].Columns["BC_PLC_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_DIN_BC_PLCS", new[] { base.Tables["BC_PLCS"].Columns["NO"] }, new[] { base.Tables["BC_DIN"].Columns["BC_PLC_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_MSG_BC_PLCS", new[] { base.Tables["BC_PLCS"].Columns["NO"] }, new[] { base.Tables["BC_MSG"].Columns["BC_PLC_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_PID_BC_PLCS", new[] { base.Tables["BC_PLCS"].Columns["NO"] }, new[] { base.Tables["BC_PID"].Columns["BC_PLC_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_SWITCH_BC_PLCS", new[] { base.Tables["BC_PLCS"].Columns["NO"] }, new[] { base.Tables["BC_SWITCH"].Columns["BC_PLC_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_UNITS_BC_PLCS", new[] { base.Tables["BC_PLCS"].Columns["NO"] }, new[] { base.Tables["BC_UNITS"].Columns["BC_PLC_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_MODULX_BC_PLCS", new[] { base.Tables["BC_PLCS"].Columns["NO"] }, new[] { base.Tables["BC_MODULX"].Columns["BC_PLC_NO"] }, false));
            // This relation links BC_PLCS to the BC_FC table even though its name says FUS.
            // BC_FCRow.BC_PLCSRow and BC_PLCSRow.GetBC_FCRows both use this exact name.
            base.Relations.Add(new DataRelation("FK_BC_FUS_BC_PLCS", new[] { base.Tables["BC_PLCS"].Columns["NO"] }, new[] { base.Tables["BC_FC"].Columns["BC_PLC_NO"] }, false));
            // The relation name contains a space after BC. The field is called
            // relationFK_BC_VALUES_BC_PLCS, but the lookups in BC_PLCSRow.GetBC_VALUESRows and
            // BC_VALUESRow.BC_PLCSRow use this spaced string, so a rename must change all three
            // strings together.
            base.Relations.Add(new DataRelation("FK_BC VALUES_BC_PLCS", new[] { base.Tables["BC_PLCS"].Columns["NO"] }, new[] { base.Tables["BC_VALUES"].Columns["BC_PLC_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_ENUM_VALS_BC_ENUMS", new[] { base.Tables["BC_ENUMS"].Columns["NO"] }, new[] { base.Tables["BC_ENUM_VALS"].Columns["BC_ENUM_NO"] }, false));
            // This relation and three others join on the string column BC_ENG_UNITS.TEXT_0 rather
            // than a number. Matches follow the tables' CaseSensitive and Locale settings, not a
            // plain ordinal comparison.
            base.Relations.Add(new DataRelation("FK_BC_PARAMS_BC_ENG_UNITS", new[] { base.Tables["BC_ENG_UNITS"].Columns["TEXT_0"] }, new[] { base.Tables["BC_PARAMS"].Columns["BC_ENG_UNIT_TEXT"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_PARAMS_BC_ENUMS", new[] { base.Tables["BC_ENUMS"].Columns["NO"] }, new[] { base.Tables["BC_PARAMS"].Columns["BC_ENUM_NO"] }, false));
            // The parent is BC_PARAM_VISU.NO and the child column is BC_PARAMS.BC_PARAM_VISU. The
            // name is spelled PARA_VISU, and BC_PARAMSRow and BC_PARAM_VISURow both use that
            // spelling.
            base.Relations.Add(new DataRelation("FK_BC_PARAMS_BC_PARA_VISU", new[] { base.Tables["BC_PARAM_VISU"].Columns["NO"] }, new[] { base.Tables["BC_PARAMS"].Columns["BC_PARAM_VISU"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_PARAMS_BC_PARAM_TYPES", new[] { base.Tables["BC_PARAM_TYPES"].Columns["NO"] }, new[] { base.Tables["BC_PARAMS"].Columns["BC_PARAM_TYPE"] }, false));
            // Phases are joined by their ID, not their NO. Both BC_PARAMS.BC_PHASE_ID here and
            // BC_STEP_PHASES.BC_PHASE_ID further down hold a BC_PHASES.ID value.
            base.Relations.Add(new DataRelation("FK_BC_PARAMS_BC_PHASES", new[] { base.Tables["BC_PHASES"].Columns["ID"] }, new[] { base.Tables["BC_PARAMS"].Columns["BC_PHASE_ID"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_PROPERTIES_BC_CLASSES", new[] { base.Tables["BC_CLASSES"].Columns["NO"] }, new[] { base.Tables["BC_PROPERTIES"].Columns["BC_CLASS_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_PROPERTIES_BC_ENG_UNITS", new[] { base.Tables["BC_ENG_UNITS"].Columns["TEXT_0"] }, new[] { base.Tables["BC_PROPERTIES"].Columns["BC_ENG_UNIT_TEXT"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_PROPERTIES_BC_ENUMS", new[] { base.Tables["BC_ENUMS"].Columns["NO"] }, new[] { base.Tables["BC_PROPERTIES"].Columns["BC_ENUM_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_RECIPE_TEXT_BC_AREAS", new[] { base.Tables["BC_AREAS"].Columns["NO"] }, new[] { base.Tables["BC_RECIPE_TEXT"].Columns["BC_AREA_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_RECIPES_BC_CLASSES", new[] { base.Tables["BC_CLASSES"].Columns["NO"] }, new[] { base.Tables["BC_RECIPES"].Columns["BC_CLASS_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_STEP_PHASES_BC_PHASES", new[] { base.Tables["BC_PHASES"].Columns["ID"] }, new[] { base.Tables["BC_STEP_PHASES"].Columns["BC_PHASE_ID"] }, false));
            // Step phases point at a recipe's ID column, not at its BC_RECIPE_NO.
            base.Relations.Add(new DataRelation("FK_BC_STEP_PHASES_BC_RECIPES", new[] { base.Tables["BC_RECIPES"].Columns["ID"] }, new[] { base.Tables["BC_STEP_PHASES"].Columns["BC_RECIPE_ID"] }, false));
            // A setpoint has two parents: the parameter it sets (BC_PARAMS.ID) and, on the next
            // line, the step phase it belongs to (BC_STEP_PHASES.ID).
            base.Relations.Add(new DataRelation("FK_BC_STEP_SETPOINTS_BC_PARAMS", new[] { base.Tables["BC_PARAMS"].Columns["ID"] }, new[] { base.Tables["BC_STEP_SETPOINTS"].Columns["BC_PARAM_ID"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_STEP_SETPOINTS_BC_STEP_PHASES", new[] { base.Tables["BC_STEP_PHASES"].Columns["ID"] }, new[] { base.Tables["BC_STEP_SETPOINTS"].Columns["BC_STEP_PHASE_ID"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_UNITS_BC_CLASSES", new[] { base.Tables["BC_CLASSES"].Columns["NO"] }, new[] { base.Tables["BC_UNITS"].Columns["BC_CLASS_NO"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_COUNTER_BC_ENG_UNITS", new[] { base.Tables["BC_ENG_UNITS"].Columns["TEXT_0"] }, new[] { base.Tables["BC_COUNTER"].Columns["BC_ENG_UNIT_TEXT"] }, false));
            base.Relations.Add(new DataRelation("FK_BC_VALUES_BC_ENG_UNITS", new[] { base.Tables["BC_ENG_UNITS"].Columns["TEXT_0"] }, new[] { base.Tables["BC_VALUES"].Columns["BC_ENG_UNIT_TEXT"] }, false));
            // These last two relation names have no FK_ prefix. BC_MMRow and BC_POLYGONRow look
            // them up by exactly these strings.
            base.Relations.Add(new DataRelation("BC_PLCS_BC_MM", new[] { base.Tables["BC_PLCS"].Columns["NO"] }, new[] { base.Tables["BC_MM"].Columns["BC_PLC_NO"] }, false));
            base.Relations.Add(new DataRelation("BC_PLCS_BC_POLYGON", new[] { base.Tables["BC_PLCS"].Columns["NO"] }, new[] { base.Tables["BC_POLYGON"].Columns["BC_PLC_NO"] }, false));
            // Called last, once every table and relation is already in the collections, so
            // anything it looks up by name is already there.
            InitVars(true);
        }

        /// <summary>
        /// Each accessor returns the stored field without looking in Tables, so it reflects only
        /// what that field was set to.
        /// </summary>
        public BC_ACTDataTable BC_ACT { get { return tableBC_ACT; } }
        public BC_AINDataTable BC_AIN { get { return tableBC_AIN; } }
        public BC_AREASDataTable BC_AREAS { get { return tableBC_AREAS; } }
        public BC_CLASSESDataTable BC_CLASSES { get { return tableBC_CLASSES; } }
        public BC_COUNTERDataTable BC_COUNTER { get { return tableBC_COUNTER; } }
        public BC_DINDataTable BC_DIN { get { return tableBC_DIN; } }
        public BC_ENG_UNITSDataTable BC_ENG_UNITS { get { return tableBC_ENG_UNITS; } }
        public BC_ENUM_VALSDataTable BC_ENUM_VALS { get { return tableBC_ENUM_VALS; } }
        public BC_ENUMSDataTable BC_ENUMS { get { return tableBC_ENUMS; } }
        public BC_LIMITSDataTable BC_LIMITS { get { return tableBC_LIMITS; } }
        public BC_MSGDataTable BC_MSG { get { return tableBC_MSG; } }
        public BC_PARAM_TYPESDataTable BC_PARAM_TYPES { get { return tableBC_PARAM_TYPES; } }
        public BC_PARAM_VISUDataTable BC_PARAM_VISU { get { return tableBC_PARAM_VISU; } }
        public BC_PARAMSDataTable BC_PARAMS { get { return tableBC_PARAMS; } }
        public BC_PHASESDataTable BC_PHASES { get { return tableBC_PHASES; } }
        public BC_PIDDataTable BC_PID { get { return tableBC_PID; } }
        public BC_PLCSDataTable BC_PLCS { get { return tableBC_PLCS; } }
        public BC_PROPERTIESDataTable BC_PROPERTIES { get { return tableBC_PROPERTIES; } }
        public BC_RECIPE_TEXTDataTable BC_RECIPE_TEXT { get { return tableBC_RECIPE_TEXT; } }
        public BC_RECIPESDataTable BC_RECIPES { get { return tableBC_RECIPES; } }
        public BC_STEP_PHASESDataTable BC_STEP_PHASES { get { return tableBC_STEP_PHASES; } }
        public BC_STEP_SETPOINTSDataTable BC_STEP_SETPOINTS { get { return tableBC_STEP_SETPOINTS; } }
        public BC_SWITCHDataTable BC_SWITCH { get { return tableBC_SWITCH; } }
        public BC_UNITSDataTable BC_UNITS { get { return tableBC_UNITS; } }
        public BC_FCDataTable BC_FC { get { return tableBC_FC; } }
        public BC_MODULXDataTable BC_MODULX { get { return tableBC_MODULX; } }
        public BC_VALUESDataTable BC_VALUES { get { return tableBC_VALUES; } }
        public PROJECT_INFORMATIONDataTable PROJECT_INFORMATION { get { return tablePROJECT_INFORMATION; } }
        public BC_MMDataTable BC_MM { get { return tableBC_MM; } }
        public BC_STATIONSDataTable BC_STATIONS { get { return tableBC_STATIONS; } }
        public BC_VERSIONDataTable BC_VERSION { get { return tableBC_VERSION; } }
        public BC_POLYGONDataTable BC_POLYGON { get { return tableBC_POLYGON; } }
        public BC_UNIT_CMDataTable BC_UNIT_CM { get { return tableBC_UNIT_CM; } }

        public partial class BC_ACTDataTable
        {
            /// <summary>
            /// Creates a detached row that carries the table's column defaults; the row joins the
            /// table only when it is passed to AddBC_ACTRow. The cast throws InvalidCastException
            /// if NewRow ever builds anything other than a BC_ACTRow.
            /// </summary>
            public BC_ACTRow NewBC_ACTRow() { return (BC_ACTRow)NewRow(); }
            /// <summary>
            /// Rows.Add throws if the row is already in this or another table, and it throws on a
            /// duplicate key when the table has a primary key.
            /// </summary>
            public void AddBC_ACTRow(BC_ACTRow row) { Rows.Add(row); }
            /// <summary>
            /// Rows.Remove detaches the row at once, the same as Delete followed by AcceptChanges.
            /// GetChanges therefore shows no pending deletion for it, and a data adapter update
            /// will not delete it from a database.
            /// </summary>
            public void RemoveBC_ACTRow(BC_ACTRow row) { Rows.Remove(row); }
            /// <summary>
            /// Looks a row up by the pair (BC_PLC_NO, NO), in that order. For example, (2, 15)
            /// finds entry 15 under BC_PLCS row 2, while swapping the arguments searches for (15,
            /// 2).
            /// </summary>
            public BC_ACTRow FindByBC_PLC_NONO(int BC_PLC_NO, int NO) { return FindRow(BC_PLC_NO, NO); }
        }

        public partial class BC_ACTRow : DataRow
        {
            /// <summary>
            /// Only a DataTable can supply a DataRowBuilder, so rows of this class come from
            /// NewBC_ACTRow rather than from new.
            /// </summary>
            internal BC_ACTRow(DataRowBuilder rb) : base(rb) { }
            /// <summary>
            /// Field&lt;int&gt; throws InvalidCastException when the column holds DBNull, so
            /// reading this on a row whose BC_PLC_NO was never set fails. Changing the value moves
            /// the row to a different BC_PLCS parent for navigation.
            /// </summary>
            public int BC_PLC_NO { get { return this.Field<int>("BC_PLC_NO"); } set { this["BC_PLC_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string CODE { get { return this.Field<string>("CODE"); } set { this["CODE"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            /// <summary>
            /// These four int columns throw when read while they hold DBNull. The string columns do
            /// not: their getters return null instead.
            /// </summary>
            public int MAINT_SW { get { return this.Field<int>("MAINT_SW"); } set { this["MAINT_SW"] = value; } }
            public int MAINT_RUNTIME { get { return this.Field<int>("MAINT_RUNTIME"); } set { this["MAINT_RUNTIME"] = value; } }
            public int MAINT_SW_VAL { get { return this.Field<int>("MAINT_SW_VAL"); } set { this["MAINT_SW_VAL"] = value; } }
            public int MAINT_RUNTIME_VAL { get { return this.Field<int>("MAINT_RUNTIME_VAL"); } set { this["MAINT_RUNTIME_VAL"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            public string IO_ADRESS { get { return this.Field<string>("IO_ADRESS"); } set { this["IO_ADRESS"] = value; } }
            public string STATION_ADRESS { get { return this.Field<string>("STATION_ADRESS"); } set { this["STATION_ADRESS"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string FBA1_IO_ADRESS { get { return this.Field<string>("FBA1_IO_ADRESS"); } set { this["FBA1_IO_ADRESS"] = value; } }
            public string FBA2_IO_ADRESS { get { return this.Field<string>("FBA2_IO_ADRESS"); } set { this["FBA2_IO_ADRESS"] = value; } }
            /// <summary>
            /// This int column is specific to this table; the other BC_PLCS child tables in this
            /// file have no IO_TYPE.
            /// </summary>
            public int IO_TYPE { get { return this.Field<int>("IO_TYPE"); } set { this["IO_TYPE"] = value; } }
            /// <summary>
            /// The getter finds the BC_PLCS row whose NO equals this row's BC_PLC_NO and returns
            /// null when none matches, which can happen because the relation has no constraint. The
            /// setter copies the parent's NO into BC_PLC_NO; passing null sets BC_PLC_NO to DBNull,
            /// after which the BC_PLC_NO getter throws.
            /// </summary>
            public BC_PLCSRow BC_PLCSRow { get { return (BC_PLCSRow)GetParentRow(Table.ParentRelations["FK_BC_ACT_BC_PLCS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_ACT_BC_PLCS"]); } }
        }

        [Serializable]
        public partial class BC_AINDataTable : TypedDataTable<BC_AINRow>
        {
            /// <summary>
            /// The schema string lists the columns in order as name and type. The starred BC_PLC_NO
            /// and NO are exactly the arguments of FindByBC_PLC_NONO, in the same order, and
            /// AddBC_AINRow passes its values in this same column order, so reordering columns here
            /// needs matching edits in both methods.
            /// </summary>
            public BC_AINDataTable() : base("BC_AIN", "BC_PLC_NO int*, NO int*, CODE string, TEXT_0 string, TEXT_1 string, TEXT_2 string, COMMENT string, IO_ADRESS string, STATION_ADRESS string, STATION_NAME string, FORMAT string, BC_ENG_UNIT_TEXT string") { }
            /// <summary>
            /// Deserialization calls this constructor to rebuild the table from SerializationInfo.
            /// It must keep this exact signature for the [Serializable] table to be restored.
            /// </summary>
            protected BC_AINDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            /// <summary>
            /// Same pattern as the other tables: the row is detached until it is added, and the
            /// cast relies on NewRow producing the typed row class.
            /// </summary>
            public BC_AINRow NewBC_AINRow() { return (BC_AINRow)NewRow(); }
            public void AddBC_AINRow(BC_AINRow row) { Rows.Add(row); }
            public void RemoveBC_AINRow(BC_AINRow row) { Rows.Remove(row); }
            /// <summary>
            /// Values are passed by position and the added row is returned. Swapping two same-typed
            /// arguments, such as CODE and TEXT_0, stores each in the other's column with no error.
            /// </summary>
            public BC_AINRow AddBC_AINRow(int BC_PLC_NO, int NO, string CODE, string TEXT_0, string TEXT_1, string TEXT_2, string COMMENT, string IO_ADRESS, string STATION_ADRESS, string STATION_NAME, string FORMAT, string BC_ENG_UNIT_TEXT) { return AddRowValues(BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FORMAT, BC_ENG_UNIT_TEXT); }
            /// <summary>
            /// Composite two-int lookup matching the starred schema columns, for example
            /// FindByBC_PLC_NONO(1, 7).
            /// </summary>
            public BC_AINRow FindByBC_PLC_NONO(int BC_PLC_NO, int NO) { return FindRow(BC_PLC_NO, NO); }
        }

        public partial class BC_AINRow : DataRow
        {
            internal BC_AINRow(DataRowBuilder rb) : base(rb) { }
            public int BC_PLC_NO { get { return this.Field<int>("BC_PLC_NO"); } set { this["BC_PLC_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string CODE { get { return this.Field<string>("CODE"); } set { this["CODE"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            public string IO_ADRESS { get { return this.Field<string>("IO_ADRESS"); } set { this["IO_ADRESS"] = value; } }
            public string STATION_ADRESS { get { return this.Field<string>("STATION_ADRESS"); } set { this["STATION_ADRESS"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string FORMAT { get { return this.Field<string>("FORMAT"); } set { this["FORMAT"] = value; } }
            /// <summary>
            /// This is a plain string column. No relation ties BC_AIN to BC_ENG_UNITS, so there is
            /// no BC_ENG_UNITSRow property and nothing checks that the text names an existing unit.
            /// </summary>
            public string BC_ENG_UNIT_TEXT { get { return this.Field<string>("BC_ENG_UNIT_TEXT"); } set { this["BC_ENG_UNIT_TEXT"] = value; } }
            /// <summary>
            /// The getter resolves the parent through FK_BC_AIN_BC_PLCS and returns null when no
            /// BC_PLCS row has NO equal to BC_PLC_NO. Setting null clears BC_PLC_NO to DBNull.
            /// </summary>
            public BC_PLCSRow BC_PLCSRow { get { return (BC_PLCSRow)GetParentRow(Table.ParentRelations["FK_BC_AIN_BC_PLCS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_AIN_BC_PLCS"]); } }
        }

        [Serializable]
        public partial class BC_AREASDataTable : TypedDataTable<BC_AREASRow>
        {
            /// <summary>
            /// A single-key table keyed by NO. Its NO is the parent value for BC_CLASSES.BC_AREA_NO
            /// and BC_RECIPE_TEXT.BC_AREA_NO.
            /// </summary>
            public BC_AREASDataTable() : base("BC_AREAS", "NO int*, TEXT_0 string, TEXT_1 string, TEXT_2 string") { }
            protected BC_AREASDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_AREASRow NewBC_AREASRow() { return (BC_AREASRow)NewRow(); }
            public void AddBC_AREASRow(BC_AREASRow row) { Rows.Add(row); }
            public void RemoveBC_AREASRow(BC_AREASRow row) { Rows.Remove(row); }
            public BC_AREASRow AddBC_AREASRow(int NO, string TEXT_0, string TEXT_1, string TEXT_2) { return AddRowValues(NO, TEXT_0, TEXT_1, TEXT_2); }
            /// <summary>
            /// Looks up by the single starred column NO.
            /// </summary>
            public BC_AREASRow FindByNO(int NO) { return FindRow(NO); }
        }

        public partial class BC_AREASRow : DataRow
        {
            internal BC_AREASRow(DataRowBuilder rb) : base(rb) { }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            /// <summary>
            /// Returns every BC_CLASSES row whose BC_AREA_NO equals this NO, or an empty array when
            /// there are none. The cast to BC_CLASSESRow[] only succeeds when the returned array
            /// has that element type.
            /// </summary>
            public BC_CLASSESRow[] GetBC_CLASSESRows() { return (BC_CLASSESRow[])GetChildRows(Table.ChildRelations["FK_BC_CLASSES_BC_AREAS"]); }
            /// <summary>
            /// Same lookup pattern as above, applied to BC_RECIPE_TEXT rows that carry this area's
            /// NO.
            /// </summary>
            public BC_RECIPE_TEXTRow[] GetBC_RECIPE_TEXTRows() { return (BC_RECIPE_TEXTRow[])GetChildRows(Table.ChildRelations["FK_BC_RECIPE_TEXT_BC_AREAS"]); }
        }

        [Serializable]
        public partial class BC_CLASSESDataTable : TypedDataTable<BC_CLASSESRow>
        {
            /// <summary>
            /// Keyed by NO. BC_AREA_NO points up to BC_AREAS, while NO is the parent value for the
            /// BC_CLASS_NO columns of BC_PHASES, BC_PROPERTIES, BC_RECIPES and BC_UNITS.
            /// </summary>
            public BC_CLASSESDataTable() : base("BC_CLASSES", "NO int*, BC_AREA_NO int, TEXT_0 string, TEXT_1 string, TEXT_2 string") { }
            protected BC_CLASSESDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_CLASSESRow NewBC_CLASSESRow() { return (BC_CLASSESRow)NewRow(); }
            public void AddBC_CLASSESRow(BC_CLASSESRow row) { Rows.Add(row); }
            public void RemoveBC_CLASSESRow(BC_CLASSESRow row) { Rows.Remove(row); }
            /// <summary>
            /// Values are passed in the order NO, BC_AREA_NO, then the three texts. Passing them
            /// the other way round files the class under the wrong area without any error.
            /// </summary>
            public BC_CLASSESRow AddBC_CLASSESRow(int NO, int BC_AREA_NO, string TEXT_0, string TEXT_1, string TEXT_2) { return AddRowValues(NO, BC_AREA_NO, TEXT_0, TEXT_1, TEXT_2); }
            public BC_CLASSESRow FindByNO(int NO) { return FindRow(NO); }
        }

        public partial class BC_CLASSESRow : DataRow
        {
            internal BC_CLASSESRow(DataRowBuilder rb) : base(rb) { }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            /// <summary>
            /// Reading this throws if the column holds DBNull, for example after BC_AREASRow was
            /// set to null.
            /// </summary>
            public int BC_AREA_NO { get { return this.Field<int>("BC_AREA_NO"); } set { this["BC_AREA_NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            /// <summary>
            /// Returns the area whose NO equals BC_AREA_NO, or null if there is none. Assigning a
            /// row writes that row's NO into BC_AREA_NO.
            /// </summary>
            public BC_AREASRow BC_AREASRow { get { return (BC_AREASRow)GetParentRow(Table.ParentRelations["FK_BC_CLASSES_BC_AREAS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_CLASSES_BC_AREAS"]); } }
            /// <summary>
            /// The relation name begins with BC_CLASSES even though this table is the parent side.
            /// The string must match InitClass exactly, or the collection lookup finds nothing.
            /// </summary>
            public BC_PHASESRow[] GetBC_PHASESRows() { return (BC_PHASESRow[])GetChildRows(Table.ChildRelations["FK_BC_CLASSES_BC_PHASES"]); }
            /// <summary>
            /// Properties, recipes and units of this class are gathered the same way, each through
            /// its own named relation on BC_CLASS_NO. Renaming NO breaks all four children at once.
            /// </summary>
            public BC_PROPERTIESRow[] GetBC_PROPERTIESRows() { return (BC_PROPERTIESRow[])GetChildRows(Table.ChildRelations["FK_BC_PROPERTIES_BC_CLASSES"]); }
            public BC_RECIPESRow[] GetBC_RECIPESRows() { return (BC_RECIPESRow[])GetChildRows(Table.ChildRelations["FK_BC_RECIPES_BC_CLASSES"]); }
            public BC_UNITSRow[] GetBC_UNITSRows() { return (BC_UNITSRow[])GetChildRows(Table.ChildRelations["FK_BC_UNITS_BC_CLASSES"]); }
        }

        [Serializable]
        public partial class BC_COUNTERDataTable : TypedDataTable<BC_COUNTERRow>
        {
            /// <summary>
            /// Has the same twelve columns and two-part key as BC_AIN. Unlike BC_AIN, BC_COUNTER
            /// also has a relation that joins BC_ENG_UNIT_TEXT to BC_ENG_UNITS.TEXT_0.
            /// </summary>
            public BC_COUNTERDataTable() : base("BC_COUNTER", "BC_PLC_NO int*, NO int*, CODE string, TEXT_0 string, TEXT_1 string, TEXT_2 string, COMMENT string, IO_ADRESS string, STATION_ADRESS string, STATION_NAME string, FORMAT string, BC_ENG_UNIT_TEXT string") { }
            protected BC_COUNTERDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_COUNTERRow NewBC_COUNTERRow() { return (BC_COUNTERRow)NewRow(); }
            public void AddBC_COUNTERRow(BC_COUNTERRow row) { Rows.Add(row); }
            public void RemoveBC_COUNTERRow(BC_COUNTERRow row) { Rows.Remove(row); }
            /// <summary>
            /// Positional, like every value-list add in this file: the twelve arguments follow the
            /// schema order exactly.
            /// </summary>
            public BC_COUNTERRow AddBC_COUNTERRow(int BC_PLC_NO, int NO, string CODE, string TEXT_0, string TEXT_1, string TEXT_2, string COMMENT, string IO_ADRESS, string STATION_ADRESS, string STATION_NAME, string FORMAT, string BC_ENG_UNIT_TEXT) { return AddRowValues(BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FORMAT, BC_ENG_UNIT_TEXT); }
            /// <summary>
            /// Finds a counter by (BC_PLC_NO, NO). Counters under different BC_PLCS rows may reuse
            /// the same NO.
            /// </summary>
            public BC_COUNTERRow FindByBC_PLC_NONO(int BC_PLC_NO, int NO) { return FindRow(BC_PLC_NO, NO); }
        }

        public partial class BC_COUNTERRow : DataRow
        {
            internal BC_COUNTERRow(DataRowBuilder rb) : base(rb) { }
            public int BC_PLC_NO { get { return this.Field<int>("BC_PLC_NO"); } set { this["BC_PLC_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string CODE { get { return this.Field<string>("CODE"); } set { this["CODE"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            public string IO_ADRESS { get { return this.Field<string>("IO_ADRESS"); } set { this["IO_ADRESS"] = value; } }
            public string STATION_ADRESS { get { return this.Field<string>("STATION_ADRESS"); } set { this["STATION_ADRESS"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string FORMAT { get { return this.Field<string>("FORMAT"); } set { this["FORMAT"] = value; } }
            /// <summary>
            /// Besides holding text, this column is the child key of FK_BC_COUNTER_BC_ENG_UNITS, so
            /// editing it re-points BC_ENG_UNITSRow below.
            /// </summary>
            public string BC_ENG_UNIT_TEXT { get { return this.Field<string>("BC_ENG_UNIT_TEXT"); } set { this["BC_ENG_UNIT_TEXT"] = value; } }
            /// <summary>
            /// The getter returns the owning BC_PLCS row, or null when BC_PLC_NO matches no NO.
            /// </summary>
            public BC_PLCSRow BC_PLCSRow { get { return (BC_PLCSRow)GetParentRow(Table.ParentRelations["FK_BC_COUNTER_BC_PLCS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_COUNTER_BC_PLCS"]); } }
            /// <summary>
            /// Matches BC_ENG_UNIT_TEXT against BC_ENG_UNITS.TEXT_0, a string key, under the
            /// tables' case and locale settings. A null or unmatched text gives null, and assigning
            /// null sets the text to DBNull.
            /// </summary>
            public BC_ENG_UNITSRow BC_ENG_UNITSRow { get { return (BC_ENG_UNITSRow)GetParentRow(Table.ParentRelations["FK_BC_COUNTER_BC_ENG_UNITS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_COUNTER_BC_ENG_UNITS"]); } }
        }

        [Serializable]
        public partial class BC_DINDataTable : TypedDataTable<BC_DINRow>
        {
            /// <summary>
            /// Same column layout and (BC_PLC_NO, NO) key as BC_AIN. Its BC_ENG_UNIT_TEXT is
            /// likewise not joined to BC_ENG_UNITS.
            /// </summary>
            public BC_DINDataTable() : base("BC_DIN", "BC_PLC_NO int*, NO int*, CODE string, TEXT_0 string, TEXT_1 string, TEXT_2 string, COMMENT string, IO_ADRESS string, STATION_ADRESS string, STATION_NAME string, FORMAT string, BC_ENG_UNIT_TEXT string") { }
            protected BC_DINDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_DINRow NewBC_DINRow() { return (BC_DINRow)NewRow(); }
            public void AddBC_DINRow(BC_DINRow row) { Rows.Add(row); }
            public void RemoveBC_DINRow(BC_DINRow row) { Rows.Remove(row); }
            public BC_DINRow AddBC_DINRow(int BC_PLC_NO, int NO, string CODE, string TEXT_0, string TEXT_1, string TEXT_2, string COMMENT, string IO_ADRESS, string STATION_ADRESS, string STATION_NAME, string FORMAT, string BC_ENG_UNIT_TEXT) { return AddRowValues(BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FORMAT, BC_ENG_UNIT_TEXT); }
            /// <summary>
            /// Composite lookup; argument order must be BC_PLC_NO first, then NO.
            /// </summary>
            public BC_DINRow FindByBC_PLC_NONO(int BC_PLC_NO, int NO) { return FindRow(BC_PLC_NO, NO); }
        }

        public partial class BC_DINRow : DataRow
        {
            internal BC_DINRow(DataRowBuilder rb) : base(rb) { }
            public int BC_PLC_NO { get { return this.Field<int>("BC_PLC_NO"); } set { this["BC_PLC_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string CODE { get { return this.Field<string>("CODE"); } set { this["CODE"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            public string IO_ADRESS { get { return this.Field<string>("IO_ADRESS"); } set { this["IO_ADRESS"] = value; } }
            public string STATION_ADRESS { get { return this.Field<string>("STATION_ADRESS"); } set { this["STATION_ADRESS"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string FORMAT { get { return this.Field<string>("FORMAT"); } set { this["FORMAT"] = value; } }
            public string BC_ENG_UNIT_TEXT { get { return this.Field<string>("BC_ENG_UNIT_TEXT"); } set { this["BC_ENG_UNIT_TEXT"] = value; } }
            /// <summary>
            /// Navigates FK_BC_DIN_BC_PLCS. Because that relation has no constraint, a DIN row may
            /// exist whose BC_PLCSRow is null.
            /// </summary>
            public BC_PLCSRow BC_PLCSRow { get { return (BC_PLCSRow)GetParentRow(Table.ParentRelations["FK_BC_DIN_BC_PLCS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_DIN_BC_PLCS"]); } }
        }

        [Serializable]
        public partial class BC_ENG_UNITSDataTable : TypedDataTable<BC_ENG_UNITSRow>
        {
            /// <summary>
            /// Keyed by the string TEXT_0 instead of a number. Four relations use TEXT_0 as their
            /// parent column, so changing a unit's TEXT_0 orphans every parameter, property,
            /// counter and value row that still holds the old text, since nothing cascades the
            /// change.
            /// </summary>
            public BC_ENG_UNITSDataTable() : base("BC_ENG_UNITS", "TEXT_0 string*, TEXT_1 string, TEXT_2 string") { }
            protected BC_ENG_UNITSDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_ENG_UNITSRow NewBC_ENG_UNITSRow() { return (BC_ENG_UNITSRow)NewRow(); }
            public void AddBC_ENG_UNITSRow(BC_ENG_UNITSRow row) { Rows.Add(row); }
            public void RemoveBC_ENG_UNITSRow(BC_ENG_UNITSRow row) { Rows.Remove(row); }
            /// <summary>
            /// TEXT_0 comes first because it is the key. For example, adding ("kg", ...) creates a
            /// unit that parameters whose BC_ENG_UNIT_TEXT is "kg" will resolve to.
            /// </summary>
            public BC_ENG_UNITSRow AddBC_ENG_UNITSRow(string TEXT_0, string TEXT_1, string TEXT_2) { return AddRowValues(TEXT_0, TEXT_1, TEXT_2); }
            /// <summary>
            /// String key lookup. Whether "KG" finds "kg" depends on the table's CaseSensitive
            /// setting.
            /// </summary>
            public BC_ENG_UNITSRow FindByTEXT_0(string TEXT_0) { return FindRow(TEXT_0); }
        }

        public partial class BC_ENG_UNITSRow : DataRow
        {
            internal BC_ENG_UNITSRow(DataRowBuilder rb) : base(rb) { }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            /// <summary>
            /// Returns the BC_PARAMS rows whose BC_ENG_UNIT_TEXT equals this TEXT_0, or an empty
            /// array. The next three methods do the same for properties, counters and values.
            /// </summary>
            public BC_PARAMSRow[] GetBC_PARAMSRows() { return (BC_PARAMSRow[])GetChildRows(Table.ChildRelations["FK_BC_PARAMS_BC_ENG_UNITS"]); }
            public BC_PROPERTIESRow[] GetBC_PROPERTIESRows() { return (BC_PROPERTIESRow[])GetChildRows(Table.ChildRelations["FK_BC_PROPERTIES_BC_ENG_UNITS"]); }
            public BC_COUNTERRow[] GetBC_COUNTERRows() { return (BC_COUNTERRow[])GetChildRows(Table.ChildRelations["FK_BC_COUNTER_BC_ENG_UNITS"]); }
            public BC_VALUESRow[] GetBC_VALUESRows() { return (BC_VALUESRow[])GetChildRows(Table.ChildRelations["FK_BC_VALUES_BC_ENG_UNITS"]); }
        }

        [Serializable]
        public partial class BC_ENUM_VALSDataTable : TypedDataTable<BC_ENUM_VALSRow>
        {
            /// <summary>
            /// Composite key (BC_ENUM_NO, NO) numbers each value within its enum, and BC_ENUM_NO
            /// also points at BC_ENUMS.NO. VAL is the double stored for each entry.
            /// </summary>
            public BC_ENUM_VALSDataTable() : base("BC_ENUM_VALS", "BC_ENUM_NO int*, NO int*, TEXT_0 string, TEXT_1 string, TEXT_2 string, VAL double") { }
            protected BC_ENUM_VALSDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_ENUM_VALSRow NewBC_ENUM_VALSRow() { return (BC_ENUM_VALSRow)NewRow(); }
            public void AddBC_ENUM_VALSRow(BC_ENUM_VALSRow row) { Rows.Add(row); }
            public void RemoveBC_ENUM_VALSRow(BC_ENUM_VALSRow row) { Rows.Remove(row); }
            /// <summary>
            /// Arguments follow the schema order; VAL is last and is a double.
            /// </summary>
            public BC_ENUM_VALSRow AddBC_ENUM_VALSRow(int BC_ENUM_NO, int NO, string TEXT_0, string TEXT_1, string TEXT_2, double VAL) { return AddRowValues(BC_ENUM_NO, NO, TEXT_0, TEXT_1, TEXT_2, VAL); }
            /// <summary>
            /// For example, (4, 0) finds value 0 of enum 4. Entry 0 of enum 5 is a different row.
            /// </summary>
            public BC_ENUM_VALSRow FindByBC_ENUM_NONO(int BC_ENUM_NO, int NO) { return FindRow(BC_ENUM_NO, NO); }
        }

        public partial class BC_ENUM_VALSRow : DataRow
        {
            internal BC_ENUM_VALSRow(DataRowBuilder rb) : base(rb) { }
            public int BC_ENUM_NO { get { return this.Field<int>("BC_ENUM_NO"); } set { this["BC_ENUM_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            /// <summary>
            /// Field&lt;double&gt; throws on DBNull, so a value row added without VAL cannot be
            /// read through this property.
            /// </summary>
            public double VAL { get { return this.Field<double>("VAL"); } set { this["VAL"] = value; } }
            /// <summary>
            /// Returns the BC_ENUMS row whose NO equals BC_ENUM_NO. Assigning another enum moves
            /// this value under it while keeping its NO, which can collide with a NO that enum
            /// already uses.
            /// </summary>
            public BC_ENUMSRow BC_ENUMSRow { get { return (BC_ENUMSRow)GetParentRow(Table.ParentRelations["FK_BC_ENUM_VALS_BC_ENUMS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_ENUM_VALS_BC_ENUMS"]); } }
        }

        [Serializable]
        public partial class BC_ENUMSDataTable : TypedDataTable<BC_ENUMSRow>
        {
            /// <summary>
            /// Keyed by NO. NO is the parent value for BC_ENUM_VALS, BC_PARAMS and BC_PROPERTIES
            /// through their BC_ENUM_NO columns.
            /// </summary>
            public BC_ENUMSDataTable() : base("BC_ENUMS", "NO int*, TEXT_0 string, TEXT_1 string, TEXT_2 string") { }
            protected BC_ENUMSDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_ENUMSRow NewBC_ENUMSRow() { return (BC_ENUMSRow)NewRow(); }
            public void AddBC_ENUMSRow(BC_ENUMSRow row) { Rows.Add(row); }
            public void RemoveBC_ENUMSRow(BC_ENUMSRow row) { Rows.Remove(row); }
            public BC_ENUMSRow AddBC_ENUMSRow(int NO, string TEXT_0, string TEXT_1, string TEXT_2) { return AddRowValues(NO, TEXT_0, TEXT_1, TEXT_2); }
            public BC_ENUMSRow FindByNO(int NO) { return FindRow(NO); }
        }

        public partial class BC_ENUMSRow : DataRow
        {
            internal BC_ENUMSRow(DataRowBuilder rb) : base(rb) { }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            /// <summary>
            /// Lists this enum's values in the order they come back from the relation lookup, not
            /// sorted by NO. Callers that need a sorted order must sort the array themselves.
            /// </summary>
            public BC_ENUM_VALSRow[] GetBC_ENUM_VALSRows() { return (BC_ENUM_VALSRow[])GetChildRows(Table.ChildRelations["FK_BC_ENUM_VALS_BC_ENUMS"]); }
            /// <summary>
            /// Parameters and properties that use this enum are found through their own named
            /// relations on BC_ENUM_NO.
            /// </summary>
            public BC_PARAMSRow[] GetBC_PARAMSRows() { return (BC_PARAMSRow[])GetChildRows(Table.ChildRelations["FK_BC_PARAMS_BC_ENUMS"]); }
            public BC_PROPERTIESRow[] GetBC_PROPERTIESRows() { return (BC_PROPERTIESRow[])GetChildRows(Table.ChildRelations["FK_BC_PROPERTIES_BC_ENUMS"]); }
        }

        [Serializable]
        public partial class BC_LIMITSDataTable : TypedDataTable<BC_LIMITSRow>
        {
            /// <summary>
            /// No relation in InitClass touches this table. Its rows are reached only through
            /// FindByNO or by scanning Rows.
            /// </summary>
            public BC_LIMITSDataTable() : base("BC_LIMITS", "NO int*, DESCRIPTION string, LIMIT int") { }
            protected BC_LIMITSDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_LIMITSRow NewBC_LIMITSRow() { return (BC_LIMITSRow)NewRow(); }
            public void AddBC_LIMITSRow(BC_LIMITSRow row) { Rows.Add(row); }
            public void RemoveBC_LIMITSRow(BC_LIMITSRow row) { Rows.Remove(row); }
            /// <summary>
            /// Values follow the order NO, DESCRIPTION, LIMIT.
            /// </summary>
            public BC_LIMITSRow AddBC_LIMITSRow(int NO, string DESCRIPTION, int LIMIT) { return AddRowValues(NO, DESCRIPTION, LIMIT); }
            public BC_LIMITSRow FindByNO(int NO) { return FindRow(NO); }
        }

        public partial class BC_LIMITSRow : DataRow
        {
            internal BC_LIMITSRow(DataRowBuilder rb) : base(rb) { }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string DESCRIPTION { get { return this.Field<string>("DESCRIPTION"); } set { this["DESCRIPTION"] = value; } }
            /// <summary>
            /// An int column: reading a row whose LIMIT is DBNull throws instead of returning zero.
            /// </summary>
            public int LIMIT { get { return this.Field<int>("LIMIT"); } set { this["LIMIT"] = value; } }
        }

        [Serializable]
        public partial class BC_MSGDataTable : TypedDataTable<BC_MSGRow>
        {
            /// <summary>
            /// Same twelve columns and (BC_PLC_NO, NO) key as the other BC_PLCS child tables that
            /// carry an IO address.
            /// </summary>
            public BC_MSGDataTable() : base("BC_MSG", "BC_PLC_NO int*, NO int*, CODE string, TEXT_0 string, TEXT_1 string, TEXT_2 string, COMMENT string, IO_ADRESS string, STATION_ADRESS string, STATION_NAME string, FORMAT string, BC_ENG_UNIT_TEXT string") { }
            protected BC_MSGDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_MSGRow NewBC_MSGRow() { return (BC_MSGRow)NewRow(); }
            public void AddBC_MSGRow(BC_MSGRow row) { Rows.Add(row); }
            public void RemoveBC_MSGRow(BC_MSGRow row) { Rows.Remove(row); }
            /// <summary>
            /// Positional add; the arguments follow the schema string above one for one.
            /// </summary>
            public BC_MSGRow AddBC_MSGRow(int BC_PLC_NO, int NO, string CODE, string TEXT_0, string TEXT_1, string TEXT_2, string COMMENT, string IO_ADRESS, string STATION_ADRESS, string STATION_NAME, string FORMAT, string BC_ENG_UNIT_TEXT) { return AddRowValues(BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FORMAT, BC_ENG_UNIT_TEXT); }
            /// <summary>
            /// Composite lookup; NO alone does not identify a message row, only the pair with
            /// BC_PLC_NO does.
            /// </summary>
            public BC_MSGRow FindByBC_PLC_NONO(int BC_PLC_NO, int NO) { return FindRow(BC_PLC_NO, NO); }
        }

        public partial class BC_MSGRow : DataRow
        {
            internal BC_MSGRow(DataRowBuilder rb) : base(rb) { }
            public int BC_PLC_NO { get { return this.Field<int>("BC_PLC_NO"); } set { this["BC_PLC_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string CODE { get { return this.Field<string>("CODE"); } set { this["CODE"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            public string IO_ADRESS { get { return this.Field<string>("IO_ADRESS"); } set { this["IO_ADRESS"] = value; } }
            public string STATION_ADRESS { get { return this.Field<string>("STATION_ADRESS"); } set { this["STATION_ADRESS"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string FORMAT { get { return this.Field<string>("FORMAT"); } set { this["FORMAT"] = value; } }
            public string BC_ENG_UNIT_TEXT { get { return this.Field<string>("BC_ENG_UNIT_TEXT"); } set { this["BC_ENG_UNIT_TEXT"] = value; } }
            /// <summary>
            /// Resolves through FK_BC_MSG_BC_PLCS and returns null when the controller row is
            /// absent.
            /// </summary>
            public BC_PLCSRow BC_PLCSRow { get { return (BC_PLCSRow)GetParentRow(Table.ParentRelations["FK_BC_MSG_BC_PLCS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_MSG_BC_PLCS"]); } }
        }

        [Serializable]
        public partial class BC_PARAM_TYPESDataTable : TypedDataTable<BC_PARAM_TYPESRow>
        {
            /// <summary>
            /// Keyed by NO. NO is the parent value for BC_PARAMS.BC_PARAM_TYPE.
            /// </summary>
            public BC_PARAM_TYPESDataTable() : base("BC_PARAM_TYPES", "NO int*, TEXT_0 string, TEXT_1 string, TEXT_2 string") { }
            protected BC_PARAM_TYPESDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_PARAM_TYPESRow NewBC_PARAM_TYPESRow() { return (BC_PARAM_TYPESRow)NewRow(); }
            public void AddBC_PARAM_TYPESRow(BC_PARAM_TYPESRow row) { Rows.Add(row); }
            public void RemoveBC_PARAM_TYPESRow(BC_PARAM_TYPESRow row) { Rows.Remove(row); }
            public BC_PARAM_TYPESRow AddBC_PARAM_TYPESRow(int NO, string TEXT_0, string TEXT_1, string TEXT_2) { return AddRowValues(NO, TEXT_0, TEXT_1, TEXT_2); }
            /// <summary>
            /// Single int key lookup.
            /// </summary>
            public BC_PARAM_TYPESRow FindByNO(int NO) { return FindRow(NO); }
        }

        public partial class BC_PARAM_TYPESRow : DataRow
        {
            internal BC_PARAM_TYPESRow(DataRowBuilder rb) : base(rb) { }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            /// <summary>
            /// Returns the parameters whose BC_PARAM_TYPE equals this NO, or an empty array.
            /// </summary>
            public BC_PARAMSRow[] GetBC_PARAMSRows() { return (BC_PARAMSRow[])GetChildRows(Table.ChildRelations["FK_BC_PARAMS_BC_PARAM_TYPES"]); }
        }

        [Serializable]
        public partial class BC_PARAM_VISUDataTable : TypedDataTable<BC_PARAM_VISURow>
        {
            /// <summary>
            /// Keyed by NO. NO is the parent value for BC_PARAMS.BC_PARAM_VISU.
            /// </summary>
            public BC_PARAM_VISUDataTable() : base("BC_PARAM_VISU", "NO int*, TEXT_0 string, TEXT_1 string, TEXT_2 string") { }
            protected BC_PARAM_VISUDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_PARAM_VISURow NewBC_PARAM_VISURow() { return (BC_PARAM_VISURow)NewRow(); }
            public void AddBC_PARAM_VISURow(BC_PARAM_VISURow row) { Rows.Add(row); }
            public void RemoveBC_PARAM_VISURow(BC_PARAM_VISURow row) { Rows.Remove(row); }
            public BC_PARAM_VISURow AddBC_PARAM_VISURow(int NO, string TEXT_0, string TEXT_1, string TEXT_2) { return AddRowValues(NO, TEXT_0, TEXT_1, TEXT_2); }
            /// <summary>
            /// Single int key lookup.
            /// </summary>
            public BC_PARAM_VISURow FindByNO(int NO) { return FindRow(NO); }
        }

        public partial class BC_PARAM_VISURow : DataRow
        {
            internal BC_PARAM_VISURow(DataRowBuilder rb) : base(rb) { }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            /// <summary>
            /// Uses the relation spelled FK_BC_PARAMS_BC_PARA_VISU; any change to that name in
            /// InitClass must be copied here and into BC_PARAMSRow.
            /// </summary>
            public BC_PARAMSRow[] GetBC_PARAMSRows() { return (BC_PARAMSRow[])GetChildRows(Table.ChildRelations["FK_BC_PARAMS_BC_PARA_VISU"]); }
        }

        [Serializable]
        public partial class BC_PARAMSDataTable : TypedDataTable<BC_PARAMSRow>
        {
            /// <summary>
            /// Keyed by ID, not NO; NO is not a starred key column here. Five columns point at
            /// parents: BC_PHASE_ID at BC_PHASES.ID, BC_PARAM_TYPE and BC_PARAM_VISU at the NO of
            /// their tables, BC_ENUM_NO at BC_ENUMS.NO, and BC_ENG_UNIT_TEXT at
            /// BC_ENG_UNITS.TEXT_0.
            /// </summary>
            public BC_PARAMSDataTable() : base("BC_PARAMS", "ID int*, NO int, BC_PHASE_ID int, TEXT_0 string, TEXT_1 string, TEXT_2 string, VAL double, MIN_VAL double, MAX_VAL double, FORMAT string, BC_PARAM_TYPE int, BC_PARAM_VISU int, BC_ENG_UNIT_TEXT string, BC_ENUM_NO int, M_MATERIAL_BASIC int, M_MATERIAL_TYPE int, COMMENT string") { }
            protected BC_PARAMSDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_PARAMSRow NewBC_PARAMSRow() { return (BC_PARAMSRow)NewRow(); }
            public void AddBC_PARAMSRow(BC_PARAMSRow row) { Rows.Add(row); }
            public void RemoveBC_PARAMSRow(BC_PARAMSRow row) { Rows.Remove(row); }
            /// <summary>
            /// Seventeen positional values. Several neighbours share a type (three doubles, five
            /// ints in a row), so a misordered call stores values in the wrong columns without any
            /// error.
            /// </summary>
            public BC_PARAMSRow AddBC_PARAMSRow(int ID, int NO, int BC_PHASE_ID, string TEXT_0, string TEXT_1, string TEXT_2, double VAL, double MIN_VAL, double MAX_VAL, string FORMAT, int BC_PARAM_TYPE, int BC_PARAM_VISU, string BC_ENG_UNIT_TEXT, int BC_ENUM_NO, int M_MATERIAL_BASIC, int M_MATERIAL_TYPE, string COMMENT) { return AddRowValues(ID, NO, BC_PHASE_ID, TEXT_0, TEXT_1, TEXT_2, VAL, MIN_VAL, MAX_VAL, FORMAT, BC_PARAM_TYPE, BC_PARAM_VISU, BC_ENG_UNIT_TEXT, BC_ENUM_NO, M_MATERIAL_BASIC, M_MATERIAL_TYPE, COMMENT); }
            /// <summary>
            /// Finds a parameter by ID. A parameter's NO is not a lookup key here.
            /// </summary>
            public BC_PARAMSRow FindByID(int ID) { return FindRow(ID); }
        }

        public partial class BC_PARAMSRow : DataRow
        {
            internal BC_PARAMSRow(DataRowBuilder rb) : base(rb) { }
            public int ID { get { return this.Field<int>("ID"); } set { this["ID"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            /// <summary>
            /// Holds a BC_PHASES.ID value, not a phase NO. Reading it throws if it is DBNull.
            /// </summary>
            public int BC_PHASE_ID { get { return this.Field<int>("BC_PHASE_ID"); } set { this["BC_PHASE_ID"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            /// <summary>
            /// The setters store values as given, and nothing in these accessors keeps VAL within
            /// MIN_VAL..MAX_VAL, so VAL = 150 with MAX_VAL = 100 is stored unchanged.
            /// </summary>
            public double VAL { get { return this.Field<double>("VAL"); } set { this["VAL"] = value; } }
            public double MIN_VAL { get { return this.Field<double>("MIN_VAL"); } set { this["MIN_VAL"] = value; } }
            public double MAX_VAL { get { return this.Field<double>("MAX_VAL"); } set { this["MAX_VAL"] = value; } }
            public string FORMAT { get { return this.Field<string>("FORMAT"); } set { this["FORMAT"] = value; } }
            public int BC_PARAM_TYPE { get { return this.Field<int>("BC_PARAM_TYPE"); } set { this["BC_PARAM_TYPE"] = value; } }
            public int BC_PARAM_VISU { get { return this.Field<int>("BC_PARAM_VISU"); } set { this["BC_PARAM_VISU"] = value; } }
            public string BC_ENG_UNIT_TEXT { get { return this.Field<string>("BC_ENG_UNIT_TEXT"); } set { this["BC_ENG_UNIT_TEXT"] = value; } }
            /// <summary>
            /// Reading this throws when the column is DBNull. For a row whose BC_ENUM_NO matches no
            /// enum, the BC_ENUMSRow getter returns null while this getter still returns the stored
            /// int.
            /// </summary>
            public int BC_ENUM_NO { get { return this.Field<int>("BC_ENUM_NO"); } set { this["BC_ENUM_NO"] = value; } }
            public int M_MATERIAL_BASIC { get { return this.Field<int>("M_MATERIAL_BASIC"); } set { this["M_MATERIAL_BASIC"] = value; } }
            public int M_MATERIAL_TYPE { get { return this.Field<int>("M_MATERIAL_TYPE"); } set { this["M_MATERIAL_TYPE"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            /// <summary>
            /// Each of these five parent properties resolves one named relation and returns null
            /// when the key matches nothing. Each setter writes the parent's key into the matching
            /// child column, for example a unit's TEXT_0 into BC_ENG_UNIT_TEXT.
            /// </summary>
            public BC_ENG_UNITSRow BC_ENG_UNITSRow { get { return (BC_ENG_UNITSRow)GetParentRow(Table.ParentRelations["FK_BC_PARAMS_BC_ENG_UNITS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_PARAMS_BC_ENG_UNITS"]); } }
            public BC_ENUMSRow BC_ENUMSRow { get { return (BC_ENUMSRow)GetParentRow(Table.ParentRelations["FK_BC_PARAMS_BC_ENUMS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_PARAMS_BC_ENUMS"]); } }
            public BC_PARAM_VISURow BC_PARAM_VISURow { get { return (BC_PARAM_VISURow)GetParentRow(Table.ParentRelations["FK_BC_PARAMS_BC_PARA_VISU"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_PARAMS_BC_PARA_VISU"]); } }
            public BC_PARAM_TYPESRow BC_PARAM_TYPESRow { get { return (BC_PARAM_TYPESRow)GetParentRow(Table.ParentRelations["FK_BC_PARAMS_BC_PARAM_TYPES"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_PARAMS_BC_PARAM_TYPES"]); } }
            /// <summary>
            /// Returns the BC_PHASES row whose ID equals BC_PHASE_ID. Assigning a phase copies that
            /// phase's ID, not its NO.
            /// </summary>
            public BC_PHASESRow BC_PHASESRow { get { return (BC_PHASESRow)GetParentRow(Table.ParentRelations["FK_BC_PARAMS_BC_PHASES"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_PARAMS_BC_PHASES"]); } }
            /// <summary>
            /// Returns the setpoints whose BC_PARAM_ID equals this ID. Removing this parameter
            /// leaves them in place, because the relation has no constraint.
            /// </summary>
            public BC_STEP_SETPOINTSRow[] GetBC_STEP_SETPOINTSRows() { return (BC_STEP_SETPOINTSRow[])GetChildRows(Table.ChildRelations["FK_BC_STEP_SETPOINTS_BC_PARAMS"]); }
        }

        [Serializable]
        public partial class BC_PHASESDataTable : TypedDataTable<BC_PHASESRow>
        {
            /// <summary>
            /// Keyed by ID. BC_CLASS_NO points at BC_CLASSES.NO, and ID is the parent value for
            /// BC_PARAMS.BC_PHASE_ID and BC_STEP_PHASES.BC_PHASE_ID.
            /// </summary>
            public BC_PHASESDataTable() : base("BC_PHASES", "ID int*, NO int, BC_CLASS_NO int, TEXT_0 string, TEXT_1 string, TEXT_2 string, COMMENT string") { }
            protected BC_PHASESDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_PHASESRow NewBC_PHASESRow() { return (BC_PHASESRow)NewRow(); }
            public void AddBC_PHASESRow(BC_PHASESRow row) { Rows.Add(row); }
            public void RemoveBC_PHASESRow(BC_PHASESRow row) { Rows.Remove(row); }
            /// <summary>
            /// The order is ID, NO, then BC_CLASS_NO. Only ID is the key, and NO is stored as an
            /// ordinary int.
            /// </summary>
            public BC_PHASESRow AddBC_PHASESRow(int ID, int NO, int BC_CLASS_NO, string TEXT_0, string TEXT_1, string TEXT_2, string COMMENT) { return AddRowValues(ID, NO, BC_CLASS_NO, TEXT_0, TEXT_1, TEXT_2, COMMENT); }
            /// <summary>
            /// Finds a phase by ID. A phase's NO is not a lookup key.
            /// </summary>
            public BC_PHASESRow FindByID(int ID) { return FindRow(ID); }
        }

        public partial class BC_PHASESRow : DataRow
        {
            internal BC_PHASESRow(DataRowBuilder rb) : base(rb) { }
            public int ID { get { return this.Field<int>("ID"); } set { this["ID"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public int BC_CLASS_NO { get { return this.Field<int>("BC_CLASS_NO"); } set { this["BC_CLASS_NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            /// <summary>
            /// Uses the relation named FK_BC_CLASSES_BC_PHASES, where the class is the parent.
            /// </summary>
            public BC_CLASSESRow BC_CLASSESRow { get { return (BC_CLASSESRow)GetParentRow(Table.ParentRelations["FK_BC_CLASSES_BC_PHASES"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_CLASSES_BC_PHASES"]); } }
            /// <summary>
            /// For example, phase ID 12 returns every parameter with BC_PHASE_ID 12, or an empty
            /// array.
            /// </summary>
            public BC_PARAMSRow[] GetBC_PARAMSRows() { return (BC_PARAMSRow[])GetChildRows(Table.ChildRelations["FK_BC_PARAMS_BC_PHASES"]); }
            /// <summary>
            /// Returns the recipe steps that run this phase, through their BC_PHASE_ID.
            /// </summary>
            public BC_STEP_PHASESRow[] GetBC_STEP_PHASESRows() { return (BC_STEP_PHASESRow[])GetChildRows(Table.ChildRelations["FK_BC_STEP_PHASES_BC_PHASES"]); }
        }

        [Serializable]
        public partial class BC_PIDDataTable : TypedDataTable<BC_PIDRow>
        {
            /// <summary>
            /// Same twelve-column layout and (BC_PLC_NO, NO) key as the other IO-style tables under
            /// BC_PLCS.
            /// </summary>
            public BC_PIDDataTable() : base("BC_PID", "BC_PLC_NO int*, NO int*, CODE string, TEXT_0 string, TEXT_1 string, TEXT_2 string, COMMENT string, IO_ADRESS string, STATION_ADRESS string, STATION_NAME string, FORMAT string, BC_ENG_UNIT_TEXT string") { }
            protected BC_PIDDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_PIDRow NewBC_PIDRow() { return (BC_PIDRow)NewRow(); }
            public void AddBC_PIDRow(BC_PIDRow row) { Rows.Add(row); }
            public void RemoveBC_PIDRow(BC_PIDRow row) { Rows.Remove(row); }
            /// <summary>
            /// Positional add in schema order.
            /// </summary>
            public BC_PIDRow AddBC_PIDRow(int BC_PLC_NO, int NO, string CODE, string TEXT_0, string TEXT_1, string TEXT_2, string COMMENT, string IO_ADRESS, string STATION_ADRESS, string STATION_NAME, string FORMAT, string BC_ENG_UNIT_TEXT) { return AddRowValues(BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FORMAT, BC_ENG_UNIT_TEXT); }
            /// <summary>
            /// Composite lookup by BC_PLC_NO, then NO.
            /// </summary>
            public BC_PIDRow FindByBC_PLC_NONO(int BC_PLC_NO, int NO) { return FindRow(BC_PLC_NO, NO); }
        }

        public partial class BC_PIDRow : DataRow
        {
            internal BC_PIDRow(DataRowBuilder rb) : base(rb) { }
            public int BC_PLC_NO { get { return this.Field<int>("BC_PLC_NO"); } set { this["BC_PLC_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string CODE { get { return this.Field<string>("CODE"); } set { this["CODE"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            public string IO_ADRESS { get { return this.Field<string>("IO_ADRESS"); } set { this["IO_ADRESS"] = value; } }
            public string STATION_ADRESS { get { return this.Field<string>("STATION_ADRESS"); } set { this["STATION_ADRESS"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string FORMAT { get { return this.Field<string>("FORMAT"); } set { this["FORMAT"] = value; } }
            public string BC_ENG_UNIT_TEXT { get { return this.Field<string>("BC_ENG_UNIT_TEXT"); } set { this["BC_ENG_UNIT_TEXT"] = value; } }
            /// <summary>
            /// Resolves through FK_BC_PID_BC_PLCS and returns null when no controller row has that
            /// NO.
            /// </summary>
            public BC_PLCSRow BC_PLCSRow { get { return (BC_PLCSRow)GetParentRow(Table.ParentRelations["FK_BC_PID_BC_PLCS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_PID_BC_PLCS"]); } }
        }

        [Serializable]
        public partial class BC_PLCSDataTable : TypedDataTable<BC_PLCSRow>
        {
            /// <summary>
            /// Keyed by NO. This table is the parent in thirteen relations, each joining its NO to
            /// a child's BC_PLC_NO, so renumbering a row here detaches all of its children at once.
            /// </summary>
            public BC_PLCSDataTable() : base("BC_PLCS", "NO int*, TEXT_0 string, TEXT_1 string, TEXT_2 string, PLC_ADDRESS string, PLC_TYPE string, PLC_CONN_PARAMS string") { }
            protected BC_PLCSDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_PLCSRow NewBC_PLCSRow() { return (BC_PLCSRow)NewRow(); }
            public void AddBC_PLCSRow(BC_PLCSRow row) { Rows.Add(row); }
            public void RemoveBC_PLCSRow(BC_PLCSRow row) { Rows.Remove(row); }
            /// <summary>
            /// Values follow the order NO, the three texts, then the three PLC_* strings.
            /// </summary>
            public BC_PLCSRow AddBC_PLCSRow(int NO, string TEXT_0, string TEXT_1, string TEXT_2, string PLC_ADDRESS, string PLC_TYPE, string PLC_CONN_PARAMS) { return AddRowValues(NO, TEXT_0, TEXT_1, TEXT_2, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS); }
            /// <summary>
            /// Single int key lookup.
            /// </summary>
            public BC_PLCSRow FindByNO(int NO) { return FindRow(NO); }
        }

        public partial class BC_PLCSRow : DataRow
        {
            internal BC_PLCSRow(DataRowBuilder rb) : base(rb) { }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            /// <summary>
            /// Stored strings only; no code in this file reads or parses these three columns.
            /// </summary>
            public string PLC_ADDRESS { get { return this.Field<string>("PLC_ADDRESS"); } set { this["PLC_ADDRESS"] = value; } }
            public string PLC_TYPE { get { return this.Field<string>("PLC_TYPE"); } set { this["PLC_TYPE"] = value; } }
            public string PLC_CONN_PARAMS { get { return this.Field<string>("PLC_CONN_PARAMS"); } set { this["PLC_CONN_PARAMS"] = value; } }
            /// <summary>
            /// Each Get...Rows method here walks one named child relation and returns the rows
            /// whose BC_PLC_NO equals this NO, as an array cast to the child row type. The array is
            /// empty when nothing matches.
            /// </summary>
            public BC_ACTRow[] GetBC_ACTRows() { return (BC_ACTRow[])GetChildRows(Table.ChildRelations["FK_BC_ACT_BC_PLCS"]); }
            public BC_AINRow[] GetBC_AINRows() { return (BC_AINRow[])GetChildRows(Table.ChildRelations["FK_BC_AIN_BC_PLCS"]); }
            public BC_COUNTERRow[] GetBC_COUNTERRows() { return (BC_COUNTERRow[])GetChildRows(Table.ChildRelations["FK_BC_COUNTER_BC_PLCS"]); }
            public BC_DINRow[] GetBC_DINRows() { return (BC_DINRow[])GetChildRows(Table.ChildRelations["FK_BC_DIN_BC_PLCS"]); }
            public BC_MSGRow[] GetBC_MSGRows() { return (BC_MSGRow[])GetChildRows(Table.ChildRelations["FK_BC_MSG_BC_PLCS"]); }
            public BC_PIDRow[] GetBC_PIDRows() { return (BC_PIDRow[])GetChildRows(Table.ChildRelations["FK_BC_PID_BC_PLCS"]); }
            public BC_SWITCHRow[] GetBC_SWITCHRows() { return (BC_SWITCHRow[])GetChildRows(Table.ChildRelations["FK_BC_SWITCH_BC_PLCS"]); }
            public BC_UNITSRow[] GetBC_UNITSRows() { return (BC_UNITSRow[])GetChildRows(Table.ChildRelations["FK_BC_UNITS_BC_PLCS"]); }
            public BC_MODULXRow[] GetBC_MODULXRows() { return (BC_MODULXRow[])GetChildRows(Table.ChildRelations["FK_BC_MODULX_BC_PLCS"]); }
            /// <summary>
            /// Child rows of BC_FC come through the relation named FK_BC_FUS_BC_PLCS.
            /// </summary>
            public BC_FCRow[] GetBC_FCRows() { return (BC_FCRow[])GetChildRows(Table.ChildRelations["FK_BC_FUS_BC_PLCS"]); }
            /// <summary>
            /// Uses the relation name with a space after BC, the same string InitClass registers.
            /// </summary>
            public BC_VALUESRow[] GetBC_VALUESRows() { return (BC_VALUESRow[])GetChildRows(Table.ChildRelations["FK_BC VALUES_BC_PLCS"]); }
            /// <summary>
            /// These two relation names have no FK_ prefix and must be written exactly as in
            /// InitClass.
            /// </summary>
            public BC_MMRow[] GetBC_MMRows() { return (BC_MMRow[])GetChildRows(Table.ChildRelations["BC_PLCS_BC_MM"]); }
            public BC_POLYGONRow[] GetBC_POLYGONRows() { return (BC_POLYGONRow[])GetChildRows(Table.ChildRelations["BC_PLCS_BC_POLYGON"]); }
        }

        [Serializable]
        public partial class BC_PROPERTIESDataTable : TypedDataTable<BC_PROPERTIESRow>
        {
            /// <summary>
            /// Keyed by ID. BC_CLASS_NO, BC_ENG_UNIT_TEXT and BC_ENUM_NO point at BC_CLASSES.NO,
            /// BC_ENG_UNITS.TEXT_0 and BC_ENUMS.NO.
            /// </summary>
            public BC_PROPERTIESDataTable() : base("BC_PROPERTIES", "ID int*, NO int, BC_CLASS_NO int, TEXT_0 string, TEXT_1 string, TEXT_2 string, VAL double, BC_ENG_UNIT_TEXT string, BC_ENUM_NO int, COMMENT string") { }
            protected BC_PROPERTIESDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_PROPERTIESRow NewBC_PROPERTIESRow() { return (BC_PROPERTIESRow)NewRow(); }
            public void AddBC_PROPERTIESRow(BC_PROPERTIESRow row) { Rows.Add(row); }
            public void RemoveBC_PROPERTIESRow(BC_PROPERTIESRow row) { Rows.Remove(row); }
            /// <summary>
            /// Ten positional values. VAL, a double, sits between TEXT_2 and BC_ENG_UNIT_TEXT.
            /// </summary>
            public BC_PROPERTIESRow AddBC_PROPERTIESRow(int ID, int NO, int BC_CLASS_NO, string TEXT_0, string TEXT_1, string TEXT_2, double VAL, string BC_ENG_UNIT_TEXT, int BC_ENUM_NO, string COMMENT) { return AddRowValues(ID, NO, BC_CLASS_NO, TEXT_0, TEXT_1, TEXT_2, VAL, BC_ENG_UNIT_TEXT, BC_ENUM_NO, COMMENT); }
            /// <summary>
            /// Finds a property by ID. Two properties of one class may be told apart only by ID,
            /// since NO is not a key column.
            /// </summary>
            public BC_PROPERTIESRow FindByID(int ID) { return FindRow(ID); }
        }

        public partial class BC_PROPERTIESRow : DataRow
        {
            internal BC_PROPERTIESRow(DataRowBuilder rb) : base(rb) { }
            public int ID { get { return this.Field<int>("ID"); } set { this["ID"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public int BC_CLASS_NO { get { return this.Field<int>("BC_CLASS_NO"); } set { this["BC_CLASS_NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            /// <summary>
            /// The double getter throws on DBNull.
            /// </summary>
            public double VAL { get { return this.Field<double>("VAL"); } set { this["VAL"] = value; } }
            public string BC_ENG_UNIT_TEXT { get { return this.Field<string>("BC_ENG_UNIT_TEXT"); } set { this["BC_ENG_UNIT_TEXT"] = value; } }
            /// <summary>
            /// Reading this throws when it is DBNull. An int value with no matching enum still
            /// reads back, while BC_ENUMSRow returns null.
            /// </summary>
            public int BC_ENUM_NO { get { return this.Field<int>("BC_ENUM_NO"); } set { this["BC_ENUM_NO"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            /// <summary>
            /// Returns the owning class, or null when BC_CLASS_NO matches no class NO.
            /// </summary>
            public BC_CLASSESRow BC_CLASSESRow { get { return (BC_CLASSESRow)GetParentRow(Table.ParentRelations["FK_BC_PROPERTIES_BC_CLASSES"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_PROPERTIES_BC_CLASSES"]); } }
            /// <summary>
            /// String-key parent: matches BC_ENG_UNIT_TEXT to a unit's TEXT_0 under the table's
            /// case rules.
            /// </summary>
            public BC_ENG_UNITSRow BC_ENG_UNITSRow { get { return (BC_ENG_UNITSRow)GetParentRow(Table.ParentRelations["FK_BC_PROPERTIES_BC_ENG_UNITS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_PROPERTIES_BC_ENG_UNITS"]); } }
            /// <summary>
            /// Assigning an enum writes its NO into BC_ENUM_NO; assigning null sets BC_ENUM_NO to
            /// DBNull.
            /// </summary>
            public BC_ENUMSRow BC_ENUMSRow { get { return (BC_ENUMSRow)GetParentRow(Table.ParentRelations["FK_BC_PROPERTIES_BC_ENUMS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_PROPERTIES_BC_ENUMS"]); } }
        }

        [Serializable]
        public partial class BC_RECIPE_TEXTDataTable : TypedDataTable<BC_RECIPE_TEXTRow>
        {
            /// <summary>
            /// Keyed by ID. BC_AREA_NO points at BC_AREAS.NO, and the two date columns map to
            /// DateTime.
            /// </summary>
            public BC_RECIPE_TEXTDataTable() : base("BC_RECIPE_TEXT", "ID int*, NO int, BC_AREA_NO int, TEXT_0 string, TEXT_1 string, TEXT_2 string, VERSION string, STATUS int, TYPE int, RECIPE_GROUP string, CREATOR string, CREATED_DATE date, CHANGED_BY string, CHANGED_DATE date") { }
            protected BC_RECIPE_TEXTDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_RECIPE_TEXTRow NewBC_RECIPE_TEXTRow() { return (BC_RECIPE_TEXTRow)NewRow(); }
            public void AddBC_RECIPE_TEXTRow(BC_RECIPE_TEXTRow row) { Rows.Add(row); }
            public void RemoveBC_RECIPE_TEXTRow(BC_RECIPE_TEXTRow row) { Rows.Remove(row); }
            /// <summary>
            /// Both dates are non-nullable DateTime parameters, so every row added this way gets a
            /// value in both columns, never DBNull.
            /// </summary>
            public BC_RECIPE_TEXTRow AddBC_RECIPE_TEXTRow(int ID, int NO, int BC_AREA_NO, string TEXT_0, string TEXT_1, string TEXT_2, string VERSION, int STATUS, int TYPE, string RECIPE_GROUP, string CREATOR, DateTime CREATED_DATE, string CHANGED_BY, DateTime CHANGED_DATE) { return AddRowValues(ID, NO, BC_AREA_NO, TEXT_0, TEXT_1, TEXT_2, VERSION, STATUS, TYPE, RECIPE_GROUP, CREATOR, CREATED_DATE, CHANGED_BY, CHANGED_DATE); }
            /// <summary>
            /// Finds a row by ID. NO and BC_AREA_NO are ordinary columns.
            /// </summary>
            public BC_RECIPE_TEXTRow FindByID(int ID) { return FindRow(ID); }
        }

        public partial class BC_RECIPE_TEXTRow : DataRow
        {
            internal BC_RECIPE_TEXTRow(DataRowBuilder rb) : base(rb) { }
            public int ID { get { return this.Field<int>("ID"); } set { this["ID"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public int BC_AREA_NO { get { return this.Field<int>("BC_AREA_NO"); } set { this["BC_AREA_NO"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string VERSION { get { return this.Field<string>("VERSION"); } set { this["VERSION"] = value; } }
            /// <summary>
            /// STATUS and TYPE are ints that throw on DBNull when read.
            /// </summary>
            public int STATUS { get { return this.Field<int>("STATUS"); } set { this["STATUS"] = value; } }
            public int TYPE { get { return this.Field<int>("TYPE"); } set { this["TYPE"] = value; } }
            public string RECIPE_GROUP { get { return this.Field<string>("RECIPE_GROUP"); } set { this["RECIPE_GROUP"] = value; } }
            public string CREATOR { get { return this.Field<string>("CREATOR"); } set { this["CREATOR"] = value; } }
            /// <summary>
            /// Field&lt;DateTime&gt; throws when the column is DBNull, for example on a row built
            /// with NewBC_RECIPE_TEXTRow and added without dates.
            /// </summary>
            public DateTime CREATED_DATE { get { return this.Field<DateTime>("CREATED_DATE"); } set { this["CREATED_DATE"] = value; } }
            public string CHANGED_BY { get { return this.Field<string>("CHANGED_BY"); } set { this["CHANGED_BY"] = value; } }
            public DateTime CHANGED_DATE { get { return this.Field<DateTime>("CHANGED_DATE"); } set { this["CHANGED_DATE"] = value; } }
            /// <summary>
            /// Returns the area whose NO equals BC_AREA_NO, or null.
            /// </summary>
            public BC_AREASRow BC_AREASRow { get { return (BC_AREASRow)GetParentRow(Table.ParentRelations["FK_BC_RECIPE_TEXT_BC_AREAS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_RECIPE_TEXT_BC_AREAS"]); } }
        }

        [Serializable]
        public partial class BC_RECIPESDataTable : TypedDataTable<BC_RECIPESRow>
        {
            /// <summary>
            /// Keyed by ID. BC_RECIPE_NO is an ordinary column, and it is ID, not BC_RECIPE_NO,
            /// that BC_STEP_PHASES.BC_RECIPE_ID refers to.
            /// </summary>
            public BC_RECIPESDataTable() : base("BC_RECIPES", "ID int*, BC_RECIPE_NO int, BC_CLASS_NO int, VERSION string, CHANGED_BY string, COMMENT string") { }
            protected BC_RECIPESDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_RECIPESRow NewBC_RECIPESRow() { return (BC_RECIPESRow)NewRow(); }
            public void AddBC_RECIPESRow(BC_RECIPESRow row) { Rows.Add(row); }
            public void RemoveBC_RECIPESRow(BC_RECIPESRow row) { Rows.Remove(row); }
            /// <summary>
            /// Values follow the order ID, BC_RECIPE_NO, BC_CLASS_NO; the first three are all ints,
            /// so their order matters.
            /// </summary>
            public BC_RECIPESRow AddBC_RECIPESRow(int ID, int BC_RECIPE_NO, int BC_CLASS_NO, string VERSION, string CHANGED_BY, string COMMENT) { return AddRowValues(ID, BC_RECIPE_NO, BC_CLASS_NO, VERSION, CHANGED_BY, COMMENT); }
            /// <summary>
            /// Finds a recipe by ID only.
            /// </summary>
            public BC_RECIPESRow FindByID(int ID) { return FindRow(ID); }
        }

        public partial class BC_RECIPESRow : DataRow
        {
            internal BC_RECIPESRow(DataRowBuilder rb) : base(rb) { }
            public int ID { get { return this.Field<int>("ID"); } set { this["ID"] = value; } }
            public int BC_RECIPE_NO { get { return this.Field<int>("BC_RECIPE_NO"); } set { this["BC_RECIPE_NO"] = value; } }
            public int BC_CLASS_NO { get { return this.Field<int>("BC_CLASS_NO"); } set { this["BC_CLASS_NO"] = value; } }
            public string VERSION { get { return this.Field<string>("VERSION"); } set { this["VERSION"] = value; } }
            public string CHANGED_BY { get { return this.Field<string>("CHANGED_BY"); } set { this["CHANGED_BY"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            /// <summary>
            /// Returns the class whose NO equals BC_CLASS_NO. Assigning a class rewrites
            /// BC_CLASS_NO.
            /// </summary>
            public BC_CLASSESRow BC_CLASSESRow { get { return (BC_CLASSESRow)GetParentRow(Table.ParentRelations["FK_BC_RECIPES_BC_CLASSES"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_RECIPES_BC_CLASSES"]); } }
            /// <summary>
            /// Returns the recipe's step phases whose BC_RECIPE_ID equals this ID, in the order the
            /// lookup returns them; sorting by their NO is left to the caller.
            /// </summary>
            public BC_STEP_PHASESRow[] GetBC_STEP_PHASESRows() { return (BC_STEP_PHASESRow[])GetChildRows(Table.ChildRelations["FK_BC_STEP_PHASES_BC_RECIPES"]); }
        }

        [Serializable]
        public partial class BC_STEP_PHASESDataTable : TypedDataTable<BC_STEP_PHASESRow>
        {
            /// <summary>
            /// Keyed by ID. Each row joins one recipe (BC_RECIPE_ID to BC_RECIPES.ID) to one phase
            /// (BC_PHASE_ID to BC_PHASES.ID) and carries its own NO.
            /// </summary>
            public BC_STEP_PHASESDataTable() : base("BC_STEP_PHASES", "ID int*, NO int, BC_RECIPE_ID int, BC_PHASE_ID int") { }
            protected BC_STEP_PHASESDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_STEP_PHASESRow NewBC_STEP_PHASESRow() { return (BC_STEP_PHASESRow)NewRow(); }
            public void AddBC_STEP_PHASESRow(BC_STEP_PHASESRow row) { Rows.Add(row); }
            public void RemoveBC_STEP_PHASESRow(BC_STEP_PHASESRow row) { Rows.Remove(row); }
            /// <summary>
            /// Four ints by position. Swapping BC_RECIPE_ID and BC_PHASE_ID gives no error but
            /// links the row to the wrong parents.
            /// </summary>
            public BC_STEP_PHASESRow AddBC_STEP_PHASESRow(int ID, int NO, int BC_RECIPE_ID, int BC_PHASE_ID) { return AddRowValues(ID, NO, BC_RECIPE_ID, BC_PHASE_ID); }
            /// <summary>
            /// Finds a step phase by ID.
            /// </summary>
            public BC_STEP_PHASESRow FindByID(int ID) { return FindRow(ID); }
        }

        public partial class BC_STEP_PHASESRow : DataRow
        {
            internal BC_STEP_PHASESRow(DataRowBuilder rb) : base(rb) { }
            public int ID { get { return this.Field<int>("ID"); } set { this["ID"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public int BC_RECIPE_ID { get { return this.Field<int>("BC_RECIPE_ID"); } set { this["BC_RECIPE_ID"] = value; } }
            public int BC_PHASE_ID { get { return this.Field<int>("BC_PHASE_ID"); } set { this["BC_PHASE_ID"] = value; } }
            /// <summary>
            /// Returns the phase this step runs, found by BC_PHASE_ID = BC_PHASES.ID, or null.
            /// </summary>
            public BC_PHASESRow BC_PHASESRow { get { return (BC_PHASESRow)GetParentRow(Table.ParentRelations["FK_BC_STEP_PHASES_BC_PHASES"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_STEP_PHASES_BC_PHASES"]); } }
            /// <summary>
            /// Returns the recipe this step belongs to, found by BC_RECIPE_ID = BC_RECIPES.ID, or
            /// null.
            /// </summary>
            public BC_RECIPESRow BC_RECIPESRow { get { return (BC_RECIPESRow)GetParentRow(Table.ParentRelations["FK_BC_STEP_PHASES_BC_RECIPES"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_STEP_PHASES_BC_RECIPES"]); } }
            /// <summary>
            /// For example, step phase ID 30 yields every setpoint whose BC_STEP_PHASE_ID is 30.
            /// Each of those, through BC_PARAMSRow, gives the parameter whose value it holds.
            /// </summary>
            public BC_STEP_SETPOINTSRow[] GetBC_STEP_SETPOINTSRows() { return (BC_STEP_SETPOINTSRow[])GetChildRows(Table.ChildRelations["FK_BC_STEP_SETPOINTS_BC_STEP_PHASES"]); }
        }

        [Serializable]
        public partial class BC_STEP_SETPOINTSDataTable : TypedDataTable<BC_STEP_SETPOINTSRow>
        {
            /// <summary>
            /// Keyed by ID. Each row stores a VAL for one parameter (BC_PARAM_ID to BC_PARAMS.ID)
            /// within one step phase (BC_STEP_PHASE_ID to BC_STEP_PHASES.ID). Nothing in this
            /// schema stops two setpoints from naming the same pair.
            /// </summary>
            public BC_STEP_SETPOINTSDataTable() : base("BC_STEP_SETPOINTS", "ID int*, BC_STEP_PHASE_ID int, BC_PARAM_ID int, VAL double") { }
            protected BC_STEP_SETPOINTSDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_STEP_SETPOINTSRow NewBC_STEP_SETPOINTSRow() { return (BC_STEP_SETPOINTSRow)NewRow(); }
            public void AddBC_STEP_SETPOINTSRow(BC_STEP_SETPOINTSRow row) { Rows.Add(row); }
            public void RemoveBC_STEP_SETPOINTSRow(BC_STEP_SETPOINTSRow row) { Rows.Remove(row); }
            /// <summary>
            /// The order is ID, BC_STEP_PHASE_ID, BC_PARAM_ID, VAL; the three leading ints are easy
            /// to swap unnoticed.
            /// </summary>
            public BC_STEP_SETPOINTSRow AddBC_STEP_SETPOINTSRow(int ID, int BC_STEP_PHASE_ID, int BC_PARAM_ID, double VAL) { return AddRowValues(ID, BC_STEP_PHASE_ID, BC_PARAM_ID, VAL); }
            /// <summary>
            /// Finds a setpoint by ID.
            /// </summary>
            public BC_STEP_SETPOINTSRow FindByID(int ID) { return FindRow(ID); }
        }

        public partial class BC_STEP_SETPOINTSRow : DataRow
        {
            internal BC_STEP_SETPOINTSRow(DataRowBuilder rb) : base(rb) { }
            public int ID { get { return this.Field<int>("ID"); } set { this["ID"] = value; } }
            public int BC_STEP_PHASE_ID { get { return this.Field<int>("BC_STEP_PHASE_ID"); } set { this["BC_STEP_PHASE_ID"] = value; } }
            public int BC_PARAM_ID { get { return this.Field<int>("BC_PARAM_ID"); } set { this["BC_PARAM_ID"] = value; } }
            /// <summary>
            /// Stored as given; the parameter's MIN_VAL and MAX_VAL are not applied here.
            /// </summary>
            public double VAL { get { return this.Field<double>("VAL"); } set { this["VAL"] = value; } }
            /// <summary>
            /// Returns the parameter with ID = BC_PARAM_ID, or null if it has been removed or never
            /// existed.
            /// </summary>
            public BC_PARAMSRow BC_PARAMSRow { get { return (BC_PARAMSRow)GetParentRow(Table.ParentRelations["FK_BC_STEP_SETPOINTS_BC_PARAMS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_STEP_SETPOINTS_BC_PARAMS"]); } }
            /// <summary>
            /// Returns the step phase with ID = BC_STEP_PHASE_ID, or null.
            /// </summary>
            public BC_STEP_PHASESRow BC_STEP_PHASESRow { get { return (BC_STEP_PHASESRow)GetParentRow(Table.ParentRelations["FK_BC_STEP_SETPOINTS_BC_STEP_PHASES"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_STEP_SETPOINTS_BC_STEP_PHASES"]); } }
        }

        [Serializable]
        public partial class BC_SWITCHDataTable : TypedDataTable<BC_SWITCHRow>
        {
            /// <summary>
            /// Same twelve-column layout and composite key as the other IO-style tables under
            /// BC_PLCS.
            /// </summary>
            public BC_SWITCHDataTable() : base("BC_SWITCH", "BC_PLC_NO int*, NO int*, CODE string, TEXT_0 string, TEXT_1 string, TEXT_2 string, COMMENT string, IO_ADRESS string, STATION_ADRESS string, STATION_NAME string, FORMAT string, BC_ENG_UNIT_TEXT string") { }
            protected BC_SWITCHDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_SWITCHRow NewBC_SWITCHRow() { return (BC_SWITCHRow)NewRow(); }
            public void AddBC_SWITCHRow(BC_SWITCHRow row) { Rows.Add(row); }
            public void RemoveBC_SWITCHRow(BC_SWITCHRow row) { Rows.Remove(row); }
            /// <summary>
            /// Positional add in schema order.
            /// </summary>
            public BC_SWITCHRow AddBC_SWITCHRow(int BC_PLC_NO, int NO, string CODE, string TEXT_0, string TEXT_1, string TEXT_2, string COMMENT, string IO_ADRESS, string STATION_ADRESS, string STATION_NAME, string FORMAT, string BC_ENG_UNIT_TEXT) { return AddRowValues(BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FORMAT, BC_ENG_UNIT_TEXT); }
            /// <summary>
            /// Composite lookup by BC_PLC_NO, then NO.
            /// </summary>
            public BC_SWITCHRow FindByBC_PLC_NONO(int BC_PLC_NO, int NO) { return FindRow(BC_PLC_NO, NO); }
        }

        public partial class BC_SWITCHRow : DataRow
        {
            internal BC_SWITCHRow(DataRowBuilder rb) : base(rb) { }
            public int BC_PLC_NO { get { return this.Field<int>("BC_PLC_NO"); } set { this["BC_PLC_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string CODE { get { return this.Field<string>("CODE"); } set { this["CODE"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            public string IO_ADRESS { get { return this.Field<string>("IO_ADRESS"); } set { this["IO_ADRESS"] = value; } }
            public string STATION_ADRESS { get { return this.Field<string>("STATION_ADRESS"); } set { this["STATION_ADRESS"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string FORMAT { get { return this.Field<string>("FORMAT"); } set { this["FORMAT"] = value; } }
            public string BC_ENG_UNIT_TEXT { get { return this.Field<string>("BC_ENG_UNIT_TEXT"); } set { this["BC_ENG_UNIT_TEXT"] = value; } }
            /// <summary>
            /// Resolves through FK_BC_SWITCH_BC_PLCS and returns null for a missing controller row.
            /// </summary>
            public BC_PLCSRow BC_PLCSRow { get { return (BC_PLCSRow)GetParentRow(Table.ParentRelations["FK_BC_SWITCH_BC_PLCS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_SWITCH_BC_PLCS"]); } }
        }

        [Serializable]
        public partial class BC_UNITSDataTable : TypedDataTable<BC_UNITSRow>
        {
            /// <summary>
            /// Nine columns, with no IO or station fields. The key is (BC_PLC_NO, NO), and
            /// BC_CLASS_NO links each unit to BC_CLASSES as a second parent.
            /// </summary>
            public BC_UNITSDataTable() : base("BC_UNITS", "BC_PLC_NO int*, NO int*, CODE string, TEXT_0 string, TEXT_1 string, TEXT_2 string, COMMENT string, TYPE int, BC_CLASS_NO int") { }
            protected BC_UNITSDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_UNITSRow NewBC_UNITSRow() { return (BC_UNITSRow)NewRow(); }
            public void AddBC_UNITSRow(BC_UNITSRow row) { Rows.Add(row); }
            public void RemoveBC_UNITSRow(BC_UNITSRow row) { Rows.Remove(row); }
            /// <summary>
            /// TYPE and BC_CLASS_NO come last, after COMMENT, both as ints.
            /// </summary>
            public BC_UNITSRow AddBC_UNITSRow(int BC_PLC_NO, int NO, string CODE, string TEXT_0, string TEXT_1, string TEXT_2, string COMMENT, int TYPE, int BC_CLASS_NO) { return AddRowValues(BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, TYPE, BC_CLASS_NO); }
            /// <summary>
            /// Composite lookup by BC_PLC_NO, then NO.
            /// </summary>
            public BC_UNITSRow FindByBC_PLC_NONO(int BC_PLC_NO, int NO) { return FindRow(BC_PLC_NO, NO); }
        }

        public partial class BC_UNITSRow : DataRow
        {
            internal BC_UNITSRow(DataRowBuilder rb) : base(rb) { }
            public int BC_PLC_NO { get { return this.Field<int>("BC_PLC_NO"); } set { this["BC_PLC_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string CODE { get { return this.Field<string>("CODE"); } set { this["CODE"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            /// <summary>
            /// Reading an int column that holds DBNull throws.
            /// </summary>
            public int TYPE { get { return this.Field<int>("TYPE"); } set { this["TYPE"] = value; } }
            public int BC_CLASS_NO { get { return this.Field<int>("BC_CLASS_NO"); } set { this["BC_CLASS_NO"] = value; } }
            /// <summary>
            /// One of two parent links: this one by BC_PLC_NO to BC_PLCS.NO.
            /// </summary>
            public BC_PLCSRow BC_PLCSRow { get { return (BC_PLCSRow)GetParentRow(Table.ParentRelations["FK_BC_UNITS_BC_PLCS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_UNITS_BC_PLCS"]); } }
            /// <summary>
            /// The second parent link, by BC_CLASS_NO to BC_CLASSES.NO. The two are independent, so
            /// setting one leaves the other unchanged.
            /// </summary>
            public BC_CLASSESRow BC_CLASSESRow { get { return (BC_CLASSESRow)GetParentRow(Table.ParentRelations["FK_BC_UNITS_BC_CLASSES"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_UNITS_BC_CLASSES"]); } }
        }

        [Serializable]
        public partial class BC_FCDataTable : TypedDataTable<BC_FCRow>
        {
            /// <summary>
            /// Same twelve-column layout and composite key as BC_AIN. Its link to BC_PLCS is the
            /// relation named FK_BC_FUS_BC_PLCS.
            /// </summary>
            public BC_FCDataTable() : base("BC_FC", "BC_PLC_NO int*, NO int*, CODE string, TEXT_0 string, TEXT_1 string, TEXT_2 string, COMMENT string, IO_ADRESS string, STATION_ADRESS string, STATION_NAME string, FORMAT string, BC_ENG_UNIT_TEXT string") { }
            protected BC_FCDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_FCRow NewBC_FCRow() { return (BC_FCRow)NewRow(); }
            public void AddBC_FCRow(BC_FCRow row) { Rows.Add(row); }
            public void RemoveBC_FCRow(BC_FCRow row) { Rows.Remove(row); }
            /// <summary>
            /// Positional add in schema order.
            /// </summary>
            public BC_FCRow AddBC_FCRow(int BC_PLC_NO, int NO, string CODE, string TEXT_0, string TEXT_1, string TEXT_2, string COMMENT, string IO_ADRESS, string STATION_ADRESS, string STATION_NAME, string FORMAT, string BC_ENG_UNIT_TEXT) { return AddRowValues(BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FORMAT, BC_ENG_UNIT_TEXT); }
            /// <summary>
            /// Composite lookup by BC_PLC_NO, then NO.
            /// </summary>
            public BC_FCRow FindByBC_PLC_NONO(int BC_PLC_NO, int NO) { return FindRow(BC_PLC_NO, NO); }
        }

        public partial class BC_FCRow : DataRow
        {
            internal BC_FCRow(DataRowBuilder rb) : base(rb) { }
            public int BC_PLC_NO { get { return this.Field<int>("BC_PLC_NO"); } set { this["BC_PLC_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string CODE { get { return this.Field<string>("CODE"); } set { this["CODE"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            public string IO_ADRESS { get { return this.Field<string>("IO_ADRESS"); } set { this["IO_ADRESS"] = value; } }
            public string STATION_ADRESS { get { return this.Field<string>("STATION_ADRESS"); } set { this["STATION_ADRESS"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string FORMAT { get { return this.Field<string>("FORMAT"); } set { this["FORMAT"] = value; } }
            public string BC_ENG_UNIT_TEXT { get { return this.Field<string>("BC_ENG_UNIT_TEXT"); } set { this["BC_ENG_UNIT_TEXT"] = value; } }
            /// <summary>
            /// Uses the FUS-named relation string; it must stay identical to the one registered in
            /// InitClass.
            /// </summary>
            public BC_PLCSRow BC_PLCSRow { get { return (BC_PLCSRow)GetParentRow(Table.ParentRelations["FK_BC_FUS_BC_PLCS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_FUS_BC_PLCS"]); } }
        }

        [Serializable]
        public partial class BC_MODULXDataTable : TypedDataTable<BC_MODULXRow>
        {
            /// <summary>
            /// Same twelve-column layout and composite key as the other IO-style tables under
            /// BC_PLCS.
            /// </summary>
            public BC_MODULXDataTable() : base("BC_MODULX", "BC_PLC_NO int*, NO int*, CODE string, TEXT_0 string, TEXT_1 string, TEXT_2 string, COMMENT string, IO_ADRESS string, STATION_ADRESS string, STATION_NAME string, FORMAT string, BC_ENG_UNIT_TEXT string") { }
            protected BC_MODULXDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_MODULXRow NewBC_MODULXRow() { return (BC_MODULXRow)NewRow(); }
            public void AddBC_MODULXRow(BC_MODULXRow row) { Rows.Add(row); }
            public void RemoveBC_MODULXRow(BC_MODULXRow row) { Rows.Remove(row); }
            /// <summary>
            /// Positional add in schema order.
            /// </summary>
            public BC_MODULXRow AddBC_MODULXRow(int BC_PLC_NO, int NO, string CODE, string TEXT_0, string TEXT_1, string TEXT_2, string COMMENT, string IO_ADRESS, string STATION_ADRESS, string STATION_NAME, string FORMAT, string BC_ENG_UNIT_TEXT) { return AddRowValues(BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FORMAT, BC_ENG_UNIT_TEXT); }
            /// <summary>
            /// Composite lookup by BC_PLC_NO, then NO.
            /// </summary>
            public BC_MODULXRow FindByBC_PLC_NONO(int BC_PLC_NO, int NO) { return FindRow(BC_PLC_NO, NO); }
        }

        public partial class BC_MODULXRow : DataRow
        {
            internal BC_MODULXRow(DataRowBuilder rb) : base(rb) { }
            public int BC_PLC_NO { get { return this.Field<int>("BC_PLC_NO"); } set { this["BC_PLC_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string CODE { get { return this.Field<string>("CODE"); } set { this["CODE"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            public string IO_ADRESS { get { return this.Field<string>("IO_ADRESS"); } set { this["IO_ADRESS"] = value; } }
            public string STATION_ADRESS { get { return this.Field<string>("STATION_ADRESS"); } set { this["STATION_ADRESS"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string FORMAT { get { return this.Field<string>("FORMAT"); } set { this["FORMAT"] = value; } }
            public string BC_ENG_UNIT_TEXT { get { return this.Field<string>("BC_ENG_UNIT_TEXT"); } set { this["BC_ENG_UNIT_TEXT"] = value; } }
            /// <summary>
            /// Resolves through FK_BC_MODULX_BC_PLCS and returns null when no BC_PLCS row matches.
            /// </summary>
            public BC_PLCSRow BC_PLCSRow { get { return (BC_PLCSRow)GetParentRow(Table.ParentRelations["FK_BC_MODULX_BC_PLCS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_MODULX_BC_PLCS"]); } }
        }

        [Serializable]
        public partial class BC_VALUESDataTable : TypedDataTable<BC_VALUESRow>
        {
            /// <summary>
            /// Same twelve columns as BC_AIN. Like BC_COUNTER, its BC_ENG_UNIT_TEXT is also the
            /// child side of a relation to BC_ENG_UNITS.TEXT_0.
            /// </summary>
            public BC_VALUESDataTable() : base("BC_VALUES", "BC_PLC_NO int*, NO int*, CODE string, TEXT_0 string, TEXT_1 string, TEXT_2 string, COMMENT string, IO_ADRESS string, STATION_ADRESS string, STATION_NAME string, FORMAT string, BC_ENG_UNIT_TEXT string") { }
            protected BC_VALUESDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_VALUESRow NewBC_VALUESRow() { return (BC_VALUESRow)NewRow(); }
            public void AddBC_VALUESRow(BC_VALUESRow row) { Rows.Add(row); }
            public void RemoveBC_VALUESRow(BC_VALUESRow row) { Rows.Remove(row); }
            /// <summary>
            /// Positional add in schema order.
            /// </summary>
            public BC_VALUESRow AddBC_VALUESRow(int BC_PLC_NO, int NO, string CODE, string TEXT_0, string TEXT_1, string TEXT_2, string COMMENT, string IO_ADRESS, string STATION_ADRESS, string STATION_NAME, string FORMAT, string BC_ENG_UNIT_TEXT) { return AddRowValues(BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FORMAT, BC_ENG_UNIT_TEXT); }
            /// <summary>
            /// Composite lookup by BC_PLC_NO, then NO.
            /// </summary>
            public BC_VALUESRow FindByBC_PLC_NONO(int BC_PLC_NO, int NO) { return FindRow(BC_PLC_NO, NO); }
        }

        public partial class BC_VALUESRow : DataRow
        {
            internal BC_VALUESRow(DataRowBuilder rb) : base(rb) { }
            public int BC_PLC_NO { get { return this.Field<int>("BC_PLC_NO"); } set { this["BC_PLC_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string CODE { get { return this.Field<string>("CODE"); } set { this["CODE"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            public string IO_ADRESS { get { return this.Field<string>("IO_ADRESS"); } set { this["IO_ADRESS"] = value; } }
            public string STATION_ADRESS { get { return this.Field<string>("STATION_ADRESS"); } set { this["STATION_ADRESS"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string FORMAT { get { return this.Field<string>("FORMAT"); } set { this["FORMAT"] = value; } }
            public string BC_ENG_UNIT_TEXT { get { return this.Field<string>("BC_ENG_UNIT_TEXT"); } set { this["BC_ENG_UNIT_TEXT"] = value; } }
            /// <summary>
            /// Looks up the relation by its spaced name; writing it without the space would find no
            /// relation.
            /// </summary>
            public BC_PLCSRow BC_PLCSRow { get { return (BC_PLCSRow)GetParentRow(Table.ParentRelations["FK_BC VALUES_BC_PLCS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC VALUES_BC_PLCS"]); } }
            /// <summary>
            /// String-key parent lookup on BC_ENG_UNIT_TEXT. It returns null when the text matches
            /// no unit's TEXT_0.
            /// </summary>
            public BC_ENG_UNITSRow BC_ENG_UNITSRow { get { return (BC_ENG_UNITSRow)GetParentRow(Table.ParentRelations["FK_BC_VALUES_BC_ENG_UNITS"]); } set { SetParentRow(value, Table.ParentRelations["FK_BC_VALUES_BC_ENG_UNITS"]); } }
        }

        [Serializable]
        public partial class PROJECT_INFORMATIONDataTable : TypedDataTable<PROJECT_INFORMATIONRow>
        {
            /// <summary>
            /// A key-value table keyed by the string KEY. No relation uses it.
            /// </summary>
            public PROJECT_INFORMATIONDataTable() : base("PROJECT_INFORMATION", "KEY string*, VALUE string") { }
            protected PROJECT_INFORMATIONDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public PROJECT_INFORMATIONRow NewPROJECT_INFORMATIONRow() { return (PROJECT_INFORMATIONRow)NewRow(); }
            public void AddPROJECT_INFORMATIONRow(PROJECT_INFORMATIONRow row) { Rows.Add(row); }
            public void RemovePROJECT_INFORMATIONRow(PROJECT_INFORMATIONRow row) { Rows.Remove(row); }
            /// <summary>
            /// Adds one pair. Adding a KEY that is already present fails when the table has a
            /// primary key on KEY.
            /// </summary>
            public PROJECT_INFORMATIONRow AddPROJECT_INFORMATIONRow(string KEY, string VALUE) { return AddRowValues(KEY, VALUE); }
            /// <summary>
            /// String key lookup under the table's case rules.
            /// </summary>
            public PROJECT_INFORMATIONRow FindByKEY(string KEY) { return FindRow(KEY); }
        }

        public partial class PROJECT_INFORMATIONRow : DataRow
        {
            internal PROJECT_INFORMATIONRow(DataRowBuilder rb) : base(rb) { }
            public string KEY { get { return this.Field<string>("KEY"); } set { this["KEY"] = value; } }
            /// <summary>
            /// Returns null when VALUE is DBNull, because it is a string column.
            /// </summary>
            public string VALUE { get { return this.Field<string>("VALUE"); } set { this["VALUE"] = value; } }
        }

        [Serializable]
        public partial class BC_MMDataTable : TypedDataTable<BC_MMRow>
        {
            /// <summary>
            /// Same twelve-column layout and composite key as BC_AIN. It hangs off BC_PLCS through
            /// the relation named BC_PLCS_BC_MM.
            /// </summary>
            public BC_MMDataTable() : base("BC_MM", "BC_PLC_NO int*, NO int*, CODE string, TEXT_0 string, TEXT_1 string, TEXT_2 string, COMMENT string, IO_ADRESS string, STATION_ADRESS string, STATION_NAME string, FORMAT string, BC_ENG_UNIT_TEXT string") { }
            protected BC_MMDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_MMRow NewBC_MMRow() { return (BC_MMRow)NewRow(); }
            public void AddBC_MMRow(BC_MMRow row) { Rows.Add(row); }
            public void RemoveBC_MMRow(BC_MMRow row) { Rows.Remove(row); }
            /// <summary>
            /// Positional add in schema order.
            /// </summary>
            public BC_MMRow AddBC_MMRow(int BC_PLC_NO, int NO, string CODE, string TEXT_0, string TEXT_1, string TEXT_2, string COMMENT, string IO_ADRESS, string STATION_ADRESS, string STATION_NAME, string FORMAT, string BC_ENG_UNIT_TEXT) { return AddRowValues(BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FORMAT, BC_ENG_UNIT_TEXT); }
            /// <summary>
            /// Composite lookup by BC_PLC_NO, then NO.
            /// </summary>
            public BC_MMRow FindByBC_PLC_NONO(int BC_PLC_NO, int NO) { return FindRow(BC_PLC_NO, NO); }
        }

        public partial class BC_MMRow : DataRow
        {
            internal BC_MMRow(DataRowBuilder rb) : base(rb) { }
            public int BC_PLC_NO { get { return this.Field<int>("BC_PLC_NO"); } set { this["BC_PLC_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string CODE { get { return this.Field<string>("CODE"); } set { this["CODE"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            public string IO_ADRESS { get { return this.Field<string>("IO_ADRESS"); } set { this["IO_ADRESS"] = value; } }
            public string STATION_ADRESS { get { return this.Field<string>("STATION_ADRESS"); } set { this["STATION_ADRESS"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string FORMAT { get { return this.Field<string>("FORMAT"); } set { this["FORMAT"] = value; } }
            public string BC_ENG_UNIT_TEXT { get { return this.Field<string>("BC_ENG_UNIT_TEXT"); } set { this["BC_ENG_UNIT_TEXT"] = value; } }
            /// <summary>
            /// Uses the relation name without an FK_ prefix and returns null when no BC_PLCS row
            /// has NO = BC_PLC_NO.
            /// </summary>
            public BC_PLCSRow BC_PLCSRow { get { return (BC_PLCSRow)GetParentRow(Table.ParentRelations["BC_PLCS_BC_MM"]); } set { SetParentRow(value, Table.ParentRelations["BC_PLCS_BC_MM"]); } }
        }

        [Serializable]
        public partial class BC_STATIONSDataTable : TypedDataTable<BC_STATIONSRow>
        {
            /// <summary>
            /// Keyed by ID. No relation uses this table, so its STATION_NAME and STATION_ADRESS are
            /// not joined to the same-named string columns on the IO tables.
            /// </summary>
            public BC_STATIONSDataTable() : base("BC_STATIONS", "ID int*, STATION_MASTER_NO int, STATION_NAME string, STATION_ADRESS string") { }
            protected BC_STATIONSDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_STATIONSRow NewBC_STATIONSRow() { return (BC_STATIONSRow)NewRow(); }
            public void AddBC_STATIONSRow(BC_STATIONSRow row) { Rows.Add(row); }
            public void RemoveBC_STATIONSRow(BC_STATIONSRow row) { Rows.Remove(row); }
            /// <summary>
            /// Values follow the order ID, STATION_MASTER_NO, then the two strings.
            /// </summary>
            public BC_STATIONSRow AddBC_STATIONSRow(int ID, int STATION_MASTER_NO, string STATION_NAME, string STATION_ADRESS) { return AddRowValues(ID, STATION_MASTER_NO, STATION_NAME, STATION_ADRESS); }
            /// <summary>
            /// Finds a station by ID.
            /// </summary>
            public BC_STATIONSRow FindByID(int ID) { return FindRow(ID); }
        }

        public partial class BC_STATIONSRow : DataRow
        {
            internal BC_STATIONSRow(DataRowBuilder rb) : base(rb) { }
            public int ID { get { return this.Field<int>("ID"); } set { this["ID"] = value; } }
            /// <summary>
            /// An int column; reading it while it is DBNull throws.
            /// </summary>
            public int STATION_MASTER_NO { get { return this.Field<int>("STATION_MASTER_NO"); } set { this["STATION_MASTER_NO"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string STATION_ADRESS { get { return this.Field<string>("STATION_ADRESS"); } set { this["STATION_ADRESS"] = value; } }
        }

        [Serializable]
        public partial class BC_VERSIONDataTable : TypedDataTable<BC_VERSIONRow>
        {
            /// <summary>
            /// Keyed by the string VERSION, with a DATE column mapped to DateTime. No relation uses
            /// it.
            /// </summary>
            public BC_VERSIONDataTable() : base("BC_VERSION", "VERSION string*, DATE date") { }
            protected BC_VERSIONDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_VERSIONRow NewBC_VERSIONRow() { return (BC_VERSIONRow)NewRow(); }
            public void AddBC_VERSIONRow(BC_VERSIONRow row) { Rows.Add(row); }
            public void RemoveBC_VERSIONRow(BC_VERSIONRow row) { Rows.Remove(row); }
            /// <summary>
            /// Takes a non-nullable DateTime, so every row added this way has a date.
            /// </summary>
            public BC_VERSIONRow AddBC_VERSIONRow(string VERSION, DateTime DATE) { return AddRowValues(VERSION, DATE); }
            /// <summary>
            /// String key lookup; how "1.0" and "1.00" compare follows the string comparison, not
            /// numeric equality.
            /// </summary>
            public BC_VERSIONRow FindByVERSION(string VERSION) { return FindRow(VERSION); }
        }

        public partial class BC_VERSIONRow : DataRow
        {
            internal BC_VERSIONRow(DataRowBuilder rb) : base(rb) { }
            public string VERSION { get { return this.Field<string>("VERSION"); } set { this["VERSION"] = value; } }
            /// <summary>
            /// Field&lt;DateTime&gt; throws when DATE is DBNull.
            /// </summary>
            public DateTime DATE { get { return this.Field<DateTime>("DATE"); } set { this["DATE"] = value; } }
        }

        [Serializable]
        public partial class BC_POLYGONDataTable : TypedDataTable<BC_POLYGONRow>
        {
            /// <summary>
            /// Same twelve-column layout and composite key as BC_AIN. It links to BC_PLCS through
            /// the relation named BC_PLCS_BC_POLYGON.
            /// </summary>
            public BC_POLYGONDataTable() : base("BC_POLYGON", "BC_PLC_NO int*, NO int*, CODE string, TEXT_0 string, TEXT_1 string, TEXT_2 string, COMMENT string, IO_ADRESS string, STATION_ADRESS string, STATION_NAME string, FORMAT string, BC_ENG_UNIT_TEXT string") { }
            protected BC_POLYGONDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_POLYGONRow NewBC_POLYGONRow() { return (BC_POLYGONRow)NewRow(); }
            public void AddBC_POLYGONRow(BC_POLYGONRow row) { Rows.Add(row); }
            public void RemoveBC_POLYGONRow(BC_POLYGONRow row) { Rows.Remove(row); }
            /// <summary>
            /// Positional add in schema order.
            /// </summary>
            public BC_POLYGONRow AddBC_POLYGONRow(int BC_PLC_NO, int NO, string CODE, string TEXT_0, string TEXT_1, string TEXT_2, string COMMENT, string IO_ADRESS, string STATION_ADRESS, string STATION_NAME, string FORMAT, string BC_ENG_UNIT_TEXT) { return AddRowValues(BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FORMAT, BC_ENG_UNIT_TEXT); }
            /// <summary>
            /// Composite lookup by BC_PLC_NO, then NO.
            /// </summary>
            public BC_POLYGONRow FindByBC_PLC_NONO(int BC_PLC_NO, int NO) { return FindRow(BC_PLC_NO, NO); }
        }

        public partial class BC_POLYGONRow : DataRow
        {
            internal BC_POLYGONRow(DataRowBuilder rb) : base(rb) { }
            public int BC_PLC_NO { get { return this.Field<int>("BC_PLC_NO"); } set { this["BC_PLC_NO"] = value; } }
            public int NO { get { return this.Field<int>("NO"); } set { this["NO"] = value; } }
            public string CODE { get { return this.Field<string>("CODE"); } set { this["CODE"] = value; } }
            public string TEXT_0 { get { return this.Field<string>("TEXT_0"); } set { this["TEXT_0"] = value; } }
            public string TEXT_1 { get { return this.Field<string>("TEXT_1"); } set { this["TEXT_1"] = value; } }
            public string TEXT_2 { get { return this.Field<string>("TEXT_2"); } set { this["TEXT_2"] = value; } }
            public string COMMENT { get { return this.Field<string>("COMMENT"); } set { this["COMMENT"] = value; } }
            public string IO_ADRESS { get { return this.Field<string>("IO_ADRESS"); } set { this["IO_ADRESS"] = value; } }
            public string STATION_ADRESS { get { return this.Field<string>("STATION_ADRESS"); } set { this["STATION_ADRESS"] = value; } }
            public string STATION_NAME { get { return this.Field<string>("STATION_NAME"); } set { this["STATION_NAME"] = value; } }
            public string FORMAT { get { return this.Field<string>("FORMAT"); } set { this["FORMAT"] = value; } }
            public string BC_ENG_UNIT_TEXT { get { return this.Field<string>("BC_ENG_UNIT_TEXT"); } set { this["BC_ENG_UNIT_TEXT"] = value; } }
            /// <summary>
            /// Uses the relation name without an FK_ prefix and returns null when the controller
            /// row is absent.
            /// </summary>
            public BC_PLCSRow BC_PLCSRow { get { return (BC_PLCSRow)GetParentRow(Table.ParentRelations["BC_PLCS_BC_POLYGON"]); } set { SetParentRow(value, Table.ParentRelations["BC_PLCS_BC_POLYGON"]); } }
        }

        [Serializable]
        public partial class BC_UNIT_CMDataTable : TypedDataTable<BC_UNIT_CMRow>
        {
            /// <summary>
            /// All five columns are starred, so the whole row forms the lookup key. No relation in
            /// InitClass references this table, so any link from it to other tables has to be
            /// resolved by explicit lookups.
            /// </summary>
            public BC_UNIT_CMDataTable() : base("BC_UNIT_CM", "UNIT_PLC_NO int*, UNIT_NO int*, MOD_PLC_NO int*, MOD_NO int*, MOD_TYPE string*") { }
            protected BC_UNIT_CMDataTable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context) : base(info, context) { }
            public BC_UNIT_CMRow NewBC_UNIT_CMRow() { return (BC_UNIT_CMRow)NewRow(); }
            public void AddBC_UNIT_CMRow(BC_UNIT_CMRow row) { Rows.Add(row); }
            public void RemoveBC_UNIT_CMRow(BC_UNIT_CMRow row) { Rows.Remove(row); }
            /// <summary>
            /// Four ints then one string, by position. UNIT_* and MOD_* pairs swapped by mistake
            /// still add without error.
            /// </summary>
            public BC_UNIT_CMRow AddBC_UNIT_CMRow(int UNIT_PLC_NO, int UNIT_NO, int MOD_PLC_NO, int MOD_NO, string MOD_TYPE) { return AddRowValues(UNIT_PLC_NO, UNIT_NO, MOD_PLC_NO, MOD_NO, MOD_TYPE); }
            /// <summary>
            /// Needs all five values in schema order. For example, (1, 3, 2, 8, t) finds only the
            /// row holding exactly those five values, and there is no lookup by a partial key.
            /// </summary>
            public BC_UNIT_CMRow FindByUNIT_PLC_NOUNIT_NOMOD_PLC_NOMOD_NOMOD_TYPE(int UNIT_PLC_NO, int UNIT_NO, int MOD_PLC_NO, int MOD_NO, string MOD_TYPE) { return FindRow(UNIT_PLC_NO, UNIT_NO, MOD_PLC_NO, MOD_NO, MOD_TYPE); }
        }

        public partial class BC_UNIT_CMRow : DataRow
        {
            internal BC_UNIT_CMRow(DataRowBuilder rb) : base(rb) { }
            public int UNIT_PLC_NO { get { return this.Field<int>("UNIT_PLC_NO"); } set { this["UNIT_PLC_NO"] = value; } }
            public int UNIT_NO { get { return this.Field<int>("UNIT_NO"); } set { this["UNIT_NO"] = value; } }
            public int MOD_PLC_NO { get { return this.Field<int>("MOD_PLC_NO"); } set { this["MOD_PLC_NO"] = value; } }
            public int MOD_NO { get { return this.Field<int>("MOD_NO"); } set { this["MOD_NO"] = value; } }
            /// <summary>
            /// A string key part: it returns null when DBNull, and comparisons follow the table's
            /// case rules.
            /// </summary>
            public string MOD_TYPE { get { return this.Field<string>("MOD_TYPE"); } set { this["MOD_TYPE"] = value; } }
        }

    }
}
