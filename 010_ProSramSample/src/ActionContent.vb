Option Strict Off
Option Explicit On
''' <summary>
''' The action the runtime loads (modelled on 009's ActionContent): the settings sheet, and on each
''' trigger the SRAM sampling backup data of the selected stations and groups into the database.
''' </summary>
<ComClass(ActionContent.ClassId, ActionContent.InterfaceId, ActionContent.EventsId)> Public Class ActionContent

	''' <summary>
	''' The three GUIDs feed the ComClass attribute and fix the COM class, interface and events
	''' identities, so changing one breaks existing registrations.
	''' </summary>
	Public Const ClassId As String = "CF843845-4A3F-4269-A707-FB386AEBC586"
	Public Const InterfaceId As String = "E416E8EB-ADE2-43CB-8D2C-7AE4C855A23C"
	Public Const EventsId As String = "2F7E4404-CB6C-4FBF-AD69-127B82DA21A7"

	'===============================================<<Definitions>>
	Private Const API_NAME = "ProSramSample:"
	''' <summary>
	''' This is the only table name the action uses; InitAction passes it to SetDBAccessProperty as
	''' DBTableName.
	''' </summary>
	Private Const constSramSampleTbl As String = "A_SramSamplingDataUpload"
	'************************************************************<<PRO-SERVER DEFINIITON>>
	Private m_hPfnCtrl As Integer
	''' <summary>
	''' Zero means creation failed: InitAction then skips all database work, and DeleteAction
	''' releases only a non-zero handle.
	''' </summary>
	Private m_hProServerHandle As Integer
	''' <summary>
	''' Holds the action name plus ":", used after API_NAME in log sources; for example "Act1" gives
	''' "ProSramSample:Act1:".
	''' </summary>
	Private m_varActionName As Object
	'************************************************************<<CONFIGURATION DEFINIITON(DBAccessODBC)>>
	Private m_strSQLServerName As String
	Private m_bAttestation As Boolean
	''' <summary>
	''' An empty user name or password is held as Nothing and stored in the CSV as a lone vbLf.
	''' </summary>
	Private m_strUserName As String
	Private m_strPassword As String
	Private m_strDatabaseName As String
	Private m_lngConnectionTime As Integer
	Private m_intRetryCount As Short
	''' <summary>
	''' Created once on first setup and written back from this field, never from the form, so
	''' editing the sheet keeps it.
	''' </summary>
	Private m_strActionID As String
	Private m_lngSQLTimeout As Integer

	''' <summary>
	''' Set only by InitAction; WriteAction refuses to sample while it is False.
	''' </summary>
	Private m_bInitStatus As Boolean
	'************************************************************<<PRO-SERVER CLASS DEFINIITION>>
	Private m_cDBAccess As clsDBAccessSampling
	''' <summary>
	''' Filled by LoadParameter during InitAction and passed to every sampling run; DeleteAction
	''' leaves one element holding Nothing.
	''' </summary>
	Private m_cNode() As clsNodeManagement
	''' <summary>
	''' Lives only inside ParameterSheet; SaveCSVParameter reads from it, so it must run before
	''' Dispose.
	''' </summary>
	Private m_cfrmProSramSample As frmProSramSample

	''' <summary>
	''' Creates the handle, copies the settings, opens the database, loads the stations and closes
	''' it again, returning 0 or 1. The settings are whatever Parameter last loaded, so Parameter
	''' must be set first.
	''' </summary>
	Public Function InitAction(ByRef hPfnCtrl As Integer, ByRef ActionName As Object) As Integer
		On Error GoTo ErrorHandler

		Dim lngErrorcode As Integer
		Dim strMessage() As String = {""}

		' Starts as success; each failing branch below overwrites it with 1.
		InitAction = ERR_SUCCESS
		m_hPfnCtrl = hPfnCtrl
		m_hProServerHandle = CreateProServerHandle
		m_varActionName = ActionName & ":"
		m_cDBAccess = New clsDBAccessSampling
		m_cDBAccess.ActionName = ActionName

		If m_hProServerHandle <> 0 Then
			Call SetDBAccessProperty(constSramSampleTbl)
			If m_cDBAccess.DbOpen = ERR_SUCCESS Then
				' A failed load fetches the last error's code and message and reports them under
				' API_NAME plus the action name.
				If m_cDBAccess.LoadParameter(m_cNode) <> ERR_SUCCESS Then
					Call GetLastError(lngErrorcode, strMessage)
					Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
					InitAction = 1
				End If
				' The connection is closed whether or not the load worked, so it is held open only
				' for loading.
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

		' WriteAction later reads this flag, so it mirrors the return value exactly.
		m_bInitStatus = (InitAction = ERR_SUCCESS)
		If m_bInitStatus Then
			Call EasyOutputLog(64, API_NAME & m_varActionName, "Init Action success!")
		Else
			Call EasyOutputLog(64, API_NAME & m_varActionName, "Init Action failure")
		End If
		' UnLock runs on every exit, the error handler included.
		Call UnLock()
		Exit Function
ErrorHandler:
		' Any runtime error lands here: Err.Description becomes the only message, the DB object is
		' closed if it exists, and init is marked failed.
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
		ReadAction = ERR_SUCCESS
		Call EasyOutputLog(16, API_NAME & m_varActionName, "Read Action End")
	End Function

	''' <summary>
	''' On each trigger, passes the handle, log prefix and loaded stations to SramSampleReadAction
	''' and returns its result. Before a successful InitAction, it returns the fixed error code
	''' instead.
	''' </summary>
	Public Function WriteAction(ByVal sinNodeName As String, ByVal wAppKind As Short, ByRef pinData As Object, ByVal inDataCount As Short) As Integer
		On Error GoTo ErrorHandler

		Dim strMessage() As String = {""}

		Call EasyOutputLog(8, API_NAME & m_varActionName, "Write Action Start")
		If m_bInitStatus = True Then
			WriteAction = m_cDBAccess.SramSampleReadAction(m_hProServerHandle, API_NAME, m_cNode)
		Else
			WriteAction = &HC0B00635
			' The action name falls back to "" when the DB object is Nothing, as it is after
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
			' Leaves a one-element array holding Nothing, not an empty array.
			ReDim m_cNode(0)
			Call DeleteProServerHandle(m_hProServerHandle)
			Call EasyOutputLog(64, API_NAME & m_varActionName, "Delete Pro-Server Handle")
		End If
		Call UnLock()
		Call EasyOutputLog(64, API_NAME & m_varActionName, "Delete Action End")
	End Sub

	Public Function ShowAction() As Integer
		Call EasyOutputLog(8, API_NAME & m_varActionName, "Show Action Start")
		ShowAction = ERR_SUCCESS
		Call EasyOutputLog(16, API_NAME & m_varActionName, "Show Action End")
	End Function

	''' <summary>
	''' Returns 1 with the new CSV in soutParameter when the sheet is accepted, else 2.
	''' </summary>
	Public Function ParameterSheet(ByVal sinParameter As String, ByRef soutParameter As String) As Integer
		' An empty input marks first setup, so defaults with a fresh ActionID are loaded instead
		' of parsing the CSV.
		Dim blnFistSetup As Boolean = (sinParameter = "")

		If blnFistSetup Then
			Call SetDefaultParameter()
		Else
			Call LoadCSVParameter(sinParameter)
		End If

		m_cfrmProSramSample = New frmProSramSample
		With m_cfrmProSramSample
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

		' A dialog exception is shown in a message box and swallowed, so the result flag is still
		' read.
		Try
			m_cfrmProSramSample.ShowDialog()
		Catch objError As System.Exception
			MsgBox(objError.Message)
		End Try
		If m_cfrmProSramSample.bProSramSampleSheetResult = True Then
			' Must run before Dispose below, since SaveCSVParameter reads the form's DbConnection.
			soutParameter = SaveCSVParameter()
			ParameterSheet = 1
		Else
			ParameterSheet = 2
		End If
		m_cfrmProSramSample.Dispose()
		m_cfrmProSramSample = Nothing
	End Function

	Public WriteOnly Property Parameter() As String
		Set(Value As String)
			' Only fills the fields that InitAction later copies; nothing is validated here.
			Call LoadCSVParameter(Value)
		End Set
	End Property

	Public ReadOnly Property DefaultAppKind() As Short
		Get
			DefaultAppKind = 2
		End Get
	End Property

	''' <summary>
	''' User name and password start as Nothing and the ActionID as a new GUID; the other values are
	''' fixed defaults.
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
		' Each CSVTo* call reads the next field at intIndex and moves it on, so this order must
		' match SaveCSVParameter field for field.
		Dim intIndex As Integer = CSVToStart(strParameter)

		Call CSVToStr(intIndex, m_strSQLServerName)
		Call CSVToShort(intIndex, intAdtNumber)
		' A stored index of 0 gives False; 1 or any other non-zero value gives True.
		m_bAttestation = (intAdtNumber <> 0)
		Call CSVToStr(intIndex, strAuth)
		' A lone vbLf means empty: a blank user saved as vbLf loads back as Nothing.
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
		' Writes the nine fields in LoadCSVParameter's order, taking all but the ActionID from the
		' form's DbConnection.
		Dim intIndex As Integer = ToCSVStart()
		SaveCSVParameter = ""
		With m_cfrmProSramSample.DbConnection
			Call StrToCSV(intIndex, .ServerName)
			Call ShortToCSV(intIndex, .AttestationListIndex)
			' In VB both Nothing and "" compare equal to vbNullString, so either is written as
			' vbLf.
			Call StrToCSV(intIndex, IIf(.UserName <> vbNullString, .UserName, vbLf))
			Call StrToCSV(intIndex, IIf(.Password <> vbNullString, .Password, vbLf))
			Call StrToCSV(intIndex, .DatabaseName)
			Call LongToCSV(intIndex, .ConnectionTime)
			Call ShortToCSV(intIndex, .RetryCount)
			Call StrToCSV(intIndex, m_strActionID)
			Call LongToCSV(intIndex, .SQLTimeout)
		End With
		' ToCSVEnd receives the return value, which otherwise stays "".
		Call ToCSVEnd(intIndex, SaveCSVParameter)
	End Function

	''' <summary>
	''' Copies every connection setting, the given table name and the temp folder path to the DB
	''' access object.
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
