Option Strict Off
Option Explicit On

Imports DBConCtl
''' <summary>
''' The action the host loads: settings sheet, and per trigger one row of tag values in the process
''' data table. Modelled on 009's ActionContent.
''' </summary>
<ComClass(ActionContent.ClassId, ActionContent.InterfaceId, ActionContent.EventsId)> Public Class ActionContent

	''' <summary>
	''' These are the COM identities under which the host creates this class. Changing them breaks
	''' existing registrations.
	''' </summary>
	Public Const ClassId As String = "FF6CCE2F-EC5B-48A5-BC97-BA0E7724DA31"
	Public Const InterfaceId As String = "0192E8E5-4BAE-49D7-A8A2-C28351FDFAA9"
	Public Const EventsId As String = "BDED344E-17FF-4D0A-A767-1365955F469E"

	Private Const OK As Integer = 0
	Private Const API_NAME = "ProProcess:"
	''' <summary>
	''' These are the tag table and the cache/sampling table; SetDBAccessProperty switches the
	''' access object between them during InitAction.
	''' </summary>
	Private Const constProcessTagTbl As String = "A_ProcessTagDevice"
	Private Const constCacheTbl As String = "A_ProcessDataSampling"
	''' <summary>
	''' These are the prefix and suffix of the device cache name. For an action named Line1, the
	''' cache is "#MES_Line1_DeviceCache".
	''' </summary>
	Private Const constDiscernment As String = "#MES_"
	Private Const constCacheLabel As String = "_DeviceCache"

	Private m_hPfnCtrl As Integer
	''' <summary>
	''' Two Pro-Server handles are kept. Init proceeds only when both are nonzero, and WriteAction
	''' passes both to ProcessReadAction.
	''' </summary>
	Private m_hProServerHandle As Integer
	Private m_hProServerHandleWR As Integer
	Private m_varActionName As Object

	Private m_strSQLServerName As String
	Private m_bAttestation As Boolean
	Private m_strUserName As String
	Private m_strPassword As String
	Private m_strDatabaseName As String
	Private m_lngConnectionTime As Integer
	Private m_intRetryCount As Short
	Private m_strActionID As String
	Private m_lngSQLTimeout As Integer
	Private m_strCacheName As String

	Private m_bInitStatus As Boolean
	Private m_cDBAccess As clsDBAccessDataCollection
	''' <summary>
	''' The tag list and the cache settings are read from the database in InitAction and handed to
	''' the cache and write calls.
	''' </summary>
	Private m_cProcessDB() As clsTagManagement
	Private m_cCache As clsCacheManagement
	Private m_cfrmProProcess As frmProProcess

	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Reads the cache settings and the tag list over one database connection. Then, if cache
	''' settings were read, it sets up the device cache and the queuing records. A failing step logs
	''' its error and sets the result to 1, but later steps still run, and any raised error goes to
	''' ErrorHandler. Returns 0 only when every step succeeded.
	''' </summary>
	Public Function InitAction(ByRef hPfnCtrl As Integer, ByRef ActionName As Object) As Integer
		On Error GoTo ErrorHandler
		Dim lngErrorcode As Integer
		Dim strMessage() As String = {""}

		InitAction = OK
		' This value is overwritten at the end from the final result.
		m_bInitStatus = True
		m_hPfnCtrl = hPfnCtrl
		m_hProServerHandle = CreateProServerHandle
		m_hProServerHandleWR = CreateProServerHandle
		m_varActionName = ActionName & ":"
		m_strCacheName = constDiscernment & ActionName & constCacheLabel
		m_cDBAccess = New clsDBAccessDataCollection
		m_cDBAccess.ActionName = ActionName

		If (m_hProServerHandle <> 0) And (m_hProServerHandleWR <> 0) Then
			' The access object is first pointed at the cache table. The connection opened next
			' stays open while the table is switched to the tag table.
			Call SetDBAccessProperty(constCacheTbl)
			If (m_cDBAccess.DbOpen = OK) Then
				If m_cDBAccess.LoadCacheParameter(m_cCache) <> OK Then
					Call GetLastError(lngErrorcode, strMessage)
					Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
					InitAction = 1
				End If
				' The cache's table unit is copied onto the access object before the tag list is
				' loaded.
				m_cDBAccess.TableUnit = m_cCache.TableUnit
				Call SetDBAccessProperty(constProcessTagTbl)
				If m_cDBAccess.LoadProcessTagParameter(m_cProcessDB) <> OK Then
					Call GetLastError(lngErrorcode, strMessage)
					Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
					InitAction = 1
				End If
				' The connection is closed whether or not either load failed.
				Call m_cDBAccess.DbClose()
			Else
				Call GetLastError(lngErrorcode, strMessage)
				Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
				InitAction = 1
			End If

			' Device cache and queuing setup depend on the cache settings, so both are skipped
			' when none were read.
			If Not (m_cCache Is Nothing) Then
				If m_cCache.CacheEnable = True Then
					' The order is create, fill, then start: records are appended only after the
					' cache exists, and the cache is started only after the records are in it.
					If m_cDBAccess.CreateDeviceCache(m_hProServerHandle, m_strCacheName, m_cCache.PollingCycle) <> OK Then
						Call GetLastError(lngErrorcode, strMessage)
						Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
						InitAction = 1
					Else
						Call m_cDBAccess.AppendDeviceCacheRecord(m_hProServerHandle, m_strCacheName, m_cProcessDB)
						If m_cDBAccess.StartDeviceCache(m_hProServerHandle, m_strCacheName) <> OK Then
							Call GetLastError(lngErrorcode, strMessage)
							Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
							InitAction = 1
						End If
					End If
				End If
				' Queuing records are appended whether or not caching is enabled, and the enable
				' flag is passed along.
				If m_cDBAccess.AppendQueuingRecord(m_hProServerHandle, m_cCache.CacheEnable, m_cProcessDB) <> OK Then
					Call GetLastError(lngErrorcode, strMessage)
					Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
					InitAction = 1
				End If
			End If
		Else
			' If only one handle was created, it is released here. Both handles are then zeroed,
			' so DeleteAction later skips its cleanup.
			Call EasyOutputLog(4, API_NAME & m_varActionName, "Can't create Pro-Server handle.")
			InitAction = 1
			If m_hProServerHandle <> 0 Then Call DeleteProServerHandle(m_hProServerHandle)
			If m_hProServerHandleWR <> 0 Then Call DeleteProServerHandle(m_hProServerHandleWR)
			m_hProServerHandle = 0
			m_hProServerHandleWR = 0
		End If

		m_bInitStatus = (InitAction = OK)
		Call EasyOutputLog(64, API_NAME & m_varActionName, IIf(m_bInitStatus, "Init Action success!", "Init Action failure"))
		Call UnLock()
		Exit Function
