Option Strict Off
Option Explicit On
''' <summary>
''' The action the runtime loads (modelled on 009's ActionContent): the settings sheet, and on each
''' trigger the SRAM alarm history of the selected stations and blocks into the database.
''' </summary>
<ComClass(ActionContent.ClassId, ActionContent.InterfaceId, ActionContent.EventsId)> Public Class ActionContent

	''' <summary>
	''' The ComClass attribute takes these as the COM class, interface and events GUIDs; altering
	''' one breaks existing registrations.
	''' </summary>
	Public Const ClassId As String = "124C1B6F-7BB2-4B2D-A84B-636DA7BF2666"
	Public Const InterfaceId As String = "D652FFB5-2D2E-4D7A-A156-58F7D98D93E9"
	Public Const EventsId As String = "BBC89E26-9BED-4A53-A2B0-8326660F770A"

	'===============================================<<Definitions>>
	Private Const API_NAME = "ProSramAlarm:"
	''' <summary>
	''' This action's only table, passed to SetDBAccessProperty by InitAction.
	''' </summary>
	Private Const constSramAlarmTbl As String = "A_SramAlarmUpload"
	'************************************************************<<PRO-SERVER DEFINIITON>>
	Private m_hPfnCtrl As Integer
	''' <summary>
	''' Zero signals a failed creation: InitAction skips the database, and DeleteAction frees only a
	''' non-zero handle.
	''' </summary>
	Private m_hProServerHandle As Integer
	''' <summary>
	''' Holds the action name followed by ":", so "Act1" yields the log source "ProSramAlarm:Act1:".
	''' </summary>
	Private m_varActionName As Object
	'************************************************************<<CONFIGURATION DEFINIITON(DBAccessODBC)>>
	Private m_strSQLServerName As String
	Private m_bAttestation As Boolean
	''' <summary>
	''' An empty user name or password is held as Nothing; the CSV carries it as one vbLf.
	''' </summary>
	Private m_strUserName As String
	Private m_strPassword As String
	Private m_strDatabaseName As String
	Private m_lngConnectionTime As Integer
	Private m_intRetryCount As Short
	''' <summary>
	''' Made once on first setup and saved from this field, never from the form, so the sheet cannot
	''' change it.
	''' </summary>
	Private m_strActionID As String
	Private m_lngSQLTimeout As Integer

	''' <summary>
	''' Assigned only in InitAction; WriteAction does no collection while it is False.
	''' </summary>
	Private m_bInitStatus As Boolean
	'************************************************************<<PRO-SERVER CLASS DEFINIITION>>
	Private m_cDBAccess As clsDBAccessAlarmHistory
	''' <summary>
	''' Loaded by LoadParameter in InitAction and given to each collection run; after DeleteAction
	''' it holds a single Nothing.
	''' </summary>
	Private m_cNode() As clsNodeManagement
	''' <summary>
	''' Only alive inside ParameterSheet; SaveCSVParameter depends on it and must come before
	''' Dispose.
	''' </summary>
	Private m_cfrmProSramAlarm As frmProSramAlarm

	''' <summary>
	''' Creates the handle, copies the settings, opens the database, loads the stations and closes
	''' it, returning E_NOERR (0) or 1. The settings come from the last Parameter call, which must
	''' therefore precede this one.
	''' </summary>
	Public Function InitAction(ByRef hPfnCtrl As Integer, ByRef ActionName As Object) As Integer
		On Error GoTo ErrorHandler

		Dim lngErrorcode As Integer
		Dim strMessage() As String = {""}

		' Starts as success; a failing branch sets it to 1.
		InitAction = CfAlarmErr.E_NOERR
		m_hPfnCtrl = hPfnCtrl
		m_hProServerHandle = CreateProServerHandle
		m_varActionName = ActionName & ":"
		m_cDBAccess = New clsDBAccessAlarmHistory
		m_cDBAccess.ActionName = ActionName

		If m_hProServerHandle <> 0 Then
			Call SetDBAccessProperty(constSramAlarmTbl)
			If m_cDBAccess.DbOpen = CfAlarmErr.E_NOERR Then
				' If the load fails, the last error's code and message are fetched and reported
				' under API_NAME and the action name.
				If m_cDBAccess.LoadParameter(m_cNode) <> CfAlarmErr.E_NOERR Then
					Call GetLastError(lngErrorcode, strMessage)
					Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
					InitAction = 1
				End If
				' Closed after the load either way, so no connection is kept open between calls.
				Call m_cDBAccess.DbClose()
			Else
				Call GetLastError(lngErrorcode, strMessage)
				Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
				InitAction = 1
			End If
		Else
			Call EasyOutputLog(4, API_NAME & m_varActionName, "Can't create Pro-Server handle.")
			InitAction = 1
		End If

		' WriteAction relies on this flag, which tracks whether the return value is success.
		m_bInitStatus = (InitAction = CfAlarmErr.E_NOERR)
		If m_bInitStatus Then
			Call EasyOutputLog(64, API_NAME & m_varActionName, "Init Action success!")
		Else
			Call EasyOutputLog(64, API_NAME & m_varActionName, "Init Action failure")
		End If
		' UnLock is reached on every exit, the error handler too.
		Call UnLock()
		Exit Function
ErrorHandler:
		' On any runtime error, Err.Description is the single message, an existing DB object is
		' closed, and init is marked failed.
		ReDim strMessage(0)
		strMessage(0) = Err.Description
		InitAction = 1
		Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00601, strMessage, API_NAME & ActionName)
		If Not (m_cDBAccess Is Nothing) Then m_cDBAccess.DbClose()
		m_bInitStatus = False
		Call UnLock()
	End Function

	''' <summary>
	''' Only logs and returns success.
	''' </summary>
	Public Function ReadAction(ByVal sinNodeName As String, ByVal wAppKind As Short, ByRef poutData As Object, ByVal inDataCount As Short) As Integer
		Call EasyOutputLog(8, API_NAME & m_varActionName, "Read Action Start")
		ReadAction = CfAlarmErr.E_NOERR
		Call EasyOutputLog(16, API_NAME & m_varActionName, "Read Action End")
	End Function

	''' <summary>
	''' Per trigger, passes the handle, log prefix and loaded stations to SramAlarmReadAction and
	''' returns its result. Until InitAction succeeds, it returns the fixed error code instead.
	''' </summary>
	Public Function WriteAction(ByVal sinNodeName As String, ByVal wAppKind As Short, ByRef pinData As Object, ByVal inDataCount As Short) As Integer
		On Error GoTo ErrorHandler

		Dim strMessage() As String = {""}

		Call EasyOutputLog(8, API_NAME & m_varActionName, "Write Action Start")
		If m_bInitStatus = True Then
			WriteAction = m_cDBAccess.SramAlarmReadAction(m_hProServerHandle, API_NAME, m_cNode)
		Else
			WriteAction = &HC0B00635
			' The action name becomes "" if the DB object is Nothing, for example after
			' DeleteAction.
			Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00635, strMessage, API_NAME & If(m_cDBAccess Is Nothing, "", m_cDBAccess.ActionName))
		End If
		Call UnLock()
		Call EasyOutputLog(16, API_NAME & m_varActionName, "Write Action End")
		Exit Function
