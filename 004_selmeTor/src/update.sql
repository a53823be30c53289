-- viewMAX database schema, read and run by selmeTor's frmStart batch by batch (a lowercase
-- "go" on its own line ends a batch). Every part runs again on a database that already has it.
-- The last statement sets NVConfig.Version to the version of this script.

IF OBJECT_ID('NVConfig') IS NULL
CREATE TABLE NVConfig (
	[Version] varchar(10) NULL,
	HotelName nvarchar(100) NULL,
	LicenseKey nvarchar(100) NULL,
	PIN nvarchar(4) NULL,
	SecurityEnabled int NULL,
	ShowNextEvent int NULL,
	DefaultQRCodeBookingURL nvarchar(255) NULL,
	DefaultText1 nvarchar(255) NULL,
	DefaultText2 nvarchar(255) NULL,
	DefaultText3 nvarchar(255) NULL,
	DefaultPrivateMessage nvarchar(255) NULL,
	PreStartTime int NULL,
	PostEndTime int NULL,
	PublicPreStartTime int NULL,
	PublicPostEndTime int NULL,
	AutoUpdateBigDisp int NULL,
	BigDispAllRoom int NULL,
	BigDisplayUpdated int NULL,
	InfoTextUpdated int NULL,
	IFCType int NULL,
	IFCAddress nvarchar(255) NULL,
	IFCPollingInterval int NULL,
	IFCDoNotShow nvarchar(5) NULL,
	IFCDataSchema nvarchar(255) NULL,
	IFCSeparationChar int NULL,
	IFCEncoding int NULL,
	IFCImportTable nvarchar(255) NULL,
	IFCLogging int NULL,
	IFCField_1 int NULL,
	IFCField_2 int NULL,
	IFCField_3 int NULL,
	IFCUser nvarchar(100) NULL,
	IFCPassword nvarchar(100) NULL,
	IFCExchangeAccount nvarchar(100) NULL,
	IFCExchangeDomain nvarchar(100) NULL,
	IFCExchangePassword nvarchar(100) NULL,
	IFCExchangeVersion int NULL,
	IFCExchangeAutodiscover int NULL,
	EventNextDayPublishEnabled int NULL,
	EventNextDayPublishTime varchar(8) NULL,
	EventDefaultStartTime varchar(8) NULL,
	EventDefaultEndTime varchar(8) NULL,
	DaysInAdvance int NULL,
	DBReorgHistory int NULL,
	FTPTimeOut int NULL,
	FTPCheckStatus int NULL,
	FTPCheckInterval int NULL,
	DefaultExportPath nvarchar(255) NULL,
	HTTPPhysicalPath nvarchar(255) NULL,
	HTTPDefaultURL nvarchar(255) NULL,
	GitNETDefaultURL nvarchar(255) NULL,
	GitNETAuthRequired int NULL,
	GitNETDefaultUser nvarchar(50) NULL,
	GitNETDefaultPassword nvarchar(50) NULL,
	CurrentDate datetime NULL,
	CustomColors image NULL,
	Comment int NULL
)
go

IF OBJECT_ID('NVConnectors') IS NULL
CREATE TABLE NVConnectors (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(20) NULL,
	Description nvarchar(200) NULL,
	IsDefault bit NULL,
	TimeOut int NULL,
	Interval int NULL,
	Retries int NULL,
	IgnoreStatus bit NULL,
	CheckInterval int NULL,
	MonitorPort bit NULL,
	MaxThreads int NULL,
	NotUseProxy bit NULL,
	NoFTPJobs bit NULL,
	NoFTPPassiveMode bit NULL,
	MonitorConnector bit NULL,
	WebServerEnabled bit NULL,
	WebServerPort int NULL,
	WebServerBasePath nvarchar(100) NULL,
	WebServerBaseDirectory nvarchar(200) NULL,
	LastHeartBeat datetime NULL
)
go

