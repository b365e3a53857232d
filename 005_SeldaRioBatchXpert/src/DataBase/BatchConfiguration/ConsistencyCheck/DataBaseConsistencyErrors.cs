/*
 * Consistency checks for the batch configuration data set. Each check is a ConsistencyError
 * subclass whose static Check scans part of the data set and returns a list of error instances,
 * which is empty when nothing is wrong. SystemConfigLimitError validates the BC_LIMITS values
 * themselves, and reports a MissingSystemConfigLimitError instead when a limit row cannot be read.
 * SystemConfigLimitViolationError then measures areas, classes, units, steps, phases, properties,
 * parameters and PLCs against those limits. All these classes key on the limit numbers 1 to 11 in
 * the NO column of BC_LIMITS, so the Description switches, the checks and the repair defaults must
 * stay in step.
 */
using System.Data;
using System.Collections.Generic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Runtime.InteropServices;
using System.Linq;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck
{
    /// <summary>
    /// Reports an empty parameter type table and can refill it with a fixed default set through
    /// Repair.
    /// </summary>
    [ComVisible(true)]
    public class DefaultParameterTypeError : ConsistencyError
    {
        public override string Description
        {
            get
            {
                string returnValue = "the configuration database is missing the basic Parameter Type Configuration. Please check the 'BC_PARAM_TYPES' Table";
                return returnValue;
            }
        }
        public override string RepairDetails
        {
            get
            {
                string returnValue = "Create Default Parameter Types";
                return returnValue;
            }
        }

        public override bool CanRepair
        {
            get
            {
                bool returnValue = true;
                return returnValue;
            }
        }

        /// <summary>
        /// Every instance shares the same category text and Error severity, so instances of this
        /// class cannot be told apart by their content.
        /// </summary>
        public DefaultParameterTypeError() : base("Default Configuration", ConsistencyErrorSeverety.Error)
        {
        }

        /// <summary>
        /// Returns at most one error, and only when the table has no rows at all. A table with even
        /// one row passes, however incomplete its contents.
        /// </summary>
        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> returnValue = new List<ConsistencyError>();
            // Rows.Count also counts rows that are marked deleted but not yet accepted, so such
            // rows keep this check from firing.
            if (ConfigDataset.BC_PARAM_TYPES.Rows.Count <= 0)
                returnValue.Add(new DefaultParameterTypeError());
            return returnValue;
        }

        /// <summary>
        /// Adds eight rows without first looking at what the table holds, so it relies on Check
        /// having found the table empty. The first argument runs 0, 1, 2, 4 and then doubles up to
        /// 64; the other three are display texts in three languages.
        /// </summary>
        public override void Repair(BatchConfigDataSet DataSet)
        {
            DataSet.BC_PARAM_TYPES.AddBC_PARAM_TYPESRow(0, "Setp/Val", "Setp/Val", "Setp/Val");
            DataSet.BC_PARAM_TYPES.AddBC_PARAM_TYPESRow(1, "only Setp", "only Setp", "solo Setp");
            DataSet.BC_PARAM_TYPES.AddBC_PARAM_TYPESRow(2, "Istwert", "only Value", "solo Valor");
            DataSet.BC_PARAM_TYPES.AddBC_PARAM_TYPESRow(4, "Aufzählung", "Enumeration", "Enumeration");
            DataSet.BC_PARAM_TYPES.AddBC_PARAM_TYPESRow(8, "Zeit in Sekunden", "time in sec", "Tiempo en Segundos");
            DataSet.BC_PARAM_TYPES.AddBC_PARAM_TYPESRow(16, "Zeit in Minuten", "time in minutes", "Tiempo en Minutos");
            DataSet.BC_PARAM_TYPES.AddBC_PARAM_TYPESRow(32, "Zeit in Stunden", "time in hours", "Tiempo en Horas");
            DataSet.BC_PARAM_TYPES.AddBC_PARAM_TYPESRow(64, "Zeit in Tagen", "time in days", "Tiempo en Horas");
        }
    }
    /// <summary>
    /// Reports a BC_LIMITS row whose LIMIT value is out of range. The limit number passed to the
    /// constructor selects the message.
    /// </summary>
    [ComVisible(true)]
    public class SystemConfigLimitError : ConsistencyError
    {
        /// <summary>
        /// Limit number from 1 to 11, matching the NO column of BC_LIMITS. Any other value reaches
        /// the default branch of Description.
        /// </summary>
        private int _LimitID;
        public override string Description
        {
            get
            {
                // Each case pairs one NO value in BC_LIMITS with its message. A new limit needs a
                // new case here, in the other Description switch, in both Check methods and in
                // MissingSystemConfigLimitError.Repair.
                switch (_LimitID)
                {
                    case 1:
                        {
                            return "the maximum Area number Is incorrectly Set. Please Check 'BC_LIMITS'";
                        }

                    case 2:
                        {
                            return "the Class Area number Is incorrectly Set. Please Check 'BC_LIMITS'";
                        }

                    case 3:
                        {
                            return "the maximum Unit number Is incorrectly Set. Please Check 'BC_LIMITS'";
                        }

                    case 4:
                        {
                            return "the maximum Step number Is incorrectly Set. Please Check 'BC_LIMITS'";
                        }

                    case 5:
                        {
                            return "the maximum Phase number Is incorrectly Set. Please Check 'BC_LIMITS'";
                        }

                    case 6:
                        {
                            return "the maximum Parameter number per Phase Is incorrectly Set. Please Check 'BC_LIMITS'";
                        }

                    case 7:
                        {
                            return "the maximum Class Property Is incorrectly Set. Please Check 'BC_LIMITS'";
                        }

                    case 8:
                        {
                            return "the maximum Parameter Module Number Is incorrectly Set. Please Check 'BC_LIMITS'";
                        }

                    case 9:
                        {
                            return "the maximum allowed count of Units Is incorrectly Set. Please Check 'BC_LIMITS'";
                        }

                    case 10:
                        {
                            return "the maximum allowed count of PLCs Is incorrectly Set. Please Check 'BC_LIMITS'";
                        }
                    case 11:
                        {
                            return "the maximum allowed count of Batch Areas Is incorrectly Set. Please Check 'BC_LIMITS'";
                        }

                    default:
                        {
                            // Reached only when the constructor got a number outside 1 to 11. The
                            // number is then shown in the message.
                            return "Unknow limit exxceeding Value: " + Conversions.ToString(_LimitID);
                        }
                }
            }
        }
        public SystemConfigLimitError(int LimitId) : base("System Configuration Limit", ConsistencyErrorSeverety.Error)
        {
            _LimitID = LimitId;
        }
        /// <summary>
        /// Reads the eleven limit rows in order of NO and adds one error for each value outside its
        /// range. Every limit must be zero or more. Limits 3 to 8 also have upper bounds of 299,
        /// 149, 255, 16, 32 and 40. Limits 1, 2, 9, 10 and 11 have only the lower bound.
        /// </summary>
        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> returnValue = new List<ConsistencyError>();
            try
            {
                // Select returns an empty array when no row has NO = 1, and indexing [0] then
                // throws. The catch below turns that into a missing-limit error rather than
                // letting it escape.
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 1")[0]["LIMIT"]) < 0)
                    returnValue.Add(new SystemConfigLimitError(1));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 2")[0]["LIMIT"]) < 0)
                    returnValue.Add(new SystemConfigLimitError(2));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 3")[0]["LIMIT"]) < 0)
                    returnValue.Add(new SystemConfigLimitError(3));
                // The same row is read a second time for the upper bound. A value cannot be both
                // below 0 and above 299, so limit 3 adds at most one error. For example, 300 fails
                // here and 299 passes.
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 3")[0]["LIMIT"]) > 299)
                    returnValue.Add(new SystemConfigLimitError(3));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 4")[0]["LIMIT"]) < 0)
                    returnValue.Add(new SystemConfigLimitError(4));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 4")[0]["LIMIT"]) > 149)
                    returnValue.Add(new SystemConfigLimitError(4));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 5")[0]["LIMIT"]) < 0)
                    returnValue.Add(new SystemConfigLimitError(5));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 5")[0]["LIMIT"]) > 255)
                    returnValue.Add(new SystemConfigLimitError(5));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 6")[0]["LIMIT"]) < 0)
                    returnValue.Add(new SystemConfigLimitError(6));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 6")[0]["LIMIT"]) > 16)
                    returnValue.Add(new SystemConfigLimitError(6));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 7")[0]["LIMIT"]) < 0)
                    returnValue.Add(new SystemConfigLimitError(7));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 7")[0]["LIMIT"]) > 32)
                    returnValue.Add(new SystemConfigLimitError(7));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 8")[0]["LIMIT"]) < 0)
                    returnValue.Add(new SystemConfigLimitError(8));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 8")[0]["LIMIT"]) > 40)
                    returnValue.Add(new SystemConfigLimitError(8));
                // Limits 9, 10 and 11 hold counts rather than numbers. The default value 99999 for
                // them passes because only negatives are rejected.
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 9")[0]["LIMIT"]) < 0)
                    returnValue.Add(new SystemConfigLimitError(9));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 10")[0]["LIMIT"]) < 0)
                    returnValue.Add(new SystemConfigLimitError(10));
                if (Conversions.ToInteger(ConfigDataset.BC_LIMITS.Select("NO = 11")[0]["LIMIT"]) < 0)
                    returnValue.Add(new SystemConfigLimitError(11));
            }
            catch (Exception)
            {
                // Errors added before the failing row stay in the list. If limit 5 is missing, any
                // errors found for limits 1 to 4 are returned along with this one.
                returnValue.Add(new MissingSystemConfigLimitError());
            }

            return returnValue;
        }
    }
    /// <summary>
    /// Reports configured objects whose number, or whose count, goes beyond the value held in
    /// BC_LIMITS. It does not override CanRepair or Repair.
    /// </summary>
    [ComVisible(true)]
    public class SystemConfigLimitViolationError : ConsistencyError
    {
        private int _LimitID;
        public override string Description
        {
            get
            {
                // Uses the same limit numbers as SystemConfigLimitError. Here cases 1 to 8
                // describe a number being exceeded and cases 9 to 11 a count being reached.
                switch (_LimitID)
                {
                    case 1:
                        {
                            return "the maximum Area number (NO) is exceeded. Please chek your license and/or Configuration";
                        }

                    case 2:
                        {
                            return "the Class number (NO) is exceeded. Please chek your license and/or Configuration";
                        }

                    case 3:
                        {
                            return "the maximum Unit number (NO) is exceeded. The PLC does not support this amout of units";
                        }

                    case 4:
                        {
                            return "the maximum Step number (NO) is exceeded. The PLC does not support this amout of Steps";
                        }

                    case 5:
                        {
                            return "the maximum Phase number (NO) is exceeded. The PLC does not support this amout of Phases";
                        }

                    case 6:
                        {
                            return "the maximum Parameter number (NO) is exceeded. The PLC does not support this amout of Parameters";
                        }

                    case 7:
                        {
                            return "the maximum Class Property (NO) is exceeded. Please chek your license and/or Configuration";
                        }

                    case 8:
                        {
                            return "the maximum Parameter Module Number (NO) is exceeded. The PLC does not support this amout of Parameter Modules";
                        }

                    case 9:
                        {
                            return "the maximum allowed count of Units is reached. Check your License, and/or your Configuration'";
                        }

                    case 10:
                        {
                            return "the maximum allowed count of PLCs is reached. Check your License, and/or your Configuration'";
                        }
                    case 11:
                        {
                            return "the maximum allowed count of Batch Areas is reached. Check your License, and/or your Configuration'";
                        }

                    default:
                        {
                            return "Unknow limit exxceeding Value: " + Conversions.ToString(_LimitID);
                        }
                }
            }
        }
        /// <summary>
        /// The limit number kept here decides which message Description returns.
        /// </summary>
        public SystemConfigLimitViolationError(int LimitId) : base("System Configuration Limit", ConsistencyErrorSeverety.Error)
        {
            _LimitID = LimitId;
        }
        public override string RepairDetails
        {
            get
            {
                string returnValue = "Check your Configuration and Adjust the values acording the Limtis";
                return returnValue;
            }
        }
        /// <summary>
        /// Unlike SystemConfigLimitError.Check, this method needs all eleven limit rows to be
        /// present. FindByNO returns null for a missing key, so reading Limit.LIMIT then throws,
        /// and the exception is logged and rethrown rather than reported as an error.
        /// </summary>
        public static IEnumerable<ConsistencyError> Check(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> returnValue = new List<ConsistencyError>();
            try
            {
                // LimitCheckId is reused for both the row lookup and the error, so each error
                // carries the limit number that was violated.
                int LimitCheckId = 1;
                var Limit = ConfigDataset.BC_LIMITS.FindByNO(LimitCheckId);

                // The filter is built from the limit value. With the default AreaMax of 99 it
                // reads "NO > 99", so an area numbered 100 gives one error however many areas
                // exceed the limit.
                DataRow[] rows = ConfigDataset.BC_AREAS.Select("NO > " + Conversions.ToString(Limit.LIMIT));
                if (rows.Length > 0)
                    returnValue.Add(new SystemConfigLimitViolationError(LimitCheckId));
                LimitCheckId = 2;
                Limit = ConfigDataset.BC_LIMITS.FindByNO(LimitCheckId);
                rows = ConfigDataset.BC_CLASSES.Select("NO > " + Conversions.ToString(Limit.LIMIT));
                if (rows.Length > 0)
                    returnValue.Add(new SystemConfigLimitViolationError(LimitCheckId));
                LimitCheckId = 3;
                Limit = ConfigDataset.BC_LIMITS.FindByNO(LimitCheckId);
                rows = ConfigDataset.BC_UNITS.Select("NO > " + Conversions.ToString(Limit.LIMIT));
                if (rows.Length > 0)
                    returnValue.Add(new SystemConfigLimitViolationError(LimitCheckId));
                LimitCheckId = 4;
                Limit = ConfigDataset.BC_LIMITS.FindByNO(LimitCheckId);
                // Limit 4 is checked against the NO column of BC_STEP_PHASES.
                rows = ConfigDataset.BC_STEP_PHASES.Select("NO > " + Conversions.ToString(Limit.LIMIT));
                if (rows.Length > 0)
                    returnValue.Add(new SystemConfigLimitViolationError(LimitCheckId));
                LimitCheckId = 5;
                Limit = ConfigDataset.BC_LIMITS.FindByNO(LimitCheckId);
                rows = ConfigDataset.BC_PHASES.Select("NO > " + Conversions.ToString(Limit.LIMIT));
                if (rows.Length > 0)
                    returnValue.Add(new SystemConfigLimitViolationError(LimitCheckId));
                // Limit 6 is measured per phase: it counts each phase's child parameter rows
                // rather than comparing a NO column.
                LimitCheckId = 6;
                Limit = ConfigDataset.BC_LIMITS.FindByNO(LimitCheckId);
                // Parameters
                foreach (var Phase in ConfigDataset.BC_PHASES)
                {
                    // Phases marked as deleted are skipped so that their parameters are not
                    // counted against the limit.
                    if (Phase.RowState == DataRowState.Deleted)
                        continue;
                    rows = Phase.GetBC_PARAMSRows();
                    // With the default of 16, a phase with 17 parameters triggers the error and
                    // one with exactly 16 does not.
                    if (rows.Length > Limit.LIMIT)
                    {
                        returnValue.Add(new SystemConfigLimitViolationError(LimitCheckId));
                        // Stops at the first phase over the limit, so limit 6 adds at most one
                        // error no matter how many phases exceed it.
                        break;
                    }
                }
                LimitCheckId = 7;
                Limit = ConfigDataset.BC_LIMITS.FindByNO(LimitCheckId);
                rows = ConfigDataset.BC_PROPERTIES.Select("NO > " + Conversions.ToString(Limit.LIMIT));
                if (rows.Length > 0)
                    returnValue.Add(new SystemConfigLimitViolationError(LimitCheckId));
                LimitCheckId = 8;
                Limit = ConfigDataset.BC_LIMITS.FindByNO(LimitCheckId);
                // Limit 8 compares the NO column of BC_PARAMS, which is separate from the
                // per-phase count checked under limit 6.
                rows = ConfigDataset.BC_PARAMS.Select("NO > " + Conversions.ToString(Limit.LIMIT));
                if (rows.Length > 0)
                    returnValue.Add(new SystemConfigLimitViolationError(LimitCheckId));
                // Limits 9 to 11 compare row counts, not numbers. Select with no filter returns
                // the current rows, so deleted rows are left out of the count.
                LimitCheckId = 9;
                Limit = ConfigDataset.BC_LIMITS.FindByNO(LimitCheckId);
                rows = ConfigDataset.BC_UNITS.Select();
                // An error appears only when the count is strictly greater than the limit. A limit
                // of 5 allows five units and flags six.
                if (rows.Length > Limit.LIMIT)
                    returnValue.Add(new SystemConfigLimitViolationError(LimitCheckId));
                LimitCheckId = 10;
                Limit = ConfigDataset.BC_LIMITS.FindByNO(LimitCheckId);
                rows = ConfigDataset.BC_PLCS.Select();
                if (rows.Length > Limit.LIMIT)
                    returnValue.Add(new SystemConfigLimitViolationError(LimitCheckId));

                LimitCheckId = 11;
                Limit = ConfigDataset.BC_LIMITS.FindByNO(LimitCheckId);
                rows = ConfigDataset.BC_AREAS.Select();
                if (rows.Length > Limit.LIMIT)
                    returnValue.Add(new SystemConfigLimitViolationError(LimitCheckId));


            }
            catch (Exception ex)
            {
                // Logs the failure before rethrowing, so the caller still sees the original
                // exception and no partial list is returned.
                Log.Error(ex);
                throw;
            }

            return returnValue;
        }
    }
    /// <summary>
    /// Raised by SystemConfigLimitError.Check when a limit row cannot be read. Its Repair adds the
    /// missing rows with default values.
    /// </summary>
    [ComVisible(true)]
    public class MissingSystemConfigLimitError : ConsistencyError
    {
        public override string Description
        {
            get
            {
                string returnValue = "There are missing limit definitions in the configuration database. Please check 'BC_LIMITS'";
                return returnValue;
            }
        }

        /// <summary>
        /// Shares its category text with the two limit error classes, so all three group under the
        /// same heading.
        /// </summary>
        public MissingSystemConfigLimitError() : base("System Configuration Limit", ConsistencyErrorSeverety.Error)
        {
        }

        public override bool CanRepair
        {
            get
            {
                bool returnValue = true;
                return returnValue;
            }
        }

        public override string RepairDetails
        {
            get
            {
                string returnValue = "Create System Limit with Default Values";
                return returnValue;
            }
        }

        /// <summary>
        /// Checks each limit number from 1 to 11 and adds a row only where none exists. Rows
        /// already present keep their values, even values that are out of range, so running Repair
        /// twice adds nothing the second time.
        /// </summary>
        public override void Repair(BatchConfigDataSet DataSet)
        {
            // Select is used only to test whether the row exists. An empty result means NO = 1 has
            // to be created.
            var rows = DataSet.BC_LIMITS.Select("NO = 1");
            if (rows.Length == 0)
            {
                var AreaMAx = DataSet.BC_LIMITS.NewBC_LIMITSRow();
                AreaMAx.NO = 1;
                AreaMAx.DESCRIPTION = "AreaMax";
                // Each default passes the range checks in SystemConfigLimitError.Check. For
                // example, 99 is not negative, and limit 1 has no upper bound.
                AreaMAx.LIMIT = 99;
                DataSet.BC_LIMITS.AddBC_LIMITSRow(AreaMAx);
            }
            rows = DataSet.BC_LIMITS.Select("NO = 2");
            if (rows.Length == 0)
            {
                var KlassMax = DataSet.BC_LIMITS.NewBC_LIMITSRow();
                KlassMax.NO = 2;
                KlassMax.DESCRIPTION = "KlassMax";
                // Limit 2 has only a lower bound in SystemConfigLimitError.Check, so 999 is
                // accepted.
                KlassMax.LIMIT = 999;
                DataSet.BC_LIMITS.AddBC_LIMITSRow(KlassMax);
            }
            rows = DataSet.BC_LIMITS.Select("NO = 3");
            if (rows.Length == 0)
            {
                var UnitMax = DataSet.BC_LIMITS.NewBC_LIMITSRow();
                UnitMax.NO = 3;
                UnitMax.DESCRIPTION = "UnitMax";
                UnitMax.LIMIT = 199;
                DataSet.BC_LIMITS.AddBC_LIMITSRow(UnitMax);
            }
            rows = DataSet.BC_LIMITS.Select("NO = 4");
            if (rows.Length == 0)
            {
                var StepMax = DataSet.BC_LIMITS.NewBC_LIMITSRow();
                StepMax.NO = 4;
                StepMax.DESCRIPTION = "StepMax";
                // StepMax defaults to 149, which is exactly the upper bound that
                // SystemConfigLimitError.Check allows for limit 4.
                StepMax.LIMIT = 149;
                DataSet.BC_LIMITS.AddBC_LIMITSRow(StepMax);
            }
            rows = DataSet.BC_LIMITS.Select("NO = 5");
            if (rows.Length == 0)
            {
                var PhaseNoMax = DataSet.BC_LIMITS.NewBC_LIMITSRow();
                PhaseNoMax.NO = 5;
                PhaseNoMax.DESCRIPTION = "PhasenNoMax";
                // The default of 199 is within the bound of 255 that SystemConfigLimitError.Check
                // allows for limit 5.
                PhaseNoMax.LIMIT = 199;
                DataSet.BC_LIMITS.AddBC_LIMITSRow(PhaseNoMax);
            }
            rows = DataSet.BC_LIMITS.Select("NO = 6");
            if (rows.Length == 0)
            {
                var ParamProPhase = DataSet.BC_LIMITS.NewBC_LIMITSRow();
                ParamProPhase.NO = 6;
                ParamProPhase.DESCRIPTION = "ParamProPhase";
                // The defaults 16, 32 and 40 for limits 6, 7 and 8 each sit exactly at the upper
                // bound that SystemConfigLimitError.Check allows.
                ParamProPhase.LIMIT = 16;
                DataSet.BC_LIMITS.AddBC_LIMITSRow(ParamProPhase);
            }
            rows = DataSet.BC_LIMITS.Select("NO = 7");
            if (rows.Length == 0)
            {
                var PropertyMax = DataSet.BC_LIMITS.NewBC_LIMITSRow();
                PropertyMax.NO = 7;
                PropertyMax.DESCRIPTION = "PropertyMax";
                PropertyMax.LIMIT = 32;
                DataSet.BC_LIMITS.AddBC_LIMITSRow(PropertyMax);
            }
            rows = DataSet.BC_LIMITS.Select("NO = 8");
            if (rows.Length == 0)
            {
                var ParaModulMax = DataSet.BC_LIMITS.NewBC_LIMITSRow();
                ParaModulMax.NO = 8;
                ParaModulMax.DESCRIPTION = "ParaModulMax";
                ParaModulMax.LIMIT = 40;
                DataSet.BC_LIMITS.AddBC_LIMITSRow(ParaModulMax);
            }
            rows = DataSet.BC_LIMITS.Select("NO = 9");
            if (rows.Length == 0)
            {
                var UnitCountMax = DataSet.BC_LIMITS.NewBC_LIMITSRow();
                UnitCountMax.NO = 9;
                UnitCountMax.DESCRIPTION = "UnitCountMax";
                // Limits 9, 10 and 11 default to 99999. In SystemConfigLimitViolationError.Check
                // that flags a table only once it holds 100000 or more rows.
                UnitCountMax.LIMIT = 99999;
                DataSet.BC_LIMITS.AddBC_LIMITSRow(UnitCountMax);
            }
            rows = DataSet.BC_LIMITS.Select("NO = 10");
            if (rows.Length == 0)
            {
                var PlcCountMax = DataSet.BC_LIMITS.NewBC_LIMITSRow();
                PlcCountMax.NO = 10;
                PlcCountMax.DESCRIPTION = "PlcCountMax";
                PlcCountMax.LIMIT = 99999;
                DataSet.BC_LIMITS.AddBC_LIMITSRow(PlcCountMax);
            }
            rows = DataSet.BC_LIMITS.Select("NO = 11");
            if (rows.Length == 0)
            {
                var AreaCountMax = DataSet.BC_LIMITS.NewBC_LIMITSRow();
                AreaCountMax.NO = 11;
                AreaCountMax.DESCRIPTION = "AreaCountMax";
                AreaCountMax.LIMIT = 99999;
                DataSet.BC_LIMITS.AddBC_LIMITSRow(AreaCountMax);
            }
        }
    }

}
