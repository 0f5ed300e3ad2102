-- Tables of the QuateTor job server (job queue, job log, configuration values), run by the
-- framework's Database.Create for the server tool. Columns from the server's own SQL.
CREATE TABLE [dbo].[JOBLIST] (
    [JOB_ID] [int] IDENTITY(1,1) NOT NULL,
    [JOB_TYP] [nvarchar](50) NULL,
    [JOB_NAME] [nvarchar](255) NULL,
    [JOB_PARAMETER] [nvarchar](max) NULL,
    [JOB_GETDATE] [nvarchar](50) NULL,
    [JOB_GETTIME] [nvarchar](50) NULL,
    [JOB_RUNDATE] [nvarchar](50) NULL,
    [JOB_RUNTIME] [nvarchar](50) NULL,
    [JOB_CLOSEDATE] [nvarchar](50) NULL,
    [JOB_CLOSETIME] [nvarchar](50) NULL,
    [JOB_FROMUSER] [nvarchar](255) NULL,
    [JOB_FROMMACHINE] [nvarchar](255) NULL,
    [JOB_STATE] [int] NULL,
    [JOB_RETCODE] [nvarchar](50) NULL,
    [JOB_PRIORITY] [int] NULL,
    [JOB_WORKDIR] [nvarchar](max) NULL,
    CONSTRAINT [PK_JOBLIST] PRIMARY KEY CLUSTERED ([JOB_ID] ASC)
)
GO
CREATE TABLE [dbo].[JOBLOG] (
    [ID] [int] IDENTITY(1,1) NOT NULL,
    [JOB_ID] [int] NULL,
    [JOB_LOGMSG] [nvarchar](max) NULL,
    [JOB_LOGDATE] [datetime] NULL DEFAULT (getdate())
)
GO
CREATE TABLE [dbo].[ConfigValues] (
    [CFG_JOBNAME] [nvarchar](255) NOT NULL,
    [CFG_NAME] [nvarchar](255) NOT NULL,
    [CFG_VALUE] [nvarchar](max) NULL,
    [CFG_DESCRIPTION_GER] [nvarchar](max) NULL,
    CONSTRAINT [PK_ConfigValues] PRIMARY KEY CLUSTERED ([CFG_JOBNAME] ASC, [CFG_NAME] ASC)
)
GO
-- The server's global defaults: the daily window in which it takes jobs, and its poll cycle in ms.
INSERT INTO [dbo].[ConfigValues] ([CFG_JOBNAME], [CFG_NAME], [CFG_VALUE], [CFG_DESCRIPTION_GER]) VALUES (N'GLOBAL', N'TIMETOSTART', N'00:00:00', N''), (N'GLOBAL', N'TIMETOSTOP', N'23:59:59', N''), (N'GLOBAL', N'TIMERINTERVALL', N'4000', N'')
GO
