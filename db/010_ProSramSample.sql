-- 010_ProSramSample: SRAM sampling data collection (MariaDB dialect).

-- Settings of each ProSramSample action: one row per station and sampling group (group 0: a GP
-- station, read as one set), with the table unit of its data (D day, M month, Y year, N none,
-- S the specified TableName) and whether the values are inserted as strings.
CREATE TABLE A_SramSamplingDataUpload (
    ActionID NVARCHAR(64) NOT NULL,
    StationName NVARCHAR(64) NOT NULL,
    `Group` INT NOT NULL,
    TableUnit CHAR(1) NOT NULL DEFAULT 'D',
    TableName NVARCHAR(128) NULL,
    InsertAsString BOOLEAN NOT NULL DEFAULT 0,
    PRIMARY KEY (ActionID, StationName, `Group`)
);

-- Field p_i (from 1) of a comma-separated line, without surrounding blanks and quotes; NULL past
-- the last field.
CREATE FUNCTION SramCsvField(p_line LONGTEXT, p_i INT) RETURNS LONGTEXT DETERMINISTIC NO SQL
    RETURN IF(p_i > CHAR_LENGTH(p_line) - CHAR_LENGTH(REPLACE(p_line, ',', '')) + 1, NULL,
        TRIM(BOTH '"' FROM TRIM(SUBSTRING_INDEX(SUBSTRING_INDEX(p_line, ',', p_i), ',', -1))));

-- Stores the rows of a CSV file (first line: column names) in table p_table, created when missing
-- with ID, StationName and the INT column p_keyName; a CSV column the table lacks is added, as text
-- when p_asString, else DOUBLE where the first data row holds a number. With p_replace the rows of
-- the station and key stored before are removed first. The rows are stored all or none. Also used
-- by 012's ProcSramAlarmSave.
DELIMITER //
CREATE PROCEDURE ProcSramCsvSave(p_table VARCHAR(192), p_StationName VARCHAR(64), p_keyName VARCHAR(64),
    p_key INT, p_csv LONGBLOB, p_asString BOOLEAN, p_replace BOOLEAN)
BEGIN
    DECLARE v_text LONGTEXT DEFAULT REPLACE(CONVERT(p_csv USING cp932), '\r', '');
    DECLARE v_table TEXT DEFAULT CONCAT('`', REPLACE(p_table, '`', '``'), '`');
    DECLARE v_head LONGTEXT DEFAULT SUBSTRING_INDEX(v_text, '\n', 1);
    DECLARE v_line LONGTEXT;
    DECLARE v_n INT DEFAULT CHAR_LENGTH(v_head) - CHAR_LENGTH(REPLACE(v_head, ',', '')) + 1;
    DECLARE v_id INT;
    DECLARE v_sql LONGTEXT;
    DECLARE v_val LONGTEXT;
    DECLARE i INT DEFAULT 1;
    DECLARE EXIT HANDLER FOR SQLEXCEPTION BEGIN ROLLBACK; RESIGNAL; END;
    SET v_text = SUBSTRING(v_text, CHAR_LENGTH(v_head) + 2);
    SET v_line = SUBSTRING_INDEX(v_text, '\n', 1);
    SET v_sql = CONCAT('CREATE TABLE IF NOT EXISTS ', v_table, ' (ID INT AUTO_INCREMENT PRIMARY KEY, ',
        'StationName NVARCHAR(64) NOT NULL, `', p_keyName, '` INT NOT NULL)');
    EXECUTE IMMEDIATE v_sql;
    WHILE i <= v_n DO
        SET v_sql = CONCAT('ALTER TABLE ', v_table, ' ADD COLUMN IF NOT EXISTS `', REPLACE(SramCsvField(v_head, i), '`', '``'), '`',
            IF(NOT p_asString AND SramCsvField(v_line, i) REGEXP '^[-+]?[0-9]*[.]?[0-9]+([eE][-+]?[0-9]+)?$',
               ' DOUBLE NULL', ' NVARCHAR(255) NULL'));
        EXECUTE IMMEDIATE v_sql;
        SET i = i + 1;
    END WHILE;
    START TRANSACTION;
    IF p_replace THEN
        EXECUTE IMMEDIATE CONCAT('DELETE FROM ', v_table, ' WHERE StationName = ? AND `', p_keyName, '` = ?')
            USING p_StationName, p_key;
    END IF;
    WHILE v_text <> '' DO
        SET v_line = SUBSTRING_INDEX(v_text, '\n', 1);
        SET v_text = SUBSTRING(v_text, CHAR_LENGTH(v_line) + 2);
        IF v_line <> '' THEN
            EXECUTE IMMEDIATE CONCAT('INSERT INTO ', v_table, ' (StationName, `', p_keyName, '`) VALUES (?, ?)')
                USING p_StationName, p_key;
            SET v_id = LAST_INSERT_ID();
            SET i = 1;
            WHILE i <= v_n DO
                SET v_sql = CONCAT('UPDATE ', v_table, ' SET `', REPLACE(SramCsvField(v_head, i), '`', '``'), '` = ? WHERE ID = ?');
                SET v_val = NULLIF(SramCsvField(v_line, i), '');
                EXECUTE IMMEDIATE v_sql USING v_val, v_id;
                SET i = i + 1;
            END WHILE;
        END IF;
    END WHILE;
    COMMIT;
END //

-- Stores one sampling CSV file of a station and group in the table its settings name:
-- D_SramSampling_<ActionID>_<yyyymmdd | yyyymm | yyyy> by day, month or year, D_SramSampling_<ActionID>
-- with no unit, or the specified name; the values as numbers or, with p_insertAsString, as strings.
CREATE PROCEDURE ProcSramSamplingSave(p_ActionID VARCHAR(64), p_StationName VARCHAR(64), p_Group INT,
    p_csv LONGBLOB, p_SQLTimeout INT, p_insertAsString BOOLEAN)
BEGIN
    DECLARE v_unit CHAR(1) DEFAULT 'N';
    DECLARE v_name VARCHAR(128);
    DECLARE v_base VARCHAR(128) DEFAULT CONCAT('D_SramSampling_', p_ActionID);
    SELECT TableUnit, TableName INTO v_unit, v_name FROM A_SramSamplingDataUpload
        WHERE ActionID = p_ActionID AND StationName = p_StationName AND `Group` = p_Group;
    CALL ProcSramCsvSave(CASE v_unit WHEN 'S' THEN v_name
            WHEN 'D' THEN CONCAT(v_base, DATE_FORMAT(NOW(), '_%Y%m%d'))
            WHEN 'M' THEN CONCAT(v_base, DATE_FORMAT(NOW(), '_%Y%m'))
            WHEN 'Y' THEN CONCAT(v_base, DATE_FORMAT(NOW(), '_%Y'))
            ELSE v_base END,
        p_StationName, 'Group', p_Group, p_csv, p_insertAsString, 0);
END //
DELIMITER ;
