-- ZenroTor base schema: the tables the program uses that UpgradeDatabase does not create, and the
-- first login (user admin, password admin). App_Info is left out on purpose: UpgradeDatabase creates
-- it, and a version stored there would make it skip its CREATE blocks. Apply it to a new database,
-- then start ZenroTor, which upgrades the schema at login:
--   mono bin/sqlcmd.exe -S localhost -d ZenroTor -i bin/Database.sql
-- IDs are unpadded text ('1', '2'); SystemWorkID is '1' throughout. The date columns are text
-- (yyyy-MM-dd HH:mm:ss), so writing them does not depend on the login's date format. Columns the
-- upgrade adds (for example System_Device.FirmwareVersion) are not here.

CREATE TABLE Security_User_Master (
    UserID nvarchar(20) NOT NULL,
    UserPassword nvarchar(50) NOT NULL,
    UserName nvarchar(50) NULL,
    UserAdmin bit NULL,
    CONSTRAINT PK_Security_User_Master PRIMARY KEY (UserID)
)
GO

CREATE TABLE Security_User_Detail (
    UserID nvarchar(20) NOT NULL,
    UserApplication nvarchar(2) NOT NULL,
    UserApplicationName nvarchar(50) NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL,
    CONSTRAINT PK_Security_User_Detail PRIMARY KEY (UserID, UserApplication)
)
GO

CREATE TABLE System_Device (
    SystemWorkID nvarchar(3) NOT NULL,
    DeviceID nvarchar(3) NOT NULL,
    DeviceName nvarchar(50) NULL,
    DeviceIP nvarchar(15) NULL,
    DevicePort nvarchar(5) NULL,
    DeviceType nvarchar(4) NULL,
    DevicePassword nvarchar(8) NULL,
    DeviceEnable nvarchar(1) NULL,
    CONSTRAINT PK_System_Device PRIMARY KEY (SystemWorkID, DeviceID)
)
GO

CREATE TABLE System_Device_Door (
    SystemWorkID nvarchar(3) NOT NULL,
    DeviceID nvarchar(3) NOT NULL,
    DoorID nvarchar(3) NOT NULL,
    DoorName nvarchar(50) NULL,
    DoorLocationArea nvarchar(50) NULL,
    DoorLocationFloor nvarchar(10) NULL,
    DoorEntryReader nvarchar(2) NULL,
    DoorExitReader nvarchar(2) NULL,
    DoorExit nvarchar(3) NULL,
    DoorContact nvarchar(3) NULL,
    DoorRelay nvarchar(3) NULL,
    DoorMemo ntext NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL,
    CONSTRAINT PK_System_Device_Door PRIMARY KEY (SystemWorkID, DeviceID, DoorID)
)
GO

CREATE TABLE System_Device_Reader (
    SystemWorkID nvarchar(3) NOT NULL,
    DeviceID nvarchar(3) NOT NULL,
    ReaderID nvarchar(2) NOT NULL,
    ReaderName nvarchar(50) NULL,
    ReaderInOut nvarchar(1) NULL,
    ReaderGlobalControllerID nvarchar(3) NULL,
    ReaderGlobalReaderID nvarchar(2) NULL,
    ReaderMemo ntext NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL,
    CONSTRAINT PK_System_Device_Reader PRIMARY KEY (SystemWorkID, DeviceID, ReaderID)
)
GO

CREATE TABLE System_Device_Reader_Function (
    SystemWorkID nvarchar(3) NOT NULL,
    DeviceID nvarchar(3) NOT NULL,
    ReaderID nvarchar(2) NOT NULL,
    ReaderAccessEnable nvarchar(10) NULL,
    ReaderAccessLevel nvarchar(10) NULL,
    ReaderModeLevel nvarchar(10) NULL,
    ReaderAntipassbackLevel nvarchar(10) NULL,
    ReaderAntipassbackModeLevel nvarchar(10) NULL,
    ReaderPINLevel nvarchar(10) NULL,
    ReaderVisitorLevel nvarchar(10) NULL,
    ReaderArmDisarmLevel nvarchar(10) NULL,
    ReaderTimeschedule nvarchar(10) NULL,
    ReaderMode nvarchar(10) NULL,
    ReaderModeTimeschedule nvarchar(10) NULL,
    ReaderAntipassbackEnable nvarchar(10) NULL,
    ReaderAntipassbackType nvarchar(10) NULL,
    ReaderAntipassbackTimedDelayEnable nvarchar(10) NULL,
    ReaderAntipassbackTimedDelay nvarchar(10) NULL,
    ReaderArmDisarmDelayTimeEnable nvarchar(10) NULL,
    ReaderArmDisarmDelayTime nvarchar(10) NULL,
    ReaderSupervisedEnable nvarchar(10) NULL,
    ReaderSupervisedData nvarchar(10) NULL,
    ReaderDuressEnable nvarchar(10) NULL,
    ReaderDuressCode nvarchar(10) NULL,
    ReaderCountEnable nvarchar(10) NULL,
    ReaderCountType nvarchar(10) NULL,
    ReaderCount nvarchar(10) NULL,
    ReaderTryOutAlarmEnable nvarchar(10) NULL,
    ReaderTryOutAlarmCount nvarchar(10) NULL,
    ReaderTryOutAlarmResetTime nvarchar(10) NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL,
    CONSTRAINT PK_System_Device_Reader_Function PRIMARY KEY (SystemWorkID, DeviceID, ReaderID)
)
GO

