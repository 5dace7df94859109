-- 005_ProCfSample: CF card sampling data collection (MariaDB dialect).

-- Settings of each ProCfSample action: one row per station and sampling group (group 0: a GP
-- station's LOG folder; 1-64: an AGP/WinGP station's SAMPnn folders), with the station type, the
-- first-start synchronisation, the deletion of card files DeleteBeforeDay days old after they are
-- stored, the table unit of the data (D day, M month, Y year, N none, S the specified TableName)
-- and whether the values are inserted as strings.
CREATE TABLE A_CfSamplingDataUpload (
    ActionID VARCHAR(64) NOT NULL,
    StationName NVARCHAR(64) NOT NULL,
    GroupNo INT NOT NULL,
    NodeType INT NOT NULL,
    Synchronize BOOLEAN NOT NULL DEFAULT 0,
    DeleteCfFile BOOLEAN NOT NULL DEFAULT 0,
    DeleteBeforeDay INT NOT NULL DEFAULT 1,
    InsertAsString BOOLEAN NOT NULL DEFAULT 0,
    TableUnit CHAR(1) NOT NULL DEFAULT 'D',
    TableName NVARCHAR(128) NULL,
    PRIMARY KEY (ActionID, StationName, GroupNo)
);

-- Stores the rows of one sampling CSV file (first line: column names) of a station and group in
-- the table its settings name: D_CfSampling_<ActionID>_<yyyymmdd | yyyymm | yyyy> by day, month or
-- year, D_CfSampling_<ActionID> with no unit, or the specified name; the values as numbers or, with
-- p_insertAsString, as strings (through 010's ProcSramCsvSave). p_SQLTimeout is not used.
DELIMITER //
CREATE PROCEDURE ProcCfSamplingSave(p_ActionID VARCHAR(64), p_StationName VARCHAR(64), p_Group INT,
    p_csv LONGBLOB, p_SQLTimeout INT, p_insertAsString BOOLEAN)
BEGIN
    DECLARE v_unit CHAR(1) DEFAULT 'N';
    DECLARE v_name VARCHAR(128);
    DECLARE v_base VARCHAR(128) DEFAULT CONCAT('D_CfSampling_', p_ActionID);
    SELECT TableUnit, TableName INTO v_unit, v_name FROM A_CfSamplingDataUpload
        WHERE ActionID = p_ActionID AND StationName = p_StationName AND GroupNo = p_Group;
    CALL ProcSramCsvSave(CASE v_unit WHEN 'S' THEN v_name
            WHEN 'D' THEN CONCAT(v_base, DATE_FORMAT(NOW(), '_%Y%m%d'))
            WHEN 'M' THEN CONCAT(v_base, DATE_FORMAT(NOW(), '_%Y%m'))
            WHEN 'Y' THEN CONCAT(v_base, DATE_FORMAT(NOW(), '_%Y'))
            ELSE v_base END,
        p_StationName, 'GroupNo', p_Group, p_csv, p_insertAsString, 0);
END //
DELIMITER ;
