' Edits which node entries are checked for upload, along with a first-run sync flag and a save
' method (indirect to a folder, or direct), and stores them in a database table through
' clsDBAccessCFScreen. On load, FormInitialize copies the connection settings held by the public
' properties into the DbConnection control. It then builds m_cCfScreenNPX from the node
' information, shows one check-box node per entry, and merges previously saved database rows into
' that list and tree. OK copies the tree and option state back into m_cCfScreenNPX, refreshes the
' connection values from the control, saves, and hides the form with bProCFScreenSheetResult set
' to True. m_bDBConnectSuccess is cleared by any connection-setting change and set again by a
' successful connection test or by the user confirming on OK.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Partial Friend Class frmProCfScreen
	Inherits System.Windows.Forms.Form
#Region "アップグレード ウィザードのサポート コード"
	''' <summary>
	''' The form is created on demand and created again after disposal, so callers can always reach
	''' a live form through DefInstance.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmProCfScreen
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmProCfScreen
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				' This flag is raised only while the constructor runs.
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmProCfScreen()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmProCfScreen)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
#Region "Windows かフォーム デザイナでサポートされる定数"
	''' <summary>
	''' The caller reads this after the form hides: it is True only after a successful save in
	''' cmdOK_Click and False after Cancel.
	''' </summary>
	Public bProCFScreenSheetResult As Boolean
	''' <summary>
	''' The system colors as OLE values: the window color and the button face color.
	''' </summary>
	Private ReadOnly constEnableBackColor As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window) '4列目で使用する背景色
	Private ReadOnly constDisableBackColor As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control) '4列目で使用する背景色
	
	Private Const constStartBlock As Short = 1 '処理の開始ブロック
	Private Const constEndBlock As Short = 8 '処理の終了ブロック
	
	''' <summary>
	''' SetDBAccessProperty hands this to the access object as DBTableName.
	''' </summary>
	Private Const constCfScreenTbl As String = "A_CfScreenFileUpload" 'テーブル名
	'リソースファイルの定数設定
	Private Const FORM_CAPTION As Short = 101 'フォームのキャプション
	Private Const DATABASE_INFO_CAPTION As Short = 102 'データベース情報
	Private Const TARGET_CAPTION As Short = 103 '読込み元
	Private Const OK_CAPTION As Short = 104 'OKボタン
	Private Const CANCEL_CAPTION As Short = 105 'キャンセル
	Private Const INIT_SYNC_CAPTION As Short = 106 '初回起動時の同期化を行う
	Private Const SAVE_METHOD_CAPTION As Short = 107
	Private Const INDIRECT_SAVE_CAPTION As Short = 108
	Private Const DIRECT_SAVE_CAPTION As Short = 109
	
	Private Const CONNECT_SUCCESS_MSG As Short = 121 '接続成功時のメッセージ
	Private Const SQL_NON_CONNECT_MSG As Short = 124 'SQLとの未接続確認メッセージ
	Private Const SAVE_FOLDER_SELECT_MSG As Short = 125 '保存先フォルダ選択画面用
#End Region 
	
	''' <summary>
	''' GetTreeViewNodeKey uses this as the prefix of every tree node key.
	''' </summary>
	Private Const constActionName As String = "ProCfScreen" 'アクション名
	
	''' <summary>
	''' The public properties must set these connection settings before the form loads, because
	''' FormInitialize reads them. GetDBAccessProperty refreshes them from DbConnection, and
	''' SetDBAccessProperty copies them into m_cDBAccess.
	''' </summary>
	Private m_strSQLServerName As String
	Private m_bAttestation As Boolean
	Private m_strUserName As String
	Private m_strPassword As String
	Private m_strDatabaseName As String
	Private m_lngConnectionTime As Integer
	Private m_intRetryCount As Short
	Private m_strActionID As String
	Private m_strVersionInfo As String
	Private m_lngSQLTimeout As Integer
	''' <summary>
	''' When True, SetTreeViewNodeData skips the database read, starts from an empty saved list, and
	''' then clears the flag.
	''' </summary>
	Private m_bIsFirstSetup As Boolean
	''' <summary>
	''' Checked by cmdOK_Click: when False, the user must confirm saving without a tested
	''' connection.
	''' </summary>
	Private m_bDBConnectSuccess As Boolean
	'I/O管理			クラス定義
	Private m_cDBAccess As clsDBAccessCFScreen
	
	''' <summary>
	''' Both arrays are used from index 1, with index 0 left empty, so a UBound of 0 means no
	''' entries. m_cCfScreenDB holds rows read from the database. m_cCfScreenNPX holds the entries
	''' shown in the tree and is the array that gets saved.
	''' </summary>
	Private m_cCfScreenDB() As clsNodeManagement
	Private m_cCfScreenNPX() As clsNodeManagement
	
	''' <summary>
	''' cmdFolderSelect_Click uses these two paths to choose a default folder under the user's
	''' documents.
	''' </summary>
	Private Const strSystemDrive As String = "C:\"
	Private Const strUserSelectFolder As String = "\Peltetro\Pro-Server EX\content\ProCfScreen"
	
	
	Private Sub frmProCfScreen_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' This static flag outlives each event, so Me.Activate runs only on the first activation.
		Static fFormActivate As Boolean
		
		If fFormActivate = False Then
			
			fFormActivate = True
			
			'最前面のフォームに設定
			Me.Activate()
			
		End If
		
	End Sub
	
	Private Sub frmProCfScreen_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' Any error from FormInitialize, including one re-raised by SetTreeViewNodeData, ends in
		' the system error message below, and the form still loads.
		On Error GoTo FormLoadErrorHandler

		'フォームの初期処理
		Call FormInitialize()

		Exit Sub

		' エラー処理をここに記述します。
