/*
 * Table adapters that fill the typed tables of BatchConfigDataSet from SQL Server. Each adapter
 * binds the shared TableAdapterBase to one table type, and the common base supplies a connection
 * built from BatchConfig.DefaultSQLConnectionString. The specialized methods pass a query text
 * plus pairs of parameter name and value to the inherited FillBy or GetDataBy. FillBy loads rows
 * into a table the caller gives, while GetDataBy returns a table. Values are given as named
 * parameters such as @ClassNo next to the query text, rather than formatted into it.
 */
using System.Data.SqlClient;

namespace SeldaRio.BatchXpert.DataBase.BatchConfigDataSetTableAdapters
{
    /// <summary>
    /// Base of the adapters of BatchConfigDataSet: without a connection of its own an adapter uses the BatchConfig
    /// connection of the settings.
    /// </summary>
    public abstract class BatchConfigTableAdapter<TTable> : TableAdapterBase<TTable> where TTable : System.Data.DataTable, new()
    {
        /// <summary>
        /// A new connection object is made on each call, from the connection string as it stands at
        /// that moment.
        /// </summary>
        protected override SqlConnection CreateDefaultConnection()
        {
            return new SqlConnection(BatchConfig.DefaultSQLConnectionString);
        }
    }

    public class BC_ACTTableAdapter : BatchConfigTableAdapter<BatchConfigDataSet.BC_ACTDataTable> { }

    public class BC_AREASTableAdapter : BatchConfigTableAdapter<BatchConfigDataSet.BC_AREASDataTable> { }

    public class BC_CLASSESTableAdapter : BatchConfigTableAdapter<BatchConfigDataSet.BC_CLASSESDataTable> { }

    public class BC_ENG_UNITSTableAdapter : BatchConfigTableAdapter<BatchConfigDataSet.BC_ENG_UNITSDataTable> { }

    public class BC_ENUMSTableAdapter : BatchConfigTableAdapter<BatchConfigDataSet.BC_ENUMSDataTable> { }

    public class BC_PLCSTableAdapter : BatchConfigTableAdapter<BatchConfigDataSet.BC_PLCSDataTable> { }

    public class BC_RECIPESTableAdapter : BatchConfigTableAdapter<BatchConfigDataSet.BC_RECIPESDataTable> { }

    public class BC_ENUM_VALSTableAdapter : BatchConfigTableAdapter<BatchConfigDataSet.BC_ENUM_VALSDataTable>
    {
        public int FillByEnumNo(BatchConfigDataSet.BC_ENUM_VALSDataTable dataTable, int EnumNo)
        {
            // Values of one enumeration, ordered by NO.
            return FillBy(dataTable, "SELECT * FROM BC_ENUM_VALS WHERE BC_ENUM_NO = @EnumNo ORDER BY NO", "@EnumNo", EnumNo);
        }
    }

    public class BC_PARAMSTableAdapter : BatchConfigTableAdapter<BatchConfigDataSet.BC_PARAMSDataTable>
    {
        public int FillByParameterId(BatchConfigDataSet.BC_PARAMSDataTable dataTable, int ID)
        {
            return FillBy(dataTable, "SELECT * FROM BC_PARAMS WHERE ID = @ID", "@ID", ID);
        }

        public BatchConfigDataSet.BC_PARAMSDataTable GetDataByPhaseId(int PhaseID)
        {
            // Unlike the fill methods, this returns a new table, holding the parameters of one
            // phase ordered by NO.
            return GetDataBy("SELECT * FROM BC_PARAMS WHERE BC_PHASE_ID = @PhaseID ORDER BY NO", "@PhaseID", PhaseID);
        }
    }

    public class BC_RECIPE_TEXTTableAdapter : BatchConfigTableAdapter<BatchConfigDataSet.BC_RECIPE_TEXTDataTable>
    {
        public BatchConfigDataSet.BC_RECIPE_TEXTDataTable GetDataByAreaNo(int AreaNo)
        {
            // Returns a new table with the recipe texts of one area, ordered by recipe number.
            return GetDataBy("SELECT * FROM BC_RECIPE_TEXT WHERE BC_AREA_NO = @AreaNo ORDER BY NO", "@AreaNo", AreaNo);
        }
    }

    /// <summary>
    /// The steps of recipes; a recipe is picked by its recipe (program) number and the class that runs it.
    /// </summary>
    public class BC_STEP_PHASESTableAdapter : BatchConfigTableAdapter<BatchConfigDataSet.BC_STEP_PHASESDataTable>
    {
        /// <summary>
        /// Selecting only the BC_STEP_PHASES columns keeps the joined result shaped like the step
        /// table. The trailing space lets further JOIN or WHERE clauses be appended directly.
        /// </summary>
        private const string StepsOfRecipe = "SELECT BC_STEP_PHASES.* FROM BC_STEP_PHASES INNER JOIN BC_RECIPES ON BC_STEP_PHASES.BC_RECIPE_ID = BC_RECIPES.ID ";

