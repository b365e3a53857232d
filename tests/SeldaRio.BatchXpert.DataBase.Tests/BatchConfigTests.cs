using System;
using System.Linq;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck;
using Xunit;

namespace SeldaRio.BatchXpert.DataBase.Tests
{
    /// <summary>
    /// The batch configuration (catalog BatchConfig) read, checked and written through the SQL Server stand-in.
    /// </summary>
    [Collection("SqlServer")]
    public class BatchConfigTests
    {
        private readonly SqlServerFixture _sql;
        private readonly BatchConfig _config;

        private static readonly string[] Tables =
        {
            "BC_LIMITS", "BC_AREAS", "BC_CLASSES", "BC_PLCS", "BC_UNITS", "BC_ACT", "BC_ENUMS", "BC_ENUM_VALS", "BC_ENG_UNITS", "BC_PARAM_TYPES",
            "BC_PARAM_VISU", "BC_PHASES", "BC_PARAMS", "BC_RECIPE_TEXT", "BC_RECIPES", "BC_STEP_PHASES", "BC_STEP_SETPOINTS", "BC_UNIT_CM"
        };

        /// <summary>
        /// Area 1 with class 2 (unit 3 of PLC 1), phases 10 (parameters 100, 101) and 11, recipe 7 of class 2 with the
        /// steps 0 (phase 10) and 1 (phase 11), enumeration 1 and the licence limits.
        /// </summary>
        public BatchConfigTests(SqlServerFixture sql)
        {
            _sql = sql;
            foreach (string table in Tables)
                sql.Execute("BatchConfig", "DELETE FROM " + table);
            Insert("INSERT INTO BC_LIMITS (NO, DESCRIPTION, [LIMIT]) VALUES (1, 'AreaMax', 99), (2, 'KlassMax', 999), (3, 'UnitMax', 199), (4, 'StepMax', 149), " +
                "(5, 'PhaseNoMax', 255), (6, 'ParamProPhase', 16), (7, 'PropertyMax', 32), (8, 'ParamModuleMax', 40), (9, 'UnitCount', 4), (10, 'PlcCount', 4), (11, 'AreaCount', 4)");
            Insert("INSERT INTO BC_AREAS (NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 'Brewhouse', 'Sudhaus', 'Sala')");
            Insert("INSERT INTO BC_CLASSES (NO, BC_AREA_NO, TEXT_0) VALUES (2, 1, 'Mash tun')");
            Insert("INSERT INTO BC_PLCS (NO, TEXT_0, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS) VALUES (1, 'PLC 1', '127.0.0.1', 'S7300', 'Interface=Eth;Rack=0;Slot=3')");
            Insert("INSERT INTO BC_UNITS (BC_PLC_NO, NO, CODE, TEXT_0, TYPE, BC_CLASS_NO) VALUES (1, 3, 'MT1', 'Mash tun 1', 0, 2)");
            Insert("INSERT INTO BC_ENUMS (NO, TEXT_0) VALUES (1, 'Speed')");
            Insert("INSERT INTO BC_ENUM_VALS (BC_ENUM_NO, NO, TEXT_0) VALUES (1, 0, 'slow'), (1, 1, 'fast')");
            Insert("INSERT INTO BC_ENG_UNITS (TEXT_0) VALUES ('°C'), ('min')");
            Insert("INSERT INTO BC_PARAM_TYPES (NO, TEXT_0) VALUES (0, 'Setp/Val')");
            Insert("INSERT INTO BC_PARAM_VISU (NO, TEXT_0) VALUES (0, 'Standard')");
            Insert("INSERT INTO BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0) VALUES (10, 1, 2, 'Heat'), (11, 2, 2, 'Rest')");
            Insert("INSERT INTO BC_PARAMS (ID, NO, BC_PHASE_ID, TEXT_0, VAL, MIN_VAL, MAX_VAL, FORMAT, BC_PARAM_TYPE, BC_PARAM_VISU, BC_ENG_UNIT_TEXT, BC_ENUM_NO, M_MATERIAL_BASIC, M_MATERIAL_TYPE) " +
                "VALUES (100, 1, 10, 'Temperature', 50, 0, 100, '#.#', 0, 0, '°C', 1, 0, 0), (101, 2, 10, 'Time', 5, 0, 60, '#', 0, 0, 'min', 1, 0, 0)");
            Insert("INSERT INTO BC_RECIPE_TEXT (ID, NO, BC_AREA_NO, TEXT_0, VERSION, STATUS, TYPE, CREATOR, CREATED_DATE, CHANGED_BY, CHANGED_DATE) " +
                "VALUES (1, 7, 1, 'Lager', 'V1.0', 0, 0, 'brewer', '2026-01-05', 'brewer', '2026-01-05')");
            Insert("INSERT INTO BC_RECIPES (ID, BC_RECIPE_NO, BC_CLASS_NO, VERSION, CHANGED_BY) VALUES (1, 7, 2, 'V1.0', 'brewer')");
            Insert("INSERT INTO BC_STEP_PHASES (ID, NO, BC_RECIPE_ID, BC_PHASE_ID) VALUES (1000, 0, 1, 10), (1001, 1, 1, 11)");
            Insert("INSERT INTO BC_STEP_SETPOINTS (ID, BC_STEP_PHASE_ID, BC_PARAM_ID, VAL) VALUES (1, 1000, 100, 65), (2, 1000, 101, 20)");
            _config = new BatchConfig(sql.ConnectionString("BatchConfig"));
        }

