' Represents a machine beneath a station in a node tree by implementing _INPXNode, linked to its
' parent clsNodeInformation through Parent. Its key and combined names prefix the parent's values
' with a dot, and without a parent they fall back to the machine's own name. GetChiledNodeInfo
' asks modProEasyUnDoc for the machine's local symbol sheets and wraps each in a
' clsSheetInformation whose Parent is this machine.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class clsMachineInformation
	Implements _INPXNode
	'NPXNode ノード情報変数
	Private m_cNode As clsNodeInformation
	Private m_sName As String   'マシン名
	Private m_sProtocolName As String   'プロトコル名
	
	Public Property Parent() As Object Implements _INPXNode.Parent
		Get
			Parent = m_cNode
		End Get
		Set(ByVal Value As Object)
			' Any value other than a clsNodeInformation, Nothing included, clears the parent. That
			' switches Key, GetNodeName and GetChiledNodeInfo to their parentless results.
			If TypeOf Value Is clsNodeInformation Then
				m_cNode = Value
			Else
				m_cNode = Nothing
			End If
		End Set
	End Property
	
	Public Property Name() As String
		Get
			Name = m_sName
		End Get
		Set(ByVal Value As String)
			m_sName = Value
		End Set
	End Property
	
	Public Property ProtocolName() As String
		Get
			ProtocolName = m_sProtocolName
		End Get
		Set(ByVal Value As String)
			m_sProtocolName = Value
		End Set
	End Property

	'マシン名＋プロトコル名を返す
	Private ReadOnly Property _INPXNode_DisplayString() As String Implements _INPXNode.DisplayString
		Get
			' For example, name "M1" and protocol "P" give "M1 P".
			_INPXNode_DisplayString = m_sName & " " & m_sProtocolName
		End Get
	End Property

	Private ReadOnly Property _INPXNode_ImageIndex() As INPXNode.NodeImageIndex Implements _INPXNode.ImageIndex
		Get
			'マシン
			_INPXNode_ImageIndex = INPXNode.NodeImageIndex.Machine
		End Get
	End Property
	
	Private ReadOnly Property _INPXNode_Key() As String Implements _INPXNode.Key
		Get
			If m_cNode Is Nothing Then
				_INPXNode_Key = m_sName
			Else
				Dim cParentNode As _INPXNode = m_cNode
				' Example: parent key "K" and name "M1" give "K.M1"; the parent's Key may itself
				' be composite.
				_INPXNode_Key = cParentNode.Key & "." & m_sName
			End If
		End Get
	End Property
	
	''' <summary>
	''' Returns 0 when there is no parent or the count call reports nonzero, because the function
	''' result is then left at its default.
	''' </summary>
	Private Function GetCountOfSymbolSheet(ByVal eTypeOfTargetSheet As modProEasyUnDoc.E_eTypeOfTargetSheet) As Integer
		Dim iCount_Renamed As Integer
		Dim iRet As Integer

		If m_cNode Is Nothing Then
			Exit Function
		End If

		'シンボルシートの個数を取得する
		With m_cNode
            iRet = modProEasyUnDoc.NPX_GetCountOfSymbolSheet(.Name, m_sName, eTypeOfTargetSheet, iCount_Renamed)
            If iRet = 0 Then
                GetCountOfSymbolSheet = iCount_Renamed
            End If
        End With
	End Function
	
	'更新用
	'シンボルシート情報を返す()
	Private Function _INPXNode_GetChiledNodeInfo() As Object() Implements _INPXNode.GetChiledNodeInfo
		Dim iRet As Integer
		' Index 0 of the returned array stays Nothing and the sheets occupy 1 to N. With no parent
		' the result is a one-element array holding Nothing.
		Dim vaSheetInfo(-1) As modProEasyUnDoc.NPX_SymbolSheetInformation
		vaSheetInfo.Initialize()
		Dim vaChildNodeInfo(0) As Object
		Dim iCount, lpiSymbolSheetNo As Integer
		
		If m_cNode Is Nothing Then
			ReDim vaSheetInfo(0)
		Else
			Dim eTypeOfTargetSheet As modProEasyUnDoc.E_eTypeOfTargetSheet
			eTypeOfTargetSheet = modProEasyUnDoc.E_eTypeOfTargetSheet.E_eTypeOfTargetSheet_Local
			
			'シンボルシートの個数を取得する
			iCount = GetCountOfSymbolSheet(eTypeOfTargetSheet)
			Dim i As Integer
			If iCount > 0 Then
                ' The count sizes a zero-based buffer that NPX_GetSymbolSheetInfo fills from
                ' element 0, passed by its first element. lpiSymbolSheetNo receives how many
                ' sheets it returned.
                ReDim vaSheetInfo(iCount - 1)

                With m_cNode
                    iRet = modProEasyUnDoc.NPX_GetSymbolSheetInfo(.Name, m_sName, eTypeOfTargetSheet, 0, iCount, vaSheetInfo(0), lpiSymbolSheetNo)
                End With
            End If

            ' When the count is zero the call is skipped, lpiSymbolSheetNo stays 0, and the array
            ' holds only its empty element 0.
            ReDim vaChildNodeInfo(lpiSymbolSheetNo)

            If lpiSymbolSheetNo > 0 Then
                For i = 1 To lpiSymbolSheetNo
                    vaChildNodeInfo(i) = New clsSheetInformation
                    vaChildNodeInfo(i).Parent = Me
                    ' Buffer element i-1 becomes child i, and its name is converted from the byte
                    ' field by GetStringtoBytes.
                    vaChildNodeInfo(i).Name = GetStringtoBytes(vaSheetInfo(i - 1).m_staSymbolSheetName)

                    vaChildNodeInfo(i).Kind = vaSheetInfo(i - 1).m_bSheetKind
                Next i
            End If
		End If
		
		_INPXNode_GetChiledNodeInfo = VB6.CopyArray(vaChildNodeInfo)
	End Function

	Private Function _INPXNode_GetNodeName() As String Implements _INPXNode.GetNodeName
		Dim sNodeName As String = ""
		If m_cNode Is Nothing Then
		Else
			Dim cParentNode As _INPXNode = m_cNode
			sNodeName = cParentNode.GetNodeName()
		End If
		_INPXNode_GetNodeName = sNodeName
	End Function

	Private Function _INPXNode_GetMachineName() As String Implements _INPXNode.GetMachineName
		_INPXNode_GetMachineName = m_sName
	End Function

	Private Function _INPXNode_GetNodeMachineName() As String Implements _INPXNode.GetNodeMachineName
		Dim sTmp As String

		sTmp = _INPXNode_GetNodeName()
		' Gives "Node.Machine", or only the machine name when there is no parent or the parent's
		' node name is empty.
		If sTmp <> vbNullString Then
			_INPXNode_GetNodeMachineName = sTmp & "." & _INPXNode_GetMachineName()
		Else
			_INPXNode_GetNodeMachineName = _INPXNode_GetMachineName()
		End If
	End Function
	
	Private Function _INPXNode_GetSymbolName() As String Implements _INPXNode.GetSymbolName
		_INPXNode_GetSymbolName = "" ' ルートノードの時のみ有効なメソッドのためブランク文字列とする
	End Function

End Class
