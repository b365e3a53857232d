-- BatchConfig database: the batch configuration (areas, classes, phases, parameters, recipes, units, PLCs and
-- their control modules, users, licence limits, project information). Plain T-SQL, batches separated by GO.
-- Columns as the typed BatchConfigDataSet and the SQL of the suite use them.
CREATE DATABASE [BatchConfig]
GO
USE [BatchConfig]
GO
CREATE TABLE [dbo].[BC_VERSION] (
    [VERSION] [nvarchar](50) NOT NULL,
    [DATE] [datetime] NULL,
    CONSTRAINT [PK_BC_VERSION] PRIMARY KEY CLUSTERED ([VERSION])
)
GO
CREATE TABLE [dbo].[BC_ACT] (
    [BC_PLC_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [CODE] [nvarchar](50) NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [MAINT_SW] [int] NULL,
    [MAINT_RUNTIME] [int] NULL,
    [MAINT_SW_VAL] [int] NULL,
    [MAINT_RUNTIME_VAL] [int] NULL,
    [COMMENT] [nvarchar](max) NULL,
    [IO_ADRESS] [nvarchar](255) NULL,
    [STATION_ADRESS] [nvarchar](255) NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [FBA1_IO_ADRESS] [nvarchar](255) NULL,
    [FBA2_IO_ADRESS] [nvarchar](255) NULL,
    [IO_TYPE] [int] NULL,
    CONSTRAINT [PK_BC_ACT] PRIMARY KEY CLUSTERED ([BC_PLC_NO], [NO])
)
GO
CREATE TABLE [dbo].[BC_AIN] (
    [BC_PLC_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [CODE] [nvarchar](50) NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    [IO_ADRESS] [nvarchar](255) NULL,
    [STATION_ADRESS] [nvarchar](255) NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [FORMAT] [nvarchar](255) NULL,
    [BC_ENG_UNIT_TEXT] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_AIN] PRIMARY KEY CLUSTERED ([BC_PLC_NO], [NO])
)
GO
CREATE TABLE [dbo].[BC_AREAS] (
    [NO] [int] NOT NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_AREAS] PRIMARY KEY CLUSTERED ([NO])
)
GO
CREATE TABLE [dbo].[BC_CLASSES] (
    [NO] [int] NOT NULL,
    [BC_AREA_NO] [int] NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_CLASSES] PRIMARY KEY CLUSTERED ([NO])
)
GO
CREATE TABLE [dbo].[BC_CM_TAG_VALUES] (
    [CM_TYPE] [nvarchar](50) NOT NULL,
    [CM_NO] [int] NOT NULL,
    [CM_PLC_NO] [int] NOT NULL,
    [TAG_NAME] [nvarchar](50) NOT NULL,
    [TAG_VALUE] [nvarchar](50) NULL,
    [TAG_DATE] [nvarchar](50) NULL,
    CONSTRAINT [PK_BC_CM_TAG_VALUES] PRIMARY KEY CLUSTERED ([CM_TYPE], [CM_NO], [CM_PLC_NO], [TAG_NAME])
)
GO
CREATE TABLE [dbo].[BC_COUNTER] (
    [BC_PLC_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [CODE] [nvarchar](50) NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    [IO_ADRESS] [nvarchar](255) NULL,
    [STATION_ADRESS] [nvarchar](255) NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [FORMAT] [nvarchar](255) NULL,
    [BC_ENG_UNIT_TEXT] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_COUNTER] PRIMARY KEY CLUSTERED ([BC_PLC_NO], [NO])
)
GO
CREATE TABLE [dbo].[BC_DIN] (
    [BC_PLC_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [CODE] [nvarchar](50) NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    [IO_ADRESS] [nvarchar](255) NULL,
    [STATION_ADRESS] [nvarchar](255) NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [FORMAT] [nvarchar](255) NULL,
    [BC_ENG_UNIT_TEXT] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_DIN] PRIMARY KEY CLUSTERED ([BC_PLC_NO], [NO])
)
GO
CREATE TABLE [dbo].[BC_ENG_UNITS] (
    [TEXT_0] [nvarchar](50) NOT NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_ENG_UNITS] PRIMARY KEY CLUSTERED ([TEXT_0])
)
GO
CREATE TABLE [dbo].[BC_ENUMS] (
    [NO] [int] NOT NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_ENUMS] PRIMARY KEY CLUSTERED ([NO])
)
GO
CREATE TABLE [dbo].[BC_ENUM_VALS] (
    [BC_ENUM_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [VAL] [float] NULL,
    CONSTRAINT [PK_BC_ENUM_VALS] PRIMARY KEY CLUSTERED ([BC_ENUM_NO], [NO])
)
GO
CREATE TABLE [dbo].[BC_FC] (
    [BC_PLC_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [CODE] [nvarchar](50) NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    [IO_ADRESS] [nvarchar](255) NULL,
    [STATION_ADRESS] [nvarchar](255) NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [FORMAT] [nvarchar](255) NULL,
    [BC_ENG_UNIT_TEXT] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_FC] PRIMARY KEY CLUSTERED ([BC_PLC_NO], [NO])
)
GO
CREATE TABLE [dbo].[BC_LIMITS] (
    [NO] [int] NOT NULL,
    [DESCRIPTION] [nvarchar](255) NULL,
    [LIMIT] [int] NULL,
    CONSTRAINT [PK_BC_LIMITS] PRIMARY KEY CLUSTERED ([NO])
)
GO
CREATE TABLE [dbo].[BC_MM] (
    [BC_PLC_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [CODE] [nvarchar](50) NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    [IO_ADRESS] [nvarchar](255) NULL,
    [STATION_ADRESS] [nvarchar](255) NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [FORMAT] [nvarchar](255) NULL,
    [BC_ENG_UNIT_TEXT] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_MM] PRIMARY KEY CLUSTERED ([BC_PLC_NO], [NO])
)
GO
CREATE TABLE [dbo].[BC_MODULX] (
    [BC_PLC_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [CODE] [nvarchar](50) NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    [IO_ADRESS] [nvarchar](255) NULL,
    [STATION_ADRESS] [nvarchar](255) NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [FORMAT] [nvarchar](255) NULL,
    [BC_ENG_UNIT_TEXT] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_MODULX] PRIMARY KEY CLUSTERED ([BC_PLC_NO], [NO])
)
GO
CREATE TABLE [dbo].[BC_MSG] (
    [BC_PLC_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [CODE] [nvarchar](50) NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    [IO_ADRESS] [nvarchar](255) NULL,
    [STATION_ADRESS] [nvarchar](255) NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [FORMAT] [nvarchar](255) NULL,
    [BC_ENG_UNIT_TEXT] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_MSG] PRIMARY KEY CLUSTERED ([BC_PLC_NO], [NO])
)
GO
CREATE TABLE [dbo].[BC_PARAMS] (
    [ID] [int] NOT NULL,
    [NO] [int] NULL,
    [BC_PHASE_ID] [int] NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [VAL] [float] NULL,
    [MIN_VAL] [float] NULL,
    [MAX_VAL] [float] NULL,
    [FORMAT] [nvarchar](255) NULL,
    [BC_PARAM_TYPE] [int] NULL,
    [BC_PARAM_VISU] [int] NULL,
    [BC_ENG_UNIT_TEXT] [nvarchar](255) NULL,
    [BC_ENUM_NO] [int] NULL,
    [M_MATERIAL_BASIC] [int] NULL,
    [M_MATERIAL_TYPE] [int] NULL,
    [COMMENT] [nvarchar](max) NULL,
    CONSTRAINT [PK_BC_PARAMS] PRIMARY KEY CLUSTERED ([ID])
)
GO
CREATE TABLE [dbo].[BC_PARAM_TYPES] (
    [NO] [int] NOT NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_PARAM_TYPES] PRIMARY KEY CLUSTERED ([NO])
)
GO
CREATE TABLE [dbo].[BC_PARAM_VISU] (
    [NO] [int] NOT NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_PARAM_VISU] PRIMARY KEY CLUSTERED ([NO])
)
GO
CREATE TABLE [dbo].[BC_PHASES] (
    [ID] [int] NOT NULL,
    [NO] [int] NULL,
    [BC_CLASS_NO] [int] NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    CONSTRAINT [PK_BC_PHASES] PRIMARY KEY CLUSTERED ([ID])
)
GO
CREATE TABLE [dbo].[BC_PID] (
    [BC_PLC_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [CODE] [nvarchar](50) NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    [IO_ADRESS] [nvarchar](255) NULL,
    [STATION_ADRESS] [nvarchar](255) NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [FORMAT] [nvarchar](255) NULL,
    [BC_ENG_UNIT_TEXT] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_PID] PRIMARY KEY CLUSTERED ([BC_PLC_NO], [NO])
)
GO
CREATE TABLE [dbo].[BC_PLCS] (
    [NO] [int] NOT NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [PLC_ADDRESS] [nvarchar](255) NULL,
    [PLC_TYPE] [nvarchar](255) NULL,
    [PLC_CONN_PARAMS] [nvarchar](max) NULL,
    CONSTRAINT [PK_BC_PLCS] PRIMARY KEY CLUSTERED ([NO])
)
GO
CREATE TABLE [dbo].[BC_POLYGON] (
    [BC_PLC_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [CODE] [nvarchar](50) NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    [IO_ADRESS] [nvarchar](255) NULL,
    [STATION_ADRESS] [nvarchar](255) NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [FORMAT] [nvarchar](255) NULL,
    [BC_ENG_UNIT_TEXT] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_POLYGON] PRIMARY KEY CLUSTERED ([BC_PLC_NO], [NO])
)
GO
CREATE TABLE [dbo].[BC_PROPERTIES] (
    [ID] [int] NOT NULL,
    [NO] [int] NULL,
    [BC_CLASS_NO] [int] NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [VAL] [float] NULL,
    [BC_ENG_UNIT_TEXT] [nvarchar](255) NULL,
    [BC_ENUM_NO] [int] NULL,
    [COMMENT] [nvarchar](max) NULL,
    CONSTRAINT [PK_BC_PROPERTIES] PRIMARY KEY CLUSTERED ([ID])
)
GO
CREATE TABLE [dbo].[BC_RECIPES] (
    [ID] [int] NOT NULL,
    [BC_RECIPE_NO] [int] NULL,
    [BC_CLASS_NO] [int] NULL,
    [VERSION] [nvarchar](255) NULL,
    [CHANGED_BY] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    CONSTRAINT [PK_BC_RECIPES] PRIMARY KEY CLUSTERED ([ID])
)
GO
CREATE TABLE [dbo].[BC_RECIPE_TEXT] (
    [ID] [int] NOT NULL,
    [NO] [int] NULL,
    [BC_AREA_NO] [int] NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [VERSION] [nvarchar](255) NULL,
    [STATUS] [int] NULL,
    [TYPE] [int] NULL,
    [RECIPE_GROUP] [nvarchar](255) NULL,
    [CREATOR] [nvarchar](255) NULL,
    [CREATED_DATE] [datetime] NULL,
    [CHANGED_BY] [nvarchar](255) NULL,
    [CHANGED_DATE] [datetime] NULL,
    CONSTRAINT [PK_BC_RECIPE_TEXT] PRIMARY KEY CLUSTERED ([ID])
)
GO
CREATE TABLE [dbo].[BC_STATIONS] (
    [ID] [int] NOT NULL,
    [STATION_MASTER_NO] [int] NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [STATION_ADRESS] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_STATIONS] PRIMARY KEY CLUSTERED ([ID])
)
GO
CREATE TABLE [dbo].[BC_STEP_PHASES] (
    [ID] [int] NOT NULL,
    [NO] [int] NULL,
    [BC_RECIPE_ID] [int] NULL,
    [BC_PHASE_ID] [int] NULL,
    CONSTRAINT [PK_BC_STEP_PHASES] PRIMARY KEY CLUSTERED ([ID])
)
GO
CREATE TABLE [dbo].[BC_STEP_SETPOINTS] (
    [ID] [int] NOT NULL,
    [BC_STEP_PHASE_ID] [int] NULL,
    [BC_PARAM_ID] [int] NULL,
    [VAL] [float] NULL,
    CONSTRAINT [PK_BC_STEP_SETPOINTS] PRIMARY KEY CLUSTERED ([ID])
)
GO
CREATE TABLE [dbo].[BC_SWITCH] (
    [BC_PLC_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [CODE] [nvarchar](50) NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    [IO_ADRESS] [nvarchar](255) NULL,
    [STATION_ADRESS] [nvarchar](255) NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [FORMAT] [nvarchar](255) NULL,
    [BC_ENG_UNIT_TEXT] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_SWITCH] PRIMARY KEY CLUSTERED ([BC_PLC_NO], [NO])
)
GO
CREATE TABLE [dbo].[BC_UNITS] (
    [BC_PLC_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [CODE] [nvarchar](50) NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    [TYPE] [int] NULL,
    [BC_CLASS_NO] [int] NULL,
    CONSTRAINT [PK_BC_UNITS] PRIMARY KEY CLUSTERED ([BC_PLC_NO], [NO])
)
GO
CREATE TABLE [dbo].[BC_UNIT_CM] (
    [UNIT_PLC_NO] [int] NOT NULL,
    [UNIT_NO] [int] NOT NULL,
    [MOD_PLC_NO] [int] NOT NULL,
    [MOD_NO] [int] NOT NULL,
    [MOD_TYPE] [nvarchar](50) NOT NULL,
    CONSTRAINT [PK_BC_UNIT_CM] PRIMARY KEY CLUSTERED ([UNIT_PLC_NO], [UNIT_NO], [MOD_PLC_NO], [MOD_NO], [MOD_TYPE])
)
GO
CREATE TABLE [dbo].[BC_USERS] (
    [ID] [int] NOT NULL,
    [USER_NAME] [nvarchar](50) NULL,
    [PASSWORD] [nvarchar](255) NULL,
    [FLAGS] [int] NULL,
    [DEFAULT_LANG_ID] [int] NULL,
    CONSTRAINT [PK_BC_USERS] PRIMARY KEY CLUSTERED ([ID])
)
GO
CREATE TABLE [dbo].[BC_VALUES] (
    [BC_PLC_NO] [int] NOT NULL,
    [NO] [int] NOT NULL,
    [CODE] [nvarchar](50) NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [COMMENT] [nvarchar](max) NULL,
    [IO_ADRESS] [nvarchar](255) NULL,
    [STATION_ADRESS] [nvarchar](255) NULL,
    [STATION_NAME] [nvarchar](255) NULL,
    [FORMAT] [nvarchar](255) NULL,
    [BC_ENG_UNIT_TEXT] [nvarchar](255) NULL,
    CONSTRAINT [PK_BC_VALUES] PRIMARY KEY CLUSTERED ([BC_PLC_NO], [NO])
)
GO
CREATE TABLE [dbo].[CHANGE_TRACKING] (
    [LAST_DB_CHANGE] [datetime] NULL,
    [LAST_DB_CHECK] [datetime] NULL
)
GO
CREATE TABLE [dbo].[PROJECT_INFORMATION] (
    [KEY] [nvarchar](50) NOT NULL,
    [VALUE] [nvarchar](max) NULL,
    CONSTRAINT [PK_PROJECT_INFORMATION] PRIMARY KEY CLUSTERED ([KEY])
)
GO
INSERT INTO [dbo].[BC_VERSION] ([VERSION], [DATE]) VALUES (N'1.6.0.0', GETDATE())
