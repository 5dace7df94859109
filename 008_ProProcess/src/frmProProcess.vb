' Collects database connection settings and a table-creation unit, then hands them to a
' tag-selection form and reports back whether that form completed. The caller sets the public
' properties, including IsFirstSetup, before showing the form. Load pushes them into the
' DbConnection control and, except on first setup, opens the database to restore the cached table
' unit into the option buttons. Connection and table-name events keep m_bDBConnectSuccess and the
' Next button in step. Next copies the control's values back into the fields, shows
' frmTagSelectTable modally and stores its SheetResult in bProProcessSheetResult, which Cancel
' sets to False.
Option Strict Off
Option Explicit On

Imports DBConCtl
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmProProcess
	Inherits System.Windows.Forms.Form
#Region "定数定義"
    ''' <summary>
    ''' OLE color value applied to txtTableName when the "table name specified" option enables it;
    ''' SetTableNameState converts it back with FromOle.
    ''' </summary>
    Private ReadOnly constEnableBackColor As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window) 'ソースの修正 18/08/03 Add begin
    Private Const constDisableBackColor As Integer = &H8000000F 'ソースの修正 18/08/03 Add end
    ''' <summary>
    ''' Passed as DBTableName to the clsDBAccessDataCollection that FormInitialize opens to read the
    ''' cached previous values.
    ''' </summary>
    Private Const constProcessDataSampTbl As String = "A_ProcessDataSampling"
#End Region
#Region "固有エラー用ステータス定数定義"
#End Region

#Region "共通固定メッセージID定数定義"
    ' アクションタイトル
    Private Const FORM_CAPTION As Short = 101
    ''' <summary>
    ''' Resource string IDs read through LoadResString in FormInitialize to caption the frames,
    ''' buttons and the five optTableUnit options, in index order day, month, year, none, specified.
    ''' </summary>
    Private Const DATABASE_INFO_CAPTION As Short = 102
    Private Const NEXT_CAPTION As Short = 103
    Private Const CANCEL_CAPTION As Short = 104
    Private Const TABLE_UNIT_CAPTION As Short = 105
    Private Const DAY_CAPTION As Short = 106
    Private Const MONTH_CAPTION As Short = 107
    Private Const YEAR_CAPTION As Short = 108
    Private Const NONE_CAPTION As Short = 109
    Private Const SPECIFIED_CAPTION As Short = 110
    ' メッセージ(100番台)
    Private Const CONNECT_SUCCESS_MSG As Short = 161
    ''' <summary>
    ''' Shown by cmdNext_Click for the ValidateTableName results -1, -2 and -3 respectively.
    ''' </summary>
    Private Const TABLENAME_ERROR_MSG As Short = 164
    Private Const TABLENAME_LONG_MSG As Short = 165
    Private Const TABLENAME_UNDERBAR_MSG As Short = 166
#End Region

#Region "変数宣言"
    ' DB接続用
    Private m_strSQLServerName As String
    ''' <summary>
    ''' Connection settings are filled in through the public properties before the form loads,
    ''' copied into DbConnection by FormInitialize, and overwritten from DbConnection by
    ''' cmdNext_Click so the values the user edited reach the next form.
    ''' </summary>
    Private m_bAttestation As Boolean
    Private m_strUserName As String
    Private m_strPassword As String
    Private m_strDatabaseName As String
    Private m_lngConnectionTime As Integer
    Private m_intRetryCount As Short
    Private m_strActionID As String
    Private m_strVersionInfo As String
    ''' <summary>
    ''' True after the cached values load or a connection test succeeds; any change to server, user,
    ''' password or attestation clears it, and CheckTableNameLen enables Next only while it is True.
    ''' </summary>
    Private m_bDBConnectSuccess As Boolean
    Private m_lngSQLTimeout As Integer

    ' バージョン共通仕様(Level.3)初期起動制御
    Private m_bIsFirstSetup As Boolean
