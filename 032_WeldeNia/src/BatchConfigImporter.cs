using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace SeldaRio.BatchXpert.DataBase.BatchConfiguration
{
    /// <summary>
    /// Copies configuration objects (areas, enumerations, recipes, recipe steps, setpoints, control-module
    /// assignments) into a batch configuration; the source rows may come from the same or another data set.
    /// Copies get the next free numbers and IDs of the target.
    /// </summary>
    public class BatchConfigImporter
    {
        private readonly BatchConfigDataSet Target;

        public BatchConfigImporter(BatchConfigDataSet target)
        {
            Target = target;
        }

        private static int Next(DataTable table, string column, string filter = null)
        {
            int max = 0;
            foreach (DataRow r in table.Select(filter))
                if (r[column] != DBNull.Value) max = Math.Max(max, Convert.ToInt32(r[column]));
            return max + 1;
        }

        /// <summary>Adds a copy of source (column by column) to the target table, with the given values instead.</summary>
        private DataRow Copy(DataRow source, params object[] columnsAndValues)
        {
            DataTable table = Target.Tables[source.Table.TableName];
            DataRow row = table.NewRow();
            foreach (DataColumn c in source.Table.Columns)
                if (table.Columns.Contains(c.ColumnName)) row[c.ColumnName] = source[c];
            for (int i = 0; i < columnsAndValues.Length; i += 2)
                row[(string)columnsAndValues[i]] = columnsAndValues[i + 1] ?? DBNull.Value;
            table.Rows.Add(row);
            return row;
        }

        public void ImportEnumeration(BatchConfigDataSet.BC_ENUMSRow source)
        {
            int no = Next(Target.BC_ENUMS, "NO");
            Copy(source, "NO", no);
            foreach (BatchConfigDataSet.BC_ENUM_VALSRow value in source.Table.DataSet.Tables["BC_ENUM_VALS"].Select("BC_ENUM_NO = " + source.NO))
                Copy(value, "BC_ENUM_NO", no);
        }

        /// <summary>Copies an area with its classes (properties, phases, parameters, recipes) and recipe texts.</summary>
        public void ImportBatchArea(BatchConfigDataSet.BC_AREASRow source)
        {
            int areaNo = Next(Target.BC_AREAS, "NO");
            Copy(source, "NO", areaNo);
            DataSet src = source.Table.DataSet;
            foreach (DataRow text in src.Tables["BC_RECIPE_TEXT"].Select("BC_AREA_NO = " + source.NO))
                Copy(text, "ID", Next(Target.BC_RECIPE_TEXT, "ID"), "BC_AREA_NO", areaNo);
            foreach (BatchConfigDataSet.BC_CLASSESRow cls in src.Tables["BC_CLASSES"].Select("BC_AREA_NO = " + source.NO))
            {
                int classNo = Next(Target.BC_CLASSES, "NO");
                Copy(cls, "NO", classNo, "BC_AREA_NO", areaNo);
                foreach (DataRow property in src.Tables["BC_PROPERTIES"].Select("BC_CLASS_NO = " + cls.NO))
                    Copy(property, "ID", Next(Target.BC_PROPERTIES, "ID"), "BC_CLASS_NO", classNo);
                var phaseIds = new Dictionary<int, int>();
                var paramIds = new Dictionary<int, int>();
                foreach (BatchConfigDataSet.BC_PHASESRow phase in cls.GetBC_PHASESRows())
                {
                    phaseIds[phase.ID] = Next(Target.BC_PHASES, "ID");
                    Copy(phase, "ID", phaseIds[phase.ID], "BC_CLASS_NO", classNo);
                    foreach (BatchConfigDataSet.BC_PARAMSRow param in phase.GetBC_PARAMSRows())
                    {
                        paramIds[param.ID] = Next(Target.BC_PARAMS, "ID");
                        Copy(param, "ID", paramIds[param.ID], "BC_PHASE_ID", phaseIds[phase.ID]);
                    }
                }
                foreach (BatchConfigDataSet.BC_RECIPESRow recipe in cls.GetBC_RECIPESRows())
                {
                    var copy = (BatchConfigDataSet.BC_RECIPESRow)Copy(recipe, "ID", Next(Target.BC_RECIPES, "ID"), "BC_CLASS_NO", classNo);
                    foreach (BatchConfigDataSet.BC_STEP_PHASESRow step in recipe.GetBC_STEP_PHASESRows())
                        CopyStep(step, copy, step.NO, phaseIds[step.BC_PHASE_ID], paramIds);
                }
            }
        }

        /// <summary>Copies a unit recipe into a class under a new recipe number (with its recipe text when the area has none).</summary>
        public void ImportUnitProcedure(BatchConfigDataSet.BC_RECIPESRow source, BatchConfigDataSet.BC_CLASSESRow cls, int recipeNo)
        {
            BatchConfigDataSet.BC_RECIPE_TEXTRow text = source.GetRecipeText();
            if (text != null && Target.BC_RECIPE_TEXT.Select(string.Format("BC_AREA_NO = {0} AND NO = {1}", cls.BC_AREA_NO, recipeNo)).Length == 0)
                Copy(text, "ID", Next(Target.BC_RECIPE_TEXT, "ID"), "NO", recipeNo, "BC_AREA_NO", cls.BC_AREA_NO);
            CopyRecipe(source, cls, recipeNo);
        }

        /// <summary>Copies a recipe (its text and the unit recipes of every class of its area) under the next free number.</summary>
        public void ImportRecipeText(BatchConfigDataSet.BC_RECIPE_TEXTRow source, BatchConfigDataSet.BC_AREASRow area)
        {
            CopyRecipe(source, area, Next(Target.BC_RECIPE_TEXT, "NO", "BC_AREA_NO = " + area.NO));
        }

        /// <summary>Copies a recipe (its text and the unit recipes of every class of its area) to the area under number newNo.</summary>
        public void CopyRecipe(BatchConfigDataSet.BC_RECIPE_TEXTRow source, BatchConfigDataSet.BC_AREASRow area, int newNo)
        {
            Copy(source, "ID", Next(Target.BC_RECIPE_TEXT, "ID"), "NO", newNo, "BC_AREA_NO", area.NO);
            DataSet src = source.Table.DataSet;
            foreach (BatchConfigDataSet.BC_CLASSESRow srcClass in src.Tables["BC_CLASSES"].Select("BC_AREA_NO = " + source.BC_AREA_NO))
            {
                DataRow[] targetClass = Target.BC_CLASSES.Select(string.Format("BC_AREA_NO = {0} AND NO = {1}", area.NO, srcClass.NO));
                if (targetClass.Length == 0) continue;
                foreach (BatchConfigDataSet.BC_RECIPESRow recipe in srcClass.GetBC_RECIPESRows().Where(r => r.BC_RECIPE_NO == source.NO))
                    CopyRecipe(recipe, (BatchConfigDataSet.BC_CLASSESRow)targetClass[0], newNo);
            }
        }

        private void CopyRecipe(BatchConfigDataSet.BC_RECIPESRow source, BatchConfigDataSet.BC_CLASSESRow cls, int recipeNo)
        {
            var copy = (BatchConfigDataSet.BC_RECIPESRow)Copy(source, "ID", Next(Target.BC_RECIPES, "ID"), "BC_RECIPE_NO", recipeNo, "BC_CLASS_NO", cls.NO);
            foreach (BatchConfigDataSet.BC_STEP_PHASESRow step in source.GetBC_STEP_PHASESRows())
                CopyStep(step, copy, step.NO, TargetPhaseId(step.BC_PHASESRow, cls.NO), null);
        }

        /// <summary>The ID of the target's phase for a source phase: the same row, else the phase of that number in the class.</summary>
        private int TargetPhaseId(BatchConfigDataSet.BC_PHASESRow phase, int classNo)
        {
            if (phase.Table.DataSet == Target && phase.BC_CLASS_NO == classNo) return phase.ID;
            DataRow[] rows = Target.BC_PHASES.Select(string.Format("BC_CLASS_NO = {0} AND NO = {1}", classNo, phase.NO));
            if (rows.Length == 0) throw new InvalidOperationException(string.Format("Phase {0} does not exist in class {1}.", phase.NO, classNo));
            return (int)rows[0]["ID"];
        }

        private int TargetParamId(BatchConfigDataSet.BC_PARAMSRow param, int phaseId)
        {
            if (param.Table.DataSet == Target && param.BC_PHASE_ID == phaseId) return param.ID;
            DataRow[] rows = Target.BC_PARAMS.Select(string.Format("BC_PHASE_ID = {0} AND NO = {1}", phaseId, param.NO));
            return rows.Length == 0 ? -1 : (int)rows[0]["ID"];
        }

        private void CopyStep(BatchConfigDataSet.BC_STEP_PHASESRow step, BatchConfigDataSet.BC_RECIPESRow recipe, int no, int phaseId, Dictionary<int, int> paramIds)
        {
            int stepId = Next(Target.BC_STEP_PHASES, "ID");
            Copy(step, "ID", stepId, "NO", no, "BC_RECIPE_ID", recipe.ID, "BC_PHASE_ID", phaseId);
            foreach (BatchConfigDataSet.BC_STEP_SETPOINTSRow setpoint in step.GetBC_STEP_SETPOINTSRows())
            {
                int paramId = paramIds != null ? paramIds[setpoint.BC_PARAM_ID] : TargetParamId(setpoint.BC_PARAMSRow, phaseId);
                if (paramId >= 0) Copy(setpoint, "ID", Next(Target.BC_STEP_SETPOINTS, "ID"), "BC_STEP_PHASE_ID", stepId, "BC_PARAM_ID", paramId);
            }
        }

        /// <summary>Adds a step for the phase to the end of the recipe, its setpoints at the parameters' defaults.</summary>
        public void ImportRecipeStepApending(BatchConfigDataSet.BC_PHASESRow phase, BatchConfigDataSet.BC_RECIPESRow recipe)
        {
            ImportRecipeStep(phase, recipe, Next(Target.BC_STEP_PHASES, "NO", "BC_RECIPE_ID = " + recipe.ID));
        }

        /// <summary>Adds a copy of the step (with its setpoints) to the end of the recipe.</summary>
        public void ImportRecipeStepApending(BatchConfigDataSet.BC_STEP_PHASESRow step, BatchConfigDataSet.BC_RECIPESRow recipe)
        {
            ImportRecipeStep(step, recipe, Next(Target.BC_STEP_PHASES, "NO", "BC_RECIPE_ID = " + recipe.ID));
        }

        /// <summary>Inserts a step for the phase at number no (later steps move one on), setpoints at the defaults.</summary>
        public void ImportRecipeStep(BatchConfigDataSet.BC_PHASESRow phase, BatchConfigDataSet.BC_RECIPESRow recipe, int no)
        {
            MakeRoom(recipe, no);
            int phaseId = TargetPhaseId(phase, recipe.BC_CLASS_NO);
            var step = Target.BC_STEP_PHASES.NewBC_STEP_PHASESRow();
            step.ID = Next(Target.BC_STEP_PHASES, "ID");
            step.NO = no;
            step.BC_RECIPE_ID = recipe.ID;
            step.BC_PHASE_ID = phaseId;
            Target.BC_STEP_PHASES.Rows.Add(step);
            SetSetpointsToDefault(step, Target.BC_PHASES.FindByID(phaseId).GetBC_PARAMSRows());
        }

        /// <summary>Inserts a copy of the step (with its setpoints) at number no; later steps move one on.</summary>
        public void ImportRecipeStep(BatchConfigDataSet.BC_STEP_PHASESRow step, BatchConfigDataSet.BC_RECIPESRow recipe, int no)
        {
            MakeRoom(recipe, no);
            CopyStep(step, recipe, no, TargetPhaseId(step.BC_PHASESRow, recipe.BC_CLASS_NO), null);
        }

        private void MakeRoom(BatchConfigDataSet.BC_RECIPESRow recipe, int no)
        {
            foreach (DataRow later in Target.BC_STEP_PHASES.Select(string.Format("BC_RECIPE_ID = {0} AND NO >= {1}", recipe.ID, no), "NO DESC"))
                later["NO"] = (int)later["NO"] + 1;
        }

        /// <summary>Sets the step's setpoints of the parameters to the parameters' default values (adding missing setpoints).</summary>
        public void SetSetpointsToDefault(BatchConfigDataSet.BC_STEP_PHASESRow step, BatchConfigDataSet.BC_PARAMSRow[] parameters)
        {
            foreach (BatchConfigDataSet.BC_PARAMSRow param in parameters)
                SetSetpoint(step, param, param["VAL"]);
        }

        /// <summary>Gives the destination step the source step's setpoints of the parameters (defaults where the source has none).</summary>
        public void CopySetpoints(BatchConfigDataSet.BC_STEP_PHASESRow source, BatchConfigDataSet.BC_STEP_PHASESRow destination, BatchConfigDataSet.BC_PARAMSRow[] parameters)
        {
            foreach (BatchConfigDataSet.BC_PARAMSRow param in parameters)
            {
                DataRow[] sp = source.Table.DataSet.Tables["BC_STEP_SETPOINTS"].Select(string.Format("BC_STEP_PHASE_ID = {0} AND BC_PARAM_ID = {1}", source.ID, param.ID));
                SetSetpoint(destination, param, sp.Length > 0 ? sp[0]["VAL"] : param["VAL"]);
            }
        }

        private void SetSetpoint(BatchConfigDataSet.BC_STEP_PHASESRow step, BatchConfigDataSet.BC_PARAMSRow param, object value)
        {
            DataRow[] rows = Target.BC_STEP_SETPOINTS.Select(string.Format("BC_STEP_PHASE_ID = {0} AND BC_PARAM_ID = {1}", step.ID, param.ID));
            if (rows.Length > 0)
            {
                rows[0]["VAL"] = value;
                return;
            }
            DataRow row = Target.BC_STEP_SETPOINTS.NewRow();
            row["ID"] = Next(Target.BC_STEP_SETPOINTS, "ID");
            row["BC_STEP_PHASE_ID"] = step.ID;
            row["BC_PARAM_ID"] = param.ID;
            row["VAL"] = value;
            Target.BC_STEP_SETPOINTS.Rows.Add(row);
        }

        /// <summary>Assigns a control module (row of BC_ACT, BC_AIN, ...) to a unit (BC_UNIT_CM), once.</summary>
        public void AddControlModuleUnitAssignment(DataRow controlModule, BatchConfigDataSet.BC_UNITSRow unit)
        {
            string type = controlModule.Table.TableName.Remove(0, 3).ToUpper();
            object[] key = { unit.BC_PLC_NO, unit.NO, controlModule["BC_PLC_NO"], controlModule["NO"], type };
            if (Target.BC_UNIT_CM.Rows.Find(key) != null) return;
            Target.BC_UNIT_CM.Rows.Add(key);
        }
    }
}