FormLoadErrorHandler:
		Dim aryParameter(0) As String
		aryParameter(0) = Err.Description
		'メッセージ表示
		MsgBox(GetProEasyMessage(MSG_SYSTEM_ERROR, aryParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)

	End Sub
	
	''' <summary>
	''' The order matters. DbConnection is filled from the fields, m_cCfScreenNPX is built before
	''' AddTreeViewNode loops over it, and m_cDBAccess is created before SetTreeViewNodeData,
	''' because SetDBAccessProperty does nothing while it is Nothing.
	''' </summary>
	Private Sub FormInitialize()
		'キャプション設定処理をサブ関数化
		Me.Text = VB6.LoadResString(FORM_CAPTION)
		fraDatabaseSetting.Text = VB6.LoadResString(DATABASE_INFO_CAPTION)
		fraTarget.Text = VB6.LoadResString(TARGET_CAPTION)
		cmdOK.Text = VB6.LoadResString(OK_CAPTION)
		cmdCancel.Text = VB6.LoadResString(CANCEL_CAPTION)
		chkSync.Text = VB6.LoadResString(INIT_SYNC_CAPTION)
		
		'タイトル表示
		fraFolderSelect.Text = VB6.LoadResString(SAVE_METHOD_CAPTION)
		Option2(0).Text = VB6.LoadResString(INDIRECT_SAVE_CAPTION)
		Option2(1).Text = VB6.LoadResString(DIRECT_SAVE_CAPTION)
		
		lblVersion.Text = m_strVersionInfo
		
		'DBConnector設定
		With DbConnection
			.ServerName = m_strSQLServerName
			' True maps to list index 1 and False to index 0; GetDBAccessProperty turns any
			' nonzero index back into True.
			.AttestationListIndex = IIf(m_bAttestation = True, 1, 0)
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			.SQLTimeout = m_lngSQLTimeout
		End With
		
		' On failure the array shrinks to index 0 only, so AddTreeViewNode adds no nodes.
		If LoadNPXNode() <> RET_SUCCESS Then
			ReDim m_cCfScreenNPX(0)
		End If

		m_cDBAccess = New clsDBAccessCFScreen ' I/O管理			クラス実体

		treNodeList.Nodes.Clear()
		'読込み元前回値設定処理
		Call AddTreeViewNode()
		'読込み格納用データの生成
		Call SetTreeViewNodeData()

		'PP DBに接続可能であることを設定するためフラグをセット
		m_bDBConnectSuccess = True

		'最前面のフォームに設定
		Me.BringToFront()
		
	End Sub
	
	''' <summary>
	''' Returns RET_SUCCESS, or -1 when the node information cannot be read. Only entries with a
	''' nonzero NodeType are kept, renumbered from 1. For example, infos 1 to 4 with types 0, 2, 0,
	''' 1 give m_cCfScreenNPX(1) from info 2 and m_cCfScreenNPX(2) from info 4.
	''' </summary>
	Private Function LoadNPXNode() As Short
		Dim cNPXInfoManagement As clsNPXInformation
		Dim cNodeInfo() As clsNodeInformation
		Dim cNPXNode As _INPXNode
		Dim i As Integer '作業用			カウンタ
		Dim m_iLayerIndex As Short 'レイヤー数

		LoadNPXNode = -1 '失敗時の戻り値を仮設定
		cNPXInfoManagement = New clsNPXInformation  'NPX情報管理クラス実体

		' On failure the result stays -1 and m_cCfScreenNPX is left as it was, so FormInitialize
		' resets it.
		If cNPXInfoManagement.GetInformation() <> RET_SUCCESS Then
		Else
			'NPX情報を取得できた

			'表示名文字列配列取得
			cNodeInfo = VB6.CopyArray(cNPXInfoManagement.GetNodeInfos)

			'ノード情報配列再定義
			ReDim m_cCfScreenNPX(0)

			'格納
			For i = 1 To UBound(cNodeInfo)
				' The display name is read through the _INPXNode interface, so the entry is
				' assigned to cNPXNode first.
				cNPXNode = cNodeInfo(i)

				If cNodeInfo(i).NodeType <> 0 Then
					m_iLayerIndex = m_iLayerIndex + 1

					'レイヤー名を記憶
					ReDim Preserve m_cCfScreenNPX(m_iLayerIndex)
					m_cCfScreenNPX(m_iLayerIndex) = New clsNodeManagement
					m_cCfScreenNPX(m_iLayerIndex).NodeName = cNPXNode.DisplayString

				End If

			Next 

			'戻り値
			LoadNPXNode = RET_SUCCESS

		End If

	End Function
	
	''' <summary>
	''' Adds one root node per entry, keyed by GetTreeViewNodeKey and captioned with the node name.
	''' Names must be distinct, because the TreeView rejects a repeated key with an error.
	''' </summary>
	Private Sub AddTreeViewNode()
		Dim i As Integer
		Dim cNodeTemp As MSComctlLib.Node
		
		'NPX情報のレイヤー情報をノードに設定
		For i = 1 To UBound(m_cCfScreenNPX)
			With treNodeList
				'扱うノードのプロパティを設定
				.LineStyle = MSComctlLib.TreeLineStyleConstants.tvwRootLines
				.Checkboxes = True
				'ノードの追加（同時に任意データを設定）
				cNodeTemp = .Nodes.Add(, , GetTreeViewNodeKey(m_cCfScreenNPX(i).NodeName), m_cCfScreenNPX(i).NodeName)
			End With
		Next 
	End Sub
	
	''' <summary>
	''' For example, the name "Layer1" gives the key "ProCfScreenLayer1".
	''' </summary>
	Private Function GetTreeViewNodeKey(ByVal NodeName As String) As String
		'ノードを一意に識別するキーを取得する
		GetTreeViewNodeKey = constActionName & NodeName
	End Function
	
	''' <summary>
	''' Merges saved rows into m_cCfScreenNPX and the tree. It runs at load and again after a
	''' successful connection test. Errors are re-raised to the caller after the database is closed.
	''' </summary>
	Private Sub SetTreeViewNodeData()
		Dim loopDB As Integer
		Dim loopNPX As Integer
		Dim aryErrorParameter(0) As String
		Dim errno As Integer
		Dim cNode As MSComctlLib.Node
		Dim cNodeWork() As clsNodeManagement

		On Error GoTo SetTreeViewNodeDataErrorHandler

		'DBアクセスオブジェクトにプロパティを設定
		Call SetDBAccessProperty()

		'データーベースからの読込み
		If (IsFirstSetup = True) Then   '初回起動の場合
			ReDim cNodeWork(0)
			' An empty one-element array makes the UBound test below exit with every node
			' unchecked.
			m_cCfScreenDB = VB6.CopyArray(cNodeWork)
			IsFirstSetup = False
		Else    '初回起動ではない場合
			'データベースオープン処理
			If m_cDBAccess.DbOpen() = RET_SUCCESS Then
				'データベースから設定情報を読み込む
				If m_cDBAccess.LoadParameter(m_cCfScreenDB) <> RET_SUCCESS Then
					'データベース読込み失敗
					Call GetLastError(errno, aryErrorParameter)
					MsgBox(GetProEasyMessage(errno, aryErrorParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
				End If
				' The database is closed whether or not the load succeeded.
				m_cDBAccess.DbClose()
			Else
				'データベースオープン失敗
				Call GetLastError(errno, aryErrorParameter)
				MsgBox(GetProEasyMessage(errno, aryErrorParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
				Exit Sub
			End If
		End If

		' With no saved rows, the tree keeps the node entries unchecked.
		If (UBound(m_cCfScreenDB) = 0) Then
			Exit Sub
		End If

		'全てのDBノードに対し以下処理が入る
		'①NEPのノードが存在しない場合
		'NEPのノードを追加
		'②NEPのノードが存在する場合
		'チェックの初期化と更新
		For loopDB = 1 To UBound(m_cCfScreenDB)
			For loopNPX = 1 To UBound(m_cCfScreenNPX)
				' The node's default property value is compared with the row's name;
				' AddTreeViewNode set the node text to NodeName.
				If treNodeList.Nodes(GetTreeViewNodeKey(m_cCfScreenNPX(loopNPX).NodeName))._ObjectDefault = m_cCfScreenDB(loopDB).NodeName Then    'DBのノードがNPXの中に含まれている
					treNodeList.Nodes(GetTreeViewNodeKey(m_cCfScreenNPX(loopNPX).NodeName)).Checked = m_cCfScreenDB(loopDB).Checked
					'データベースから読み込んだ値を設定
					If m_cCfScreenDB(loopDB).CheckSync = True Then
						chkSync.CheckState = System.Windows.Forms.CheckState.Checked
					Else
						chkSync.CheckState = System.Windows.Forms.CheckState.Unchecked
					End If
					' "D" selects direct (button 1). "I" selects indirect (button 0) and restores
					' the folder. Any other value leaves the buttons as they were.
					If m_cCfScreenDB(loopDB).SaveMethod = "D" Then
						Option2(1).Checked = True
					Else
						If m_cCfScreenDB(loopDB).SaveMethod = "I" Then
							Option2(0).Checked = True
							txtFolderSelect.Text = m_cCfScreenDB(loopDB).SaveFolder
						End If
					End If
					' The entry becomes the database row object itself, so the row's fields are
					' what CheckDBSaveData updates and SaveParameter writes.
					m_cCfScreenNPX(loopNPX) = m_cCfScreenDB(loopDB)

					Exit For

				Else    'DBのノードがNPXの中に含まれていない
					' The For limit is evaluated once, so with 3 entries an unmatched row becomes
					' entry 4 and the inner loop then ends. When m_cCfScreenNPX has no entries,
					' the inner loop never runs and no rows are added.
					If loopNPX = UBound(m_cCfScreenNPX) Then    'NPXのノードの配列を1つ増やす
						ReDim Preserve m_cCfScreenNPX(UBound(m_cCfScreenNPX) + 1)
						m_cCfScreenNPX(UBound(m_cCfScreenNPX)) = m_cCfScreenDB(loopDB)
						'NPXにDBノードを追加
						With treNodeList
							cNode = .Nodes.Add(, , GetTreeViewNodeKey(m_cCfScreenDB(loopDB).NodeName), m_cCfScreenDB(loopDB).NodeName)
							.Nodes(GetTreeViewNodeKey(m_cCfScreenDB(loopDB).NodeName)).Checked = m_cCfScreenDB(loopDB).Checked
							' The last node added is marked red, which sets apart entries that
							' exist only in the database. The OLE value is passed as an unsigned
							' integer.
							.Nodes.Item(.Nodes.Count).ForeColor = System.Convert.ToUInt32(System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red))
						End With
					End If

				End If

			Next 

		Next 

		Exit Sub

		' エラー処理をここに記述します。
SetTreeViewNodeDataErrorHandler:
		' The number is kept, the database is closed, and the same number is raised again.
		' Err.Clear drops the original description, so the caller shows the default text for that
		' number.
		errno = Err.Number
		'DB切断処理
		If (m_cDBAccess Is Nothing) = False Then
			m_cDBAccess.DbClose()
		End If

		'エラーを呼び出し元に再発生させる
		Err.Clear()
		Err.Raise(errno)
	End Sub
	
	''' <summary>
	''' Reverses the DbConnection assignments in FormInitialize, so the fields follow what is
	''' currently shown in the control.
	''' </summary>
	Private Sub GetDBAccessProperty()
		With DbConnection
			m_strSQLServerName = .ServerName
			m_bAttestation = (.AttestationListIndex <> 0)
			m_strUserName = .UserName
			m_strPassword = .Password
			m_strDatabaseName = .DatabaseName
			m_lngConnectionTime = .ConnectionTime
			m_intRetryCount = .RetryCount
			m_lngSQLTimeout = .SQLTimeout
		End With
	End Sub
	
	'*****************************************************
	'*	機能	：	DBアクセスオブジェクトに対してプロパティを設定するためのメソッド																																				*
	'*****************************************************
	Private Sub SetDBAccessProperty()
		' Before FormInitialize creates the access object, this does nothing.
		If m_cDBAccess Is Nothing Then
			Exit Sub
		End If
		With m_cDBAccess
			.SQLServerName = m_strSQLServerName
			.Attestation = m_bAttestation
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			' ActionId comes only from the public property, not from the control.
			.ActionId = m_strActionID
			.DBTableName = constCfScreenTbl
			.SQLTimeout = m_lngSQLTimeout
		End With
	End Sub
	
	''' <summary>
	''' Copies the tree's check marks, the sync check and the save method and folder into
	''' m_cCfScreenNPX, the array SaveParameter writes.
	''' </summary>
	Private Sub CheckDBSaveData()
		Dim i As Integer
		' Every entry gets the same sync flag, save method and folder; only Checked differs per
		' entry. The folder is stored even when the method is direct.
		For i = 1 To UBound(m_cCfScreenNPX)
			m_cCfScreenNPX(i).Checked = treNodeList.Nodes(GetTreeViewNodeKey(m_cCfScreenNPX(i).NodeName)).Checked
			m_cCfScreenNPX(i).CheckSync = (chkSync.CheckState = System.Windows.Forms.CheckState.Checked)
			' Button 0 stores "I" and button 1 stores "D", matching the test in
			' SetTreeViewNodeData.
			m_cCfScreenNPX(i).SaveMethod = IIf(Option2(0).Checked, "I", "D")
			m_cCfScreenNPX(i).SaveFolder = txtFolderSelect.Text
		Next
	End Sub

	''' <summary>
	''' Checks run in order: the folder (indirect method only), then the server name, then
	''' connection confirmation, then the save. Each failure leaves the form open.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

		Dim errno As Integer
		Dim aryParameter(0) As String

		On Error GoTo cmdOK_ClickErrorHandler

		Dim xScreenFolder As String

		xScreenFolder = ""

		If (Option2(0).Checked = True) Then
			'フォルダ名の指定がない場合は中止
			If (txtFolderSelect.Text = "") Then
				MsgBox(GetProEasyMessage(-1062205932, aryParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
				Exit Sub
			End If

			'保存先フォルダの整合性確認
			If (CheckScreenFileSaveFolder((txtFolderSelect.Text), xScreenFolder) <> RET_SUCCESS) Then
				MsgBox(GetProEasyMessage(-1062205931, aryParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
				Exit Sub
			End If
			' CheckDBSaveData then stores this normalized path.
			txtFolderSelect.Text = xScreenFolder
		End If

		' A save is refused while no server name is entered.
		If (DbConnection.ServerName = vbNullString) Then
			MsgBox(GetProEasyMessage(-1062205944, aryParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
			Exit Sub
			
		End If


		' Without a tested connection the user must confirm. Choosing OK marks the connection as
		' accepted, so the question is not asked again.
		If (m_bDBConnectSuccess = False) Then

			Select Case (MsgBox(VB6.LoadResString(SQL_NON_CONNECT_MSG), MsgBoxStyle.OkCancel + MsgBoxStyle.Question, Me.Text))
				Case MsgBoxResult.Ok
					m_bDBConnectSuccess = True
				Case MsgBoxResult.Cancel
					Exit Sub
			End Select
		End If

		'	PP DBに保存する値を設定する
		Call CheckDBSaveData()

		'DBアクセスオブジェクトにプロパティを設定
		Call GetDBAccessProperty()
		' The control's current values go into the fields first and then into the access object,
		' so the save uses what is on screen rather than the values from load.
		Call SetDBAccessProperty()

		'DBOpen()分岐
		If (m_cDBAccess.DbOpen() = RET_SUCCESS) Then
			'SaveParameter()
			If (m_cDBAccess.SaveParameter(m_cCfScreenNPX) <> RET_SUCCESS) Then
				'SaveParameter()失敗
				Call GetLastError(errno, aryParameter)
				MsgBox(GetProEasyMessage(errno, aryParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
				' On a save failure the database is closed and the form stays open for another
				' try.
				m_cDBAccess.DbClose()
				Exit Sub
			End If
			m_cDBAccess.DbClose()
		Else
			'DBOpen()失敗
			Call GetLastError(errno, aryParameter)
			MsgBox(GetProEasyMessage(errno, aryParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
			Exit Sub

		End If

		'PP OKボタンが押された場合に限り、設定処理が行われた事をフラグにセット。Windowsフォーム上のOBJへのアクセスを極力減らし負荷を減らすため
		bProCFScreenSheetResult = True

		'フォームを閉じる（アクティブなフォームは閉じるイベントのプロシージャが呼ばれないため本プロシージャで呼ぶ）
		Me.Hide()
		Exit Sub

' Any runtime error shows the system message and closes the database if the access object exists;
' the form stays open.
cmdOK_ClickErrorHandler:
		ReDim aryParameter(0)
		aryParameter(0) = Err.Description
		MsgBox(GetProEasyMessage(MSG_SYSTEM_ERROR, aryParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
		'データベースが切断されていない場合
		If (m_cDBAccess Is Nothing) = False Then
			'切断処理を行う
			m_cDBAccess.DbClose()
		End If


	End Sub
	
	Private Sub cmdFolderSelect_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFolderSelect.Click

		On Error GoTo cmdFolderSelect_ClickErrorHandler

		Dim tempFolderBrowser As System.Windows.Forms.FolderBrowserDialog
		Dim LoginUsersAppDataPath As String

		tempFolderBrowser = New System.Windows.Forms.FolderBrowserDialog
		tempFolderBrowser.Description = VB6.LoadResString(SAVE_FOLDER_SELECT_MSG)
		tempFolderBrowser.RootFolder = System.Environment.SpecialFolder.Desktop

		If (txtFolderSelect.Text.Trim() = "") Then
			' ダイアログ表示対象現在パス
			tempFolderBrowser.SelectedPath = My.Computer.FileSystem.CurrentDirectory

			' If the current directory contains "C:\" (case-insensitive), the dialog instead
			' starts in the default folder under the user's documents, creating that folder first
			' if it is missing.
			If (InStr(My.Computer.FileSystem.CurrentDirectory, strSystemDrive, CompareMethod.Text) <> 0) Then
				'ログインユーザーのドキュメントフォルダーパスの獲得
				LoginUsersAppDataPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)

				'デフォルトフォルダー（ドキュメントフォルダー）の存在を確認、存在しなければ作成
				If (System.IO.Directory.Exists(LoginUsersAppDataPath & strUserSelectFolder) = False) Then
					Dim cFolder As New System.IO.DirectoryInfo(LoginUsersAppDataPath & strUserSelectFolder)
					cFolder.Create()
				End If

				tempFolderBrowser.SelectedPath = LoginUsersAppDataPath & strUserSelectFolder
			End If
		Else
			' 前回選択パスをダイアログ表示時最初に選択状態にする
			tempFolderBrowser.SelectedPath = txtFolderSelect.Text
		End If

		' The keystrokes are queued before the modal dialog opens, so it receives them once its
		' message loop runs.
		System.Windows.Forms.SendKeys.Send("{TAB}{TAB}{RIGHT}")

		' The dialog offers no new-folder button; on OK, CheckScreenFileSaveFolder creates missing
		' folders instead.
		tempFolderBrowser.ShowNewFolderButton = False
		If (tempFolderBrowser.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK) Then
			txtFolderSelect.Text = tempFolderBrowser.SelectedPath
		End If
		Exit Sub

cmdFolderSelect_ClickErrorHandler:
		Dim aryParameter(0) As String
		aryParameter(0) = Err.Description
		MsgBox(GetProEasyMessage(MSG_SYSTEM_ERROR, aryParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)

	End Sub

	''' <summary>
	''' Sets the starting folder, owner window, flags and title, then calls modSHFolder.Show. The
	''' flags limit choices to file-system folders within the domain. An empty result leaves the
	''' text box unchanged.
	''' </summary>
	Private Sub ShowSelectFolderDialog()
		If Not (IsNothing(txtFolderSelect.Text)) Then
			UserRootFolder = txtFolderSelect.Text
		Else
			UserRootFolder = VB6.GetPath()
		End If
		hwnd = Me.Handle.ToInt32
		Flags = SHBFFlags.BIF_RETURNONLYFSDIRS Or SHBFFlags.BIF_DONTGOBELOWDOMAIN
		Title = VB6.LoadResString(SAVE_FOLDER_SELECT_MSG)

		Dim Path As String
		Path = modSHFolder.Show()

		If (Path <> vbNullString) Then
			txtFolderSelect.Text = Path
		End If

	End Sub
	
	''' <summary>
	''' On success, the connection is marked as tested, the fields and access object are refreshed
	''' from the control, and the saved rows are merged again. On failure, the flag is cleared so
	''' that OK will ask for confirmation.
	''' </summary>
	Private Sub DBConnection_ConnectionClick(ByVal eventSender As System.Object, ByVal eventArgs As DBConCtl.DBConnection.ConnectionClickEventArgs) Handles DbConnection.ConnectionClick
		' DBConnectionボタンクリックイベント
		Dim aryParameter(0) As String

		On Error GoTo DBConnection_ConnectionClickErrorHandler

		If (eventArgs.intResult = RET_SUCCESS) Then
			MsgBox(VB6.LoadResString(CONNECT_SUCCESS_MSG), MsgBoxStyle.OkOnly + MsgBoxStyle.Information, Me.Text)
			cmdOK.Focus()
			m_bDBConnectSuccess = True

			'DBアクセス用オブジェクトパラメータセット
			Call GetDBAccessProperty()
			Call SetDBAccessProperty()
			'データベースオープン処理
			If m_cDBAccess.DbOpen() = RET_SUCCESS Then
				m_cDBAccess.DbClose()
				'ツリーノード設定
				'ポイント10：ツリーに情報を記録する際のサブルーチンのコールを行います
				Call SetTreeViewNodeData()
			End If

		Else
			'接続失敗
			MsgBox(GetProEasyMessage(-1062205948, aryParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
			cmdCancel.Focus()
			m_bDBConnectSuccess = False 'PP 接続失敗を通信

		End If

		Exit Sub

DBConnection_ConnectionClickErrorHandler:
		ReDim aryParameter(0)
		aryParameter(0) = Err.Description
		MsgBox(GetProEasyMessage(MSG_SYSTEM_ERROR, aryParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
		If (m_cDBAccess Is Nothing) = False Then
			m_cDBAccess.DbClose()
		End If
	End Sub
	
	''' <summary>
	''' A change to the authentication, password, server or user name clears the tested-connection
	''' flag.
	''' </summary>
	Private Sub DBConnection_AttestationChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.AttestationChange
		' DBConnectionコントロールの認証情報変更イベント

		'PP DB接続に必要なパラメータが更新された事に伴い、接続結果を無効にする
		m_bDBConnectSuccess = False
		
	End Sub
	
	Private Sub DBConnection_PasswordChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.PasswordChange
		'DBConnectionコントロールの認証情報変更イベント
		
		'PP DB接続に必要なパラメータが更新された事に伴い、接続結果を無効にする
		m_bDBConnectSuccess = False
		
	End Sub
	
	Private Sub DBConnection_ServerNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.ServerNameChange
		
		'PP DB接続に必要なパラメータが更新された事に伴い、接続結果を無効にする
		m_bDBConnectSuccess = False
		
	End Sub
	
	Private Sub DBConnection_UserNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.UserNameChange
		'DBConnectionコントロールの接続情報変更イベント

		m_bDBConnectSuccess = False
		
	End Sub
	
	''' <summary>
	''' Returns 0 or 1. A double backslash becomes one, so "\\host\share" becomes "\host\share".
	''' Missing folders along the path are created one level at a time. oScreenFolder gets the final
	''' path whenever the end is reached, but cmdOK_Click uses it only when the result is 0.
	''' </summary>
	Private Function CheckScreenFileSaveFolder(ByRef sFolderPath As String, ByRef oScreenFolder As String) As Integer
		' 戻り値：1- 入力エラー 0- 正常終了
		' 機能：スクリーンファイル保存フォルダを正常な形式に変換し、
		'       なければ作成する

		On Error GoTo ProCheckScreenFileSaveFolderErrorHandler

		'出力パラメータ初期化
		oScreenFolder = vbNullString

		'戻り値初期化
		CheckScreenFileSaveFolder = 0

		Dim cFSO As Scripting.FileSystemObject
		Dim vDrv As String
		Dim cFolderDUMMY As Scripting.Folder
		Dim BuffDirs() As String
		Dim strFullPath As String
		Dim cntDirs As Integer
		Dim cntCreated As Integer = 0
		Dim cdirList() As String

		BuffDirs = Nothing
		cdirList = Nothing


		'入力パス（IPスタイル共用領域パス）の２重スラッシュを1つにする
		sFolderPath = Replace(sFolderPath, "\\", "\")

		'入力パスが3バイト以下の場合は、それ以下のパスを持つことがないため、エラーとする
		If (Len(sFolderPath) < 3) Then
			' A path shorter than 3 characters, such as "C:", is rejected.
			CheckScreenFileSaveFolder = 1
			Exit Function
		End If

		'FileSystemObjectの作成
		cFSO = New Scripting.FileSystemObjectClass


		'ドライブの存在確認（ドライブ名は入力パスの先頭３バイトで構成される（ex:"A:\"））
		vDrv = System.IO.Path.GetPathRoot(sFolderPath)
		If (cFSO.DriveExists(vDrv) = False) Then
			'ドライブが存在しない
			CheckScreenFileSaveFolder = 1
			Exit Function
		End If

		'入力パス全体存在確認（末尾の￥は取り除かないとフォルダが存在しないときにエラーとみなされる）
		If (cFSO.DriveExists(sFolderPath) = False) Then

			'末尾が"\"だった場合は取り除く
			If (Mid(sFolderPath, Len(sFolderPath), 1) = "\") Then sFolderPath = VB.Left(sFolderPath, Len(sFolderPath) - 1)


			'入力パスから生成できるパスをキャッシュする。失敗した場合削除するため
			cdirList = Split(Replace(sFolderPath, System.IO.Path.DirectorySeparatorChar, "\"), "\")
			strFullPath = cdirList(0)
			For cntDirs = 1 To UBound(cdirList)
				strFullPath = strFullPath & "\" & cdirList(cntDirs)
				'パス存在確認
				If (cFSO.FolderExists(strFullPath) = False) Then
					'フォルダ作成をトライ
					cFolderDUMMY = cFSO.CreateFolder(strFullPath)
					If ((cFolderDUMMY Is Nothing) = False) Then
						'作成成功
						If (cFSO.FolderExists(strFullPath) = True) Then
							'存在確認の問題発生対応
							cntCreated = cntCreated + 1
							ReDim Preserve BuffDirs(cntCreated)
							BuffDirs(cntCreated) = strFullPath
						Else
							'作成失敗（削除不能）
							CheckScreenFileSaveFolder = 1
							cFolderDUMMY = Nothing
							Exit For
						End If
					Else
						'作成失敗
						CheckScreenFileSaveFolder = 1
						cFolderDUMMY = Nothing
						Exit For
					End If
					cFolderDUMMY = Nothing
				End If
			Next 
			'コケてれば削除する
			If (CheckScreenFileSaveFolder <> 0) Then
				' On failure only the first folder created is deleted. It is the shallowest one,
				' and every later one was created inside it, so deleting it removes them with
				' their contents.
				For cntDirs = 1 To cntCreated
					If (cFSO.FolderExists(BuffDirs(cntDirs))) Then
						cFSO.DeleteFolder(BuffDirs(cntDirs), False)
						Exit For
					End If
				Next 
			End If


		End If

		cFSO = Nothing
		BuffDirs = Nothing

		cdirList = Nothing

		'出力パス（IPスタイル共用領域パス）は作成されたパスを採用する（先頭のスラッシュは取り除かれた）
		oScreenFolder = sFolderPath

		Exit Function

ProCheckScreenFileSaveFolderErrorHandler:
		' Any runtime error, such as a refused CreateFolder, lands here and returns 1, with
		' oScreenFolder still empty.
		CheckScreenFileSaveFolder = 1
		cFSO = Nothing
		cFolderDUMMY = Nothing
		BuffDirs = Nothing

		cdirList = Nothing
	End Function
	
	''' <summary>
	''' Sets the result to False and hides the form without saving anything.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		'PP キャンセルボタンが押された場合フラグを偽に
		bProCFScreenSheetResult = False
		'フォームを閉じる（アクティブなフォームは閉じるイベントのプロシージャが呼ばれないため本プロシージャで呼ぶ）
		Me.Hide()
		
	End Sub
	
	Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
		' Unchecking a button also raises this event, so only the button that becomes checked
		' changes the folder controls.
		If (eventSender.Checked) Then
			Select Case Option2.GetIndex(eventSender)
				Case 0
					txtFolderSelect.Enabled = True
					cmdFolderSelect.Enabled = True
					txtFolderSelect.BackColor = System.Drawing.ColorTranslator.FromOle(constEnableBackColor)
				Case 1
					txtFolderSelect.Enabled = False
					cmdFolderSelect.Enabled = False
					txtFolderSelect.BackColor = System.Drawing.ColorTranslator.FromOle(constDisableBackColor)
			End Select
		End If
	End Sub
	
	''' <summary>
	''' Check changes spread down to all descendants and up through the ancestors. Nodes added by
	''' this form are roots, so both calls usually return at once.
	''' </summary>
	Private Sub treNodeList_NodeCheck(ByVal eventSender As System.Object, ByVal eventArgs As AxMSComctlLib.ITreeViewEvents_NodeCheckEvent) Handles treNodeList.NodeCheck
		Call SetParent(eventArgs.node)
		Call SetChiled(eventArgs.node)
	End Sub
	
	''' <summary>
	''' A parent is checked when any of its children is. For example, with children A checked and B
	''' unchecked, the parent is checked; unchecking A as well unchecks it. The walk starts at
	''' FirstSibling, so n is counted again, which does not change the result.
	''' </summary>
	Private Sub SetParent(ByRef n As MSComctlLib.Node)
		'引数のノードをリセット後、上の階層に作用させる
		Dim cnode As MSComctlLib.Node
		Dim checked As Boolean
		Dim eachnode As MSComctlLib.Node
		
		'親ノードが存在するか確認
		cnode = n.Parent
		If (cnode Is Nothing) = True Then
			Exit Sub
		End If
		
		'子隣ノードの値から親ノードの値を更新
		checked = n.Checked
		eachnode = n.FirstSibling
		Do While (eachnode Is Nothing) = False
			checked = checked Or eachnode.Checked
			eachnode = eachnode.Next
		Loop 
		cnode.Checked = checked
		
		'親ノードに作用
		SetParent(cnode)
		
	End Sub
	
	''' <summary>
	''' Copies n's check state to every child, depth first, so a whole subtree follows its root.
	''' </summary>
	Private Sub SetChiled(ByRef n As MSComctlLib.Node)
		'引数のノードに作用させる
		Dim cnode As MSComctlLib.Node
		Dim eachnode As MSComctlLib.Node
		
		'子ノードが存在するか調べる
		cnode = n.Child
		If (cnode Is Nothing) = True Then
			Exit Sub
		End If
		
			eachnode = cnode.FirstSibling
			Do While (eachnode Is Nothing) = False
				eachnode.Checked = n.Checked
				'子ノードに作用！
				SetChiled(eachnode)
				eachnode = eachnode.Next
			Loop 

	End Sub
	
	'*****************************************************
	' *	機能	：	SQLサーバー名を取得するためのプロパティ																																				*
	'*****************************************************
	Public Property SQLServerName() As String
		Get
			' These properties only store values; FormInitialize and SetDBAccessProperty use them.
			SQLServerName = m_strSQLServerName
		End Get
		Set(ByVal Value As String)
			m_strSQLServerName = Value
		End Set
	End Property
	
	'*****************************************************
	' *	機能	：	認証方法を取得するためのプロパティ（True:WINDOWS方式、False：SQLサーバー方式）																																				*
	'*****************************************************
	Public Property Attestation() As Boolean
		Get
			' True maps to list index 1 in DbConnection.
			Attestation = m_bAttestation
		End Get
		Set(ByVal Value As Boolean)
			m_bAttestation = Value
		End Set
	End Property
	
	'*****************************************************
	' *	機能	：	ユーザー名を取得するためのプロパティ																																				*
	'*****************************************************
	Public Property UserName() As String
		Get
			UserName = m_strUserName
		End Get
		Set(ByVal Value As String)
			m_strUserName = Value
		End Set
	End Property
	
	'*****************************************************
	' *	機能	：	パスワードを取得するためのプロパティ																																				*
	'*****************************************************
	Public Property Password() As String
		Get
			Password = m_strPassword
		End Get
		Set(ByVal Value As String)
			m_strPassword = Value
		End Set
	End Property
	
	'*****************************************************
	' *	機能	：	データベース名を取得するためのプロパティ																																				*
	'*****************************************************
	Public Property DatabaseName() As String
		Get
			DatabaseName = m_strDatabaseName
		End Get
		Set(ByVal Value As String)
			m_strDatabaseName = Value
		End Set
	End Property
	
	'*****************************************************
	' *	機能	：	接続タイムアウトを取得するためのプロパティ																																				*
	'*****************************************************
	Public Property ConnectionTime() As Integer
		Get
			ConnectionTime = m_lngConnectionTime
		End Get
		Set(ByVal Value As Integer)
			m_lngConnectionTime = Value
		End Set
	End Property
	
	'*****************************************************
	' *	機能	：	再試行回数を取得するためのプロパティ																																				*
	'*****************************************************
	Public Property RetryCount() As Short
		Get
			RetryCount = m_intRetryCount
		End Get
		Set(ByVal Value As Short)
			m_intRetryCount = Value
		End Set
	End Property
	
	'*****************************************************
	' *	機能	：	アクションIDを取得するためのプロパティ																																				*
	'*****************************************************
	Public Property ActionId() As String
		Get
			' The action ID reaches only the access object.
			ActionId = m_strActionID
		End Get
		Set(ByVal Value As String)
			m_strActionID = Value
		End Set
	End Property
	
	'*****************************************************
	' *	機能	：	バージョン情報を取得するためのプロパティ																																				*
	'*****************************************************
	Public Property Version() As String
		Get
			' lblVersion is set from this only during FormInitialize.
			Version = m_strVersionInfo
		End Get
		Set(ByVal Value As String)
			m_strVersionInfo = Value
		End Set
	End Property
	
	'*****************************************************
	' *	機能	：	SQLタイムアウトを取得するためのプロパティ																																				*
	'*****************************************************
	Public Property SQLTimeout() As Integer
		Get
			SQLTimeout = m_lngSQLTimeout
		End Get
		Set(ByVal Value As Integer)
			m_lngSQLTimeout = Value
		End Set
	End Property
	
	'*****************************************************
	' *	機能	：	初回起動かどうかを取得するためのプロパティ																																				*
	'*****************************************************
	Public Property IsFirstSetup() As Boolean
		Get
			' SetTreeViewNodeData clears this after its first use, so a later reload reads the
			' database.
			IsFirstSetup = m_bIsFirstSetup
		End Get
		Set(ByVal Value As Boolean)
			m_bIsFirstSetup = Value
		End Set
	End Property
End Class