IF OBJECT_ID('NVTerminal') IS NULL
CREATE TABLE NVTerminal (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(255) NULL,
	Description nvarchar(255) NULL,
	IP_Add varchar(255) NULL,
	VirtualID varchar(20) NULL,
	Login varchar(30) NULL,
	Password varchar(30) NULL,
	OldAddress varchar(255) NULL,
	Protocol int NULL,
	TerminalType int NULL,
	Status int NULL,
	StatusTime datetime NULL,
	LastConnected datetime NULL,
	Rotate int NULL,
	Res_Horizontal int NULL,
	Res_Vertical int NULL,
	HTMLReload int NULL,
	SendDef int NULL,
	SubDisplay bit NULL,
	NVParentTerminalID int NULL,
	NVConnectorID int NULL,
	NVRoomID int NULL,
	NVTemplateID int NULL,
	NVDefaultScreenID int NULL,
	AllowInfoText bit NULL,
	EnableStatusLED bit NULL,
	UseDefaultExportPath bit NULL,
	ExportPath nvarchar(255) NULL,
	ShowAllRooms bit NULL,
	MoDiConfiguration int NULL,
	MoDiBatteryLow int NULL,
	PlayerType int NULL
)
go

IF OBJECT_ID('NVRoom') IS NULL
CREATE TABLE NVRoom (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(60) NULL,
	Description nvarchar(100) NULL,
	DispOrder int NULL,
	Symbol varchar(3) NULL,
	Hide int NULL,
	MultiOccupancy bit NULL,
	NVTemplateID int NULL,
	InterfaceID nvarchar(300) NULL,
	StaticField1 nvarchar(200) NULL,
	StaticField2 nvarchar(200) NULL,
	StaticField3 nvarchar(200) NULL,
	StaticField4 nvarchar(200) NULL,
	StaticField5 nvarchar(200) NULL,
	StaticImage image NULL,
	Size int NULL,
	Changed int NULL DEFAULT 0
)
go

IF OBJECT_ID('NVInfoBoard') IS NULL
CREATE TABLE NVInfoBoard (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	NVRoomID int NULL,
	NVTemplateID int NULL,
	CCMID int NULL,
	InterfaceID varchar(300) NULL,
	Status char(1) NULL,
	Description ntext NULL,
	Notes ntext NULL,
	Datetime_From datetime NULL,
	Datetime_To datetime NULL,
	PublicDatetime_From datetime NULL,
	PublicDatetime_To datetime NULL,
	EventDtTime_From datetime NULL,
	EventDtTime_To datetime NULL,
	FTPDateTime datetime NULL,
	BigDisplayText nvarchar(255) NULL,
	BigDisplayText2 nvarchar(255) NULL,
	BigDisplayText3 nvarchar(255) NULL,
	RoomDisplayText nvarchar(255) NULL,
	RoomDisplayText2 nvarchar(255) NULL,
	RoomDisplayText3 nvarchar(255) NULL,
	Icon image NULL,
	PDIcon image NULL
)
go

IF OBJECT_ID('NVInterface') IS NULL
CREATE TABLE NVInterface (
	InterfaceID varchar(300) NULL,
	CCMID int NULL,
	RoomID int NULL,
	DateCreated datetime NULL,
	DateTimeFrom datetime NULL,
	DateTimeTo datetime NULL,
	RoomName nvarchar(120) NULL,
	CustomerName nvarchar(120) NULL,
	DisplayText varchar(200) NULL,
	Notes1 nvarchar(200) NULL,
	Notes2 nvarchar(200) NULL,
	Notes3 nvarchar(200) NULL,
	PublishingType int NULL,
	Status char(1) NULL,
	MD5Hash varchar(32) NULL,
	TimeStamp bigint NULL,
	CheckSum int NULL
)
go

