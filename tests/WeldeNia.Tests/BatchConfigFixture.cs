using System;
using System.Collections.Generic;
using System.IO;
using TestSupport;

namespace WeldeNia.Tests
{
    /// <summary>
    /// Starts the SQL Server stand-in on a free loopback port with the BatchConfig and Material databases made from the shipped
    /// schemas and filled with a small configuration, and points the suite's settings (BatchXpert.config in a
    /// temporary installation folder) at it; stops it after.
    /// </summary>
    public sealed class BatchConfigFixture : IDisposable
    {
        private readonly SqlStandIn _Server = new SqlStandIn(Path.Combine(Path.GetTempPath(), "WeldeNia.Tests." + Guid.NewGuid().ToString("N")), "sql");

        public BatchConfigFixture()
        {
            try
            {
                _Server.CreateDatabases("BatchConfig", "Material");
                Fill();
                _Server.WriteBatchXpertConfig(_Server.Folder, "BatchConfig", "Material");
            }
            catch
            {
                Dispose();
                throw;
            }
        }

        public void Execute(string database, string sql, params object[] values)
        {
            _Server.Scalar(database, sql, values);
        }

        public object Scalar(string sql, params object[] values)
        {
            return _Server.Scalar("BatchConfig", sql, values);
        }

        public void Insert(string table, params object[] values)
        {
            var names = new List<string>();
            for (int i = 0; i < values.Length; i++) names.Add("@p" + i);
            Execute("BatchConfig", "INSERT INTO " + table + " VALUES (" + string.Join(", ", names) + ")", values);
        }

