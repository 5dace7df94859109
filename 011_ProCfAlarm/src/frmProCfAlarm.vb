' Edits the settings of an alarm upload action: which stations, and which numbered blocks under
' each station, are selected, and which SQL Server database stores that selection. The host sets
' the connection values, ActionId, Version and IsFirstSetup through the public properties. At load
' they are copied into the DbConnection control, the project's stations are read through
' clsNPXInformation, and a tree is built with one parent per station and one child per block.
' Unless this is a first setup, saved selections are then read through clsDBAccessAlarmHistory and
' applied by station name. OK copies the tree's check states back into the node objects and saves
' them, then sets bProCfAlarmSheetResult and hides the form. Any change to the connection fields
' clears m_bDBConnectSuccess, so OK asks for confirmation before saving.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmProCfAlarm
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Set to True only after a successful save, and to False by Cancel. The form is hidden, not
	''' closed, so the caller can read this flag afterwards.
	''' </summary>
	Public bProCfAlarmSheetResult As Boolean 'OK ボタン押下のフラグ    (True:押下/False:未押下)
	
	Private Const constEnableBackColor As Integer = &H80000005 'OLE_COLOR
	Private Const constDisableBackColor As Integer = &H8000000F 'OLE_COLOR
	
	'定数定義

    Private Const constStartBlock As Short = 1 'ブロック番号の開始番号
    Private Const constEndBlock As Short = 8 'ブロック番号の終了番号
	''' <summary>
	''' Passed to the access object as DBTableName each time SetDBAccessProperty runs.
	''' </summary>
	Private Const constCfAlarmTbl As String = "A_CfAlarmUpload" 'A_CfAlarmUploadテーブル名

	
	Private Const FORM_CAPTION As Short = 101 '画面のタイトル
	Private Const DATABASE_INFO_CAPTION As Short = 102 '「データベース情報」のキャプション
	Private Const TARGET_CAPTION As Short = 103 '「読み出し元」のキャプション
	Private Const OK_CAPTION As Short = 104 'OKボタンのキャプション
	Private Const CANCEL_CAPTION As Short = 105 'キャンセルボタンのキャプション
	Private Const BLOCK_CAPTION As Short = 106 'ブロック名のcaption
	Private Const INIT_SYNC_CAPTION As Short = 107 '初回起動時の同期のcaption
	Private Const HISTORY_CAPTION As Short = 108 
	Private Const LOG_CAPTION As Short = 109 
	
	
	
	Private Const CONNECT_SUCCESS_MSG As Short = 121 'OK>DB接続成功
	
	Private Const SQL_NON_CONNECT_MSG As Short = 124 'Cancel>DB非接続同期化可否
	
	''' <summary>
	''' Prefixed to every station name to form tree keys. For a station named PLC1 the parent key is
	''' "ProCfAlarmPLC1", and its block 3 child key is "ProCfAlarmPLC1|3".
	''' </summary>
	Private Const constActionName As String = "ProCfAlarm" 'アクション名称
	
	'内部変数定義
	Private m_strSQLServerName As String 'SQLサーバー名称
	''' <summary>
	''' Shown in the control as AttestationListIndex 1 when True and 0 when False.
	''' </summary>
	Private m_bAttestation As Boolean 'True : ＳＱＬ , False : Windows
	Private m_strUserName As String 'ログインユーザー名称
	Private m_strPassword As String 'ログインパスワード
	Private m_strDatabaseName As String 'データベース名称
	Private m_lngConnectionTime As Integer 'リトライ間隔
	Private m_intRetryCount As Short 'リトライ回数定数
	Private m_strActionID As String 'アクションID
	Private m_strVersionInfo As String 'バージョン情報
	Private m_lngSQLTimeout As Integer 'SQLTimeout
	''' <summary>
	''' When True, SetTreeViewNodeData skips reading the database once and then resets this to
	''' False. A later successful connection test therefore does read saved data.
	''' </summary>
	Private m_bIsFirstSetup As Boolean 'アクション初回設定画面を開いたフラグ
	''' <summary>
	''' Starts False, is set True at the end of FormInitialize and by a successful connection test,
	''' and is cleared by any edit to server, user, password or authentication. cmdOK_Click asks for
	''' confirmation while it is False.
	''' </summary>
	Private m_bDBConnectSuccess As Boolean '以前にDBへの接続に成功している場合 'True:接続している
	
	
	''' <summary>
	''' Created in FormInitialize. SetDBAccessProperty does nothing while this is Nothing.
	''' </summary>
	Private m_cDBAccess As clsDBAccessAlarmHistory 'A_CfAlarmUploadテーブルアクセス操作用　クラス


    'CF DB用ノード情報
    Private m_cCfAlarmDB() As clsNodeManagement
    'CF NPX用ノード情報
    Private m_cCfAlarmNPX() As clsNodeManagement
	
	
	Private Sub frmProCfAlarm_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		' Static, so the value survives across activations and Activate is called only on the
		' first one.
		Static FormActivatedAlready As Boolean
		
		If FormActivatedAlready = False Then
			FormActivatedAlready = True
			Activate()
		End If
	End Sub
	
	
	Private Sub frmProCfAlarm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' Any run-time error in FormInitialize is reported with its description, and the form
		' still opens with whatever was set up before the failure.
		On Error GoTo LoadErrorHandler
		
		'フォームの初期化
		Call FormInitialize()

        Exit Sub

