-- Tables of the job list (files waiting for a job, job definitions, settings), run by the
-- framework's Database.Create for the job-list tool. Columns from the job list's own SQL.
CREATE TABLE [dbo].[JobList_Files] (
    [GUID] [nvarchar](50) NOT NULL,
    [User] [nvarchar](255) NULL,
    [Connecttype] [nvarchar](255) NULL,
    [JobGuid] [nvarchar](50) NULL,
    [Job] [nvarchar](255) NULL,
    [FileID] [int] NULL,
    [FolderID] [int] NULL,
    [FileVersion] [int] NULL,
    [FileName] [nvarchar](max) NULL,
    [FolderPath] [nvarchar](max) NULL,
    [JobId] [int] NULL,
    [Priority] [int] NULL,
    [QuateTorServer] [nvarchar](255) NULL,
    CONSTRAINT [PK_JobList_Files] PRIMARY KEY CLUSTERED ([GUID] ASC)
)
GO
CREATE TABLE [dbo].[JobList_Jobs] (
    [GUID] [nvarchar](50) NOT NULL,
    [Name] [nvarchar](255) NULL,
    [Description] [nvarchar](max) NULL,
    [Data] [nvarchar](max) NULL,
    CONSTRAINT [PK_JobList_Jobs] PRIMARY KEY CLUSTERED ([GUID] ASC)
)
GO
CREATE TABLE [dbo].[JobList_Settings] (
    [GUID] [nvarchar](50) NOT NULL,
    [Data] [nvarchar](max) NULL,
    CONSTRAINT [PK_JobList_Settings] PRIMARY KEY CLUSTERED ([GUID] ASC)
)
GO