IF OBJECT_ID('NVFTPUpload') IS NULL
CREATE TABLE NVFTPUpload (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	DateTime_From datetime NULL,
	DateTime_To datetime NULL,
	NVTerminalID int NULL,
	TerminalType int NULL,
	NVRoomID int NULL,
	NVInfoBoardID int NULL,
	NVImageID int NULL,
	NVSequenceID int NULL,
	NVMovieID int NULL,
	NVTerminalScheduleID int NULL,
	NVPhotoID int NULL,
	NVBigDPhotoID int NULL,
	NVRemoteControlID int NULL,
	ParentID int NULL,
	Type int NULL,
	Status char(2) NULL,
	Counter int NULL,
	StatusLEDColor int NULL DEFAULT 0,
	StatusLEDLevel int NULL,
	Note nvarchar(255) NULL,
	ParameterXML varchar(max) NULL,
	RecurrentDay varchar(20) NULL,
	Exported bit NULL,
	LastExecuted datetime NULL,
	URLs nvarchar(max) NULL
)
go

IF OBJECT_ID('NVImages') IS NULL
CREATE TABLE NVImages (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	NVTerminalID int NULL,
	NVInfoBoardID int NULL,
	NVSequenceID int NULL,
	SequenceOrder int NULL,
	Type int NULL,
	Name nvarchar(255) NULL,
	Image image NULL
)
go

IF OBJECT_ID('NVSequences') IS NULL
CREATE TABLE NVSequences (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	NVTerminalID int NULL,
	Type int NULL,
	Name nvarchar(255) NULL,
	ImageCount int NULL,
	BlendingType int NULL,
	Interval int NULL
)
go

IF OBJECT_ID('NVMovies') IS NULL
CREATE TABLE NVMovies (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name varchar(255) NULL,
	PhysicalPath varchar(255) NULL,
	URL varchar(255) NULL,
	FileHash varchar(100) NULL,
	Local bit NULL,
	Loop bit NULL,
	Sound bit NULL,
	FullScreen bit NULL,
	Rotate int NULL,
	X int NULL,
	Y int NULL,
	Width int NULL,
	Height int NULL,
	Buffer int NULL,
	PlayerType int NULL
)
go

IF OBJECT_ID('NVTerminalSchedule') IS NULL
CREATE TABLE NVTerminalSchedule (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	NVTerminalID int NULL,
	DateTime_From datetime NULL,
	DateTime_To datetime NULL,
	Status char(1) NULL
)
go

IF OBJECT_ID('NVTemplate') IS NULL
CREATE TABLE NVTemplate (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(255) NULL,
	Version int NULL,
	PicSize int NULL,
	NVRoomID int NULL,
	BackGroundType int NULL,
	GradientType int NULL,
	color1 int NULL,
	color2 int NULL,
	HideText_1 bit NULL,
	RowsHeight int NULL,
	MaxRowsPerScreen int NULL,
	SortOrder int NULL,
	ColumnsPerRow int NULL,
	ColumnsWidth int NULL,
	BlendingType int NULL,
	BlendingTime int NULL,
	NVStartTemplateID int NULL,
	NVLowOccupancyTemplateID int NULL,
	LowOccupancyRowsThreshold int NULL,
	NVNextEventTemplateID int NULL,
	GroupAllowSplit bit NULL,
	GroupShowAll bit NULL,
	GroupSectionHeight int NULL,
	GroupMaxRows int NULL,
	GroupSpacing int NULL,
	SortAlphabetical bit NULL,
	StatusLEDColor int NULL,
	StatusLEDLevel int NULL,
	smallimage image NULL,
	fullimage image NULL,
	TextDetails image NULL,
	XMLCode image NULL
)
go

IF OBJECT_ID('NVTempText') IS NULL
CREATE TABLE NVTempText (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	NVTemplateID int NULL,
	Name nvarchar(255) NULL,
	DefValue nvarchar(255) NULL,
	XVal int NULL,
	YVal int NULL,
	Width int NULL,
	Height int NULL,
	bcolor int NULL,
	fcolor int NULL,
	fontsize int NULL,
	fontname nvarchar(100) NULL,
	fontstyle int NULL,
	TextAlign int NULL
)
go

