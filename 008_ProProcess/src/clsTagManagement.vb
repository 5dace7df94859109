''' <summary>
''' Describes one tag (name, type, node, machine, device address, data type and size) and holds its
''' raw read data alongside a separately stored converted value. IsAvailableRawData inspects the
''' stored raw value. When it passes, the RawData getter returns a string whole, or the element
''' picked by DataSize from an indexable value. ConvertValue has no link to RawData and is stored
''' and returned unchanged.
''' </summary>
Friend Class clsTagManagement

    Private m_strTagName As String
    Private m_strTagType As String
    Private m_strTagDescription As String
    Private m_strNodeName As String
    Private m_strMachineName As String
    Private m_strDeviceAddress As String
    Private m_strDataType As String
    Private m_strDataSize As String
    ''' <summary>
    ''' Either a string or an indexable value whose elements are read by position.
    ''' </summary>
    Private m_vntRawData As Object
    Private m_vntConvertValue As Object

    Public Property TagName() As String
        Get
            Return m_strTagName
        End Get
        Set(ByVal Value As String)
            m_strTagName = Value
        End Set
    End Property

    Public Property TagType() As String
        Get
            Return m_strTagType
        End Get
        Set(ByVal Value As String)
            m_strTagType = Value
        End Set
    End Property

    Public Property TagDescription() As String
        Get
            Return m_strTagDescription
        End Get
        Set(ByVal Value As String)
            m_strTagDescription = Value
        End Set
    End Property

    Public Property NodeName() As String
        Get
            Return m_strNodeName
        End Get
        Set(ByVal Value As String)
            m_strNodeName = Value
        End Set
    End Property

    Public Property MachineName() As String
        Get
            Return m_strMachineName
        End Get
        Set(ByVal Value As String)
            m_strMachineName = Value
        End Set
    End Property

    Public Property DeviceAddress() As String
        Get
            Return m_strDeviceAddress
        End Get
        Set(ByVal Value As String)
            m_strDeviceAddress = Value
        End Set
    End Property

    Public Property DataType() As String
        Get
            Return m_strDataType
        End Get
        Set(ByVal Value As String)
            m_strDataType = Value
        End Set
    End Property

    Public Property DataSize() As String
        Get
            Return m_strDataSize
        End Get
        Set(ByVal Value As String)
            m_strDataSize = Value
        End Set
    End Property

    ''' <summary>
    ''' True only when the value's VarType is not exactly Empty, Null, Array or Object, and either
    ''' the value is a string or its element 0 is not Empty, Null or Array.
    ''' </summary>
    Public ReadOnly Property IsAvailableRawData() As Boolean
        Get

            Dim VarType_m_vntRawData As VariantType
            Dim VarType_RawData As VariantType
            Dim bRet As Boolean

            bRet = False
            VarType_m_vntRawData = VarType(m_vntRawData)
            Select Case VarType_m_vntRawData
                ' These exact types count as unavailable, so bRet stays False.
                Case VariantType.Empty, VariantType.Null, VariantType.Array, VariantType.Object
                Case Else
                    Select Case VarType_m_vntRawData
                        Case VariantType.String
                            VarType_RawData = VarType_m_vntRawData
                        Case Else
                            ' Non-string values must be indexable with at least one element. A
                            ' scalar such as an Integer, or an empty array, throws here because
                            ' this getter has no error handler.
                            VarType_RawData = VarType(m_vntRawData(0))
                    End Select
                    Select Case VarType_RawData
                        ' An element 0 that is itself empty, null or an array means no usable
                        ' data.
                        Case VariantType.Empty, VariantType.Null, VariantType.Array
                        Case Else
                            bRet = True
                    End Select
            End Select
            IsAvailableRawData = bRet

        End Get

    End Property

    Public Property RawData() As Object
        Get
            If IsAvailableRawData Then
                ' A string is returned whole, and DataSize is ignored.
                If VarType(m_vntRawData) = VariantType.String Then
                    RawData = m_vntRawData
                Else
                    ' DataSize is parsed as a number and used as a one-based position. For
                    ' example, DataSize "4" returns element 3, the last of a four-element block. A
                    ' non-numeric DataSize makes CDbl throw.
                    RawData = m_vntRawData(CDbl(DataSize) - 1)
                End If
            Else
                ' Nothing signals that no usable raw data is stored.
                RawData = Nothing
            End If
        End Get
        Set(ByVal Value As Object)
            ' The value is stored without checks, and availability is judged only when read.
            m_vntRawData = Value
        End Set
    End Property

    Public Property ConvertValue() As Object
        Get
            ConvertValue = m_vntConvertValue
        End Get
        Set(ByVal Value As Object)
            m_vntConvertValue = Value
        End Set
    End Property
End Class
