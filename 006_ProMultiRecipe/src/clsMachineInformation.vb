''' <summary>
''' Represents one machine under a node in the _INPXNode tree, holding its name and protocol driver
''' name. Its parent must be a clsNodeInformation. That parent's Name is passed with this machine's
''' name to the interface calls that count and fetch local symbol sheets, and GetChiledNodeInfo
''' turns the fetched sheets into clsSheetInformation children. Key and the node-and-machine name
''' prefix the parent's values, so Parent must be set before they are read.
''' </summary>
Friend Class clsMachineInformation
    Implements _INPXNode
    Private m_cNode As clsNodeInformation
    Private m_sName As String
    Private m_sProtocolName As String

    Public Property Parent() As Object Implements _INPXNode.Parent
        Get
            Return m_cNode
        End Get
        Set(ByVal Value As Object)
            ' Any value that isn't a clsNodeInformation, Nothing included, clears the parent, and
            ' key, name and sheet lookups then fall back to machine-only results.
            If TypeOf Value Is clsNodeInformation Then
                m_cNode = Value
            Else
                m_cNode = Nothing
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
    Public Property ProtocolName() As String
        Get
            Return m_sProtocolName
        End Get
        Set(ByVal Value As String)
            m_sProtocolName = Value
        End Set
    End Property

    Private ReadOnly Property INPXNode_DisplayString() As String Implements _INPXNode.DisplayString
        Get
            ' The two parts are joined with one space, so machine "M1" on protocol "P" shows "M1
            ' P".
            Return m_sName + " " + m_sProtocolName
        End Get
    End Property
    Private ReadOnly Property INPXNode_ImageIndex() As INPXNode.NodeImageIndex Implements _INPXNode.ImageIndex
        Get
            Return INPXNode.NodeImageIndex.Machine
        End Get
    End Property
    Private ReadOnly Property INPXNode_Key() As String Implements _INPXNode.Key
        Get
            ' Without a parent the key is the machine name alone; with one it extends the parent's
            ' key, e.g. node "N1" and machine "M1" give "N1.M1".
            If m_cNode Is Nothing Then
                Return m_sName
            Else
                With CType(m_cNode, _INPXNode)
                    Return (.Key & "." & m_sName)
                End With
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns 0 when there is no parent or when the call reports a nonzero code, because the
    ''' result is assigned only on success.
    ''' </summary>
    Private Function GetCountOfSymbolSheet(ByVal eTypeOfTargetSheet As modProEasyUnDoc.E_eTypeOfTargetSheet) As Integer
        Dim lngRetc As Integer
        Dim lwNbrOfSymbolDoc As Integer
        If m_cNode Is Nothing Then Return 0

        With m_cNode
            lngRetc = modProEasyUnDoc.NPX_GetCountOfSymbolSheet(.Name, m_sName, eTypeOfTargetSheet, lwNbrOfSymbolDoc)
        End With

        If lngRetc = 0 Then GetCountOfSymbolSheet = lwNbrOfSymbolDoc
    End Function


    Private Function INPXNode_GetChiledNodeInfo() As Object() Implements _INPXNode.GetChiledNodeInfo
        Dim aInfos() As modProEasyUnDoc.NPX_SymbolSheetInformation
        Dim aNewInfos() As Object = New Object(0) {}
        Dim lngRetc As Integer
        Dim i As Integer
        Dim lwGottenCount As Integer
        Dim lngTotal As Integer
        If m_cNode Is Nothing Then
            ReDim aInfos(0)
        Else
            Dim eTargetSheet As modProEasyUnDoc.E_eTypeOfTargetSheet = modProEasyUnDoc.E_eTypeOfTargetSheet.E_eTypeOfTargetSheet_Local
            ' Only local sheets are counted and fetched, and the same target is passed to both
            ' calls so the count matches the list.
            lngTotal = GetCountOfSymbolSheet(eTargetSheet)
            If lngTotal > 0 Then
                ReDim aInfos(lngTotal - 1)
                With m_cNode
                    lngRetc = modProEasyUnDoc.NPX_GetSymbolSheetInfo(.Name, m_sName, eTargetSheet, 0, lngTotal, aInfos, lwGottenCount)
                End With
            End If

            ' The result is one slot longer than the fetched count and slot 0 stays Nothing, so
            ' children run from index 1.
            ReDim aNewInfos(lwGottenCount)
            If lwGottenCount > 0 Then
                ' Trims the buffer to the records actually returned, e.g. 5 counted but 3 returned
                ' leaves indices 0 to 2.
                ReDim Preserve aInfos(lwGottenCount - 1)
                For i = 1 To lwGottenCount
                    aNewInfos(i) = New clsSheetInformation
                    aNewInfos(i).Parent = Me
                    aNewInfos(i).Name = GetStringtoBytes(aInfos(i - 1).m_staSymbolSheetName)
                    aNewInfos(i).Kind = aInfos(i - 1).m_bSheetKind
                Next
            End If
        End If

        Return aNewInfos
    End Function
    Private Function INPXNode_GetNodeName() As String Implements _INPXNode.GetNodeName
        Dim sNodeName As String
        sNodeName = ""
        If m_cNode Is Nothing Then
            sNodeName = ""
        Else
            With CType(m_cNode, _INPXNode)
                sNodeName = .GetNodeName
            End With
        End If
        Return sNodeName
    End Function
    Private Function INPXNode_GetMachineName() As String Implements _INPXNode.GetMachineName
        Return m_sName
    End Function
    Private Function INPXNode_GetNodeMachineName() As String Implements _INPXNode.GetNodeMachineName
        Dim strNode As String
        strNode = INPXNode_GetNodeName()
        ' An empty node name yields the machine name alone rather than a leading dot.
        If strNode = vbNullString Then
            Return INPXNode_GetMachineName()
        Else
            Return strNode + "." + INPXNode_GetMachineName()
        End If
    End Function

    Private Function INPXNode_GetSymbolName() As String Implements _INPXNode.GetSymbolName
        Return ""
    End Function
End Class
