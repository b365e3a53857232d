/*
 * Keeps the typed batch configuration dataset consistent by reacting to row and column events on
 * its tables. New rows get a key from GetNextID, and some tables also get default values. Deleting
 * an area, class or phase is refused while child rows still refer to it. Step setpoints are added
 * or removed as parameters and step phases come and go, and step numbers are packed again after a
 * step phase is deleted. AssignDataSetEventHandlers attaches all of this once, from the
 * Initialized handler. ConsistencyValidationDisabled and CascadingAddingDeletingDisabled switch
 * off the guards and the cascades.
 */
using System;
using System.Collections.Generic;
using System.Data;
using Microsoft.VisualBasic;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;

namespace SeldaRio.BatchXpert.DataBase {
    
    
    /// <summary>
    ///Represents a strongly typed in-memory cache of data.
    ///</summary>
    public partial class BatchConfigDataSet : global::System.Data.DataSet {

        /// <summary>
        /// Returns a complex type whose only particle is an any-element in the dataset's namespace.
        /// It also adds the dataset's own schema to xs, unless xs already holds a schema for the
        /// same target namespace that writes out byte for byte the same. Each candidate is written
        /// to a stream and compared by length first, then byte by byte. The first full match
        /// returns without adding anything, so the same schema is never registered twice.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")]
        public static global::System.Xml.Schema.XmlSchemaComplexType GetTypedDataSetSchema(global::System.Xml.Schema.XmlSchemaSet xs) {
            // A throwaway instance, used only to read the namespace and the serializable schema.
            BatchConfigDataSet dataSet = new BatchConfigDataSet();
            global::System.Xml.Schema.XmlSchemaComplexType complexType = new global::System.Xml.Schema.XmlSchemaComplexType();
            global::System.Xml.Schema.XmlSchemaSequence sequence = new global::System.Xml.Schema.XmlSchemaSequence();
            global::System.Xml.Schema.XmlSchemaAny anyElement = new global::System.Xml.Schema.XmlSchemaAny();
            anyElement.Namespace = dataSet.Namespace;
            sequence.Items.Add(anyElement);
            complexType.Particle = sequence;
            global::System.Xml.Schema.XmlSchema ownSchema = dataSet.GetSchemaSerializable();
            if (xs.Contains(ownSchema.TargetNamespace)) {
                global::System.IO.MemoryStream ownStream = new global::System.IO.MemoryStream();
                global::System.IO.MemoryStream otherStream = new global::System.IO.MemoryStream();
                try {
                    global::System.Xml.Schema.XmlSchema existing = null;
                    ownSchema.Write(ownStream);
                    global::System.Collections.IEnumerator schemas = xs.Schemas(ownSchema.TargetNamespace).GetEnumerator();
                    while (schemas.MoveNext()) {
                        existing = (global::System.Xml.Schema.XmlSchema)schemas.Current;
                        // Clears the buffer before each candidate so bytes from an earlier, longer
                        // schema cannot stay at the end.
                        otherStream.SetLength(0);
                        existing.Write(otherStream);
                        if (ownStream.Length == otherStream.Length) {
                            ownStream.Position = 0;
                            otherStream.Position = 0;
                            // The loop stops at the first differing byte or at the end of the
                            // stream, so reaching the end below means every byte matched.
                            while (ownStream.Position != ownStream.Length && ownStream.ReadByte() == otherStream.ReadByte()) {
                            }
                            if (ownStream.Position == ownStream.Length) {
                                return complexType;
                            }
                        }
                    }
                }
                finally {
                    if (ownStream != null) {
                        ownStream.Close();
                    }
                    if (otherStream != null) {
                        otherStream.Close();
                    }
                }
            }
            // Reached when the namespace is new or when no candidate matched exactly.
            xs.Add(ownSchema);
            return complexType;
        }

        public bool LimitValidationDisabled
        {
            get { return _LimitValidationDisabled; }
            set { _LimitValidationDisabled = value; }
        }