' An error can be raised while the connection is open, so it is closed here if the access object
' exists.
ErrorHandler:
		ReDim strMessage(0)
		strMessage(0) = Err.Description
		InitAction = 1
		Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00601, strMessage, API_NAME & ActionName)
		If Not (m_cDBAccess Is Nothing) Then m_cDBAccess.DbClose()
		m_bInitStatus = False
		Call UnLock()
	End Function

	''' <summary>
	''' Reading only logs its start and end and returns OK.
	''' </summary>
	Public Function ReadAction(ByVal sinNodeName As String, ByVal wAppKind As Short, ByRef poutData As Object, ByVal inDataCount As Short) As Integer
		Call EasyOutputLog(8, API_NAME & m_varActionName, "Read Action Start")
		ReadAction = OK
		Call EasyOutputLog(16, API_NAME & m_varActionName, "Read Action End")
	End Function

	Public Function WriteAction(ByVal sinNodeName As String, ByVal wAppKind As Short, ByRef pinData As Object, ByVal inDataCount As Short) As Integer
		On Error GoTo ErrorHandler
		Dim strMessage() As String = {""}
		Call EasyOutputLog(8, API_NAME & m_varActionName, "Write Action Start")
		If m_bInitStatus = True Then
			' Each trigger passes both handles and the tag list to ProcessReadAction, whose result
			' is returned.
			WriteAction = m_cDBAccess.ProcessReadAction(m_hProServerHandle, m_hProServerHandleWR, m_cProcessDB)
		Else
			WriteAction = &HC0B00635
			' The action name is read from the access object, guarded against Nothing because
			' DeleteAction clears that object.
			Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00635, strMessage, API_NAME & If(m_cDBAccess Is Nothing, "", m_cDBAccess.ActionName))
		End If
		Call UnLock()
		Call EasyOutputLog(16, API_NAME & m_varActionName, "Write Action End")
		Exit Function
ErrorHandler:
		ReDim strMessage(0)
		strMessage(0) = Err.Description
		WriteAction = -1
		Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00601, strMessage, API_NAME & If(m_cDBAccess Is Nothing, "", m_cDBAccess.ActionName))
		Call UnLock()
	End Function

	''' <summary>
	''' Runs only when both handles exist and undoes InitAction: it stops and deletes the device
	''' cache, calls FreeHGlobal on the access object, drops the objects and releases both handles.
	''' Failures are logged and cleanup carries on.
	''' </summary>
	Public Sub DeleteAction()
		On Error GoTo ErrorHandler
		Dim lngErrorcode As Integer
		Dim strMessage() As String = {""}
		If (m_hProServerHandle <> 0) And (m_hProServerHandleWR <> 0) Then
			If Not (m_cCache Is Nothing) Then
				If m_cCache.CacheEnable = True Then
					' The cache is deleted only when stopping it succeeded.
					If m_cDBAccess.StopDeviceCache(m_hProServerHandle, m_strCacheName) <> OK Then
						Call GetLastError(lngErrorcode, strMessage)
						Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & m_varActionName)
					ElseIf m_cDBAccess.DeleteDeviceCache(m_hProServerHandle, m_strCacheName) <> OK Then
						Call GetLastError(lngErrorcode, strMessage)
						Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & m_varActionName)
					End If
				End If
			End If
			If m_cDBAccess.FreeHGlobal <> OK Then
				Call GetLastError(lngErrorcode, strMessage)
				Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & m_varActionName)
			End If
			m_cDBAccess = Nothing
			m_cCache = Nothing
			' The tag list is reset to a single empty slot rather than to Nothing.
			ReDim m_cProcessDB(0)
			Call DeleteProServerHandle(m_hProServerHandle)
			Call DeleteProServerHandle(m_hProServerHandleWR)
			Call EasyOutputLog(64, API_NAME & m_varActionName, "Delete Pro-Server Handle")
		End If
		Call UnLock()
		Call EasyOutputLog(64, API_NAME & m_varActionName, "Delete Action End")
		Exit Sub
