Imports TestSupport

''' <summary>
''' Starts the SQL Server stand-in (bin/SqlServerStandIn.exe) on a free loopback port, creates BatchConfig and BDE with
''' the shipped scripts, configures area 1 "Brewhouse" with class 2 "Mash tun" (unit 3 of PLC 1), phase 1 "Heat" with
''' parameter 1 "Temperature" and recipe 7 "Lager" whose step 1 runs that phase, and records three batches of the
''' recipe (4711, 4712, 4713 on the last three days, temperature 64.5, 66 and 65.2) through BDE_RecordBatchEvent.
''' An installation folder of its own (BX_INSTALLATION_PATH) holds the BatchXpert.config that points the program at
''' it; BX_DATA_PATH (where the trend groups are kept) is a folder of its own too.
''' </summary>
Public Class TrendFixture
    Inherits SqlStandIn

    Public ReadOnly Property Values As Double() = {64.5, 66.0, 65.2}

    Public Sub New()
        MyBase.New(Path.Combine(Path.GetTempPath(), "bx-trend-" & Guid.NewGuid().ToString("N")), "sql")
        Try
            CreateDatabases("BatchConfig", "BDE")
            FillBatchConfig()
            For i = 0 To 2
                Execute("BDE", "EXEC BDE_RecordBatchEvent @PLCNo = 1, @TelegramNo = @tel, @TimeId = @t, @UnitNo = 3, @PrId = @prid, @Charge = @charge, @ProgNo = 7, " &
                    "@Step = 1, @Phase = 1, @EventID = 1, @Parameters = @values, @LangID = 0",
                    "@tel", 10 + i, "@t", Date.Now.Date.AddDays(i - 3).AddHours(9), "@prid", 101 + i, "@charge", 4711 + i,
                    "@values", "65;" & Values(i).ToString(Globalization.CultureInfo.InvariantCulture))
            Next
            WriteBatchXpertConfig(Path.Combine(Folder, "install"), "BDE", "BatchConfig")
            Directory.CreateDirectory(Path.Combine(Folder, "data"))
            System.Environment.SetEnvironmentVariable("BX_DATA_PATH", Path.Combine(Folder, "data"))
        Catch
            Dispose()
            Throw
        End Try
    End Sub

    Private Sub FillBatchConfig()
        For Each statement In {
            "INSERT INTO BC_LIMITS (NO, DESCRIPTION, [LIMIT]) VALUES (1, 'AreaMax', 99), (2, 'KlassMax', 999), (3, 'UnitMax', 199), (4, 'StepMax', 149), " &
                "(5, 'PhaseNoMax', 255), (6, 'ParamProPhase', 16), (7, 'PropertyMax', 32), (8, 'ParamModuleMax', 40), (9, 'UnitCount', 4), (10, 'PlcCount', 4), (11, 'AreaCount', 4)",
            "INSERT INTO BC_AREAS (NO, TEXT_0, TEXT_1, TEXT_2) VALUES (1, 'Brewhouse', 'Sudhaus', 'Brasserie')",
            "INSERT INTO BC_CLASSES (NO, BC_AREA_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (2, 1, 'Mash tun', 'Maischbottich', 'Cuve')",
            "INSERT INTO BC_PLCS (NO, TEXT_0, PLC_ADDRESS, PLC_TYPE, PLC_CONN_PARAMS) VALUES (1, 'PLC 1', '127.0.0.1', 'S7300', 'Interface=Eth;Rack=0;Slot=3')",
            "INSERT INTO BC_UNITS (BC_PLC_NO, NO, CODE, TEXT_0, TYPE, BC_CLASS_NO) VALUES (1, 3, 'MT1', 'Mash tun 1', 0, 2)",
            "INSERT INTO BC_ENUMS (NO, TEXT_0) VALUES (1, 'Speed')",
            "INSERT INTO BC_ENG_UNITS (TEXT_0) VALUES ('°C')",
            "INSERT INTO BC_PARAM_TYPES (NO, TEXT_0) VALUES (0, 'Setp/Val')",
            "INSERT INTO BC_PARAM_VISU (NO, TEXT_0) VALUES (0, 'Standard')",
            "INSERT INTO BC_PHASES (ID, NO, BC_CLASS_NO, TEXT_0, TEXT_1, TEXT_2) VALUES (10, 1, 2, 'Heat', 'Heizen', 'Chauffer')",
            "INSERT INTO BC_PARAMS (ID, NO, BC_PHASE_ID, TEXT_0, TEXT_1, TEXT_2, VAL, MIN_VAL, MAX_VAL, FORMAT, BC_PARAM_TYPE, BC_PARAM_VISU, BC_ENG_UNIT_TEXT, BC_ENUM_NO, M_MATERIAL_BASIC, M_MATERIAL_TYPE) " &
                "VALUES (100, 1, 10, 'Temperature', 'Temperatur', 'Temperature', 50, 0, 100, '#.#', 0, 0, '°C', 1, 0, 0)",
            "INSERT INTO BC_RECIPE_TEXT (ID, NO, BC_AREA_NO, TEXT_0, TEXT_1, TEXT_2, VERSION, STATUS, TYPE, CREATOR, CREATED_DATE, CHANGED_BY, CHANGED_DATE) " &
                "VALUES (1, 7, 1, 'Lager', 'Lager', 'Lager', 'V1.0', 0, 0, 'brewer', '2026-01-05', 'brewer', '2026-01-05')",
            "INSERT INTO BC_RECIPES (ID, BC_RECIPE_NO, BC_CLASS_NO, VERSION, CHANGED_BY) VALUES (1, 7, 2, 'V1.0', 'brewer')",
            "INSERT INTO BC_STEP_PHASES (ID, NO, BC_RECIPE_ID, BC_PHASE_ID) VALUES (1000, 1, 1, 10)",
            "INSERT INTO BC_STEP_SETPOINTS (ID, BC_STEP_PHASE_ID, BC_PARAM_ID, VAL) VALUES (1, 1000, 100, 65)"}
            Execute("BatchConfig", statement)
        Next
    End Sub
End Class
