' Shows database connection settings in the DbConnection control, checks that they work, and then
' passes them on to frmCfRecipeSetting, which is shown modally. Callers set the public properties
' before the form loads. Load calls FormInitialize, which copies those values into the control and
' into a clsDBAccessCfRecipe. On a first setup it disables Next; otherwise it opens and closes a
' connection to decide whether Next is enabled. Editing the server name, user, password or
' authentication disables Next until the control's connection test succeeds. The outcome is left
' in bProCfRecipeSheetResult: False on cancel, otherwise the next form's SheetResult.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmCfRecipe
	Inherits System.Windows.Forms.Form
#Region "アップグレード ウィザードのサポート コード"
	Private Shared m_vb6FormDefInstance As frmCfRecipe
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Builds a new instance when none exists or the stored one has been disposed, so the getter
	''' never returns a disposed form; m_InitializingDefInstance is True only while that constructor
	''' runs.
	''' </summary>
	Public Shared Property DefInstance() As frmCfRecipe
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmCfRecipe()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmCfRecipe)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region

	'画面の結果
	Public bProCfRecipeSheetResult As Boolean

	'定数定義
	Private Const constEnableBackColor As Integer = &H80000005
	Private Const constDisableBackColor As Integer = &H8000000F
    '画面情報（フォームタイトル）
    Private Const FORM_CAPTION As Short = 101
    '画面情報（データベース情報（グループボックス））
    Private Const DATABASE_INFO_CAPTION As Short = 102
    '画面情報（次へボタン）
    Private Const NEXT_CAPTION As Short = 103
    '画面情報（キャンセルボタン）
    Private Const CANCEL_CAPTION As Short = 104
    'メッセージ（接続成功）
    Private Const CONNECT_SUCCESS_MSG As Short = 181


	'変数定義
	'データベース情報
	Dim m_strSQLServerName As String 'SQLサーバー名
	''' <summary>
	''' Maps to the control's authentication list index: True is loaded as index 1 and False as 0,
	''' and on reading back any nonzero index becomes True.
	''' </summary>
	Dim m_bAttestation As Boolean '認証
	Dim m_strUserName As String 'ユーザID
	Dim m_strPassword As String 'パスワード
	Dim m_strDatabaseName As String 'データベース名
	Dim m_lngConnectionTime As Integer '接続時間
	Dim m_intRetryCount As Short 'リトライ回数
	Dim m_strActionID As String 'アクションID
	Dim m_strVersionInfo As String 'バージョン情報

	''' <summary>
	''' Becomes True only after a connection opens in FormInitialize or the control's connection
	''' test reports success, and every edit handler resets it to False.
	''' </summary>
	Dim m_bDBConnectSuccess As Boolean 'データベース接続成功可否
	''' <summary>
	''' Given in seconds; set through SQLTimeout and read through SQLTimout.
	''' </summary>
	Dim m_lngSQLTimeout As Integer 'SQLタイムアウト時間 (sec)

	'クラスの初期値を取得する用の変数
	Dim m_bIsFirstSetup As Boolean
