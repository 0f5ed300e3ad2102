-- Tables of the ViewBox configuration (one XML document per entry), run by the framework's
-- Database.Create for the data-source tool. Columns from ViewBox's own SQL.
CREATE TABLE [dbo].[ViewBox_Actions] (
    [GUID] [nvarchar](50) NOT NULL,
    [Name] [nvarchar](255) NULL,
    [Description] [nvarchar](max) NULL,
    [Data] [nvarchar](max) NULL,
    CONSTRAINT [PK_ViewBox_Actions] PRIMARY KEY CLUSTERED ([GUID] ASC)
)
GO
CREATE TABLE [dbo].[ViewBox_Classes] (
    [GUID] [nvarchar](50) NOT NULL,
    [Name] [nvarchar](255) NULL,
    [Description] [nvarchar](max) NULL,
    [Data] [nvarchar](max) NULL,
    CONSTRAINT [PK_ViewBox_Classes] PRIMARY KEY CLUSTERED ([GUID] ASC)
)
GO
CREATE TABLE [dbo].[ViewBox_Datasources] (
    [GUID] [nvarchar](50) NOT NULL,
    [Name] [nvarchar](255) NULL,
    [Description] [nvarchar](max) NULL,
    [Data] [nvarchar](max) NULL,
    CONSTRAINT [PK_ViewBox_Datasources] PRIMARY KEY CLUSTERED ([GUID] ASC)
)
GO
CREATE TABLE [dbo].[ViewBox_Groups] (
    [GUID] [nvarchar](50) NOT NULL,
    [Name] [nvarchar](255) NULL,
    [Description] [nvarchar](max) NULL,
    [Data] [nvarchar](max) NULL,
    CONSTRAINT [PK_ViewBox_Groups] PRIMARY KEY CLUSTERED ([GUID] ASC)
)
GO
CREATE TABLE [dbo].[ViewBox_Icons] (
    [GUID] [nvarchar](50) NOT NULL,
    [Name] [nvarchar](255) NULL,
    [Description] [nvarchar](max) NULL,
    [Data] [nvarchar](max) NULL,
    CONSTRAINT [PK_ViewBox_Icons] PRIMARY KEY CLUSTERED ([GUID] ASC)
)
GO
CREATE TABLE [dbo].[ViewBox_Users] (
    [GUID] [nvarchar](50) NOT NULL,
    [Name] [nvarchar](255) NULL,
    [Description] [nvarchar](max) NULL,
    [Data] [nvarchar](max) NULL,
    CONSTRAINT [PK_ViewBox_Users] PRIMARY KEY CLUSTERED ([GUID] ASC)
)
GO
CREATE TABLE [dbo].[ViewBox_Settings] (
    [GUID] [nvarchar](50) NOT NULL,
    [Data] [nvarchar](max) NULL,
    CONSTRAINT [PK_ViewBox_Settings] PRIMARY KEY CLUSTERED ([GUID] ASC)
)
GO
CREATE TABLE [dbo].[ViewBox_Connected] (
    [GUID] [nvarchar](50) NOT NULL,
    [GUID_1] [nvarchar](50) NULL,
    [DPSGUID_1] [nvarchar](255) NULL,
    [GUID_2] [nvarchar](50) NULL,
    [DPSGUID_2] [nvarchar](255) NULL,
    [Equal] [int] NULL,
    [Attribute1] [nvarchar](max) NULL,
    [Attribute2] [nvarchar](max) NULL,
    [Attribute3] [nvarchar](max) NULL,
    [Attribute4] [nvarchar](max) NULL,
    [Attribute5] [nvarchar](max) NULL,
    [Attribute6] [nvarchar](max) NULL,
    [Attribute7] [nvarchar](max) NULL,
    [Attribute8] [nvarchar](max) NULL,
    [Attribute9] [nvarchar](max) NULL,
    [Attribute10] [nvarchar](max) NULL,
    CONSTRAINT [PK_ViewBox_Connected] PRIMARY KEY CLUSTERED ([GUID] ASC)
)
GO