ErrorHandler:
		ReDim strMessage(0)
		strMessage(0) = Err.Description
		Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00601, strMessage, API_NAME & m_varActionName)
		Call UnLock()
	End Sub

	Public Function ShowAction() As Integer
		ShowAction = OK
	End Function

	''' <summary>
	''' Returns 1 with the new CSV in soutParameter when the sheets are accepted, otherwise 2.
	''' </summary>
	Public Function ParameterSheet(ByVal sinParameter As String, ByRef soutParameter As String) As Integer
		' An empty parameter string marks the first setup, which uses the defaults.
		Dim blnFistSetup As Boolean = (sinParameter = "")
		If blnFistSetup Then
			Call SetDefaultParameter()
		Else
			Call LoadCSVParameter(sinParameter)
		End If
		m_cfrmProProcess = New frmProProcess
		With m_cfrmProProcess
			.IsFirstSetup = blnFistSetup
			.SQLServerName = m_strSQLServerName
			.Attestation = m_bAttestation
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			.ActionId = m_strActionID
			.Version = GetVersionInformation()
			.SQLTimeout = m_lngSQLTimeout
		End With
		' A failure inside the dialog is only shown to the user; the sheet result flag then
		' decides the return value.
		Try
			m_cfrmProProcess.ShowDialog()
		Catch objError As System.Exception
			MsgBox(objError.Message)
		End Try
		' soutParameter is written only when the sheets are accepted.
		If m_cfrmProProcess.bProProcessSheetResult = True Then
			soutParameter = SaveCSVParameter()
			ParameterSheet = 1
		Else
			ParameterSheet = 2
		End If
		m_cfrmProProcess.Dispose()
		m_cfrmProProcess = Nothing
	End Function

	Public WriteOnly Property Parameter() As String
		Set(Value As String)
			Call LoadCSVParameter(Value)
		End Set
	End Property

	Public ReadOnly Property DefaultAppKind() As Short
		Get
			DefaultAppKind = 2
		End Get
	End Property

	''' <summary>
	''' These are the first-setup defaults, and a new ActionID is generated each time.
	''' </summary>
	Private Sub SetDefaultParameter()
		m_strSQLServerName = "(local)\SQLEXPRESS"
		m_bAttestation = True
		m_strUserName = Nothing
		m_strPassword = Nothing
		m_strDatabaseName = "MESActionDB"
		m_lngConnectionTime = 10
		m_intRetryCount = 3
		m_strActionID = GenerateGUID("{}-")
		m_lngSQLTimeout = 30
	End Sub

	''' <summary>
	''' Field order: server, auth flag, user, password, database, connection time, retry count,
	''' ActionID, SQL timeout (as SaveCSVParameter writes them).
	''' </summary>
	Private Sub LoadCSVParameter(ByVal strParameter As String)
		Dim intAdtNumber As Short
		Dim strAuth As String = ""
		Dim intIndex As Integer = CSVToStart(strParameter)
		Call CSVToStr(intIndex, m_strSQLServerName)
		' Any nonzero number turns authentication on.
		Call CSVToShort(intIndex, intAdtNumber)
		m_bAttestation = (intAdtNumber <> 0)
		' A value of exactly vbLf means no user name or password and becomes Nothing. This matches
		' the vbLf that SaveCSVParameter writes for an empty value.
		Call CSVToStr(intIndex, strAuth)
		m_strUserName = IIf(strAuth <> vbLf, strAuth, Nothing)
		Call CSVToStr(intIndex, strAuth)
		m_strPassword = IIf(strAuth <> vbLf, strAuth, Nothing)
		Call CSVToStr(intIndex, m_strDatabaseName)
		Call CSVToLong(intIndex, m_lngConnectionTime)
		Call CSVToShort(intIndex, m_intRetryCount)
		Call CSVToStr(intIndex, m_strActionID)
		Call CSVToLong(intIndex, m_lngSQLTimeout)
		Call CSVToEnd(intIndex)
	End Sub

	Private Function SaveCSVParameter() As String
		SaveCSVParameter = ""
		Dim intIndex As Integer = ToCSVStart()
		' Connection values come from the form's DbConnection, while ActionID comes from this
		' class, so it keeps its value across edits.
		With m_cfrmProProcess.DbConnection
			Call StrToCSV(intIndex, .ServerName)
			Call ShortToCSV(intIndex, .AttestationListIndex)
			Call StrToCSV(intIndex, IIf(.UserName <> vbNullString, .UserName, vbLf))
			Call StrToCSV(intIndex, IIf(.Password <> vbNullString, .Password, vbLf))
			Call StrToCSV(intIndex, .DatabaseName)
			Call LongToCSV(intIndex, .ConnectionTime)
			Call ShortToCSV(intIndex, .RetryCount)
			Call StrToCSV(intIndex, m_strActionID)
			Call LongToCSV(intIndex, .SQLTimeout)
		End With
		Call ToCSVEnd(intIndex, SaveCSVParameter)
	End Function

	''' <summary>
	''' Copies the connection settings and the given table name onto the access object; InitAction
	''' calls it once per table. It does nothing before the access object exists.
	''' </summary>
	Private Sub SetDBAccessProperty(ByVal DBTableName As String)
		If m_cDBAccess Is Nothing Then Exit Sub
		Dim fso As New Scripting.FileSystemObject
		Dim strTempFolderName As String = fso.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path
		With m_cDBAccess
			.SQLServerName = m_strSQLServerName
			.Attestation = m_bAttestation
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			.SQLTimeout = m_lngSQLTimeout
			.ActionId = m_strActionID
			.DBTableName = DBTableName
			' An empty temp path falls back to "c:", and a backslash is always appended, so
			' C:\Temp becomes C:\Temp\.
			If strTempFolderName = vbNullString Then strTempFolderName = "c:"
			.TempFolderName = strTempFolderName & "\"
		End With
	End Sub

End Class