-- InputStatusType '0' is a physical input, '1' a system one; their IDs repeat, so it is in the key.
CREATE TABLE System_Device_Input (
    SystemWorkID nvarchar(3) NOT NULL,
    DeviceID nvarchar(3) NOT NULL,
    InputID nvarchar(3) NOT NULL,
    InputStatusType nvarchar(2) NOT NULL,
    InputOPType nvarchar(1) NULL,
    InputName nvarchar(50) NULL,
    InputLocationArea nvarchar(50) NULL,
    InputLocationFloor nvarchar(10) NULL,
    InputType nvarchar(1) NULL,
    InputNONC nvarchar(1) NULL,
    InputTimeschedule nvarchar(3) NULL,
    InputDoorContactAlarmEnable nvarchar(1) NULL,
    InputDoorContactOutput nvarchar(3) NULL,
    InputDoorOpenAlarmEnable nvarchar(1) NULL,
    InputDoorOpenAlarmDelayTime nvarchar(5) NULL,
    InputDoorForcedOpenAlarmEnable nvarchar(1) NULL,
    InputDoorForcedOpenAlarmDelayTime nvarchar(5) NULL,
    InputMemo ntext NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL,
    CONSTRAINT PK_System_Device_Input PRIMARY KEY (SystemWorkID, DeviceID, InputStatusType, InputID)
)
GO

-- Outputs are also looked up by OutputName alone, so names stay unique across devices.
CREATE TABLE System_Device_Output (
    SystemWorkID nvarchar(3) NOT NULL,
    DeviceID nvarchar(3) NOT NULL,
    OutputID nvarchar(3) NOT NULL,
    OutputName nvarchar(50) NULL,
    OutputLocationArea nvarchar(50) NULL,
    OutputLocationFloor nvarchar(10) NULL,
    OutputType nvarchar(2) NULL,
    OutputTimeschedule nvarchar(3) NULL,
    OutputMemo ntext NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL,
    CONSTRAINT PK_System_Device_Output PRIMARY KEY (SystemWorkID, DeviceID, OutputID)
)
GO

CREATE TABLE System_Device_Event_Local_Output_Time (
    SystemWorkID nvarchar(3) NOT NULL,
    DeviceID nvarchar(3) NOT NULL,
    EventType nvarchar(3) NULL,
    EventID nvarchar(3) NULL,
    EventNo nvarchar(5) NULL,
    LocalOutputID nvarchar(3) NULL,
    LocalOutputMode nvarchar(1) NULL,
    LocalOutputONTime nvarchar(5) NULL,
    LocalOutputOFFTime nvarchar(5) NULL,
    LocalOutputOperationCount nvarchar(5) NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL
)
GO

CREATE TABLE System_Device_Event_Global_Output_Time (
    SystemWorkID nvarchar(3) NOT NULL,
    DeviceID nvarchar(3) NOT NULL,
    EventType nvarchar(3) NULL,
    EventID nvarchar(3) NULL,
    EventNo nvarchar(5) NULL,
    GlobalDeviceID nvarchar(3) NULL,
    GlobalOutputID nvarchar(3) NULL,
    GlobalOutputMode nvarchar(1) NULL,
    GlobalOutputONTime nvarchar(5) NULL,
    GlobalOutputOFFTime nvarchar(5) NULL,
    GlobalOutputOperationCount nvarchar(5) NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL
)
GO

CREATE TABLE System_Device_Event_Input_Local_Link_Output_Time (
    SystemWorkID nvarchar(3) NOT NULL,
    DeviceID nvarchar(3) NOT NULL,
    InputStatusType nvarchar(2) NULL,
    InputID nvarchar(3) NULL,
    LocalOutputID nvarchar(3) NULL,
    LocalOutputMode nvarchar(1) NULL,
    LocalOutputONTime nvarchar(5) NULL,
    LocalOutputOFFTime nvarchar(5) NULL,
    LocalOutputOperationCount nvarchar(5) NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL
)
GO

