' Represents one sheet as a node in a tree of _INPXNode objects whose parent is a
' clsMachineInformation. Key and the name queries walk up to the machine. GetChiledNodeInfo asks
' modProEasy for the sheet's symbol members and wraps each one in a clsSymbolInformation whose
' Parent is this sheet. Parent must be set before children are requested, because the machine name
' passed to modProEasy comes from it.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Friend Class clsSheetInformation
	Implements _INPXNode

	Private m_cMachine As clsMachineInformation
	Private m_sName As String
	Private m_bKind As Byte

	Public Property Parent() As Object Implements _INPXNode.Parent
		Get
			Parent = m_cMachine
		End Get
		Set(ByVal Value As Object)
			' A value of any other type clears the parent, so the name queries then return "".
			If TypeOf Value Is clsMachineInformation Then
				m_cMachine = Value
			Else
				m_cMachine = Nothing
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
			INPXNode_DisplayString = m_sName
		End Get
	End Property

	Private ReadOnly Property INPXNode_ImageIndex() As INPXNode.NodeImageIndex Implements _INPXNode.ImageIndex
		Get
			INPXNode_ImageIndex = INPXNode.NodeImageIndex.Sheet
		End Get
	End Property

	Private ReadOnly Property INPXNode_Key() As String Implements _INPXNode.Key
		Get
			' Builds a dotted key; for example, machine key "M" and sheet "S1" give "M.S1".
			' Without a parent the key is just the sheet name.
			If m_cMachine Is Nothing Then
				Return m_sName
			Else
				Dim objNode As _INPXNode = m_cMachine
				Return objNode.Key & "." & m_sName
			End If
		End Get
	End Property

	Private Function GetSymbolCount() As Integer
		Dim lCount As Integer
		Dim lResult As Integer
		Dim lMemberCount As Integer

		lResult = modProEasy.GetCountOfSymbolMember(INPXNode_GetNodeMachineName(), m_sName, lMemberCount)
		' A nonzero result leaves the count at 0, which skips the query in GetChiledNodeInfo. On
		' success the count is one larger than the member count.
		If lResult = 0 Then lCount = lMemberCount + 1
		Return lCount
	End Function

	Private Function INPXNode_GetChiledNodeInfo() As Object() Implements _INPXNode.GetChiledNodeInfo
		Dim lResult As Integer
		Dim tSymbolInfo(0) As modProEasy.SymbolInformation
		Dim oNodes() As Object
		Dim lSymbolCount As Integer = GetSymbolCount()
		Dim lInfoCount As Integer
		Dim sBuffer As New VB6.FixedLengthString(64)
		Dim i As Integer

		If lSymbolCount > 0 Then
			' The array is sized to the slot count, giving indexes 0..lSymbolCount-1 for
			' modProEasy to fill.
			ReDim tSymbolInfo(lSymbolCount - 1)
			lResult = modProEasy.GetSymbolInformation(INPXNode_GetNodeMachineName(), m_sName, lSymbolCount, sBuffer.Value, tSymbolInfo, lInfoCount)
		End If

		' Entry 0 is not turned into a child. For example, 4 returned entries give oNodes(0..3)
		' with children built from entries 1..3, and oNodes(0) left as Nothing.
		If lInfoCount > 0 Then lInfoCount = lInfoCount - 1
		ReDim oNodes(lInfoCount)
		For i = 1 To lInfoCount
			oNodes(i) = New clsSymbolInformation
			oNodes(i).Parent = Me
			oNodes(i).Name = modUtility.GetStringtoBytes(tSymbolInfo(i).m_sSymbolName)
			oNodes(i).DeviceAddress = modUtility.GetStringtoBytes(tSymbolInfo(i).m_sDeviceAddress)
			' Only the low 16 bits of the returned kind are kept before storing it as easyAppKind.
			oNodes(i).AppKind = tSymbolInfo(i).m_wAppKind And &HFFFF
			oNodes(i).DataCount = tSymbolInfo(i).m_wDataCount
			oNodes(i).SizeOf = tSymbolInfo(i).m_dwSizeOf
		Next i

		Return CType(VB6.CopyArray(oNodes), Object())
	End Function

	Private Function INPXNode_GetNodeName() As String Implements _INPXNode.GetNodeName
		Dim sName As String = ""
		If m_cMachine Is Nothing Then
		Else
			Dim objNode As _INPXNode = m_cMachine
			sName = objNode.GetNodeName()
		End If
		Return sName
	End Function

	Private Function INPXNode_GetMachineName() As String Implements _INPXNode.GetMachineName
		Dim sName As String = ""
		If m_cMachine Is Nothing Then
		Else
			Dim objNode As _INPXNode = m_cMachine
			sName = objNode.GetMachineName()
		End If
		Return sName
	End Function

	Private Function INPXNode_GetNodeMachineName() As String Implements _INPXNode.GetNodeMachineName
		Dim sName As String = ""
		If m_cMachine Is Nothing Then
		Else
			Dim objNode As _INPXNode = m_cMachine
			sName = objNode.GetNodeMachineName()
		End If
		Return sName
	End Function

	''' <summary>
	''' The sheet name is the root of the dotted symbol paths that child symbols extend.
	''' </summary>
	Private Function INPXNode_GetSymbolName() As String Implements _INPXNode.GetSymbolName
		Return m_sName
	End Function

End Class
