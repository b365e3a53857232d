-- BDE database: the recorded batch data (batches, their units, events and event parameters), manual operations,
-- batch transfers, report templates, the database log, and the procedures that record PLC events.
-- Plain T-SQL, batches separated by GO. Columns as the typed DataSets DsBDE and DsManuOP and the SQL of the suite
-- use them. Deleting a batch deletes its units, events and parameters with it.
CREATE DATABASE [BDE]
GO
USE [BDE]
GO
CREATE TABLE [dbo].[BDE_VERSION] (
    [VERSION] [nvarchar](50) NOT NULL,
    [DATE] [datetime] NULL,
    CONSTRAINT [PK_BDE_VERSION] PRIMARY KEY CLUSTERED ([VERSION])
)
GO
CREATE TABLE [dbo].[BDE_CHARGE] (
    [PRID] [int] NOT NULL,
    [CHARGE] [int] NULL,
    [AREA_NO] [int] NULL,
    [PROG_NO] [int] NULL,
    [PLC_NO] [int] NULL,
    [TIME_ID] [datetime] NOT NULL,
    [AREA_TEXT_0] [nvarchar](255) NULL,
    [AREA_TEXT_1] [nvarchar](255) NULL,
    [AREA_TEXT_2] [nvarchar](255) NULL,
    [PROG_TEXT_0] [nvarchar](255) NULL,
    [PROG_TEXT_1] [nvarchar](255) NULL,
    [PROG_TEXT_2] [nvarchar](255) NULL,
    [BATCH_NAME] [nvarchar](255) NULL,
    [BATCH_TYPE] [int] NULL,
    CONSTRAINT [PK_BDE_CHARGE] PRIMARY KEY CLUSTERED ([PRID])
)
GO
CREATE INDEX [IX_BDE_CHARGE_TIME_ID] ON [dbo].[BDE_CHARGE] ([TIME_ID])
GO
CREATE TABLE [dbo].[BDE_UNIT] (
    [ID] [int] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BDE_CHARGE_PRID] [int] NOT NULL,
    [UNIT_NO] [int] NULL,
    [PLC_NO] [int] NULL,
    [TIME_ID] [datetime] NULL,
    [INFO_ID] [nvarchar](50) NULL,
    [UNIT_TEXT_0] [nvarchar](255) NULL,
    [UNIT_TEXT_1] [nvarchar](255) NULL,
    [UNIT_TEXT_2] [nvarchar](255) NULL,
    [CLASS_NO] [int] NULL,
    [IS_RUNNING] [bit] NULL,
    [TYPE] [smallint] NULL,
    CONSTRAINT [FK_BDE_UNIT_BDE_CHARGE] FOREIGN KEY ([BDE_CHARGE_PRID]) REFERENCES [dbo].[BDE_CHARGE] ([PRID]) ON DELETE CASCADE
)
GO
CREATE TABLE [dbo].[BDE_VAL] (
    [ID] [int] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [BDE_UNIT_ID] [int] NOT NULL,
    [TIME_ID] [datetime] NULL,
    [STEP_NO] [int] NULL,
    [PHASE_NO] [int] NULL,
    [INFO_ID] [int] NULL,
    [PHASE_TEXT_0] [nvarchar](255) NULL,
    [PHASE_TEXT_1] [nvarchar](255) NULL,
    [PHASE_TEXT_2] [nvarchar](255) NULL,
    [TELEGR_NO] [nvarchar](50) NULL,
    CONSTRAINT [FK_BDE_VAL_BDE_UNIT] FOREIGN KEY ([BDE_UNIT_ID]) REFERENCES [dbo].[BDE_UNIT] ([ID]) ON DELETE CASCADE
)
GO
CREATE TABLE [dbo].[BDE_VAL_PARAM] (
    [ID] [int] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [PARAM_TYPE] [int] NULL,
    [PARAM_VAL] [float] NULL,
    [PARAM_SP] [float] NULL,
    [PARAM_TEXT_0] [nvarchar](255) NULL,
    [PARAM_UNIT_0] [nvarchar](50) NULL,
    [PARAM_NO] [int] NULL,
    [BDE_VAL_ID] [int] NOT NULL,
    [PARAM_TEXT_1] [nvarchar](255) NULL,
    [PARAM_TEXT_2] [nvarchar](255) NULL,
    [PARAM_NAME] [nvarchar](255) NULL,
    [PARAM_UNIT_1] [nvarchar](50) NULL,
    [PARAM_UNIT_2] [nvarchar](50) NULL,
    CONSTRAINT [FK_BDE_VAL_PARAM_BDE_VAL] FOREIGN KEY ([BDE_VAL_ID]) REFERENCES [dbo].[BDE_VAL] ([ID]) ON DELETE CASCADE
)
GO
CREATE TABLE [dbo].[BDE_MANUAL_OP] (
    [TELEGR_NO] [int] NOT NULL,
    [TIME_ID] [datetime] NOT NULL,
    [PLC_NO] [int] NULL,
    [OBJ_NO] [int] NULL,
    [OBJ_CODE] [nvarchar](50) NULL,
    [OBJ_TYPE] [nvarchar](50) NULL,
    [PRID] [int] NULL,
    [CHARGE] [int] NULL,
    [STEP] [int] NULL,
    [PHASE_NO] [int] NULL,
    [VAL_OLD] [real] NULL,
    [VAL_NEW] [real] NULL,
    [EVENT_ID] [smallint] NULL,
    [OBJ_TEXT_0] [nvarchar](255) NULL,
    [OBJ_TEXT_1] [nvarchar](255) NULL,
    [OBJ_TEXT_2] [nvarchar](255) NULL,
    [PHASE_TEXT_0] [nvarchar](255) NULL,
    [PHASE_TEXT_1] [nvarchar](255) NULL,
    [PHASE_TEXT_2] [nvarchar](255) NULL,
    [EVENT_INFO_0] [nvarchar](255) NULL,
    [EVENT_INFO_1] [nvarchar](255) NULL,
    [EVENT_INFO_2] [nvarchar](255) NULL,
    [USER_ID] [nvarchar](50) NULL,
    [USER_NAME] [nvarchar](255) NULL,
    [STATION_ID] [nvarchar](50) NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [BATCH_NAME] [nvarchar](255) NULL
)
GO
CREATE INDEX [IX_BDE_MANUAL_OP_TIME_ID] ON [dbo].[BDE_MANUAL_OP] ([TIME_ID])
GO
CREATE TABLE [dbo].[BDE_BATCH_TRANSFER] (
    [TRANSFER_ID] [int] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [STATUS] [int] NULL,
    [SOURCE_PRID] [int] NULL,
    [DEST_PRID] [int] NULL,
    [SOURCE_START_ID] [float] NULL,
    [SOURCE_END_ID] [float] NULL,
    [DEST_START_ID] [float] NULL,
    [DEST_END_ID] [float] NULL,
    [TRANSFER_TYPE] [int] NULL,
    [TIME_ID_START] [datetime] NULL,
    [TIME_ID_END] [datetime] NULL,
    [VAL] [float] NULL,
    [SHARE] [float] NULL,
    [ENG_UNIT] [nvarchar](50) NULL,
    [TELEGR_NO] [int] NULL,
    [MATERIAL_TEXT_0] [nvarchar](255) NULL,
    [MATERIAL_TEXT_1] [nvarchar](255) NULL,
    [MATERIAL_TEXT_2] [nvarchar](255) NULL,
    [MATERIAL_TYPE_TEXT_0] [nvarchar](255) NULL,
    [MATERIAL_TYPE_TEXT_1] [nvarchar](255) NULL,
    [MATERIAL_TYPE_TEXT_2] [nvarchar](255) NULL,
    [MATERIAL_BASIC_TEXT_0] [nvarchar](255) NULL,
    [MATERIAL_BASIC_TEXT_1] [nvarchar](255) NULL,
    [MATERIAL_BASIC_TEXT_2] [nvarchar](255) NULL
)
GO
CREATE TABLE [dbo].[BDE_REPORT_TEMPLATES] (
    [REPORT] [nvarchar](255) NOT NULL,
    [TEMPLATE_ID] [nvarchar](255) NOT NULL,
    [DISPLAY_NAME] [nvarchar](255) NULL,
    [TEMPLATE_DATA] [varbinary](max) NULL,
    [MODIFY_DATE] [datetime] NULL,
    [CREATION_DATE] [datetime] NULL,
    CONSTRAINT [PK_BDE_REPORT_TEMPLATES] PRIMARY KEY CLUSTERED ([REPORT], [TEMPLATE_ID])
)
GO
CREATE TABLE [dbo].[BDE_LOG] (
    [ID] [int] IDENTITY(1,1) NOT NULL PRIMARY KEY,
    [TIME] [datetime] NOT NULL,
    [CATEGORY] [nvarchar](50) NULL,
    [MESSAGE] [nvarchar](max) NULL,
    [ORIGEN] [nvarchar](255) NULL,
    [ERR_NUMBER] [int] NULL,
    [ERR_LINE] [int] NULL,
    [ERR_SEVERITY] [int] NULL,
    [ERR_STATE] [int] NULL
)
GO
-- Records one batch event of a PLC: the batch and the unit when they are new, the event, and its parameters from
-- @Parameters ("setpoint;value;setpoint;value;..." for parameter 1, 2, ...). Texts come from the BatchConfig database.
CREATE PROCEDURE [dbo].[BDE_RecordBatchEvent]
    @PLCNo int, @TelegramNo int, @TimeId datetime, @UnitNo int, @PrId int, @Charge int, @ProgNo int,
    @Step int, @Phase int, @EventID int, @Parameters nvarchar(max), @LangID int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO [dbo].[BDE_CHARGE] ([PRID], [CHARGE], [AREA_NO], [PROG_NO], [PLC_NO], [TIME_ID], [AREA_TEXT_0], [AREA_TEXT_1], [AREA_TEXT_2],
        [PROG_TEXT_0], [PROG_TEXT_1], [PROG_TEXT_2], [BATCH_NAME], [BATCH_TYPE])
    SELECT @PrId, @Charge, C.[BC_AREA_NO], @ProgNo, @PLCNo, @TimeId, A.[TEXT_0], A.[TEXT_1], A.[TEXT_2],
        R.[TEXT_0], R.[TEXT_1], R.[TEXT_2], CAST(@Charge AS nvarchar(50)), 0
    FROM (SELECT 1 AS [ONE]) AS X
    LEFT JOIN [BatchConfig].[dbo].[BC_UNITS] AS U ON U.[BC_PLC_NO] = @PLCNo AND U.[NO] = @UnitNo
    LEFT JOIN [BatchConfig].[dbo].[BC_CLASSES] AS C ON C.[NO] = U.[BC_CLASS_NO]
    LEFT JOIN [BatchConfig].[dbo].[BC_AREAS] AS A ON A.[NO] = C.[BC_AREA_NO]
    LEFT JOIN [BatchConfig].[dbo].[BC_RECIPE_TEXT] AS R ON R.[NO] = @ProgNo AND R.[BC_AREA_NO] = C.[BC_AREA_NO]
    WHERE NOT EXISTS (SELECT 1 FROM [dbo].[BDE_CHARGE] WHERE [PRID] = @PrId);

    INSERT INTO [dbo].[BDE_UNIT] ([BDE_CHARGE_PRID], [UNIT_NO], [PLC_NO], [TIME_ID], [INFO_ID], [UNIT_TEXT_0], [UNIT_TEXT_1], [UNIT_TEXT_2],
        [CLASS_NO], [IS_RUNNING], [TYPE])
    SELECT @PrId, @UnitNo, @PLCNo, @TimeId, NULL, U.[TEXT_0], U.[TEXT_1], U.[TEXT_2], U.[BC_CLASS_NO], 1, U.[TYPE]
    FROM (SELECT 1 AS [ONE]) AS X
    LEFT JOIN [BatchConfig].[dbo].[BC_UNITS] AS U ON U.[BC_PLC_NO] = @PLCNo AND U.[NO] = @UnitNo
    WHERE NOT EXISTS (SELECT 1 FROM [dbo].[BDE_UNIT] WHERE [BDE_CHARGE_PRID] = @PrId AND [UNIT_NO] = @UnitNo AND [PLC_NO] = @PLCNo);

    DECLARE @UnitId int, @ClassNo int, @ValId int, @PhaseId int;
    SELECT @UnitId = [ID], @ClassNo = [CLASS_NO] FROM [dbo].[BDE_UNIT] WHERE [BDE_CHARGE_PRID] = @PrId AND [UNIT_NO] = @UnitNo AND [PLC_NO] = @PLCNo;

    INSERT INTO [dbo].[BDE_VAL] ([BDE_UNIT_ID], [TIME_ID], [STEP_NO], [PHASE_NO], [INFO_ID], [PHASE_TEXT_0], [PHASE_TEXT_1], [PHASE_TEXT_2], [TELEGR_NO])
    SELECT @UnitId, @TimeId, @Step, @Phase, @EventID, P.[TEXT_0], P.[TEXT_1], P.[TEXT_2], CAST(@TelegramNo AS nvarchar(50))
    FROM (SELECT 1 AS [ONE]) AS X
    LEFT JOIN [BatchConfig].[dbo].[BC_PHASES] AS P ON P.[BC_CLASS_NO] = @ClassNo AND P.[NO] = @Phase;
    SET @ValId = SCOPE_IDENTITY();

    SELECT @PhaseId = [ID] FROM [BatchConfig].[dbo].[BC_PHASES] WHERE [BC_CLASS_NO] = @ClassNo AND [NO] = @Phase;

    WITH [PAIRS] ([NO], [REST], [SP], [VAL]) AS (
        SELECT 0, CONCAT(@Parameters, N';'), CAST(NULL AS float), CAST(NULL AS float)
        UNION ALL
        SELECT [NO] + 1,
            SUBSTRING([REST], CHARINDEX(N';', [REST], CHARINDEX(N';', [REST]) + 1) + 1, LEN([REST])),
            CAST(SUBSTRING([REST], 1, CHARINDEX(N';', [REST]) - 1) AS float),
            CAST(SUBSTRING([REST], CHARINDEX(N';', [REST]) + 1, CHARINDEX(N';', [REST], CHARINDEX(N';', [REST]) + 1) - CHARINDEX(N';', [REST]) - 1) AS float)
        FROM [PAIRS] WHERE CHARINDEX(N';', [REST], CHARINDEX(N';', [REST]) + 1) > 0)
    INSERT INTO [dbo].[BDE_VAL_PARAM] ([PARAM_TYPE], [PARAM_VAL], [PARAM_SP], [PARAM_TEXT_0], [PARAM_UNIT_0], [PARAM_NO], [BDE_VAL_ID],
        [PARAM_TEXT_1], [PARAM_TEXT_2], [PARAM_NAME], [PARAM_UNIT_1], [PARAM_UNIT_2])
    SELECT BP.[BC_PARAM_TYPE], V.[VAL], V.[SP], BP.[TEXT_0], BP.[BC_ENG_UNIT_TEXT], V.[NO], @ValId,
        BP.[TEXT_1], BP.[TEXT_2], BP.[TEXT_0], ISNULL(E.[TEXT_1], BP.[BC_ENG_UNIT_TEXT]), ISNULL(E.[TEXT_2], BP.[BC_ENG_UNIT_TEXT])
    FROM [PAIRS] AS V
    LEFT JOIN [BatchConfig].[dbo].[BC_PARAMS] AS BP ON BP.[BC_PHASE_ID] = @PhaseId AND BP.[NO] = V.[NO]
    LEFT JOIN [BatchConfig].[dbo].[BC_ENG_UNITS] AS E ON E.[TEXT_0] = BP.[BC_ENG_UNIT_TEXT]
    WHERE V.[NO] > 0;
