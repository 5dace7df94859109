' Presents a dialog where the user picks, per node and per block 1 to 8, which items are checked,
' and stores those picks through clsDBAccessAlarmHistory in the A_SramAlarmUpload table. The
' caller sets the connection values and ActionId through the public properties before the form
' loads. FormInitialize then copies them into the DbConnection control, builds the tree from the
' clsNPXInformation nodes and lays the stored checks over it. On OK the control's current values
' are read back into the fields, pushed into the access object, and the tree checks are saved; the
' caller reads bProSramAlarmSheetResult after the form hides. m_bDBConnectSuccess is cleared by
' any edit of server, user, password or authentication, and set again by a successful test or by
' confirming the prompt on OK.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmProSramAlarm
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Default instance returned by DefInstance; m_InitializingDefInstance is True only while
	''' DefInstance itself constructs a form, so that the constructor registers that new form as the
	''' default.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmProSramAlarm
	Private Shared m_InitializingDefInstance As Boolean
	
	''' <summary>
	''' Set True only after a successful save in cmdOK_Click and False by Cancel; both hide the form
	''' instead of closing it, so the caller can still read this value.
	''' </summary>
	Public bProSramAlarmSheetResult As Boolean '画面処理実行結果
	
	Private Const constEnableBackColor As Integer = &H80000005 '&H80000005:活性色
       Private Const constDisableBackColor As Integer = &H8000000F '&H8000000F:不活性色
	
	''' <summary>
	''' Each node that has children gets one child per block in this range, and the same range
	''' indexes the per-block check values held by clsNodeManagement.
	''' </summary>
	Private Const constStartBlock As Short = 1 'ブロックの開始位置(ブロック１から始まる)
	Private Const constEndBlock As Short = 8 'ブロックの終了位置
	''' <summary>
	''' Handed to the access object on every SetDBAccessProperty call, so loads and saves both use
	''' this table.
	''' </summary>
	Private Const constSramAlarmTbl As String = "A_SramAlarmUpload" ' SramAlarmテーブル名
	
	'定数名：FORM_CAPTION
	'機能　：[言語]画面のキャプション名を取得する。
	Private Const FORM_CAPTION As Short = 101 'フォームのｷｬﾌﾟｼｮﾝ名
	
	'定数名：DATABASE_INFO_CAPTION
	'機能　：[言語]画面のフレーム名（データベース情報）を取得する。
	Private Const DATABASE_INFO_CAPTION As Short = 102 'データベース情報フレームの見出し
	
	'定数名：TARGET_CAPTION
	'機能　：[言語]画面のフレーム名（読み出し元）を取得する。
	Private Const TARGET_CAPTION As Short = 103 '読み出し元フレームの見出し
	
	'定数名：OK_CAPTION
	'機能　：[言語]画面のコマンドボタン名（OK）を取得する。
	Private Const OK_CAPTION As Short = 104 'コマンドボタン[OK]の見出し
	
	'定数名：CANCEL_CAPTION
	'機能　：[言語]画面のコマンドボタン名（CANCEL）を取得する。
	Private Const CANCEL_CAPTION As Short = 105 'コマンドボタン[CANCEL]の見出し
	
	'定数名：BLOCK_CAPTION
	'機能　：[言語]画面のノード項目名（Block）を取得する。
	Private Const BLOCK_CAPTION As Short = 106 'ノード項目タイトル(Block)
	
	'定数名：HISTORY_CAPTION
	'機能　：[言語]画面のノード項目名（History）を取得する。
	Private Const HISTORY_CAPTION As Short = 107 'ノード項目タイトル(History)
	
	'定数名：LOG_CAPTION
	'機能　：[言語]画面のノード項目名（Log）を取得する。
	Private Const LOG_CAPTION As Short = 108 'ノード項目タイトル(Log)
	
	'定数名：CONNECT_SUCCESS_MSG
	'機能　：[言語]DBの接続成功メッセージを取得する。
	Private Const CONNECT_SUCCESS_MSG As Short = 121
	
	'定数名：SQL_NON_CONNECT_MSG
	'機能　：[言語]ＳＱＬ未接続メッセージを取得する。
	Private Const SQL_NON_CONNECT_MSG As Short = 124
	
	''' <summary>
	''' Prefix for every tree key: a node's key is this text plus its name, and a block adds "|" and
	''' its number, e.g. node PLC1 block 3 gives "ProSramAlarmPLC1|3".
	''' </summary>
	Private Const constActionName As String = "ProSramAlarm" '識別キー
	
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
       ''' Read and cleared by SetTreeViewNodeData, so only the first fill of the tree skips loading
       ''' from the database.
       ''' </summary>
       Private m_bIsFirstSetup As Boolean   '初回のアクション設定時に本画面を呼ばれたのか

       ''' <summary>
       ''' When False, cmdOK_Click asks the user to confirm before saving with settings that have
       ''' not been tested.
       ''' </summary>
       Private m_bDBConnectSuccess As Boolean
	
	''' <summary>
	''' Created in FormInitialize before the tree is filled; SetDBAccessProperty does nothing while
	''' this is Nothing.
	''' </summary>
	Private m_cDBAccess As clsDBAccessAlarmHistory
	''' <summary>
	''' Both arrays are used from index 1; slot 0 stays unused, so UBound 0 means no entries.
	''' </summary>
	Private m_cSramAlarmDB() As clsNodeManagement 'Alarmテーブルのノード情報を保有するクラス
	''' <summary>
	''' After SetTreeViewNodeData this holds the NPX nodes with matching stored entries swapped in,
	''' plus any stored nodes NPX lacks, and it is the array that SaveParameter writes.
	''' </summary>
	Private m_cSramAlarmNPX() As clsNodeManagement 'NPXから取得したノード情報を保有するクラス
	
	''' <summary>
	''' Registers the new form as default instance when DefInstance is building it or when the
	''' form's type is the program's entry type; a failure of the reflection lookup is ignored.
	''' </summary>
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					'スタートアップフォームの場合、最初に作成されたインスタンスを既定のインスタンスとする
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		InitializeComponent()
	End Sub
	
	''' <summary>
	''' Builds a new form whenever none exists or the previous one was disposed, so a closed dialog
	''' is never handed out again.
	''' </summary>
	Public Shared Property DefInstance() As frmProSramAlarm
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmProSramAlarm()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmProSramAlarm)
			m_vb6FormDefInstance = Value
		End Set
	End Property
	
       ''' <summary>
       ''' The static flag limits the Activate call to the first activation of this instance.
       ''' </summary>
       Private Sub frmProSramAlarm_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
           Static bFormActivated As Boolean '処理済フラグ

           If bFormActivated = False Then
               bFormActivated = True
               Call Me.Activate()
           End If
       End Sub

	''' <summary>
	''' Any error from FormInitialize, including one raised again by SetTreeViewNodeData, is only
	''' shown as a message; the form still opens with whatever was filled so far.
	''' </summary>
	Private Sub frmProSramAlarm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		On Error GoTo ErrorHandler
		
		'画面初期処理
		Call FormInitialize()
		
		Exit Sub
		
ErrorHandler: 
		Dim strErrMsg(0) As String
		strErrMsg(0) = Err.Description
		Call MsgBox(GetProEasyMessage(&HC0B00601, strErrMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
	End Sub
	
	''' <summary>
	''' The order matters: the control must get the caller's values, m_cSramAlarmNPX must exist
	''' before AddTreeViewNode, and the tree keys must exist before SetTreeViewNodeData looks them
	''' up.
	''' </summary>
	Private Sub FormInitialize()
		
		'画面初期処理
		Me.Text = LoadResString(FORM_CAPTION)
		
		Me.fraDatabaseSetting.Text = LoadResString(DATABASE_INFO_CAPTION)
		Me.fraTarget.Text = LoadResString(TARGET_CAPTION)
		Me.cmdOK.Text = LoadResString(OK_CAPTION)
		Me.cmdCancel.Text = LoadResString(CANCEL_CAPTION)
		
		Me.lblVersion.Text = m_strVersionInfo
		
		'DBコントロールにプロパティセット
		With Me.DbConnection
			.ServerName = m_strSQLServerName
			' The control takes a list index, 1 for True and 0 for False; GetDBAccessProperty
			' turns any nonzero index back into True.
			.AttestationListIndex = IIf(m_bAttestation, 1, 0)
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
               .SQLTimeout = m_lngSQLTimeout
		End With
		'NPXからノード情報を取得
		Call LoadNPXNode()
		
		'データベース接続クラス生成
		m_cDBAccess = New clsDBAccessAlarmHistory
		'ツリービューに読み込まれたノードを全て削除
		Call Me.treNodeList.Nodes.Clear()
		
		'ツリーにNPX上のノードを追加
		Call AddTreeViewNode()
		
		'ノードにテーブル上の情報をセット
		Call SetTreeViewNodeData()
		
		'データベースは接続成功と仮定
		m_bDBConnectSuccess = True
		
		Me.BringToFront()
	End Sub
	
	
	''' <summary>
	''' Returns 0 after rebuilding m_cSramAlarmNPX, or -1 without touching it when GetInformation
	''' reports non-zero. Nodes of unknown type are dropped, so entries are packed from 1: infos 1
	''' to 3 with 2 unknown give entries 1 and 2.
	''' </summary>
	Private Function LoadNPXNode() As Integer
		
		LoadNPXNode = -1
		
		Dim objNPXOp As New clsNPXInformation
		
		If objNPXOp.GetInformation <> 0 Then
			Exit Function
		End If
		Dim objNodeInfo() As clsNodeInformation
		objNodeInfo = VB6.CopyArray(objNPXOp.GetNodeInfos)
		
		Dim j As Integer
		' Resets to just the unused slot so nodes from an earlier call do not remain.
		ReDim m_cSramAlarmNPX(0)
		For j = 1 To UBound(objNodeInfo)
			Dim objWork As _INPXNode
			' DisplayString is read through the _INPXNode interface, while NodeType is read from
			' the node information object itself.
			objWork = objNodeInfo(j)
			If objNodeInfo(j).NodeType <> ENodeType.NPXNODETYPE_UNKNOWN Then
				Dim nodeNo As Short
				' A local declared without an initializer inside a loop keeps its value between
				' iterations in VB, so nodeNo counts kept nodes instead of restarting at 0.
				nodeNo = nodeNo + 1
				ReDim Preserve m_cSramAlarmNPX(nodeNo)
				m_cSramAlarmNPX(nodeNo) = New clsNodeManagement
				m_cSramAlarmNPX(nodeNo).NodeName = objWork.DisplayString
				m_cSramAlarmNPX(nodeNo).NodeType = objNodeInfo(j).NodeType
			End If
		Next j
		
		LoadNPXNode = 0
	End Function
	
	''' <summary>
	''' Adds one root per node with eight block children. Two nodes with the same name would give
	''' the same key, which the TreeView rejects with an error.
	''' </summary>
	Private Sub AddTreeViewNode()
		
		Dim i As Integer
		Dim nodeX As MSComctlLib.Node
		Dim j As Short
		For i = 1 To UBound(m_cSramAlarmNPX)
			With Me.treNodeList
				.LineStyle = MSComctlLib.TreeLineStyleConstants.tvwRootLines
				.Checkboxes = True
				nodeX = .Nodes.Add(, , GetTreeViewNodeKey(m_cSramAlarmNPX(i).NodeName), m_cSramAlarmNPX(i).NodeName)
				For j = constStartBlock To constEndBlock
					
					If m_cSramAlarmNPX(i).NodeType = NodeTypeConstants.NODETYPE_PLC_GP Then
						
						' For NODETYPE_PLC_GP nodes only, block 2 is labelled with the History
						' caption and block 3 with the Log caption, each followed by the Block
						' caption and the number; other blocks and other types get only Block plus
						' the number.
						If j = 2 Then
							'History情報
							nodeX = .Nodes.Add(GetTreeViewNodeKey(m_cSramAlarmNPX(i).NodeName), MSComctlLib.TreeRelationshipConstants.tvwChild, GetTreeViewNodeKey(m_cSramAlarmNPX(i).NodeName) & "|" & j, LoadResString(HISTORY_CAPTION) & LoadResString(BLOCK_CAPTION) & j)
						ElseIf j = 3 Then 
							'Log情報
							nodeX = .Nodes.Add(GetTreeViewNodeKey(m_cSramAlarmNPX(i).NodeName), MSComctlLib.TreeRelationshipConstants.tvwChild, GetTreeViewNodeKey(m_cSramAlarmNPX(i).NodeName) & "|" & j, LoadResString(LOG_CAPTION) & LoadResString(BLOCK_CAPTION) & j)
						Else 
							'共有メモリ情報
							nodeX = .Nodes.Add(GetTreeViewNodeKey(m_cSramAlarmNPX(i).NodeName), MSComctlLib.TreeRelationshipConstants.tvwChild, GetTreeViewNodeKey(m_cSramAlarmNPX(i).NodeName) & "|" & j, LoadResString(BLOCK_CAPTION) & j)
						End If
					Else
						'共有メモリ情報
						nodeX = .Nodes.Add(GetTreeViewNodeKey(m_cSramAlarmNPX(i).NodeName), MSComctlLib.TreeRelationshipConstants.tvwChild, GetTreeViewNodeKey(m_cSramAlarmNPX(i).NodeName) & "|" & j, LoadResString(BLOCK_CAPTION) & j)
					End If
				Next j
			End With
		Next i
	End Sub
	
	Private Function GetTreeViewNodeKey(ByVal NodeName As String) As String
		GetTreeViewNodeKey = constActionName & NodeName
	End Function
	
	''' <summary>
	''' Shows the stored settings (none on first setup): station and block checks. A stored station
	''' the project no longer has is added in red. Errors are raised again to the caller after the
	''' connection is closed.
	''' </summary>
	Private Sub SetTreeViewNodeData()
		Dim i As Integer
		Dim j As Integer
		Dim errno As Integer
		Dim strErrMsg(0) As String
		Dim nodeX As MSComctlLib.Node
		
		On Error GoTo ErrorHandler
		Call SetDBAccessProperty()
		' A first setup has nothing stored yet, so the list is emptied and the flag cleared; later
		' calls, such as after a connection test, read the table.
		If IsFirstSetup Then
			ReDim m_cSramAlarmDB(0)
			IsFirstSetup = False
		ElseIf m_cDBAccess.DbOpen = 0 Then
			If m_cDBAccess.LoadParameter(m_cSramAlarmDB) <> 0 Then
				Call GetLastError(errno, strErrMsg)
				Call MsgBox(GetProEasyMessage(errno, strErrMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
			End If
			Call m_cDBAccess.DbClose()
		Else
			' If the open fails, the tree keeps only the NPX nodes with no checks applied.
			Call GetLastError(errno, strErrMsg)
			Call MsgBox(GetProEasyMessage(errno, strErrMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
			Exit Sub
		End If
		
		' The inner loop searches backwards; when no name matches it runs past 1 and leaves j at
		' 0, e.g. UBound 3 with no match ends with j = 0.
		For i = 1 To UBound(m_cSramAlarmDB)
			For j = UBound(m_cSramAlarmNPX) To 1 Step -1
				If m_cSramAlarmNPX(j).NodeName = m_cSramAlarmDB(i).NodeName Then Exit For
			Next j
			If j = 0 Then
				' A stored node missing from NPX gets a new slot and a red root with no children,
				' so its block checks are not shown but its stored values travel on to the save.
				ReDim Preserve m_cSramAlarmNPX(UBound(m_cSramAlarmNPX) + 1)
				j = UBound(m_cSramAlarmNPX)
				Me.treNodeList.Nodes.Add(, , GetTreeViewNodeKey(m_cSramAlarmDB(i).NodeName), m_cSramAlarmDB(i).NodeName).ForeColor = System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Red)
			End If
			' The stored object replaces the NPX entry, so its block values and NodeType are what
			' CheckDBSaveData updates and SaveParameter writes.
			m_cSramAlarmNPX(j) = m_cSramAlarmDB(i)
			nodeX = Me.treNodeList.Nodes(GetTreeViewNodeKey(m_cSramAlarmDB(i).NodeName))
			nodeX.Checked = m_cSramAlarmDB(i).Checked
			For j = constStartBlock To constEndBlock
				If Not nodeX.Child Is Nothing Then Me.treNodeList.Nodes(GetTreeViewNodeKey(m_cSramAlarmDB(i).NodeName) & "|" & j).Checked = m_cSramAlarmDB(i)(j)
			Next j
		Next i
		Exit Sub
		
ErrorHandler: 
		' The connection is closed and only the error number is raised again, so the original
		' description is not carried to the caller.
		errno = Err.Number
		If Not m_cDBAccess Is Nothing Then Call m_cDBAccess.DbClose()
		Err.Clear()
		Err.Raise(errno)
	End Sub
	
	''' <summary>
	''' Copies the tree checks into the stations SaveParameter stores.
	''' </summary>
	Private Sub CheckDBSaveData()
		Dim i As Integer
		Dim j As Short
		Dim nodeX As MSComctlLib.Node
		
		' Covers every entry, including stored nodes added in red; for those without children only
		' the node's own check is updated, and their loaded block values are kept.
		For i = 1 To UBound(m_cSramAlarmNPX)
			nodeX = Me.treNodeList.Nodes(GetTreeViewNodeKey(m_cSramAlarmNPX(i).NodeName))
			m_cSramAlarmNPX(i).Checked = nodeX.Checked
			For j = constStartBlock To constEndBlock
				If Not nodeX.Child Is Nothing Then m_cSramAlarmNPX(i)(j) = Me.treNodeList.Nodes(GetTreeViewNodeKey(m_cSramAlarmNPX(i).NodeName) & "|" & j).Checked
			Next j
		Next i
	End Sub
	
	''' <summary>
	''' Reads the control's current values, so edits in the dialog override what the caller set; the
	''' public properties then return these values.
	''' </summary>
	Private Sub GetDBAccessProperty()
		With Me.DbConnection
			m_strSQLServerName = .ServerName
			m_bAttestation = .AttestationListIndex
			m_strUserName = .UserName
			m_strPassword = .Password
			m_strDatabaseName = .DatabaseName
			m_lngConnectionTime = .ConnectionTime
			m_intRetryCount = .RetryCount
               m_lngSQLTimeout = .SQLTimeout
		End With
	End Sub
	
	''' <summary>
	''' Pushes the fields, the ActionId and the table name into the access object;
	''' GetDBAccessProperty must run first for it to use the dialog's current values.
	''' </summary>
	Private Sub SetDBAccessProperty()
		If m_cDBAccess Is Nothing Then Exit Sub
		With m_cDBAccess
			.SQLServerName = m_strSQLServerName
			.Attestation = m_bAttestation
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			.ActionId = m_strActionID
			.DBTableName = constSramAlarmTbl
               .SQLTimeout = m_lngSQLTimeout
		End With
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		Dim lngDBError As Integer
		
		On Error GoTo ErrorHandler
		
		Dim strErrMsg(0) As String
		
		'データベース項目チェック
		If Me.DbConnection.ServerName = vbNullString Then
			' An empty server name stops the save before any tree data is collected or any
			' connection is tried.
			Call MsgBox(GetProEasyMessage(&HC0B00608, strErrMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
			Exit Sub
		End If
		'データベース接続チェック
		If m_bDBConnectSuccess = False Then
			' Choosing OK saves with untested settings; Cancel leaves the dialog open.
			Select Case MsgBox(LoadResString(SQL_NON_CONNECT_MSG), MsgBoxStyle.OkCancel + MsgBoxStyle.Question, Me.Text)
				Case MsgBoxResult.Ok
					m_bDBConnectSuccess = True
				Case MsgBoxResult.Cancel
					Exit Sub
			End Select
		End If
		
		'Checkされているノードを設定
		Call CheckDBSaveData()
		'パラメータ格納先クラスに読み込まれたノード情報を移送する
		Call GetDBAccessProperty()
		' Connection values come from the control, then go to the access object, right before the
		' open attempt.
		Call SetDBAccessProperty()
		
		If m_cDBAccess.DbOpen = 0 Then
			'パラメータをデータベースに登録する
			If m_cDBAccess.SaveParameter(m_cSramAlarmNPX) <> 0 Then
				' On a save failure the connection is closed and the dialog stays open, with
				' bProSramAlarmSheetResult unchanged.
				Call GetLastError(lngDBError, strErrMsg)
				Call MsgBox(GetProEasyMessage(lngDBError, strErrMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
				Call m_cDBAccess.DbClose()
				Exit Sub
			End If
			Call m_cDBAccess.DbClose()
		Else
			Call GetLastError(lngDBError, strErrMsg)
			Call MsgBox(GetProEasyMessage(lngDBError, strErrMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
			Exit Sub
		End If
		
		bProSramAlarmSheetResult = True
		
		Me.Hide()
		
		Exit Sub
		
ErrorHandler: 
		' Runtime errors are shown with their description; the dialog stays open and the
		' connection is closed if the access object exists.
		ReDim strErrMsg(0)
		strErrMsg(0) = Err.Description
		Call MsgBox(GetProEasyMessage(&HC0B00601, strErrMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
		If m_cDBAccess Is Nothing = False Then
			Call m_cDBAccess.DbClose()
		End If
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Nothing is written; check changes stay in this form instance until it is rebuilt.
		bProSramAlarmSheetResult = False
		Me.Hide()
	End Sub
	
	''' <summary>
	''' Keeps parents and children consistent after a user click: ancestors first, then the whole
	''' subtree below the clicked node.
	''' </summary>
	Private Sub treNodeList_NodeCheck(ByVal eventSender As System.Object, ByVal eventArgs As AxMSComctlLib.ITreeViewEvents_NodeCheckEvent) Handles treNodeList.NodeCheck
		Call SetParent(eventArgs.node)
		Call SetChiled(eventArgs.node)
	End Sub
	
	''' <summary>
	''' A parent is checked when any child is checked, e.g. unchecking the last checked block
	''' unchecks its node; the call repeats up to the root.
	''' </summary>
	Private Sub SetParent(ByRef n As MSComctlLib.Node)
		Dim nPrn As MSComctlLib.Node
		Dim nc As MSComctlLib.Node
		Dim b As Boolean
		
		nPrn = n.Parent
		
		'親が存在しなければ戻る
		If nPrn Is Nothing Then Exit Sub
		
		b = n.Checked
		' FirstSibling starts at the first child, which includes n itself, so every child of the
		' parent is tested.
		nc = n.FirstSibling
		
		Do Until nc Is Nothing
			b = (b Or nc.Checked)
			nc = nc.Next
		Loop 
		
		nPrn.Checked = b
		
		Call SetParent(nPrn)
		
	End Sub
	
	
	''' <summary>
	''' Copies the node's check state to every descendant, depth first.
	''' </summary>
	Private Sub SetChiled(ByRef n As MSComctlLib.Node)
		
		Dim nc As MSComctlLib.Node
		
		
		nc = n.Child
		
		'子が存在しなければ戻る
		If nc Is Nothing Then Exit Sub
		
		nc = nc.FirstSibling
		
		Do Until nc Is Nothing
			nc.Checked = n.Checked
			Call SetChiled(nc)
			nc = nc.Next
		Loop 
		
	End Sub
	
       Private Sub DBConnection_ConnectionClick(ByVal eventSender As System.Object, ByVal eventArgs As DBConCtl.DBConnection.ConnectionClickEventArgs) Handles DbConnection.ConnectionClick
		
		On Error GoTo ErrorHandler
		
		Dim strErrMsg(0) As String
		
		' A result of 0 means the test connection succeeded. The tree is then refilled from the
		' table.
		If eventArgs.intResult = 0 Then
			Call MsgBox(LoadResString(CONNECT_SUCCESS_MSG), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Me.Text)
			Call Me.cmdOK.Focus()
			m_bDBConnectSuccess = True
			' The tested values from the control are copied into the fields and then into the
			' access object before the table is read.
			Call GetDBAccessProperty()
			Call SetDBAccessProperty()
			' When the open succeeds the connection is closed again and the stored checks are laid
			' over the current tree without clearing it; a failed open changes nothing.
			If m_cDBAccess.DbOpen = 0 Then
				Call m_cDBAccess.DbClose()
				Call SetTreeViewNodeData()
			End If
		Else
			Call MsgBox(GetProEasyMessage(&HC0B00604, strErrMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
			Call Me.cmdCancel.Focus()
			m_bDBConnectSuccess = False
		End If
		
		Exit Sub
		
ErrorHandler: 
		ReDim strErrMsg(0)
		strErrMsg(0) = Err.Description
		Call MsgBox(GetProEasyMessage(&HC0B00601, strErrMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, Me.Text)
		If Not m_cDBAccess Is Nothing Then
			Call m_cDBAccess.DbClose()
		End If
	End Sub

       ''' <summary>
       ''' Any change to the connection values marks the settings as untested, so OK prompts again
       ''' until a test succeeds.
       ''' </summary>
       Private Sub DBConnection_AttestationChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles DbConnection.AttestationChange
           m_bDBConnectSuccess = False
       End Sub

       Private Sub DBConnection_PasswordChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles DbConnection.PasswordChange
           m_bDBConnectSuccess = False
       End Sub

       Private Sub DBConnection_ServerNameChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles DbConnection.ServerNameChange
           m_bDBConnectSuccess = False
       End Sub

       Private Sub DBConnection_UserNameChange(ByVal sender As Object, ByVal e As System.EventArgs) Handles DbConnection.UserNameChange
           m_bDBConnectSuccess = False
       End Sub

#Region "Member"
       ''' <summary>
       ''' Values set here before the form loads seed the DbConnection control; after OK or a
       ''' successful test they hold what was read back from the control.
       ''' </summary>
       Public Property SQLServerName() As String
           Get
               Return m_strSQLServerName
           End Get
           Set(ByVal Value As String)
               m_strSQLServerName = Value
           End Set
       End Property

       Public Property Attestation() As Boolean
           Get
               Return m_bAttestation
           End Get
           Set(ByVal Value As Boolean)
               m_bAttestation = Value
           End Set
       End Property

       Public Property UserName() As String
           Get
               Return m_strUserName
           End Get
           Set(ByVal Value As String)
               m_strUserName = Value
           End Set
       End Property

       Public Property Password() As String
           Get
               Return m_strPassword
           End Get
           Set(ByVal Value As String)
               m_strPassword = Value
           End Set
       End Property

       Public Property DatabaseName() As String
           Get
               Return m_strDatabaseName
           End Get
           Set(ByVal Value As String)
               m_strDatabaseName = Value
           End Set
       End Property

       Public Property ConnectionTime() As Integer
           Get
               Return m_lngConnectionTime
           End Get
           Set(ByVal Value As Integer)
               m_lngConnectionTime = Value
           End Set
       End Property

       Public Property RetryCount() As Short
           Get
               Return m_intRetryCount
           End Get
           Set(ByVal Value As Short)
               m_intRetryCount = Value
           End Set
       End Property

       Public Property ActionId() As String
           Get
               Return m_strActionID
           End Get
           Set(ByVal Value As String)
               m_strActionID = Value
           End Set
       End Property

       Public Property Version() As String
           Get
               Return m_strVersionInfo
           End Get
           Set(ByVal Value As String)
               m_strVersionInfo = Value
           End Set
       End Property

       Public Property SQLTimeout() As Integer
           Get
               Return m_lngSQLTimeout
           End Get
           Set(ByVal Value As Integer)
               m_lngSQLTimeout = Value
           End Set
       End Property

       ''' <summary>
       ''' SetTreeViewNodeData sets this back to False after the first fill, so a later connection
       ''' test loads the stored data.
       ''' </summary>
       Public Property IsFirstSetup() As Boolean
           Get
               Return m_bIsFirstSetup
           End Get
           Set(ByVal Value As Boolean)
               m_bIsFirstSetup = Value
           End Set
       End Property

#End Region

End Class
