CREATE TABLE [dbo].[Company] (
    [CompanyID] int NOT NULL PRIMARY KEY,
    [Name_Unused] nvarchar(255) NULL
)
GO
CREATE TABLE [dbo].[Application] (
    [ApplicationID] int NOT NULL PRIMARY KEY,
    [ApplicationName] nvarchar(255) NULL
)
GO
CREATE TABLE [dbo].[CompanyApplicationServices] (
    [CompanyID] int NOT NULL,
    [ApplicationID] int NOT NULL,
    [IsPaid] bit NULL,
    [Show_About] bit NULL
)
GO
CREATE TABLE [dbo].[Company_About] (
    [AboutID] int IDENTITY(1,1) PRIMARY KEY,
    [CompanyID] int NULL,
    [Title_Unused] nvarchar(500) NULL,
    [Sort] int NULL,
    [Show] bit NULL,
    [ApplicationIDs] nvarchar(255) NULL,
    [UserID_Add] int NULL,
    [Date_Add] datetime NULL,
    [UserID_Edit] int NULL,
    [Date_Edit] datetime NULL
)
GO
CREATE TABLE [dbo].[Company_AboutDictionary] (
    [DictionaryID] int IDENTITY(1,1) PRIMARY KEY,
    [AboutID] int NULL,
    [LanguageID] int NULL,
    [Title] nvarchar(500) NULL,
    [UserID_Add] int NULL,
    [Date_Add] datetime NULL,
    [UserID_Edit] int NULL,
    [Date_Edit] datetime NULL
)
GO
CREATE TABLE [dbo].[FlightCompany] (
    [FlightCompanyID] int IDENTITY(1,1) PRIMARY KEY,
    [Name_Unused] nvarchar(255) NULL
)
GO
CREATE TABLE [dbo].[FlightCompanyDictionary] (
    [DictionaryID] int IDENTITY(1,1) PRIMARY KEY,
    [FlightCompanyID] int NULL,
    [LanguageID] int NULL,
    [Name] nvarchar(255) NULL,
    [UserID_Add] int NULL,
    [Date_Add] datetime NULL,
    [UserID_Edit] int NULL,
    [Date_Edit] datetime NULL
)
GO
CREATE TABLE [dbo].[Users] (
    [UserID] int IDENTITY(1,1) PRIMARY KEY,
    [UserName] nvarchar(50) NULL,
    [Password] nvarchar(50) NULL,
    [FullName] nvarchar(100) NULL,
    [UserLevelID] int NULL,
    [CompanyID] int NULL
)
GO
CREATE TABLE [dbo].[UserLevelPermissions] (
    [UserLevelID] int NOT NULL,
    [TableName] nvarchar(255) NOT NULL,
    [CanList] bit NULL,
    [CanAdd] bit NULL,
    [CanEdit] bit NULL,
    [CanDelete] bit NULL,
    PRIMARY KEY ([UserLevelID], [TableName])
)
GO