        /// <summary>
        /// One area "Production" with the class "Tank" (phase 1 "Dosing" with parameter 1 "Amount" and the enumeration
        /// parameter 2 "Stirrer"), the recipe 5 "Tank recipe" (one step of that phase, setpoints 10 and 1), the property
        /// 1 "Volume", a controller with one unit and one control module of each kind, a station, a project entry, the
        /// defaults the fast check asks for, and no users (the tests add theirs). The class has a second phase, 2 "Heating",
        /// with the material parameter 3 "Malt" (VAL 2, material 2 "Dark malt" of the Material catalog, whose materials are
        /// 1 "Pale malt" and 2 "Dark malt" of type 1 "Barley malt" of base material 1 "Grain", and 3 "Soft water" of type 2
        /// "Brewing water" of base material 2 "Water").
        /// </summary>
        private void Fill()
        {
            for (int no = 1; no <= 12; no++) Insert("BC_LIMITS (NO, DESCRIPTION, [LIMIT])", no, "Limit " + no, 10);
            Insert("BC_ENUMS (NO, TEXT_0, TEXT_1, TEXT_2)", 1, "On/Off", "Ein/Aus", "On/Off");
            foreach (string unit in new[] { "s", "min", "h", "days", "kg" }) Insert("BC_ENG_UNITS (TEXT_0, TEXT_1, TEXT_2)", unit, unit, unit);
            Insert("BC_PARAM_VISU (NO, TEXT_0, TEXT_1, TEXT_2)", 0, "Standard", "Standard", "Standard");
            Insert("BC_PARAM_TYPES (NO, TEXT_0, TEXT_1, TEXT_2)", 0, "Setpoint and value", "Sollwert und Wert", "Setpoint and value");
            Insert("BC_AREAS (NO, TEXT_0, TEXT_1, TEXT_2)", 1, "Production", "Produktion", "Production");
            Insert("BC_CLASSES (NO, BC_AREA_NO, TEXT_0, TEXT_1, TEXT_2)", 1, 1, "Tank", "Tank", "Tank");
            Insert("BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0, TEXT_1, TEXT_2, COMMENT)", 1, 1, 1, "Dosing", "Dosieren", "Dosing", "");
            Insert("BC_PARAMS (ID, NO, BC_PHASE_ID, TEXT_0, TEXT_1, TEXT_2, VAL, MIN_VAL, MAX_VAL, FORMAT, BC_PARAM_TYPE, BC_PARAM_VISU, BC_ENG_UNIT_TEXT, BC_ENUM_NO, M_MATERIAL_BASIC, M_MATERIAL_TYPE, COMMENT)",
                1, 1, 1, "Amount", "Menge", "Amount", 5.0, 0.0, 100.0, "0.0", 0, 0, "kg", 1, 0, 0, "");
            Insert("BC_RECIPE_TEXT (ID, NO, BC_AREA_NO, TEXT_0, TEXT_1, TEXT_2, VERSION, STATUS, TYPE, RECIPE_GROUP, CREATOR, CREATED_DATE, CHANGED_BY, CHANGED_DATE)",
                1, 5, 1, "Tank recipe", "Tankrezept", "Tank recipe", "1", 1, 0, "", "test", DateTime.Now, "test", DateTime.Now);
            Insert("BC_RECIPES (ID, BC_RECIPE_NO, BC_CLASS_NO, VERSION, CHANGED_BY, COMMENT)", 1, 5, 1, "1", "test", "");
            Insert("BC_STEP_PHASES (ID, NO, BC_RECIPE_ID, BC_PHASE_ID)", 1, 1, 1, 1);
            Insert("BC_STEP_SETPOINTS (ID, BC_STEP_PHASE_ID, BC_PARAM_ID, VAL)", 1, 1, 1, 10.0);
            Insert("BC_PARAM_TYPES (NO, TEXT_0, TEXT_1, TEXT_2)", 4, "Enumeration", "Aufzaehlung", "Enumeration");
            Insert("BC_PARAMS (ID, NO, BC_PHASE_ID, TEXT_0, TEXT_1, TEXT_2, VAL, MIN_VAL, MAX_VAL, FORMAT, BC_PARAM_TYPE, BC_PARAM_VISU, BC_ENG_UNIT_TEXT, BC_ENUM_NO, M_MATERIAL_BASIC, M_MATERIAL_TYPE, COMMENT)",
                2, 2, 1, "Stirrer", "Ruehrer", "Stirrer", 1.0, 0.0, 1.0, "0", 4, 0, "", 1, 0, 0, "");
            Insert("BC_STEP_SETPOINTS (ID, BC_STEP_PHASE_ID, BC_PARAM_ID, VAL)", 2, 1, 2, 1.0);
            Insert("BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0, TEXT_1, TEXT_2, COMMENT)", 2, 2, 1, "Heating", "Heizen", "Heating", "");
            Insert("BC_PARAM_TYPES (NO, TEXT_0, TEXT_1, TEXT_2)", 129, "Material", "Material", "Material");
            Insert("BC_PARAMS (ID, NO, BC_PHASE_ID, TEXT_0, TEXT_1, TEXT_2, VAL, MIN_VAL, MAX_VAL, FORMAT, BC_PARAM_TYPE, BC_PARAM_VISU, BC_ENG_UNIT_TEXT, BC_ENUM_NO, M_MATERIAL_BASIC, M_MATERIAL_TYPE, COMMENT)",
                3, 1, 2, "Malt", "Malz", "Malt", 2.0, 0.0, 0.0, "0", 129, 0, "", 1, 1, 1, "");
            foreach (string basic in new[] { "Grain", "Water" }) Execute("Material", "INSERT INTO M_MATERIAL_BASIC (TEXT_0, TEXT_1, TEXT_2) VALUES (@p0, @p0, @p0)", basic);
            Execute("Material", "INSERT INTO M_MATERIAL_TYPE (M_MATERIAL_BASIC_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (@p0, @p1, @p1, @p1)", 1, "Barley malt");
            Execute("Material", "INSERT INTO M_MATERIAL_TYPE (M_MATERIAL_BASIC_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (@p0, @p1, @p1, @p1)", 2, "Brewing water");
            foreach (object[] material in new[] { new object[] { 1, "Pale malt" }, new object[] { 1, "Dark malt" }, new object[] { 2, "Soft water" } })
                Execute("Material", "INSERT INTO M_MATERIAL (M_MATERIAL_TYPE_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (@p0, @p1, @p1, @p1)", material);
            Insert("BC_PLCS (NO, TEXT_0, TEXT_1, TEXT_2, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS)", 1, "PLC 1", "SPS 1", "PLC 1", "127.0.0.1", "S7", "");
            Insert("BC_UNITS (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, TYPE, BC_CLASS_NO)", 1, 1, "T1", "Tank 1", "Tank 1", "Tank 1", "", 0, 1);
            Insert("BC_ACT (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, MAINT_SW, MAINT_RUNTIME, MAINT_SW_VAL, MAINT_RUNTIME_VAL, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FBA1_IO_ADRESS, FBA2_IO_ADRESS, IO_TYPE)",
                1, 1, "V1", "Valve 1", "Ventil 1", "Valve 1", 0, 0, 0, 0, "", "E1.0", "1", "ET200", "", "", 0);
            Insert("BC_ENUM_VALS (BC_ENUM_NO, NO, TEXT_0, TEXT_1, TEXT_2, VAL)", 1, 1, "On", "Ein", "On", 1.0);
            Insert("BC_PROPERTIES (ID, NO, BC_CLASS_NO, TEXT_0, TEXT_1, TEXT_2, VAL, BC_ENG_UNIT_TEXT, BC_ENUM_NO, COMMENT)", 1, 1, 1, "Volume", "Volumen", "Volume", 2.0, "kg", 1, "");
            Insert("BC_STATIONS (ID, STATION_MASTER_NO, STATION_NAME, STATION_ADRESS)", 1, 1, "OS1", "1");
            Insert("PROJECT_INFORMATION ([KEY], VALUE)", "Customer", "Test");
            foreach (string table in new[] { "BC_AIN", "BC_DIN", "BC_SWITCH", "BC_COUNTER", "BC_PID", "BC_MSG", "BC_VALUES", "BC_FC", "BC_MODULX", "BC_MM", "BC_POLYGON" })
                Insert(table + " (BC_PLC_NO, NO, CODE, TEXT_0, TEXT_1, TEXT_2, COMMENT, IO_ADRESS, STATION_ADRESS, STATION_NAME, FORMAT, BC_ENG_UNIT_TEXT)",
                    1, 1, table.Substring(3) + "1", "Module 1", "Modul 1", "Module 1", "", "E2.0", "1", "ET200", "0.0", "kg");
        }

        public void Dispose()
        {
            _Server.Dispose();
        }
    }
}
