Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' Holds the connection settings and the action's identity, reads and writes the station settings
''' in DBTableName (A_CfScreenFileUpload) and runs the collection of each station. The connection
''' itself is owned by modDbAccess.
''' </summary>
Friend Class clsDBAccessCFScreen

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
	Private Const constCheckedLabel As String = "Checked"
	Private Const constSyncLabel As String = "Synchronize"
	Private Const constSaveMethodLabel As String = "SaveMethod"
	Private Const constSaveFolderLabel As String = "SaveFolder"

	Private modDbAccess As New modDbAccess

	''' <summary>
	''' Returns 0 when the connection opens, -1 otherwise. Any open connection is closed first.
	''' </summary>
	Public Function DbOpen() As Short
		Dim sMsg As String = ""
		DbOpen = -1
		Call DbClose()
		If modDbAccess.DbOpen(SQLServerName, Attestation, UserName, Password, DatabaseName, ConnectionTime, sMsg, SQLTimeout) = 0 Then
			DbOpen = RET_SUCCESS
		End If
	End Function

	Public Sub DbClose()
		Call modDbAccess.DbClose()
	End Sub

	''' <summary>
	''' Fills cNode(1..n) with the rows stored for ActionId; cNode(0) is an empty placeholder.
	''' Returns 0, or -1 when the read fails (cNode then holds the placeholder only).
	''' </summary>
	Public Function LoadParameter(ByRef cNode() As clsNodeManagement) As Short
		Dim cTable As New clsA_Table
		Dim sErr As String = ""
		Dim i As Integer
		Dim cWork(0) As clsNodeManagement

		LoadParameter = -1
		cWork(0) = New clsNodeManagement
		cTable.Con = modDbAccess.Con
		cTable.TableName = DBTableName
		If cTable.DbActionRead(ActionId, sErr, SQLTimeout) = 0 Then
			ReDim Preserve cWork(cTable.ReadCount)
			For i = 1 To cTable.ReadCount
				cWork(i) = New clsNodeManagement
				cWork(i).NodeName = CStr(cTable.ReadValue(i - 1, constNodeLabel))
				cWork(i).Checked = CBool(cTable.ReadValue(i - 1, constCheckedLabel))
				cWork(i).CheckSync = CBool(cTable.ReadValue(i - 1, constSyncLabel))
				cWork(i).SaveMethod = CStr(cTable.ReadValue(i - 1, constSaveMethodLabel))
				cWork(i).SaveFolder = cTable.ReadValue(i - 1, constSaveFolderLabel)
			Next
			cTable.DbActionClose()
			LoadParameter = RET_SUCCESS
		End If
		cNode = cWork
	End Function

	''' <summary>
	''' Replaces the rows of ActionId with cNode(1..n). Returns 0, or -1 with the error set.
	''' </summary>
	Public Function SaveParameter(ByRef cNode() As clsNodeManagement) As Short
		Dim cTable As New clsA_Table
		Dim sErr As String = ""
		Dim i As Integer

		SaveParameter = -1
		cTable.Con = modDbAccess.Con
		cTable.TableName = DBTableName
		cTable.Field(constActionLabel, True) = ActionId
		If cTable.DbDelete(sErr, SQLTimeout) = -1 Then Exit Function
		For i = 1 To UBound(cNode)
			cTable.FieldClear()
			cTable.Field(constActionLabel, True) = ActionId
			cTable.Field(constNodeLabel, True) = cNode(i).NodeName
			cTable.Field(constCheckedLabel, False) = cNode(i).Checked
			cTable.Field(constSyncLabel, False) = cNode(i).CheckSync
			cTable.Field(constSaveMethodLabel, False) = cNode(i).SaveMethod
			cTable.Field(constSaveFolderLabel, False) = cNode(i).SaveFolder
			If cTable.DbUpdateInsert(sErr, SQLTimeout) = -1 Then Exit Function
		Next
		SaveParameter = RET_SUCCESS
	End Function

	''' <summary>
	''' Collects the capture files of each station cNode(1..n). A failing station does not stop the
	''' loop; the first error code met is returned, or 0.
	''' </summary>
	Public Function CfScreenReadAction(ByRef cNode() As clsNodeManagement) As Integer
		Dim i As Integer
		Dim iRet As Integer
		Dim pNodeName As IntPtr
		Dim sNodeName As New FixedLengthString(64)
		Dim sMachineName As New FixedLengthString(64)
		Dim sChannelName As New FixedLengthString(64)
		Dim sProtocolName As New FixedLengthString(64)

		CfScreenReadAction = 0
		For i = 1 To UBound(cNode)
			pNodeName = Marshal.StringToHGlobalAnsi(cNode(i).NodeName)
			iRet = GetNodePropertyM(ProServerHandle, pNodeName, 3000, sNodeName.Value, sMachineName.Value, sChannelName.Value, sProtocolName.Value)
			Marshal.FreeHGlobal(pNodeName)
			If iRet = 0 Then
				iRet = GetCfNodeInfo(cNode(i), ActionId, ActionName, Me, modDbAccess)
			Else
				Call OutPutLog(ProServerHandle, iRet, "", ApiName, ActionName)
			End If
			If iRet <> 0 And CfScreenReadAction = 0 Then CfScreenReadAction = iRet
		Next
	End Function

End Class