CREATE TABLE System_Device_Event_Input_Global_Link_Output_Time (
    SystemWorkID nvarchar(3) NOT NULL,
    DeviceID nvarchar(3) NOT NULL,
    InputStatusType nvarchar(2) NULL,
    InputID nvarchar(3) NULL,
    GlobalDeviceID nvarchar(3) NULL,
    GlobalOutputID nvarchar(3) NULL,
    GlobalOutputMode nvarchar(1) NULL,
    GlobalOutputONTime nvarchar(5) NULL,
    GlobalOutputOFFTime nvarchar(5) NULL,
    GlobalOutputOperationCount nvarchar(5) NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL
)
GO

-- TimescheduleID '0' means none.
CREATE TABLE System_Timeschedule_Master (
    TimescheduleID nvarchar(3) NOT NULL,
    TimescheduleName nvarchar(50) NULL,
    CONSTRAINT PK_System_Timeschedule_Master PRIMARY KEY (TimescheduleID)
)
GO

CREATE TABLE System_Holiday_Master (
    HolidayID nvarchar(3) NOT NULL,
    HolidayName nvarchar(50) NULL,
    CONSTRAINT PK_System_Holiday_Master PRIMARY KEY (HolidayID)
)
GO

CREATE TABLE System_Timeschedule_Default (
    TimescheduleTime1S nvarchar(4) NULL, TimescheduleTime1E nvarchar(4) NULL,
    TimescheduleTime2S nvarchar(4) NULL, TimescheduleTime2E nvarchar(4) NULL,
    TimescheduleTime3S nvarchar(4) NULL, TimescheduleTime3E nvarchar(4) NULL,
    TimescheduleTime4S nvarchar(4) NULL, TimescheduleTime4E nvarchar(4) NULL,
    TimescheduleTime5S nvarchar(4) NULL, TimescheduleTime5E nvarchar(4) NULL,
    TimescheduleTime6S nvarchar(4) NULL, TimescheduleTime6E nvarchar(4) NULL,
    TimescheduleTime7S nvarchar(4) NULL, TimescheduleTime7E nvarchar(4) NULL,
    TimescheduleTime8S nvarchar(4) NULL, TimescheduleTime8E nvarchar(4) NULL,
    TimescheduleTime9S nvarchar(4) NULL, TimescheduleTime9E nvarchar(4) NULL,
    TimescheduleTime10S nvarchar(4) NULL, TimescheduleTime10E nvarchar(4) NULL
)
GO

CREATE TABLE Data_Company (
    CompanyID int IDENTITY(1,1) NOT NULL,
    CompanyName nvarchar(50) NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL,
    CONSTRAINT PK_Data_Company PRIMARY KEY (CompanyID)
)
GO

CREATE TABLE Data_Department (
    DepartmentID int IDENTITY(1,1) NOT NULL,
    DepartmentName nvarchar(50) NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL,
    CONSTRAINT PK_Data_Department PRIMARY KEY (DepartmentID)
)
GO

CREATE TABLE Data_Title (
    TitleID int IDENTITY(1,1) NOT NULL,
    TitleName nvarchar(50) NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL,
    CONSTRAINT PK_Data_Title PRIMARY KEY (TitleID)
)
GO

CREATE TABLE Data_Area (
    AreaID int IDENTITY(1,1) NOT NULL,
    AreaName nvarchar(50) NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL,
    CONSTRAINT PK_Data_Area PRIMARY KEY (AreaID)
)
GO

CREATE TABLE Data_AreaFloor (
    FloorID int IDENTITY(1,1) NOT NULL,
    Floor nvarchar(50) NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL,
    CONSTRAINT PK_Data_AreaFloor PRIMARY KEY (FloorID)
)
GO

-- Company, department and title are stored by name.
CREATE TABLE Data_Person (
    PersonID nvarchar(30) NOT NULL,
    CompanyName nvarchar(50) NULL,
    DepartmentName nvarchar(50) NULL,
    TitleName nvarchar(50) NULL,
    PersonETC ntext NULL,
    CONSTRAINT PK_Data_Person PRIMARY KEY (PersonID)
)
GO

-- PersonID is copied into 20-character packet fields, so keep it to 20 characters.
CREATE TABLE Data_Person_Cardholder (
    PersonID nvarchar(30) NOT NULL,
    IDIndex nvarchar(1) NOT NULL,
    IDRF nvarchar(20) NULL,
    IDRFUSE nvarchar(1) NULL,
    IDAccessRightID1 nvarchar(3) NULL,
    IDAccessRightID2 nvarchar(3) NULL,
    IDAccessRightID3 nvarchar(3) NULL,
    CONSTRAINT PK_Data_Person_Cardholder PRIMARY KEY (PersonID, IDIndex)
)
GO

-- AccessRightID '000' is the right to all doors.
CREATE TABLE Data_AccessRight_Master (
    AccessRightID nvarchar(3) NOT NULL,
    AccessRightName nvarchar(50) NULL,
    AccessRightMemo ntext NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL,
    CONSTRAINT PK_Data_AccessRight_Master PRIMARY KEY (AccessRightID)
)
GO

