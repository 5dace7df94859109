''' <summary>
''' The SRAM alarm read of clsDBAccessAlarmHistory: for each checked station whose properties can be
''' read, each selected block's SRAM alarm backup data (backup type enumBlockNo, block + 4) goes to
''' &lt;TempFolderName&gt;&lt;ActionName&gt;_&lt;Station&gt;_&lt;block&gt;.csv and is saved through ProcSramAlarmSave,
''' RetryCount + 1 tries. Errors are logged; the first error code met is returned, else 0.
''' </summary>
Partial Friend Class clsDBAccessAlarmHistory

	Public Function SramAlarmReadAction(ByVal hProServerHandle As Integer, ByVal sApiName As String, ByRef cNode() As clsNodeManagement) As Integer
		Dim i As Integer
		Dim b As Short
		Dim iRet As Integer
		Dim pNodeName As IntPtr
		Dim sMsg() As String = {""}
		Dim sType As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(64)
		Dim sVer As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(64)

		SramAlarmReadAction = CfAlarmErr.E_NOERR
		' Counting starts at 1, so cNode(0) is never visited, and an array whose upper bound is 0
		' reads no station.
		For i = 1 To UBound(cNode)
			If cNode(i).Checked Then
				pNodeName = Marshal.StringToHGlobalAnsi(cNode(i).NodeName)
				' Only the return code is used. A failure here skips every block of this station,
				' and the type and version buffers are not read afterwards.
				iRet = GetNodePropertyM(hProServerHandle, pNodeName, 3000, sType.Value, sVer.Value, sVer.Value, sVer.Value)
				If iRet <> CfAlarmErr.E_NOERR Then Call OutputErrorMessageEx(hProServerHandle, iRet, sMsg, sApiName & m_strActionName)
				For b = constStartBlock To constEndBlock
					If iRet = CfAlarmErr.E_NOERR And cNode(i)(b) Then
						iRet = SramAlarmBlockRead(hProServerHandle, sApiName, pNodeName, cNode(i).NodeName, b)
						If SramAlarmReadAction = CfAlarmErr.E_NOERR Then SramAlarmReadAction = iRet
						' This reset lets a failed block, already logged inside
						' SramAlarmBlockRead, leave the later blocks running. The function result
						' above keeps only the first nonzero code.
						iRet = CfAlarmErr.E_NOERR
					End If
				Next
				Marshal.FreeHGlobal(pNodeName)
				' Because iRet is reset after every block, this can only record the property-read
				' error, and only when no earlier station failed.
				If SramAlarmReadAction = CfAlarmErr.E_NOERR Then SramAlarmReadAction = iRet
			End If
		Next
	End Function

	Private Function SramAlarmBlockRead(ByVal hProServerHandle As Integer, ByVal sApiName As String, ByVal pNodeName As IntPtr, ByVal sNodeName As String, ByVal iBlock As Short) As Integer
		' The temp folder name is joined without a separator, so it must end with one. For
		' example, folder C:\T\, action A, station ST1 and block 2 give C:\T\A_ST1_2.csv.
		Dim sFile As String = m_strTempFolderName & m_strActionName & "_" & sNodeName & "_" & iBlock & ".csv"
		Dim pFile As IntPtr = Marshal.StringToHGlobalAnsi(sFile)
		Dim sMsg() As String = {""}
		Dim sErr As String = ""
		Dim r As Integer

		If System.IO.File.Exists(sFile) Then Kill(sFile)
		SramAlarmBlockRead = EasyBackupDataReadExM(hProServerHandle, pFile, pNodeName, enumBlockNo.Block1 + iBlock - 1, 0, 0, 0)
		Marshal.FreeHGlobal(pFile)
		If SramAlarmBlockRead = CfAlarmErr.E_NOERR Then
			' With m_intRetryCount 2 there are up to three tries. Each try opens the database,
			' pre-processes, saves, after-processes and closes, and the loop stops at the first
			' try that returns 0.
			For r = 0 To m_intRetryCount
				SramAlarmBlockRead = DbOpen()
				If SramAlarmBlockRead = CfAlarmErr.E_NOERR Then
					SramAlarmBlockRead = modDbAccess.DbPreProcess(sErr)
					' A pre-process result of -1 skips the save, but the connection is still
					' closed and the try is repeated.
					If SramAlarmBlockRead <> -1 Then
						SramAlarmBlockRead = DbSramAlarmSave(sNodeName, iBlock, sFile)
						' A failed after-process turns a successful save into -1 so that the try
						' is repeated. A failed save keeps its own code.
						If modDbAccess.DbAfterProcess(sErr, m_lngSQLTimeout) <> CfAlarmErr.E_NOERR And SramAlarmBlockRead = CfAlarmErr.E_NOERR Then SramAlarmBlockRead = -1
					End If
					Call DbClose()
				End If
				If SramAlarmBlockRead = CfAlarmErr.E_NOERR Then Exit For
			Next
			' This runs with the code of the last try, and GetLastError fills sMsg for it before
			' logging. A failed backup read skips this step and is logged with sMsg still holding
			' one empty string.
			If SramAlarmBlockRead <> CfAlarmErr.E_NOERR Then Call GetLastError(SramAlarmBlockRead, sMsg)
		End If
		If SramAlarmBlockRead <> CfAlarmErr.E_NOERR Then Call OutputErrorMessageEx(hProServerHandle, SramAlarmBlockRead, sMsg, sApiName & m_strActionName)
		If System.IO.File.Exists(sFile) Then Kill(sFile)
	End Function

	' Returns 0, or -1 with the error set (&HC0B00650 file unreadable or empty, &HC0B00651 procedure failed).
	Private Function DbSramAlarmSave(ByVal sNodeName As String, ByVal iBlock As Short, ByVal sFile As String) As Integer
		Dim cmd As New ADODB.Command
		Dim bCsv() As Byte
		' A missing or unreadable file raises an error that lands at ErrFile, and an empty file
		' jumps there too.
		On Error GoTo ErrFile
		bCsv = System.IO.File.ReadAllBytes(sFile)
		If bCsv.Length = 0 Then GoTo ErrFile
		On Error GoTo ErrProc
		cmd.ActiveConnection = modDbAccess.Con
		cmd.CommandText = "ProcSramAlarmSave"
		cmd.CommandTimeout = m_lngSQLTimeout
		cmd.Parameters.Append(cmd.CreateParameter("@ActionID", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 8000, m_strActionID))
		cmd.Parameters.Append(cmd.CreateParameter("@StationName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 8000, sNodeName))
		cmd.Parameters.Append(cmd.CreateParameter("@Block", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , iBlock))
		cmd.Parameters.Append(cmd.CreateParameter("@csv", ADODB.DataTypeEnum.adLongVarBinary, ADODB.ParameterDirectionEnum.adParamInput, bCsv.Length, bCsv))
		cmd.Parameters.Append(cmd.CreateParameter("@SQLTimeout", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , m_lngSQLTimeout))
		cmd.Execute(, , ADODB.CommandTypeEnum.adCmdStoredProc Or ADODB.ExecuteOptionEnum.adExecuteNoRecords)
		' Returning here keeps a successful save from running into the error labels below.
		Return CfAlarmErr.E_NOERR
ErrFile:
		Call SetLastError(&HC0B00650, sFile)
		Return -1
ErrProc:
		Call SetLastError(&HC0B00651, m_strActionID, sNodeName, CStr(iBlock), sFile)
		Return -1
	End Function
End Class
