''' <summary>
''' Represents one symbol in the node tree, which may hold one value, an array, or member symbols of
''' its own. Its parent is a sheet or another symbol. Names, key and the library lookup path are
''' built by walking up that chain through _INPXNode. DataCount and Index stay consistent: Index is
''' NOT_ARRAY unless DataCount is above 1, and then it stays within 0 to DataCount - 1.
''' GetChiledNodeInfo lists members the same way the sheet does, building further
''' clsSymbolInformation children with this symbol as parent.
''' </summary>
Friend Class clsSymbolInformation
    Implements _INPXNode

    ''' <summary>
    ''' Index value used whenever DataCount is 1 or less.
    ''' </summary>
    Private Const NOT_ARRAY As Int16 = -1

    Public Enum easyAppKind
        easyNULL = &H0
        easyBit = &H1
        easySignedWord = &H2
        easyUnsignedWord = &H3
        easyHexWord = &H4
        easyBCDWord = &H5
        easySignedDWord = &H6
        easyUnsignedDWord = &H7
        easyHexDWord = &H8
        easyBCDDWord = &H9
        easyFloat = &HA
        easyReal = &HB
        easyStr = &HC
        easyBOOL = &H201
        easygroup = &HFFFF8000
        easySymbolSheet = &HFFFF9000
    End Enum

    Private m_oParent As Object

    Private m_iAppKind As easyAppKind
    Private m_iDataCount As Int16
    Private m_iIndex As Int16
    Private m_lSizeOf As Int32

    Private m_sSymbolName As String
    Private m_sDeviceAddress As String

    Public Property Parent() As Object
        Get
            Return m_oParent
        End Get
        Set(ByVal Value As Object)
            ' Any other type clears the parent, so Key falls back to the bare name and the name
            ' lookups return empty strings.
            If TypeOf Value Is clsSheetInformation Or TypeOf Value Is clsSymbolInformation Then
                m_oParent = Value
            Else
                m_oParent = Nothing
            End If
        End Set
    End Property

    Public Property AppKind() As easyAppKind
        Get
            Return m_iAppKind
        End Get
        Set(ByVal Value As easyAppKind)
            m_iAppKind = Value
        End Set
    End Property

    ''' <summary>
    ''' The field is stored before Index is touched because the Index setter reads DataCount. For
    ''' example, with Index 7 and a new DataCount of 5, Index becomes 4, and going from NOT_ARRAY to
    ''' a count of 5 sets Index to 0.
    ''' </summary>
    Public Property DataCount() As Int16
        Get
            Return m_iDataCount
        End Get
        Set(ByVal Value As Int16)
            m_iDataCount = Value
            If Value > 1 Then
                If Index = NOT_ARRAY Then
                    Index = 0
                ElseIf Value <= Index Then
                    Index = CType(Value - 1, Int16)
                End If
            Else
                Index = NOT_ARRAY
            End If
        End Set
    End Property

    ''' <summary>
    ''' Clamps the requested value against DataCount. With DataCount 5, a value of 9 gives 4 and -3
    ''' gives 0, and any value gives NOT_ARRAY when DataCount is 1 or less.
    ''' </summary>
    Public Property Index() As Int16
        Get
            Return m_iIndex
        End Get
        Set(ByVal Value As Int16)
            If DataCount <= 1 Then
                m_iIndex = NOT_ARRAY
            ElseIf DataCount <= Value Then
                m_iIndex = CType(DataCount - 1, Int16)
            ElseIf Value < 0 Then
                m_iIndex = 0
            Else
                m_iIndex = Value
            End If
        End Set
    End Property

    Public Property SizeOf() As Int32
        Get
            Return m_lSizeOf
        End Get
        Set(ByVal Value As Int32)
            m_lSizeOf = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_sSymbolName
        End Get
        Set(ByVal Value As String)
            m_sSymbolName = Value
        End Set
    End Property

    Public Property DeviceAddress() As String
        Get
            Return m_sDeviceAddress
        End Get
        Set(ByVal Value As String)
            m_sDeviceAddress = Value
        End Set
    End Property

    Private ReadOnly Property INPXNode_DisplayString() As String Implements _INPXNode.DisplayString
        Get
            Return m_sSymbolName
        End Get
    End Property

    Private ReadOnly Property INPXNode_ImageIndex() As INPXNode.NodeImageIndex Implements _INPXNode.ImageIndex
        Get
            Return INPXNode.NodeImageIndex.TreeLine
        End Get
    End Property

    ''' <summary>
    ''' Joins the parent key and the symbol name with a dot, so symbol A under a sheet keyed "M1.S"
    ''' gets "M1.S.A".
    ''' </summary>
    Private ReadOnly Property INPXNode_Key() As String Implements _INPXNode.Key
        Get
            If m_oParent Is Nothing Then
                Return m_sSymbolName
            Else
                Dim inp As _INPXNode = CType(m_oParent, _INPXNode)
                Return inp.Key + "." + m_sSymbolName
            End If
        End Get
    End Property

    ''' <summary>
    ''' Looks up members by the dotted path from GetSymbolName, not the bare name. Returns member
    ''' count plus one, or 0 when the library reports an error.
    ''' </summary>
    Private Function GetSymbolCount() As Integer
        Dim ErrorCode As Integer
        Dim SymbolCount As Integer

        Dim MachineName As String
        MachineName = INPXNode_GetNodeMachineName()

        Dim SymbolName As String
        SymbolName = INPXNode_GetSymbolName()

        ErrorCode = modProEasy.GetCountOfSymbolMember(MachineName, SymbolName, SymbolCount)
        If ErrorCode = 0 Then
            GetSymbolCount = SymbolCount + 1
        End If

    End Function

    ''' <summary>
    ''' Called from the constructor so a new symbol starts as a non-array. Setting the field
    ''' directly bypasses the Index setter, which would read DataCount.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()

        m_iIndex = NOT_ARRAY

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Uses the same layout as the sheet's list: the reported count is reduced by one, slot 0 stays
    ''' Nothing and slot i comes from record i. The record array is resized to the child count
    ''' before the loop, so every index the loop uses exists.
    ''' </summary>
    Private Function INPXNode_GetChiledNodeInfo() As Object() Implements _INPXNode.GetChiledNodeInfo
        Dim SymbolInfo() As modProEasy.SymbolInformation
        Dim ObjectInfos() As Object
        Dim ChiledNodeCount As Integer
        Dim ErrorCode As Integer
        Dim i As Integer
        Dim SymbolCount As Integer
        Dim SearchName As New Compatibility.VB6.FixedLengthString(64)

        SymbolCount = GetSymbolCount()

        If SymbolCount > 0 Then
            ReDim SymbolInfo(SymbolCount - 1)
            ErrorCode = modProEasy.GetSymbolInformation(INPXNode_GetNodeMachineName(), INPXNode_GetSymbolName(), SymbolCount, SearchName.Value, SymbolInfo(0), ChiledNodeCount)
        End If

        If ChiledNodeCount > 0 Then ChiledNodeCount = ChiledNodeCount - 1
        ReDim Preserve SymbolInfo(ChiledNodeCount)
        ReDim ObjectInfos(ChiledNodeCount)
        For i = 1 To ChiledNodeCount
            ObjectInfos(i) = New clsSymbolInformation
            ObjectInfos(i).Parent = Me
            ObjectInfos(i).Name = GetStringtoBytes(SymbolInfo(i).m_sSymbolName)
            ObjectInfos(i).DeviceAddress = GetStringtoBytes(SymbolInfo(i).m_sDeviceAddress)
            ObjectInfos(i).AppKind = SymbolInfo(i).m_wAppKind
            ' Setting DataCount on the new child also sets its Index through the clamping rules
            ' above.
            ObjectInfos(i).DataCount = SymbolInfo(i).m_wDataCount
            ObjectInfos(i).SizeOf = SymbolInfo(i).m_dwSizeOf
        Next i

        INPXNode_GetChiledNodeInfo = CType(ObjectInfos.Clone, Object())

    End Function

    Private Function INPXNode_GetNodeName() As String Implements _INPXNode.GetNodeName
        Dim Ret As String = ""
        If m_oParent Is Nothing Then
        Else
            Dim inp As _INPXNode = CType(m_oParent, _INPXNode)
            Ret = inp.GetNodeName
        End If
        Return Ret
    End Function

    Private Function INPXNode_GetMachineName() As String Implements _INPXNode.GetMachineName
        Dim Ret As String = ""
        If m_oParent Is Nothing Then
        Else
            Dim inp As _INPXNode = CType(m_oParent, _INPXNode)
            Ret = inp.GetMachineName()
        End If
        Return Ret
    End Function

    Private Function INPXNode_GetNodeMachineName() As String Implements _INPXNode.GetNodeMachineName
        Dim Ret As String = ""
        If m_oParent Is Nothing Then
        Else
            Dim inp As _INPXNode = CType(m_oParent, _INPXNode)
            Ret = inp.GetNodeMachineName()
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' Builds the dotted path the library uses to find this symbol: the parent's path, a dot, then
    ''' this name. So A under sheet S gives "S.A", and its member B gives "S.A.B". Without a parent
    ''' the result is an empty string, not the bare name.
    ''' </summary>
    Private Function INPXNode_GetSymbolName() As String Implements _INPXNode.GetSymbolName
        Dim Ret As String = ""
        If m_oParent Is Nothing Then
        Else
            Dim inp As _INPXNode = CType(m_oParent, _INPXNode)
            Ret = inp.GetSymbolName() + "." + m_sSymbolName
        End If
        Return Ret
    End Function

End Class