#End Region


    ''' <summary>
    ''' Result read by the caller after the form hides: False on Cancel, otherwise the SheetResult
    ''' of the tag-selection form; it keeps its previous value if cmdNext_Click fails before that
    ''' assignment.
    ''' </summary>
    Public bProProcessSheetResult As Boolean

	''' <summary>
	''' Registers the default instance when DefInstance is constructing it, or when this form's type
	''' is the assembly entry point's declaring type; the empty Catch absorbs the exception raised
	''' when there is no entry point.
	''' </summary>
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'スタートアップ フォームの場合、最初に作成されたインスタンスが既定のインスタンスになります。
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub

#Region "アップグレード ウィザードのサポート コード"
	Private Shared m_vb6FormDefInstance As frmProProcess
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Creates a new instance lazily when none exists or the previous one was disposed; the flag
	''' set around construction tells New to record it as the default.
	''' </summary>
	Public Shared Property DefInstance() As frmProProcess
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmProProcess()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmProProcess)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region

#Region "フォームロード処理"
	
	Private Sub frmProProcess_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Activated
		' Static local keeps its value across events, so Activate is called from inside the
		' Activated handler only the first time the form is activated.
		Static fOneTime As Boolean
		If fOneTime = False Then
			fOneTime = True
			Me.Activate()
		End If
	End Sub
	
	
	Private Sub frmProProcess_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'フォーム初期処理
		On Error GoTo ErrorHandler
        ' FormInitialize re-raises its own errors, so any failure there ends up in this handler
        ' and is shown with Err.Description.
        Call FormInitialize()
        Exit Sub
