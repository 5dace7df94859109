-- Shared tables and procedures every action expects in MESActionDB (MariaDB dialect).

CREATE TABLE C_CommonInfo (
    ID INT NOT NULL PRIMARY KEY,
    SaveMode CHAR(1) NOT NULL DEFAULT 'D'          -- 'M': monthly copy of the database, other: none
);
INSERT INTO C_CommonInfo (ID, SaveMode) VALUES (1, 'D');

CREATE TABLE C_MonthlyProcess (
    ID INT NOT NULL PRIMARY KEY,
    LastDateTime DATETIME NULL,                    -- start of the last pre-process
    WaitingTime INT NOT NULL DEFAULT 30,           -- seconds to wait for the InProcess flag
    InProcess BOOLEAN NOT NULL DEFAULT 0
);
INSERT INTO C_MonthlyProcess (ID, LastDateTime, WaitingTime, InProcess) VALUES (1, NULL, 30, 0);

CREATE TABLE T_TagName (
    TagName NVARCHAR(64) NOT NULL PRIMARY KEY,
    Description NVARCHAR(255) NULL,
    Type CHAR(1) NOT NULL                          -- 'A' analog, 'D' digital (bit), 'S' string
);

CREATE TABLE T_DeviceList (
    ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
    StationName NVARCHAR(64) NOT NULL,
    EquipmentName NVARCHAR(64) NOT NULL,
    DeviceAddress NVARCHAR(64) NOT NULL,
    DataType NVARCHAR(32) NOT NULL,
    Count INT NOT NULL DEFAULT 1,
    Value NVARCHAR(255) NULL
);

-- Called right after the monthly copy was made: empties the collected-data tables (D_*) of the
-- current database, which the copy now holds, so the new month starts empty.
DELIMITER //
CREATE PROCEDURE ProcDataTableClear()
BEGIN
    DECLARE done INT DEFAULT 0;
    DECLARE t VARCHAR(64);
    DECLARE cur CURSOR FOR
        SELECT TABLE_NAME FROM information_schema.TABLES
        WHERE TABLE_SCHEMA = DATABASE() AND TABLE_TYPE = 'BASE TABLE' AND TABLE_NAME LIKE 'D\_%';
    DECLARE CONTINUE HANDLER FOR NOT FOUND SET done = 1;
    OPEN cur;
    clear_loop: LOOP
        FETCH cur INTO t;
        IF done THEN LEAVE clear_loop; END IF;
        EXECUTE IMMEDIATE CONCAT('DELETE FROM `', REPLACE(t, '`', '``'), '`');
    END LOOP;
    CLOSE cur;
END //
DELIMITER ;
