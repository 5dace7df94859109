' Shows a settings form for SRAM sampling registration and stores the result in the
' A_SramSamplingDataUpload table through clsDBAccessSampling. On load, the station list comes from
' clsNPXInformation. Each station becomes a checkable tree node, and AGP and WinGP stations get 64
' group child nodes. Stored settings are then laid over the tree, along with the table unit, the
' table name and the insert mode. Connection settings pass from the public properties to the
' DbConnection control and back, and then into m_cDBAccess. OK copies the tree state into
' m_cSramSampleNPX and saves it, then hides the form with bProSramSampleSheetResult set so the
' values can be read back.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmProSramSample
	Inherits System.Windows.Forms.Form
	'********************************************************************************
	'	Outline	:frmProSramSample(SRAMサンプリングサンプル登録フォーム)
	'********************************************************************************
	'-------------------------------------------------------------------------------
	'	定数宣言
	'-------------------------------------------------------------------------------
	'背景色
	Private Const constEnableBackColor As Integer = &H80000005 '編集可能
	Private Const constDisableBackColor As Integer = &H8000000F '編集不可
	''' <summary>
	''' Group numbers run from constStartGroup to constEndGroup, so each AGP or WinGP station node
	''' gets 64 group children, numbered 1 to 64.
	''' </summary>
	Private Const constStartGroup As Short = 1
	Private Const constEndGroup As Short = 64
	
	'格納テーブル名
	Private Const constSramSampleTbl As String = "A_SramSamplingDataUpload"
	
	'テーブル作成単位(日・月・年・なし)
	Private Const DF_TableUnit_Day As String = "D"
	Private Const DF_TableUnit_Month As String = "M"
	Private Const DF_TableUnit_Year As String = "Y"
	Private Const DF_TableUnit_None As String = "N"
	Private Const DF_TableUnit_Specified As String = "S"
	'-------------------------------------------------------------------------------
	'リソース番号
	'-------------------------------------------------------------------------------
	Private Const FORM_CAPTION As Short = 101 'リソースを読み込む時のインデックス
	Private Const DATABASE_INFO_CAPTION As Short = 102 'リソースを読み込む時のインデックス
	Private Const TARGET_CAPTION As Short = 103 'リソースを読み込む時のインデックス
	Private Const OK_CAPTION As Short = 104 'リソースを読み込む時のインデックス
	Private Const CANCEL_CAPTION As Short = 105 'リソースを読み込む時のインデックス
	Private Const GROUP_CAPTION As Short = 106 'リソースを読み込む時のインデックス
	Private Const CREATE_TABLE_CAPTION As Short = 107 'リソースを読み込む時のインデックス
	Private Const DAY_CAPTION As Short = 108 'リソースを読み込む時のインデックス
	Private Const MONTH_CAPTION As Short = 109 'リソースを読み込む時のインデックス
	Private Const YEAR_CAPTION As Short = 110 'リソースを読み込む時のインデックス
	Private Const NONE_CAPTION As Short = 111 'リソースを読み込む時のインデックス
	Private Const SPECIFIED_CAPTION As Short = 112 'リソースを読み込む時のインデックス
	
	Private Const CONNECT_SUCCESS_MSG As Short = 121 'リソースを読み込む時のインデックス
	Private Const SQL_NON_CONNECT_MSG As Short = 124 'リソースを読み込む時のインデックス
	
	Private Const TABLENAME_ERROR_MSG As Short = 125 'リソースを読み込む時のインデックス
	Private Const TABLENAME_LONG_MSG As Short = 126 'リソースを読み込む時のインデックス
	Private Const TABLENAME_UNDERBAR_MSG As Short = 127 'リソースを読み込む時のインデックス
	Private Const INSERT_STRING_CAPTION As Short = 128 'リソースを読み込む時のインデックス
	'-------------------------------------------------------------------------------
	'   Declare
	'-------------------------------------------------------------------------------
	'アクション種別
	Private Const constActionName As String = "ProSramSample"
	'DB ACCESSプロパティー格納用
	Private m_strSQLServerName As String
	''' <summary>
	''' These connection fields are filled through the public properties before the form loads.
	''' FormInitialize copies them into DbConnection, GetDBAccessProperty reads the edited values
	''' back, and SetDBAccessProperty passes them on to m_cDBAccess.
	''' </summary>
	Private m_bAttestation As Boolean
	Private m_strUserName As String
	Private m_strPassword As String
	Private m_strDatabaseName As String
	Private m_lngConnectionTime As Integer
	Private m_intRetryCount As Short
	Private m_strActionID As String
	Private m_strVersionInfo As String
	Private m_lngSQLTimeout As Integer 'SQLタイムアウト値
	
	Private m_bIsFirstSetup As Boolean 'イベント発生の
	Private m_bDBConnectSuccess As Boolean
	'モジュール変数
	Private m_cDBAccess As clsDBAccessSampling
	
	'ツリー用の配列
	Private m_cSramSampleDB() As clsNodeManagement 'DBから取得したノード情報
	''' <summary>
	''' Both node arrays are 1-based, and index 0 is left unused. m_cSramSampleNPX is the list that
	''' SaveParameter writes, and it can end up holding objects taken from m_cSramSampleDB.
	''' </summary>
	Private m_cSramSampleNPX() As clsNodeManagement 'NPXから取得したノード情報
	
	'-------------------------------------------------------------------------------
	'   Property
	'-------------------------------------------------------------------------------
	
	
	
	'設定画面の終了結果
	Public bProSramSampleSheetResult As Boolean
	
#Region "アップグレード ウィザードのサポート コード"
	''' <summary>
	''' Shared default instance. The DefInstance getter creates a new form whenever none exists or
	''' the last one was disposed, and m_InitializingDefInstance is True only while that constructor
	''' runs.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmProSramSample
	Private Shared m_InitializingDefInstance As Boolean
	Public Shared Property DefInstance() As frmProSramSample
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmProSramSample()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmProSramSample)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	
	Private Sub frmProSramSample_Activated(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' The Static flag is kept per form instance, so Me.Activate runs only on the first
		' activation.
		Static bInProgress As Boolean
		If bInProgress = False Then
			bInProgress = True
			
			
			
			Me.Activate()
		End If
	End Sub
	'-------------------------------------------------------------------------------
	'   機能    イベントプロシージャーのオリエンテーション
	'   引数    なし
	'-------------------------------------------------------------------------------
	Private Sub frmProSramSample_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim strMessage() As String
		
		' Errors raised anywhere in FormInitialize end up here, including those that
		' SetTreeViewNodeData raises again, and are shown with their description.
		On Error GoTo LABEL_FORM_LOAD_ERR
		
		FormInitialize()
		
		Exit Sub
		
LABEL_FORM_LOAD_ERR:
		ReDim strMessage(0)
		strMessage(0) = Err.Description
		MsgBox(GetProEasyMessage(-1062205951, strMessage), MsgBoxStyle.Exclamation, Me.Text) '読み込み処理でエラーが発生しました
	End Sub
	
	
	'-------------------------------------------------------------------------------
	'   機能    フォームのタイトルなどをリソースにあるものから読み込ませる
	'           データベースの設定情報をLoadさせるための処理
	'   戻り値  なし
	'-------------------------------------------------------------------------------
	Private Sub FormInitialize()
		Me.Text = VB6.LoadResString(FORM_CAPTION)
		fraDatabaseSetting.Text = VB6.LoadResString(DATABASE_INFO_CAPTION)
		fraTarget.Text = VB6.LoadResString(TARGET_CAPTION)
		cmdOK.Text = VB6.LoadResString(OK_CAPTION)
		cmdCancel.Text = VB6.LoadResString(CANCEL_CAPTION)
		fCreateTableUnit.Text = VB6.LoadResString(CREATE_TABLE_CAPTION)
		Option2(0).Text = VB6.LoadResString(DAY_CAPTION)
		Option2(1).Text = VB6.LoadResString(MONTH_CAPTION)
		Option2(2).Text = VB6.LoadResString(YEAR_CAPTION)
		Option2(3).Text = VB6.LoadResString(NONE_CAPTION)
		Option2(4).Text = VB6.LoadResString(SPECIFIED_CAPTION)
		lblVersion.Text = m_strVersionInfo
		
		insertAsString.Text = VB6.LoadResString(INSERT_STRING_CAPTION)
		
		'DBConnectionの設定
		With DbConnection
			' The control is filled from the fields set through the public properties. This means
			' those properties must be assigned before the form loads, or the control starts out
			' empty.
			.ServerName = m_strSQLServerName
			' Authentication is stored as a Boolean but shown as a list index: True maps to 1 and
			' False to 0. GetDBAccessProperty maps any non-zero index back to True.
			.AttestationListIndex = IIf(m_bAttestation, 1, 0) 'UPGRADE_WARNING: IIf に新しい動作があります。詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックしてください。
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			.SQLTimeout = m_lngSQLTimeout 'SQLタイムアウト値
		End With
		
		
		
		
		' The NPX station array must exist before AddTreeViewNode runs, because the tree is built
		' from it.
		Call LoadNPXNode()
		
		'DBアクセスクラスの宣言
		m_cDBAccess = New clsDBAccessSampling
		' m_cDBAccess must be created before SetTreeViewNodeData, since SetDBAccessProperty does
		' nothing while it is Nothing. The tree is cleared first because node keys must be unique
		' within it.
		treNodeList.Nodes.Clear()
		Call AddTreeViewNode()
		Call SetTreeViewNodeData() '各ノードについても処理済みフラグの獲得・設定を行う
		' The connection is treated as good at load without a test. Only a failed connect or an
		' edit to the server, user, password or authentication clears this flag again.
		m_bDBConnectSuccess = True
		Me.BringToFront()
		
	End Sub
	'UPGRADE_WARNING: メソッド LoadNPXNode にカスタム属性が指定されていることを検出すると、動作が変わる可能性があります。'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm' をクリックして詳細を確認してください。
	Private Function LoadNPXNode() As Short
		' Returns 0 on success and -1 when GetInformation reports a non-zero result. On failure,
		' m_cSramSampleNPX is left as it was.
		Dim lngReturn As Short
		Dim objNPXInfo As New clsNPXInformation
		
		'初期値検出失敗
		lngReturn = -1
		
		'NPXよりツリーに出力する情報を取得()
		If objNPXInfo.GetInformation <> 0 Then
			'UPGRADE_WARNING: メソッド LoadNPXNode の戻り値をより適切なものに変更できます。 ヘルプ クリック: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'
			LoadNPXNode = lngReturn
			Exit Function
		End If
		
		Dim objNodeInfo() As clsNodeInformation
		Dim objNodeInfoItem As _INPXNode
		Dim idx As Integer
		Dim cnt As Short
		
		' Index 0 of the copied node array is skipped. Nodes whose NodeType is 0 are dropped, so
		' only typed nodes become stations, packed from index 1 upward.
		objNodeInfo = VB6.CopyArray(objNPXInfo.GetNodeInfos)
		ReDim m_cSramSampleNPX(0)
		For idx = 1 To UBound(objNodeInfo)
			objNodeInfoItem = objNodeInfo(idx)
			If objNodeInfo(idx).NodeType <> 0 Then
				cnt = cnt + 1
				ReDim Preserve m_cSramSampleNPX(cnt)
				'取得した情報をインスタンスに覚えさせる()
				m_cSramSampleNPX(cnt) = New clsNodeManagement
				m_cSramSampleNPX(cnt).NodeName = objNodeInfoItem.DisplayString
				m_cSramSampleNPX(cnt).NodeType = objNodeInfo(idx).NodeType
			End If
		Next 
		lngReturn = 0
		
		'成功
		'UPGRADE_WARNING: メソッド LoadNPXNode の戻り値をより適切なものに変更できます。 ヘルプ クリック: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'
		LoadNPXNode = lngReturn
	End Function
	'-------------------------------------------------------------------------------
	'   機能    ツリーのルート定義にノードの名称を持たせておく
	'   戻り値  なし
	'-------------------------------------------------------------------------------
	Private Sub AddTreeViewNode()
		Dim i As Integer
		Dim lngCt As Short
		Dim NodeX As MSComctlLib.Node
		
		'プロパティの設定
		For i = 1 To UBound(m_cSramSampleNPX)
			'ノードの追加()
			With treNodeList
				.LineStyle = MSComctlLib.TreeLineStyleConstants.tvwRootLines
				.Checkboxes = True
				' Each station key is constActionName followed by the node name. Two stations with
				' the same name would collide, because tree keys must be unique.
				NodeX = .Nodes.Add( , , GetTreeViewNodeKey(m_cSramSampleNPX(i).NodeName), m_cSramSampleNPX(i).NodeName)
				
				' Only AGP and WinGP stations get group children. Each child key is the station
				' key plus "|" and a two-digit number: group 5 gives Right("05", 2) = "05", and
				' group 12 gives Right("012", 2) = "12". The child text is the group resource
				' string followed by the number.
				If m_cSramSampleNPX(i).NodeType = enumNodeType.AGP Or m_cSramSampleNPX(i).NodeType = enumNodeType.WinGP Then
					For lngCt = constStartGroup To constEndGroup
						
						'ノードの追加()
						NodeX = .Nodes.Add(GetTreeViewNodeKey(m_cSramSampleNPX(i).NodeName), MSComctlLib.TreeRelationshipConstants.tvwChild, GetTreeViewNodeKey(m_cSramSampleNPX(i).NodeName) & "|" & VB.Right("0" & lngCt, 2), VB6.LoadResString(GROUP_CAPTION) & lngCt)
					Next lngCt
				End If
				
			End With
		Next 
	End Sub
	'-------------------------------------------------------------------------------------------------
	'   機能    ツリーに格納するキーを返す
	'   戻り値  なし
	'-------------------------------------------------------------------------------
	Private Function GetTreeViewNodeKey(ByVal NodeName As String) As String
		' This key is what every other method uses to look up a station node, so all of them must
		' build it the same way.
		GetTreeViewNodeKey = constActionName & NodeName
	End Function
	''' <summary>
	''' Shows the stored settings (none on first setup): station and group checks, table unit, table
	''' name and insert mode. A stored station the project no longer has is added in red. Errors are
	''' raised again to the caller after the connection is closed.
	''' </summary>
	Private Sub SetTreeViewNodeData()
		Dim i As Integer
		Dim j As Integer
		Dim g As Short
		Dim errno As Integer
		Dim aryErrorParameter(0) As String
		Dim cNode As MSComctlLib.Node
		
		On Error GoTo SetTreeViewNodeDataErrorHandler
		' Pushes the current fields into m_cDBAccess before DbOpen uses them.
		Call SetDBAccessProperty()
		' On first setup nothing is read from the database. The DB array is reset to the empty
		' 1-based form, so the loop below does nothing, and the flag is cleared so later calls do
		' read.
		If IsFirstSetup Then
			ReDim m_cSramSampleDB(0)
			IsFirstSetup = False
		ElseIf m_cDBAccess.DbOpen() = ERR_SUCCESS Then
			If m_cDBAccess.LoadParameter(m_cSramSampleDB) <> ERR_SUCCESS Then
				Call GetLastError(errno, aryErrorParameter)
				MsgBox(GetProEasyMessage(errno, aryErrorParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
			End If
			m_cDBAccess.DbClose()
		Else
			Call GetLastError(errno, aryErrorParameter)
			MsgBox(GetProEasyMessage(errno, aryErrorParameter), MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, Me.Text)
			Exit Sub
		End If
		
		' Each stored station is matched by name against the NPX list, searching from the end.
		' When no name matches, the For loop leaves j at 0. This also holds when the NPX list is
		' empty, because For j = 0 To 1 Step -1 never runs and leaves j at 0.
		For i = 1 To UBound(m_cSramSampleDB)
			For j = UBound(m_cSramSampleNPX) To 1 Step -1
				If m_cSramSampleNPX(j).NodeName = m_cSramSampleDB(i).NodeName Then Exit For
			Next
			' An unmatched stored station gets a new slot at the end of the NPX list and a red
			' root node. It gets no group children, so the group loop below finds none to set.
			If j = 0 Then
				ReDim Preserve m_cSramSampleNPX(UBound(m_cSramSampleNPX) + 1)
				j = UBound(m_cSramSampleNPX)
				treNodeList.Nodes.Add( , , GetTreeViewNodeKey(m_cSramSampleDB(i).NodeName), m_cSramSampleDB(i).NodeName).ForeColor = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red)
			End If
			' The stored object replaces the project's entry, so its saved checks carry over into
			' what OK saves later.
			m_cSramSampleNPX(j) = m_cSramSampleDB(i)
			cNode = treNodeList.Nodes(GetTreeViewNodeKey(m_cSramSampleDB(i).NodeName))
			cNode.Checked = m_cSramSampleDB(i).Checked
			' Group nodes were added in order 1 to 64.
			cNode = cNode.Child
			g = 0
			Do Until cNode Is Nothing
				g = g + 1
				' g counts the children in the order they were added, so the first child takes
				' stored group 1. This relies on the default indexed member of the stored object.
				cNode.Checked = m_cSramSampleDB(i)(g)
				cNode = cNode.Next
			Loop
			' The table name, unit and insert mode are stored per station, but there is only one
			' control for each. The values of the last stored station are the ones that remain
			' shown.
			txtTableName.Text = m_cSramSampleDB(i).TableName
			For j = 0 To 4
				If Option2(j).Tag = m_cSramSampleDB(i).TableUnit Then Option2(j).Checked = True
			Next
			insertAsString.Checked = m_cSramSampleDB(i).CheckInsertType
		Next
		Exit Sub
		
SetTreeViewNodeDataErrorHandler:
		' The database is closed before the error number is raised again, so the caller does not
		' inherit an open connection.
		errno = Err.Number
		If (m_cDBAccess Is Nothing) = False Then m_cDBAccess.DbClose()
		Err.Clear()
		Err.Raise(errno)
	End Sub
	
	''' <summary>
	''' Copies the tree checks, the table unit, the table name and the insert mode into the stations
	''' that SaveParameter stores.
	''' </summary>
	Private Sub CheckDBSaveData()
		Dim i As Integer
		Dim j As Short
		Dim cNode As MSComctlLib.Node
		
		' Visits every station, including red ones added from stored data. Each gets the same
		' table unit, table name and insert mode. If no unit option is checked, the station keeps
		' its previous TableUnit.
		For i = 1 To UBound(m_cSramSampleNPX)
			With m_cSramSampleNPX(i)
				cNode = treNodeList.Nodes(GetTreeViewNodeKey(.NodeName))
				.Checked = cNode.Checked
				cNode = cNode.Child
				j = 0
				Do Until cNode Is Nothing
					' Group j is taken from the j-th child in tree order, the same order
					' SetTreeViewNodeData uses when it restores the checks.
					j = j + 1
					.Item(j) = cNode.Checked
					cNode = cNode.Next
				Loop
				For j = 0 To 4
					If Option2(j).Checked Then .TableUnit = Option2(j).Tag
				Next
				.TableName = txtTableName.Text
				.CheckInsertType = insertAsString.Checked
			End With
		Next
	End Sub
	'-------------------------------------------------------------------------------
	' 機能      接続設定情報を DBConnectionコントロールからフォームオブジェクトに格納する
	'-------------------------------------------------------------------------------
	Private Sub GetDBAccessProperty()
		
		'プロパティの読み込み
		With DbConnection
			' Reads the values the user may have edited in the control back into the fields.
			' Calling this before SetDBAccessProperty is what makes m_cDBAccess use those edits.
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
	'-------------------------------------------------------------------------------
	'   機能    DB設定情報を DBアクセスクラスオブジェクトに格納する
	'   引数    なし
	'-------------------------------------------------------------------------------
	Private Sub SetDBAccessProperty()
		
		'2004.01.09 変更
		If m_cDBAccess Is Nothing Then
			' Any call made before m_cDBAccess is created is ignored.
			Exit Sub
		End If
		
		'プロパティの設定
		With m_cDBAccess
			' The fields are copied as they stand, and the table name is always the fixed
			' constant.
			.SQLServerName = m_strSQLServerName 'SQL Serverのアドレス
			.Attestation = m_bAttestation 'SQL Server認証
			.UserName = m_strUserName 'ユーザー名
			.Password = m_strPassword 'パスワード
			.DatabaseName = m_strDatabaseName 'データベース
			.ConnectionTime = m_lngConnectionTime 'Connection Timeout
			.RetryCount = m_intRetryCount 'リトライ回数
			.ActionId = m_strActionID 'アクションID
			.DBTableName = constSramSampleTbl 'テーブル名称
			.SQLTimeout = m_lngSQLTimeout 'SQLタイムアウト値
		End With
		
	End Sub
	'-------------------------------------------------------------------------------
	'   機能    OKボタンクリックイベント
	'   引数    なし
	'-------------------------------------------------------------------------------
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim lngRet As Integer
		Dim strMessage() As String
		Dim intRet As Short
		Dim strTableName As String
		
		'テーブル名のチェックを行う
		If (Option2(4).Checked = True) Then
			'テーブル名のチェック
			strTableName = txtTableName.Text
			' The table name is checked only when the specified-name option is selected. Codes -1,
			' -2 and -3 each stop the save with their own message, and any other return value lets
			' it continue.
			intRet = ValidateTableName(strTableName)
			
			If intRet = -1 Then
				'テーブル名は、半角英数字 32 バイト以内で入力してください。
				MsgBox((VB6.LoadResString(TABLENAME_ERROR_MSG)), MsgBoxStyle.OkOnly, Me.Text)
				Exit Sub
			ElseIf intRet = -2 Then 
				'テーブル名は、32 バイト以内で入力してください。
				MsgBox((VB6.LoadResString(TABLENAME_LONG_MSG)), MsgBoxStyle.OkOnly, Me.Text)
				Exit Sub
			ElseIf intRet = -3 Then 
				'先頭文字にアンダーバーを指定できません。
				MsgBox((VB6.LoadResString(TABLENAME_UNDERBAR_MSG)), MsgBoxStyle.OkOnly, Me.Text)
				Exit Sub
			End If
		End If
		
		' The error handler is set only after validation, so a failure in ValidateTableName is not
		' caught here.
		On Error GoTo LABEL_OK_CLICK_ERR_HANDLE
		ReDim strMessage(0)
		
		
		' An empty server name stops the save before any database work.
		If DbConnection.ServerName = "" Then
			MsgBox(GetProEasyMessage(-1062205944, strMessage), MsgBoxStyle.Exclamation, Me.Text)
			Exit Sub
		End If
		
		'DB接続に失敗していた場合にここでメッセージを表示
		If m_bDBConnectSuccess = False Then
			' When the last connect failed or the settings changed after it, the user can choose
			' to save anyway. OK marks the connection as good so the next save does not ask again.
			intRet = MsgBox(VB6.LoadResString(SQL_NON_CONNECT_MSG), MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, Me.Text)
			
			Select Case intRet
				Case MsgBoxResult.Ok
					m_bDBConnectSuccess = True
				Case MsgBoxResult.Cancel
					Exit Sub
			End Select
		End If
		
		
		'委託先・発信元を削除していた場合にはDB上のデータを削除する
		Call CheckDBSaveData()
		
		'DBに保存()
		Call GetDBAccessProperty()
		Call SetDBAccessProperty()
		
		' A zero from DbOpen means success. The connection is closed on both the success path and
		' the save-failure path. A failed open shows the last error and leaves the form open.
		If (m_cDBAccess.DbOpen() = 0) Then
			If (m_cDBAccess.SaveParameter(m_cSramSampleNPX) <> 0) Then
				'エラーより、メッセージとしてタイトル、メッセージを取得
				Call GetLastError(lngRet, strMessage)
				MsgBox(GetProEasyMessage(lngRet, strMessage), MsgBoxStyle.Exclamation, Me.Text)
				
				m_cDBAccess.DbClose()
				Exit Sub
				
			End If
			
			m_cDBAccess.DbClose()
		Else
			'エラーより、メッセージとしてタイトル、メッセージを取得
			Call GetLastError(lngRet, strMessage)
			MsgBox(GetProEasyMessage(lngRet, strMessage), MsgBoxStyle.Exclamation, Me.Text)
			
			
			Exit Sub
		End If
		
		
		' The form is hidden rather than closed, so the result flag and the properties can still
		' be read afterward.
		bProSramSampleSheetResult = True
		Me.Hide()
		
		Exit Sub
		
LABEL_OK_CLICK_ERR_HANDLE: 
		' エラーメッセージのRedim
		ReDim strMessage(0)
		strMessage(0) = Err.Description
		MsgBox(GetProEasyMessage(-1062205951, strMessage), MsgBoxStyle.Exclamation, Me.Text) '読み込み処理でエラーが発生しました
		
		If (m_cDBAccess Is Nothing = False) Then
			m_cDBAccess.DbClose()
		End If
		
	End Sub
	
	'キャンセルボタン処理
	'UPGRADE_WARNING: イベント cmdCancel.Click はデフォルト プロパティとしてトリガされます。クリック イベントにはインターフェイスのメソッドまたはイベントとの互換性がない場合があります。
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		'変更点を保存せずに終了
		bProSramSampleSheetResult = False
		' Only the result flag changes here. The connection fields and the tree keep any edits,
		' but nothing is written to the database.
		Me.Hide()
	End Sub
	
	'テーブル作成単位オプションが選択された時のイベント
	Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
		' CheckedChanged fires on both the button that loses the check and the one that gains it.
		' Acting only on the checked one makes SetTableNameState run once per change.
		If eventSender.Checked Then
			Dim Index As Short = Option2.GetIndex(eventSender)
			Call SetTableNameState()
		End If
	End Sub
	
	Private Sub Option2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Option2.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short = Option2.GetIndex(eventSender)
		
		' Re-evaluates the table name state after a key press on an option button.
		Call SetTableNameState()
	End Sub
	
	'-------------------------------------------------------------------------------------------------
	'   機能:ツリーのチェック操作を親と子に反映させる
	'-------------------------------------------------------------------------------------------------
	Private Sub treNodeList_NodeCheck(ByVal eventSender As System.Object, ByVal eventArgs As AxMSComctlLib.ITreeViewEvents_NodeCheckEvent) Handles treNodeList.NodeCheck
		' The parent update runs first and does not change this node, so the children then follow
		' this node's own new state.
		Call SetParent(eventArgs.Node)
		Call SetChiled(eventArgs.Node)
	End Sub
	'-------------------------------------------------------------------------------------------------
	'   機能:枝情報のチェック結果を親に反映させる処理
	'   戻り値:なし
	'   引数:MSComCtl2.Node型変数
	'   備考:第一引数には操作された枝のノードを渡す必要がある
	'-------------------------------------------------------------------------------------------------
	'最終変更   v2.0.3.0    V11L04 1.12.2 m2010
	'-------------------------------------------------------------------------------------------------
	Private Sub SetParent(ByRef n As MSComctlLib.Node)
		Dim parent As MSComctlLib.Node
		Dim prev As MSComctlLib.Node
		'兄弟ノードのどれかにチェックが入っていたら親にチェックを入れる
		
		
		Dim bCheck As Boolean
		
		parent = n.Parent
		If (parent Is Nothing) Then
			Exit Sub
		End If
		
		' The parent is checked when any of its children is checked. The loop starts at
		' FirstSibling, so it covers all siblings, and this node is counted a second time
		' harmlessly. For example, unchecking group 3 while group 7 stays checked leaves the
		' station checked, while unchecking the last checked group clears the station.
		bCheck = n.Checked
		prev = n.FirstSibling
		While Not prev Is Nothing 
			bCheck = bCheck Or prev.Checked
			prev = prev.Next
		End While
		parent.Checked = bCheck
		' Recursion moves up the tree and stops at a root node, whose Parent is Nothing.
		SetParent(parent)
	End Sub
	'-------------------------------------------------------------------------------------------------
	'   機能:枝情報のチェック結果を子に反映させる処理
	'   戻り値:なし
	'   引数:MSComCtl2.Node型変数
	'   備考:第一引数には操作された枝のノードを渡す必要がある
	'-------------------------------------------------------------------------------------------------
	'最終変更   v2.0.3.0    V11L04 1.12.2 m2010
	'-------------------------------------------------------------------------------------------------
	Private Sub SetChiled(ByRef n As MSComctlLib.Node)
		Dim child As MSComctlLib.Node
		Dim node As MSComctlLib.Node
		'親ノードのチェック状態を子ノードに反映する
		
		
		child = n.Child
		If (child Is Nothing) Then
			Exit Sub
		End If
		
		' Copies this node's state to every descendant, depth first. Checking a station checks all
		' 64 of its groups, and unchecking it clears them all.
		node = child.FirstSibling
		While Not node Is Nothing 
			node.Checked = n.Checked
			Call SetChiled(node)
			node = node.Next
		End While
		
	End Sub
	
	'       処理名  :DB接続事象定義
	'       機能    :DBConnectionコントロールのConnectionClick事象定義
	'                               :DB接続時の処理
	'                               :接続成功=>設定項目をDBに書き込み、ツリーに反映する
	'                               :接続失敗=>ユーザーのメッセージ表示
	'       備考    :なし
	Private Sub DBConnection_ConnectionClick(ByVal eventSender As System.Object, ByVal eventArgs As DBConCtl.DBConnection.ConnectionClickEventArgs) Handles DbConnection.ConnectionClick
		
		Dim strMessage() As String
		
		On Error GoTo LABEL_CONNECTIONCLICK_ERR_HANDLE
		
		ReDim strMessage(0)
		
		
		'***********************************************
		'DB設定情報の取得(0=DB接続成功=DBからデータを取り出す処理)
		'***********************************************
		
		If eventArgs.intResult = 0 Then
			MsgBox(VB6.LoadResString(CONNECT_SUCCESS_MSG), MsgBoxStyle.Information, Me.Text)
			' OK is enabled unless the specified-name option is selected with an empty table name,
			' which matches CheckTableNameLen.
			If (((Option2(4).Checked = True) And VB.Len(txtTableName.Text) = 0) = False) Then
				cmdOK.Enabled = True
				cmdOK.Focus()
			End If
			
			m_bDBConnectSuccess = True
			
			'----------------------------------------------------------------------
			'   DBコントロールパラメーターの取得、設定
			'----------------------------------------------------------------------
			'DB接続の為のプロパティ設定
			Call GetDBAccessProperty()
			' The connection is opened only as a test and closed again. The tree is then refreshed
			' from stored data, and only when that open succeeded.
			Call SetDBAccessProperty()
			'DBコントロールクラス オープン
			If (m_cDBAccess.DbOpen() = 0) Then
				' The tree is refreshed only when the open succeeded.
				'DBコントロールクラス クローズ
				m_cDBAccess.DbClose()
				
				' Load has already cleared IsFirstSetup, so this call reads the stored settings
				' and lays them over the existing tree. Stations that already have slots are
				' matched by name rather than added again.
				Call SetTreeViewNodeData()
			End If
			
			
		Else
			MsgBox(GetProEasyMessage(-1062205948, strMessage), MsgBoxStyle.Exclamation, Me.Text) 'DBが接続できません。
			cmdCancel.Focus()
			' While this flag is False, OK asks for confirmation before saving.
			m_bDBConnectSuccess = False
		End If
		
		
		Exit Sub
		
LABEL_CONNECTIONCLICK_ERR_HANDLE: 
		' エラーメッセージのRedim
		ReDim strMessage(0)
		strMessage(0) = Err.Description
		MsgBox(GetProEasyMessage(-1062205951, strMessage), MsgBoxStyle.Exclamation, Me.Text) '読み込み処理でエラーが発生しました
		
		If (m_cDBAccess Is Nothing = False) Then
			m_cDBAccess.DbClose()
		End If
	End Sub
	
	'機能                ： テーブル名の入力状態制御
	'戻り値              ：
	'前提                :
	'ループ無
	Private Sub SetTableNameState()
		'//-------------------------------------------------------------------------
		
		If (Option2(0).Checked = True Or Option2(1).Checked = True) Or (Option2(2).Checked = True Or Option2(3).Checked = True) Then
			' Any of the four fixed units (options 0 to 3) makes the name field read-only and
			' always allows OK.
			txtTableName.Enabled = False
			txtTableName.BackColor = System.Drawing.SystemColors.InactiveBorder
			cmdOK.Enabled = True
			
		ElseIf (Option2(4).Checked = True) Then 
			' The specified option enables the name field, and OK then depends on whether the
			' field holds any text.
			txtTableName.Enabled = True
			txtTableName.BackColor = System.Drawing.SystemColors.Window
			
			'テーブル指定チェック
			Call CheckTableNameLen()
			
		Else
			' With no option checked, the name field is disabled and OK stays enabled.
			txtTableName.Enabled = False
			txtTableName.BackColor = System.Drawing.SystemColors.InactiveBorder
			
			cmdOK.Enabled = True
		End If
		'//-------------------------------------------------------------------------
	End Sub
	''' <summary>
	''' Edits to authentication, password, server name or user name all mark the last connect as
	''' stale, so the next OK asks for confirmation.
	''' </summary>
	Private Sub DBConnection_AttestationChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.AttestationChange
		'-----------------------------------------------------
		'DB設定情報が変更されたイベント 2003/11/11
		'-----------------------------------------------------
		m_bDBConnectSuccess = False
	End Sub
	'-----------------------------------------------------
	'DB設定情報が変更されたイベント 2003/11/11
	'-----------------------------------------------------
	Private Sub DBConnection_PasswordChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.PasswordChange
		m_bDBConnectSuccess = False
	End Sub
	'-----------------------------------------------
	'DB設定情報が変更されたイベント 2003/11/11
	'-----------------------------------------------
	Private Sub DBConnection_ServerNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.ServerNameChange
		m_bDBConnectSuccess = False
	End Sub
	'-----------------------------------------------
	'DB設定情報が変更されたイベント 2003/11/11
	'-----------------------------------------------
	Private Sub DBConnection_UserNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.UserNameChange
		m_bDBConnectSuccess = False
	End Sub
	''' <summary>
	''' The connection properties are read and written by the code that opens this form. Values set
	''' before load seed DbConnection, and after OK the getters return whatever GetDBAccessProperty
	''' read back from the control.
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
	''' <summary>
	''' ActionId is passed to m_cDBAccess in SetDBAccessProperty, unlike the fixed table name.
	''' </summary>
	Public Property ActionId() As String
		Get
			ActionId = m_strActionID
		End Get
		Set(ByVal Value As String)
			m_strActionID = Value
		End Set
	End Property
	Public Property Version() As String
		Get
			Version = m_strVersionInfo
		End Get
		Set(ByVal Value As String)
			m_strVersionInfo = Value
		End Set
	End Property
	'**********************************************************************************
	'SQLタイムアウト設定（プロパティ）
	'**********************************************************************************
	Public Property SQLTimeout() As Integer
		Get
			SQLTimeout = m_lngSQLTimeout
		End Get
		Set(ByVal Value As Integer)
			m_lngSQLTimeout = Value
		End Set
	End Property
	'**********************************************************************************
	' Property         :初回セットアップステータス
	' Description      :初回セットアップステータス(初回:True 初回以外:False)
	' Accept           :Get/Let
	' HISTORY          :2003/11/11
	'**********************************************************************************
	Public Property IsFirstSetup() As Boolean
		Get
			' When True at load, stored settings are not read. SetTreeViewNodeData sets it back to
			' False.
			IsFirstSetup = m_bIsFirstSetup
		End Get
		Set(ByVal Value As Boolean)
			m_bIsFirstSetup = Value
		End Set
	End Property
	''' <summary>
	''' Both the leave and key-up events re-check the name field so that OK tracks whether it is
	''' empty.
	''' </summary>
	Private Sub txtTableName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTableName.Leave
		CheckTableNameLen()
	End Sub
	
	Private Sub txtTableName_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtTableName.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		'Control keys
		CheckTableNameLen()
	End Sub
	
	Private Sub CheckTableNameLen()
		' An empty name disables OK and any text enables it. Format and length rules are checked
		' only when OK is clicked.
		If VB.Len(txtTableName.Text) = 0 Then
			cmdOK.Enabled = False
		Else
			cmdOK.Enabled = True
		End If
	End Sub
End Class
