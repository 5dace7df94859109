Option Strict Off
Option Explicit On

''' <summary>
''' The action the runtime loads: writes the chosen recipes as CSV files to the stations' CF cards.
''' </summary>
<ComClass(ActionContent.ClassId, ActionContent.InterfaceId, ActionContent.EventsId)> Public Class ActionContent

	''' <summary>
	''' These are the COM class, interface and events IDs that the ComClass attribute uses. Changing
	''' any of them changes the COM identity.
	''' </summary>
	Public Const ClassId As String = "CDC765D9-6D0C-4A68-B8FE-3E5BE84ACED3"
	Public Const InterfaceId As String = "30C37AFE-368E-4A3E-9F73-46FE4A750126"
	Public Const EventsId As String = "55233948-26A0-488B-8704-9404FD789D28"

	Private Const API_NAME = "ProCfRecipe:"
	''' <summary>
	''' The per-station recipe settings table, passed in as DBTableName.
	''' </summary>
	Private Const constCfRecipeParamTable As String = "A_CfRecipeDownload"

	Private m_hPfnCtrl As Integer
	Private m_hProServerHandle As Integer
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

	Private m_bInitStatus As Boolean
	Private m_cDBAccess As clsDBAccessCfRecipe
	''' <summary>
	''' Index 0 is a placeholder and stations run from index 1. DeleteAction and InitAction both
	''' reset it to the placeholder only.
	''' </summary>
	Private m_cNode() As clsNodeManagement
	Private m_cfrmProCfRecipe As frmCfRecipe

	''' <summary>
	''' Unlike the other actions, the settings are copied in before the handle is checked, and the
	''' temp path comes from IO.Path.GetTempPath. Parameter or ParameterSheet must run first to fill
	''' the fields.
	''' </summary>
	Public Function InitAction(ByRef hPfnCtrl As Integer, ByRef ActionName As Object) As Integer
		On Error GoTo ErrorHandler

		Dim lngErrorcode As Integer
		Dim strMessage() As String = {""}

		InitAction = 0
		m_hPfnCtrl = hPfnCtrl
		m_hProServerHandle = CreateProServerHandle
		m_varActionName = ActionName & ":"
		' An array even when the settings cannot be read, so WriteAction loops over nothing.
		ReDim m_cNode(0)

		m_cDBAccess = New clsDBAccessCfRecipe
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
			.ActionName = ActionName
			.DBTableName = constCfRecipeParamTable
			' GetTempPath returns the path with a trailing separator, so nothing is appended.
			.TempFolderName = IO.Path.GetTempPath()
		End With

		' A handle of 0 skips the database and fails the action.
		If m_hProServerHandle <> 0 Then
			If m_cDBAccess.DbOpen = 0 Then
				If m_cDBAccess.LoadParameter(m_cNode) <> 0 Then
					Call GetLastError(lngErrorcode, strMessage)
					Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
					InitAction = 1
				End If
				' Closed whether or not LoadParameter succeeded.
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

		' Only a clean pass through every step above enables WriteAction.
		m_bInitStatus = (InitAction = 0)
		Call EasyOutputLog(64, API_NAME & m_varActionName, IIf(m_bInitStatus, "Init Action success!", "Init Action failure"))
		Call UnLock()
		Exit Function

ErrorHandler:
		ReDim strMessage(0)
		strMessage(0) = Err.Description
		InitAction = 1
		' Runtime errors are reported under the same code that modCfScreenDefine names
		' MSG_SYSTEM_ERROR.
		Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00601, strMessage, API_NAME & ActionName)
		If Not (m_cDBAccess Is Nothing) Then m_cDBAccess.DbClose()
		m_bInitStatus = False
		Call UnLock()
	End Function

	''' <summary>
	''' No read support; always returns 0.
	''' </summary>
	Public Function ReadAction(ByVal sinNodeName As String, ByVal wAppKind As Short, ByRef poutData As Object, ByVal inDataCount As Short) As Integer
		ReadAction = 0
	End Function

	Public Function WriteAction(ByVal sinNodeName As String, ByVal wAppKind As Short, ByRef pinData As Object, ByVal inDataCount As Short) As Integer
		On Error GoTo ErrorHandler

		Dim strMessage() As String = {""}

		Call EasyOutputLog(8, API_NAME & m_varActionName, "Write Action Start")
		If m_bInitStatus = True Then
			' The handle and the API prefix are passed in on each call rather than stored in the
			' access object.
			WriteAction = m_cDBAccess.CfRecipeReadAction(m_hProServerHandle, API_NAME, m_cNode)
		Else
			' Returned and logged when WriteAction is called without a successful InitAction.
			WriteAction = &HC0B00635
			Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00635, strMessage, API_NAME & m_varActionName)
		End If
		Call UnLock()
		Call EasyOutputLog(16, API_NAME & m_varActionName, "Write Action End")
		Exit Function

