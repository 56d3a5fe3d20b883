-- Tables of the management system (models in 001_AppBase/src/AppBase/Model), SQL Server dialect.
-- Runs in the application's database (Web.config, connection string "connstr"); batches end at GO.
CREATE TABLE [Member] (
  [Id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
  [Name] varchar(50) NOT NULL,
  [Account] varchar(32) NOT NULL,
  [Email] varchar(100) NOT NULL,
  [PassKey] varchar(64) NOT NULL,
  [Salt] varchar(16) NOT NULL,
  [Certify] uniqueidentifier NOT NULL,
  [Locked] bit NOT NULL,
  [RegTime] datetime NOT NULL,
  [LoginTime] datetime NOT NULL,
  [LoginIp] varchar(40) NOT NULL,
  [LoginCount] int NOT NULL,
  [Mobile] varchar(20) NOT NULL,
  [Department] int NOT NULL,
  [Rolse] int NOT NULL,
  [MgmtMenu] varchar(500) NOT NULL,
  [IsTable] bit NOT NULL,
  [IdiskOpen] bit NOT NULL,
  [IdiskSize] decimal(18,2) NOT NULL,
  [LoginPage] varchar(100) NOT NULL,
  [Source] varchar(50) NOT NULL,
  [Remark] nvarchar(100) NOT NULL,
  [Receiving] bit NOT NULL,
  [SendCount] int NOT NULL,
  [IsXXTUSER] bit NOT NULL,
  [Duty] nvarchar(50) NOT NULL,
  [Odr] int NOT NULL
)
GO
CREATE TABLE [Department] (
  [Id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
  [ParentId] int NOT NULL,
  [Name] nvarchar(50) NOT NULL,
  [Description] nvarchar(200) NOT NULL,
  [Depth] int NOT NULL,
  [CreateTime] datetime NOT NULL,
  [LoginPage] varchar(100) NOT NULL,
  [AllParentId] varchar(500) NOT NULL,
  [SendCount] int NOT NULL,
  [SendTime] datetime NOT NULL,
  [FirstPage] varchar(200) NOT NULL,
  [Source] varchar(50) NOT NULL,
  [IsShow] bit NOT NULL,
  [Odr] int NOT NULL
)
GO
CREATE TABLE [DepartmentGroup] (
  [Id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
  [Mid] int NOT NULL,
  [Name] nvarchar(50) NOT NULL
)
GO
CREATE TABLE [DeparttmentGroupToDept] (
  [Id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
  [Mid] int NOT NULL,
  [Gid] int NOT NULL,
  [Name] nvarchar(50) NOT NULL,
  [DeptId] int NOT NULL
)
GO
CREATE TABLE [FeedBack] (
  [Id] uniqueidentifier NOT NULL PRIMARY KEY,
  [Mid] int NOT NULL,
  [Title] nvarchar(20) NOT NULL,
  [Content] nvarchar(4000) NOT NULL,
  [CreateTime] datetime NOT NULL,
  [BackCount] int NOT NULL,
  [WbMid] varchar(4000) NOT NULL,
  [Recycle] bit NOT NULL
)
GO
CREATE TABLE [FeedBackWrite] (
  [Id] uniqueidentifier NOT NULL PRIMARY KEY,
  [Fid] uniqueidentifier NOT NULL,
  [Mid] int NOT NULL,
  [Content] nvarchar(4000) NOT NULL,
  [CreateTime] datetime NOT NULL,
  [Recycle] bit NOT NULL
)
GO
CREATE TABLE [SendMessage] (
  [id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
  [corpaccount] varchar(15) NOT NULL,
  [spnumber] varchar(20) NULL,
  [mobile] varchar(12) NOT NULL,
  [content] varchar(500) NULL,
  [Eid] uniqueidentifier NOT NULL
)
GO
CREATE TABLE [Roles] (
  [Id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
  [Name] nvarchar(50) NOT NULL,
  [Description] nvarchar(200) NOT NULL,
  [CreateTime] datetime NOT NULL,
  [Menu] varchar(500) NOT NULL
)
GO
CREATE TABLE [Menu] (
  [Id] int IDENTITY(1,1) NOT NULL PRIMARY KEY,
  [Name] nvarchar(50) NOT NULL,
  [ParentId] int NOT NULL,
  [Title] nvarchar(50) NOT NULL,
  [Href] varchar(200) NOT NULL,
  [Width] int NOT NULL,
  [Height] int NOT NULL,
  [Show] bit NOT NULL,
  [Entity] tinyint NOT NULL,
  [Aleph] varchar(50) NOT NULL,
  [CreateTime] datetime NOT NULL,
  [UpdateTime] datetime NOT NULL,
  [Odr] int NOT NULL
)
GO
-- The menus that config/validate.config names (Id 1 to 6, by their initials), and the feedback replies.
INSERT INTO [Menu] ([Name], [ParentId], [Title], [Href], [Width], [Height], [Show], [Entity], [Aleph], [CreateTime], [UpdateTime], [Odr]) VALUES
  (N'部门管理', 0, N'部门管理', 'Department.aspx', 600, 500, 1, 0, 'BMGL', GETDATE(), GETDATE(), 0),
  (N'人员列表', 0, N'人员列表', 'Member.aspx', 600, 500, 1, 0, 'RYLB', GETDATE(), GETDATE(), 0),
  (N'角色管理', 0, N'角色管理', 'Roles.aspx', 600, 500, 1, 0, 'JSGL', GETDATE(), GETDATE(), 0),
  (N'客户服务', 0, N'意见反馈', 'FeedBack.aspx', 600, 500, 1, 0, 'KHFW', GETDATE(), GETDATE(), 0),
  (N'后台菜单', 0, N'后台菜单', 'Menu.aspx', 600, 500, 1, 0, 'HTCD', GETDATE(), GETDATE(), 0),
  (N'应用平台', 0, N'应用平台', 'PlatForm.aspx', 600, 500, 1, 0, 'YYPT', GETDATE(), GETDATE(), 0),
  (N'反馈回复', 0, N'反馈回复', 'WriteBack.aspx', 600, 500, 1, 0, 'FKHF', GETDATE(), GETDATE(), 0)
GO
-- The administrator (config/siteinfo.config, master): account admin, password admin.
INSERT INTO [Member] ([Name], [Account], [Email], [PassKey], [Salt], [Certify], [Locked], [RegTime], [LoginTime], [LoginIp],
  [LoginCount], [Mobile], [Department], [Rolse], [MgmtMenu], [IsTable], [IdiskOpen], [IdiskSize], [LoginPage], [Source], [Remark],
  [Receiving], [SendCount], [IsXXTUSER], [Duty], [Odr])
VALUES (N'管理员', 'admin', '', 'e4e200d8f32f134a82cbda0b8d6962f3', 'a1b2c3', '00000000-0000-0000-0000-000000000000', 0, GETDATE(), GETDATE(),
  '0.0.0.0', 0, '', 0, 0, '', 0, 0, 0, 'login.htm', '', N'', 1, 0, 0, N'', 0)
GO
