' A dialog for editing three database settings: a server connection time, a retry count and an SQL
' timeout. The caller sets the properties before showing the form, and Load puts their values into
' the text boxes and fills the captions from resources. OK checks each box against its bounds and
' stops at the first failure with a message. Only when all three checks pass does it write the
' values back to the properties and close. Cancel closes without touching them, so the caller
' reads the properties after the form closes either way.
Option Strict Off
Option Explicit On
Friend Class frmDetailSetting
	Inherits System.Windows.Forms.Form

	'==============================================================================
	'   NAME:   DBConCtl - DBコントロール
	'   CLASS:  frmDetailSetting
	'
	'   PURPOSE: 詳細設定のフォーム
	'==============================================================================

	Private Const FORM_CAPTION As Short = 121
	Private Const SERVER_SETTING_CAPTION As Short = 122
	Private Const CONNECTION_TIME_CAPTION As Short = 123
	Private Const SECOND_CAPTION As Short = 124
	Private Const RETRY_COUNT_CAPTION As Short = 125
	Private Const OK_CAPTION As Short = 126
	Private Const CANCEL_CAPTION As Short = 127
	Private Const COMMAND_SETTING_CAPTIN As Short = 128
	Private Const SQLTIMEOUT_CAPTION As Short = 129

	Private Const CONNECTION_TIME_ERR_MSG As Short = 151
	Private Const RETRY_ERR_MSG As Short = 152
	Private Const TIMEOUT_ERR_MSG As Short = 153

	Private Const constConnTimeLower As Short = 1
	''' <summary>
	''' Upper bound for the connection time, equal to the Integer maximum and typed as Double.
	''' </summary>
	Private Const constConnTimeUpper As Double = 2147483647 '' INT_MAX
	Private Const constRetryLower As Short = 0
	''' <summary>
	''' Upper bound for the retry count, so accepted retries run from 0 to 32.
	''' </summary>
	Private Const constRetryUpper As Short = &H20S '' Short Max / 1024.
	Private Const constSQLTimeoutLower As Short = 0
	Private Const constSQLTimeoutUpper As Short = -1 + 2 ^ 15 '' Short Max
	''' <summary>
	''' These backing fields start at zero, so Load shows "0" for any property the caller never set.
	''' </summary>
	Private m_lngConnectionTime As Integer
	Private m_intRetryCount As Short
	Private m_lngSQLTimeout As Integer

	'   NAME:   OK Button Click
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

		' A runtime error, for example from a failed conversion, jumps to ErrHandler, which
		' reports it and skips Close, so the dialog stays open.
		On Error GoTo ErrHandler


		'接続時間のチェック
		If Not CheckInputNumericDataRange(txtServerConnectionTime, constConnTimeUpper, constConnTimeLower) Then
			MsgBox(My.Resources.str151, MsgBoxStyle.OkOnly, Me.Text)
			Exit Sub
		End If

		'リトライ回数のチェック
		If Not CheckInputNumericDataRange(txtRetryCount, constRetryUpper, constRetryLower) Then
			MsgBox(My.Resources.str152, MsgBoxStyle.OkOnly, Me.Text)
			Exit Sub
		End If

		'SQLタイムアウトのチェック
		If Not CheckInputNumericDataRange(txtSQLTimeOut, constSQLTimeoutUpper, constSQLTimeoutLower) Then
			MsgBox(My.Resources.str153, MsgBoxStyle.OkOnly, Me.Text)
			Exit Sub
		End If

		'   アップデート
		ServerConnectionTime = CInt(txtServerConnectionTime.Text)
		RetryCount = CShort(txtRetryCount.Text)
		SQLTimeout = CInt(txtSQLTimeOut.Text)

		Me.Close()

		Exit Sub

ErrHandler: 
		OutputExceptionMessage("frmDetailSetting - cmdOK_Click()")

	End Sub


	'   NAME:   Server Connection Time [_set, read]
	'
	'   PURPOSE:    ServerConnectionTimeの設定、および参照を行います
	'
	'   COMMENT:    ServerConnectionTimeは秒単位の絶対時間で設定します。
	Public Property ServerConnectionTime() As Integer
		Get
			Return m_lngConnectionTime
		End Get
		Set(ByVal Value As Integer)
			m_lngConnectionTime = Value
		End Set
	End Property

	'   NAME:   Retry Count [set, read]
	'
	'   PURPOSE:    RetryCountの設定、および参照を行います
	'
	'   COMMENT:    RetryCountは呼び出し繰り返しの設定をします。
	Public Property RetryCount() As Short
		Get
			Return m_intRetryCount
		End Get
		Set(ByVal Value As Short)
			m_intRetryCount = Value
		End Set
	End Property

	'   NAME:   SQLTimeout  [set, read]
	'
	'   PURPOSE:    SQL Timeoutの設定、および参照を行います
	'
	'   COMMENT:    SQL Timeoutは秒単位の絶対時間で設定します。
	Public Property SQLTimeout() As Integer
		Get
			Return m_lngSQLTimeout
		End Get
		Set(ByVal Value As Integer)
			m_lngSQLTimeout = Value
		End Set
	End Property

	'   NAME:   Click Cancel Button
	'
	'   PURPOSE:    「キャンセル」ボタンを押した場合の処理
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' The properties are not touched here, so the caller still sees the values it set before
		' showing the form.
		Me.Close()
	End Sub

	'   NAME:   Load
	Private Sub frmDetailSetting_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


		'リソースより表示を読み込む
		Me.Text = My.Resources.str121
		lblServerSettingLabel.Text = My.Resources.str122
		lblServerConnectionTimeLabel.Text = My.Resources.str123
		lblSecondLabel.Text = My.Resources.str124
		lblRetryCountLabel.Text = My.Resources.str125
		' The SQL timeout unit label reuses the same seconds caption as the connection time.
		lblTimeOutSecondLabel.Text = My.Resources.str124
		lblCommandSettingLabel.Text = My.Resources.str128
		lblSQLCommandTimeoutLabel.Text = My.Resources.str129
		cmdOK.Text = My.Resources.str126
		cmdCancel.Text = My.Resources.str127

		'設定より表示する
		txtServerConnectionTime.Text = CStr(ServerConnectionTime)
		txtRetryCount.Text = CStr(RetryCount)
		txtSQLTimeOut.Text = CStr(SQLTimeout)

	End Sub
End Class
