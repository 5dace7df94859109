-- 009_ProActual: production result collection settings, and the tag conversion, limit-control and
-- achievement procedures shared with 008 (MariaDB dialect). The data tables D_ActualData_* are
-- created by the action itself.

-- Tags each action reads: the device (Station.Equipment.Address) behind each T_TagName tag.
CREATE TABLE A_ActualTagDevice (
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
CREATE TABLE A_ActualDataSampling (
    ActionID NVARCHAR(64) NOT NULL PRIMARY KEY,
    TableUnit CHAR(1) NOT NULL DEFAULT 'D',
    TableName NVARCHAR(128) NULL,
    Cache BOOLEAN NOT NULL DEFAULT 0,
    CachePolling INT NOT NULL DEFAULT 1000
);

-- Scaling of a tag's raw device value: TagValue = raw * Gain + Bias (no row: the raw value).
CREATE TABLE T_TagConversion (
    TagName NVARCHAR(64) NOT NULL PRIMARY KEY,
    Gain DOUBLE NOT NULL DEFAULT 1,
    Bias DOUBLE NOT NULL DEFAULT 0
);

-- Limits of a tag's value. Outside [LowerLimit, UpperLimit] the T_DeviceList rows with ID
-- DeviceListId are written to their devices (status 1, or -2 when Runaway is set); back inside,
-- those devices are reset once (status 2). Active remembers that the limit was passed.
CREATE TABLE T_TagLimit (
    TagName NVARCHAR(64) NOT NULL PRIMARY KEY,
    LowerLimit DOUBLE NULL,
    UpperLimit DOUBLE NULL,
    DeviceListId INT NOT NULL,
    Runaway BOOLEAN NOT NULL DEFAULT 0,
    Active BOOLEAN NOT NULL DEFAULT 0
);

-- Planned value of a tag; the achievement rate is value / plan in percent.
CREATE TABLE T_TagPlan (
    TagName NVARCHAR(64) NOT NULL PRIMARY KEY,
    PlanValue DOUBLE NOT NULL
);

DELIMITER //
-- Status 0 with the scaled value; -5 tag unknown; -6 string tag; -7 raw value outside the type.
CREATE PROCEDURE ProcDoubleToTagValue(IN p_TagName VARCHAR(80), IN p_DataType VARCHAR(30), IN p_RawValue DOUBLE,
    OUT p_Status INT, OUT p_TagValue DOUBLE, OUT p_TagString VARCHAR(64))
BEGIN
    DECLARE t CHAR(1) DEFAULT NULL;
    SELECT Type INTO t FROM T_TagName WHERE TagName = p_TagName;
    IF t IS NULL THEN SET p_Status = -5;
    ELSEIF t = 'S' THEN SET p_Status = -6;
    ELSEIF p_RawValue IS NULL THEN SET p_Status = -7;
    ELSE
        SET p_TagValue = p_RawValue * COALESCE((SELECT Gain FROM T_TagConversion WHERE TagName = p_TagName), 1)
                       + COALESCE((SELECT Bias FROM T_TagConversion WHERE TagName = p_TagName), 0);
        SET p_TagString = CAST(p_TagValue AS CHAR);
        SET p_Status = 0;
    END IF;
END //

-- The raw value comes as the device's bit pattern (a word 0..65535, a byte 0..255); signed
-- types are read back as signed, unsigned 32-bit values as unsigned.
CREATE PROCEDURE ProcIntToTagValue(IN p_TagName VARCHAR(80), IN p_DataType VARCHAR(30), IN p_RawValue INT,
    OUT p_Status INT, OUT p_TagValue DOUBLE, OUT p_TagString VARCHAR(64))
BEGIN
    DECLARE v DOUBLE DEFAULT p_RawValue;
    IF (p_DataType LIKE '16Bit%' OR p_DataType = 'Bit') AND (v < 0 OR v > 65535)
       OR p_DataType LIKE '8Bit%' AND (v < 0 OR v > 255) THEN SET v = NULL;
    ELSEIF p_DataType = '16Bit(Signed)' AND v > 32767 THEN SET v = v - 65536;
    ELSEIF p_DataType = '8Bit(Signed)' AND v > 127 THEN SET v = v - 256;
    ELSEIF p_DataType IN ('32Bit(UnSigned)', '32Bit(HEX)') AND v < 0 THEN SET v = v + 4294967296;
    END IF;
    CALL ProcDoubleToTagValue(p_TagName, p_DataType, v, p_Status, p_TagValue, p_TagString);
END //

-- Status 0 (within limits or no limit), 1 / -2 (passed a limit: write the device list), 2 (back
-- within limits: reset the device list).
CREATE PROCEDURE ProcLimitControl(IN p_TagName VARCHAR(80), IN p_TagValue DOUBLE,
    OUT p_Status INT, OUT p_DeviceListId INT)
BEGIN
    DECLARE v_lo, v_hi DOUBLE;
    DECLARE v_id INT DEFAULT NULL;
    DECLARE v_runaway, v_active BOOLEAN;
    SELECT LowerLimit, UpperLimit, DeviceListId, Runaway, Active INTO v_lo, v_hi, v_id, v_runaway, v_active
        FROM T_TagLimit WHERE TagName = p_TagName;
    SET p_Status = 0, p_DeviceListId = COALESCE(v_id, 0);
    IF v_id IS NOT NULL THEN
        IF p_TagValue < v_lo OR p_TagValue > v_hi THEN
            SET p_Status = IF(v_runaway, -2, 1);
            UPDATE T_TagLimit SET Active = 1 WHERE TagName = p_TagName;
        ELSEIF v_active THEN
            SET p_Status = 2;
            UPDATE T_TagLimit SET Active = 0 WHERE TagName = p_TagName;
        END IF;
    END IF;
END //

-- Status 0 with the plan and value / plan * 100; 1 (no plan, or plan 0) returns 0 for both, and the
-- caller stores NULL for them.
CREATE PROCEDURE ProcAchievementRate(IN p_TagName VARCHAR(80), IN p_TagValue DOUBLE,
    OUT p_Status INT, OUT p_PlanValue DOUBLE, OUT p_AchievementRate FLOAT)
BEGIN
    SET p_PlanValue = (SELECT PlanValue FROM T_TagPlan WHERE TagName = p_TagName);
    IF p_PlanValue IS NULL OR p_PlanValue = 0 THEN
        SET p_Status = 1, p_PlanValue = 0, p_AchievementRate = 0;
    ELSE
        SET p_Status = 0, p_AchievementRate = p_TagValue / p_PlanValue * 100;
    END IF;
END //
DELIMITER ;
