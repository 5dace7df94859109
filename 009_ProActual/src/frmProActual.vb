' Collects database connection settings and a table-unit choice for one action, then passes them
' to frmTagSelectTable and reports its outcome through bProActualSheetResult. The caller sets the
' public properties before the form loads. FormInitialize copies those values into the
' DbConnection control and a clsDBAccessDataCollection. Unless this is a first setup, it also
' restores the saved table unit from the cache. m_bDBConnectSuccess records whether the current
' connection settings last tested successfully. Editing the settings clears it and disables Next.
' A successful test re-enables Next unless a specified table name is still empty.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmProActual
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Outcome read by the caller: False after Cancel, otherwise the SheetResult of
    ''' frmTagSelectTable once its modal display returns.
    ''' </summary>
    Public bProActualSheetResult As Boolean
	
	'データベース選択に使用する定数
	Private Const constEnableBackColor As Integer = &H80000005 'システムカラー = &H80000005 - COLOR_WINDOW
	Private Const constDisableBackColor As Integer = &H8000000F 'システムカラー = &H8000000F - COLOR_BTNFACE

    ''' <summary>
    ''' Given to clsDBAccessDataCollection as DBTableName when the cached parameters of this action
    ''' are loaded.
    ''' </summary>
    Private Const constActualDataSampTbl As String = "A_ActualDataSampling"

	''' <summary>
	''' These numbers match the My.Resources strNNN entries that FormInitialize reads directly for
	''' the captions.
	''' </summary>
	Private Const FORM_CAPTION As Short = 101
	Private Const DATABASE_INFO_CAPTION As Short = 102
	Private Const NEXT_CAPTION As Short = 103
	Private Const CANCEL_CAPTION As Short = 104
	Private Const TABLE_UNIT_CAPTION As Short = 105
	Private Const DAY_CAPTION As Short = 106
	Private Const MONTH_CAPTION As Short = 107
    Private Const YEAR_CAPTION As Short = 108
    Private Const NONE_CAPTION As Short = 109
    Private Const SPECIFIED_CAPTION As Short = 110

    ''' <summary>
    ''' Matches str161, the text shown after a successful connection test.
    ''' </summary>
    Private Const CONNECT_SUCCESS_MSG As Short = 161
	
	''' <summary>
	''' These three match the texts cmdNext_Click shows for ValidateTableName results -1, -2 and -3.
	''' </summary>
	Private Const TABLENAME_ERROR_MSG As Short = 164
	Private Const TABLENAME_LONG_MSG As Short = 165
	Private Const TABLENAME_UNDERBAR_MSG As Short = 166
	
	
	
	Private m_strSQLServerName As String     'データベースサーバー名設定値
	Private m_bAttestation As Boolean     '認証方法設定値(True:Windows認証
    Private m_strUserName As String '認証・ユーザー名設定値
    Private m_strPassword As String '認証・パスワード設定値
    Private m_strDatabaseName As String '認証・データベース名設定値

	Private m_lngConnectionTime As Integer       '接続タイムアウト設定値
	Private m_intRetryCount As Short            'リトライ回数設定値
	Private m_strActionID As String          'アクションID設定値
	
    Private m_strVersionInfo As String 'EXVersion設定値
	Private m_bDBConnectSuccess As Boolean
	Private m_lngSQLTimeout As Integer	        'SQLアクセスタイムアウト設定値
    ''' <summary>
    ''' When True, FormInitialize skips the database read, keeps Next disabled and resets this to
    ''' False.
    ''' </summary>
    Private m_bIsFirstSetup As Boolean

	Private Sub frmProActual_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Static locals live as long as this form instance, so Activate is called again only on
		' its first activation.
		Static fFormLoad As Boolean
		
		If (Not fFormLoad) Then
			fFormLoad = True
			Me.Activate()
		End If
	End Sub
	
	Private Sub frmProActual_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim strParams() As String

        ' Errors from FormInitialize, including the one it re-raises, end here. They are shown
        ' with their description and the load does not fail.
        On Error GoTo ErrHandler
		Call FormInitialize()
		
		Exit Sub
