' Implements a COM-visible action that reads connection settings from a CSV parameter string and
' uses them to load sampling and tag definitions from an SQL database, then reads actual data on
' each write call. Settings reach the fields through the Parameter setter or through
' ParameterSheet. ParameterSheet fills a dialog and, if it is accepted, writes the dialog values
' back out in the same CSV field order. InitAction must run after the settings are loaded: it
' creates two Pro-Server handles, copies the settings into a clsDBAccessDataCollection, loads
' cache and tag records, and registers the device cache and queuing records. WriteAction delegates
' to that collection only while m_bInitStatus is True, and DeleteAction stops the cache and
' releases what InitAction created.
Option Strict Off
Option Explicit On

Imports DBConCtl
''' <summary>
''' The three GUID constants feed the ComClass attribute, so changing any of them changes the COM
''' identity that clients register against.
''' </summary>
<ComClass(ActionContent.ClassId, ActionContent.InterfaceId, ActionContent.EventsId)> Public Class ActionContent

	Public Const ClassId As String = "D56990BF-A9FE-4CC8-9391-4273C70286CD"
	Public Const InterfaceId As String = "904CF5E2-C9BE-4C50-8761-E0F7D9F9A528"
	Public Const EventsId As String = "734B9532-F53D-45F8-9673-0E4F984ECADF"

	'===============================================<<Definitions>>
	Private Const OK As Integer = 0
	''' <summary>
	''' Prefixed to every log source and error caller string, followed by the action name, e.g.
	''' "ProActual:Line1:".
	''' </summary>
	Private Const API_NAME = "ProActual:" '<<<<Change the API name>>>>
	Private Const constActualTagTbl As String = "A_ActualTagDevice" '<<<<Constant definition of Actual DB>>>>
	Private Const constCacheTbl As String = "A_ActualDataSampling" '<<<<Constant definition of Actual DB>>>>
    ''' <summary>
    ''' Combined with the action name and constCacheLabel in InitAction: ActionName "Line1" gives
    ''' the cache name "#MES_Line1_DeviceCache".
    ''' </summary>
    Private Const constDiscernment As String = "#MES_" '<<<<Constant definition of Cache DB>>>>
	Private Const constCacheLabel As String = "_DeviceCache" '<<<<Constant definition of Cachetuning label>>>>
	'===============================================<<Variable Definitions>>
	'************************************************************<<PRO-SERVER DEFINIITON>>
	Private m_hPfnCtrl As Integer
	''' <summary>
	''' Used for error output and for every cache and queuing call; InitAction and DeleteAction act
	''' only when both handles are nonzero.
	''' </summary>
	Private m_hProServerHandle As Integer
	''' <summary>
	''' Passed only to ActualReadAction, as its second handle.
	''' </summary>
	Private m_hProServerHandleWR As Integer
	''' <summary>
	''' Holds the action name with a trailing colon, so log sources read as API_NAME followed by,
	''' for example, "Line1:".
	''' </summary>
	Private m_varActionName As Object
	'************************************************************<<CONFIGURATION DEFINIITON(DBAccessODBC)>>
	Private m_strTempFolderName As String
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
	'************************************************************<<CONFIGURATION DEFINIITON(Self definition)>>
	
	Private m_bInitStatus As Boolean
	'************************************************************<<PRO-SERVER CLASS DEFINIITION>>
	Private m_cDBAccess As clsDBAccessDataCollection
	''' <summary>
	''' Filled by LoadActualTagParameter, then passed to the cache, queuing and read calls.
	''' </summary>
	Private m_cActualDB() As clsTagManagement
	''' <summary>
	''' Filled by LoadCacheParameter. While it is Nothing, InitAction skips the whole cache and
	''' queuing block and DeleteAction skips the cache stop.
	''' </summary>
	Private m_cCache As clsCacheManagement
    Private m_cfrmProActual As frmProActual

	Public Sub New()
		MyBase.New()
	End Sub
	
	''' <summary>
	''' Returns 0 only if every step succeeds. A failing step reports GetLastError through
	''' OutputErrorMessageEx and sets the result to 1, but later steps still run. The final result
	''' sets m_bInitStatus, which gates WriteAction.
	''' </summary>
	Public Function InitAction(ByRef hPfnCtrl As Integer, ByRef ActionName As Object) As Integer
		On Error GoTo ErrorHandler
		
		Dim lngErrorcode As Integer
		Dim strMessage() As String = {""}
		
		InitAction = OK '<<<<Return code initialization>>>>
		' This value is provisional; the check after all steps overwrites it from the return code.
		m_bInitStatus = True

        '************************************************************<<Pro-Server handle initialization>>
		m_hPfnCtrl = hPfnCtrl
		
        ' Both handles are created before the check below; if only one succeeds, the Else branch
        ' deletes it.
        m_hProServerHandle = CreateProServerHandle
        m_hProServerHandleWR = CreateProServerHandle
		' ActionName is an Object, so the concatenation converts it to text.
		m_varActionName = ActionName & ":"
		m_strCacheName = constDiscernment & ActionName & constCacheLabel
        '************************************************************<<Initialization of local variables for configuration>>(DBAccessODBC)
        m_cDBAccess = New clsDBAccessDataCollection
        m_cDBAccess.ActionName = ActionName

        If (m_hProServerHandle <> 0) And (m_hProServerHandleWR <> 0) Then 'Master data check-->Pro-Server Handle

            ' Must run before DbOpen, because it copies the server, credentials and timeouts into
            ' the collection; here the table name is the sampling table, for the cache parameter
            ' load.
            Call SetDBAccessProperty(constCacheTbl) 'DBAccessODBC initialization

            If (m_cDBAccess.DbOpen = OK) Then
                '************************************************************<<Cache file set up>>
                If m_cDBAccess.LoadCacheParameter(m_cCache) <> OK Then

                    Call GetLastError(lngErrorcode, strMessage)
                    Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
                    InitAction = 1

                End If

                '************************************************************<<Master file set up>>
                m_cDBAccess.TableUnit = m_cCache.TableUnit
                ' The second call switches DBTableName to the tag table; the other properties are
                ' copied again with the same values.
                Call SetDBAccessProperty(constActualTagTbl) 'DBAccessODBC initialization

                If m_cDBAccess.LoadActualTagParameter(m_cActualDB) <> OK Then

                    Call GetLastError(lngErrorcode, strMessage)
                    Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
                    InitAction = 1

                End If

                ' The connection is closed before the cache setup, whether or not either load
                ' succeeded.
                Call m_cDBAccess.DbClose()

            Else

                Call GetLastError(lngErrorcode, strMessage)
                Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
                InitAction = 1

            End If

            '************************************************************<<Cache process>>
            If Not (m_cCache Is Nothing) Then '<<<<If this line is executed then you must run the DlgSetParameter before>>>>

                ' The cache is created, then the tag records are appended, then it is started. The
                ' append result is not checked, and start runs only if create succeeded.
                If m_cCache.CacheEnable = True Then
                    If m_cDBAccess.CreateDeviceCache(m_hProServerHandle, m_strCacheName, m_cCache.PollingCycle) <> OK Then
                        Call GetLastError(lngErrorcode, strMessage)
                        Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
                        InitAction = 1
                    Else

                        Call m_cDBAccess.AppendDeviceCacheRecord(m_hProServerHandle, m_strCacheName, m_cActualDB)

                        If m_cDBAccess.StartDeviceCache(m_hProServerHandle, m_strCacheName) <> OK Then
                            Call GetLastError(lngErrorcode, strMessage)
                            Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
                            InitAction = 1
                        End If

                    End If

                End If

                ' Queuing records are appended whether or not the cache is enabled; CacheEnable is
                ' passed through instead.
                If m_cDBAccess.AppendQueuingRecord(m_hProServerHandle, m_cCache.CacheEnable, m_cActualDB) <> OK Then
                    Call GetLastError(lngErrorcode, strMessage)
                    Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & ActionName)
                    InitAction = 1
                End If
            End If
        Else

            ' Level 4 log, unlike the level 64 success and failure entries below.
            Call EasyOutputLog(4, API_NAME & m_varActionName, "Can't create Pro-Server handle.")
            InitAction = 1
            ' Both fields are zeroed afterward, so a later DeleteAction sees zero handles and
            ' skips its cleanup.
            If m_hProServerHandle <> 0 Then Call DeleteProServerHandle(m_hProServerHandle)
            If m_hProServerHandleWR <> 0 Then Call DeleteProServerHandle(m_hProServerHandleWR)
            m_hProServerHandle = 0
            m_hProServerHandleWR = 0

        End If

        If InitAction = OK Then
            m_bInitStatus = True
            Call EasyOutputLog(64, API_NAME & m_varActionName, "Init Action success!") '<<<<Log>>>>
        Else
            m_bInitStatus = False
            Call EasyOutputLog(64, API_NAME & m_varActionName, "Init Action failure") '<<<<Log>>>>

        End If

        Call UnLock()

		Exit Function
		'************************************************************<<Error processing(Before Pro-Server Initialization)>>
ErrorHandler: 
		' Any runtime error is reported with Err.Description under code &HC0B00601. The database
		' is closed if the collection exists, and init is marked failed, so WriteAction refuses to
		' run.
		ReDim strMessage(0)
		strMessage(0) = Err.Description
		InitAction = 1
        Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00601, strMessage, API_NAME & ActionName)
        If Not (m_cDBAccess Is Nothing) Then

            m_cDBAccess.DbClose()

        End If
        m_bInitStatus = False

        Call UnLock()

		Exit Function
	End Function
	
	''' <summary>
	''' Only logs start and end and returns 0; none of the arguments are used.
	''' </summary>
	Public Function ReadAction(ByVal sinNodeName As String, ByVal wAppKind As Short, ByRef poutData As Object, ByVal inDataCount As Short) As Integer
        Call EasyOutputLog(8, API_NAME & m_varActionName, "Read Action Start") '<<<<Log>>>>
		ReadAction = OK '<<<<Return code initialization>>>>
		
		Call EasyOutputLog(16, API_NAME & m_varActionName, "Read Action End") '<<<<Log>>>>
	End Function
	
	''' <summary>
	''' Returns the result of ActualReadAction when init succeeded, &amp;HC0B00635 when it did not,
	''' and -1 on a runtime error. UnLock is called on both the normal path and the error path.
	''' </summary>
	Public Function WriteAction(ByVal sinNodeName As String, ByVal wAppKind As Short, ByRef pinData As Object, ByVal inDataCount As Short) As Integer
        On Error GoTo ErrorHandler

        Dim strMessage() As String = {""}
		
		
		Call EasyOutputLog(8, API_NAME & m_varActionName, "Write Action Start") '<<<<Log>>>>
		
		
        If m_bInitStatus = True Then

            WriteAction = m_cDBAccess.ActualReadAction(m_hProServerHandle, _
                                                    m_hProServerHandleWR, _
                                                    m_cActualDB)
            

        Else

            WriteAction = &HC0B00635
            ' strMessage still holds one empty string here. The If avoids reading ActionName when
            ' InitAction never created the collection.
            Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00635, strMessage, _
                                     API_NAME & If(m_cDBAccess Is Nothing, "", m_cDBAccess.ActionName))

        End If

        Call UnLock()

		Call EasyOutputLog(16, API_NAME & m_varActionName, "Write Action End") '<<<<Log>>>>

        Exit Function
        '************************************************************<<Error processing(Before Pro-Server Initialization)>>
