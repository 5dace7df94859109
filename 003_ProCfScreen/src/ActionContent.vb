Option Strict Off
Option Explicit On

Imports DBConCtl
''' <summary>
''' The action's start: the COM class the host loads. InitAction reads the station settings,
''' WriteAction collects the capture files of every station, DeleteAction frees the handle.
''' </summary>
<ComClass(ActionContent.ClassId, ActionContent.InterfaceId, ActionContent.EventsId)> Public Class ActionContent

	''' <summary>
	''' These three identifiers are the COM class, interface and events IDs used by the ComClass
	''' attribute. Changing any of them gives the class a different COM identity.
	''' </summary>
	Public Const ClassId As String = "42D3F1AC-3B7A-4BAA-B6DD-776085A752F3"
	Public Const InterfaceId As String = "4F25491D-DA94-421A-A201-A801FE4EB151"
	Public Const EventsId As String = "0C9F89FF-7982-4B3C-950A-1D63E4D89299"

	''' <summary>
	''' This prefix is put in front of the action name in every log and error message.
	''' </summary>
	Private Const API_NAME = "ProCfScreen:"
	''' <summary>
	''' This table holds the per-station settings and is handed to the DB access object as
	''' DBTableName.
	''' </summary>
	Private Const constCfScreenTbl As String = "A_CfScreenFileUpload"

	Private m_hPfnCtrl As Integer
	Private m_hProServerHandle As Integer
	''' <summary>
	''' Holds the action name with ":" appended, as used in the log lines.
	''' </summary>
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

	''' <summary>
	''' This flag is set only by InitAction, and WriteAction does no work unless it is True.
	''' </summary>
	Private m_bInitStatus As Boolean
	Private m_cDBAccess As clsDBAccessCFScreen
	''' <summary>
	''' Station settings filled by LoadParameter. Index 0 is a placeholder, and stations start at
	''' index 1.
	''' </summary>
	Private m_cCfScreenDB() As clsNodeManagement
	Private m_cfrmProCfScreen As frmProCfScreen

	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' The connection fields are filled only by Parameter or ParameterSheet, so one of them must
	''' run before this. Returns 0 on success and 1 on any failure.
	''' </summary>
	Public Function InitAction(ByRef hPfnCtrl As Integer, ByRef ActionName As Object) As Integer
		On Error GoTo ErrorHandler

		Dim lngErrorcode As Integer
		Dim strMessage() As String = {""}

		InitAction = RET_SUCCESS
		m_hPfnCtrl = hPfnCtrl
		' A handle of 0 means creation failed. InitAction then skips all database work and reports
		' failure.
		m_hProServerHandle = CreateProServerHandle
		m_varActionName = ActionName & ":"

		m_cDBAccess = New clsDBAccessCFScreen
		m_cDBAccess.ActionName = ActionName
		m_cDBAccess.ProServerHandle = m_hProServerHandle
		m_cDBAccess.ApiName = API_NAME

		If m_hProServerHandle <> 0 Then
			' Must come before DbOpen, because DbOpen reads the server, login and timeout values
			' this copies in.
			Call SetDBAccessProperty()
			If m_cDBAccess.DbOpen = RET_SUCCESS Then
				If m_cDBAccess.LoadParameter(m_cCfScreenDB) <> RET_SUCCESS Then
					Call GetLastError(lngErrorcode, strMessage)
					Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
					InitAction = 1
				End If
				' The connection is open only while the settings load, and it is closed whether
				' the load succeeded or not.
				Call m_cDBAccess.DbClose()
			Else
				Call GetLastError(lngErrorcode, strMessage)
				Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
				InitAction = 1
			End If
			' These two calls run whenever a handle exists, even if the settings failed to load.
			Call SetOldFileTimeStamp()
			Call MakeCfFileListFolder(m_strActionID)
		Else
			Call EasyOutputLog(4, API_NAME & m_varActionName, "Can't create Pro-Server handle.")
			InitAction = 1
		End If

		' WriteAction is enabled only when every step above left the return value at success.
		m_bInitStatus = (InitAction = RET_SUCCESS)
		Call EasyOutputLog(64, API_NAME & m_varActionName, IIf(m_bInitStatus, "Init Action success!", "Init Action failure"))
		' UnLock is called on the normal path and on the error path alike.
		Call UnLock()
		Exit Function

' Any runtime error ends here. The message is reported, the connection is closed if the access
' object exists, and the action stays uninitialised.
ErrorHandler:
		ReDim strMessage(0)
		strMessage(0) = Err.Description
		InitAction = 1
		Call OutputErrorMessageEx(m_hProServerHandle, MSG_SYSTEM_ERROR, strMessage, API_NAME & ActionName)
		If Not (m_cDBAccess Is Nothing) Then m_cDBAccess.DbClose()
		m_bInitStatus = False
		Call UnLock()
	End Function

	''' <summary>
	''' Reading is not supported by this action; the method always returns success.
	''' </summary>
	Public Function ReadAction(ByVal sinNodeName As String, ByVal wAppKind As Short, ByRef poutData As Object, ByVal inDataCount As Short) As Integer
		ReadAction = RET_SUCCESS
	End Function

	Public Function WriteAction(ByVal sinNodeName As String, ByVal wAppKind As Short, ByRef pinData As Object, ByVal inDataCount As Short) As Integer
		On Error GoTo ErrorHandler

		Dim strMessage() As String = {""}

		Call EasyOutputLog(8, API_NAME & m_varActionName, "Write Action Start")
		If m_bInitStatus = True Then
			' Returns the first error code met across the stations, or 0.
			WriteAction = m_cDBAccess.CfScreenReadAction(m_cCfScreenDB)
		Else
			' This code is returned and reported when WriteAction is called without a successful
			' InitAction.
			WriteAction = &HC0B00635
			Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00635, strMessage, API_NAME & If(m_cDBAccess Is Nothing, "", m_cDBAccess.ActionName))
		End If
		Call UnLock()
		Call EasyOutputLog(16, API_NAME & m_varActionName, "Write Action End")
		Exit Function

