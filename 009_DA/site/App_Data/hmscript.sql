-- Creates the site's tables (clsDatabaseSetup runs it batch by batch, split on GO lines).
-- Column names and types follow the code's own CREATE statements (MSSQL.vb) and its queries.
-- The per-check tables are created by the code itself when a log meets error 208.
CREATE TABLE [dbo].[ConfigGroup] ( [HostName] [nvarchar] (64) NOT NULL, [GroupName] [nvarchar] (64) NOT NULL, [OSName] [nvarchar] (255) NULL, [HMClientVersion] [nvarchar] (64) NULL, [OSSerialNo] [nvarchar] (64) NULL, [Location] [nvarchar] (255) NULL) ON [PRIMARY]
GO
CREATE TABLE [dbo].[ClientConfig] ( [HostName] [nvarchar] (64) NOT NULL, [PlugName] [nvarchar] (100) NULL, [Parameter] [nvarchar] (100) NULL, [Value] [Text] NULL) ON [PRIMARY]
GO
CREATE TABLE [dbo].[ConfigType] ( [ConfigName] [nvarchar] (100) NOT NULL, [PlugName] [nvarchar] (100) NULL, [Parameter] [nvarchar] (100) NULL, [Value] [Text] NULL) ON [PRIMARY]
GO
CREATE TABLE [dbo].[ClientUpdate] ( [HostName] [nvarchar] (64) NOT NULL, [PluginName] [nvarchar] (100) NOT NULL) ON [PRIMARY]
GO
CREATE TABLE [dbo].[LastCheckInfo] ( [HostName] [nvarchar] (64) NOT NULL, [PluginName] [nvarchar] (64) NOT NULL, [Result] [decimal] NOT NULL, [LastCheck] [datetime] NOT NULL) ON [PRIMARY]
GO
CREATE TABLE [dbo].[UtilizationInfo] ( [HostName] [nvarchar] (64) NOT NULL, [ValueType] [nvarchar] (255) NULL, [Value] [nvarchar] (255) NULL, [ID] [nvarchar] (64) NULL) ON [PRIMARY]
GO
CREATE TABLE [dbo].[Software] ( [ID] [int] IDENTITY (1, 1) NOT NULL, [HostName] [nvarchar] (64) NOT NULL, [SWName] [nvarchar] (255) NULL, [Producer] [nvarchar] (255) NULL, [Version] [nvarchar] (255) NULL, [Notes] [nvarchar] (255) NULL, [LastUpdate] [datetime] NOT NULL, [AddedRemoved] [bit] NOT NULL DEFAULT (1), [IsHotFix] [bit] NOT NULL DEFAULT (1)) ON [PRIMARY]
GO
CREATE TABLE [dbo].[Hardware] ( [ID] [int] IDENTITY (1, 1) NOT NULL, [HostName] [nvarchar] (64) NOT NULL, [HWName] [nvarchar] (64) NULL, [HWInfo] [nvarchar] (255) NULL, [Notes] [nvarchar] (255) NULL, [LastUpdate] [datetime] NOT NULL, [AddedRemoved] [bit] NOT NULL DEFAULT (1)) ON [PRIMARY]
GO
CREATE TABLE [dbo].[Services] ( [ID] [int] IDENTITY (1, 1) NOT NULL, [HostName] [nvarchar] (64) NOT NULL, [ServiceName] [nvarchar] (255) NOT NULL, [Description] [nvarchar] (255) NULL, [Status] [nvarchar] (64) NULL, [StartUpType] [nvarchar] (64) NULL) ON [PRIMARY]
GO
CREATE TABLE [dbo].[Processes] ( [ID] [int] IDENTITY (1, 1) NOT NULL, [HostName] [nvarchar] (64) NOT NULL, [ProcessName] [nvarchar] (64) NULL, [PageFault] [decimal] NULL, [MemoryUsage] [decimal] NULL, [CPUUsage] [decimal] NULL, [ProcessID] [nvarchar] (64) NULL) ON [PRIMARY]
GO
CREATE TABLE [dbo].[tblAction] ( [ID] [int] IDENTITY (1, 1) NOT NULL, [HostName] [nvarchar] (64) NOT NULL, [Type] [nvarchar] (64) NULL, [Command] [nvarchar] (64) NULL, [CommandArgs] [nvarchar] (255) NULL, [Result] [int] NULL, [InitiateDate] [datetime] NULL, [PerformDate] [datetime] NULL, [IsSentToClient] [bit] NOT NULL DEFAULT (0)) ON [PRIMARY]
GO
CREATE TABLE [dbo].[TroubleTicket] ( [ID] [int] IDENTITY (1, 1) NOT NULL, [HostName] [nvarchar] (64) NOT NULL, [DateStart] [datetime] NULL, [Note] [Text] NULL, [Status] [int] NOT NULL, [DateFinish] [datetime] NULL) ON [PRIMARY]
GO
CREATE TABLE [dbo].[BorderDiary] ( [ID] [int] IDENTITY (1, 1) NOT NULL, [InsertDate] [datetime] NULL, [HostName] [nvarchar] (64) NOT NULL, [Note] [Text] NULL, [User] [nvarchar] (64) NULL) ON [PRIMARY]
GO
CREATE TABLE [dbo].[AdditionalAssets] ( [ID] [int] IDENTITY (1, 1) NOT NULL, [Name] [nvarchar] (255) NULL, [Category] [nvarchar] (255) NULL, [Producer] [nvarchar] (255) NULL, [Location] [nvarchar] (255) NULL, [Notes] [nvarchar] (255) NULL, [InsertDate] [datetime] NULL, [IsRemoved] [bit] NOT NULL DEFAULT (0), [RemovedDate] [datetime] NULL) ON [PRIMARY]
GO
CREATE TABLE [dbo].[Search] ( [SearchName] [nvarchar] (100) NOT NULL, [Parameter] [nvarchar] (100) NULL, [Value] [nvarchar] (255) NULL) ON [PRIMARY]
GO