IF OBJECT_ID('NVTempPic') IS NULL
CREATE TABLE NVTempPic (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	NVTemplateID int NULL,
	Name nvarchar(255) NULL,
	XVal int NULL,
	YVal int NULL,
	Height int NULL,
	Width int NULL,
	AutoSize int NULL,
	Image image NULL
)
go

IF OBJECT_ID('NVTempIcon') IS NULL
CREATE TABLE NVTempIcon (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	NVTemplateID int NULL
)
go

IF OBJECT_ID('NVCustomers') IS NULL
CREATE TABLE NVCustomers (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(50) NULL,
	PublicDisplay nvarchar(50) NULL,
	Address nvarchar(50) NULL,
	City nvarchar(50) NULL,
	ZIP nvarchar(50) NULL,
	State nvarchar(50) NULL,
	Country nvarchar(50) NULL,
	URL nvarchar(50) NULL,
	Contact nvarchar(50) NULL,
	Department nvarchar(50) NULL,
	Phone nvarchar(50) NULL,
	Fax nvarchar(50) NULL,
	Email nvarchar(50) NULL,
	Image_large image NULL,
	Image_small image NULL
)
go

IF OBJECT_ID('NVEmployees') IS NULL
CREATE TABLE NVEmployees (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	First nvarchar(50) NULL,
	Last nvarchar(50) NULL,
	Address nvarchar(50) NULL,
	Image image NULL
)
go

IF OBJECT_ID('NVUsers') IS NULL
CREATE TABLE NVUsers (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(100) NULL,
	Rights int NULL,
	Locked bit NULL
)
go

IF OBJECT_ID('NVGroups') IS NULL
CREATE TABLE NVGroups (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(100) NULL,
	DisplayName nvarchar(100) NULL,
	DefaultText nvarchar(100) NULL,
	Description nvarchar(200) NULL,
	Hide bit NULL,
	SortAlphabetical bit NULL,
	GroupOrder int NULL
)
go

IF OBJECT_ID('NVGroupsRooms') IS NULL
CREATE TABLE NVGroupsRooms (
	NVGroupID int NULL,
	NVRoomID int NULL,
	RoomOrder int NULL
)
go

IF OBJECT_ID('NVTerminalGroups') IS NULL
CREATE TABLE NVTerminalGroups (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	NVTerminalID int NULL,
	NVGroupID int NULL,
	MarkerCode int NULL,
	Direction nvarchar(100) NULL,
	Direction_2 nvarchar(100) NULL,
	Direction_3 nvarchar(100) NULL
)
go

IF OBJECT_ID('NVTermiRoom') IS NULL
CREATE TABLE NVTermiRoom (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	NVTerminalID int NULL,
	NVRoomID int NULL,
	MarkerCode int NULL,
	Direction nvarchar(100) NULL,
	Direction_2 nvarchar(100) NULL,
	Direction_3 nvarchar(100) NULL
)
go

IF OBJECT_ID('NVClusters') IS NULL
CREATE TABLE NVClusters (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(255) NULL,
	Remark nvarchar(255) NULL,
	Allocation nvarchar(255) NULL,
	NVTemplateID int NULL
)
go

IF OBJECT_ID('NVClusterTerminals') IS NULL
CREATE TABLE NVClusterTerminals (
	NVClusterID int NULL,
	NVTerminalID int NULL,
	Position int NULL
)
go

IF OBJECT_ID('NVClusterRooms') IS NULL
CREATE TABLE NVClusterRooms (
	NVClusterID int NULL,
	NVRoomID int NULL,
	MarkerCode int NULL,
	Direction nvarchar(100) NULL,
	Direction_2 nvarchar(100) NULL,
	Direction_3 nvarchar(100) NULL
)
go

IF OBJECT_ID('NVCombis') IS NULL
CREATE TABLE NVCombis (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	Name nvarchar(100) NULL,
	Remark nvarchar(200) NULL,
	cOrder int NULL
)
go