-- ReaderID is '1' to '4'.
CREATE TABLE Data_AccessRight_Detail (
    AccessRightID nvarchar(3) NOT NULL,
    SystemWorkID nvarchar(3) NOT NULL,
    DeviceID nvarchar(3) NOT NULL,
    DoorID nvarchar(3) NOT NULL,
    ReaderID nvarchar(2) NOT NULL,
    TimescheduleID nvarchar(3) NULL,
    LastUpdateDateTime nvarchar(20) NULL,
    LastUpdateLoginID nvarchar(20) NULL,
    LastUpdateIP nvarchar(20) NULL,
    CONSTRAINT PK_Data_AccessRight_Detail PRIMARY KEY (AccessRightID, SystemWorkID, DeviceID, DoorID, ReaderID)
)
GO

CREATE TABLE Comm_Control (
    SenderIPAddress nvarchar(15) NULL,
    DestIPAddress nvarchar(15) NULL,
    CommCommand nvarchar(6) NULL
)
GO

CREATE TABLE Comm_Send_Packet (
    SenderIPAddress nvarchar(15) NULL,
    DestIPAddress nvarchar(15) NULL,
    SystemWorkID nvarchar(3) NULL,
    DeviceID nvarchar(3) NULL,
    PacketCommand nvarchar(4) NULL,
    PacketData1 nvarchar(20) NULL,
    PacketData2 nvarchar(20) NULL,
    PacketData3 nvarchar(20) NULL,
    PacketData4 nvarchar(20) NULL,
    PacketData5 nvarchar(20) NULL,
    PacketStatus nvarchar(2) NULL,
    PacketResult nvarchar(20) NULL
)
GO

CREATE TABLE Comm_Device_Status (
    SystemWorkID nvarchar(3) NULL,
    DeviceID nvarchar(3) NULL,
    DeviceName nvarchar(50) NULL,
    DeviceIP nvarchar(15) NULL,
    DevicePort nvarchar(5) NULL,
    DeviceType nvarchar(4) NULL,
    DevicePassword nvarchar(8) NULL,
    ConnectionStatus nvarchar(1) NULL,
    CommunicationStatus nvarchar(1) NULL,
    CommActivated nvarchar(1) NULL,
    CommActivatedTime nvarchar(20) NULL,
    CommAliveTime nvarchar(20) NULL,
    Log4Status nvarchar(50) NULL,
    Log2Status nvarchar(50) NULL,
    LogOutputStatus nvarchar(50) NULL,
    LogArmStatus nvarchar(50) NULL
)
GO

-- As Log_Device_Normal_View, which the upgrade creates. LastUpdateDateTime is yyyyMMddHHmmss.
CREATE TABLE Log_Device_Normal (
    LogIDX bigint IDENTITY(1,1) NOT NULL,
    LogDate nvarchar(8) NULL,
    LogTime nvarchar(6) NULL,
    LogType nvarchar(2) NULL,
    LogStatus nvarchar(2) NULL,
    LogStatusName nvarchar(50) NULL,
    LogRFID nvarchar(20) NULL,
    LogPIN nvarchar(20) NULL,
    LogIDType nvarchar(2) NULL,
    LogIDCredit nvarchar(8) NULL,
    LogAuthType nvarchar(2) NULL,
    LogDeviceID nvarchar(3) NULL,
    LogDeviceName nvarchar(50) NULL,
    LogReaderID nvarchar(2) NULL,
    LogReaderName nvarchar(50) NULL,
    LogDoorID nvarchar(2) NULL,
    LogDoorName nvarchar(50) NULL,
    LogInputMode nvarchar(3) NULL,
    LogInputID nvarchar(3) NULL,
    LogInputType nvarchar(3) NULL,
    LogInputName nvarchar(50) NULL,
    LogLocationArea nvarchar(50) NULL,
    LogLocationFloor nvarchar(10) NULL,
    LogPersonID nvarchar(30) NULL,
    LogPersonLastName nvarchar(50) NULL,
    LogPersonFirstName nvarchar(50) NULL,
    LogCompanyID bigint NULL,
    LogCompanyName nvarchar(50) NULL,
    LogDepartmentID bigint NULL,
    LogDepartmentName nvarchar(50) NULL,
    LogTitleID bigint NULL,
    LogTitleName nvarchar(50) NULL,
    LastUpdateDateTime char(14) NULL,
    CONSTRAINT PK_Log_Device_Normal PRIMARY KEY (LogIDX)
)
GO

INSERT INTO Security_User_Master (UserID, UserPassword, UserName, UserAdmin)
VALUES (N'admin', N'admin', N'Administrator', 1)
GO