        private void Insert(string sql)
        {
            _sql.Execute("BatchConfig", sql);
        }

        [Fact]
        public void BatchConfigReader_ReadsAreasPlcsEnumerationsAndUnits()
        {
            var reader = new BatchConfigReader(_config);

            BatchArea area = Assert.Single(reader.BatchAreas);
            Assert.Equal("Brewhouse", area.Name);
            PLC plc = Assert.Single(reader.PLCs);
            var parameters = (S7PlcConnectionParameters)plc.ConectionParameters;
            Assert.Equal(3, parameters.Slot);
            Assert.Equal("Mash tun 1", Assert.Single(plc.GetUnits()).Name);
            Assert.Equal(new[] { "slow", "fast" }, Assert.Single(reader.Enumerations).EnumerationValues.Select(v => v.Name));
            Assert.Equal(new[] { "min", "°C" }, reader.EngineeringUnits.Select(u => u.Name).OrderBy(n => n, StringComparer.Ordinal));

            _config.LanguageID = EnumLanguageID.Lang1;
            Assert.Equal("Sudhaus", new BatchConfigReader(_config).BatchAreas[0].Name);
        }

        [Fact]
        public void RecipeReader_ReadsRecipesWithStepsAndSetpoints()
        {
            Insert("UPDATE BC_RECIPE_TEXT SET STATUS = -2 WHERE ID = 1");
            var reader = new RecipeReader(_config);

            Recipe recipe = Assert.Single(reader.GetRecipes(1));
            RecipeClass recipeClass = Assert.Single(recipe.RecipeClasses);
            var steps = reader.GetPhasesByUnit(1, 3, 7);
            var setpoints = reader.GetParametersByClass(2, 7);

            Assert.Equal("7: Lager (Editing)", recipe.ToString());
            Assert.Equal("Mash tun", recipeClass.Name);
            Assert.Equal(new[] { "Heat", "Rest" }, steps.Select(s => s.Name));
            Assert.Equal(new[] { 65.0, 20.0 }, setpoints.Select(s => s.Value));
            Assert.Equal("Temperature", setpoints[0].Parameter.Name);
            Assert.Equal(new[] { 2 }, reader.GetClassesByRecipe(recipe).Select(c => c.No));
        }

        [Fact]
        public void ConsistencyChecker_RepairsMissingDefaultsAndSavesThem()
        {
            Insert("DELETE FROM BC_PARAM_TYPES");
            Insert("DELETE FROM BC_LIMITS WHERE NO = 4");
            _config.Load();

            var remaining = BatchConfigConsistencyChecker.FastCheckAndRepair(_config.DataSet);
            _config.Save();

            Assert.Empty(remaining);
            Assert.Equal(8, Convert.ToInt32(_sql.Scalar("BatchConfig", "SELECT COUNT(*) FROM BC_PARAM_TYPES")));
            Assert.Equal(149, Convert.ToInt32(_sql.Scalar("BatchConfig", "SELECT [LIMIT] FROM BC_LIMITS WHERE NO = 4")));
        }