ErrorHandler:
        ReDim strMessage(0)
        strMessage(0) = Err.Description
        WriteAction = -1
        Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00601, strMessage, API_NAME & If(m_cDBAccess Is Nothing, "", m_cDBAccess.ActionName))
        Call UnLock()
    End Function
	
	''' <summary>
	''' Cleanup runs only when both handles are nonzero. After a failed handle creation they are
	''' zero, because InitAction resets them.
	''' </summary>
	Public Sub DeleteAction()
        On Error GoTo ErrorHandler

        Dim lngErrorcode As Integer
        Dim strMessage() As String = {""}
		
		
        If (m_hProServerHandle <> 0) And (m_hProServerHandleWR <> 0) Then 'Master data check-->Pro-Server Handle

            If Not (m_cCache Is Nothing) Then '<<<<If this line is executed then you must run the DlgSetParameter before>>>>

                If m_cCache.CacheEnable = True Then

                    ' The cache is deleted only after a successful stop; a failed stop is reported
                    ' and the delete is skipped.
                    If m_cDBAccess.StopDeviceCache(m_hProServerHandle, m_strCacheName) <> OK Then 'DeviceCache stop

                        Call GetLastError(lngErrorcode, strMessage)
                        Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & m_varActionName)
                    Else

                        If m_cDBAccess.DeleteDeviceCache(m_hProServerHandle, m_strCacheName) <> OK Then 'DeviceCache delete

                            Call GetLastError(lngErrorcode, strMessage)
                            Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & m_varActionName)

                        End If

                    End If
                End If
            End If

            ' FreeHGlobal runs whether or not the cache was enabled.
            If m_cDBAccess.FreeHGlobal <> OK Then

                Call GetLastError(lngErrorcode, strMessage)
                Call OutputErrorMessageEx(m_hProServerHandle, lngErrorcode, strMessage, API_NAME & m_varActionName)

            End If

            m_cDBAccess = Nothing

            m_cCache = Nothing

            ' The tag array is left with one Nothing element rather than erased.
            ReDim m_cActualDB(0)
            m_cActualDB(0) = Nothing

            ' Both handles are deleted but keep their old values in the fields.
            Call DeleteProServerHandle(m_hProServerHandle)
            Call DeleteProServerHandle(m_hProServerHandleWR)
            Call EasyOutputLog(64, API_NAME & m_varActionName, "Delete Pro-Server Handle") '<<<<Log>>>>

        End If

        Call UnLock()

        Call EasyOutputLog(64, API_NAME & m_varActionName, "Delete Action End") '<<<<Log>>>>
        Exit Sub
        '************************************************************<<Error processing(Before Pro-Server Initialization)>>
