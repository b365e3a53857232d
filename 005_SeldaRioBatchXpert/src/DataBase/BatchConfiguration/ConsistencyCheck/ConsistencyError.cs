/*
 * Models problems found in a BatchConfigDataSet as objects that can describe themselves and, where
 * possible, repair themselves. Each concrete error type has a static Check that inspects one table
 * and returns a list holding one error when that table has no rows, or an empty list otherwise. A
 * caller can gather these lists, show Severity, Category, Description and RepairDetails, and call
 * Repair on the same DataSet when CanRepair is true. Repairs only add rows to the in-memory
 * tables; nothing here writes them back to the database.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck
{
    [ComVisible(true)]
    public abstract class ConsistencyError
    {
        #region Private Variables
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _Category;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private ConsistencyErrorSeverety _Severity = ConsistencyErrorSeverety.Warning;
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private string _RepairDetails = "";
        /// <summary>
        /// Never changes from false, so the base CanRepair always reports false; a repair is only
        /// offered by subclasses that override CanRepair, and all three here do.
        /// </summary>
        [DebuggerBrowsable(DebuggerBrowsableState.Never)]
        private bool _CanRepair = false;
        #endregion

        #region Stable API Properties

        public string Category { get { return _Category; } }
        public ConsistencyErrorSeverety Severity { get { return _Severity; } }
        /// <summary>
        /// Text of the repair action
        /// </summary>
        public virtual string RepairDetails { get { return _RepairDetails; } }

        /// <summary>
        /// A description of the error
        /// </summary>
        public abstract string Description { get; }
        #endregion

        #region Public constructor
        /// <summary>
        /// Subclasses pass a fixed category and severity; all three error types in this file pass
        /// "Default Configuration" and Error.
        /// </summary>
        public ConsistencyError(string category, ConsistencyErrorSeverety severety)
        {
            this._Category = category;
            this._Severity = severety;
        }
        #endregion

        #region StabeAPI Functions
        /// <summary>
        /// Repairs the error on the given dataset. If not overriden this funktion does nothing.
        /// </summary>
        /// <param name="DataSet">The dataset to repair</param>
        public virtual void Repair(BatchConfigDataSet DataSet) { }

        /// <summary>
        /// Determines if this consistency error can be repaired
        /// </summary>
        public virtual bool CanRepair { get { return _CanRepair; } }

        /// <summary>
        /// Returns a full description
        /// </summary>
        public override string ToString()
        {
            // GetType().ToString() gives the full type name, for example "Error:
            // SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck.DefaultEnumerationsError:
            // No Enumerations Configured. Inserting Default Enumeration".
            return Severity + ": " + GetType().ToString() + ": " + Description;
        }
        #endregion

        #region Helper Types
        /// <summary>
        /// Members take the default values 0 to 3 in declaration order, Info = 0 through Critical =
        /// 3, and ToString prints the member name rather than the number.
        /// </summary>
        public enum ConsistencyErrorSeverety
        {
            Info,
            Warning,
            Error,
            Critical
        }
        #endregion

        #region Helper Members
        /// <summary>
        /// The logger for this object
        /// </summary>
        protected static SeldaRio.Logging.Logger Log = new Logging.Logger("ConfigDataSetConsistencyHelper");
        #endregion
    }

    [ComVisible(true)]
    public class DefaultEnumerationsError : ConsistencyError
    {
        #region Overrides of consistency Error

        public override string Description
        {
            get { return "No Enumerations Configured. Inserting Default Enumeration"; }
        }
        public override bool CanRepair { get { return true; } }
        /// <summary>
        /// Creating the row from BC_ENUMS gives it that table's schema and column defaults; it then
        /// gets key 0 and a single dot in each of the three text columns, and only the final Add
        /// attaches it, so later checks see a non-empty table.
        /// </summary>
        public override void Repair(BatchConfigDataSet DataSet)
        {
            var row = DataSet.BC_ENUMS.NewRow() as BatchConfigDataSet.BC_ENUMSRow;
            row["NO"] = 0;
            row["TEXT_0"] = ".";
            row["TEXT_1"] = ".";
            row["TEXT_2"] = ".";
            DataSet.BC_ENUMS.Rows.Add(row);
        }

        public override string RepairDetails { get { return "Create default Enumerations"; } }

        #endregion

        #region Ctor
        public DefaultEnumerationsError()
            : base("Default Configuration", ConsistencyErrorSeverety.Error) { }
        #endregion

        #region Static Operations
        /// <summary>
        /// Returns a list rather than a single error so the results of several checks can be
        /// concatenated; after Repair has added a row, a second call returns an empty list.
        /// </summary>
        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> Errors = new List<ConsistencyError>();
            if (ConfigDataset.BC_ENUMS.Rows.Count <= 0) { Errors.Add(new DefaultEnumerationsError()); }

            return Errors;
        }
        #endregion
    }

    [ComVisible(true)]
    public class DefaultEngineeringUnitsError : ConsistencyError
    {
        #region Overrides of consistency Error

        public override string Description
        {
            get { return "No Engineering Unit Configured. Inserting Default UoM"; }
        }
        public override bool CanRepair { get { return true; } }
        public override void Repair(BatchConfigDataSet DataSet)
        {
            // Only TEXT_0 is set, to "%"; every other column keeps whatever default the table
            // schema gives it.
            var row = DataSet.BC_ENG_UNITS.NewRow() as BatchConfigDataSet.BC_ENG_UNITSRow;
            row["TEXT_0"] = "%";
            DataSet.BC_ENG_UNITS.Rows.Add(row);
        }

        public override string RepairDetails { get { return "Create Default Units of Measurement"; } }

        #endregion

        #region Ctor
        public DefaultEngineeringUnitsError()
            : base("Default Configuration", ConsistencyErrorSeverety.Error) { }
        #endregion

        #region Static Operations
        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> Errors = new List<ConsistencyError>();
            if (ConfigDataset.BC_ENG_UNITS.Rows.Count <= 0) { Errors.Add(new DefaultEngineeringUnitsError()); }

            return Errors;
        }
        #endregion
    }

    [ComVisible(true)]
    public class DefaultParameterVisuTypeError : ConsistencyError
    {
        #region Overrides of consistency Error

        public override string Description
        {
            get { return "the configuration database is missing the basic Parameter Visualization Configuration. Please check the 'BC_PARAM_VISU' Table"; }
        }

        public override string RepairDetails { get { return "Create Default Visu Types"; } }
        public override bool CanRepair { get { return true; } }

        #endregion

        #region Ctor
        public DefaultParameterVisuTypeError()
            : base("Default Configuration", ConsistencyErrorSeverety.Error) { }
        #endregion

        #region Public Operations
        public override void Repair(BatchConfigDataSet DataSet)
        {
            // Adds four rows, with keys 0, 1, 2 and 4, each with three text values stored exactly
            // as written, leading spaces included; the typed Add method both creates and attaches
            // each row.
            DataSet.BC_PARAM_VISU.AddBC_PARAM_VISURow(0, "Standart", "Standart", "Standart");
            DataSet.BC_PARAM_VISU.AddBC_PARAM_VISURow(1, " Ende Bedingung", "End condition", "Condition Final");
            DataSet.BC_PARAM_VISU.AddBC_PARAM_VISURow(2, "  Handeingabe", "Manual Input", "Manual Input");
            DataSet.BC_PARAM_VISU.AddBC_PARAM_VISURow(4, " Alarm Bedingung", "Alarm condition", "condition para Alarme");
        }
        #endregion

        #region Static Operations
        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> Errors = new List<ConsistencyError>();
            // Only a completely empty table triggers this error; a table holding any rows passes,
            // even if some of the four default keys are absent.
            if (ConfigDataset.BC_PARAM_VISU.Rows.Count <= 0) { Errors.Add(new DefaultParameterVisuTypeError()); }

            return Errors;
        }
        #endregion
    }
}
