-- The DALIBuildings database of 003 Controllers, 002 LinqSupport (Dali.Data) and 007 DALISQL:
-- run it in an empty database. Levels are stored 20 above the floor number (20 is floor 0).

CREATE TABLE ControllerInfo (
    SiteID int NOT NULL,
    ControllerID int NOT NULL,
    Description nvarchar(100) NULL,
    Address nvarchar(100) NULL,
    Location nvarchar(100) NULL,
    Longitude float NULL,
    Latitude float NULL,
    TimeBias int NULL,
    StandardText nvarchar(50) NULL,
    SummerText nvarchar(50) NULL,
    IPAddress nvarchar(50) NULL,
    SubnetMask nvarchar(50) NULL,
    LineA nvarchar(50) NULL,
    LineB nvarchar(50) NULL,
    BuildingLevel int NULL,
    Controllerdb nvarchar(260) NULL,
    CONSTRAINT PK_ControllerInfo PRIMARY KEY (SiteID, ControllerID)
);

CREATE TABLE [Group] (
    SiteID int NOT NULL,
    ControllerID int NOT NULL,
    ID int NOT NULL,
    Code nvarchar(10) NULL,
    Description nvarchar(100) NULL,
    CategoryID int NULL,
    Inputs nvarchar(max) NULL,
    Outputs nvarchar(max) NULL,
    Points nvarchar(max) NULL,
    Schedule nvarchar(max) NULL,
    ScheduleFlags nvarchar(max) NULL,
    NVs nvarchar(max) NULL,
    Notes nvarchar(max) NULL,
    SelectorID int NULL,
    CONSTRAINT PK_Group PRIMARY KEY (SiteID, ControllerID, ID)
);

CREATE TABLE Timer (
    SiteID int NOT NULL,
    ControllerID int NOT NULL,
    ID int NOT NULL,
    Code nvarchar(10) NULL,
    Description nvarchar(100) NULL,
    Enabled bit NULL,
    Suspended bit NULL,
    StartDate datetime NULL,
    Duration int NULL,
    Frequency tinyint NULL,
    Mask int NULL,
    Style int NULL,
    StartTime int NULL,
    EndTime int NULL,
    Interval int NULL,
    CONSTRAINT PK_Timer PRIMARY KEY (SiteID, ControllerID, ID)
);

CREATE TABLE Sequence (
    SiteID int NOT NULL,
    ControllerID int NOT NULL,
    ID int NOT NULL,
    Code nvarchar(10) NULL,
    Description nvarchar(100) NULL,
    Enabled bit NULL,
    Steps nvarchar(max) NULL,
    CONSTRAINT PK_Sequence PRIMARY KEY (SiteID, ControllerID, ID)
);

CREATE TABLE Holiday (
    SiteID int NOT NULL,
    ControllerID int NOT NULL,
    ID int NOT NULL,
    Code nvarchar(10) NULL,
    Description nvarchar(100) NULL,
    Enabled bit NULL,
    StartDate datetime NULL,
    Duration int NULL,
    CONSTRAINT PK_Holiday PRIMARY KEY (SiteID, ControllerID, ID)
);

CREATE TABLE CustomZone (
    ID int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    Name nvarchar(50) NULL,
    Description nvarchar(100) NULL,
    List nvarchar(max) NULL,
    SiteID int NULL
);

CREATE TABLE Schedule (
    ScheduleId int IDENTITY(1,1) NOT NULL PRIMARY KEY,
    SchName nvarchar(30) NULL,
    SchDescription nvarchar(100) NULL,
    SchList nvarchar(max) NULL,
    ID int NULL,
    Code nvarchar(10) NULL,
    Description nvarchar(100) NULL,
    Enabled bit NULL,
    Suspended bit NULL,
    StartDate datetime NULL,
    Duration int NULL,
    Frequency tinyint NULL,
    Mask int NULL,
    Style int NULL,
    StartTime int NULL,
    EndTime int NULL,
    Interval int NULL,
    TriggerTime datetime NULL,
    Done int NULL,
    SchType int NULL,
    Data nvarchar(max) NULL
);

-- The layout (graphics path) of a site, level, controller, group or custom zone. -1 marks the
-- keys that do not apply (a level has no controller, a custom zone only its ID).
CREATE TABLE Graphics (
    SiteID int NOT NULL,
    BuildingLevel int NOT NULL,
    ControllerID int NOT NULL,
    GroupID int NOT NULL,
    CustomZoneID int NOT NULL,
    Path nvarchar(260) NULL,
    CONSTRAINT PK_Graphics PRIMARY KEY (SiteID, BuildingLevel, ControllerID, GroupID, CustomZoneID)
);
GO

-- A group with its controller's level, address and lines.
CREATE VIEW GroupLevels AS
SELECT g.SiteID, g.ControllerID, c.BuildingLevel, c.Address, c.LineA, c.LineB, g.ID, g.Code, g.Description,
       g.CategoryID, g.Inputs, g.Outputs, g.Points, g.Schedule, g.ScheduleFlags, g.NVs, g.Notes, g.SelectorID
FROM [Group] g
INNER JOIN ControllerInfo c ON c.SiteID = g.SiteID AND c.ControllerID = g.ControllerID;
GO
