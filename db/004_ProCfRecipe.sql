-- 004_ProCfRecipe: recipe download to CF card (MariaDB dialect).

-- Settings of each ProCfRecipe action: which recipe goes to which station as FILE\ZR<FileNumber>.csv.
CREATE TABLE A_CfRecipeDownload (
    ActionID NVARCHAR(64) NOT NULL,
    StationName NVARCHAR(64) NOT NULL,
    RecipeNumber INT NOT NULL,
    FileNumber INT NOT NULL,
    PRIMARY KEY (ActionID, StationName, RecipeNumber)
);

-- The recipes there are; each has its table R_Recipe_<RecipeNumber as 5 digits>.
CREATE TABLE R_RecipeIndex (
    RecipeNumber INT NOT NULL PRIMARY KEY,
    ConditionName NVARCHAR(255) NOT NULL
);

-- One sample recipe. Lines 1-4 are the header rows a recipe file must start with.
CREATE TABLE R_Recipe_00001 (
    Line INT NOT NULL PRIMARY KEY,
    Item NVARCHAR(255) NOT NULL,
    Value NVARCHAR(255) NULL
);
INSERT INTO R_RecipeIndex (RecipeNumber, ConditionName) VALUES (1, 'Sample condition');
INSERT INTO R_Recipe_00001 (Line, Item, Value) VALUES
    (1, ':DATE', '2026/12/01'),
    (2, ':GROUP No.', '1'),
    (3, ':GROUP NAME', 'Sample group'),
    (4, 'ITEM NAME', 'VALUE'),
    (5, 'Temperature', '180'),
    (6, 'Time', '45'),
    (7, 'Speed', '1200');