ErrorHandler:
		ReDim strMessage(0)
		strMessage(0) = Err.Description
		' A runtime error during the write returns -1.
		WriteAction = -1
		Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00601, strMessage, API_NAME & m_varActionName)
		Call UnLock()
	End Function

	''' <summary>
	''' The handle is zeroed after release, so calling DeleteAction again skips
	''' DeleteProServerHandle.
	''' </summary>
	Public Sub DeleteAction()
		If m_hProServerHandle <> 0 Then
			Call DeleteProServerHandle(m_hProServerHandle)
			m_hProServerHandle = 0
		End If
		m_cDBAccess = Nothing
		ReDim m_cNode(0)
		Call UnLock()
		Call EasyOutputLog(64, API_NAME & m_varActionName, "Delete Action End")
	End Sub

	Public Function ShowAction() As Integer
		ShowAction = 0
	End Function

	''' <summary>
	''' Returns 1 with the new CSV in soutParameter when the sheets are accepted, otherwise 2.
	''' </summary>
	Public Function ParameterSheet(ByVal sinParameter As String, ByRef soutParameter As String) As Integer
		' An empty parameter string marks the first setup and selects the defaults.
		Dim blnFirstSetup As Boolean = (sinParameter = "")

		If blnFirstSetup Then
			Call SetDefaultParameter()
		Else
			Call LoadCSVParameter(sinParameter)
		End If

		m_cfrmProCfRecipe = New frmCfRecipe
		With m_cfrmProCfRecipe
			.IsFirstSetup = blnFirstSetup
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

		Try
			' An exception from the dialog is only shown in a message box. The sheet result is
			' still checked afterwards.
			m_cfrmProCfRecipe.ShowDialog()
		Catch objError As System.Exception
			MsgBox(objError.Message)
		End Try
		' Only an accepted sheet produces a new CSV string; a cancelled one leaves soutParameter
		' untouched.
		If m_cfrmProCfRecipe.bProCfRecipeSheetResult = True Then
			soutParameter = SaveCSVParameter()
			ParameterSheet = 1
		Else
			ParameterSheet = 2
		End If

		m_cfrmProCfRecipe.Dispose()
		m_cfrmProCfRecipe = Nothing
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

	Private Sub SetDefaultParameter()
		m_strSQLServerName = "(local)\SQLEXPRESS"
		m_bAttestation = True
		m_strUserName = Nothing
		m_strPassword = Nothing
		m_strDatabaseName = "MESActionDB"
		m_lngConnectionTime = 10
		m_intRetryCount = 3
		' A new ActionID keys a fresh, empty set of station rows.
		m_strActionID = GenerateGUID("{}-")
		m_lngSQLTimeout = 30
	End Sub

	''' <summary>
	''' Same field order as SaveCSVParameter: server, auth flag, user, password, database,
	''' connection time, retry count, ActionID, SQL timeout.
	''' </summary>
	Private Sub LoadCSVParameter(ByVal strParameter As String)
		Dim intAdtNumber As Short
		Dim strAuth As String = ""
		Dim intIndex As Integer

		' Every read advances the shared index, so the order must match SaveCSVParameter field for
		' field.
		intIndex = CSVToStart(strParameter)
		Call CSVToStr(intIndex, m_strSQLServerName)
		Call CSVToShort(intIndex, intAdtNumber)
		' Any nonzero value gives True; for example 0 gives False and 1 gives True.
		m_bAttestation = (intAdtNumber <> 0)
		Call CSVToStr(intIndex, strAuth)
		' A lone line feed stands for no user name and becomes Nothing; the same rule applies to
		' the password below.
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
		Dim intIndex As Integer

		SaveCSVParameter = ""
		intIndex = ToCSVStart()
		' Connection values come from the dialog's panel. The ActionID is not taken from the
		' dialog, so the existing station rows keep their key.
		With m_cfrmProCfRecipe.DbConnection
			Call StrToCSV(intIndex, .ServerName)
			Call ShortToCSV(intIndex, .AttestationListIndex)
			' An empty or missing user name is written as a line feed, so the field is never blank
			' in the CSV.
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

End Class
