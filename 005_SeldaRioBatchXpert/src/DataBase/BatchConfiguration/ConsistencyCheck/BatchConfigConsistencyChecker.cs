/*
 * Runs groups of consistency checks against a BatchConfigDataSet and returns the errors they
 * report as one list. FastCheck runs five checks. DeepCheck starts with FastCheck's results and
 * adds fourteen more checks, then writes the combined list to the debug log. Each CheckAndRepair
 * method runs its check, calls Repair on every error whose CanRepair is true, then checks again.
 * All methods share one static logger, and any exception a check throws is logged and rethrown.
 */
using System;
using System.Diagnostics;
using Microsoft.VisualBasic;
using System.Collections.Generic;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck
{
    [System.Runtime.InteropServices.ComVisible(true)]
    public sealed class BatchConfigConsistencyChecker
    {
        /// <summary>
        /// Shared by all static methods, so every message goes under the same logger name.
        /// </summary>
        static private SeldaRio.Logging.Logger Log = new SeldaRio.Logging.Logger("Consistency Check");
        public BatchConfigConsistencyChecker()
        {
        }

        /// <summary>
        /// Emits nothing for an empty list. Otherwise it writes one debug entry with a header line
        /// and then one line per error: the severity as its integer value, the error's runtime type
        /// name and its description, joined by " :".
        /// </summary>
        private static void WriteLog(List<ConsistencyError> list)
        {
            if (list.Count > 0) {
                System.Text.StringBuilder text = new System.Text.StringBuilder();
                text.Append("Found Consistency Errors:");
                text.Append("\r\n");

                foreach (ConsistencyError error in list) {
                    text.Append(((int)error.Severity).ToString());
                    text.Append(" :");
                    text.Append(error.GetType().Name);
                    text.Append(" :");
                    text.Append(error.Description);
                    text.Append("\r\n");
                }

                Log.Debug(text);
            }
        }
        /// <summary>
        /// Results are appended in the fixed order of the calls below. If a check throws, the
        /// exception is logged and rethrown, so the caller never gets a partial list. This method
        /// does not call WriteLog.
        /// </summary>
        public static List<ConsistencyError> FastCheck(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> errors = new List<ConsistencyError>();

            try {
                Log.Info("Checking Database Consistency");

                errors.AddRange(DefaultEnumerationsError.Check(ConfigDataset));
                errors.AddRange(DefaultEngineeringUnitsError.Check(ConfigDataset));
                errors.AddRange(DefaultParameterVisuTypeError.Check(ConfigDataset));
                errors.AddRange(DefaultParameterTypeError.Check(ConfigDataset));
                errors.AddRange(SystemConfigLimitError.Check(ConfigDataset));
            } catch (Exception ex) {
                Log.Error(ex);
                throw;
            }

            return errors;
        }

        public static List<ConsistencyError> FastCheckAndRepair(BatchConfigDataSet ConfigDataset)
        {
            // The loop walks the list FastCheck built before any repair ran, so repairs that
            // change the dataset do not change which errors are visited.
            foreach (ConsistencyError error in FastCheck(ConfigDataset)) {
                if (error.CanRepair) {
                    Log.Debug("Repairing Error: " + error.ToString());
                    error.Repair(ConfigDataset);
                }
            }

            // A second check reports what is still wrong after repair, including errors that could
            // not be repaired.
            return FastCheck(ConfigDataset);
        }

        public static List<ConsistencyError> DeepCheck(BatchConfigDataSet ConfigDataset)
        {
            List<ConsistencyError> errors = new List<ConsistencyError>();

            try {
                Log.Debug("Checking Database");

                // The fast checks run first, so the deep result always contains the fast-check
                // errors as well.
                errors.AddRange(FastCheck(ConfigDataset));
                errors.AddRange(RecipeParameterInconsistentError.Check(ConfigDataset));
                errors.AddRange(RecipeParameterLimitError.Check(ConfigDataset));
                errors.AddRange(ParameterLimitError.Check(ConfigDataset));
                errors.AddRange(ParameterUniqueError.Check(ConfigDataset));
                errors.AddRange(RecipeTextMissingError.Check(ConfigDataset));
                errors.AddRange(SystemConfigLimitViolationError.Check(ConfigDataset));
                errors.AddRange(RecipeStepNumberingInconsistentError.Check(ConfigDataset));
                errors.AddRange(CMUniqueOutputAssignment.Check(ConfigDataset));
                errors.AddRange(CMUniqueInputAssignment.Check(ConfigDataset));
                errors.AddRange(CMUniqueAnalogInputAssignment.Check(ConfigDataset));
                errors.AddRange(CMUniqueAnalogOutputAssignment.Check(ConfigDataset));
                errors.AddRange(CMUniqueFrequencyConverterAssignment.Check(ConfigDataset));

                errors.AddRange(CMAbandonedCMUnitAssignment.Check(ConfigDataset));
                errors.AddRange(CMAssignmentUnique.Check(ConfigDataset));

                // Only deep checks write the error details; a clean result writes nothing.
                WriteLog(errors);
            } catch (Exception ex) {
                Log.Error(ex);
                throw;
            }

            return errors;
        }

        public static List<ConsistencyError> DeepCheckAndRepair(BatchConfigDataSet ConfigDataset)
        {
            // Each DeepCheck call also runs FastCheck, so this method runs the five fast checks
            // twice.
            foreach (ConsistencyError error in DeepCheck(ConfigDataset)) {
                if (error.CanRepair) {
                    Log.Debug("Repairing Error: " + error.ToString());
                    error.Repair(ConfigDataset);
                }
            }

            return DeepCheck(ConfigDataset);
        }
    }
}