ErrorHandler:
		ReDim strMessage(0)
		strMessage(0) = Err.Description
		' A runtime error returns -1 and reports Err.Description.
		WriteAction = -1
		Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00601, strMessage, API_NAME & If(m_cDBAccess Is Nothing, "", m_cDBAccess.ActionName))
		Call UnLock()
	End Function

	Public Sub DeleteAction()
		If m_hProServerHandle <> 0 Then
			m_cDBAccess = Nothing
			' Leaves one element holding Nothing rather than an empty array.
			ReDim m_cNode(0)
			Call DeleteProServerHandle(m_hProServerHandle)
			Call EasyOutputLog(64, API_NAME & m_varActionName, "Delete Pro-Server Handle")
		End If
		Call UnLock()
		Call EasyOutputLog(64, API_NAME & m_varActionName, "Delete Action End")
	End Sub

	Public Function ShowAction() As Integer
		Call EasyOutputLog(8, API_NAME & m_varActionName, "Show Action Start")
		ShowAction = CfAlarmErr.E_NOERR
		Call EasyOutputLog(16, API_NAME & m_varActionName, "Show Action End")
	End Function

	''' <summary>
	''' Returns 1 with the new CSV in soutParameter when the sheet is accepted, else 2.
	''' </summary>
	Public Function ParameterSheet(ByVal sinParameter As String, ByRef soutParameter As String) As Integer
		' An empty input string means first setup: defaults, with a fresh ActionID, are used
		' instead of the CSV.
		Dim blnFistSetup As Boolean = (sinParameter = "")

		If blnFistSetup Then
			Call SetDefaultParameter()
		Else
			Call LoadCSVParameter(sinParameter)
		End If

		m_cfrmProSramAlarm = New frmProSramAlarm
		With m_cfrmProSramAlarm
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

		' A dialog exception only raises a message box, and the result flag is still evaluated.
		Try
			m_cfrmProSramAlarm.ShowDialog()
		Catch objError As System.Exception
			MsgBox(objError.Message)
		End Try
		If m_cfrmProSramAlarm.bProSramAlarmSheetResult = True Then
			' Must come before Dispose below, as SaveCSVParameter reads the form's DbConnection.
			soutParameter = SaveCSVParameter()
			ParameterSheet = 1
		Else
			ParameterSheet = 2
		End If
		m_cfrmProSramAlarm.Dispose()
		m_cfrmProSramAlarm = Nothing
	End Function

	Public WriteOnly Property Parameter() As String
		Set(Value As String)
			' Only fills the fields that InitAction later copies; no checks are made here.
			Call LoadCSVParameter(Value)
		End Set
	End Property

	Public ReadOnly Property DefaultAppKind() As Short
		Get
			DefaultAppKind = 2
		End Get
	End Property

	''' <summary>
	''' User name and password start as Nothing and the ActionID as a freshly generated GUID;
	''' everything else is a fixed default.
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
	''' Field order and types as 009's: server, auth index (Short), user, password, database,
	''' connection time (Long), retry count (Short), ActionID, SQL timeout (Long).
	''' </summary>
	Private Sub LoadCSVParameter(ByVal strParameter As String)
		Dim intAdtNumber As Short
		Dim strAuth As String = ""
		' Each CSVTo* call consumes the field at intIndex and advances it, so this order must
		' equal SaveCSVParameter's.
		Dim intIndex As Integer = CSVToStart(strParameter)

		Call CSVToStr(intIndex, m_strSQLServerName)
		Call CSVToShort(intIndex, intAdtNumber)
		' A stored index of 0 yields False; 1 or any other non-zero value yields True.
		m_bAttestation = (intAdtNumber <> 0)
		Call CSVToStr(intIndex, strAuth)
		' A single vbLf marks an empty value: a user stored as vbLf reloads as Nothing.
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
		' Emits nine fields in LoadCSVParameter's order; every value except the ActionID comes
		' from the form's DbConnection.
		Dim intIndex As Integer = ToCSVStart()
		SaveCSVParameter = ""
		With m_cfrmProSramAlarm.DbConnection
			Call StrToCSV(intIndex, .ServerName)
			Call ShortToCSV(intIndex, .AttestationListIndex)
			' Nothing and "" both equal vbNullString in VB, so each is saved as vbLf.
			Call StrToCSV(intIndex, IIf(.UserName <> vbNullString, .UserName, vbLf))
			Call StrToCSV(intIndex, IIf(.Password <> vbNullString, .Password, vbLf))
			Call StrToCSV(intIndex, .DatabaseName)
			Call LongToCSV(intIndex, .ConnectionTime)
			Call ShortToCSV(intIndex, .RetryCount)
			Call StrToCSV(intIndex, m_strActionID)
			Call LongToCSV(intIndex, .SQLTimeout)
		End With
		' The return value is passed to ToCSVEnd and otherwise stays "".
		Call ToCSVEnd(intIndex, SaveCSVParameter)
	End Function

	''' <summary>
	''' Sets every connection value, the table name and the temp folder path on the DB access
	''' object.
	''' </summary>
	Private Sub SetDBAccessProperty(ByVal DBTableName As String)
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
			.TempFolderName = System.IO.Path.GetTempPath()
		End With
	End Sub

End Class