        /// <summary>
        /// When true, the three RowDeleting guards and the phase NO uniqueness check return without
        /// checking anything.
        /// </summary>
        public bool ConsistencyValidationDisabled
        {
            get { return _ConsistencyValidationDisabled; }
            set { _ConsistencyValidationDisabled = value; }
        }
        /// <summary>
        /// a flag used to signalize that there should be no chascading deletes on pahe steps
        /// </summary>
        public bool CascadingAddingDeletingDisabled
        {
            // When true, BC_PARAMS_RowChanged and BC_STEP_PHASE_RowChanged return at once, so
            // setpoints are neither created nor removed for parameters and step phases.
            get { return _CascadingAddingDeletingDisabled; }
            set { _CascadingAddingDeletingDisabled = value; }
        }

        #region HasChangesChanged

        /// <summary>
        /// an event that is fired whenever rows of one of the tables are added, changed or deleted
        /// </summary>
        public event EventHandler HasChangesChanged
        {
            add { HasChangesChangedEvent += value; }
            remove { HasChangesChangedEvent -= value; }
        }
        /// <summary>
        /// calls the HasChangesChanged event
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OnHasChangeChanged(object sender, EventArgs e)
        {
            // Copying to a local means the null check and the call use the same delegate, even if
            // a handler is removed in between.
            EventHandler evt = HasChangesChangedEvent;
            if (evt != null)
            {
                // The dataset is passed as sender and the table's own event args are dropped, so
                // subscribers only learn that something changed somewhere.
                evt(this, EventArgs.Empty);
            }
        }
        #endregion HasChangesChanged

        public string UserName
        {
            get { return _UserName; }
            set { _UserName = value; }
        }

        #region HandlerMangment
        /// <summary>
        /// handles the Initialized event of the data set
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void BatchConfigDataSet_Initialized(object sender, EventArgs e)
        {
            // Handlers are attached here, once the typed tables exist.
            AssignDataSetEventHandlers();
        }