''' <summary>
''' Runs its body only on the first activation, because the static flag survives between calls.
''' </summary>
Private Sub frmCfRecipe_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Static fEnterFlag As Boolean '再入場フラグ

        ' Me.Activate below can raise Activated again, so the flag is set before that call to stop
        ' the handler from re-entering.
        If fEnterFlag Then Exit Sub

        fEnterFlag = True

        'フォームの再描画
        Me.Activate()

    End Sub
    ''' <summary>
    ''' Errors that FormInitialize re-raises land here and are shown as a message, and the form
    ''' still opens.
    ''' </summary>
    Private Sub frmCfRecipe_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim strMessageCode() As String

        On Error GoTo FormInitialize_Load_Err

        '画面の初期化
        Call FormInitialize()

        Exit Sub
        '画面の初期化ロード処理でエラーが発生した場合
FormInitialize_Load_Err:

        ' GetProEasyMessage receives the error description as its single message argument.
        ReDim strMessageCode(0)
        strMessageCode(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, strMessageCode), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)

    End Sub
	''' <summary>
	''' Reads only the fields, so every property (including IsFirstSetup) must be set before Load
	''' runs.
	''' </summary>
	Private Sub FormInitialize()

        Dim lngErrNumber As Integer
        Dim strErrString() As String
        Dim clsDBAccess As clsDBAccessCfRecipe
        Dim varErrNumber As Object

        On Error GoTo FormInitialize_Err

        ReDim strErrString(0)

        '画面情報の設定
        Me.Text = LoadResString(FORM_CAPTION) 'フォームタイトル
        fraDatabaseSetting.Text = LoadResString(DATABASE_INFO_CAPTION) 'データベース情報の表示
        cmdNext.Text = LoadResString(NEXT_CAPTION) '次へボタンの表示
        cmdCancel.Text = LoadResString(CANCEL_CAPTION) 'キャンセルボタンの表示
        lblVersion.Text = m_strVersionInfo

        'データベース情報の初期表示設定（値の設定）
        With DbConnection
            .ServerName = m_strSQLServerName 'サーバー名
            ' For example, m_bAttestation = True selects list index 1 and False selects index 0.
            .AttestationListIndex = IIf(m_bAttestation = True, 1, 0) '認証
            .UserName = m_strUserName 'ユーザーID
            .Password = m_strPassword 'パスワード
            .DatabaseName = m_strDatabaseName 'データベース名
            .ConnectionTime = m_lngConnectionTime '接続時間
            .RetryCount = m_intRetryCount 'リトライ回数
            .SQLTimeout = m_lngSQLTimeout 'SQLタイムアウト時間
        End With

        'データベースの値が設定後にデータベースへの接続を行う
        clsDBAccess = New clsDBAccessCfRecipe
        ' This object gets the same settings as the control plus ActionId, which the control does
        ' not receive.
        With clsDBAccess
            .SQLServerName = m_strSQLServerName 'サーバー名
            .Attestation = m_bAttestation '認証
            .UserName = m_strUserName 'ユーザーID
            .Password = m_strPassword 'パスワード
            .DatabaseName = m_strDatabaseName 'データベース名
            .ConnectionTime = m_lngConnectionTime '接続時間
            .RetryCount = m_intRetryCount 'リトライ回数
            .ActionId = m_strActionID 'アクションID
            .SQLTimeout = m_lngSQLTimeout 'SQLタイムアウト時間
        End With

        ' A first setup makes no connection attempt and clears the flag, so a later load of the
        ' same instance does try to connect.
        If (IsFirstSetup) Then
            '初期値である場合Nextボタン使用不可
            cmdNext.Enabled = False

            'データベース接続成功可否の設定
            m_bDBConnectSuccess = False

            '初期値フラグを解除
            IsFirstSetup = False

        Else
            '初期値でない場合データベースに接続する
            If clsDBAccess.DbOpen() = 0 Then
                ' The connection is opened only as a test: a return of 0 means success, and it is
                ' closed at once.
                clsDBAccess.DbClose()
                'データベース接続が成功した場合Nextボタンを使用可
                cmdNext.Enabled = True

                'データベース接続成功可否の設定
                m_bDBConnectSuccess = True

            Else
                'データベース接続が失敗した場合エラーメッセージを表示

                Call GetLastError(lngErrNumber, strErrString)

                ' GetLastError fills in the error number and message arguments that
                ' GetProEasyMessage then formats.
                Call MsgBox(GetProEasyMessage(lngErrNumber, strErrString), MsgBoxStyle.Exclamation, Me.Text)

                'データベース接続が失敗した場合Nextボタンを使用不可
                cmdNext.Enabled = False

                'データベース接続成功可否の設定
                m_bDBConnectSuccess = False
            End If
        End If

        'ウィンドウを最前面に持ってくる
        Me.BringToFront()

        Exit Sub

FormInitialize_Err:

        ' Saved before Err.Clear, which resets Err.Number; only the number is raised again, not
        ' the description.
        varErrNumber = Err.Number

        ' clsDBAccess is still Nothing if the failure happened before it was created.
        If Not (clsDBAccess Is Nothing) Then
            clsDBAccess.DbClose()
        End If

        '元の番号に戻す
        Err.Clear()
        Err.Raise(varErrNumber)

    End Sub
	''' <summary>
	''' Hides the form instead of closing it, so the caller can still read bProCfRecipeSheetResult
	''' and the properties.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        bProCfRecipeSheetResult = False

        Me.Hide()

    End Sub
	''' <summary>
	''' Reads the control's current values back into the fields, so the properties show what the
	''' user edited, and then hands them to a new settings form.
	''' </summary>
	Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click

        On Error GoTo NextButton_Click_Err

        Dim objFormProCfRecipeSetting As New frmCfRecipeSetting '工程仕掛り画面
        Dim strMessageCode() As String

        'データベース情報の設定

        '画面入力の情報取得
        m_strSQLServerName = DbConnection.ServerName 'サーバー名
        ' Any nonzero list index counts as True, so index 1 gives True and 0 gives False.
        m_bAttestation = IIf(DbConnection.AttestationListIndex <> 0, True, False) '認証
        m_strUserName = DbConnection.UserName 'ユーザーID
        m_strPassword = DbConnection.Password 'パスワード
        m_strDatabaseName = DbConnection.DatabaseName 'データベース名
        m_lngConnectionTime = DbConnection.ConnectionTime '接続時間
        m_intRetryCount = DbConnection.RetryCount 'リトライ回数
        m_lngSQLTimeout = DbConnection.SQLTimeout 'SQLタイムアウト値

        With objFormProCfRecipeSetting

            .SQLServerName = m_strSQLServerName 'サーバー名の設定
            .Attestation = m_bAttestation '認証値の設定
            .UserName = m_strUserName 'ユーザーid
            .Password = m_strPassword 'パスワード
            .DatabaseName = m_strDatabaseName 'データベース名
            .ConnectionTime = m_lngConnectionTime '接続時間
            .RetryCount = m_intRetryCount 'リトライ回数
            .ActionId = m_strActionID 'アクションID
            .SQLTimeout = m_lngSQLTimeout 'SQLタイムアウト値

        End With

        ' This form is hidden before the modal show and passed as the owner; it stays hidden
        ' afterwards.
        Me.Hide()

        'フォームshow
        Call ShowForm(objFormProCfRecipeSetting, FormShowConstants.Modal, Me)

        ' Read only after the modal form returns, so it holds that form's final result.
        bProCfRecipeSheetResult = objFormProCfRecipeSetting.SheetResult '工程仕掛り画面の結果

        Exit Sub

