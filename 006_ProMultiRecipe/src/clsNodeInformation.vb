''' <summary>
''' Represents a node at the root of the _INPXNode tree. Parent always reads Nothing, and its setter
''' discards the value. GetChiledNodeInfo asks the interface for up to MachineCount machines on this
''' node and builds a clsMachineInformation for each, with this node as parent. It also looks up
''' each machine's protocol driver name. Key and GetNodeName return the node name, so the machines'
''' keys and combined names extend it.
''' </summary>
Friend Class clsNodeInformation
    Implements _INPXNode
    Private m_dwIPAdr As Integer
    Private m_wLocalNumbr As Short
    Private m_bNodeType As Byte
    Private m_sName As String
    Private m_iMachineCount As Integer

    Public Property Parent() As Object Implements _INPXNode.Parent
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Object)
        End Set
    End Property

    Public Property IPAddress() As Integer
        Get
            Return m_dwIPAdr
        End Get
        Set(ByVal Value As Integer)
            m_dwIPAdr = Value
        End Set
    End Property
    Public Property LocalNumber() As Short
        Get
            Return m_wLocalNumbr
        End Get
        Set(ByVal Value As Short)
            m_wLocalNumbr = Value
        End Set
    End Property
    Public Property NodeType() As modProEasyUnDoc.ProEasyNodeType
        Get
            ' Stored as a byte and cast back, so a byte matching no enum member comes back unnamed
            ' and maps to the None image below.
            Return CType(m_bNodeType, modProEasyUnDoc.ProEasyNodeType)
        End Get
        Set(ByVal Value As modProEasyUnDoc.ProEasyNodeType)
            m_bNodeType = Value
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
    Public Property MachineCount() As Integer
        Get
            Return m_iMachineCount
        End Get
        Set(ByVal Value As Integer)
            m_iMachineCount = Value
        End Set
    End Property
    Private ReadOnly Property INPXNode_DisplayString() As String Implements _INPXNode.DisplayString
        Get
            Return Name
        End Get
    End Property

    Private ReadOnly Property INPXNode_ImageIndex() As INPXNode.NodeImageIndex Implements _INPXNode.ImageIndex
        Get
            Dim nImage As INPXNode.NodeImageIndex
            ' Server, AGP and GP nodes get their own images; any other type gets None.
            Select Case NodeType
                Case modProEasyUnDoc.ProEasyNodeType.NPX_NodeType_ProServer
                    nImage = INPXNode.NodeImageIndex.ProServer
                Case modProEasyUnDoc.ProEasyNodeType.NPX_NodeType_AGP
                    nImage = INPXNode.NodeImageIndex.AGP
                Case modProEasyUnDoc.ProEasyNodeType.NPX_NodeType_GP
                    nImage = INPXNode.NodeImageIndex.GP
                Case Else
                    nImage = INPXNode.NodeImageIndex.None
            End Select
            Return nImage
        End Get
    End Property
    Private ReadOnly Property INPXNode_Key() As String Implements _INPXNode.Key
        Get
            Return Name
        End Get
    End Property
    ''' <summary>
    ''' Returns an empty string when the interface call reports a nonzero code.
    ''' </summary>
    Private Function GetProtocolDriverInfo(ByVal sNodeName As String, ByVal sMachineName As String) As String
        Dim sProtocolName As String
        Dim lngRetc As Integer
        Dim NewProtocolDriverInfo As modProEasyUnDoc.NPX_ProtoclDriverInformation
        sProtocolName = ""
        NewProtocolDriverInfo = New modProEasyUnDoc.NPX_ProtoclDriverInformation
        lngRetc = modProEasyUnDoc.NPX_GetProtoclDriverInfo(sNodeName, sMachineName, NewProtocolDriverInfo)
        If lngRetc = 0 Then
            sProtocolName = GetStringtoBytes(NewProtocolDriverInfo.m_staProtoclDriverName)
        End If
        GetProtocolDriverInfo = sProtocolName
    End Function

    Private Function INPXNode_GetChiledNodeInfo() As Object() Implements _INPXNode.GetChiledNodeInfo
        Dim aInfos() As modProEasyUnDoc.NPX_MachineInformation
        ' With MachineCount 0 this makes an empty buffer, and zero machines are requested.
        ReDim aInfos(MachineCount - 1)

        Dim lngRetc As Integer
        Dim lwGot As Integer
        lngRetc = modProEasyUnDoc.NPX_GetMachineInfoFromIndex(Name, 0, MachineCount, aInfos, lwGot)
        If lngRetc = 0 Then

            Dim aNewInfos() As Object
            ' Children start at index 1 with slot 0 left Nothing, e.g. lwGot = 2 gives three slots
            ' filled at 1 and 2.
            ReDim aNewInfos(lwGot)
            Dim i As Integer
            For i = 1 To lwGot
                Dim index As Integer = i - 1
                aNewInfos(i) = New clsMachineInformation
                ' Parent is set first so the machine's key becomes this node's name, a dot, and
                ' the machine name.
                aNewInfos(i).Parent = Me
                aNewInfos(i).Name = GetStringtoBytes(aInfos(index).m_staMachineName)
                ' One interface call per machine, passing this node's name and the machine name
                ' just read.
                aNewInfos(i).ProtocolName = GetProtocolDriverInfo(Name, aNewInfos(i).Name)
            Next
            Return aNewInfos
        Else
            ' On failure only one empty slot is returned, the same shape as a result with no
            ' machines.
            Return New Object(0) {}
        End If
    End Function

    Private Function INPXNode_GetNodeName() As String Implements _INPXNode.GetNodeName
        Return m_sName
    End Function
    Private Function INPXNode_GetMachineName() As String Implements _INPXNode.GetMachineName
        ' A node has no machine name, so its combined node-and-machine name is the node name
        ' alone.
        Return ""
    End Function
    Private Function INPXNode_GetNodeMachineName() As String Implements _INPXNode.GetNodeMachineName
        Return m_sName
    End Function

    Private Function INPXNode_GetSymbolName() As String Implements _INPXNode.GetSymbolName
        Return ""
    End Function
End Class
