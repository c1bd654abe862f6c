-- ObneDex database: the tables the web application reads and writes, and the lookup rows it reads.
-- Run by the setup wizard (SetupDatabase.aspx) batch by batch; a batch ends at a line holding GO.
-- Dates are integers yyyymmdd, times integer minutes; keys are given by the application (MAX + 1).

CREATE TABLE [Firms] (
  [Firm_id] int NOT NULL PRIMARY KEY,
  [Parent_id] int NULL DEFAULT 0,
  [Name_a] nvarchar(100) NULL,
  [Name_e] nvarchar(100) NULL,
  [Firm_Code] nvarchar(20) NULL)
GO
CREATE TABLE [Employees] (
  [Emp_id] money NOT NULL PRIMARY KEY,
  [Firm_id] money NULL,
  [Dur_id] smallint NULL,
  [Name_a] nvarchar(100) NULL,
  [Name_e] nvarchar(100) NULL,
  [Badge] nvarchar(20) NULL,
  [UseOverTime] bit NULL DEFAULT 0,
  [UseHourOverTime] bit NULL DEFAULT 0,
  [UseHoliday] bit NULL DEFAULT 0,
  [FixLate] bit NULL DEFAULT 0,
  [Group_id] int NULL,
  [AutoCheckOut] bit NULL DEFAULT 0,
  [Job_id] int NULL,
  [Task_id] int NULL,
  [Religion] int NULL,
  [Admin] bit NULL DEFAULT 0,
  [IgnorTransInShift] bit NULL DEFAULT 0,
  [AllowPermission] bit NULL DEFAULT 0,
  [YearPermissions] int NULL DEFAULT 0,
  [SerialAmano_id] int NULL,
  [National_id] int NULL,
  [Iqama_id] nvarchar(20) NULL,
  [Email] nvarchar(100) NULL,
  [Password] nvarchar(50) NULL,
  [IsManager] bit NULL DEFAULT 0,
  [AllowLogin] bit NULL DEFAULT 0,
  [Manage_Dept_ID] money NULL,
  [Manage_Group_ID] int NULL)
GO
CREATE TABLE [Emp_Trans] (
  [Emp_id] money NOT NULL,
  [Trans_date] int NOT NULL,
  [Trans_id] int NOT NULL,
  [Time_in] int NULL DEFAULT 0,
  [Time_out] int NULL DEFAULT 0,
  [Check_in] bit NULL DEFAULT 0,
  [Check_out] bit NULL DEFAULT 0,
  [Posted] bit NULL DEFAULT 0,
  [Remarks] nvarchar(255) NULL,
  [Dur_id] smallint NULL DEFAULT 0,
  [ManualEdit] bit NULL DEFAULT 0,
  [Photo_in] nvarchar(max) NULL,
  [Photo_out] nvarchar(max) NULL,
  [Complete_INAM] bit NULL DEFAULT 0,
  [Complete_INPM] bit NULL DEFAULT 0,
  [Complete_OUTPM] bit NULL DEFAULT 0,
  [Permission] bit NULL DEFAULT 0,
  [OverLap] bit NULL DEFAULT 0,
  [in_deviceId] int NULL DEFAULT 0,
  [out_deviceId] int NULL DEFAULT 0,
  PRIMARY KEY ([Emp_id], [Trans_date], [Trans_id]))
GO
CREATE TABLE [Emp_ACTrans] (
  [Emp_id] money NOT NULL,
  [Trans_date] int NOT NULL,
  [Trans_id] int NOT NULL,
  [TransTime] int NULL DEFAULT 0,
  [Time_in] int NULL DEFAULT 0,
  [Time_out] int NULL DEFAULT 0,
  [Check_in] bit NULL DEFAULT 0,
  [Check_out] bit NULL DEFAULT 0,
  [Posted] bit NULL DEFAULT 0,
  [deviceId] int NULL DEFAULT 0,
  [Dur_id] smallint NULL DEFAULT 0,
  [Remarks] nvarchar(255) NULL,
  [ManualEdit] bit NULL DEFAULT 0,
  [Photo_] nvarchar(max) NULL,
  PRIMARY KEY ([Emp_id], [Trans_date], [Trans_id]))