END
GO
-- Records one manual operation of a PLC on a control module (@ObjCode: the module kind, as EnumControlModules numbers
-- it; @ObjNo: its number). Module code and texts come from the BatchConfig database.
CREATE PROCEDURE [dbo].[BDE_RecordManOpEvent]
    @PLCNo int, @TelegramNo int, @TimeId datetime, @StaionNo int, @ObjCode int, @ObjNo int, @PrId int, @Charge int,
    @Step int, @Phase int, @EventID int, @ValOld real, @ValNew real, @LangID int
AS
BEGIN
    SET NOCOUNT ON;
    INSERT INTO [dbo].[BDE_MANUAL_OP] ([TELEGR_NO], [TIME_ID], [PLC_NO], [OBJ_NO], [OBJ_CODE], [OBJ_TYPE], [PRID], [CHARGE], [STEP], [PHASE_NO],
        [VAL_OLD], [VAL_NEW], [EVENT_ID], [OBJ_TEXT_0], [OBJ_TEXT_1], [OBJ_TEXT_2], [STATION_ID], [STATION_NAME], [BATCH_NAME])
    SELECT @TelegramNo, @TimeId, @PLCNo, @ObjNo, CM.[CODE], T.[MOD_TYPE], @PrId, @Charge, @Step, @Phase,
        @ValOld, @ValNew, @EventID, CM.[TEXT_0], CM.[TEXT_1], CM.[TEXT_2], CAST(@StaionNo AS nvarchar(50)), S.[STATION_NAME], B.[BATCH_NAME]
    FROM (SELECT CASE @ObjCode WHEN 1 THEN N'Act' WHEN 2 THEN N'DIn' WHEN 3 THEN N'AIn' WHEN 4 THEN N'Cnt' WHEN 5 THEN N'PID' WHEN 6 THEN N'Msg'
            WHEN 7 THEN N'Switch' WHEN 8 THEN N'ValX' WHEN 9 THEN N'FC' WHEN 10 THEN N'Polygon' WHEN 11 THEN N'Unit' WHEN 19 THEN N'ModuleX'
            WHEN 21 THEN N'MM' ELSE NULL END AS [MOD_TYPE]) AS T
    LEFT JOIN (
        SELECT 1 AS [KIND], [BC_PLC_NO], [NO], [CODE], [TEXT_0], [TEXT_1], [TEXT_2] FROM [BatchConfig].[dbo].[BC_ACT]
        UNION ALL SELECT 2, [BC_PLC_NO], [NO], [CODE], [TEXT_0], [TEXT_1], [TEXT_2] FROM [BatchConfig].[dbo].[BC_DIN]
        UNION ALL SELECT 3, [BC_PLC_NO], [NO], [CODE], [TEXT_0], [TEXT_1], [TEXT_2] FROM [BatchConfig].[dbo].[BC_AIN]
        UNION ALL SELECT 4, [BC_PLC_NO], [NO], [CODE], [TEXT_0], [TEXT_1], [TEXT_2] FROM [BatchConfig].[dbo].[BC_COUNTER]
        UNION ALL SELECT 5, [BC_PLC_NO], [NO], [CODE], [TEXT_0], [TEXT_1], [TEXT_2] FROM [BatchConfig].[dbo].[BC_PID]
        UNION ALL SELECT 6, [BC_PLC_NO], [NO], [CODE], [TEXT_0], [TEXT_1], [TEXT_2] FROM [BatchConfig].[dbo].[BC_MSG]
        UNION ALL SELECT 7, [BC_PLC_NO], [NO], [CODE], [TEXT_0], [TEXT_1], [TEXT_2] FROM [BatchConfig].[dbo].[BC_SWITCH]
        UNION ALL SELECT 8, [BC_PLC_NO], [NO], [CODE], [TEXT_0], [TEXT_1], [TEXT_2] FROM [BatchConfig].[dbo].[BC_VALUES]
        UNION ALL SELECT 9, [BC_PLC_NO], [NO], [CODE], [TEXT_0], [TEXT_1], [TEXT_2] FROM [BatchConfig].[dbo].[BC_FC]
        UNION ALL SELECT 10, [BC_PLC_NO], [NO], [CODE], [TEXT_0], [TEXT_1], [TEXT_2] FROM [BatchConfig].[dbo].[BC_POLYGON]
        UNION ALL SELECT 11, [BC_PLC_NO], [NO], [CODE], [TEXT_0], [TEXT_1], [TEXT_2] FROM [BatchConfig].[dbo].[BC_UNITS]
        UNION ALL SELECT 19, [BC_PLC_NO], [NO], [CODE], [TEXT_0], [TEXT_1], [TEXT_2] FROM [BatchConfig].[dbo].[BC_MODULX]
        UNION ALL SELECT 21, [BC_PLC_NO], [NO], [CODE], [TEXT_0], [TEXT_1], [TEXT_2] FROM [BatchConfig].[dbo].[BC_MM]
    ) AS CM ON CM.[KIND] = @ObjCode AND CM.[BC_PLC_NO] = @PLCNo AND CM.[NO] = @ObjNo
    LEFT JOIN [BatchConfig].[dbo].[BC_STATIONS] AS S ON S.[STATION_MASTER_NO] = @StaionNo
    LEFT JOIN [dbo].[BDE_CHARGE] AS B ON B.[PRID] = @PrId;
END
GO
INSERT INTO [dbo].[BDE_VERSION] ([VERSION], [DATE]) VALUES (N'1.6.0.0', GETDATE())
