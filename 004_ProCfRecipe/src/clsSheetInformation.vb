''' <summary>
''' Represents one sheet under a machine in the node tree and lists the symbols it contains. The
''' parent machine, reached through _INPXNode, supplies the key prefix and the node and machine
''' names. A sheet with no parent returns empty names and its bare name as key. GetChiledNodeInfo
''' first asks the library for the member count, then fetches that many symbol records. It wraps
''' each child in a clsSymbolInformation whose parent is this sheet.
''' </summary>
Friend Class clsSheetInformation
    Implements _INPXNode

    Private m_cMachine As clsMachineInformation
    Private m_sName As String
    Private m_bKind As Byte

    Public Property Parent() As Object
        Get
            Return m_cMachine
        End Get
        Set(ByVal Value As Object)
            ' Any value that is not a clsMachineInformation clears the parent, which makes the
            ' sheet act as a root for Key and the name lookups.
            If TypeOf Value Is clsMachineInformation Then
                m_cMachine = CType(Value, clsMachineInformation)
            Else
                m_cMachine = Nothing
            End If
        End Set
    End Property

    Public Property Name() As String
        Get
            Return m_sName
        End Get
        Set(ByVal Value As String)
            m_sName = Value
        End Set
    End Property

    Public Property Kind() As Byte
        Get
            Kind = m_bKind
        End Get
        Set(ByVal Value As Byte)
            m_bKind = Value
        End Set
    End Property

    Private ReadOnly Property INPXNode_DisplayString() As String Implements _INPXNode.DisplayString
        Get
            Return m_sName
        End Get
    End Property

    Private ReadOnly Property INPXNode_ImageIndex() As INPXNode.NodeImageIndex Implements _INPXNode.ImageIndex
        Get
            Return INPXNode.NodeImageIndex.Sheet
        End Get
    End Property

    ''' <summary>
    ''' Joins the parent key and the sheet name with a dot, so a parent key "M1" and sheet "S" give
    ''' "M1.S".
    ''' </summary>
    Private ReadOnly Property INPXNode_Key() As String Implements _INPXNode.Key
        Get
            If m_cMachine Is Nothing Then
                Return m_sName
            Else
                Dim inp As _INPXNode = CType(m_cMachine, _INPXNode)
                Return inp.Key + "." + m_sName
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the library's member count plus one, the number of records the symbol buffer must
    ''' hold. On a library error the function returns 0, so no records are requested.
    ''' </summary>
    Private Function GetSymbolCount() As Integer
        Dim ErrorCode As Integer
        Dim SymbolCount As Integer
        Dim MachineName As String

        MachineName = INPXNode_GetNodeMachineName()

        ErrorCode = modProEasy.GetCountOfSymbolMember(MachineName, m_sName, SymbolCount)
        If ErrorCode = 0 Then
            GetSymbolCount = SymbolCount + 1
        End If

    End Function

    ''' <summary>
    ''' The result has one slot more than the number of children: slot 0 stays Nothing and slot i is
    ''' built from record i, so record 0 never becomes a child. For example, a reported count of 4
    ''' drops to 3, giving a four-slot array with slots 1 to 3 filled.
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
            ' The ChiledNodeCount reported here, not SymbolCount, decides how many children are
            ' built below.
            ErrorCode = modProEasy.GetSymbolInformation(INPXNode_GetNodeMachineName(), m_sName, SymbolCount, SearchName.Value, SymbolInfo(0), ChiledNodeCount)
        End If

        If ChiledNodeCount > 0 Then ChiledNodeCount = ChiledNodeCount - 1
        ReDim ObjectInfos(ChiledNodeCount)

        For i = 1 To ChiledNodeCount
            ReDim Preserve SymbolInfo(ChiledNodeCount)
            ObjectInfos(i) = New clsSymbolInformation
            ObjectInfos(i).Parent = Me
            ObjectInfos(i).Name = GetStringtoBytes(SymbolInfo(i).m_sSymbolName)
            ObjectInfos(i).DeviceAddress = GetStringtoBytes(SymbolInfo(i).m_sDeviceAddress)
            ObjectInfos(i).AppKind = SymbolInfo(i).m_wAppKind
            ObjectInfos(i).DataCount = SymbolInfo(i).m_wDataCount
            ObjectInfos(i).SizeOf = SymbolInfo(i).m_dwSizeOf
        Next i

        INPXNode_GetChiledNodeInfo = CType(ObjectInfos.Clone, Object())
    End Function

    Private Function INPXNode_GetNodeName() As String Implements _INPXNode.GetNodeName
        Dim Ret As String = ""
        If m_cMachine Is Nothing Then
            'sheet node
        Else
            Dim inp As _INPXNode = CType(m_cMachine, _INPXNode)
            Ret = inp.GetNodeName
        End If
        Return Ret
    End Function

    Private Function INPXNode_GetMachineName() As String Implements _INPXNode.GetMachineName
        Dim Ret As String = ""
        If m_cMachine Is Nothing Then
            'sheet node
        Else
            Dim inp As _INPXNode = CType(m_cMachine, _INPXNode)
            Ret = inp.GetMachineName()
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' The machine name comes from up the parent chain. GetSymbolCount and GetChiledNodeInfo pass
    ''' it to the library together with the sheet name.
    ''' </summary>
    Private Function INPXNode_GetNodeMachineName() As String Implements _INPXNode.GetNodeMachineName
        Dim Ret As String = ""
        If m_cMachine Is Nothing Then
            'sheet node
        Else
            Dim inp As _INPXNode = CType(m_cMachine, _INPXNode)
            Ret = inp.GetNodeMachineName()
        End If
        Return Ret
    End Function

    ''' <summary>
    ''' The sheet name starts the dotted symbol path that child symbols extend.
    ''' </summary>
    Private Function INPXNode_GetSymbolName() As String Implements _INPXNode.GetSymbolName
        Return m_sName
    End Function

End Class