ErrorHandler:
		ReDim strMessage(0)
		strMessage(0) = Err.Description
		' A runtime error during the collection makes WriteAction return -1.
		WriteAction = -1
		Call OutputErrorMessageEx(m_hProServerHandle, MSG_SYSTEM_ERROR, strMessage, API_NAME & If(m_cDBAccess Is Nothing, "", m_cDBAccess.ActionName))
		Call UnLock()
	End Function

	''' <summary>
	''' Clears the access object and releases the handle. The handle field keeps its old value
	''' afterwards.
	''' </summary>
	Public Sub DeleteAction()
		If m_hProServerHandle <> 0 Then
			m_cDBAccess = Nothing
			Call DeleteProServerHandle(m_hProServerHandle)
		End If
		Call UnLock()
		Call EasyOutputLog(64, API_NAME & m_varActionName, "Delete Action End")
	End Sub

	Public Function ShowAction() As Integer
		ShowAction = RET_SUCCESS
	End Function

	''' <summary>
	''' Returns 1 with the new CSV in soutParameter when the sheet is accepted, otherwise 2.
	''' </summary>
	Public Function ParameterSheet(ByVal sinParameter As String, ByRef soutParameter As String) As Integer
		' An empty parameter string means first setup, so defaults are used instead of parsing.
		Dim blnFistSetup As Boolean

		If sinParameter <> "" Then
			Call LoadCSVParameter(sinParameter)
			blnFistSetup = False
		Else
			Call SetDefaultParameter()
			blnFistSetup = True
		End If

		m_cfrmProCfScreen = New frmProCfScreen
		With m_cfrmProCfScreen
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

		Try
			' An exception from the dialog is only shown in a message box. The sheet result is
			' still read afterwards.
			m_cfrmProCfScreen.ShowDialog()
		Catch objError As System.Exception
			MsgBox(objError.Message)
		End Try
		If m_cfrmProCfScreen.bProCFScreenSheetResult = True Then
			soutParameter = SaveCSVParameter()
			ParameterSheet = 1
		Else
			ParameterSheet = 2
		End If
		' The form is disposed on both the accepted and the cancelled path.
		m_cfrmProCfScreen.Dispose()
		m_cfrmProCfScreen = Nothing
	End Function

	''' <summary>
	''' This lets the host hand over the stored CSV so that InitAction has connection settings to
	''' copy.
	''' </summary>
	Public WriteOnly Property Parameter() As String
		Set(Value As String)
			Call LoadCSVParameter(Value)
		End Set
	End Property

	''' <summary>
	''' Always 2.
	''' </summary>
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
		' ActionID keys this action's rows in the station table, so a freshly generated one starts
		' with no stations.
		m_strActionID = GenerateGUID("{}-")
		m_lngSQLTimeout = 30
	End Sub

	''' <summary>
	''' Same nine fields as SaveCSVParameter: server, auth index, user, password, database,
	''' connection time, retry count, ActionID, SQL timeout. A lone line feed stands for an empty
	''' user name or password.
	''' </summary>
	Private Sub LoadCSVParameter(ByVal strParameter As String)
		Dim intAdtNumber As Short
		Dim strAuth As String = ""
		Dim intIndex As Integer

		' The index returned by CSVToStart is threaded through every read, so the fields must be
		' read in exactly the order SaveCSVParameter writes them.
		intIndex = CSVToStart(strParameter)
		Call CSVToStr(intIndex, m_strSQLServerName)
		Call CSVToShort(intIndex, intAdtNumber)
		' Any nonzero index becomes True; for example 0 gives False and 1 gives True.
		m_bAttestation = (intAdtNumber <> 0)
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

	''' <summary>
	''' The values are taken from the dialog's connection panel, except ActionID, which keeps the
	''' loaded or generated value so the station rows stay linked.
	''' </summary>
	Private Function SaveCSVParameter() As String
		Dim intIndex As Integer

		SaveCSVParameter = ""
		intIndex = ToCSVStart()
		With m_cfrmProCfScreen.DbConnection
			Call StrToCSV(intIndex, .ServerName)
			Call ShortToCSV(intIndex, .AttestationListIndex)
			' An empty user name is written as a line feed, which LoadCSVParameter turns back into
			' Nothing.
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
	''' Copies the connection fields into the access object, together with the table name and a temp
	''' folder path.
	''' </summary>
	Private Sub SetDBAccessProperty()
		Dim fso As Scripting.FileSystemObject
		Dim strTempFolderName As String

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
			.DBTableName = constCfScreenTbl
			fso = New Scripting.FileSystemObject
			strTempFolderName = fso.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path
			' The path always ends with "\". For example, a temp path of "C:\Temp" becomes
			' "C:\Temp\", and a blank one becomes "c:\".
			If strTempFolderName = vbNullString Then strTempFolderName = "c:"
			.TempFolderName = strTempFolderName & "\"
		End With
	End Sub

End Class
