' Collects SQL Server connection settings through its properties and copies them into the
' DbConnection control when the form loads. The Next button becomes enabled only once a connection
' test succeeds. On load that test uses a clsDBAccessRecipe, unless IsFirstSetup is set; later
' tests come from the control's ConnectionClick event. Editing the server, user, password or
' authentication in the control disables Next again. Next copies the control's current values into
' a new frmRecipeSetting, hides this form, shows that one, and takes its SheetResult as
' bProMultiRecipeSheetResult.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmProMultiRecipe
	Inherits System.Windows.Forms.Form
	'*********************************************************************************
	'*　機能　：複合ドキュメントレシピ転送　クラス
	'*
	'*　機能説明　：複合ドキュメントファイルをキック値の
	'*               レシピIDに設定された値に対応する複合ドキュメントファイル
	'*               に書き換える
	'*
	'*********************************************************************************
	'	Rev.3.10.0000		18/07/2011		[セキュリティ対応]
	'	プロパティ名を非カナ名に修正。処理内容は変更なし。
	'*********************************************************************************
	
	Private Shared m_vb6FormDefInstance As frmProMultiRecipe
	''' <summary>
	''' True only while the DefInstance getter is constructing, so the constructor stores that new
	''' instance as the default one.
	''' </summary>
	Private Shared m_InitializingDefInstance As Boolean
	
	'--共通定数＆変数定義-------------------------------------------------------------------
	Public bProMultiRecipeSheetResult As Boolean
	
	'--マニフェスト定数定義-----------------------------------------------------------------
	'ボタンのカラー定数定義
	Private Const constEnableBackColor As Integer = &H80000005 'Window
	Private Const constDisableBackColor As Integer = &H8000000F 'Control
	
	''' <summary>
	''' Resource string IDs passed to LoadResString for the captions of the form, the frame and the
	''' two buttons.
	''' </summary>
	Private Const FORM_CAPTION As Short = 101
	Private Const DATABASE_INFO_CAPTION As Short = 102
	Private Const NEXT_CAPTION As Short = 103
	Private Const CANCEL_CAPTION As Short = 104
	
	''' <summary>
	''' Resource ID of the message shown when the DbConnection control reports a successful test.
	''' </summary>
	Private Const CONNECT_SUCCESS_MSG As Short = 181
	'--プロパティ変数------------------------------------------------------------------------
	Private m_strSQLServerName As String
	Private m_bAttestation As Boolean
	Private m_strUserName As String
	Private m_strPassword As String
	Private m_strDatabaseName As String
	Private m_lngConnectionTime As Integer
	Private m_intRetryCount As Short
	Private m_strActionID As String
	Private m_strVersionInfo As String
	''' <summary>
	''' Kept in step with cmdNext.Enabled: set True only after a successful open, and False on a
	''' failed test or on any edit to the connection settings.
	''' </summary>
	Private m_bDBConnectSuccess As Boolean
	
	Private m_lngSQLTimeout As Integer
	'Rev.3.10.0000 1行追加 2011/07/18
	Private m_bIsFirstSetup As Boolean '1回目のセットアップか否か
	
	Public Sub New()
		MyBase.New()
		' A default instance is recorded only once: either the one DefInstance is building, or the
		' first one created when this form's class declares the assembly entry point.
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'スタートアップ フォームについては、最初に作成されたインスタンスが既定インスタンスになります。
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	
	Public Shared Property DefInstance() As frmProMultiRecipe
		Get
			' A disposed default instance is replaced by a new one, so callers never receive a
			' closed form.
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmProMultiRecipe()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmProMultiRecipe)
			m_vb6FormDefInstance = Value
		End Set
	End Property
	
	Public Property SQLTimeout() As Integer
		Get
			SQLTimeout = m_lngSQLTimeout
		End Get
		Set(ByVal value As Integer)
			m_lngSQLTimeout = value
		End Set
	End Property
	
	''' <summary>
	''' Must be set before the form loads. FormInitialize reads it once to skip the connection test,
	''' then clears it, so the next load runs the test.
	''' </summary>
	Public Property IsFirstSetup() As Boolean '1回目のセットアップか否か
		Get
			IsFirstSetup = m_bIsFirstSetup
		End Get
		Set(ByVal value As Boolean)
			m_bIsFirstSetup = value
		End Set
	End Property
	
	Private Sub frmProMultiRecipe_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		
		' Static and never reset, so only the first Activated event calls Activate; this also
		' stops the call from re-entering the handler.
		Static bInProgress As Boolean
		
		If bInProgress = True Then Exit Sub
		bInProgress = True
		
		'フォームのアクティベート
		Me.Activate()
	End Sub
	
	Private Sub frmProMultiRecipe_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Errors re-raised by FormInitialize end here and are shown as a message box, so the form
		' still loads.
		On Error GoTo ErrorHandler
		
		FormInitialize()
		
		Exit Sub
ErrorHandler: 
		MsgBox(GetProEasyMessage(&HC0B00601, New String() {Err.Description}), MsgBoxStyle.Exclamation, Me.Text)
	End Sub
	
	'フォームの初期化を行う
	Private Sub FormInitialize()
		On Error GoTo ErrorHandler
		
		Dim intErrNum As Integer
		' One-element array that GetLastError fills together with intErrNum. Both are then passed
		' to GetProEasyMessage if the test open fails.
		Dim strErrMsg(0) As String
		
		'キャプション設定
		Me.Text = LoadResString(FORM_CAPTION)
		
		Me.fraDatabaseSetting.Text = LoadResString(DATABASE_INFO_CAPTION)
		Me.cmdNext.Text = LoadResString(NEXT_CAPTION)
		Me.cmdCancel.Text = LoadResString(CANCEL_CAPTION)
		
		Me.lblVersion.Text = m_strVersionInfo
		
		'DBプロパティの初期設定
		With Me.DbConnection
			.ServerName = m_strSQLServerName
			' Boolean to list index: True gives 1 and False gives 0. cmdNext_Click maps back,
			' treating any non-zero index as True.
			.AttestationListIndex = VB.IIf(m_bAttestation = True, 1, 0)
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			.SQLTimeout = m_lngSQLTimeout
		End With
		
		Dim objDBAccess As clsDBAccessRecipe
		
		' Used only for the connection test below, with the same values given to the control plus
		' ActionId.
		objDBAccess = New clsDBAccessRecipe
		
		'SQLServer接続子生成プロパティ初期設定
		With objDBAccess
			.SQLServerName = m_strSQLServerName
			.Attestation = m_bAttestation
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			.ActionId = m_strActionID
			.SQLTimeout = m_lngSQLTimeout
		End With
		'Rev.3.10.0000
		If IsFirstSetup = True Then
			Me.cmdNext.Enabled = False
			m_bDBConnectSuccess = False
			IsFirstSetup = False
		Else
			'DB接続テスト
			If objDBAccess.DbOpen() = 0 Then
				objDBAccess.DbClose()
				Me.cmdNext.Enabled = True
				m_bDBConnectSuccess = True
			Else
				Call GetLastError(intErrNum, strErrMsg)
				MsgBox(GetProEasyMessage(intErrNum, strErrMsg), MsgBoxStyle.Exclamation, Me.Text)
				Me.cmdNext.Enabled = False
				m_bDBConnectSuccess = False
			End If
		End If
		
		Me.BringToFront()
		
		Exit Sub
ErrorHandler: 
		' The guard covers an error raised before objDBAccess was created. The error is then
		' raised again under the same number, so the Load handler reports it.
		Dim lngErrno As Object
		lngErrno = Err.Number
		'-- RDB解放 --------------------------------------------------------------------------
		If Not (objDBAccess Is Nothing) Then
			Call objDBAccess.DbClose()
		End If
		Err.Clear()
		Err.Raise(CInt(lngErrno))
	End Sub
	
	'キャンセルボタン
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' The form is hidden, not closed, so the caller can still read bProMultiRecipeSheetResult.
		bProMultiRecipeSheetResult = False
		Me.Hide()
	End Sub
	
	Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
		On Error GoTo ErrorHandler
		
		Dim frmRecipe As frmRecipeSetting
		
		frmRecipe = New frmRecipeSetting
		
		'レシピ設定画面用の値設定	
		m_strSQLServerName = Me.DbConnection.ServerName
		' Values are read back from the control because the user may have edited them since load.
		' They are kept in the fields and then passed on to the recipe form.
		m_bAttestation = IIf(Me.DbConnection.AttestationListIndex <> 0, True, False)
		m_strUserName = Me.DbConnection.UserName
		m_strPassword = Me.DbConnection.Password
		m_strDatabaseName = Me.DbConnection.DatabaseName
		m_lngConnectionTime = Me.DbConnection.ConnectionTime
		m_intRetryCount = Me.DbConnection.RetryCount
		m_lngSQLTimeout = Me.DbConnection.SQLTimeout
		
		With frmRecipe
			.SQLServerName = m_strSQLServerName
			.Attestation = m_bAttestation
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			.ActionId = m_strActionID
			.SQLTimeout = m_lngSQLTimeout
		End With
		
		' Hidden before the recipe form is shown, so only one of the two dialogs is visible at a
		' time.
		Me.Hide()
		
		'レシピ設定
		Call ShowForm(frmRecipe, 1, Me)
		
		' The recipe form's SheetResult becomes this form's result, read only after ShowForm
		' returns.
		bProMultiRecipeSheetResult = frmRecipe.SheetResult
		
		Exit Sub
ErrorHandler: 
		MsgBox(GetProEasyMessage(&HC0B00601, New String() {Err.Description}), MsgBoxStyle.Exclamation, Me.Text)
	End Sub
	
	Private Sub DBConnection_ConnectionClick(ByVal eventSender As System.Object, ByVal eventArgs As DBConCtl.DBConnection.ConnectionClickEventArgs) Handles DbConnection.ConnectionClick
		On Error GoTo ErrorHandler
		
		Dim strErrMsg(0) As String
		
		' intResult 0 means the control's connection test succeeded. Any other value shows a
		' generic failure message and moves focus to Cancel.
		If eventArgs.intResult = 0 Then
			MsgBox(LoadResString(CONNECT_SUCCESS_MSG), MsgBoxStyle.Information, Me.Text)
			
			Me.cmdNext.Enabled = True
			Me.cmdNext.Focus()
			m_bDBConnectSuccess = True
		Else
			MsgBox(GetProEasyMessage(&HC0B00604, strErrMsg), MsgBoxStyle.Exclamation, Me.Text)
			Me.cmdCancel.Focus()
			Me.cmdNext.Enabled = False
			m_bDBConnectSuccess = False
		End If
		
		Exit Sub
ErrorHandler: 
		MsgBox(GetProEasyMessage(&HC0B00601, New String() {Err.Description}), MsgBoxStyle.Exclamation, Me.Text)
	End Sub
	
	'認証 Change
	Private Sub DBConnection_AttestationChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.AttestationChange
		' Any change invalidates the earlier test, so Next stays disabled until ConnectionClick
		' reports success. The new value is mirrored into the matching property.
		Me.cmdNext.Enabled = False
		m_bDBConnectSuccess = False
		Me.Attestation = (Me.DbConnection.AttestationListIndex <> 0)
	End Sub
	
	'パスワード Change
	Private Sub DBConnection_PasswordChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.PasswordChange
		' Same rule as for authentication: disable Next, clear the success flag, copy the new
		' password into the property.
		Me.cmdNext.Enabled = False
		m_bDBConnectSuccess = False
		Me.Password = Me.DbConnection.Password
	End Sub
	
	'SQLServer名 Change
	Private Sub DBConnection_ServerNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.ServerNameChange
		' Same rule for the server name.
		Me.cmdNext.Enabled = False
		m_bDBConnectSuccess = False
		Me.SQLServerName = Me.DbConnection.ServerName
	End Sub
	
	'ユーザー名 Change
	Private Sub DBConnection_UserNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.UserNameChange
		' Same rule for the user name.
		Me.cmdNext.Enabled = False
		m_bDBConnectSuccess = False
		Me.UserName = Me.DbConnection.UserName
	End Sub
	
	'SQLＮameプロパティ
	Public Property SQLServerName() As String
		Get
			' These connection properties are copied into the controls only in FormInitialize, so
			' callers must set them before the form loads.
			SQLServerName = m_strSQLServerName
		End Get
		Set(ByVal Value As String)
			m_strSQLServerName = Value
		End Set
	End Property
	
	'Attestationプロパティ
	Public Property Attestation() As Boolean
		Get
			Attestation = m_bAttestation
		End Get
		Set(ByVal Value As Boolean)
			m_bAttestation = Value
		End Set
	End Property
	
	'UserNameプロパティ
	Public Property UserName() As String
		Get
			UserName = m_strUserName
		End Get
		Set(ByVal Value As String)
			m_strUserName = Value
		End Set
	End Property
	
	'Passwordプロパティ
	Public Property Password() As String
		Get
			Password = m_strPassword
		End Get
		Set(ByVal Value As String)
			m_strPassword = Value
		End Set
	End Property
	
	'DatabaseNameプロパティ
	Public Property DatabaseName() As String
		Get
			DatabaseName = m_strDatabaseName
		End Get
		Set(ByVal Value As String)
			m_strDatabaseName = Value
		End Set
	End Property
	
	'ConnectionTimeプロパティ
	Public Property ConnectionTime() As Integer
		Get
			ConnectionTime = m_lngConnectionTime
		End Get
		Set(ByVal Value As Integer)
			m_lngConnectionTime = Value
		End Set
	End Property
	
	'RetryCountプロパティ
	Public Property RetryCount() As Short
		Get
			RetryCount = m_intRetryCount
		End Get
		Set(ByVal Value As Short)
			m_intRetryCount = Value
		End Set
	End Property
	
	'ActinIdプロパティ
	Public Property ActionId() As String
		Get
			' Passed to clsDBAccessRecipe and to frmRecipeSetting, but not to the DbConnection
			' control.
			ActionId = m_strActionID
		End Get
		Set(ByVal Value As String)
			m_strActionID = Value
		End Set
	End Property
	
	'Versionプロパティ
	Public Property Version() As String
		Get
			' Shown in lblVersion only at load; setting it later does not update the label.
			Version = m_strVersionInfo
		End Get
		Set(ByVal Value As String)
			m_strVersionInfo = Value
		End Set
	End Property
End Class