        /// <summary>
        /// hooks up all needed data table events
        /// </summary>
        private void AssignDataSetEventHandlers()
        {
            // Without this guard a second call would subscribe everything again, and each handler
            // would then run twice per event, for example inserting duplicate setpoints.
            if (HandlersAssigned)
                return;
            HandlersAssigned = true;

            // Every table gets the generic column check and the change notification.
            foreach (DataTable t in Tables)
            {
                t.ColumnChanged += new DataColumnChangeEventHandler(GenericLimitCheck_ColumnChanged);
                // OnHasChangeChanged takes (object, EventArgs), and method group conversion
                // accepts it for both delegate types because their argument classes derive from
                // EventArgs.
                t.TableNewRow += new DataTableNewRowEventHandler(OnHasChangeChanged);
                t.RowChanged += new DataRowChangeEventHandler(OnHasChangeChanged);
                t.RowDeleted += new DataRowChangeEventHandler(OnHasChangeChanged);
            }

            // BC_STEP_PHASES has two RowDeleted handlers, this renumbering one and the setpoint
            // cleanup added later. They run in subscription order.
            this.BC_STEP_PHASES.RowDeleted += new DataRowChangeEventHandler(BC_STEP_PHASES_RowDeleted);
            // The guards use RowDeleting so that an exception they throw stops the delete before
            // the row is marked Deleted.
            this.BC_PHASES.RowDeleting += new DataRowChangeEventHandler(BC_PHASES_RowDeleting);
            this.BC_CLASSES.RowDeleting += new DataRowChangeEventHandler(BC_CLASS_RowDeleting);
            this.BC_AREAS.RowDeleting += new DataRowChangeEventHandler(BC_AREA_RowDeleting);
            this.BC_STEP_SETPOINTS.ColumnChanged += new DataColumnChangeEventHandler(BC_STEP_SETPOINTS_ColumnChanged);

            this.BC_PHASES.ColumnChanged += new DataColumnChangeEventHandler(BC_PHASES_ColumnChanged);
            this.BC_PARAMS.ColumnChanged += new DataColumnChangeEventHandler(BC_PARAMS_ColumnChanged);

            this.BC_UNITS.RowChanging += new DataRowChangeEventHandler(BC_UNITS_MaxCountCheck);
            this.BC_UNITS.RowDeleted += new DataRowChangeEventHandler(BC_UNITS_RowDeleted);
            this.BC_AREAS.RowChanging += new DataRowChangeEventHandler(BC_AREAS_MaxCountCheck);
            this.BC_PLCS.RowChanging += new DataRowChangeEventHandler(BC_PLCS_MaxCountCheck);

            this.BC_AREAS.TableNewRow += new DataTableNewRowEventHandler(BC_AREAS_NewRow);
            this.BC_CLASSES.TableNewRow += new DataTableNewRowEventHandler(BC_CLASSES_NewRow);
            this.BC_PHASES.TableNewRow += new DataTableNewRowEventHandler(BC_PHASES_NewRow);
            this.BC_PARAMS.TableNewRow += new DataTableNewRowEventHandler(BC_PARAMS_NewRow);

            // One handler serves both events and switches on e.Action. A plain edit (Change)
            // matches neither case and does nothing.
            this.BC_PARAMS.RowChanged += new DataRowChangeEventHandler(BC_PARAMS_RowChanged);
            this.BC_PARAMS.RowDeleted += new DataRowChangeEventHandler(BC_PARAMS_RowChanged);

            this.BC_PROPERTIES.TableNewRow += new DataTableNewRowEventHandler(BC_PROPERTIES_NewRow); ;
            this.BC_ENUMS.TableNewRow += new DataTableNewRowEventHandler(BC_ENUMS_NewRow);

            this.BC_RECIPE_TEXT.TableNewRow += new DataTableNewRowEventHandler(BC_RECIPE_TEXT_NewRow);
            // Hooked to RowDeleting despite the handler's name, so the cascade runs while the text
            // row's current values can still be read. The same holds for BC_RECIPES below.
            this.BC_RECIPE_TEXT.RowDeleting += new DataRowChangeEventHandler(BC_RECIPE_TEXT_RowDeleted);

            this.BC_RECIPES.TableNewRow += new DataTableNewRowEventHandler(BC_RECIPES_NewRow);
            this.BC_RECIPES.RowDeleting += new DataRowChangeEventHandler(BC_RECIPES_RowDeleted);

            this.BC_STEP_PHASES.TableNewRow += new DataTableNewRowEventHandler(BC_STEP_PHASE_NewRow);
            this.BC_STEP_PHASES.RowChanged += new DataRowChangeEventHandler(BC_STEP_PHASE_RowChanged);
            this.BC_STEP_PHASES.RowDeleted += new DataRowChangeEventHandler(BC_STEP_PHASE_RowChanged);

            this.BC_STEP_SETPOINTS.TableNewRow += new DataTableNewRowEventHandler(BC_STEP_SETPOINTS_NewRow);
        }

        private void BC_AREAS_NewRow(object sender, System.Data.DataTableNewRowEventArgs e)
        {
            // Areas, classes and enums are keyed by NO. The other tables use ID.
            e.Row["NO"] = GetNextID(e.Row.Table, "NO");
        }
        private void BC_CLASSES_NewRow(object sender, System.Data.DataTableNewRowEventArgs e)
        {
            e.Row["NO"] = GetNextID(e.Row.Table, "NO");
        }
        private void BC_PHASES_NewRow(object sender, System.Data.DataTableNewRowEventArgs e)
        {
            e.Row["ID"] = GetNextID(e.Row.Table, "ID");
        }

        private void BC_PARAMS_NewRow(object sender, System.Data.DataTableNewRowEventArgs e)
        {
            e.Row["ID"] = GetNextID(e.Row.Table, "ID");
            e.Row["BC_PARAM_TYPE"] = 0;
            e.Row["BC_PARAM_VISU"] = 0;
            // Rows[0] throws IndexOutOfRangeException when BC_ENG_UNITS or BC_ENUMS is empty, so
            // each must hold at least one row before a parameter can be created.
            e.Row["BC_ENG_UNIT_TEXT"] = BC_ENG_UNITS.Rows[0]["TEXT_0"];
            e.Row["BC_ENUM_NO"] = BC_ENUMS.Rows[0]["NO"];
            e.Row["FORMAT"] = "#.##";
            e.Row["M_MATERIAL_BASIC"] = 0;
            e.Row["M_MATERIAL_TYPE"] = 0;
            // The d suffix stores doubles: a default range of 0 to 100 with value 0.
            e.Row["MIN_VAL"] = 0d;
            e.Row["MAX_VAL"] = 100d;
            e.Row["VAL"] = 0d;
        }