IF OBJECT_ID('NVCombiRooms') IS NULL
CREATE TABLE NVCombiRooms (
	NVCombiID int NULL,
	NVRoomID int NULL
)
go

IF OBJECT_ID('NVInfoText') IS NULL
CREATE TABLE NVInfoText (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	InfoText1 nvarchar(50) NULL,
	InfoText2 nvarchar(50) NULL,
	InfoText3 nvarchar(50) NULL,
	InfoText4 nvarchar(50) NULL,
	InfoText5 nvarchar(50) NULL,
	Remark nvarchar(200) NULL
)
go

IF OBJECT_ID('NVInfoTextSchedule') IS NULL
CREATE TABLE NVInfoTextSchedule (
	NVTerminalID int NULL,
	NVInfoTextID int NULL,
	DateTime_From datetime NULL,
	DateTime_To datetime NULL,
	Published bit NULL
)
go

IF OBJECT_ID('NVLog') IS NULL
CREATE TABLE NVLog (
	LogDateTime datetime NULL,
	LogModule nvarchar(100) NULL,
	LogDetails nvarchar(max) NULL
)
go

IF OBJECT_ID('NVBigDPhoto') IS NULL
CREATE TABLE NVBigDPhoto (
	ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
	NVInfoBoardID int NULL,
	NVRoomID int NULL,
	NVTerminalID int NULL,
	Photo image NULL
)
go

IF OBJECT_ID('NVInterfaceTypes') IS NULL
CREATE TABLE NVInterfaceTypes (
	ID int NOT NULL PRIMARY KEY,
	Name nvarchar(100) NULL
)
go

IF OBJECT_ID('NVInterfaceEncoding') IS NULL
CREATE TABLE NVInterfaceEncoding (
	Code int NOT NULL PRIMARY KEY,
	Name nvarchar(100) NULL
)
go

IF OBJECT_ID('NVExchangeVersions') IS NULL
CREATE TABLE NVExchangeVersions (
	ID int NOT NULL PRIMARY KEY,
	Name nvarchar(100) NULL
)
go

IF OBJECT_ID('NVScreenSizes') IS NULL
CREATE TABLE NVScreenSizes (
	ID int NOT NULL PRIMARY KEY,
	Name nvarchar(100) NULL,
	Width int NULL,
	Height int NULL
)
go

IF OBJECT_ID('NVBlendigTypes') IS NULL
CREATE TABLE NVBlendigTypes (
	ID int NOT NULL PRIMARY KEY,
	Name nvarchar(100) NULL
)
go

IF NOT EXISTS (SELECT * FROM NVInterfaceTypes WHERE ID = 0) INSERT INTO NVInterfaceTypes (ID, Name) VALUES (0, 'No Interface')
IF NOT EXISTS (SELECT * FROM NVInterfaceTypes WHERE ID = 1) INSERT INTO NVInterfaceTypes (ID, Name) VALUES (1, 'Micros Fidelio Suite8')
IF NOT EXISTS (SELECT * FROM NVInterfaceTypes WHERE ID = 2) INSERT INTO NVInterfaceTypes (ID, Name) VALUES (2, 'Micros Fidelio Opera')
IF NOT EXISTS (SELECT * FROM NVInterfaceTypes WHERE ID = 3) INSERT INTO NVInterfaceTypes (ID, Name) VALUES (3, 'MS Excel')
IF NOT EXISTS (SELECT * FROM NVInterfaceTypes WHERE ID = 4) INSERT INTO NVInterfaceTypes (ID, Name) VALUES (4, 'CynoRia')
IF NOT EXISTS (SELECT * FROM NVInterfaceTypes WHERE ID = 5) INSERT INTO NVInterfaceTypes (ID, Name) VALUES (5, 'CSV Text')
IF NOT EXISTS (SELECT * FROM NVInterfaceTypes WHERE ID = 6) INSERT INTO NVInterfaceTypes (ID, Name) VALUES (6, 'Protel XML')
IF NOT EXISTS (SELECT * FROM NVInterfaceTypes WHERE ID = 7) INSERT INTO NVInterfaceTypes (ID, Name) VALUES (7, 'Web')
IF NOT EXISTS (SELECT * FROM NVInterfaceTypes WHERE ID = 8) INSERT INTO NVInterfaceTypes (ID, Name) VALUES (8, 'BankettProfi')
IF NOT EXISTS (SELECT * FROM NVInterfaceTypes WHERE ID = 9) INSERT INTO NVInterfaceTypes (ID, Name) VALUES (9, 'MS Exchange')
go

