-- 011_ProCfAlarm: the action's settings and the procedure that loads one CF card alarm history file.

-- One row per station and alarm block an action collects. Synchronize: on the first start, load
-- the files the card already holds.
CREATE TABLE A_CfAlarmUpload (
    ActionID VARCHAR(64) NOT NULL,
    StationName VARCHAR(64) NOT NULL,
    Block INT NOT NULL,
    Synchronize BOOLEAN NOT NULL DEFAULT 0,
    PRIMARY KEY (ActionID, StationName, Block)
);

-- Stores the rows of one alarm history CSV file (Shift_JIS/ASCII bytes; its first 3 lines are the
-- header) in D_CfAlarm_<ActionID>, created on first use: one row per line, with the date of its
-- first two fields (date, time) read in the station's date format (16: yy/mm/dd, else yyyy/mm/dd)
-- and the rest of the line; rows already stored are skipped. p_SQLTimeout is accepted for the
-- caller's shape and not used.
DELIMITER //
CREATE PROCEDURE ProcCfAlarmSave(IN p_ActionID VARCHAR(64), IN p_StationName VARCHAR(64), IN p_Block INT,
                                 IN p_csv LONGBLOB, IN p_SQLTimeout INT, IN p_DateFormatID INT)
BEGIN
    DECLARE txt LONGTEXT DEFAULT REPLACE(CONVERT(p_csv USING cp932), CHAR(13), '');
    DECLARE fmt VARCHAR(20) DEFAULT IF(p_DateFormatID = 16, '%y/%m/%d %H:%i:%s', '%Y/%m/%d %H:%i:%s');
    DECLARE tbl VARCHAR(100) DEFAULT CONCAT('`D_CfAlarm_', REPLACE(p_ActionID, '`', '``'), '`');
    DECLARE line, msg TEXT;
    DECLARE d DATETIME;
    DECLARE pos, nl, n INT DEFAULT 0;
    EXECUTE IMMEDIATE CONCAT('CREATE TABLE IF NOT EXISTS ', tbl, ' (ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY, ',
        'StationName VARCHAR(64) NOT NULL, Block INT NOT NULL, AlarmDate DATETIME NULL, Data TEXT NOT NULL, ',
        'RegistDate DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP)');
    SET pos = 1;
    WHILE pos <= CHAR_LENGTH(txt) DO
        SET nl = LOCATE(CHAR(10), txt, pos);
        IF nl = 0 THEN SET nl = CHAR_LENGTH(txt) + 1; END IF;
        SET line = SUBSTRING(txt, pos, nl - pos), pos = nl + 1, n = n + 1;
        IF n > 3 AND line <> '' THEN
            SET d = STR_TO_DATE(CONCAT(SUBSTRING_INDEX(line, ',', 1), ' ', SUBSTRING_INDEX(SUBSTRING_INDEX(line, ',', 2), ',', -1)), fmt);
            SET msg = SUBSTRING(line, CHAR_LENGTH(SUBSTRING_INDEX(line, ',', 2)) + 2);
            -- a row the table already holds (the file was read before) is not stored again
            EXECUTE IMMEDIATE CONCAT('INSERT INTO ', tbl, ' (StationName, Block, AlarmDate, Data) SELECT ?, ?, ?, ? FROM DUAL ',
                'WHERE NOT EXISTS (SELECT 1 FROM ', tbl, ' WHERE StationName = ? AND Block = ? AND AlarmDate <=> ? AND Data = ?)')
                USING p_StationName, p_Block, d, msg, p_StationName, p_Block, d, msg;
        END IF;
    END WHILE;
END //
DELIMITER ;