        private void BC_PROPERTIES_NewRow(object sender, System.Data.DataTableNewRowEventArgs e)
        {
            e.Row["ID"] = GetNextID(e.Row.Table, "ID");
        }

        /// <summary>
        /// Adds setpoints when a parameter is added and removes them when it is deleted. Exceptions
        /// are logged and swallowed, so the parameter change itself always stands.
        /// </summary>
        private void BC_PARAMS_RowChanged(object sender, System.Data.DataRowChangeEventArgs e)
        {
            if (this.CascadingAddingDeletingDisabled)
                return;
            try
            {
                switch (e.Action)
                {
                    case DataRowAction.Delete:
                        {
                            BatchConfigDataSet.BC_PARAMSRow r = (BatchConfigDataSet.BC_PARAMSRow)e.Row;
                            // Deleting a row that was still Added removes it outright, and it
                            // becomes Detached with no Original version. Its IDs can no longer be
                            // read, so added setpoints are matched by the absence of a parent
                            // instead.
                            if (r.RowState == DataRowState.Detached)
                            {
                                // Orphans are collected first, because deleting Added rows removes
                                // them from Rows and would break the enumeration.
                                var orphans = new List<BatchConfigDataSet.BC_STEP_SETPOINTSRow>();
                                foreach (BatchConfigDataSet.BC_STEP_SETPOINTSRow item in this.BC_STEP_SETPOINTS.Rows)
                                {
                                    // For example, BC_PARAM_ID 7 gives the filter "ID = 7", and no
                                    // match marks the setpoint as an orphan. Only Added setpoints
                                    // are checked.
                                    if (item.RowState == DataRowState.Added && this.BC_PARAMS.Select(string.Format("ID = {0}", item.BC_PARAM_ID)).Length == 0)
                                        orphans.Add(item);
                                }
                                foreach (var item in orphans)
                                    item.Delete();
                                break;
                            }
                            // The row is now Deleted, so its current values are inaccessible and
                            // the Original version must be used.
                            var phase = this.BC_PHASES.FindByID(Convert.ToInt32(r["BC_PHASE_ID", DataRowVersion.Original]));
                            foreach (var stepPhase in phase.GetBC_STEP_PHASESRows())
                            {
                                foreach (var setPoint in stepPhase.GetBC_STEP_SETPOINTSRows())
                                {
                                    // For example, deleting parameter 12 deletes every setpoint
                                    // with BC_PARAM_ID 12 under every step of that parameter's
                                    // phase.
                                    if (setPoint.BC_PARAM_ID == Convert.ToInt32(r["ID", DataRowVersion.Original]))
                                        setPoint.Delete();
                                }
                            }
                            break;
                        }
                    case DataRowAction.Add:
                        {
                            // Creates one setpoint for each step that uses this parameter's phase,
                            // starting from the parameter's VAL. Steps that already have one are
                            // skipped. Each NewBC_STEP_SETPOINTSRow call fires
                            // BC_STEP_SETPOINTS_NewRow, which assigns the ID.
                            var param = (BatchConfigDataSet.BC_PARAMSRow)e.Row;
                            var phase = param.BC_PHASESRow;
                            foreach (var stepPhase in phase.GetBC_STEP_PHASESRows())
                            {
                                if (StepSetpointExists(stepPhase.ID, param.ID))
                                    continue;
                                var row = this.BC_STEP_SETPOINTS.NewBC_STEP_SETPOINTSRow();
                                row.BC_PARAM_ID = param.ID;
                                row.VAL = param.VAL;
                                row.BC_STEP_PHASE_ID = stepPhase.ID;
                                this.BC_STEP_SETPOINTS.AddBC_STEP_SETPOINTSRow(row);
                            }
                            break;
                        }
                }

            }
            catch (Exception ex)
            {
                Log.Error("Failed to maintain consistency of Parameters and Recipe Setpoints: {0}", ex);
            }
        }