LoadErrorHandler:
		Dim strErrMsg() As String
		ReDim strErrMsg(0)
		strErrMsg(0) = Err.Description
		MsgBox(GetProEasyMessage(-1062205951, strErrMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)
	End Sub
	
	
	'フォームの初期化を行う
	Private Sub FormInitialize()

        '各コントロールの設定
        Me.Text = My.Resources.str101 '画面タイトル
        Me.fraDatabaseSetting.Text = My.Resources.str102 '「データベース情報」のキャプション
        Me.fraTarget.Text = My.Resources.str103 '「読み出し元」のキャプション
        Me.cmdOK.Text = My.Resources.str104 'OKボタンのキャプション
        Me.cmdCancel.Text = My.Resources.str105 'キャンセルボタンのキャプション
        Me.chkSync.Text = My.Resources.str107 '初回起動時の同期化を行うのキャプション

        Me.lblVersion.Text = m_strVersionInfo

        With DbConnection
            .ServerName = m_strSQLServerName
            .AttestationListIndex = IIf(m_bAttestation, 1, 0)
            .UserName = m_strUserName
            .Password = m_strPassword
            .DatabaseName = m_strDatabaseName
            .ConnectionTime = m_lngConnectionTime
            .RetryCount = m_intRetryCount
            .SQLTimeout = m_lngSQLTimeout
        End With

        'ノード情報を読み込む
        Call LoadNPXNode()

        'クラスの生成
        m_cDBAccess = New clsDBAccessAlarmHistory

        'ドライバーリストをツリービューに展開する
        treNodeList.Nodes.Clear()
        Call AddTreeViewNode()
        Call SetTreeViewNodeData()
        'DBへの接続に成功しているかどうかのフラグ
        m_bDBConnectSuccess = True
        'メインウィンドウの前面に配置
        Me.BringToFront()
    End Sub

	
	'ノード情報を取得する
	Private Function LoadNPXNode() As Short
		Dim objNPXInformation As clsNPXInformation
		Dim arrNodeInfos() As clsNodeInformation
		Dim objNodeInfo As _INPXNode
		Dim objCnt As Integer
		Dim objCntFrom As Short
		
		'ノード情報を読み込む
		objNPXInformation = New clsNPXInformation
		' On a nonzero result the function returns -1 and leaves m_cCfAlarmNPX as it was.
		If objNPXInformation.GetInformation() <> 0 Then
			'エラー
			LoadNPXNode = -1
			Exit Function
		End If
		' The loop below treats the copied array as 1-based, so element 0 is never read.
		arrNodeInfos = VB6.CopyArray(objNPXInformation.GetNodeInfos())
		'クラスの作成
		ReDim m_cCfAlarmNPX(0)
		'NPX
		For objCnt = 1 To UBound(arrNodeInfos)
			objNodeInfo = arrNodeInfos(objCnt)
			' Stations of type None are dropped, and the rest are packed from index 1 with no
			' gaps. For example, entries 1..3 with types P, None, P give m_cCfAlarmNPX(1) from
			' entry 1 and m_cCfAlarmNPX(2) from entry 3; index 0 stays empty.
			If arrNodeInfos(objCnt).NodeType <> NodeType.NodeType_None Then
				objCntFrom = objCntFrom + 1
				ReDim Preserve m_cCfAlarmNPX(objCntFrom)
				m_cCfAlarmNPX(objCntFrom) = New clsNodeManagement
				m_cCfAlarmNPX(objCntFrom).NodeName = objNodeInfo.DisplayString
				m_cCfAlarmNPX(objCntFrom).NodeType = arrNodeInfos(objCnt).NodeType
			End If
		Next 
		
		' 0 signals success; -1 is returned only when the information read fails.
		LoadNPXNode = 0
	End Function
	
	
	'ツリービューにノードを追加する
	Private Sub AddTreeViewNode()
		Dim objCnt As Integer
		Dim objBlockCnt As Short
		Dim objControl As System.Windows.Forms.TreeView
		Dim objTnode As System.Windows.Forms.TreeNode
		
		'N:CF/P:DBの設定
		For objCnt = 1 To UBound(m_cCfAlarmNPX)
			'ツリービューにノードを追加する
			objControl = treNodeList
			
			objControl.ShowRootLines = True
			objControl.CheckBoxes = True
			' Each station becomes a root node whose key comes from GetTreeViewNodeKey and whose
			' text is the plain station name.
			objTnode = objControl.Nodes.Add(GetTreeViewNodeKey(m_cCfAlarmNPX(objCnt).NodeName), m_cCfAlarmNPX(objCnt).NodeName)
			
            'ブロックを追加 'ブロック数は定数で設定する(データパターンが増える場合は定数を変更する)
            For objBlockCnt = constStartBlock To constEndBlock
                ' For type P stations, block 2's label is prefixed with str108 and block 3's with
                ' str109. Every other block, and every block of other station types, is labelled
                ' str106 followed by the number, e.g. str106 & "5".
                If m_cCfAlarmNPX(objCnt).NodeType = NodeType.NodeType_P Then
                    If objBlockCnt = 2 Then
                        ' Find searches the whole tree for the station key and adds the child to
                        ' the first match. The child key is the station key, "|" and the block
                        ' number.
                        objTnode = objControl.Nodes.Find(GetTreeViewNodeKey(m_cCfAlarmNPX(objCnt).NodeName), True)(0).Nodes.Add(GetTreeViewNodeKey(m_cCfAlarmNPX(objCnt).NodeName) & "|" & objBlockCnt, My.Resources.str108 & My.Resources.str106 & objBlockCnt)
                    ElseIf objBlockCnt = 3 Then
                        objTnode = objControl.Nodes.Find(GetTreeViewNodeKey(m_cCfAlarmNPX(objCnt).NodeName), True)(0).Nodes.Add(GetTreeViewNodeKey(m_cCfAlarmNPX(objCnt).NodeName) & "|" & objBlockCnt, My.Resources.str109 & My.Resources.str106 & objBlockCnt)
                    Else
                        objTnode = objControl.Nodes.Find(GetTreeViewNodeKey(m_cCfAlarmNPX(objCnt).NodeName), True)(0).Nodes.Add(GetTreeViewNodeKey(m_cCfAlarmNPX(objCnt).NodeName) & "|" & objBlockCnt, My.Resources.str106 & objBlockCnt)
                    End If
                Else
                    objTnode = objControl.Nodes.Find(GetTreeViewNodeKey(m_cCfAlarmNPX(objCnt).NodeName), True)(0).Nodes.Add(GetTreeViewNodeKey(m_cCfAlarmNPX(objCnt).NodeName) & "|" & objBlockCnt, My.Resources.str106 & objBlockCnt)
                End If
            Next objBlockCnt
		Next 
	End Sub
	
	'ノード情報からツリービューの一意となるキーを生成する
	Private Function GetTreeViewNodeKey(ByVal NodeName As String) As String
		' The prefix and the name are joined with no separator.
		GetTreeViewNodeKey = constActionName & NodeName
	End Function

	'データベースの設定値をツリービューに反映する(初回設定時は読まない)
	Private Sub SetTreeViewNodeData()
		Dim loopDB, loopNPX As Integer
		Dim objBlockCnt As Short
		Dim objTnode As System.Windows.Forms.TreeNode
		Dim errno As Integer
		Dim aryErrorParameter(0) As String

		' Copies the member connection values to the access object before DbOpen is called below.
		Call SetDBAccessProperty()
		' On first setup the saved list holds only the unused index 0, so the matching loop does
		' nothing and every box stays unchecked.
		If m_bIsFirstSetup = True Then
			ReDim m_cCfAlarmDB(0)
			m_bIsFirstSetup = False
		ElseIf m_cDBAccess.DbOpen() = CfAlarmErr.E_NOERR Then
			' A load failure is reported, but the database is still closed and matching continues
			' over whatever m_cCfAlarmDB holds.
			If m_cDBAccess.LoadParameter(m_cCfAlarmDB) <> CfAlarmErr.E_NOERR Then
				Call GetLastError(errno, aryErrorParameter)
				MsgBox(GetProEasyMessage(errno, aryErrorParameter), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)
			End If
			m_cDBAccess.DbClose()
		Else
			' When the open fails, the method returns before matching, so the tree keeps its
			' current check states.
			Call GetLastError(errno, aryErrorParameter)
			MsgBox(GetProEasyMessage(errno, aryErrorParameter), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)
			Exit Sub
		End If

		' Stations are matched by name; a saved station the project no longer has is not shown.
		For loopDB = 1 To UBound(m_cCfAlarmDB)
			For loopNPX = 1 To UBound(m_cCfAlarmNPX)
				If m_cCfAlarmNPX(loopNPX).NodeName = m_cCfAlarmDB(loopDB).NodeName Then
					' The saved object takes the project's current node type and then replaces the
					' project entry, so CheckDBSaveData later writes into the loaded object.
					m_cCfAlarmDB(loopDB).NodeType = m_cCfAlarmNPX(loopNPX).NodeType
					m_cCfAlarmNPX(loopNPX) = m_cCfAlarmDB(loopDB)
					' Station nodes are at the root, so indexing the root collection by key finds
					' them.
					objTnode = treNodeList.Nodes(GetTreeViewNodeKey(m_cCfAlarmDB(loopDB).NodeName))
					objTnode.Checked = m_cCfAlarmDB(loopDB).Checked
					For objBlockCnt = constStartBlock To constEndBlock
						objTnode.Nodes(GetTreeViewNodeKey(m_cCfAlarmDB(loopDB).NodeName) & "|" & objBlockCnt).Checked = m_cCfAlarmDB(loopDB).Item(objBlockCnt)
					Next objBlockCnt
					' There is one sync checkbox for all stations, so the last matched station
					' decides its state.
					chkSync.Checked = m_cCfAlarmDB(loopDB).CheckSync
				End If
			Next
		Next
	End Sub

	'ツリービューのチェック状態を保存用ノード情報へ写す
	Private Sub CheckDBSaveData()
		Dim objCnt As Integer
		Dim objBlockCnt As Short
		Dim objTnode As System.Windows.Forms.TreeNode

		' Every station is written, checked or not, and each one receives the same sync value from
		' chkSync.
		For objCnt = 1 To UBound(m_cCfAlarmNPX)
			objTnode = treNodeList.Nodes(GetTreeViewNodeKey(m_cCfAlarmNPX(objCnt).NodeName))
			m_cCfAlarmNPX(objCnt).Checked = objTnode.Checked
			m_cCfAlarmNPX(objCnt).CheckSync = chkSync.Checked
			For objBlockCnt = constStartBlock To constEndBlock
				m_cCfAlarmNPX(objCnt).Item(objBlockCnt) = objTnode.Nodes(GetTreeViewNodeKey(m_cCfAlarmNPX(objCnt).NodeName) & "|" & objBlockCnt).Checked
			Next objBlockCnt
		Next
	End Sub

    'データベースへのアクセス情報をプロパティから取得
    Private Sub GetDBAccessProperty()

        With DbConnection
            m_strSQLServerName = .ServerName
            ' The list index is converted to Boolean: 0 gives False, any other index gives True.
            ' This reverses the mapping used in FormInitialize.
            m_bAttestation = .AttestationListIndex
            m_strUserName = .UserName
            m_strPassword = .Password
            m_strDatabaseName = .DatabaseName
            m_lngConnectionTime = .ConnectionTime
            m_intRetryCount = .RetryCount
            m_lngSQLTimeout = .SQLTimeout
        End With
    End Sub

	
	'データベースへのアクセス情報をメンバー変数に設定
	Private Sub SetDBAccessProperty()
		
		'未初期化ならば抜ける
		If m_cDBAccess Is Nothing Then Exit Sub
		
		' ActionId and the fixed table name are set on every call, so each open targets this
		' action's rows in A_CfAlarmUpload.
		With m_cDBAccess
			.SQLServerName = m_strSQLServerName
			.Attestation = m_bAttestation
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			.ActionId = m_strActionID
			.DBTableName = constCfAlarmTbl
			.SQLTimeout = m_lngSQLTimeout
		End With
	End Sub
	
	
	'OKボタンのクリックイベント
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim objErrorCode As Integer
		Dim objErrorMsg() As String
		
		'エラートラップを設定
		On Error GoTo ErrorHandler
		
		ReDim objErrorMsg(0)
		objErrorMsg(0) = ""
		
		' With no server name entered, the user sees a message and nothing is saved.
		If DbConnection.ServerName = vbNullString Then
			MsgBox(GetProEasyMessage(-1062205944, objErrorMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)
			Exit Sub
		End If
		
		' If the connection has not been verified since its last edit, OK in the question saves
		' anyway. Cancel leaves the form open and unchanged.
		If m_bDBConnectSuccess = False Then
			'以前に接続に成功していない場合
			Select Case MsgBox(My.Resources.str124, MsgBoxStyle.Question + MsgBoxStyle.OKCancel, Me.Text)
				Case MsgBoxResult.Ok
					m_bDBConnectSuccess = True
					
				Case MsgBoxResult.Cancel
					Exit Sub
					
			End Select
		End If

        'ノード間でデータをコピー
        Call CheckDBSaveData()
		
		'データベースへの接続に必要なプロパティをメンバー変数に設定する
		Call GetDBAccessProperty()
		
		'データベースアクセス用プロパティを設定する
		Call SetDBAccessProperty()
		
		'データベースへの接続状態をテスト
		If m_cDBAccess.DbOpen() <> 0 Then
			'エラー情報をセット
			Call GetLastError(objErrorCode, objErrorMsg)
			' A failed open shows the error and returns without saving, so the form stays visible.
			MsgBox(GetProEasyMessage(objErrorCode, objErrorMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)
			
			Exit Sub
		End If
		
		'メンバ変数の状態をDBへ保存
		If m_cDBAccess.SaveParameter(m_cCfAlarmNPX) Then
			' A nonzero (True) result from SaveParameter counts as failure: the error is shown,
			' the database is closed and the form stays open.
			Call GetLastError(objErrorCode, objErrorMsg)
			MsgBox(GetProEasyMessage(objErrorCode, objErrorMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)
			
			Call m_cDBAccess.DbClose()
			Exit Sub
		End If
		
		'データベースのクローズ
		Call m_cDBAccess.DbClose()
		
		'アクション初期設定されたデータをメンバー変数に記憶
		bProCfAlarmSheetResult = True
        ' The form is hidden, not closed, so the caller can still read bProCfAlarmSheetResult and
        ' the updated properties.
        Me.Hide()
        Exit Sub

' Run-time errors anywhere in the handler land here. The result flag keeps its previous value, and
' the database is closed only if the access object exists.
ErrorHandler:
        Dim strErrMsg() As String
        ReDim strErrMsg(0)
        strErrMsg(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, strErrMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)

        'データベースのクローズ
        If (Not m_cDBAccess Is Nothing) Then
            Call m_cDBAccess.DbClose()
        End If

	End Sub
	
	'キャンセルボタンのクリックイベント
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		'アクション初期設定をやり直したデータは破棄
		bProCfAlarmSheetResult = False
		' Only the flag is cleared. Member values already changed by a connection test are left as
		' they are.
		Me.Hide()
	End Sub
	
	'読み出し元選択チェックのイベント
	Private Sub treNodeList_AfterCheck(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs) Handles treNodeList.AfterCheck
		
		' Setting Checked from code raises AfterCheck with Action Unknown. That filter is what
		' stops SetParent and SetChiled from triggering this handler again.
		With eventArgs
			'マウス操作のみ
			If .Action <> System.Windows.Forms.TreeViewAction.ByMouse Then Exit Sub
			' 親項目処理
            SetParent(.Node)
			' 子項目処理
            SetChiled(.Node)
		End With
	End Sub
	
	' 親ノード処理
    Private Sub SetParent(ByRef n As System.Windows.Forms.TreeNode)
        Dim p As System.Windows.Forms.TreeNode
        Dim f As Boolean
        Dim t As System.Windows.Forms.TreeNode

        ' A parent ends up checked if any of its children is checked, and unchecked only when all
        ' are unchecked. For example, checking only block 3 checks its station; unchecking block 3
        ' then unchecks the station. The recursion stops at a root node, which has no parent.
        p = n.Parent
        ' 親が存在しない
        If p Is Nothing Then Exit Sub
        ' 指定ノードのチェック状態
        f = n.Checked
        ' 兄弟ノードの１番目のノード
        t = FirstSibling(n)
        ' すべての兄弟ノードでループ
        Do While Not t Is Nothing
            ' すべての子項目が false の時 false をセット
            f = (f Or t.Checked)
            t = t.NextNode
        Loop
        ' 親項目のチェック状態を変更
        p.Checked = f
        ' 親項目の処理
        Call SetParent(p)
    End Sub

    ' 子ノード処理
    Private Sub SetChiled(ByRef n As System.Windows.Forms.TreeNode)
        Dim c As System.Windows.Forms.TreeNode
        Dim t As System.Windows.Forms.TreeNode

        ' Every child, and recursively its descendants, takes n's state, so clicking a station
        ' checks or unchecks all of its blocks.
        c = n.FirstNode
        ' 子項目がない
        If c Is Nothing Then Exit Sub

        ' 兄弟ノードの１番目のノード
        t = FirstSibling(c)
        ' すべての兄弟ノードでループ
        Do While Not t Is Nothing
            ' 子項目のチェック状態を変更
            t.Checked = n.Checked
            ' 子項目の子項目の処理
            Call SetChiled(t)
            t = t.NextNode
        Loop
    End Sub

    ' 先頭兄弟ノード取得
    Private Function FirstSibling(ByVal t As System.Windows.Forms.TreeNode) As System.Windows.Forms.TreeNode
        Dim k As System.Windows.Forms.TreeNode

        ' Walks PrevNode back to the first sibling and returns it. The argument must not be
        ' Nothing.
        Do
            k = t
            t = t.PrevNode
        Loop While Not t Is Nothing

        FirstSibling = k
    End Function
	
	'--------------------------------------------------------------------------------
	'機能     : DbConnectionコントロールの接続ボタンクリックイベント
	'
	'return値 : なし
	'--------------------------------------------------------------------------------
	
    Private Sub DBConnection_ConnectionClick(ByVal eventSender As System.Object, ByVal eventArgs As DBConCtl.DBConnection.ConnectionClickEventArgs) Handles DbConnection.ConnectionClick
        Dim objErrorMsg() As String
        'エラートラップを設定する
        On Error GoTo Db_Connection_Click_Error

        ReDim objErrorMsg(0)
        objErrorMsg(0) = ""

        ' intResult 0 means the control's own test succeeded. Then the member and access-object
        ' settings are refreshed from the control. If a test DbOpen returns 0, it is closed and
        ' SetTreeViewNodeData reopens the database to reload saved checks into the tree. Because
        ' Load has already cleared IsFirstSetup, this reload reads from the database even on a
        ' first setup.
        With eventArgs
            '接続に成功...
            If .intResult = 0 Then
                'メッセージBOXオープン
                MsgBox(My.Resources.str121, MsgBoxStyle.Information + MsgBoxStyle.OKOnly, Me.Text)
                'Fucus設定
                cmdOK.Focus()
                'Databaseへの接続は成功している
                m_bDBConnectSuccess = True

                '指定したサーバが干渉するデータベースのオープン
                'データベースへの接続に必要なプロパティをメンバー変数に設定する
                Call GetDBAccessProperty()

                'データベースアクセス用プロパティを設定する
                Call SetDBAccessProperty()

                'データベースへの接続状態をテスト
                If m_cDBAccess.DbOpen() = False Then
                    'データベースのクローズ
                    Call m_cDBAccess.DbClose()

                    'ツリービューコントロール再セットアップ
                    Call SetTreeViewNodeData()
                End If

            Else '接続に失敗...
                'メッセージBOXオープン
                MsgBox(GetProEasyMessage(-1062205948, objErrorMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)
                'Fucus設定
                cmdCancel.Focus()
                'データベースへの接続はまだ一度も成功していない
                m_bDBConnectSuccess = False
            End If
        End With

        Exit Sub

' The error description is reported, and the access object is closed if it exists.
Db_Connection_Click_Error:
        ReDim objErrorMsg(0)
        objErrorMsg(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, objErrorMsg), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, Me.Text)
        'データベースのクローズ
        If (Not m_cDBAccess Is Nothing) Then
            Call m_cDBAccess.DbClose()
        End If

    End Sub
	
	'--------------------------------------------------------------------------------
	'機能     : DbConnectionコントロールの認証時イベント
	'
	'return値 : なし
	'
	'機能説明 : "DatabaseSetting.DatabaseNameChange" を
	'           イベントパススルーする
	'--------------------------------------------------------------------------------
	
	Private Sub DBConnection_AttestationChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.AttestationChange
		
		' Any change to authentication, password, server or user invalidates the earlier
		' successful connection test.
		m_bDBConnectSuccess = False
	End Sub
	
	'--------------------------------------------------------------------------------
	'機能     : DbConnectionコントロールのパスワード変更イベント
	'
	'return値 : なし
	'
	'機能説明 : "DatabaseSetting.PasswordChange" を
	'           イベントパススルーする
	'--------------------------------------------------------------------------------
	
	Private Sub DBConnection_PasswordChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.PasswordChange
		
		m_bDBConnectSuccess = False
	End Sub
	
	'--------------------------------------------------------------------------------
	'機能     : DbConnectionコントロールのサーバー名変更イベント
	'
	'return値 : なし
	'
	'機能説明 : "DatabaseSetting.ServerNameChange" を
	'           イベントパススルーする
	'--------------------------------------------------------------------------------
	
	Private Sub DBConnection_ServerNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.ServerNameChange
		
		m_bDBConnectSuccess = False
	End Sub
	
	'--------------------------------------------------------------------------------
	'機能     : DbConnectionコントロールのユーザー変更イベント
	'
	'return値 : なし
	'
	'機能説明 : "DatabaseSetting.UserNameChange" を
	'           イベントパススルーする
	'--------------------------------------------------------------------------------
	
	Private Sub DBConnection_UserNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.UserNameChange
		
		m_bDBConnectSuccess = False
	End Sub
	
	
	''' <summary>
	''' This property and the ones below are read by FormInitialize at load, so they must be set
	''' before the form is shown. The connection values are written back from the control when OK or
	''' a connection test runs.
	''' </summary>
	Public Property SQLServerName() As String
		Get
			SQLServerName = m_strSQLServerName
		End Get
		Set(ByVal value As String)
			m_strSQLServerName = value
		End Set
	End Property
	
	Public Property Attestation() As Boolean
		Get
			Attestation = m_bAttestation
		End Get
		Set(ByVal value As Boolean)
			m_bAttestation = value
		End Set
	End Property
	
	Public Property UserName() As String
		Get
			UserName = m_strUserName
		End Get
		Set(ByVal value As String)
			m_strUserName = value
		End Set
	End Property
	
	Public Property Password() As String
		Get
			Password = m_strPassword
		End Get
		Set(ByVal value As String)
			m_strPassword = value
		End Set
	End Property
	
	Public Property DatabaseName() As String
		Get
			DatabaseName = m_strDatabaseName
		End Get
		Set(ByVal value As String)
			m_strDatabaseName = value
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
	''' Never shown in the control; it reaches the database only through SetDBAccessProperty.
	''' </summary>
	Public Property ActionId() As String
		Get
			ActionId = m_strActionID
		End Get
		Set(ByVal Value As String)
			m_strActionID = Value
		End Set
	End Property
	
	''' <summary>
	''' Displayed in lblVersion at load.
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
	''' Cleared by SetTreeViewNodeData after the first tree fill, so reading it after load returns
	''' False.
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
