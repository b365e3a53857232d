/*
 * Extends the typed configuration data set with validation, numbering helpers and recipe version
 * tracking, alongside part of the generated BC_ACT table class. The column and row change handlers
 * check values against MIN_VAL/MAX_VAL, against maxima stored in BC_LIMITS rows looked up by
 * number, and against uniqueness of NO within a parent, throwing BatchConfigLimitException or
 * BatchConfigInconsistencyException on failure. LimitValidationDisabled and
 * ConsistencyValidationDisabled switch those checks off, and a limit whose BC_LIMITS row is
 * missing is not enforced. The lookup helpers build DataTable.Select filters from numbers and
 * derive the next free number as the maximum plus one. Once enabled, recipe change tracking stamps
 * each changed recipe and its text once per tracking session.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Microsoft.VisualBasic;

namespace SeldaRio.BatchXpert.DataBase {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class BatchConfigDataSet
    {
        [global::System.Serializable()]
        [global::System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")]
        public partial class BC_ACTDataTable : global::System.Data.TypedTableBase<BC_ACTRow>
        {

            /// <summary>
            /// InitClass runs between BeginInit and EndInit, so the table's columns are set up as a
            /// single initialisation.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public BC_ACTDataTable()
            {
                this.TableName = "BC_ACT";
                this.BeginInit();
                this.InitClass();
                this.EndInit();
            }

            /// <summary>
            /// The source table must belong to a DataSet, because that set's settings are read.
            /// CaseSensitive, Locale and Namespace are copied only where they differ from it, and
            /// otherwise come from the set this table joins.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            internal BC_ACTDataTable(global::System.Data.DataTable table)
            {
                this.TableName = table.TableName;
                if ((table.CaseSensitive != table.DataSet.CaseSensitive))
                    this.CaseSensitive = table.CaseSensitive;
                if ((table.Locale.ToString() != table.DataSet.Locale.ToString()))
                    this.Locale = table.Locale;
                if ((table.Namespace != table.DataSet.Namespace))
                    this.Namespace = table.Namespace;
                this.Prefix = table.Prefix;
                this.MinimumCapacity = table.MinimumCapacity;
            }

            /// <summary>
            /// The base constructor restores the serialised content; InitVars then binds the column
            /// fields to the restored columns.
            /// </summary>
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            protected BC_ACTDataTable(global::System.Runtime.Serialization.SerializationInfo info, global::System.Runtime.Serialization.StreamingContext context) : 
                    base(info, context)
            {
                this.InitVars();
            }

            /// <summary>
            /// Each field holds one column of the table and is exposed through the matching
            /// ...Column property.
            /// </summary>
            private global::System.Data.DataColumn columnBC_PLC_NO;
            
            private global::System.Data.DataColumn columnNO;
            
            private global::System.Data.DataColumn columnCODE;
            
            private global::System.Data.DataColumn columnTEXT_0;
            
            private global::System.Data.DataColumn columnTEXT_1;
            
            private global::System.Data.DataColumn columnTEXT_2;
            
            private global::System.Data.DataColumn columnMAINT_SW;
            
            private global::System.Data.DataColumn columnMAINT_RUNTIME;
            
            private global::System.Data.DataColumn columnMAINT_SW_VAL;
            
            private global::System.Data.DataColumn columnMAINT_RUNTIME_VAL;
            
            private global::System.Data.DataColumn columnCOMMENT;
            
            private global::System.Data.DataColumn columnIO_ADRESS;
            
            private global::System.Data.DataColumn columnSTATION_ADRESS;
            
            private global::System.Data.DataColumn columnSTATION_NAME;
            
            private global::System.Data.DataColumn columnFBA1_IO_ADRESS;
            
            private global::System.Data.DataColumn columnFBA2_IO_ADRESS;
            
            private global::System.Data.DataColumn columnIO_TYPE;
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn BC_PLC_NOColumn
            {
                get
                {
                    return this.columnBC_PLC_NO;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn NOColumn
            {
                get
                {
                    return this.columnNO;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn CODEColumn
            {
                get
                {
                    return this.columnCODE;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn TEXT_0Column
            {
                get
                {
                    return this.columnTEXT_0;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn TEXT_1Column
            {
                get
                {
                    return this.columnTEXT_1;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn TEXT_2Column
            {
                get
                {
                    return this.columnTEXT_2;
                }
            }
            
            [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
            [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
            public global::System.Data.DataColumn MAINT_SWColumn
            {
                get
                {
                    return this.columnMAINT_SW;
                }
            }
            
            [global::System.Diagnostics.DebuggerBrowsableAttribute(global::System.Diagnostics.DebuggerBrowsableState.Never)]
            private BC_ACTRowChangeEventHandler BC_ACTRowChangingEvent;

            [global::System.Diagnostics.DebuggerBrowsableAttribute(global::System.Diagnostics.DebuggerBrowsableState.Never)]
            private BC_ACTRowChangeEventHandler BC_ACTRowChangedEvent;

            [global::System.Diagnostics.DebuggerBrowsableAttribute(global::System.Diagnostics.DebuggerBrowsableState.Never)]
            private BC_ACTRowChangeEventHandler BC_ACTRowDeletingEvent;

            [global::System.Diagnostics.DebuggerBrowsableAttribute(global::System.Diagnostics.DebuggerBrowsableState.Never)]
            private BC_ACTRowChangeEventHandler BC_ACTRowDeletedEvent;
        }

        /// <summary>
        /// For a parameter, VAL is checked against the same row's MIN_VAL and MAX_VAL. Example:
        /// MIN_VAL 0, MAX_VAL 100 and VAL 150 throw the ValMax text carrying 100.
        /// </summary>
        private void BC_PARAMS_ColumnChanged(object sender, System.Data.DataColumnChangeEventArgs e)
        {
            // A null column name becomes "", which matches no case.
            switch ((e.Column.ColumnName ?? ""))
            {
                case "VAL":
                    {
                        if (LimitValidationDisabled)
                            return;

                        // Parameters of the enumeration and material types are not range-checked.
                        switch ((EnumParameterType)Convert.ToInt32(e.Row["BC_PARAM_TYPE"]))
                        {
                            case EnumParameterType.Enumeration:
                            case EnumParameterType.MaterialType:
                            case EnumParameterType.Material:

                                return;
                        }

                        if (Convert.ToDouble(e.Row["VAL"]) < Convert.ToDouble(e.Row["MIN_VAL"]))
                            throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigLimitException(string.Format(this.GetLocalizedText("BC_STEP_SETPOINTS.ValMin"), e.Row["MIN_VAL"]));
                        if (Convert.ToDouble(e.Row["VAL"]) > Convert.ToDouble(e.Row["MAX_VAL"]))
                            throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigLimitException(string.Format(this.GetLocalizedText("BC_STEP_SETPOINTS.ValMax"), e.Row["MAX_VAL"]));

                        break;
                    }
                // NO must be unique among the parameters of the same BC_PHASE_ID.
                case "NO":
                    {
                        if (ConsistencyValidationDisabled)
                            return;

                        var row = (BC_PARAMSRow)e.Row;
                        try
                        {
                            CheckUniqueNo(this.BC_PARAMS, row, "BC_PHASE_ID");
                        }
                        catch (SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigInconsistencyException ex)
                        {
                            // The message names the phase and its class; the class is shown by the
                            // TEXT_0 of its BC_CLASSES row, or by its number when no row has it.
                            var rows = BC_CLASSES.Select(string.Format("NO = {0}", row.BC_PHASESRow.BC_CLASS_NO));
                            string cls;
                            if (rows.Length > 0)
                            {
                                cls = Convert.ToString(rows[0]["TEXT_0"]);
                            }
                            else
                            {
                                cls = row.BC_PHASESRow.BC_CLASS_NO.ToString();
                            }
                            // The original exception is kept as the inner exception; the throw
                            // from this catch block is not caught by the catch below it.
                            throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigInconsistencyException(string.Format(this.GetLocalizedText("BC_PARAMS.NotUnique"), row.NO, row.BC_PHASESRow.TEXT_0, cls), ex);

                        }
                        catch (Exception ex)
                        {
                            // Any other failure is logged at debug level and rethrown with its
                            // stack intact.
                            Log.Debug("Failed while Changing an row from '{0}' with error: {1}", new object[] { e.Row.Table.TableName, ex });
                            throw;
                        }

                        break;
                    }
            }
        }

        /// <summary>
        /// A step setpoint's VAL is checked against MIN_VAL/MAX_VAL of the parameter its
        /// BC_PARAM_ID refers to.
        /// </summary>
        private void BC_STEP_SETPOINTS_ColumnChanged(object sender, System.Data.DataColumnChangeEventArgs e)
        {
            try
            {
                if (e.Column.ColumnName == "VAL")
                {
                    if (LimitValidationDisabled)
                        return;

                    var paraRow = this.BC_PARAMS.FindByID(Convert.ToInt32(e.Row["BC_PARAM_ID"]));
                    // A setpoint whose parameter cannot be found is not checked.
                    if (paraRow == null)
                        return;

                    switch ((EnumParameterType)Convert.ToInt32(paraRow["BC_PARAM_TYPE"]))
                    {
                        case EnumParameterType.Enumeration:
                        case EnumParameterType.MaterialType:
                        case EnumParameterType.Material:

                            return;
                    }


                    if (Convert.ToDouble(e.Row["VAL"]) < Convert.ToDouble(paraRow["MIN_VAL"]))
                        throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigLimitException(string.Format(this.GetLocalizedText("BC_STEP_SETPOINTS.ValMin"), paraRow["MIN_VAL"]));
                    if (Convert.ToDouble(e.Row["VAL"]) > Convert.ToDouble(paraRow["MAX_VAL"]))
                        throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigLimitException(string.Format(this.GetLocalizedText("BC_STEP_SETPOINTS.ValMax"), paraRow["MAX_VAL"]));
                }
            }
            catch (Exception ex)
            {
                // The limit exceptions thrown above also pass through here, are logged and
                // rethrown.
                Log.Debug("Failed while Changing an row from '{0}' with error: {1}", new object[] { e.Row.Table.TableName, ex });
                throw;
            }
        }

        /// <summary>
        /// Checks NO when it changes: a minimum of 0, or -1 for step phases, and then a maximum
        /// taken from the BC_LIMITS row whose number depends on the table.
        /// </summary>
        private void GenericLimitCheck_ColumnChanged(object sender, System.Data.DataColumnChangeEventArgs e)
        {
            if (LimitValidationDisabled)
                return;

            switch (e.Column.ColumnName ?? "")
            {
                case "NO":
                    {
                        // sender is the table that raised the event and is compared by reference.
                        if (sender != BC_STEP_PHASES)
                            CheckMinNo(e.Row, 0);
                        else
                            CheckMinNo(e.Row, -1);

                        // The first branch matching the table decides the limit number. For
                        // BC_PARAMS, the number of parameters in the row's phase is compared with
                        // the limit instead of NO. Example: in BC_AREAS, NO 5 against a LIMIT of 3
                        // throws.
                        if (sender == BC_AREAS)
                            CheckMaxNo(e.Row, 1);
                        else if (sender == BC_CLASSES)
                            CheckMaxNo(e.Row, 2);
                        else if (sender == BC_UNITS)
                            CheckMaxNo(e.Row, 3);
                        else if (sender == BC_STEP_PHASES)
                            CheckMaxNo(e.Row, 4);
                        else if (sender == BC_PHASES)
                            CheckMaxNo(e.Row, 5);
                        else if (sender == BC_PARAMS)
                            CheckMaxCount(this.BC_PARAMS.Select("BC_PHASE_ID = " + e.Row["BC_PHASE_ID"]), 6);
                        else if (sender == BC_PROPERTIES)
                            CheckMaxNo(e.Row, 7);
                        else if (sender == BC_PARAMS)
                            CheckMaxNo(e.Row, 8);
                        
                        break;
                    }
            }
        }


        /// <summary>
        /// Only added rows count. The row count is compared using &gt;, so with a LIMIT of 20 the
        /// twentieth unit passes and a twenty-first throws.
        /// </summary>
        private void BC_UNITS_MaxCountCheck(object sender, System.Data.DataRowChangeEventArgs e)
        {
            if (LimitValidationDisabled)
                return;

            if (e.Action == System.Data.DataRowAction.Add)
            {
                // With no limit row, the number of units is not limited.
                var limit = this.BC_LIMITS.FindByNO(9);
                if (limit == null)
                    return;

                if (BC_UNITS.Rows.Count > limit.LIMIT)
                    throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigLimitException(string.Format(this.GetLocalizedText("BC_UNITS.MaxCount"), limit.LIMIT));

            }
        }

        private void BC_UNITS_RowDeleted(object sender, System.Data.DataRowChangeEventArgs e)
        {
            // The Original version is read because the current values of a deleted row cannot be
            // read; every BC_UNIT_CM row of that unit is deleted with it.
            foreach (var row in BC_UNIT_CM.Select(string.Format("UNIT_PLC_NO = {0} AND UNIT_NO = {1}", e.Row["BC_PLC_NO", System.Data.DataRowVersion.Original], e.Row["NO", System.Data.DataRowVersion.Original])))
            {
                row.Delete();
            }
        }

        /// <summary>
        /// Same pattern as for units, counting areas against limit row 11.
        /// </summary>
        private void BC_AREAS_MaxCountCheck(object sender, System.Data.DataRowChangeEventArgs e)
        {
            if (LimitValidationDisabled)
                return;

            if (e.Action == System.Data.DataRowAction.Add)
            {
                var limit = this.BC_LIMITS.FindByNO(11);
                if (limit == null)
                    return;

                if (BC_AREAS.Rows.Count > limit.LIMIT)
                    throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigLimitException(string.Format(this.GetLocalizedText("BC_AREAS.MaxCount"), limit.LIMIT));

            }
        }

        /// <summary>
        /// Same pattern, counting PLCs against limit row 10.
        /// </summary>
        private void BC_PLCS_MaxCountCheck(object sender, System.Data.DataRowChangeEventArgs e)
        {
            if (LimitValidationDisabled)
                return;

            if (e.Action == System.Data.DataRowAction.Add)
            {
                var limit = this.BC_LIMITS.FindByNO(10);
                if (limit == null)
                    return;

                if (BC_PLCS.Rows.Count > limit.LIMIT)
                    throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigLimitException(string.Format(this.GetLocalizedText("BC_PLCS.MaxCount"), limit.LIMIT));

            }
        }

        #region generic Checks

        /// <summary>
        /// Throws only when the row count exceeds LIMIT; a count equal to the limit passes.
        /// </summary>
        private void CheckMaxCount(System.Data.DataRow[] rows, int limitno)
        {
            var row = this.BC_LIMITS.FindByNO(limitno);
            if (row == null)
                return;


            if (Convert.ToInt32(row["LIMIT"]) < rows.Length)
                throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigLimitException(string.Format(this.GetLocalizedText("BC_PHASES.MaxParamCount"), row["LIMIT"]));
        }

        /// <summary>
        /// NO equal to LIMIT passes, and only a greater NO throws.
        /// </summary>
        private void CheckMaxNo(System.Data.DataRow row, int limitno)
        {
            var limit_row = this.BC_LIMITS.FindByNO(limitno);
            if (limit_row == null)
                return;

            if (Convert.ToInt32(limit_row["LIMIT"]) < Convert.ToInt32(row["NO"]))
                throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigLimitException(string.Format(this.GetLocalizedText("BC_STEP_SETPOINTS.ValMax"), limit_row["LIMIT"]));
        }

        /// <summary>
        /// The minimum is inclusive, so NO equal to min passes.
        /// </summary>
        private void CheckMinNo(System.Data.DataRow row, int min)
        {
            if (Convert.ToInt32(row["NO"]) < min)
                throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigLimitException(string.Format(this.GetLocalizedText("BC_STEP_SETPOINTS.ValMin"), min));
        }

        /// <summary>
        /// An empty table and a detached row, one not yet in the table, are skipped. The row's
        /// value of foreignkeyfield is formatted into the filter so that only its siblings are
        /// compared; passing "" compares against the whole table.
        /// </summary>
        private void CheckUniqueNo(System.Data.DataTable table, System.Data.DataRow row, string foreignkeyfield)
        {
            if (table.Rows.Count == 0)
                return;

            if (row.RowState == DataRowState.Detached)
                return;

            DataRow[] allrows;
            if (foreignkeyfield != "")
                allrows = table.Select(String.Format("{0} = {1}", foreignkeyfield, row[foreignkeyfield]), "NO");
            else
                allrows = table.Select();

            // The row itself is excluded by reference, so its own NO is not a clash.
            if (!IsUniqueNumber(allrows, row))
                throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigInconsistencyException(string.Format(this.GetLocalizedText("ErrUnique"), row["NO"]));

        }
        #endregion

        #region functions
        /// <summary>
        /// Each existence check formats the numbers into a Select filter and counts the matching
        /// rows.
        /// </summary>
        public bool PropertyNoExists(int classNo, int PropertyNo)
        {
            return BC_PROPERTIES.Select(string.Format("BC_CLASS_NO = {0} AND NO = {1}", classNo, PropertyNo)).Length > 0;
        }

        public bool PhaseNoExists(int classNo, int PhaseNo)
        {
            return BC_PHASES.Select(string.Format("BC_CLASS_NO = {0} AND NO = {1}", classNo, PhaseNo)).Length > 0;
        }

        public bool RecipeNoExists(int classNo, int RecipeNo)
        {
            return BC_RECIPES.Select(string.Format("BC_CLASS_NO = {0} AND BC_RECIPE_NO = {1}", classNo, RecipeNo)).Length > 0;
        }

        public bool ParameterNoExists(int PhaseID, int ParamNo)
        {
            return this.BC_PARAMS.Select(string.Format("BC_PHASE_ID = {0} AND NO = {1}", PhaseID, ParamNo)).Length > 0;
        }

        public bool ParameterNoExists(int classNo, int PhaseNo, int ParamNo)
        {
            // The cast relies on the typed table creating its row arrays as BC_PHASESRow[].
            BC_PHASESRow[] phase = (BC_PHASESRow[])this.BC_PHASES.Select(string.Format("BC_CLASS_NO = {0} AND NO = {1}", classNo, PhaseNo));
            if (phase.Length == 0)
                return false;

            // When several phases match, the first one is used.
            return ParameterNoExists(phase[0].ID, ParamNo);
        }

        public int GetNextPhaseNo(int ClassNo)
        {
            // The next number is the highest NO plus one, or 1 when the class has no phases; for
            // NO 1, 2 and 5 it is 6, so gaps are not filled.
            int? maxNo = GetMaxValue(BC_PHASES.Select(string.Format("BC_CLASS_NO = {0}", ClassNo)), "NO");
            return (maxNo ?? 0) + 1;
        }

        public int GetNextParameterNo(int PhaseID)
        {
            BC_PHASESRow[] phase = (BC_PHASESRow[])this.BC_PHASES.Select(string.Format("ID = {0} ", PhaseID));
            // An unknown phase ID throws KeyNotFoundException instead of returning a number.
            if (phase.Length == 0)
                throw new KeyNotFoundException(string.Format(this.GetLocalizedText("BC_PHASES.NotExists2"), PhaseID));
            int? maxNo = GetMaxValue((DataRow[])phase[0].GetBC_PARAMSRows(), "NO");
            return (maxNo ?? 0) + 1;
        }

        public int GetNextParameterNo(int ClassNo, int PhaseNo)
        {
            BC_PHASESRow[] phase = (BC_PHASESRow[])this.BC_PHASES.Select(string.Format("BC_CLASS_NO = {0} AND NO = {1}", ClassNo, PhaseNo));
            if (phase.Length == 0)
                throw new KeyNotFoundException(string.Format(this.GetLocalizedText("BC_PHASES.NotExists"), PhaseNo, ClassNo));
            // Duplicate phase numbers are only logged, and the first phase found supplies the
            // parameters.
            if (phase.Length > 1)
                Log.Warning(string.Format("There where more than one Phase with Phase No {0} for Class {1}", PhaseNo, ClassNo));
            int? maxNo = GetMaxValue((DataRow[])phase[0].GetBC_PARAMSRows(), "NO");
            return (maxNo ?? 0) + 1;
        }

        public bool StepSetpointExists(int StepID, int ParamID)
        {
            return BC_STEP_SETPOINTS.Select(string.Format("BC_STEP_PHASE_ID='{0}' AND BC_PARAM_ID='{1}'", StepID, ParamID)).Length > 0;
        }

        /// <summary>
        /// MAX over an empty table yields DBNull, which gives the first ID, 1.
        /// </summary>
        private int GetNextID(System.Data.DataTable Table, string IdColumn)
        {
            var maxid = Table.Compute(string.Format("MAX({0})", IdColumn), "");

            if (maxid == null)
                return 1;

            if (maxid is System.DBNull)
                return 1;

            return Convert.ToInt32(maxid) + 1;
        }

        /// <summary>
        /// Returns null when there are no rows; a DBNull in the field throws in Convert.ToInt32.
        /// </summary>
        public static Int32? GetMaxValue(System.Data.DataRow[] rows, string fieldName)
        {
            Int32? maxVal = null;
            foreach (var row in rows)
            {
                var current = Convert.ToInt32(row[fieldName]);

                if (maxVal == null || current > maxVal)
                    maxVal = current;
            }
            return maxVal;
        }

        public static Int32? GetMaxValue(System.Data.DataTable table, string fieldName)
        {
            var maxVal = GetMaxValue(table.Select(), fieldName);
            return maxVal;
        }

        /// <summary>
        /// True when no row carries no, which includes an empty array.
        /// </summary>
        public static bool IsUniqueNumber(System.Data.DataRow[] rows, int no)
        {
            foreach (var row in rows)
            {
                if (Convert.ToInt32(row["NO"]) == no)
                    return false;
            }
            return true;
        }

        /// <summary>
        /// Compares NO with every other row, skipping the passed row itself by reference.
        /// </summary>
        public static bool IsUniqueNumber(System.Data.DataRow[] rows, System.Data.DataRow row)
        {
            foreach (DataRow r in rows)
            {
                if (r != row && Convert.ToInt32(r["NO"]) == Convert.ToInt32(row["NO"]))
                    return false;
            }
            return true;

        }
        #endregion

        /// <summary>
        /// Calling Enable again without Disable adds the handlers a second time; ChangedRecipes
        /// still limits each recipe to one version bump.
        /// </summary>
        internal void EnableRecipeChangeTracking()
        {
            this.BC_STEP_SETPOINTS.ColumnChanged += BC_STEP_SETPOINTS_RowChanged;
            this.BC_STEP_PHASES.ColumnChanged += BC_STEP_PHASES_RowChanged;
        }

        internal void DisableRecipeChangeTracking()
        {
            this.BC_STEP_SETPOINTS.ColumnChanged -= BC_STEP_SETPOINTS_RowChanged;
            this.BC_STEP_PHASES.ColumnChanged -= BC_STEP_PHASES_RowChanged;
            // Clearing the marks lets the next tracking session bump the same recipes again.
            this.ChangedRecipeTexts.Clear();
            this.ChangedRecipes.Clear();
        }

        /// <summary>
        /// Only a VAL change counts, and it counts as a minor change. Any exception, such as one
        /// from a setpoint without a parent step phase or recipe, is swallowed, and the change goes
        /// untracked.
        /// </summary>
        private void BC_STEP_SETPOINTS_RowChanged(object sendera, DataColumnChangeEventArgs e)
        {

            try
            {
                if (e.Column.ColumnName == "VAL")
                {
                    var row = (BC_STEP_SETPOINTSRow)e.Row;
                    this.RecipeChanged(row.BC_STEP_PHASESRow.BC_RECIPESRow, false);
                }
            }
            catch (Exception)
            {

            }
        }

        private void BC_STEP_PHASES_RowChanged(object sendera, DataColumnChangeEventArgs e)
        {
            try
            {
                BC_STEP_PHASESRow row = (BC_STEP_PHASESRow)e.Row;
                // Any column change of a step phase counts as a major change of its recipe.
                this.RecipeChanged(row.BC_RECIPESRow, true);
            }
            catch (Exception)
            {

            }
        }

        private void RecipeChanged(BC_RECIPESRow Recipe, bool MajorChange)
        {
            // The first change of a session decides the bump: after a minor bump, a later major
            // change in the same session leaves the version as it is.
            if (ChangedRecipes.Contains(Recipe))
                return;

            ChangedRecipes.Add(Recipe);
            Recipe.CHANGED_BY = this.UserName;
            // Example: "V1.2" becomes "V1.3" on a minor change.
            Recipe.VERSION = TryToIncreaseRecipeVersion(Recipe.VERSION, MajorChange);
            var text = Recipe.GetRecipeText();
            // A recipe without text is stamped only with CHANGED_BY and VERSION; CHANGED_DATE is
            // set on the text alone.
            if (text == null)
                return;
            if (ChangedRecipeTexts.Contains(text))
                return;
            ChangedRecipeTexts.Add(text);
            text.CHANGED_BY = this.UserName;
            text.CHANGED_DATE = DateAndTime.Now;
            text.VERSION = TryToIncreaseRecipeVersion(text.VERSION, MajorChange);
        }

        private string TryToIncreaseRecipeVersion(string OrgVerion, bool MajorChange)
        {
            // Example: "V1.2" strips to "1.2", which TryParse accepts.
            string number = OrgVerion.Trim().Replace("V", "").Replace("Version", "");
            System.Version ver = null;
            // Version.TryParse needs at least major.minor, so "V3" fails and comes back as "3".
            if (System.Version.TryParse(number, out ver))
            {
                // Only major and minor are rebuilt: "1.2" becomes "2.2" on a major change, and
                // "1.2.3" becomes "1.3" on a minor one, the build part dropped.
                if (MajorChange)
                    ver = new Version(ver.Major + 1, ver.Minor);
                else
                    ver = new Version(ver.Major, ver.Minor + 1);

                // The parsed part is replaced inside the original text, so the prefix stays:
                // "V1.2" becomes "V1.3".
                return OrgVerion.Replace(number, ver.ToString());
            }
            else
                return number;
        }
    }
}
