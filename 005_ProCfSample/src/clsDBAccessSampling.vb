Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' CF card version of the sampling DB class: holds the connection settings and the action's
''' identity, reads and writes the station settings in DBTableName (A_CfSamplingDataUpload) and
''' runs the collection of each station. The connection itself is owned by modDbAccess.
''' </summary>
Friend Class clsDBAccessSampling

	Public Property SQLServerName As String
	Public Property Attestation As Boolean
	Public Property UserName As String
	Public Property Password As String
	Public Property DatabaseName As String
	Public Property ConnectionTime As Integer
	Public Property RetryCount As Short
	Public Property SQLTimeout As Integer
	Public Property ActionId As String
	Public Property DBTableName As String
	Public Property TempFolderName As String
	Public Property ActionName As String
	Public Property ProServerHandle As Integer
	Public Property ApiName As String

	Private Const constActionLabel As String = "ActionID"
	Private Const constNodeLabel As String = "StationName"
	Private Const constGroupLabel As String = "GroupNo"
	Private Const constNodeTypeLabel As String = "NodeType"
	Private Const constSyncLabel As String = "Synchronize"
	Private Const constDeleteLabel As String = "DeleteCfFile"
	Private Const constDeleteDayLabel As String = "DeleteBeforeDay"
	Private Const constInsertTypeLabel As String = "InsertAsString"
	Private Const constTableUnitLabel As String = "TableUnit"
	Private Const constTableNameLabel As String = "TableName"

	Private modDbAccess As New modDbAccess

	''' <summary>
	''' Returns 0 when the connection opens, -1 otherwise. Any open connection is closed first.
	''' </summary>
	Public Function DbOpen() As Short
		Dim sMsg As String = ""
		DbOpen = -1
		Call DbClose()
		If modDbAccess.DbOpen(SQLServerName, Attestation, UserName, Password, DatabaseName, ConnectionTime, sMsg, SQLTimeout) = 0 Then
			DbOpen = 0
		End If
	End Function

	Public Sub DbClose()
		Call modDbAccess.DbClose()
	End Sub

	''' <summary>
	''' Replaces the action's rows by one row per checked station and group (group 0 for a GP,
	''' which has only its LOG folder). Returns 0, or -1 with the error set.
	''' </summary>
	Public Function SaveParameter(ByRef cNode() As clsNodeManagement) As Short
		Dim cTable As New clsA_Table
		Dim sMsg As String = ""
		Dim i As Integer
		Dim g As Short

		cTable.Con = modDbAccess.Con
		cTable.TableName = DBTableName
		cTable.Field(constActionLabel, True) = ActionId
		If cTable.DbDelete(sMsg, SQLTimeout) = -1 Then Return -1
		For i = 1 To UBound(cNode)
			For g = 0 To 64
				If cNode(i).Checked And (cNode(i)(g) Or (g = 0 And cNode(i).NodeType = modCommonFunction.enumNodeType.GP)) Then
					cTable.FieldClear()
					cTable.Field(constActionLabel, True) = ActionId
					cTable.Field(constNodeLabel, True) = cNode(i).NodeName
					cTable.Field(constGroupLabel, True) = g
					cTable.Field(constNodeTypeLabel, False) = cNode(i).NodeType
					cTable.Field(constSyncLabel, False) = cNode(i).CheckSync
					cTable.Field(constDeleteLabel, False) = cNode(i).CheckDelCfFile
					cTable.Field(constDeleteDayLabel, False) = cNode(i).DelBeforeDay
					cTable.Field(constInsertTypeLabel, False) = cNode(i).CheckInsertType
					cTable.Field(constTableUnitLabel, False) = cNode(i).TableUnit
					cTable.Field(constTableNameLabel, False) = cNode(i).TableName
					If cTable.DbUpdateInsert(sMsg, SQLTimeout) = -1 Then Return -1
				End If
			Next
		Next
		Return 0
	End Function

	''' <summary>
	''' Reads the action's rows back into cNode (from index 1, one checked entry per station, its
	''' groups set). Returns 0, or -1 with the error set.
	''' </summary>
	Public Function LoadParameter(ByRef cNode() As clsNodeManagement) As Short
		Dim cTable As New clsA_Table
		Dim sMsg As String = ""
		Dim sName As String
		Dim r, i, n As Integer

		ReDim cNode(0)
		cTable.Con = modDbAccess.Con
		cTable.TableName = DBTableName
		If cTable.DbActionRead(ActionId, sMsg, SQLTimeout) <> 0 Then Return -1
		For r = 0 To cTable.ReadCount - 1
			sName = cTable.ReadValue(r, constNodeLabel)
			n = 0
			For i = 1 To UBound(cNode)
				If cNode(i).NodeName = sName Then n = i
			Next
			If n = 0 Then
				n = UBound(cNode) + 1
				ReDim Preserve cNode(n)
				cNode(n) = New clsNodeManagement
				cNode(n).NodeName = sName
				cNode(n).Checked = True
				cNode(n).NodeType = cTable.ReadValue(r, constNodeTypeLabel)
				cNode(n).CheckSync = cTable.ReadValue(r, constSyncLabel)
				cNode(n).CheckDelCfFile = cTable.ReadValue(r, constDeleteLabel)
				cNode(n).DelBeforeDay = cTable.ReadValue(r, constDeleteDayLabel)
				cNode(n).CheckInsertType = cTable.ReadValue(r, constInsertTypeLabel)
				cNode(n).TableUnit = cTable.ReadValue(r, constTableUnitLabel)
				cNode(n).TableName = IIf(IsDBNull(cTable.ReadValue(r, constTableNameLabel)), "", cTable.ReadValue(r, constTableNameLabel))
			End If
			cNode(n)(CShort(cTable.ReadValue(r, constGroupLabel))) = True
		Next
		cTable.DbActionClose()
		Return 0
	End Function

	''' <summary>
	''' Collects the sampling files of each station cNode(1..n). A failing station does not stop
	''' the loop; the first error code met is returned, or 0.
	''' </summary>
	Public Function CfSampleReadAction(ByRef cNode() As clsNodeManagement) As Integer
		Dim i As Integer
		Dim iRet As Integer
		Dim pNodeName As IntPtr
		Dim sNodeName As New FixedLengthString(64)
		Dim sMachineName As New FixedLengthString(64)
		Dim sChannelName As New FixedLengthString(64)
		Dim sProtocolName As New FixedLengthString(64)

		CfSampleReadAction = 0
		For i = 1 To UBound(cNode)
			pNodeName = Marshal.StringToHGlobalAnsi(cNode(i).NodeName)
			iRet = GetNodePropertyM(ProServerHandle, pNodeName, 3000, sNodeName.Value, sMachineName.Value, sChannelName.Value, sProtocolName.Value)
			Marshal.FreeHGlobal(pNodeName)
			If iRet = 0 Then
				iRet = GetCfNodeInfo(cNode(i), ActionId, ActionName, ApiName, Me, modDbAccess)
			Else
				Call OutPutLog(ProServerHandle, iRet, "", ApiName, ActionName)
			End If
			If iRet <> 0 And CfSampleReadAction = 0 Then CfSampleReadAction = iRet
		Next
	End Function

End Class