        /// <summary>
        /// Mirrors the parameter handler from the step side. The cascades are logged and swallowed
        /// here too, with the action included in the message.
        /// </summary>
        private void BC_STEP_PHASE_RowChanged(object sender, System.Data.DataRowChangeEventArgs e)
        {
            if (this.CascadingAddingDeletingDisabled)
                return;
            try
            {
                switch (e.Action)
                {
                    case DataRowAction.Delete:
                        {
                            var r = (BatchConfigDataSet.BC_STEP_PHASESRow)e.Row;
                            var Setpoints = new List<BatchConfigDataSet.BC_STEP_SETPOINTSRow>();
                            foreach (BatchConfigDataSet.BC_STEP_SETPOINTSRow item in e.Row.Table.DataSet.Tables["BC_STEP_SETPOINTS"].Rows)
                            {
                                // Only setpoints that are still Added and whose parent step row no
                                // longer resolves are removed. Setpoints that were already saved
                                // are not touched here.
                                if (item.RowState == DataRowState.Added && item.BC_STEP_PHASESRow == null)
                                    Setpoints.Add(item);
                            }
                            foreach (var item in Setpoints)
                            {
                                item.Delete();
                            }
                            break;
                        }
                    case DataRowAction.Add:
                        {
                            var r = (BatchConfigDataSet.BC_STEP_PHASESRow)e.Row;
                            var phase = r.BC_PHASESRow;
                            // A new step receives one setpoint for each parameter of its phase,
                            // each starting from that parameter's VAL.
                            foreach (var param in phase.GetBC_PARAMSRows())
                            {
                                if (StepSetpointExists(r.ID, param.ID))
                                    continue;
                                var row = this.BC_STEP_SETPOINTS.NewBC_STEP_SETPOINTSRow();
                                row.BC_PARAM_ID = param.ID;
                                row.VAL = param.VAL;
                                row.BC_STEP_PHASE_ID = r.ID;
                                this.BC_STEP_SETPOINTS.AddBC_STEP_SETPOINTSRow(row);
                            }
                            break;
                        }
                }

            }
            catch (Exception ex)
            {
                Log.Error("Failed to maintain consistency of Parameters and Recipe Setpoints: the action was {0} and the error was {1}", e.Action.ToString(), ex);
            }
        }

        private void BC_STEP_SETPOINTS_NewRow(object sender, System.Data.DataTableNewRowEventArgs e)
        {
            e.Row["ID"] = GetNextID(e.Row.Table, "ID");
        }

        private void BC_RECIPE_TEXT_NewRow(object sender, System.Data.DataTableNewRowEventArgs e)
        {
            // Both dates are stamped from the current local time when the row is created.
            e.Row["ID"] = GetNextID(e.Row.Table, "ID");
            e.Row["CREATED_DATE"] = DateAndTime.Now;
            e.Row["CHANGED_DATE"] = DateAndTime.Now;
        }

        /// <summary>
        /// Before a recipe text is deleted, deletes the matching recipe of every class in the
        /// text's area. For example, text NO 3 in an area with classes 1 and 2 selects
        /// "BC_RECIPE_NO=3 AND BC_CLASS_NO=1" and then "...=2". The rethrow makes any failure
        /// cancel the text delete.
        /// </summary>
        private void BC_RECIPE_TEXT_RowDeleted(object sender, System.Data.DataRowChangeEventArgs e)
        {
            try
            {
                var r = (BatchConfigDataSet.BC_RECIPE_TEXTRow)e.Row;
                //find all recipes matching this recipeNo
                var classes = r.BC_AREASRow.GetBC_CLASSESRows();
                for (int i = 0; i < classes.Length; i++)
                {
                    var current = classes[i];
                    var dts = BC_RECIPES.Select(string.Format("BC_RECIPE_NO={0} AND BC_CLASS_NO={1}", r.NO, current.NO));
                    for (int j = 0; j < dts.Length; j++)
                    {
                        var dt = dts[j];
                        // Each recipe delete raises BC_RECIPES RowDeleting, which cascades on to
                        // that recipe's steps.
                        dt.Delete();
                    }
                }
            }
            catch (Exception ex)
            {
                Log.Debug("Failed while deleting an row from '{0}' with error: {1}", e.Row.Table.TableName, ex);
                throw;
            }
        }

