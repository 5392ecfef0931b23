-- Tables that the program reads and writes. Plain T-SQL: SQL Server and the SQL Server stand-in
-- (stubs/SqlServer, on SQLite) both take it.
CREATE TABLE hSite (
    SiteID INT NOT NULL PRIMARY KEY,
    SiteCode NVARCHAR(20) NOT NULL,
    SiteName NVARCHAR(100) NOT NULL,
    IsActive BIT NOT NULL
);

CREATE TABLE hBuffer (
    BufferID UNIQUEIDENTIFIER NOT NULL PRIMARY KEY,
    BufferBatch NVARCHAR(50) NOT NULL,
    BufferRFID NVARCHAR(50) NOT NULL,
    BufferReaderName NVARCHAR(100) NOT NULL,
    BufferReaderCode NVARCHAR(50) NOT NULL,
    BufferDirection NVARCHAR(20) NOT NULL,
    BufferLatitude DECIMAL(18, 8) NOT NULL,
    BufferLongitude DECIMAL(18, 8) NOT NULL,
    BufferCreated DATETIME NOT NULL,
    BufferIsSent BIT NULL,
    BufferSentDateTime DATETIME NULL,
    SiteID INT NULL
);

CREATE TABLE hTag (
    TagID UNIQUEIDENTIFIER NOT NULL PRIMARY KEY,
    TagTagNo VARCHAR(50) NULL,
    TagRFiD VARCHAR(50) NULL,
    TagARGTReferenceNo VARCHAR(50) NULL,
    TagLocationCode VARCHAR(50) NULL,
    TagTestModel VARCHAR(50) NULL,
    TagPaddockNo VARCHAR(50) NULL,
    TagSeason INT NULL,
    TagLotNo VARCHAR(50) NULL,
    TagLevel VARCHAR(50) NULL,
    TagSubAreaNo INT NULL,
    TagGroupNo INT NULL,
    TagBaleNo INT NULL,
    TagNoofBales INT NULL,
    TagNoofCores INT NULL,
    TagTotalCoreWgt FLOAT NULL,
    TagNoofBaleTags INT NULL,
    TagNoofTestLabels INT NULL,
    TagCancelled VARCHAR(50) NULL,
    TagTestResult VARCHAR(50) NULL,
    TagTestLinesGenerated VARCHAR(50) NULL,
    TagDescription VARCHAR(255) NULL,
    TagInspector VARCHAR(100) NULL,
    TagScheduledInspectionDate VARCHAR(50) NULL,
    TagGrowerNo INT NULL,
    TagGrowerName VARCHAR(100) NULL,
    TagPaddockName VARCHAR(100) NULL,
    TagPrintSequence INT NULL,
    TagPrintSet VARCHAR(50) NULL,
    TagReceipted VARCHAR(50) NULL,
    TagDateCreated DATETIME NULL,
    TagTimeCreated DATETIME NULL,
    TagUserCreated VARCHAR(100) NULL,
    TagGPSMappingRequired VARCHAR(50) NULL,
    TagGPSMappingCompleted VARCHAR(50) NULL,
    TagImportedDate DATETIME NULL,
    TagSentToNav BIT NULL
);

CREATE TABLE hDevice (
    DeviceID UNIQUEIDENTIFIER NOT NULL PRIMARY KEY,
    DeviceName NVARCHAR(100) NOT NULL,
    DeviceIPAddress NVARCHAR(50) NOT NULL,
    DeviceCode INT NOT NULL,
    DeviceMACAddress NVARCHAR(50) NOT NULL,
    DeviceUserName NVARCHAR(100) NOT NULL,
    DevicePassword NVARCHAR(100) NOT NULL,
    DeviceLocation NVARCHAR(100) NOT NULL,
    DeviceIsIn NVARCHAR(20) NOT NULL,
    DeviceCreated DATETIME NOT NULL,
    DeviceIsActive BIT NOT NULL,
    DeviceIsNew BIT NOT NULL,
    DevicePEPortEntry INT NOT NULL,
    DevicePEPortExit INT NOT NULL
);