        /// <summary>the steps of recipe ProgNo of the class of unit Unit in PLC PLC</summary>
        public int FillByUnit(BatchConfigDataSet.BC_STEP_PHASESDataTable dataTable, int Unit, int PLC, int ProgNo)
        {
            // The unit is found by its number together with its PLC number, and its class leads to
            // the recipe. For example, unit 3 on PLC 1 with program 12 yields the steps of recipe
            // 12 of unit 3's class, in step order.
            return FillBy(dataTable, StepsOfRecipe + "INNER JOIN BC_UNITS ON BC_UNITS.BC_CLASS_NO = BC_RECIPES.BC_CLASS_NO " +
                "WHERE BC_UNITS.NO = @Unit AND BC_UNITS.BC_PLC_NO = @PLC AND BC_RECIPES.BC_RECIPE_NO = @ProgNo ORDER BY BC_STEP_PHASES.NO",
                "@Unit", Unit, "@PLC", PLC, "@ProgNo", ProgNo);
        }

        /// <summary>
        /// Takes ProgNo before ClassNo, the reverse of BC_STEP_SETPOINTSTableAdapter.FillByClass.
        /// </summary>
        public int FillByClass(BatchConfigDataSet.BC_STEP_PHASESDataTable dataTable, int ProgNo, int ClassNo)
        {
            return FillBy(dataTable, StepsOfRecipe + "WHERE BC_RECIPES.BC_RECIPE_NO = @ProgNo AND BC_RECIPES.BC_CLASS_NO = @ClassNo ORDER BY BC_STEP_PHASES.NO",
                "@ProgNo", ProgNo, "@ClassNo", ClassNo);
        }

        public int FillByClassAndStep(BatchConfigDataSet.BC_STEP_PHASESDataTable dataTable, int ProgNo, int ClassNo, int StepNo)
        {
            // Narrows FillByClass to one step number; no ORDER BY is given.
            return FillBy(dataTable, StepsOfRecipe + "WHERE BC_RECIPES.BC_RECIPE_NO = @ProgNo AND BC_RECIPES.BC_CLASS_NO = @ClassNo AND BC_STEP_PHASES.NO = @StepNo",
                "@ProgNo", ProgNo, "@ClassNo", ClassNo, "@StepNo", StepNo);
        }

        public int FillByStepID(BatchConfigDataSet.BC_STEP_PHASESDataTable dataTable, int StepID)
        {
            // Looks the step up by its own ID, with no join to recipes.
            return FillBy(dataTable, "SELECT * FROM BC_STEP_PHASES WHERE ID = @ID", "@ID", StepID);
        }
    }

    public class BC_STEP_SETPOINTSTableAdapter : BatchConfigTableAdapter<BatchConfigDataSet.BC_STEP_SETPOINTSDataTable>
    {
        /// <summary>the setpoints of all steps of recipe ProgNo of class ClassNo</summary>
        public int FillByClass(BatchConfigDataSet.BC_STEP_SETPOINTSDataTable dataTable, int ClassNo, int ProgNo)
        {
            // Takes ClassNo before ProgNo. Setpoints reach the recipe through their step, and rows
            // are sorted by step number only, so the order within one step is left to the server.
            return FillBy(dataTable, "SELECT BC_STEP_SETPOINTS.* FROM BC_STEP_SETPOINTS " +
                "INNER JOIN BC_STEP_PHASES ON BC_STEP_SETPOINTS.BC_STEP_PHASE_ID = BC_STEP_PHASES.ID " +
                "INNER JOIN BC_RECIPES ON BC_STEP_PHASES.BC_RECIPE_ID = BC_RECIPES.ID " +
                "WHERE BC_RECIPES.BC_CLASS_NO = @ClassNo AND BC_RECIPES.BC_RECIPE_NO = @ProgNo ORDER BY BC_STEP_PHASES.NO",
                "@ClassNo", ClassNo, "@ProgNo", ProgNo);
        }

        public BatchConfigDataSet.BC_STEP_SETPOINTSDataTable GetDataByRecipeStepID(int StepID)
        {
            // All setpoints of one step, found by step ID and returned in a new table without
            // ordering.
            return GetDataBy("SELECT * FROM BC_STEP_SETPOINTS WHERE BC_STEP_PHASE_ID = @StepID", "@StepID", StepID);
        }
    }
}
