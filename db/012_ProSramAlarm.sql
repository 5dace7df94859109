-- 012_ProSramAlarm: SRAM alarm history collection (MariaDB dialect); uses 010's ProcSramCsvSave.

-- Settings of each ProSramAlarm action: one row per station and selected alarm block (1-8).
CREATE TABLE A_SramAlarmUpload (
    ActionID NVARCHAR(64) NOT NULL,
    StationName NVARCHAR(64) NOT NULL,
    Block INT NOT NULL,
    Synchronize BOOLEAN NOT NULL DEFAULT 0,
    PRIMARY KEY (ActionID, StationName, Block)
);

-- Stores the alarm history CSV (first line: column names) of one station and block in
-- D_SramAlarm_<ActionID>, as strings, replacing the rows that block stored before.
CREATE PROCEDURE ProcSramAlarmSave(p_ActionID VARCHAR(64), p_StationName VARCHAR(64), p_Block INT,
    p_csv LONGBLOB, p_SQLTimeout INT)
    CALL ProcSramCsvSave(CONCAT('D_SramAlarm_', p_ActionID), p_StationName, 'Block', p_Block, p_csv, 1, 1);