ErrorHandler: 
        Dim vErrorCollection(0) As String
        vErrorCollection(0) = Err.Description
        MsgBox(GetProEasyMessage(&HC0B00601, vErrorCollection), MsgBoxStyle.Exclamation, Me.Text)
	End Sub
	
    '''==============================================================================
    ''' <summary>
    '''     Form_Load() -- フォーム初期処理を行う
    ''' </summary>
    '''==============================================================================
    Private Sub FormInitialize()
		Dim lngError As Integer
		Dim strErrorCollection(0) As String
		
        On Error GoTo ErrorHandler
		
		Me.Text = LoadResString(FORM_CAPTION)
		
		'データベース情報
		Me.fraDatabaseSetting.Text = LoadResString(DATABASE_INFO_CAPTION)
		'「次へ」ボタン
		Me.cmdNext.Text = LoadResString(NEXT_CAPTION)
		'「キャンセル」ボタン
		Me.cmdCancel.Text = LoadResString(CANCEL_CAPTION)
		
		'テーブル作成単位
		Me.fraTableUnit.Text = LoadResString(TABLE_UNIT_CAPTION)
		'「日」
		Me.optTableUnit(0).Text = LoadResString(DAY_CAPTION)
		'「月」
		Me.optTableUnit(1).Text = LoadResString(MONTH_CAPTION)
		'「年」
		Me.optTableUnit(2).Text = LoadResString(YEAR_CAPTION)
		'「なし」
		Me.optTableUnit(3).Text = LoadResString(NONE_CAPTION)
		'「テーブル名指定」
		Me.optTableUnit(4).Text = LoadResString(SPECIFIED_CAPTION)
		

		'バージョン情報の表示
		Me.lblVersion.Text = m_strVersionInfo
		
        '画面の初期設定
		With Me.DbConnection
			' Attestation maps to list index 1 when True and 0 otherwise; cmdNext_Click reverses
			' this by treating any nonzero index as True.
			.ServerName = m_strSQLServerName
			.AttestationListIndex = IIf(m_bAttestation = True, 1, 0)
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			.SQLTimeout = m_lngSQLTimeout
		End With
		
        ' DBAccessDataCollection
        Dim objDbAccess As clsDBAccessDataCollection
        ' Carries the same settings as the control plus the action ID, table name and timeout, so
        ' the cache can be read from the database the form is configured for.
        objDbAccess = New clsDBAccessDataCollection
        With objDbAccess
            .SQLServerName = m_strSQLServerName
            .Attestation = m_bAttestation
            .UserName = m_strUserName
            .Password = m_strPassword
            .DatabaseName = m_strDatabaseName
            .ConnectionTime = m_lngConnectionTime
            .RetryCount = m_intRetryCount
            '2020/03/31 ICONICS対応 Add Start
            .ActionId = m_strActionID
            .DBTableName = constProcessDataSampTbl
            .SQLTimeout = m_lngSQLTimeout
            '2020/03/31 ICONICS対応 Add End
        End With
		
		'バージョン共通仕様：初期起動制御
        Dim objCache As clsCacheManagement
        objCache = New clsCacheManagement
		
		' On first setup there is no cache to read, so the database is not opened and Next stays
		' disabled until the user connects.
		If m_bIsFirstSetup Then
			Me.cmdNext.Enabled = False
			
			'DBオープン状態を初期化
			Me.m_bDBConnectSuccess = False
			
			m_bIsFirstSetup = False
		Else
            ' キャッシュを読み込み

            If objDbAccess.DbOpen = 0 Then
                '前回値の読み込み
                If objDbAccess.LoadCacheParameter(objCache) <> 0 Then
                    ' A failed cache load is only reported; execution continues, closes the
                    ' database, and still enables Next and marks the connection as successful.
                    GetLastError(lngError, strErrorCollection)
                    MsgBox(GetProEasyMessage(lngError, strErrorCollection), MsgBoxStyle.Exclamation, Me.Text)
                End If
				
				objDbAccess.DbClose() '###018
				Me.cmdNext.Enabled = True
				m_bDBConnectSuccess = True
				
				If Not objCache Is Nothing Then
					' The first character of the cached unit selects the option; for "S" the
					' stored form is "S." plus the name, so with "S.Tbl01" the length 7 minus 2
					' gives Right(…, 5) = "Tbl01". Any other first character leaves the options as
					' designed.
					Select Case Strings.Left(objCache.TableUnit, 1)
						Case "D"
							Me.optTableUnit(0).Checked = True
						Case "M"
							Me.optTableUnit(1).Checked = True
						Case "Y"
							Me.optTableUnit(2).Checked = True
						Case "N"
							Me.optTableUnit(3).Checked = True
						Case "S"
							Me.txtTableName.Text = Strings.Right(objCache.TableUnit, Len(objCache.TableUnit) - 2)
							Me.optTableUnit(4).Checked = True
                        Case Else
						'特定の場合のみ処理を行う
					End Select
				End If
			Else
				GetLastError(lngError, strErrorCollection)
				MsgBox(GetProEasyMessage(lngError, strErrorCollection), MsgBoxStyle.Exclamation, Me.Text)
				
				Me.cmdNext.Enabled = False
				m_bDBConnectSuccess = False
			End If
		End If
		
		'フォーム表示直後の初期処理
		Me.BringToFront()
		
		Exit Sub
		
' Closes the database if it was created, then re-raises the error number so the Load handler
' displays it; objDbAccess is Nothing if the failure happened before it was assigned.
ErrorHandler: 
        Dim intErrorNo As Object
        intErrorNo = Err.Number
		If Not objDbAccess Is Nothing Then
			objDbAccess.DbClose
		End If
		Err.Clear()
        Err.Raise(intErrorNo)
	End Sub
#End Region

#Region "コントロールイベント処理"
	
	''' <summary>
	''' Hides instead of closing so the caller can still read bProProcessSheetResult and the
	''' properties from this instance.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.bProProcessSheetResult = False
		Me.Hide()
	End Sub
	
    '''==============================================================================
    ''' <summary>
    '''     cmdNext_Click() -- コマンド "次へ" 押下処理
    ''' </summary>
    '''==============================================================================
	Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
		Dim i As Short
		Dim fTableName As String
        Dim objForm As frmTagSelectTable
		
		' テーブル名入力のチェック
		If Me.optTableUnit(4).Checked = True Then
			fTableName = Me.txtTableName.Text
			i = ValidateTableName(fTableName)
			
			Select Case i
				Case -1
					'「テーブル名には半角英数字、半角アンダーバー、半角ハイフオンのみ使用可能です。」
                    MsgBox(LoadResString(TABLENAME_ERROR_MSG), MsgBoxStyle.OkOnly, Me.Text)
                    Exit Sub
                Case -2
					'「テーブル名が32文字以上です。3文字以内でテーブル名を入力してください。」
                    MsgBox(LoadResString(TABLENAME_LONG_MSG), MsgBoxStyle.OkOnly, Me.Text)
                    Exit Sub
                Case -3
					'「テーブル名の先頭にアンダーバーは使用出来ません。」
                    MsgBox(LoadResString(TABLENAME_UNDERBAR_MSG), MsgBoxStyle.OkOnly, Me.Text)
                    Exit Sub
            End Select
        End If


        ' Error handling starts after validation, so only the form setup and the modal display
        ' below are covered by the handler.
        On Error GoTo ErrorHandler

        objForm = New frmTagSelectTable

        ' DB接続用
        m_strSQLServerName = DbConnection.ServerName
        ' Any nonzero list index is treated as True, matching the 1/0 mapping used in
        ' FormInitialize.
        m_bAttestation = IIf(DbConnection.AttestationListIndex = 0, False, True)
        m_strUserName = DbConnection.UserName
        m_strPassword = DbConnection.Password
        m_strDatabaseName = DbConnection.DatabaseName
        m_lngConnectionTime = DbConnection.ConnectionTime
        m_intRetryCount = DbConnection.RetryCount
        m_lngSQLTimeout = DbConnection.SQLTimeout


        With objForm
            .SQLServerName = m_strSQLServerName
            .Attestation = m_bAttestation
            .UserName = m_strUserName
            .Password = m_strPassword
            .DatabaseName = m_strDatabaseName
            .ConnectionTime = m_lngConnectionTime
            .RetryCount = m_intRetryCount
            .ActionId = m_strActionID


            '追加20040901
            If Me.optTableUnit(0).Checked = True Then
                .TableUnit = "D"
            ElseIf Me.optTableUnit(1).Checked = True Then
                .TableUnit = "M"
            ElseIf Me.optTableUnit(2).Checked = True Then
                .TableUnit = "Y"
            ElseIf Me.optTableUnit(3).Checked = True Then
                .TableUnit = "N"
            ElseIf Me.optTableUnit(4).Checked = True Then
                '指定
                .TableUnit = "S." & txtTableName.Text
            End If

            .SQLTimeout = m_lngSQLTimeout

        End With


        'フォームを隠す
        Me.Hide()

        ' Parentheses pass the form reference by value; the call shows it modally with this form
        ' as owner and returns only after it closes, while this form stays hidden.
        ShowForm((objForm), FormShowConstants.Modal, Me)

        'タグ選択画面からの戻り値を引き渡す
        'プロセスデータ収集画面入力画面の関数(実行処理への引数と考えて)
        bProProcessSheetResult = objForm.SheetResult      '中断フラグの設定

        Exit Sub

ErrorHandler:
        Dim vErrorCollection(0) As String
        vErrorCollection(0) = Err.Description
        MsgBox(GetProEasyMessage(&HC0B00601, vErrorCollection), MsgBoxStyle.Exclamation, Me.Text)
    End Sub

    ''' <summary>
    ''' A nonzero intResult means the connection failed: Next is disabled and focus moves to Cancel.
    ''' </summary>
    Private Sub DBConnection_ConnectionClick(ByVal eventSender As System.Object, ByVal eventArgs As DBConCtl.DBConnection.ConnectionClickEventArgs) Handles DbConnection.ConnectionClick
		'データベースへの接続
        On Error GoTo ErrorHandler

        Dim vErrorCollection(0) As String

        If eventArgs.intResult Then
            '異常の場合
            MsgBox(GetProEasyMessage(&HC0B00604, vErrorCollection), MsgBoxStyle.Exclamation, Me.Text)
            'キャンセルボタンにフォーカスを設定
            Me.cmdCancel.Focus()
            'データベースオープン状態を初期化
            Me.cmdNext.Enabled = False
            Me.m_bDBConnectSuccess = False
        Else
            MsgBox(LoadResString(CONNECT_SUCCESS_MSG), MsgBoxStyle.Information, Me.Text)
			'テーブル名指定＋テーブル名が空の時
            If Not (Me.optTableUnit(4).Checked = True And Len(Me.txtTableName.Text) = 0) Then
				'「次へ」 ボタンにフォーカスを設定
				Me.cmdNext.Enabled = True
				Me.cmdNext.Focus()
			End If
			
            'データベースオープン状態を成功に
            Me.m_bDBConnectSuccess = True
        End If

        Exit Sub


