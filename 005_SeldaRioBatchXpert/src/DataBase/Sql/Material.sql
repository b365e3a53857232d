-- Material database (catalog "Material"): base materials, material types, materials, suppliers and their contacts,
-- material states, and the users, roles and rights that the login reads (UserConfigConnection points here by default).
-- Plain T-SQL, batches separated by GO. Columns as the typed MaterialDataSet uses them.
CREATE DATABASE [Material]
GO
USE [Material]
GO
CREATE TABLE [dbo].[M_VERSION] (
    [VERSION] [nvarchar](50) NOT NULL,
    [DATE] [datetime] NULL,
    CONSTRAINT [PK_M_VERSION] PRIMARY KEY CLUSTERED ([VERSION])
)
GO
CREATE TABLE [dbo].[M_MATERIAL] (
    [NO] [int] IDENTITY(1,1) NOT NULL,
    [M_MATERIAL_TYPE_NO] [int] NULL,
    [M_SUPPLIER_NO] [int] NULL,
    [M_STATUS_NO] [int] NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [VAL] [float] NULL,
    [DELIVERY_QUANTITY] [float] NULL,
    [DELIVERY_DATE] [datetime] NULL,
    [DELIVERY_CODE] [nvarchar](255) NULL,
    [EXPIRATION_DATE] [datetime] NULL,
    [CUSTOM_ID1] [nvarchar](255) NULL,
    [CUSTOM_ID2] [nvarchar](255) NULL,
    [REMARK] [nvarchar](max) NULL,
    CONSTRAINT [PK_M_MATERIAL] PRIMARY KEY CLUSTERED ([NO])
)
GO
CREATE TABLE [dbo].[M_MATERIAL_BASIC] (
    [NO] [int] IDENTITY(1,1) NOT NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [REMARK] [nvarchar](max) NULL,
    CONSTRAINT [PK_M_MATERIAL_BASIC] PRIMARY KEY CLUSTERED ([NO])
)
GO
CREATE TABLE [dbo].[M_MATERIAL_TYPE] (
    [NO] [int] IDENTITY(1,1) NOT NULL,
    [M_MATERIAL_BASIC_NO] [int] NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    [ENG_UNIT] [nvarchar](255) NULL,
    [REMARK] [nvarchar](max) NULL,
    CONSTRAINT [PK_M_MATERIAL_TYPE] PRIMARY KEY CLUSTERED ([NO])
)
GO
CREATE TABLE [dbo].[M_STATUS] (
    [NO] [int] NOT NULL,
    [TEXT_0] [nvarchar](255) NULL,
    [TEXT_1] [nvarchar](255) NULL,
    [TEXT_2] [nvarchar](255) NULL,
    CONSTRAINT [PK_M_STATUS] PRIMARY KEY CLUSTERED ([NO])
)
GO
CREATE TABLE [dbo].[M_SUPPLIER] (
    [NO] [int] IDENTITY(1,1) NOT NULL,
    [NAME] [nvarchar](255) NULL,
    [STREET] [nvarchar](255) NULL,
    [ZIPCODE] [nvarchar](255) NULL,
    [CITY] [nvarchar](255) NULL,
    [STATE] [nvarchar](255) NULL,
    [COUNTRY] [nvarchar](255) NULL,
    [TELEPHONE] [nvarchar](255) NULL,
    [FAX] [nvarchar](255) NULL,
    [EMAIL] [nvarchar](255) NULL,
    [REMARK] [nvarchar](max) NULL,
    CONSTRAINT [PK_M_SUPPLIER] PRIMARY KEY CLUSTERED ([NO])
)
GO
CREATE TABLE [dbo].[M_SUPPLIER_CONTACT] (
    [ID] [int] IDENTITY(1,1) NOT NULL,
    [M_SUPPLIER_NO] [int] NULL,
    [TITEL] [nvarchar](255) NULL,
    [FIRSTNAME] [nvarchar](255) NULL,
    [NAME] [nvarchar](255) NULL,
    [TELEPHONE] [nvarchar](255) NULL,
    [MOBILEPHONE] [nvarchar](255) NULL,
    [FAX] [nvarchar](255) NULL,
    [EMAIL] [nvarchar](255) NULL,
    [REMARK] [nvarchar](max) NULL,
    CONSTRAINT [PK_M_SUPPLIER_CONTACT] PRIMARY KEY CLUSTERED ([ID])
)
GO
CREATE TABLE [dbo].[CHANGE_TRACKING] (
    [LAST_DB_CHANGE] [datetime] NULL,
    [LAST_DB_CHECK] [datetime] NULL
)
GO
CREATE TABLE [dbo].[U_USER] (
    [ID] [int] NOT NULL,
    [USER_NAME] [nvarchar](50) NOT NULL,
    [PASSWORD] [nvarchar](255) NULL,
    CONSTRAINT [PK_U_USER] PRIMARY KEY CLUSTERED ([ID])
)
GO
CREATE TABLE [dbo].[U_ROLE] (
    [ID] [int] NOT NULL,
    [NAME] [nvarchar](50) NULL,
    CONSTRAINT [PK_U_ROLE] PRIMARY KEY CLUSTERED ([ID])
)
GO
CREATE TABLE [dbo].[U_USER_ROLE] (
    [U_USER_ID] [int] NOT NULL,
    [U_ROLE_ID] [int] NOT NULL,
    CONSTRAINT [PK_U_USER_ROLE] PRIMARY KEY CLUSTERED ([U_USER_ID], [U_ROLE_ID])
)
GO
CREATE TABLE [dbo].[U_ROLE_RIGHT] (
    [U_ROLE_ID] [int] NOT NULL,
    [RIGHT_NAME] [nvarchar](100) NOT NULL,
    CONSTRAINT [PK_U_ROLE_RIGHT] PRIMARY KEY CLUSTERED ([U_ROLE_ID], [RIGHT_NAME])
)
GO
INSERT INTO [dbo].[M_VERSION] ([VERSION], [DATE]) VALUES (N'1.6.0.0', GETDATE())
