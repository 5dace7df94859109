''' <summary>
''' Holds the settings for one recipe: its table name and ID, plus five groups (index, title,
''' recipe, CSV file, image file). Each group has a checked flag and fields naming where its data
''' lives. The properties only store and return values, with no validation and no links between
''' groups, so the code that sets them decides their meaning and consistency. Location fields are
''' typed Object and take any value without conversion, so readers must convert them and expect
''' Nothing where nothing was assigned.
''' </summary>
Friend Class clsParameterManagement


    ' 配方表名获取 
    Private m_strRecipeTableName As String
    '配方编号对应将要获得的唯一的ID 
    Private m_lngRecipeID As Integer
    ''' <summary>
    ''' Flags default to False. Nothing here checks a flag before its group's fields are read or
    ''' written, so fields can hold values while the flag is off.
    ''' </summary>
    Private m_bIndexChecked As Boolean
    ''' <summary>
    ''' The index group is the fullest: node, machine, device address, data type and data size.
    ''' </summary>
    Private m_vntIndexNodeName As Object
    Private m_vntIndexMachineName As Object
    Private m_vntIndexDeviceAddress As Object
    Private m_vntIndexDataType As Object
    Private m_vntIndexDataSize As Object
    ' Title Parameter 
    Private m_bTitleChecked As Boolean
    ''' <summary>
    ''' The title group has the index group's fields except a data type.
    ''' </summary>
    Private m_vntTitleNodeName As Object
    Private m_vntTitleMachineName As Object
    Private m_vntTitleDeviceAddress As Object
    Private m_vntTitleDataSize As Object
    ' 配方选中 勾选项 
    Private m_bRecipeChecked As Boolean
    ''' <summary>
    ''' The recipe group mirrors the index group field for field.
    ''' </summary>
    Private m_vntRecipeNodeName As Object
    Private m_vntRecipeMachineName As Object
    Private m_vntRecipeDeviceAddress As Object
    Private m_vntRecipeDataType As Object
    Private m_vntRecipeDataSize As Object
    ' CSV File Name 
    Private m_bCsvFileChecked As Boolean
    ''' <summary>
    ''' The CSV file group has only a node name besides its flag.
    ''' </summary>
    Private m_vntCsvFileNodeName As Object
    ' Image File Name 
    Private m_bImageFileChecked As Boolean
    ''' <summary>
    ''' Like the CSV group, the image file group has a flag and a node name only.
    ''' </summary>
    Private m_vntImageFileNodeName As Object
    ''' <summary>
    ''' Stored as given, so an unassigned name reads back as Nothing rather than an empty string.
    ''' </summary>
    Public Property RecipeTableName() As String
        Get
            Return m_strRecipeTableName
        End Get
        Set(ByVal Value As String)
            m_strRecipeTableName = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads 0 until assigned; this class never produces an ID on its own.
    ''' </summary>
    Public Property RecipeID() As Integer
        Get
            Return m_lngRecipeID
        End Get
        Set(ByVal Value As Integer)
            m_lngRecipeID = Value
        End Set
    End Property

    Public Property IndexChecked() As Boolean
        Get
            Return m_bIndexChecked
        End Get
        Set(ByVal Value As Boolean)
            m_bIndexChecked = Value
        End Set
    End Property

    Public Property IndexNodeName() As Object
        Get
            Return m_vntIndexNodeName
        End Get
        Set(ByVal Value As Object)
            m_vntIndexNodeName = Value
        End Set
    End Property

    Public Property IndexMachineName() As Object
        Get
            Return m_vntIndexMachineName
        End Get
        Set(ByVal Value As Object)
            m_vntIndexMachineName = Value
        End Set
    End Property

    ''' <summary>
    ''' Device addresses are kept exactly as assigned; no format is checked here.
    ''' </summary>
    Public Property IndexDeviceAddress() As Object
        Get
            Return m_vntIndexDeviceAddress
        End Get
        Set(ByVal Value As Object)
            m_vntIndexDeviceAddress = Value
        End Set
    End Property

    Public Property IndexDataType() As Object
        Get
            Return m_vntIndexDataType
        End Get
        Set(ByVal Value As Object)
            m_vntIndexDataType = Value
        End Set
    End Property

    ''' <summary>
    ''' Data sizes are kept as Object too, so numeric checks or arithmetic need an explicit
    ''' conversion by the caller.
    ''' </summary>
    Public Property IndexDataSize() As Object
        Get
            Return m_vntIndexDataSize
        End Get
        Set(ByVal Value As Object)
            m_vntIndexDataSize = Value
        End Set
    End Property

    Public Property TitleChecked() As Boolean
        Get
            Return m_bTitleChecked
        End Get
        Set(ByVal Value As Boolean)
            m_bTitleChecked = Value
        End Set
    End Property

    Public Property TitleNodeName() As Object
        Get
            Return m_vntTitleNodeName
        End Get
        Set(ByVal Value As Object)
            m_vntTitleNodeName = Value
        End Set
    End Property

    Public Property TitleMachineName() As Object
        Get
            Return m_vntTitleMachineName
        End Get
        Set(ByVal Value As Object)
            m_vntTitleMachineName = Value
        End Set
    End Property

    Public Property TitleDeviceAddress() As Object
        Get
            Return m_vntTitleDeviceAddress
        End Get
        Set(ByVal Value As Object)
            m_vntTitleDeviceAddress = Value
        End Set
    End Property

    Public Property TitleDataSize() As Object
        Get
            Return m_vntTitleDataSize
        End Get
        Set(ByVal Value As Object)
            m_vntTitleDataSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting this flag changes neither RecipeID nor RecipeTableName.
    ''' </summary>
    Public Property RecipeChecked() As Boolean
        Get
            Return m_bRecipeChecked
        End Get
        Set(ByVal Value As Boolean)
            m_bRecipeChecked = Value
        End Set
    End Property

    Public Property RecipeNodeName() As Object
        Get
            Return m_vntRecipeNodeName
        End Get
        Set(ByVal Value As Object)
            m_vntRecipeNodeName = Value
        End Set
    End Property

    Public Property RecipeMachineName() As Object
        Get
            Return m_vntRecipeMachineName
        End Get
        Set(ByVal Value As Object)
            m_vntRecipeMachineName = Value
        End Set
    End Property

    Public Property RecipeDeviceAddress() As Object
        Get
            Return m_vntRecipeDeviceAddress
        End Get
        Set(ByVal Value As Object)
            m_vntRecipeDeviceAddress = Value
        End Set
    End Property

    Public Property RecipeDataType() As Object
        Get
            Return m_vntRecipeDataType
        End Get
        Set(ByVal Value As Object)
            m_vntRecipeDataType = Value
        End Set
    End Property

    Public Property RecipeDataSize() As Object
        Get
            Return m_vntRecipeDataSize
        End Get
        Set(ByVal Value As Object)
            m_vntRecipeDataSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Toggling a flag never clears the fields of its group.
    ''' </summary>
    Public Property CsvFileChecked() As Boolean
        Get
            Return m_bCsvFileChecked
        End Get
        Set(ByVal Value As Boolean)
            m_bCsvFileChecked = Value
        End Set
    End Property

    Public Property CsvFileNodeName() As Object
        Get
            Return m_vntCsvFileNodeName
        End Get
        Set(ByVal Value As Object)
            m_vntCsvFileNodeName = Value
        End Set
    End Property

    Public Property ImageFileChecked() As Boolean
        Get
            Return m_bImageFileChecked
        End Get
        Set(ByVal Value As Boolean)
            m_bImageFileChecked = Value
        End Set
    End Property

    Public Property ImageFileNodeName() As Object
        Get
            Return m_vntImageFileNodeName
        End Get
        Set(ByVal Value As Object)
            m_vntImageFileNodeName = Value
        End Set
    End Property
End Class
