' Represents one symbol node under a sheet or another symbol, holding its kind, element count,
' size and device address. It expands into member symbols the same way a sheet does. Index tracks
' a selected array element and is kept consistent with DataCount: it is NOT_ARRAY for scalars and
' otherwise clamped to 0..DataCount-1. Each symbol's GetSymbolName puts its parent's symbol name
' in front of its own, so it returns the full dotted path from the sheet.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Friend Class clsSymbolInformation
	Implements _INPXNode

	Public Enum easyAppKind As Integer
		easyNULL = 0
		easyBit = 1
		easySignedWord = 2
		easyUnsignedWord = 3
		easyHexWord = 4
		easyBCDWord = 5
		easySignedDWord = 6
		easyUnsignedDWord = 7
		easyHexDWord = 8
		easyBCDDWord = 9
		easyFloat = 10
		easyReal = 11
		easyStr = 12
		easyBOOL = 513
		easygroup = -32768
		easySymbolSheet = -28672
	End Enum

	''' <summary>
	''' Index value that marks a symbol with at most one element.
	''' </summary>
	Private Const NOT_ARRAY As Short = -1

	Private m_oParent As Object
	Private m_iAppKind As easyAppKind
	Private m_iDataCount As Short
	Private m_iIndex As Short
	Private m_lSizeOf As Integer
	Private m_sSymbolName As String
	Private m_sDeviceAddress As String

	Public Property Parent() As Object Implements _INPXNode.Parent
		Get
			Parent = m_oParent
		End Get
		Set(ByVal Value As Object)
			' Only a sheet or another symbol is accepted as parent; anything else clears it.
			If TypeOf Value Is clsSheetInformation Or TypeOf Value Is clsSymbolInformation Then
				m_oParent = Value
			Else
				m_oParent = Nothing
			End If
		End Set
	End Property

	Public Property AppKind() As easyAppKind
		Get
			AppKind = m_iAppKind
		End Get
		Set(ByVal Value As easyAppKind)
			m_iAppKind = Value
		End Set
	End Property

	Public Property DataCount() As Short
		Get
			DataCount = m_iDataCount
		End Get
		Set(ByVal Value As Short)
			' The count is stored first so the Index setter checks against the new value. For
			' example, with count 5 an Index of -1 becomes 0 and an Index of 7 becomes 4. A count
			' of 1 or less resets Index to NOT_ARRAY.
			m_iDataCount = Value
			If Value > 1 Then
				If Index = NOT_ARRAY Then
					Index = 0
				ElseIf Value <= Index Then
					Index = Value - 1
				End If
			Else
				Index = NOT_ARRAY
			End If
		End Set
	End Property

	Public Property Index() As Short
		Get
			Index = m_iIndex
		End Get
		Set(ByVal Value As Short)
			' Clamps the requested index; for example, with DataCount 3, a value of 5 becomes 2
			' and a value of -2 becomes 0.
			If DataCount <= 1 Then
				m_iIndex = NOT_ARRAY
			ElseIf DataCount <= Value Then
				m_iIndex = DataCount - 1
			ElseIf Value < 0 Then
				m_iIndex = 0
			Else
				m_iIndex = Value
			End If
		End Set
	End Property

	Public Property SizeOf() As Integer
		Get
			SizeOf = m_lSizeOf
		End Get
		Set(ByVal Value As Integer)
			m_lSizeOf = Value
		End Set
	End Property

	Public Property Name() As String
		Get
			Name = m_sSymbolName
		End Get
		Set(ByVal Value As String)
			m_sSymbolName = Value
		End Set
	End Property

	Public Property DeviceAddress() As String
		Get
			DeviceAddress = m_sDeviceAddress
		End Get
		Set(ByVal Value As String)
			m_sDeviceAddress = Value
		End Set
	End Property

	Private ReadOnly Property INPXNode_DisplayString() As String Implements _INPXNode.DisplayString
		Get
			INPXNode_DisplayString = m_sSymbolName
		End Get
	End Property

	Private ReadOnly Property INPXNode_ImageIndex() As INPXNode.NodeImageIndex Implements _INPXNode.ImageIndex
		Get
			INPXNode_ImageIndex = INPXNode.NodeImageIndex.TreeLine
		End Get
	End Property

	Private ReadOnly Property INPXNode_Key() As String Implements _INPXNode.Key
		Get
			If m_oParent Is Nothing Then
				Return m_sSymbolName
			Else
				Dim objNode As _INPXNode = m_oParent
				' Builds the dotted key by chaining up through the parents to the machine key.
				Return objNode.Key & "." & m_sSymbolName
			End If
		End Get
	End Property

	Private Function GetSymbolCount() As Integer
		Dim lCount As Integer
		Dim lResult As Integer
		Dim lMemberCount As Integer

		' Queries members by the full dotted symbol path, not just this symbol's own name.
		lResult = modProEasy.GetCountOfSymbolMember(INPXNode_GetNodeMachineName(), INPXNode_GetSymbolName(), lMemberCount)
		If lResult = 0 Then lCount = lMemberCount + 1
		Return lCount
	End Function

	Private Sub Class_Initialize_Renamed()
		' A new symbol starts as non-array, so the first DataCount above 1 sets Index to 0.
		m_iIndex = NOT_ARRAY
	End Sub

	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub

	Private Function INPXNode_GetChiledNodeInfo() As Object() Implements _INPXNode.GetChiledNodeInfo
		Dim lResult As Integer
		Dim tSymbolInfo(0) As modProEasy.SymbolInformation
		Dim oNodes() As Object
		Dim lSymbolCount As Integer = GetSymbolCount()
		Dim lInfoCount As Integer
		Dim sBuffer As New VB6.FixedLengthString(64)
		Dim i As Integer

		If lSymbolCount > 0 Then
			ReDim tSymbolInfo(lSymbolCount - 1)
			lResult = modProEasy.GetSymbolInformation(INPXNode_GetNodeMachineName(), INPXNode_GetSymbolName(), lSymbolCount, sBuffer.Value, tSymbolInfo, lInfoCount)
		End If

		' Skips entry 0 in the same way clsSheetInformation does, so oNodes(0) stays Nothing.
		If lInfoCount > 0 Then lInfoCount = lInfoCount - 1
		ReDim oNodes(lInfoCount)
		For i = 1 To lInfoCount
			oNodes(i) = New clsSymbolInformation
			oNodes(i).Parent = Me
			oNodes(i).Name = modUtility.GetStringtoBytes(tSymbolInfo(i).m_sSymbolName)
			oNodes(i).DeviceAddress = modUtility.GetStringtoBytes(tSymbolInfo(i).m_sDeviceAddress)
			oNodes(i).AppKind = tSymbolInfo(i).m_wAppKind And &HFFFF
			oNodes(i).DataCount = tSymbolInfo(i).m_wDataCount
			oNodes(i).SizeOf = tSymbolInfo(i).m_dwSizeOf
		Next i

		Return CType(VB6.CopyArray(oNodes), Object())
	End Function

	Private Function INPXNode_GetNodeName() As String Implements _INPXNode.GetNodeName
		Dim sName As String = ""
		If m_oParent Is Nothing Then
		Else
			Dim objNode As _INPXNode = m_oParent
			sName = objNode.GetNodeName()
		End If
		Return sName
	End Function

	Private Function INPXNode_GetMachineName() As String Implements _INPXNode.GetMachineName
		Dim sName As String = ""
		If m_oParent Is Nothing Then
		Else
			Dim objNode As _INPXNode = m_oParent
			sName = objNode.GetMachineName()
		End If
		Return sName
	End Function

	Private Function INPXNode_GetNodeMachineName() As String Implements _INPXNode.GetNodeMachineName
		Dim sName As String = ""
		If m_oParent Is Nothing Then
		Else
			Dim objNode As _INPXNode = m_oParent
			sName = objNode.GetNodeMachineName()
		End If
		Return sName
	End Function

	Private Function INPXNode_GetSymbolName() As String Implements _INPXNode.GetSymbolName
		Dim sName As String = ""
		' Without a parent the path is "". For example, sheet "S1", symbol "A" and member "B" give
		' "S1.A.B" for the member.
		If m_oParent Is Nothing Then
		Else
			Dim objNode As _INPXNode = m_oParent
			sName = objNode.GetSymbolName() & "." & m_sSymbolName
		End If
		Return sName
	End Function

End Class
