-- 008_ProProcess: process data collection settings (MariaDB dialect).
-- The tag conversion and limit procedures (ProcIntToTagValue, ProcDoubleToTagValue, ProcLimitControl)
-- are shared with 009 and created by db/009_ProActual.sql; the data tables D_ProcessData_* are
-- created by the action itself.

-- Tags each action reads: the device (Station.Equipment.Address) behind each T_TagName tag.
CREATE TABLE A_ProcessTagDevice (
    ActionID NVARCHAR(64) NOT NULL,
    TagName NVARCHAR(64) NOT NULL,
    StationName NVARCHAR(64) NOT NULL,
    EquipmentName NVARCHAR(64) NOT NULL,
    DeviceAddress NVARCHAR(255) NOT NULL,
    DataType NVARCHAR(32) NOT NULL,
    Count INT NOT NULL DEFAULT 1,
    PRIMARY KEY (ActionID, TagName)
);

-- One row per action: table unit (D/M/Y/N, or S with TableName) and the device cache.
CREATE TABLE A_ProcessDataSampling (
    ActionID NVARCHAR(64) NOT NULL PRIMARY KEY,
    TableUnit CHAR(1) NOT NULL DEFAULT 'D',
    TableName NVARCHAR(128) NULL,
    Cache BOOLEAN NOT NULL DEFAULT 0,
    CachePolling INT NOT NULL DEFAULT 1000
);
