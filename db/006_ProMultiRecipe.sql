-- 006_ProMultiRecipe: recipe transfer to a station's devices and CF card (MariaDB dialect).

-- Settings of each ProMultiRecipe action (one row per ActionID).
CREATE TABLE A_MultiRecipeWrite (
    ActionID NVARCHAR(64) NOT NULL PRIMARY KEY,
    RecipeTableName NVARCHAR(128) NULL,
    RecipeID INT NULL,
    IndexSearch BIT NULL,
    IndexStationName NVARCHAR(64) NULL,
    IndexEquipmentName NVARCHAR(64) NULL,
    IndexDeviceAddress NVARCHAR(255) NULL,
    IndexDataType NVARCHAR(32) NULL,
    IndexCount INT NULL,
    TitleWrite BIT NULL,
    TitleStationName NVARCHAR(64) NULL,
    TitleEquipmentName NVARCHAR(64) NULL,
    TitleDeviceAddress NVARCHAR(255) NULL,
    TitleCount INT NULL,
    ParameterWrite BIT NULL,
    ParameterStationName NVARCHAR(64) NULL,
    ParameterEquipmentName NVARCHAR(64) NULL,
    ParameterDeviceAddress NVARCHAR(255) NULL,
    ParameterDataType NVARCHAR(32) NULL,
    ParameterCount INT NULL,
    CsvWrite BIT NULL,
    CsvStationName NVARCHAR(64) NULL,
    ImageWrite BIT NULL,
    ImageStationName NVARCHAR(64) NULL
);

-- A sample recipe table: the seven fixed columns, then one column per recipe parameter.
CREATE TABLE R_MultiRecipe_Sample (
    ID INT NOT NULL PRIMARY KEY,
    `Index` NVARCHAR(64) NULL,
    Title NVARCHAR(255) NULL,
    toTextFile NVARCHAR(255) NULL,
    fromTextFile TEXT NULL,
    toImageFile NVARCHAR(255) NULL,
    fromImageFile LONGBLOB NULL,
    Temperature INT NULL,
    Pressure INT NULL,
    Speed INT NULL
);
INSERT INTO R_MultiRecipe_Sample VALUES (1, 'A01', 'Sample recipe A', 'RECIPE_A.CSV',
    'Temperature,180\r\nPressure,45\r\nSpeed,1200\r\n', 'RECIPE_A.JPG', X'ffd8ffe000104a46494600010100000100010000ffdb004300100b0c0e0c0a100e0d0e1211101318281a181616183123251d283a333d3c3933383740485c4e404457453738506d51575f626768673e4d71797064785c656763ffdb0043011112121815182f1a1a2f634238426363636363636363636363636363636363636363636363636363636363636363636363636363636363636363636363636363ffc0001108000c001003012200021101031101ffc400160001010100000000000000000000000000000506ffc400191000010500000000000000000000000000000314155262ffc4001501010100000000000000000000000000000204ffc4001811000203000000000000000000000000000001031316ffda000c03010002110311003f009b0991099378d11a8688d4874b30a947ffd9', 180, 45, 1200);
INSERT INTO R_MultiRecipe_Sample SELECT 2, 'A02', 'Sample recipe B', 'RECIPE_B.CSV',
    'Temperature,200\r\nPressure,30\r\nSpeed,900\r\n', 'RECIPE_B.JPG', fromImageFile, 200, 30, 900
    FROM R_MultiRecipe_Sample WHERE ID = 1;