GO
CREATE TABLE Emp_days (  Emp_id	  	Money, nDate		Integer Default 0, Total_duty	Integer Default 0, Total_Late	Integer Default 0, Total_Over	Integer Default 0, Posted		Bit Default 0, Remarks		Text, Left_early	Integer,	Dur_id		Smallint Default 0,     primary key (Emp_id, nDate))
GO
CREATE TABLE [Emp_Vac] (
  [Vac_ID] int NOT NULL PRIMARY KEY,
  [Emp_ID] money NULL,
  [Vac_Desc] nvarchar(255) NULL,
  [nDate] int NULL,
  [EDate] int NULL,
  [Days] int NULL,
  [V_Days] nvarchar(20) NULL,
  [Vac_Type] int NULL,
  [Trans_Type] int NULL DEFAULT 0)
GO
CREATE TABLE [Times_a] (
  [Dur_id] smallint NOT NULL PRIMARY KEY,
  [Name_a] nvarchar(100) NULL,
  [Name_e] nvarchar(100) NULL,
  [Total_duty] int NULL DEFAULT 0,
  [Shift_Type] int NULL DEFAULT 1,
  [Start_Date] int NULL DEFAULT 0,
  [End_Date] int NULL DEFAULT 0)
GO
CREATE TABLE [Times_b] (
  [Dur_id] smallint NOT NULL,
  [Day_id] int NOT NULL,
  [Is_Vac] bit NULL DEFAULT 0,
  [Is_OverLap] bit NULL DEFAULT 0,
  [Next_Day_nEnd] bit NULL DEFAULT 0,
  [Total_duty] int NULL DEFAULT 0,
  [BeginIn_1] int NULL DEFAULT 0, [nStart_1] int NULL DEFAULT 0, [EndIn_1] int NULL DEFAULT 0,
  [BeginOut_1] int NULL DEFAULT 0, [nEnd_1] int NULL DEFAULT 0, [EndOut_1] int NULL DEFAULT 0,
  [Late_1] int NULL DEFAULT 0, [Early_1] int NULL DEFAULT 0,
  [BeginIn_2] int NULL DEFAULT 0, [nStart_2] int NULL DEFAULT 0, [EndIn_2] int NULL DEFAULT 0,
  [BeginOut_2] int NULL DEFAULT 0, [nEnd_2] int NULL DEFAULT 0, [EndOut_2] int NULL DEFAULT 0,
  [Late_2] int NULL DEFAULT 0, [Early_2] int NULL DEFAULT 0,
  [BeginIn_3] int NULL DEFAULT 0, [nStart_3] int NULL DEFAULT 0, [EndIn_3] int NULL DEFAULT 0,
  [BeginOut_3] int NULL DEFAULT 0, [nEnd_3] int NULL DEFAULT 0, [EndOut_3] int NULL DEFAULT 0,
  [Late_3] int NULL DEFAULT 0, [Early_3] int NULL DEFAULT 0,
  [BeginIn_4] int NULL DEFAULT 0, [nStart_4] int NULL DEFAULT 0, [EndIn_4] int NULL DEFAULT 0,
  [BeginOut_4] int NULL DEFAULT 0, [nEnd_4] int NULL DEFAULT 0, [EndOut_4] int NULL DEFAULT 0,
  [Late_4] int NULL DEFAULT 0, [Early_4] int NULL DEFAULT 0,
  PRIMARY KEY ([Dur_id], [Day_id]))
GO
CREATE TABLE [Times_C] (
  [Dur_id] smallint NOT NULL,
  [Emp_id] money NOT NULL,
  [Start_Date] int NOT NULL,
  [End_Date] int NULL,
  PRIMARY KEY ([Dur_id], [Emp_id], [Start_Date]))
GO
CREATE TABLE [Table_01] (
  [Vac_id] int NOT NULL PRIMARY KEY,
  [Month_id] int NULL,
  [Day_id] int NULL,
  [Description] nvarchar(100) NULL)
GO
CREATE TABLE [Table_02] (
  [Group_id] int NOT NULL PRIMARY KEY,
  [Name_a] nvarchar(100) NULL,
  [Name_e] nvarchar(100) NULL)