NextButton_Click_Err:

        ReDim strMessageCode(0)
        strMessageCode(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, strMessageCode), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)

    End Sub
    ''' <summary>
    ''' A connection test result of 0 means success; any other value is treated as failure.
    ''' </summary>
    Private Sub DBConnection_ConnectionClick(ByVal eventSender As System.Object, ByVal eventArgs As DBConCtl.DBConnection.ConnectionClickEventArgs) Handles DbConnection.ConnectionClick
        Dim strMessageCode(0) As String

        On Error GoTo DBConnection_ConnectionClick_Err

        '接続成功の場合
        If (eventArgs.intResult = 0) Then

            '成功メッセージ表示
            MsgBox(LoadResString(CONNECT_SUCCESS_MSG), MsgBoxStyle.Information, Me.Text)

            'Nextボタン使用可
            cmdNext.Enabled = True

            ' Focus goes to Next on success and to Cancel on failure, which leads toward the only
            ' useful action.
            cmdNext.Focus()

            ' Records the test result so it matches the enabled state of Next.
            m_bDBConnectSuccess = True

            '接続失敗の場合
        Else

            '失敗メッセージ表示
            Call MsgBox(GetProEasyMessage(-1062205948, strMessageCode), MsgBoxStyle.Exclamation, Me.Text)

            'キャンセルボタンにフォーカス
            cmdCancel.Focus()

            'Nextボタン使用不可
            cmdNext.Enabled = False

            m_bDBConnectSuccess = False

        End If

        Exit Sub

DBConnection_ConnectionClick_Err:

        ReDim strMessageCode(0)
        strMessageCode(0) = Err.Description
        Call MsgBox(GetProEasyMessage(-1062205951, strMessageCode), MsgBoxStyle.Exclamation, Me.Text)

    End Sub
	''' <summary>
	''' A change to the authentication mode makes any earlier test invalid, so Next waits for a new
	''' successful test.
	''' </summary>
	Private Sub DBConnection_AttestationChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.AttestationChange

		'Nextボタン使用不可
		cmdNext.Enabled = False

		m_bDBConnectSuccess = False

	End Sub
	''' <summary>
	''' A password change likewise requires a new connection test before Next is allowed.
	''' </summary>
	Private Sub DBConnection_PasswordChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.PasswordChange

		'Nextボタン使用不可
		cmdNext.Enabled = False

		m_bDBConnectSuccess = False

	End Sub
	''' <summary>
	''' A new server name requires a new connection test.
	''' </summary>
	Private Sub DBConnection_ServerNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.ServerNameChange

		'Nextボタン使用不可
		cmdNext.Enabled = False

		m_bDBConnectSuccess = False

	End Sub
	''' <summary>
	''' A new user ID requires a new connection test.
	''' </summary>
	Private Sub DBConnection_UserNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.UserNameChange

		'Nextボタン使用不可
		cmdNext.Enabled = False

        m_bDBConnectSuccess = False

	End Sub

	'プロパティ定義
	Public Property SQLServerName() As String
		Set(ByVal Value As String)
			m_strSQLServerName = Value
        End Set
        Get
            SQLServerName = m_strSQLServerName
        End Get
	End Property
	Public Property Attestation() As Boolean
		Set(ByVal Value As Boolean)
			m_bAttestation = Value
        End Set
        Get
            Attestation = m_bAttestation
        End Get
	End Property
	Public Property UserName() As String
		Set(ByVal Value As String)
			m_strUserName = Value
        End Set
        Get
            UserName = m_strUserName
        End Get
	End Property
	Public Property Password() As String
		Set(ByVal Value As String)
			m_strPassword = Value
        End Set
        Get
            Password = m_strPassword
        End Get
	End Property
	Public Property DatabaseName() As String
		Set(ByVal Value As String)
			m_strDatabaseName = Value
        End Set
        Get
            DatabaseName = m_strDatabaseName
        End Get
	End Property
	Public Property ConnectionTime() As Integer
		Set(ByVal Value As Integer)
			m_lngConnectionTime = Value
        End Set
        Get
            ConnectionTime = m_lngConnectionTime
        End Get
	End Property
	Public Property RetryCount() As Short
		Set(ByVal Value As Short)
			m_intRetryCount = Value
        End Set
        Get
            RetryCount = m_intRetryCount
        End Get
	End Property
	Public Property ActionId() As String
		Set(ByVal Value As String)
			m_strActionID = Value
        End Set
        Get
            ActionId = m_strActionID
        End Get
	End Property
	Public Property Version() As String
		Set(ByVal Value As String)
			m_strVersionInfo = Value
        End Set
        Get
            Version = m_strVersionInfo
        End Get
	End Property
	''' <summary>
	''' Write-only; the same value is read back through the read-only SQLTimout.
	''' </summary>
	Public WriteOnly Property SQLTimeout() As Integer
		Set(ByVal Value As Integer)
			m_lngSQLTimeout = Value
        End Set
	End Property

    Public ReadOnly Property SQLTimout() As Integer
        Get
            SQLTimout = m_lngSQLTimeout
        End Get
    End Property
    ''' <summary>
    ''' When set to True, the next FormInitialize skips the connection test and keeps Next disabled,
    ''' then resets the flag to False.
    ''' </summary>
    Public Property IsFirstSetup() As Boolean
        Get
            IsFirstSetup = m_bIsFirstSetup
        End Get
        Set(ByVal Value As Boolean)
            m_bIsFirstSetup = Value
        End Set
    End Property
End Class
