-- 003_ProCfScreen: station settings of each CF card screen-file collection action (one row per
-- station and ActionID). The collected files go to D_CfScreenFile_<ActionID>, which the action
-- creates itself.
CREATE TABLE A_CfScreenFileUpload (
    ActionID VARCHAR(64) NOT NULL,
    StationName NVARCHAR(64) NOT NULL,
    Checked BOOLEAN NOT NULL DEFAULT 0,
    Synchronize BOOLEAN NOT NULL DEFAULT 0,      -- collect every file already on the card at the first run
    SaveMethod CHAR(1) NOT NULL DEFAULT 'D',     -- 'D': in the database, 'I': copied to SaveFolder
    SaveFolder NVARCHAR(260) NULL,
    PRIMARY KEY (ActionID, StationName)
);