GO
CREATE TABLE [Table_03] (
  [Trans_id] int NOT NULL PRIMARY KEY,
  [Emp_id] money NULL,
  [Trans_date] int NULL,
  [Time_in] int NULL DEFAULT 0,
  [Time_out] int NULL DEFAULT 0,
  [Whole_Day] bit NULL DEFAULT 0,
  [Posted] bit NULL DEFAULT 0,
  [Remarks] nvarchar(255) NULL,
  [User_id] int NULL,
  [Is_Accepted] bit NULL DEFAULT 0,
  [Added_Emp_ID] money NULL,
  [Managed_Emp_ID] money NULL)
GO
CREATE TABLE [List_Names] (
  [List_id] int NOT NULL PRIMARY KEY,
  [Name_a] nvarchar(100) NULL,
  [Name_e] nvarchar(100) NULL,
  [Is_System] bit NULL DEFAULT 0)
GO
CREATE TABLE [Lists] (
  [List_id] int NOT NULL,
  [Item_id] int NOT NULL,
  [Name_a] nvarchar(100) NULL,
  [Name_e] nvarchar(100) NULL,
  PRIMARY KEY ([List_id], [Item_id]))
GO
CREATE TABLE [LNational] (
  [National_id] int NOT NULL PRIMARY KEY,
  [Name_a] nvarchar(100) NULL,
  [Name_e] nvarchar(100) NULL)
GO
CREATE TABLE [Clock_Types] (
  [Type_ID] smallint NOT NULL PRIMARY KEY,
  [Type_Name] varchar(50) NULL)
GO
CREATE TABLE [Clock_Config] (
  [Config_ID] smallint NOT NULL PRIMARY KEY,
  [Config_Name] varchar(50) NULL,
  [Settings] text NULL)
GO
CREATE TABLE [Clocks] (
  [Clock_ID] smallint NOT NULL PRIMARY KEY,
  [Terminal_ID] varchar(10) NULL,
  [Clock_Name] varchar(50) NULL,
  [Clock_Type] smallint NULL,
  [Connection_Type] smallint NULL,
  [Config_ID] smallint NULL,
  [Settings] text NULL,
  [Autopoll] bit NOT NULL DEFAULT 0,
  [Terminal_Type] smallint NULL,
  [Parent_ID] smallint NULL,
  [parent_device_id] smallint NULL,
  [Clock_Serial] varchar(200) NULL)
GO
CREATE TABLE [secUsers] (
  [User_id] int NOT NULL PRIMARY KEY,
  [Parent_id] int NULL DEFAULT 0,
  [User_name] nvarchar(100) NULL,
  [User_pass] nvarchar(255) NULL,
  [WFeatures] nvarchar(255) NULL,
  [Features] int NULL DEFAULT 0,
  [Expires] bit NULL DEFAULT 0,
  [Expire_date] int NULL DEFAULT 0,
  [Expired] bit NULL DEFAULT 0,
  [Phone] nvarchar(50) NULL,
  [Email] nvarchar(100) NULL)
GO
CREATE TABLE [secUsersList] (
  [User_id] int NOT NULL,
  [Sec_ID] int NOT NULL,
  [Sec_name] nvarchar(50) NULL,
  [wFeatures] nvarchar(255) NULL,
  PRIMARY KEY ([User_id], [Sec_ID]))
GO
CREATE TABLE [Settings] (
  [Setting_id] int NOT NULL PRIMARY KEY,
  [Setting_name] nvarchar(50) NULL,
  [Setting_value] nvarchar(255) NULL,
  [Dept_ID] int NULL DEFAULT 0,
  [User_ID] int NULL DEFAULT 0)
GO
CREATE TABLE [EmpUsers] (
  [Emp_id] money NOT NULL PRIMARY KEY,
  [Emp_Name] nvarchar(100) NULL)
GO
CREATE TABLE [trans_10] (
  [Trans_id] int NOT NULL PRIMARY KEY,
  [Emp_id] money NULL,
  [Trans_Date] int NULL,
  [Amount] money NULL DEFAULT 0,
  [Method_id] int NULL,
  [Item_id] int NULL,
  [Run_Month] int NULL,
  [Run_Year] int NULL,
  [Run_Count] int NULL,
  [Use_Basic] bit NULL DEFAULT 0,
  [Posted] bit NULL DEFAULT 0)