        [Fact]
        public void ConsistencyChecker_DeepCheckFindsSetpointOutOfLimitsAndSharedOutput()
        {
            Insert("UPDATE BC_STEP_SETPOINTS SET VAL = 120 WHERE ID = 1");
            Insert("INSERT INTO BC_ACT (BC_PLC_NO, NO, CODE, TEXT_0, IO_ADRESS) VALUES (1, 1, 'V1', 'Valve 1', 'A4.0'), (1, 2, 'V2', 'Valve 2', 'A4.0')");
            _config.Load();

            var errors = BatchConfigConsistencyChecker.DeepCheck(_config.DataSet);

            Assert.Contains(errors, e => e is RecipeParameterLimitError);
            Assert.Contains(errors, e => e is CMUniqueOutputAssignment);
        }

        [Fact]
        public void ConsistencyChecker_DeepCheckSkipsDeletedRecipeAndPhase()
        {
            Insert("INSERT INTO BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0) VALUES (12, 3, 2, 'Cool')");
            _config.Load();
            _config.DataSet.BC_RECIPES.FindByID(1).Delete();
            _config.DataSet.BC_PHASES.FindByID(12).Delete();

            Assert.Empty(BatchConfigConsistencyChecker.DeepCheck(_config.DataSet));
        }

        [Fact]
        public void DataSet_RemovingANewParameterRemovesItsSetpoints()
        {
            _config.Load();
            var parameters = _config.DataSet.BC_PARAMS;
            var parameter = parameters.NewBC_PARAMSRow();
            parameter.BC_PHASE_ID = 10;
            parameter.NO = 3;
            parameter.TEXT_0 = "Speed";
            parameters.AddBC_PARAMSRow(parameter);
            Assert.Equal(3, _config.DataSet.BC_STEP_SETPOINTS.Rows.Count);

            parameter.Delete();

            Assert.Equal(2, _config.DataSet.BC_STEP_SETPOINTS.Rows.Count);
        }

        [Fact]
        public void DataSet_RemovingANewStepAfterDeletionsRemovesItsSetpoints()
        {
            Insert("INSERT INTO BC_RECIPES (ID, BC_RECIPE_NO, BC_CLASS_NO, VERSION, CHANGED_BY) VALUES (2, 8, 2, 'V1.0', 'brewer')");
            _config.Load();
            var data = _config.DataSet;
            data.BC_RECIPES.FindByID(2).Delete();
            data.BC_PARAMS.FindByID(101).Delete();
            var step = data.BC_STEP_PHASES.NewBC_STEP_PHASESRow();
            step.NO = 2;
            step.BC_RECIPE_ID = 1;
            step.BC_PHASE_ID = 10;
            data.BC_STEP_PHASES.AddBC_STEP_PHASESRow(step);
            Assert.Equal(3, data.BC_STEP_SETPOINTS.Rows.Count);

            step.Delete();

            Assert.Equal(2, data.BC_STEP_SETPOINTS.Rows.Count);
        }

        [Fact]
        public void DataSet_RefusesMoreUnitsThanTheLicenceAllows()
        {
            Insert("UPDATE BC_LIMITS SET [LIMIT] = 0 WHERE NO = 9");
            _config.Load();
            var units = _config.DataSet.BC_UNITS;

            Assert.Throws<BatchConfigLimitException>(() => units.AddBC_UNITSRow(1, 4, "MT2", "Mash tun 2", null, null, null, 0, 2));
            Assert.Single(units.Rows.Cast<System.Data.DataRow>());
        }

        [Fact]
        public void AreaCountIsCheckedAgainstTheAreaCountLimit()
        {
            Insert("UPDATE BC_LIMITS SET [LIMIT] = 1 WHERE NO = 11");
            _config.Load();
            var data = _config.DataSet;

            data.LimitValidationDisabled = true;
            data.BC_AREAS.AddBC_AREASRow(2, "Cellar", null, null);
            Assert.Contains(BatchConfigConsistencyChecker.DeepCheck(data), e => e is SystemConfigLimitViolationError);
            data.LimitValidationDisabled = false;
            Assert.Throws<BatchConfigLimitException>(() => data.BC_AREAS.AddBC_AREASRow(3, "Store", null, null));
        }

        [Fact]
        public void DataSet_ChangedSetpointRaisesRecipeVersion()
        {
            _config.Load();

            _config.DataSet.BC_STEP_SETPOINTS.FindByID(1).VAL = 70;

            Assert.Equal("V1.1", _config.DataSet.BC_RECIPES.FindByID(1).VERSION);
            Assert.Equal("V1.1", _config.DataSet.BC_RECIPE_TEXT.FindByID(1).VERSION);
            Assert.True(_config.isDirty);
        }
    }
}