        private void BC_RECIPES_NewRow(object sender, System.Data.DataTableNewRowEventArgs e)
        {
            e.Row["ID"] = GetNextID(e.Row.Table, "ID");
        }

        private void BC_STEP_PHASE_NewRow(object sender, System.Data.DataTableNewRowEventArgs e)
        {
            e.Row["ID"] = GetNextID(e.Row.Table, "ID");
        }

        private void BC_RECIPES_RowDeleted(object sender, System.Data.DataRowChangeEventArgs e)
        {
            try
            {
                // Only recipes that were never saved cascade to their step phases. A saved
                // recipe's steps are left here.
                if (e.Row.RowState != DataRowState.Added)
                    return;
                var r = (BatchConfigDataSet.BC_RECIPESRow)(e.Row);
                var steps = r.GetBC_STEP_PHASESRows();
                for (int i = 0; i < steps.Length; i++)
                {
                    var phase = steps[i];
                    // Each step delete in turn runs both BC_STEP_PHASES RowDeleted handlers, which
                    // renumber the steps and clean up setpoints.
                    phase.Delete();
                }
            }
            catch (Exception ex)
            {
                Log.Debug("Failed while deleting an row from '{0}' with error: {1}", e.Row.Table.TableName, ex);
                throw;
            }
        }

        private void BC_ENUMS_NewRow(object sender, System.Data.DataTableNewRowEventArgs e)
        {
            e.Row["NO"] = GetNextID(e.Row.Table, "NO");
        }

        /// <summary>
        /// Looks the key up in the BatchConfigErrors resources. A missing or blank entry returns
        /// the key itself, such as "BC_PHASES.InUseByRecipe", so the message is never empty.
        /// </summary>
        private string GetLocalizedText(string ID)
        {
            System.Resources.ResourceManager resmgr = new System.Resources.ResourceManager("SeldaRio.BatchXpert.BatchConfigErrors", this.GetType().Assembly);
            string txt = resmgr.GetString(ID);
            if (string.IsNullOrWhiteSpace(txt))
            {
                Log.Debug("could not find localized text for id'{0}'", ID);
                return ID;
            }
            return txt;
        }

        private void BC_PHASES_RowDeleting(object sender, DataRowChangeEventArgs e)
        {
            try
            {
                if (ConsistencyValidationDisabled)
                    return;
                // A row that is already Deleted has no Default version, so the Original version is
                // read in that case.
                DataRowVersion ver = DataRowVersion.Default;
                if (e.Row.RowState == DataRowState.Deleted)
                    ver = DataRowVersion.Original;
                // For example, phase ID 5 gives the filter "BC_PHASE_ID = 5". Any step that uses
                // the phase blocks the delete.
                if (this.BC_STEP_PHASES.Select(string.Format("BC_PHASE_ID = {0}", e.Row["ID", ver])).Length > 0)
                {
                    // An exception thrown in RowDeleting cancels the delete. The catch below logs
                    // it at Debug level and rethrows it to the caller.
                    throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigInconsistencyException(GetLocalizedText("BC_PHASES.InUseByRecipe"));
                }
            }
            catch (Exception ex)
            {
                Log.Debug("Failed while deleting an row from '{0}' with error: {1}", e.Row.Table.TableName, ex);
                throw;
            }
        }

        private void BC_CLASS_RowDeleting(object sender, DataRowChangeEventArgs e)
        {
            try
            {
                if (ConsistencyValidationDisabled)
                    return;
                BatchConfigDataSet.BC_CLASSESRow r = (BatchConfigDataSet.BC_CLASSESRow)e.Row;
                // A class is kept while it still has phases.
                if (r.GetBC_PHASESRows().Length > 0)
                {
                    throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigInconsistencyException(GetLocalizedText("BC_CLASSES.HasChildren"));
                }
            }
            catch (Exception ex)
            {
                Log.Debug("Failed while deleting an row from '{0}' with error: {1}", e.Row.Table.TableName, ex);
                throw;
            }
        }