GO
CREATE TABLE [trans_11] (
  [Trans_id] int NOT NULL PRIMARY KEY,
  [Emp_id] money NULL,
  [Trans_Date] int NULL,
  [Amount] money NULL DEFAULT 0,
  [Method_id] int NULL,
  [Item_id] int NULL,
  [Run_Month] int NULL,
  [Run_Year] int NULL,
  [Run_Count] int NULL,
  [Use_Basic] bit NULL DEFAULT 0,
  [Posted] bit NULL DEFAULT 0)
GO

-- Lookup lists: 1 jobs, 2 tasks, 7 shift types (2 = open shift), 8 religions, 10 vacation types.
INSERT INTO [List_Names] ([List_id], [Name_a], [Name_e], [Is_System]) VALUES (1, N'الوظائف', N'Jobs', 0)
INSERT INTO [List_Names] ([List_id], [Name_a], [Name_e], [Is_System]) VALUES (2, N'المهام', N'Tasks', 0)
INSERT INTO [List_Names] ([List_id], [Name_a], [Name_e], [Is_System]) VALUES (7, N'أنواع الدوام', N'Shift types', 1)
INSERT INTO [List_Names] ([List_id], [Name_a], [Name_e], [Is_System]) VALUES (8, N'الديانات', N'Religions', 0)
INSERT INTO [List_Names] ([List_id], [Name_a], [Name_e], [Is_System]) VALUES (10, N'أنواع الإجازات', N'Vacation types', 0)
GO
INSERT INTO [Lists] ([List_id], [Item_id], [Name_a], [Name_e]) VALUES (1, 1, N'موظف', N'Employee')
INSERT INTO [Lists] ([List_id], [Item_id], [Name_a], [Name_e]) VALUES (2, 1, N'عام', N'General')
INSERT INTO [Lists] ([List_id], [Item_id], [Name_a], [Name_e]) VALUES (7, 1, N'دوام ثابت', N'Fixed shift')
INSERT INTO [Lists] ([List_id], [Item_id], [Name_a], [Name_e]) VALUES (7, 2, N'دوام مفتوح', N'Open shift')
INSERT INTO [Lists] ([List_id], [Item_id], [Name_a], [Name_e]) VALUES (8, 1, N'مسلم', N'Muslim')
INSERT INTO [Lists] ([List_id], [Item_id], [Name_a], [Name_e]) VALUES (8, 2, N'مسيحي', N'Christian')
INSERT INTO [Lists] ([List_id], [Item_id], [Name_a], [Name_e]) VALUES (10, 1, N'إجازة سنوية', N'Annual vacation')
INSERT INTO [Lists] ([List_id], [Item_id], [Name_a], [Name_e]) VALUES (10, 2, N'إجازة مرضية', N'Sick leave')
GO
-- Clock models, numbered as GenTransRead maps them to machine types.
INSERT INTO [Clock_Types] ([Type_ID], [Type_Name]) VALUES (1, 'Acroprint')
INSERT INTO [Clock_Types] ([Type_ID], [Type_Name]) VALUES (2, 'HandPunch')
INSERT INTO [Clock_Types] ([Type_ID], [Type_Name]) VALUES (3, 'I-Guard')
INSERT INTO [Clock_Types] ([Type_ID], [Type_Name]) VALUES (4, 'IDTI')
INSERT INTO [Clock_Types] ([Type_ID], [Type_Name]) VALUES (5, 'VP II S')
INSERT INTO [Clock_Types] ([Type_ID], [Type_Name]) VALUES (6, 'ZKTeco')
INSERT INTO [Clock_Types] ([Type_ID], [Type_Name]) VALUES (7, 'Amano')
INSERT INTO [Clock_Types] ([Type_ID], [Type_Name]) VALUES (8, 'BioStar')
INSERT INTO [Clock_Types] ([Type_ID], [Type_Name]) VALUES (9, 'DuoPass')
GO