ErrHandler: 
		strParams = New String() {Err.Description}
		MsgBox(GetProEasyMessage(-1062205951, strParams), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
	End Sub
	
	Private Sub FormInitialize()
		Dim lngErrorCode As Integer
		Dim strParams() As String = {""}
		Dim ErrorNumber As Object

		Dim objCacheMng As clsCacheManagement
		
		Dim objDBAccess As clsDBAccessDataCollection
		
		On Error GoTo ErrHandler
		
		
		'フォームキャプション設定
		Me.Text = My.Resources.str101
		
		
		'オブジェクトキャプション設定
		fraDatabaseSetting.Text = My.Resources.str102
		cmdNext.Text = My.Resources.str103
		cmdCancel.Text = My.Resources.str104
		fraTableUnit.Text = My.Resources.str105
		_optTableUnit_0.Text = My.Resources.str106
		_optTableUnit_1.Text = My.Resources.str107
		_optTableUnit_2.Text = My.Resources.str108
        _optTableUnit_3.Text = My.Resources.str109
        _optTableUnit_4.Text = My.Resources.str110

		
		'EXVersion表示
		lblVersion.Text = m_strVersionInfo
		
		'データベース情報接続設定
		With DbConnection
            .ServerName = m_strSQLServerName
			' Index 1 stands for True and 0 for False; cmdNext_Click maps the index back the same
			' way.
			.AttestationListIndex = IIf(m_bAttestation = True, 1, 0)
            .UserName = m_strUserName
            .Password = m_strPassword
            .DatabaseName = m_strDatabaseName
            .ConnectionTime = m_lngConnectionTime
            .RetryCount = m_intRetryCount
			.SQLTimeout = m_lngSQLTimeout
		End With
		
		' A separate data-access object, used only to read this action's cached parameters.
		objDBAccess = New clsDBAccessDataCollection
		With objDBAccess
			.SQLServerName = m_strSQLServerName
            .Attestation = m_bAttestation
            .UserName = m_strUserName
            .Password = m_strPassword
            .DatabaseName = m_strDatabaseName
            .ConnectionTime = m_lngConnectionTime
            .RetryCount = m_intRetryCount
			.ActionId = m_strActionID
            .DBTableName = constActualDataSampTbl
            .SQLTimeout = m_lngSQLTimeout
		End With
		
		
		objCacheMng = New clsCacheManagement

        ' On a first setup nothing has been tested yet, so Next waits for a successful connection
        ' test. Clearing the flag sends any later load of this instance down the update path.
        If Me.IsFirstSetup Then

            'APC画面でのアクション新規追加
            Me.cmdNext.Enabled = False
            m_bDBConnectSuccess = False

            Me.IsFirstSetup = False
        Else

            'APC画面でのアクション設定情報更新
            If objDBAccess.DbOpen() = 0 Then
                ' A failure here is reported, but the database did open, so the code still marks
                ' the connection as successful and enables Next below.
                If 0 <> objDBAccess.LoadCacheParameter(objCacheMng) Then
                    Call GetLastError(lngErrorCode, strParams)
                    MsgBox(GetProEasyMessage(lngErrorCode, strParams), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
                End If

                objDBAccess.DbClose()

                Me.cmdNext.Enabled = True
                m_bDBConnectSuccess = True

                If Not objCacheMng Is Nothing Then

                    'キャッシュ取得出来た場合
                    '各ラジオボタンとテキストボックスの初期化
                    Select Case VB.Left(objCacheMng.TableUnit, 1)
                        Case "D"
                            _optTableUnit_0.Checked = True

                        Case "M"
                            _optTableUnit_1.Checked = True
                        Case "Y"
                            _optTableUnit_2.Checked = True

                        Case "N"
                            _optTableUnit_3.Checked = True

                        Case "S"
                            ' The stored value is "S." followed by the name, so keeping Len minus
                            ' 2 characters from the right drops the prefix. For example,
                            ' "S.Orders" has 8 characters and Right(…, 6) gives "Orders".
                            txtTableName.Text = VB.Right(objCacheMng.TableUnit, Len(objCacheMng.TableUnit) - 2)
                            _optTableUnit_4.Checked = True

                    End Select
                End If

            Else

                'エラー処理
                Call GetLastError(lngErrorCode, strParams)
                MsgBox(GetProEasyMessage(lngErrorCode, strParams), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
                Me.cmdNext.Enabled = False
                m_bDBConnectSuccess = False

            End If

        End If
		
		Me.BringToFront()

		Exit Sub
ErrHandler: 
		' Saved before Err.Clear resets Err, so the same number can be raised again below.
		ErrorNumber = Err.Number
		
		'MsgBoxの呼び出し元を自分にするために自分自身のObjectチェックを行う。
		If Not objDBAccess Is Nothing Then
			' Closes the connection if the access object was created, then passes the error up to
			' frmProActual_Load.
			Call objDBAccess.DbClose()
		End If
		
		Err.Clear()
		
		Err.Raise(ErrorNumber)
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        ' Only hides the form, so the caller still holds the instance and can read
        ' bProActualSheetResult.
        bProActualSheetResult = False
		Me.Hide()
	End Sub

    Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click

        Dim intCheckResult As Short
        Dim objSelectTable As ProActual.frmTagSelectTable
        Dim strParams() As String
        Dim strTableName As String

        ' Validation runs only for the Specified option. ValidateTableName results -1, -2 and -3
        ' stop here with a message, and any other value continues. This check runs before the
        ' error handler is set.
        If _optTableUnit_4.Checked = True Then
            strTableName = txtTableName.Text
            intCheckResult = ValidateTableName(strTableName)
            If intCheckResult = -1 Then
                'テーブル名に使用出来ない文字が含まれている場合
                MsgBox(My.Resources.str164, MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            ElseIf intCheckResult = -2 Then
                'テーブル名が長い場合
                MsgBox(My.Resources.str165, MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            ElseIf intCheckResult = -3 Then
                'テーブル名先頭に入力されている文字列が"_"の場合
                MsgBox(My.Resources.str166, MsgBoxStyle.OkOnly, Me.Text)
                Exit Sub
            End If
        End If

        On Error GoTo ErrHandler

		objSelectTable = New ProActual.frmTagSelectTable

		'データベース情報をフォームの変数に設定
        m_strSQLServerName = DbConnection.ServerName
        m_bAttestation = IIf(DbConnection.AttestationListIndex = 0, False, True)
        m_strUserName = DbConnection.UserName
        m_strPassword = DbConnection.Password
        m_strDatabaseName = DbConnection.DatabaseName
        m_lngConnectionTime = DbConnection.ConnectionTime
		m_intRetryCount = DbConnection.RetryCount
		
		'Pro-Actual設定情報変数設定
		With objSelectTable
			.SQLServerName = m_strSQLServerName
            .Attestation = m_bAttestation
            .UserName = m_strUserName
            .Password = m_strPassword
            .DatabaseName = m_strDatabaseName
            .ConnectionTime = m_lngConnectionTime
            .RetryCount = m_intRetryCount
			.ActionId = m_strActionID

			' Encodes the choice with the same letters FormInitialize decodes. A specified name
			' becomes, for example, "S.Orders".
			If _optTableUnit_0.Checked = True Then
				.TableUnit = "D"

            ElseIf _optTableUnit_1.Checked = True Then
				.TableUnit = "M"
            ElseIf _optTableUnit_2.Checked = True Then
				.TableUnit = "Y"

            ElseIf _optTableUnit_3.Checked = True Then
				.TableUnit = "N"

            ElseIf _optTableUnit_4.Checked = True Then
				.TableUnit = "S." & txtTableName.Text
            End If

			.SQLTimeout = m_lngSQLTimeout
		End With
		
		'自分を隠す
		Me.Hide()
		
		'次のフォームを開く
        Call VB6.ShowForm(objSelectTable, VB6.FormShowConstants.Modal, Me)

        bProActualSheetResult = objSelectTable.SheetResult

        Exit Sub
ErrHandler:
        strParams = New String() {Err.Description}
        MsgBox(GetProEasyMessage(-1062205951, strParams), MsgBoxStyle.Exclamation, Me.Text)
	End Sub
	
	''' <summary>
	''' An intResult of 0 means the connection test succeeded. Any other value disables Next until a
	''' later test succeeds.
	''' </summary>
	Private Sub DBConnection_ConnectionClick(ByVal eventSender As System.Object, ByVal eventArgs As DBConCtl.DBConnection.ConnectionClickEventArgs) Handles DbConnection.ConnectionClick
		Dim strParams() As String = {""}
		
		On Error GoTo ErrHandler
		
		If eventArgs.intResult = 0 Then
			MsgBox(My.Resources.str161, MsgBoxStyle.OkOnly Or MsgBoxStyle.Information, Me.Text)
			
			' With Specified chosen and no name typed, Next keeps its current state.
			' CheckTableNameLen enables it once a name is entered.
			If (_optTableUnit_4.Checked And VB.Len(txtTableName.Text) = 0) Then
			Else
				cmdNext.Enabled = True
				cmdNext.Focus()
			End If
			
			m_bDBConnectSuccess = True
		Else
            MsgBox(GetProEasyMessage(-1062205948, strParams), MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, Me.Text)
			cmdCancel.Focus()
			cmdNext.Enabled = False
			m_bDBConnectSuccess = False
		End If
		
		Exit Sub
ErrHandler:
        strParams = New String() {Err.Description}
        MsgBox(GetProEasyMessage(-1062205951, strParams), MsgBoxStyle.Exclamation, Me.Text)
	End Sub
	
	Private Sub DBConnection_AttestationChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.AttestationChange
		' Changing the authentication, password, server name or user name invalidates the last
		' test in the same way.
		cmdNext.Enabled = False
		m_bDBConnectSuccess = False
	End Sub
	
	Private Sub DBConnection_PasswordChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.PasswordChange
		cmdNext.Enabled = False
		m_bDBConnectSuccess = False
	End Sub
	
	Private Sub DBConnection_ServerNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.ServerNameChange
		cmdNext.Enabled = False
		m_bDBConnectSuccess = False
	End Sub
	
	Private Sub DBConnection_UserNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.UserNameChange
		cmdNext.Enabled = False
		m_bDBConnectSuccess = False
	End Sub
	
	Private Sub optTableUnit_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optTableUnit.CheckedChanged
		' CheckedChanged also fires on the button that loses its check, so only the newly checked
		' button updates the name box.
		If eventSender.Checked Then
			Dim Index As Short = optTableUnit.GetIndex(eventSender)
			
			SetTableNameState()
		End If
	End Sub
	
	Private Sub optTableUnit_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles optTableUnit.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' The modifier keys sit above the low 16 bits of KeyData, so integer division by &H10000
		' shifts them down.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short = optTableUnit.GetIndex(eventSender)
		
		SetTableNameState()
	End Sub
	
	''' <summary>
	''' The name box is editable only while the Specified option is checked. For that option the
	''' Next check is re-applied, so an empty name disables Next. Choosing another option greys the
	''' box but leaves Next as it was.
	''' </summary>
	Private Sub SetTableNameState()
		If _optTableUnit_0.Checked Or _optTableUnit_1.Checked Or _optTableUnit_2.Checked Or _optTableUnit_3.Checked Then
            'Proトレンド指定時 or テーブル名指定なし
            txtTableName.Enabled = False
            txtTableName.BackColor = System.Drawing.SystemColors.InactiveBorder
        ElseIf _optTableUnit_4.Checked Then
            'テーブル名指定
            txtTableName.Enabled = True
            txtTableName.BackColor = System.Drawing.SystemColors.Window
            CheckTableNameLen()
		Else
			txtTableName.Enabled = False
            txtTableName.BackColor = System.Drawing.SystemColors.InactiveBorder
		End If
	End Sub
	
	''' <summary>
	''' This property and the others below are plain field accessors. The caller must set them
	''' before the form loads, because FormInitialize reads them during Load.
	''' </summary>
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
	
	
	
	''' <summary>
	''' Shown in lblVersion when the form initializes.
	''' </summary>
	Public Property Version() As String
		Get
			Version = m_strVersionInfo
		End Get
		Set(ByVal Value As String)
			m_strVersionInfo = Value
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
	
	
    ''' <summary>
    ''' Set by the caller to True when the action is new. FormInitialize consumes it and sets it
    ''' back to False.
    ''' </summary>
    Public Property IsFirstSetup() As Boolean
        Get
            IsFirstSetup = Me.m_bIsFirstSetup
        End Get
        Set(ByVal Value As Boolean)
            Me.m_bIsFirstSetup = Value
        End Set
    End Property
	
	''' <summary>
	''' Leave and KeyUp both re-check the box, so Next follows its content as the user types or
	''' moves away.
	''' </summary>
	Private Sub txtTableName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTableName.Leave
		
		CheckTableNameLen()
	End Sub
	
	Private Sub txtTableName_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtTableName.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		CheckTableNameLen()
	End Sub
	
	''' <summary>
	''' Next is enabled only after a successful connection test and when the name box is not empty.
	''' </summary>
	Private Sub CheckTableNameLen()
		
		' Or evaluates both conditions. An empty name disables Next even after a successful
		' connection test.
		If Len(txtTableName.Text) = 0 Or Not m_bDBConnectSuccess Then
            cmdNext.Enabled = False
		Else
			cmdNext.Enabled = True
		End If
	End Sub
End Class
