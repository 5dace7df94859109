' Moves sampled backup data from stations into SQL Server, and stores or restores per-action
' station settings, through one modDbAccess instance. SramSampleReadAction walks the checked
' stations and has the backup API write each selected group, or the whole station for GP, to a
' temp CSV. It then opens the database, runs pre-process, DbSramSamplingSave and after-process,
' and closes it again, retrying up to RetryCount extra times. SaveParameter and LoadParameter use
' clsA_Table on the current connection to write and read the station, group and table settings
' keyed by ActionID. All settings come from fields set through the properties.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility
Friend Class clsDBAccessSampling
	
	Private m_strSQLServerName As String
	Private m_bAttestation As Boolean
	Private m_strUserName As String
	Private m_strPassword As String
	Private m_strDatabaseName As String
	Private m_lngConnectionTime As Integer
	Private m_intRetryCount As Short
	Private m_lngSQLTimeout As Integer
	Private m_strActionID As String
	Private m_strDBTableName As String
	
	Private m_strTempFolderName As String
	
	Private m_strActionName As String
	
	''' <summary>
	''' Column names in the settings table used by SaveParameter and LoadParameter.
	''' </summary>
	Private Const constActionLabel As String = "ActionID"
	Private Const constNodeLabel As String = "StationName"
	Private Const constBlockLabel As String = "Group"
	
	Private Const constTBFldTblUnit As String = "TableUnit"
	Private Const constTBFldTblUnitTableName As String = "TableName"
	
	Private Const constTBFldTbInsertType As String = "InsertAsString"
	
	''' <summary>
	''' Range of group numbers checked for AGP and WinGP stations; GP stations use group 0 instead.
	''' </summary>
	Private Const constStartGroup As Short = 1
	Private Const constEndGroup As Short = 64
	
	''' <summary>
	''' DbOpen and DbClose act on this instance, and SaveParameter and LoadParameter use its Con as
	''' it currently stands.
	''' </summary>
	Private modDbAccess As New modDbAccess
	
	Private Enum enumSaveMode
		NewCreation = 0
		Addition = 1
	End Enum
	
	''' <summary>
	''' Closes first, so each call opens a new connection from the current property values; returns
	''' ERR_SUCCESS only when modDbAccess.DbOpen does.
	''' </summary>
	Public Function DbOpen() As Short
		Dim strOtherErrMsg As String
		Dim sRet As Short
		
		strOtherErrMsg = ""
		
		Call DbClose()
		
		DbOpen = ERR_FAILURE
		
		sRet = modDbAccess.DbOpen(m_strSQLServerName, m_bAttestation, m_strUserName, m_strPassword, m_strDatabaseName, m_lngConnectionTime, strOtherErrMsg, m_lngSQLTimeout)
		If sRet <> ERR_SUCCESS Then
			Exit Function
		End If
		
		DbOpen = ERR_SUCCESS
	End Function
	
	Public Sub DbClose()
		Call modDbAccess.DbClose()
	End Sub
	
	''' <summary>
	''' Returns ERR_SUCCESS or the first nonzero error code met; later errors are still reported
	''' through OutputErrorMessageEx but do not replace it. Unhandled errors close the database and
	''' are raised again to the caller. cNode is read from index 1, and element 0 is skipped.
	''' </summary>
	Public Function SramSampleReadAction(ByVal hProServerHandle As Integer, ByVal sApiName As String, ByRef cNode() As clsNodeManagement) As Integer
		Dim sRetAll As Integer
		Dim sRet As Integer
		
		Dim nodeNo As Integer
		Dim groupNo As Integer
		Dim loop_retry As Integer
		
		Dim dbRet_Open As Short
		Dim dbRet_PreProc As Short
		Dim dbRet_AfterProc As Short
		Dim dbRet_SQLRead As Short
		
		Dim strOtherErrMsg As String
		Dim strErrMsg() As String
		
		Dim strFileName As String
		
		Dim hNodeNo As IntPtr
		Dim hLine As IntPtr
		
		Dim cNodePropDeps As New VB6.FixedLengthString(64)
		Dim cNodeName As New VB6.FixedLengthString(64)
		Dim cNodeCmt As New VB6.FixedLengthString(64)
		Dim nBlock As New VB6.FixedLengthString(64)
		
		On Error GoTo ErrRead
		
		strOtherErrMsg = ""
		ReDim strErrMsg(0)
		
		sRetAll = ERR_SUCCESS
		If UBound(cNode) >= 0 Then
			For nodeNo = 1 To UBound(cNode)
				
				If cNode(nodeNo).Checked Then
					
					' The API takes ANSI strings, so the name is copied to unmanaged memory and
					' freed right after the call.
					hNodeNo = Marshal.StringToHGlobalAnsi(cNode(nodeNo).NodeName)
					sRet = GetNodePropertyM(hProServerHandle, hNodeNo, 3000, cNodePropDeps.Value, cNodeName.Value, cNodeCmt.Value, nBlock.Value)
					Marshal.FreeHGlobal(hNodeNo)
					
					If sRet = ERR_SUCCESS Then
						If cNode(nodeNo).NodeType = enumNodeType.AGP Or cNode(nodeNo).NodeType = enumNodeType.WinGP Then   ' AGP/WinGP
							
							' The node's indexer tells whether a group is selected, and only
							' selected groups produce a file.
							For groupNo = constStartGroup To constEndGroup
								If cNode(nodeNo)(CShort(groupNo)) Then
									
									' Example: folder Tmp\, action A, station S1 and group 3 give
									' Tmp\A_S1_3.csv; an old file is deleted first so the read
									' starts clean.
									strFileName = m_strTempFolderName & m_strActionName & "_" & cNode(nodeNo).NodeName & "_" & groupNo & ".csv"
									
									If System.IO.File.Exists(strFileName) Then Kill((strFileName))
									
									hNodeNo = Marshal.StringToHGlobalAnsi(strFileName)
									hLine = Marshal.StringToHGlobalAnsi(cNode(nodeNo).NodeName)
									sRet = EasyBackupDataReadExM(hProServerHandle, hNodeNo, hLine, 32770, 0, groupNo, 0)
									Marshal.FreeHGlobal(hNodeNo)
									Marshal.FreeHGlobal(hLine)
									
									If sRet <> ERR_SUCCESS Then
										ReDim strErrMsg(0)
										Call OutputErrorMessageEx(hProServerHandle, sRet, strErrMsg, sApiName & ActionName)
										If sRetAll = ERR_SUCCESS Then sRetAll = sRet
									Else
										ReDim strErrMsg(0)
										' Runs RetryCount + 1 attempts, so 2 gives attempts 0, 1
										' and 2, and stops once both the open and the save
										' succeed. A failed open is reported only on the last
										' attempt.
										For loop_retry = 0 To m_intRetryCount
											
											dbRet_Open = ERR_SUCCESS
											
											dbRet_Open = DbOpen()
											If dbRet_Open = ERR_SUCCESS Then
												
												dbRet_PreProc = ERR_SUCCESS
												dbRet_SQLRead = ERR_FAILURE
												' Errors raised while the database is open go to
												' ErrSQLServerNoExist, which still runs the
												' after-process before closing.
												On Error GoTo ErrSQLServerNoExist
												dbRet_PreProc = modDbAccess.DbPreProcess(strOtherErrMsg)
												' A negative pre-process result is reported, but the
												' save and after-process still run unless it equals
												' ERR_FAILURE.
												If dbRet_PreProc < 0 Then
													Call GetLastError(sRet, strErrMsg)
													Call OutputErrorMessageEx(hProServerHandle, sRet, strErrMsg, sApiName & ActionName)
													If sRetAll = ERR_SUCCESS Then sRetAll = sRet
												End If
												
												If dbRet_PreProc <> ERR_FAILURE Then
													
													dbRet_SQLRead = ERR_SUCCESS
													' dbRet_SQLRead was set to ERR_FAILURE above, so an
													' attempt whose pre-process failed keeps the retry
													' loop going.
													dbRet_SQLRead = modDbSramSampling.DbSramSamplingSave(ActionId, cNode(nodeNo).NodeName, groupNo, strFileName, strOtherErrMsg, m_lngSQLTimeout, cNode(nodeNo).CheckInsertType, modDbAccess)
													If dbRet_SQLRead <> ERR_SUCCESS Then
														Call GetLastError(sRet, strErrMsg)
														Call OutputErrorMessageEx(hProServerHandle, sRet, strErrMsg, sApiName & ActionName)
														If sRetAll = ERR_SUCCESS Then sRetAll = sRet
													End If
												End If
												
												If dbRet_PreProc <> ERR_FAILURE Then
													
													dbRet_AfterProc = ERR_SUCCESS
													' After-process runs whenever pre-process did not
													' fail, even after a failed save.
													dbRet_AfterProc = modDbAccess.DbAfterProcess(strOtherErrMsg, m_lngSQLTimeout)
													If dbRet_AfterProc <> ERR_SUCCESS Then
														Call GetLastError(sRet, strErrMsg)
														Call OutputErrorMessageEx(hProServerHandle, sRet, strErrMsg, sApiName & ActionName)
														If sRetAll = ERR_SUCCESS Then sRetAll = sRet
													End If
												End If
												On Error GoTo ErrRead
												Call DbClose()
											Else
												If loop_retry = m_intRetryCount Then
													Call GetLastError(sRet, strErrMsg)
													Call OutputErrorMessageEx(hProServerHandle, sRet, strErrMsg, sApiName & ActionName)
													If sRetAll = ERR_SUCCESS Then sRetAll = sRet
												End If
											End If
											If dbRet_Open = ERR_SUCCESS And dbRet_SQLRead = ERR_SUCCESS Then Exit For
										Next 
									End If
									
									' The CSV is removed whether or not the read and the save
									' worked.
									If System.IO.File.Exists(strFileName) Then Kill((strFileName))
								End If
							Next groupNo
							
						ElseIf cNode(nodeNo).NodeType = enumNodeType.GP Then 
							
							
							strFileName = m_strTempFolderName & m_strActionName & "_" & cNode(nodeNo).NodeName & ".csv"
							If System.IO.File.Exists(strFileName) Then Kill((strFileName))
							' A GP station is read once as a whole, with the strings passed
							' directly, and saved as group 0.
							sRet = EasyBackupDataReadExM(hProServerHandle, strFileName, cNode(nodeNo).NodeName, 2, 0, 0, 0)
							
							If sRet <> ERR_SUCCESS Then
								ReDim strErrMsg(0)
								Call OutputErrorMessageEx(hProServerHandle, sRet, strErrMsg, sApiName & ActionName)
								If sRetAll = ERR_SUCCESS Then sRetAll = sRet
							Else
								For loop_retry = 0 To m_intRetryCount
									
									dbRet_Open = ERR_SUCCESS
									
									dbRet_Open = DbOpen()
									If dbRet_Open = ERR_SUCCESS Then
										
										dbRet_PreProc = ERR_SUCCESS
										dbRet_SQLRead = ERR_FAILURE
										On Error GoTo ErrSQLServerNoExist
										dbRet_PreProc = modDbAccess.DbPreProcess(strOtherErrMsg)
										If dbRet_PreProc < 0 Then
											Call GetLastError(sRet, strErrMsg)
											Call OutputErrorMessageEx(hProServerHandle, sRet, strErrMsg, sApiName & ActionName)
											If sRetAll = ERR_SUCCESS Then sRetAll = sRet
										End If
										
										If dbRet_PreProc <> ERR_FAILURE Then
											
											dbRet_SQLRead = ERR_SUCCESS
											dbRet_SQLRead = modDbSramSampling.DbSramSamplingSave(ActionId, cNode(nodeNo).NodeName, 0, strFileName, strOtherErrMsg, m_lngSQLTimeout, cNode(nodeNo).CheckInsertType, modDbAccess)
											If dbRet_SQLRead <> ERR_SUCCESS Then
												Call GetLastError(sRet, strErrMsg)
												Call OutputErrorMessageEx(hProServerHandle, sRet, strErrMsg, sApiName & ActionName)
												If sRetAll = ERR_SUCCESS Then sRetAll = sRet
											End If
										End If
										
										If dbRet_PreProc <> ERR_FAILURE Then
											
											dbRet_AfterProc = ERR_SUCCESS
											dbRet_AfterProc = modDbAccess.DbAfterProcess(strOtherErrMsg, m_lngSQLTimeout)
											If dbRet_AfterProc <> ERR_SUCCESS Then
												Call GetLastError(sRet, strErrMsg)
												Call OutputErrorMessageEx(hProServerHandle, sRet, strErrMsg, sApiName & ActionName)
												If sRetAll = ERR_SUCCESS Then sRetAll = sRet
											End If
										End If
										On Error GoTo ErrRead
										Call DbClose()
									Else
										If loop_retry = m_intRetryCount Then
											Call GetLastError(sRet, strErrMsg)
											Call OutputErrorMessageEx(hProServerHandle, sRet, strErrMsg, sApiName & ActionName)
											If sRetAll = ERR_SUCCESS Then sRetAll = sRet
										End If
									End If
									If dbRet_Open = ERR_SUCCESS And dbRet_SQLRead = ERR_SUCCESS Then Exit For
								Next 
							End If
							If System.IO.File.Exists(strFileName) Then Kill((strFileName))
						End If
					Else
						' The node property query failed, so the error is reported and this
						' station is skipped.
						ReDim strErrMsg(0)
						Call OutputErrorMessageEx(hProServerHandle, sRet, strErrMsg, sApiName & ActionName)
						If sRetAll = ERR_SUCCESS Then sRetAll = sRet
					End If
				End If
			Next nodeNo
		End If
		SramSampleReadAction = sRetAll
		Exit Function
		
' Runs the after-process if pre-process had not failed and closes the database. It then raises the
' same error number again, which leaves the function and passes the error to the caller.
ErrSQLServerNoExist: 
		Dim lngErrNo As Object
		lngErrNo = Err.Number
		If dbRet_PreProc <> ERR_FAILURE Then
			dbRet_AfterProc = modDbAccess.DbAfterProcess(strOtherErrMsg, m_lngSQLTimeout)
			If dbRet_AfterProc <> ERR_SUCCESS Then
				Call GetLastError(sRet, strErrMsg)
				Call OutputErrorMessageEx(hProServerHandle, sRet, strErrMsg, sApiName & ActionName)
			End If
		End If
		Call DbClose()
		Err.Clear()
		Err.Raise(lngErrNo)
		SramSampleReadAction = sRetAll
		Exit Function
		
' Closes the database and raises the same error number again for the caller.
ErrRead: 
		lngErrNo = Err.Number
		Call DbClose()
		Err.Clear()
		Err.Raise(lngErrNo)
		SramSampleReadAction = sRetAll
		Exit Function
	End Function
	
	''' <summary>
	''' Replaces the action's rows in DBTableName by one row per selected group of each checked
	''' station (group 0 for a GP station), with its table unit, table name and insert mode.
	''' Returns ERR_SUCCESS, or ERR_FAILURE with the error set.
	''' </summary>
	Public Function SaveParameter(ByRef cNode() As clsNodeManagement) As Short
		Dim cTable As New clsA_Table
		Dim strErrMsg As String = ""
		Dim i As Integer
		Dim g As Short
		SaveParameter = ERR_FAILURE
		cTable.Con = modDbAccess.Con
		cTable.TableName = m_strDBTableName
		cTable.FieldClear()
		' Only ActionID is a key, so this removes all of the action's rows before they are written
		' again. A result of -2, meaning nothing to delete, is not ERR_FAILURE, so saving goes on.
		cTable.Field(constActionLabel, True) = m_strActionID
		If cTable.DbDelete(strErrMsg, m_lngSQLTimeout) = ERR_FAILURE Then Exit Function
		For i = 1 To UBound(cNode)
			For g = 0 To constEndGroup
				' IIf evaluates both arguments for every node, so AndAlso keeps the group lookup
				' from running when g is 0. A GP station passes only at g = 0, and other types
				' pass at each selected g from 1 to 64.
				If cNode(i).Checked And IIf(cNode(i).NodeType = enumNodeType.GP, g = 0, g > 0 AndAlso cNode(i)(g)) Then
					cTable.FieldClear()
					cTable.Field(constActionLabel, True) = m_strActionID
					cTable.Field(constNodeLabel, True) = cNode(i).NodeName
					' Group is bracketed because GROUP is an SQL reserved word.
					cTable.Field("[" & constBlockLabel & "]", True) = g
					cTable.Field(constTBFldTblUnit, False) = cNode(i).TableUnit
					cTable.Field(constTBFldTblUnitTableName, False) = cNode(i).TableName
					cTable.Field(constTBFldTbInsertType, False) = cNode(i).CheckInsertType
					' The action's rows were already deleted, so the update normally matches
					' nothing and DbUpdateInsert inserts the row.
					If cTable.DbUpdateInsert(strErrMsg, m_lngSQLTimeout) = ERR_FAILURE Then Exit Function
				End If
			Next
		Next
		SaveParameter = ERR_SUCCESS
	End Function
	
	''' <summary>
	''' Reads the action's rows back into cNode (from index 1, one checked entry per station). A
	''' station stored with groups 1 to 64 is read per group (AGP), one stored with group 0 as GP.
	''' Returns ERR_SUCCESS, or ERR_FAILURE with the error set.
	''' </summary>
	Public Function LoadParameter(ByRef cNode() As clsNodeManagement) As Short
		Dim cTable As New clsA_Table
		Dim strErrMsg As String = ""
		Dim r As Integer
		Dim n As Integer
		Dim g As Short
		' Any entries passed in are discarded, and the result is rebuilt from index 1.
		ReDim cNode(0)
		cTable.Con = modDbAccess.Con
		cTable.TableName = m_strDBTableName
		LoadParameter = cTable.DbActionRead(m_strActionID, strErrMsg, m_lngSQLTimeout)
		If LoadParameter <> ERR_SUCCESS Then Exit Function
		For r = 0 To cTable.ReadCount - 1
			' Searches existing entries for the station; when none matches, the loop finishes with
			' n = 0, which marks a new station.
			For n = UBound(cNode) To 1 Step -1
				If cNode(n).NodeName = cTable.ReadValue(r, constNodeLabel) Then Exit For
			Next
			If n = 0 Then
				n = UBound(cNode) + 1
				ReDim Preserve cNode(n)
				cNode(n) = New clsNodeManagement
				cNode(n).Checked = True
				cNode(n).NodeName = cTable.ReadValue(r, constNodeLabel)
				' New stations start as GP, and a later row with a group above 0 switches them to
				' AGP. Example: rows (S1,0), (S2,3), (S2,5) give S1 as GP and S2 as AGP with
				' groups 3 and 5 set.
				cNode(n).NodeType = enumNodeType.GP
				' Table unit, table name and insert type come from the first row read for a
				' station; later rows only add groups.
				cNode(n).TableUnit = cTable.ReadValue(r, constTBFldTblUnit)
				cNode(n).TableName = cTable.ReadValue(r, constTBFldTblUnitTableName)
				cNode(n).CheckInsertType = cTable.ReadValue(r, constTBFldTbInsertType)
			End If
			g = cTable.ReadValue(r, constBlockLabel)
			If g > 0 Then cNode(n).NodeType = enumNodeType.AGP : cNode(n)(g) = True
		Next
		' Releases the recordset on success; on a read failure DbActionRead has already released
		' it.
		cTable.DbActionClose()
	End Function
	
	Public Property SQLServerName() As String
		Get
			SQLServerName = m_strSQLServerName
		End Get
		Set(ByVal Value As String)
			m_strSQLServerName = Value
		End Set
	End Property
	
	Public Property Attestation() As Boolean
		Get
			Attestation = m_bAttestation
		End Get
		Set(ByVal Value As Boolean)
			m_bAttestation = Value
		End Set
	End Property
	
	Public Property UserName() As String
		Get
			UserName = m_strUserName
		End Get
		Set(ByVal Value As String)
			m_strUserName = Value
		End Set
	End Property
	
	Public Property Password() As String
		Get
			Password = m_strPassword
		End Get
		Set(ByVal Value As String)
			m_strPassword = Value
		End Set
	End Property
	
	Public Property DatabaseName() As String
		Get
			DatabaseName = m_strDatabaseName
		End Get
		Set(ByVal Value As String)
			m_strDatabaseName = Value
		End Set
	End Property
	
	Public Property ConnectionTime() As Integer
		Get
			ConnectionTime = m_lngConnectionTime
		End Get
		Set(ByVal Value As Integer)
			m_lngConnectionTime = Value
		End Set
	End Property
	
	''' <summary>
	''' Number of extra attempts after a failed open or save, not the total.
	''' </summary>
	Public Property RetryCount() As Short
		Get
			RetryCount = m_intRetryCount
		End Get
		Set(ByVal Value As Short)
			m_intRetryCount = Value
		End Set
	End Property
	
	Public Property ActionId() As String
		Get
			ActionId = m_strActionID
		End Get
		Set(ByVal Value As String)
			m_strActionID = Value
		End Set
	End Property
	
	Public Property DBTableName() As String
		Get
			DBTableName = m_strDBTableName
		End Get
		Set(ByVal Value As String)
			m_strDBTableName = Value
		End Set
	End Property
	
	''' <summary>
	''' Used as a plain prefix for CSV paths, so it needs a trailing path separator.
	''' </summary>
	Friend Property TempFolderName() As String
		Get
			TempFolderName = m_strTempFolderName
		End Get
		Set(ByVal Value As String)
			m_strTempFolderName = Value
		End Set
	End Property
	
	''' <summary>
	''' Also appended to the API name in reported errors.
	''' </summary>
	Public Property ActionName() As String
		Get
			ActionName = m_strActionName
		End Get
		Set(ByVal Value As String)
			m_strActionName = Value
		End Set
	End Property
	
	Public Property SQLTimeout() As Integer
		Get
			SQLTimeout = m_lngSQLTimeout
		End Get
		Set(ByVal Value As Integer)
			m_lngSQLTimeout = Value
		End Set
	End Property
End Class