IF NOT EXISTS (SELECT * FROM NVInterfaceEncoding WHERE Code = 0) INSERT INTO NVInterfaceEncoding (Code, Name) VALUES (0, 'System Default')
IF NOT EXISTS (SELECT * FROM NVInterfaceEncoding WHERE Code = 1252) INSERT INTO NVInterfaceEncoding (Code, Name) VALUES (1252, 'Western European (Windows 1252)')
IF NOT EXISTS (SELECT * FROM NVInterfaceEncoding WHERE Code = 65001) INSERT INTO NVInterfaceEncoding (Code, Name) VALUES (65001, 'UTF-8')
go

IF NOT EXISTS (SELECT * FROM NVExchangeVersions WHERE ID = 0) INSERT INTO NVExchangeVersions (ID, Name) VALUES (0, 'Exchange 2007')
IF NOT EXISTS (SELECT * FROM NVExchangeVersions WHERE ID = 1) INSERT INTO NVExchangeVersions (ID, Name) VALUES (1, 'Exchange 2010')
IF NOT EXISTS (SELECT * FROM NVExchangeVersions WHERE ID = 2) INSERT INTO NVExchangeVersions (ID, Name) VALUES (2, 'Exchange 2013')
go

IF NOT EXISTS (SELECT * FROM NVScreenSizes WHERE ID = 0) INSERT INTO NVScreenSizes (ID, Name, Width, Height) VALUES (0, '800 x 600', 800, 600)
IF NOT EXISTS (SELECT * FROM NVScreenSizes WHERE ID = 1) INSERT INTO NVScreenSizes (ID, Name, Width, Height) VALUES (1, '1280 x 720', 1280, 720)
IF NOT EXISTS (SELECT * FROM NVScreenSizes WHERE ID = 2) INSERT INTO NVScreenSizes (ID, Name, Width, Height) VALUES (2, '1920 x 1080', 1920, 1080)
go

IF NOT EXISTS (SELECT * FROM NVBlendigTypes WHERE ID = 1) INSERT INTO NVBlendigTypes (ID, Name) VALUES (1, 'None')
go

IF NOT EXISTS (SELECT * FROM NVConfig)
INSERT INTO NVConfig (LicenseKey, SecurityEnabled, ShowNextEvent, PreStartTime, PostEndTime, PublicPreStartTime, PublicPostEndTime, AutoUpdateBigDisp, BigDispAllRoom, BigDisplayUpdated, InfoTextUpdated, IFCType, IFCPollingInterval, IFCDoNotShow, IFCDataSchema, IFCSeparationChar, IFCEncoding, IFCLogging, IFCExchangeVersion, IFCExchangeAutodiscover, EventNextDayPublishEnabled, EventNextDayPublishTime, EventDefaultStartTime, EventDefaultEndTime, DaysInAdvance, DBReorgHistory, FTPTimeOut, FTPCheckStatus, FTPCheckInterval, GitNETAuthRequired)
VALUES ('', 0, 0, 0, 0, 0, 0, 1, 0, 0, 0, 0, 120, './.', '0', 9, 65001, 1, 0, 0, 0, '18:00:00', '07:00:00', '19:00:00', 5, 30, 20, 1, 10, 1)
go

UPDATE NVConfig SET [Version] = '2.05'