ErrorHandler:
        ReDim strMessage(0)
        strMessage(0) = Err.Description
        Call OutputErrorMessageEx(m_hProServerHandle, &HC0B00601, strMessage, API_NAME & m_cDBAccess.ActionName)
        Call UnLock()
    End Sub
	
	''' <summary>
	''' Only logs start and end and returns 0.
	''' </summary>
	Public Function ShowAction() As Integer
        Call EasyOutputLog(8, API_NAME & m_varActionName, "Show Action Start") '<<<<Log>>>>
        ShowAction = OK '<<<<Return code initialization>>>>
        Call EasyOutputLog(16, API_NAME & m_varActionName, "Show Action End") '<<<<Log>>>>

	End Function
	
	''' <summary>
	''' A non-empty sinParameter is parsed into the fields and marks the dialog as not a first
	''' setup; an empty one applies the defaults, including a new action ID. Returns 1 with
	''' soutParameter filled when the dialog reports acceptance. Otherwise it returns 2 and leaves
	''' soutParameter untouched.
	''' </summary>
	Public Function ParameterSheet(ByVal sinParameter As String, ByRef soutParameter As String) As Integer
        '<<<<Is called when call the DlgSheetParameter or [New] button (in case there is no parameter under 'AdtDef' folder or [Reset] button>>>>
        '<<<<sinParameter:If there is not 'AdtDef' folder, then sinParameter will be ""/>>>>
        Dim blnFistSetup As Boolean

        blnFistSetup = True

        If sinParameter <> "" Then
            Call LoadCSVParameter(sinParameter)
            blnFistSetup = False
        Else

            Call SetDefaultParameter()
            blnFistSetup = True

        End If
		
        m_cfrmProActual = New frmProActual

        m_cfrmProActual.IsFirstSetup = blnFistSetup
        With m_cfrmProActual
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
            ' An exception from the dialog is shown in a message box, and the result flag is still
            ' read afterward.
            m_cfrmProActual.ShowDialog()
        Catch objError As System.Exception
            MsgBox(objError.Message)

        End Try
        If m_cfrmProActual.bProActualSheetResult = True Then
            soutParameter = SaveCSVParameter()
            '<<<<Edit soutParameter first then return (OK or NG=IDABORT) />>>>
            ParameterSheet = 1

        Else

            ParameterSheet = 2

        End If

        ' The form is disposed and cleared on every call, so each call builds a fresh dialog.
        m_cfrmProActual.Dispose()
        m_cfrmProActual = Nothing

    End Function

    ''' <summary>
    ''' Parses the CSV into the configuration fields with the same reader ParameterSheet uses; this
    ''' must happen before InitAction, which copies these fields into the database collection.
    ''' </summary>
    Public WriteOnly Property Parameter() As String
        Set(Value As String)
            Call LoadCSVParameter(Value)

        End Set
    End Property

    ''' <summary>
    ''' Always returns 2.
    ''' </summary>
    Public ReadOnly Property DefaultAppKind() As Short
        Get
            DefaultAppKind = 2

        End Get
    End Property

	''' <summary>
	''' Called only when there is no saved parameter string. GenerateGUID runs each time, so a reset
	''' gives the action a new ID.
	''' </summary>
	Private Sub SetDefaultParameter()

        '************************************************************<<Initialization of local variables for configuration>>(DBAccessODBC)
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
	''' Fields are read in a fixed order that must match SaveCSVParameter: server, attestation,
	''' user, password, database, connection time, retry count, action ID, SQL timeout. CSVToStart
	''' returns the running index that each reader advances. The CSVToEnd result is not acted on.
	''' </summary>
	Private Sub LoadCSVParameter(ByVal strParameter As String)
		Dim intAdtNumber As Short
		Dim strAuth As String = ""
		Dim lngReturnCode As Integer
		
        Dim intIndex As Integer
        intIndex = CSVToStart(strParameter)   'Index initialization for CSV file reading

        '************************************************************<<Set the value of the Class variables and Local variables>>(DBAccessODBC)
        'CSVを読み込み(CSVToStrで文字列格納位置を自動移動)

        Call CSVToStr(intIndex, m_strSQLServerName)
        Call CSVToShort(intIndex, intAdtNumber)
        ' Any nonzero value means True; a saved list index of 1 loads as True and 0 loads as
        ' False.
        m_bAttestation = (intAdtNumber <> 0)
        Call CSVToStr(intIndex, strAuth)
        ' vbLf is the placeholder SaveCSVParameter writes for an empty user name or password, and
        ' it is mapped back to Nothing here.
        m_strUserName = IIf(strAuth <> vbLf, strAuth, Nothing)

        Call CSVToStr(intIndex, strAuth)
        m_strPassword = IIf(strAuth <> vbLf, strAuth, Nothing)
        Call CSVToStr(intIndex, m_strDatabaseName)
        Call CSVToLong(intIndex, m_lngConnectionTime)
        Call CSVToShort(intIndex, m_intRetryCount)
        Call CSVToStr(intIndex, m_strActionID)
        Call CSVToLong(intIndex, m_lngSQLTimeout)


        '************************************************************<<Set the value of the Class variables and Local variables>>(Self definition)
        lngReturnCode = CSVToEnd(intIndex) 'check the number of index

	End Sub
	
	''' <summary>
	''' Values come from the dialog's DbConnection rather than from the fields, except the action
	''' ID. That one keeps the value from the load or the defaults, so editing never changes it. The
	''' per-field return codes are overwritten and not checked. ToCSVEnd writes the finished string
	''' into the return value.
	''' </summary>
	Private Function SaveCSVParameter() As String
		SaveCSVParameter = ""
		
		'************************************************************<<Set all the variables to the CSV file content>>
        Dim intIndex As Integer
        Dim lngReturnCode As Integer


        intIndex = ToCSVStart()

        '************************************************************<<Set the value of the Class variables and Local variables>>(DBAccessODBC)

        With m_cfrmProActual.DbConnection
            lngReturnCode = StrToCSV(intIndex, .ServerName)
            lngReturnCode = ShortToCSV(intIndex, .AttestationListIndex)
            ' An empty user name or password is written as vbLf so the field is still present and
            ' the read order in LoadCSVParameter stays aligned.
            lngReturnCode = StrToCSV(intIndex, IIf(.UserName <> vbNullString, .UserName, vbLf))
            lngReturnCode = StrToCSV(intIndex, IIf(.Password <> vbNullString, .Password, vbLf))
            lngReturnCode = StrToCSV(intIndex, .DatabaseName)
            lngReturnCode = LongToCSV(intIndex, .ConnectionTime)
            lngReturnCode = ShortToCSV(intIndex, .RetryCount)
            '<<Pro-Server generated ActionID>>
            lngReturnCode = StrToCSV(intIndex, m_strActionID)
            lngReturnCode = LongToCSV(intIndex, .SQLTimeout)
        End With


        lngReturnCode = ToCSVEnd(intIndex, SaveCSVParameter)

    End Function
	
	''' <summary>
	''' Does nothing before InitAction has created the collection. Otherwise it copies every
	''' configuration field plus the given table name, and sets a temp folder path ending in a
	''' backslash.
	''' </summary>
	Private Sub SetDBAccessProperty(ByVal DBTableName As String)

        If m_cDBAccess Is Nothing Then Exit Sub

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

            .ActionId = m_strActionID 'Check the property set or not.
            .DBTableName = DBTableName

            'Set the variable for OS temp
            fso = New Scripting.FileSystemObject
            strTempFolderName = fso.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path
            ' If the OS returns no temp path, the folder falls back to "c:" and becomes "c:\"
            ' after the backslash is added.
            If strTempFolderName = vbNullString Then strTempFolderName = "c:" '<<<Not Found from path, take from C:>>>
            .TempFolderName = strTempFolderName & "\"

        End With

    End Sub

End Class