        private void BC_AREA_RowDeleting(object sender, DataRowChangeEventArgs e)
        {
            try
            {
                if (ConsistencyValidationDisabled)
                    return;
                BatchConfigDataSet.BC_AREASRow r = (BatchConfigDataSet.BC_AREASRow)e.Row;
                // An area is kept while it still has classes.
                if (r.GetBC_CLASSESRows().Length > 0)
                {
                    throw new SeldaRio.BatchXpert.DataBase.BatchConfiguration.BatchConfigInconsistencyException(GetLocalizedText("BC_AREAS.HasChildren"));
                }
            }
            catch (Exception ex)
            {
                Log.Debug("Failed while deleting an row from '{0}' with error: {1}", e.Row.Table.TableName, ex);
                throw;
            }
        }

        private void BC_STEP_PHASES_RowDeleted(object sender, DataRowChangeEventArgs e)
        {
            try
            {
                // A step that was still Added is Detached after deletion and its recipe ID is
                // unreadable, so every recipe is renumbered instead.
                if (e.Row.RowState == DataRowState.Detached)
                {
                    this.EnsureStepNumbersOfAllRecipe();
                }
                else
                    EnsureStepNumbersOfRecipe(Convert.ToInt32(e.Row["BC_RECIPE_ID", DataRowVersion.Original]));
            }
            catch (Exception ex)
            {
                Log.Debug("Failed while deleting an row from '{0}' with error: {1}", e.Row.Table.TableName, ex);
                throw;
            }
        }

        /// <summary>
        /// Packs the step NOs of one recipe into 0, 1, 2, … in their current order. For example,
        /// NOs 0, 2, 3 become 0, 1, 2. Select returns a snapshot sorted by NO from current rows
        /// only, so rewriting NO does not reorder the loop. Only differing values are written,
        /// which avoids needless change events.
        /// </summary>
        internal void EnsureStepNumbersOfRecipe(int RecipeID)
        {
            var steps = this.BC_STEP_PHASES.Select(string.Format("BC_RECIPE_ID = {0}", RecipeID), "NO", DataViewRowState.CurrentRows);
            int i = 0;
            foreach (DataRow item in steps)
            {
                if (Convert.ToInt32(item["NO"]) != i)
                    item["NO"] = i;
                i += 1;
            }
        }

        private void EnsureStepNumbersOfAllRecipe()
        {
            // Deleted recipes are skipped, because reading their current ID would throw.
            foreach (DataRow item in BC_RECIPES.Rows)
                if (item.RowState != DataRowState.Deleted)
                    EnsureStepNumbersOfRecipe(Convert.ToInt32(item["ID"]));
        }

        /// <summary>
        /// Reacts only to the NO column of a phase. CheckUniqueNo is scoped by BC_CLASS_NO, and its
        /// failure is rethrown with a localized message.
        /// </summary>
        private void BC_PHASES_ColumnChanged(object sender, DataColumnChangeEventArgs e)
        {
            if (e.Column.ColumnName != "NO")
                return;
            if (ConsistencyValidationDisabled)
                return;
            var r = (BatchConfigDataSet.BC_PHASESRow)e.Row;
            try
            {
                this.CheckUniqueNo(BC_PHASES, r, "BC_CLASS_NO");
            }
            catch (BatchConfigInconsistencyException)
            {
                // The class's TEXT_0 names the class in the message, with the class number as text
                // when no class row matches. For example, phase NO 4 in an unmatched class 2 gives
                // the arguments 4 and "2".
                var classRow = this.BC_CLASSES.Select(string.Format("NO = {0}", r.BC_CLASS_NO));
                var className = r.BC_CLASS_NO.ToString();
                if (classRow.Length > 0)
                    className = (string)classRow[0]["TEXT_0"];
                // This exception leaves through the method directly, because a sibling catch
                // clause does not handle exceptions thrown from another catch. So it is not
                // logged.
                throw new BatchConfigInconsistencyException(string.Format(GetLocalizedText("BC_PHASES.NotUnique"), r.NO, className));
            }
            catch (Exception ex)
            {
                Log.Debug("Failed while Changing an row from '{0}' with error: {1}", e.Row.Table.TableName, ex);
                throw;
            }
        }

        #endregion HandlerMangment
    }
}