ErrorHandler:
        Dim vErrorCollection1(0) As String
        vErrorCollection1(0) = Err.Description
        MsgBox(GetProEasyMessage(&HC0B00601, vErrorCollection1), MsgBoxStyle.Exclamation, Me.Text)

    End Sub
	
	''' <summary>
	''' Each change to a connection parameter invalidates the earlier connection, so the user must
	''' connect again before Next is enabled.
	''' </summary>
	Private Sub DBConnection_AttestationChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.AttestationChange
        'データベース未オープン
        Me.cmdNext.Enabled = False
        Me.m_bDBConnectSuccess = False
	End Sub
	
	Private Sub DBConnection_PasswordChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.PasswordChange
        'データベース未オープン
        Me.cmdNext.Enabled = False
        Me.m_bDBConnectSuccess = False
	End Sub
	
	Private Sub DBConnection_ServerNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.ServerNameChange
        'データベース未オープン
        Me.cmdNext.Enabled = False
        Me.m_bDBConnectSuccess = False
	End Sub
	
	Private Sub DBConnection_UserNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.UserNameChange
        'データベース未オープン
        Me.cmdNext.Enabled = False
        Me.m_bDBConnectSuccess = False
	End Sub
	
	Private Sub optTableUnit_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optTableUnit.CheckedChanged
        ' CheckedChanged also fires on the button being unchecked; filtering on Checked runs
        ' SetTableNameState once for the newly selected option.
        If eventSender.Checked Then
            Dim Index As Short = optTableUnit.GetIndex(eventSender)
            SetTableNameState()
        End If
    End Sub
	''' <summary>
	''' Re-evaluates the table name box after keyboard navigation between the options.
	''' </summary>
	Private Sub optTableUnit_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles optTableUnit.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short = optTableUnit.GetIndex(eventSender)
		SetTableNameState()
	End Sub
	
	''' <summary>
	''' Options 0 to 3 disable and gray the name box; option 4 enables it with the window color and
	''' re-evaluates Next through CheckTableNameLen; the last branch covers no option checked.
	''' </summary>
	Private Sub SetTableNameState()
		'テーブル名が入力可能か制御
		If optTableUnit(0).Checked = True Or optTableUnit(1).Checked = True Or optTableUnit(2).Checked = True Or optTableUnit(3).Checked = True Then
			Me.txtTableName.Enabled = False
			Me.txtTableName.BackColor = System.Drawing.ColorTranslator.FromOle(System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.InactiveBorder)) 'ソースの修正 18/08/03 Modify
        ElseIf optTableUnit(4).Checked = True Then
            Me.txtTableName.Enabled = True
            Me.txtTableName.BackColor = System.Drawing.ColorTranslator.FromOle(constEnableBackColor) 'ソースの修正 18/08/03 Modify
            CheckTableNameLen()
        Else
            Me.txtTableName.Enabled = False
            Me.txtTableName.BackColor = System.Drawing.ColorTranslator.FromOle(System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.InactiveBorder)) 'ソースの修正 18/08/03 Modify
		End If
	End Sub
#End Region

#Region "プロパティ設定/取得処理"
	''' <summary>
	''' Plain accessors over the connection fields; they must be set before the form loads because
	''' FormInitialize copies them into the controls only then.
	''' </summary>
	Public Property SQLServerName() As String
		Get
			'プロパティに対するゲッター
			SQLServerName = m_strSQLServerName
			
		End Get
		Set(ByVal Value As String)
			'プロパティに対するセッター
			m_strSQLServerName = Value
			
		End Set
	End Property
	
	Public Property Attestation() As Boolean
		Get
			'プロパティに対するゲッター
			Attestation = m_bAttestation
			
		End Get
		Set(ByVal Value As Boolean)
			'プロパティに対するセッター
			m_bAttestation = Value
			
		End Set
	End Property
	
	Public Property UserName() As String
		Get
			'プロパティに対するゲッター
			UserName = m_strUserName
			
		End Get
		Set(ByVal Value As String)
			'プロパティに対するセッター
			m_strUserName = Value
			
		End Set
	End Property
	
	Public Property Password() As String
		Get
			'プロパティに対するゲッター
			Password = m_strPassword
			
		End Get
		Set(ByVal Value As String)
			'プロパティに対するセッター
			m_strPassword = Value
			
		End Set
	End Property
	
	Public Property DatabaseName() As String
		Get
			'プロパティに対するゲッター
			DatabaseName = m_strDatabaseName
			
		End Get
		Set(ByVal Value As String)
			'プロパティに対するセッター
			m_strDatabaseName = Value
			
		End Set
	End Property
	
	Public Property ConnectionTime() As Integer
		Get
			'プロパティに対するゲッター
			ConnectionTime = m_lngConnectionTime
			
		End Get
		Set(ByVal Value As Integer)
			'プロパティに対するセッター
			m_lngConnectionTime = Value
			
		End Set
	End Property
	
	Public Property RetryCount() As Short
		Get
			'プロパティに対するゲッター
			RetryCount = m_intRetryCount
			
		End Get
		Set(ByVal Value As Short)
			'プロパティに対するセッター
			m_intRetryCount = Value
			
		End Set
	End Property
	
	Public Property ActionId() As String
		Get
			'プロパティに対するゲッター
			ActionId = m_strActionID
			
		End Get
		Set(ByVal Value As String)
			'プロパティに対するセッター
			m_strActionID = Value
			
		End Set
	End Property
	
	''' <summary>
	''' Shown in lblVersion only during FormInitialize; later changes are not displayed.
	''' </summary>
	Public Property Version() As String
		Get
			'プロパティに対するゲッター
			Version = m_strVersionInfo
			
		End Get
		Set(ByVal Value As String)
			'プロパティに対するセッター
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
	''' Read and cleared by FormInitialize; set it to True before showing the form to skip the cache
	''' load.
	''' </summary>
	Public Property IsFirstSetup() As Boolean
		Get
			IsFirstSetup = m_bIsFirstSetup
		End Get
		Set(ByVal Value As Boolean)
			m_bIsFirstSetup = Value
		End Set
	End Property
#End Region

    ''' <summary>
    ''' Leaving or typing in the name box re-evaluates whether Next can be pressed.
    ''' </summary>
    Private Sub txtTableName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTableName.Leave
        Call CheckTableNameLen()
    End Sub

    Private Sub txtTableName_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtTableName.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Call CheckTableNameLen()
    End Sub

    ''' <summary>
    ''' Next is enabled only when the name is non-empty and the connection has succeeded; for
    ''' example, an empty name after a successful connection keeps it disabled.
    ''' </summary>
    Private Sub CheckTableNameLen()
        ' 処理概要：キーアップイベント
        ' パラメータ説明：なし
        ' 戻り値：なし
        If Len(Me.txtTableName.Text) = 0 Or Not m_bDBConnectSuccess Then
            Me.cmdNext.Enabled = False
        Else
            Me.cmdNext.Enabled = True
        End If
    End Sub

End Class
