' Form for editing and saving per-station settings for collecting sampling data files from CF
' cards. On Load, the connection fields set by the caller are copied into the DbConnection
' control. Project stations from clsNPXInformation are built into a checkable tree, where AGP and
' WinGP stations get 64 group children, and the saved rows from A_CfSamplingDataUpload are laid
' over it through clsDBAccessSampling. On OK the form validates, copies the tree and controls into
' m_cCfSampleNPX, saves them with SaveParameter and hides with bProCfSampleSheetResult True.
' m_bDBConnectSuccess tracks whether the current connection fields are believed usable.
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmProCfSample
	Inherits System.Windows.Forms.Form

#Region "Upgrade Support "
	''' <summary>
	''' Single shared instance handed out by DefInstance; m_InitializingDefInstance is True only
	''' while the constructor runs inside the getter.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmProCfSample
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Creates a new form whenever none exists or the previous one was disposed, so callers always
	''' get a usable instance.
	''' </summary>
	Public Shared Property DefInstance() As frmProCfSample
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmProCfSample()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmProCfSample)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	
	'戻り値用
    Public bProCfSampleSheetResult As Boolean
	
	'背景色指定用
	ReadOnly constEnableBackColor As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window)
	''' <summary>
	''' The system colors as OLE values: the window background and the button face. The inactive
	''' border below matches the designer color of txtTableName.
	''' </summary>
	ReadOnly constDisableBackColor As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)
	
	''' <summary>
	''' Group numbers run from 1 to constEndBlock, so each AGP or WinGP station gets 64 child nodes
	''' and 64 Item flags.
	''' </summary>
	Const constStartBlock As Short = 1 'StartBlock
	Const constEndBlock As Short = 64 'EndBlock
	''' <summary>
	''' Table name handed to clsDBAccessSampling in SetDBAccessProperty for both loading and saving.
	''' </summary>
	Const constCfSampleTbl As String = "A_CfSamplingDataUpload" 'テーブル名
	
	'タイトルテキスト作成用
	Const FORM_CAPTION As Short = 101
	''' <summary>
	''' Resource string IDs passed to LoadResString when captions are set in FormInitialize.
	''' </summary>
	Const DATABASE_INFO_CAPTION As Short = 102
	Const TARGET_CAPTION As Short = 103
	Const OK_CAPTION As Short = 104
	Const CANCEL_CAPTION As Short = 105
	Const GROUP_CAPTION As Short = 106
	Const CREATE_TABLE_CAPTION As Short = 107
	Const DAY_CAPTION As Short = 108
	Const MONTH_CAPTION As Short = 109
	Const YEAR_CAPTION As Short = 110
	Const INIT_SYNC_CAPTION As Short = 111
	Const DELETE_FILE_CAPTION As Short = 112
	Const BEFORE_DAY_CAPTION As Short = 113
	Const NONE_CAPTION As Short = 114
	Const SPECIFIED_CAPTION As Short = 115
	Const INSERT_STRING_CAPTION As Short = 131
	
	'メッセージコード用
	Const CONNECT_SUCCESS_MSG As Short = 121
	''' <summary>
	''' Resource string IDs for the message boxes shown by cmdOK_Click and
	''' DBConnection_ConnectionClick.
	''' </summary>
	Const SQL_NON_CONNECT_MSG As Short = 124
	Const TABLENAME_ERROR_MSG As Short = 128
	Const TABLENAME_LONG_MSG As Short = 129
	Const TABLENAME_UNDERBAR_MSG As Short = 130
	
	''' <summary>
	''' Prefix of every tree node key, so a station key is "ProCfSample" followed by its node name.
	''' </summary>
	Const constActionName As String = "ProCfSample"
	
	'SaveParameterを呼ぶ場合の必要パラメータ
	Private m_strSQLServerName As String '接続サーバ名
	Private m_bAttestation As Boolean '認証方法
	Private m_strUserName As String
	Private m_strPassword As String
	Private m_strDatabaseName As String
	Private m_lngConnectionTime As Integer
	Private m_intRetryCount As Short
	Private m_strActionID As String
	Private m_strVersionInfo As String
	Private m_lngSQLTimeout As Integer
	''' <summary>
	''' When True, SetTreeViewNodeData skips the database read and then clears it.
	''' </summary>
	Private m_bIsFirstSetup As Boolean '初回呼び出し判定用
	''' <summary>
	''' True once the connection is considered usable; cleared by edits to server, user, password or
	''' authentication and by a failed connection test, which makes OK ask for confirmation.
	''' </summary>
	Private m_bDBConnectSuccess As Boolean
	
	''' <summary>
	''' Created in FormInitialize before SetTreeViewNodeData, which relies on it through
	''' SetDBAccessProperty.
	''' </summary>
	Private m_cDBAccess As clsDBAccessSampling 'DBアクセス
	
	'属性用配列
	Private m_cCfSampleDB() As clsNodeManagement
    ''' <summary>
    ''' Both arrays are used from index 1; slot 0 stays empty. m_cCfSampleNPX holds one entry per
    ''' tree station and is the array saved on OK.
    ''' </summary>
    Private m_cCfSampleNPX() As clsNodeManagement

    ''' <summary>
    ''' The Static flag lives once per form instance, so Activate is called again only on the first
    ''' activation.
    ''' </summary>
    Private Sub frmProCfSample_Activated(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
        Static Activated As Boolean

        If Not Activated Then
            Activated = True

            Call Me.Activate()
        End If

    End Sub

	Private Sub frmProCfSample_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		' Any error raised while initializing is shown as a message, and the form still loads.
		On Error GoTo ErrorHandler
		Call FormInitialize()
		Exit Sub
		
ErrorHandler: 
		Dim errMessage(0) As String
		errMessage(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, errMessage), MsgBoxStyle.Exclamation, Me.Text)
		
	End Sub


    ''' <summary>
    ''' Order matters: captions and connection fields come first, then the project stations, then
    ''' the tree, and last the saved data that sets its checks.
    ''' </summary>
    Private Sub FormInitialize()
        'キャプションの変更
        Me.Text = LoadResString(FORM_CAPTION) 'GP CFカード サンプリングデータファイル収集アクション
        fraDatabaseSetting.Text = LoadResString(DATABASE_INFO_CAPTION) 'データベース情報
        fraTarget.Text = LoadResString(TARGET_CAPTION) '読み出し元
        cmdOK.Text = LoadResString(OK_CAPTION) 'OK
        cmdCancel.Text = LoadResString(CANCEL_CAPTION) 'キャンセル
        chkSync.Text = LoadResString(INIT_SYNC_CAPTION) '初回起動時の同期化を行う
        chkCfFileDelete.Text = LoadResString(DELETE_FILE_CAPTION) 'CFカードのデータを削除する
        lblBeforeDay.Text = LoadResString(BEFORE_DAY_CAPTION) '日前
        fCreateTableUnit.Text = LoadResString(CREATE_TABLE_CAPTION) 'テーブル作成単位
        Option2(0).Text = LoadResString(DAY_CAPTION) '日
        Option2(1).Text = LoadResString(MONTH_CAPTION) '月
        Option2(2).Text = LoadResString(YEAR_CAPTION) '年
        Option2(3).Text = LoadResString(NONE_CAPTION) 'なし
        Option2(4).Text = LoadResString(SPECIFIED_CAPTION) '指定
        ' Ex Version Added.
        lblVersion.Text = m_strVersionInfo 'EXバージョン
        insertAsString.Text = LoadResString(INSERT_STRING_CAPTION) 'サンプリングデータを文字列として挿入する

        'データベース設定値取得
        With DbConnection
            .ServerName = m_strSQLServerName
            ' Authentication maps to the list index, with True as 1 and False as 0;
            ' GetDBAccessProperty reverses this with CBool.
            .AttestationListIndex = IIf(m_bAttestation, 1, 0)
            .UserName = m_strUserName
            .Password = m_strPassword
            .DatabaseName = m_strDatabaseName
            .ConnectionTime = m_lngConnectionTime
            .RetryCount = m_intRetryCount
            .SQLTimeout = m_lngSQLTimeout
        End With

        ' The day counter starts disabled; SetTreeViewNodeData may later check chkCfFileDelete,
        ' and its CheckStateChanged handler re-enables it.
        Call CFFileDeleteEnable(False) 'サンプリングファイル削除日指定の状態を初期化

        '階層状態をセット
        If LoadNPXNode() <> 0 Then 'NPX のノードをセットする
            ' On failure the array is reset to a single empty slot so that UBound is 0 and the
            ' tree loops below run zero times.
            ReDim m_cCfSampleNPX(0)
        End If

        'クラス初期化
        m_cDBAccess = New clsDBAccessSampling

        ' The tree is rebuilt from scratch, so keys added by AddTreeViewNode cannot collide with
        ' earlier ones.
        Call treNodeList.Nodes.Clear() 'ノードクリア
        Call AddTreeViewNode()

        'テーブルからのセット
        Call SetTreeViewNodeData()

        ' The stored connection is assumed usable until one of its fields is edited.
        m_bDBConnectSuccess = True

        'フォームを前面に表示する
        Call BringToFront()

    End Sub

	''' <summary>
	''' Returns 0 after copying every station whose NodeType is not unknown into m_cCfSampleNPX from
	''' index 1, or -1 when GetInformation fails, leaving the array untouched.
	''' </summary>
	Private Function LoadNPXNode() As Short
		Dim cNPXInfo As clsNPXInformation
		Dim nodeInfos() As clsNodeInformation
		Dim nodeAdd As _INPXNode
		Dim i As Integer
        Dim cnt As Short

		cNPXInfo = New clsNPXInformation
		If cNPXInfo.GetInformation <> 0 Then
			LoadNPXNode = -1
		Else
			' Source entries are read from index 1, so index 0 of the returned array is never
			' looked at.
			nodeInfos = CType(VB6.CopyArray(cNPXInfo.GetNodeInfos), clsNodeInformation())
			ReDim m_cCfSampleNPX(0)
			For i = 1 To UBound(nodeInfos)
				nodeAdd = nodeInfos(i)
				' Unknown node types are skipped, so cnt can stay below UBound(nodeInfos) and the
				' array grows by one per kept station.
				If nodeInfos(i).NodeType <> enumNodeType.unknown Then
					cnt = cnt + 1
					ReDim Preserve m_cCfSampleNPX(cnt)
					m_cCfSampleNPX(cnt) = New clsNodeManagement
                    m_cCfSampleNPX(cnt).NodeName = nodeAdd.DisplayString
					m_cCfSampleNPX(cnt).NodeType = nodeInfos(i).NodeType
				End If
			Next 
			LoadNPXNode = 0
		End If
	End Function

	''' <summary>
	''' Adds one root node per station and, for AGP and WinGP types, 64 child group nodes. Example:
	''' station "PLC1" gets key "ProCfSamplePLC1" and group 5 gets key "ProCfSamplePLC1|05" with the
	''' group caption followed by 5.
	''' </summary>
	Private Sub AddTreeViewNode()
		Dim i As Integer
		Dim j As Short
		Dim n As MSComctlLib.Node
		
		For i = 1 To UBound(m_cCfSampleNPX)
			With treNodeList
				.LineStyle = MSComctlLib.TreeLineStyleConstants.tvwRootLines
				.Checkboxes = True
				n = .Nodes.Add(, , GetTreeViewNodeKey(m_cCfSampleNPX(i).NodeName), m_cCfSampleNPX(i).NodeName)
				If m_cCfSampleNPX(i).NodeType = enumNodeType.AGP Or m_cCfSampleNPX(i).NodeType = enumNodeType.WinGP Then
					j = 1
					' The two-digit suffix comes from Right("0" & j, 2): j = 5 gives "05" and j =
					' 64 gives "64". SetTreeViewNodeData and CheckDBSaveData rebuild the same keys
					' to find these nodes.
					While j <= constEndBlock
					    '文字列結合によりキーを作成
					    n = .Nodes.Add((GetTreeViewNodeKey(m_cCfSampleNPX(i).NodeName)), MSComctlLib.TreeRelationshipConstants.tvwChild, ((GetTreeViewNodeKey(m_cCfSampleNPX(i).NodeName)) & "|" & Strings.Right("0" & CStr(j), 2)), LoadResString(GROUP_CAPTION) & j) 'Group
						j = j + 1
					End While
				End If
			End With
		Next 
	End Sub
	
	''' <summary>
	''' Station key used by every tree lookup; node names must be unique per tree, because Nodes.Add
	''' is keyed by this string.
	''' </summary>
	Private Function GetTreeViewNodeKey(ByVal NodeName As String) As String
		'キーの生成
		GetTreeViewNodeKey = constActionName & NodeName
	End Function

	''' <summary>
	''' Reads the saved settings (none on first setup) and shows them: station and group checks,
	''' the sync, delete and insert-as-string checks, the table unit. A saved station that the NPX
	''' project no longer lists is added to the tree in red.
	''' </summary>
	Private Sub SetTreeViewNodeData()
		Dim errno As Integer
		Dim aryErrorParameter(0) As String
		Dim i, k As Integer
		Dim g As Short
		Dim sKey As String
		Dim n As MSComctlLib.Node

		' Pushes the current connection fields to m_cDBAccess before any open.
		Call SetDBAccessProperty()
		' On the first setup there is nothing saved, so the DB array is left empty and the flag is
		' cleared so later calls do read the table.
		If IsFirstSetup Then
			ReDim m_cCfSampleDB(0)
			IsFirstSetup = False
		ElseIf m_cDBAccess.DbOpen() = 0 Then
			' A failed load is reported, but the connection is still closed and the loop below
			' runs over whatever m_cCfSampleDB holds.
			If m_cDBAccess.LoadParameter(m_cCfSampleDB) <> 0 Then
				Call GetLastError(errno, aryErrorParameter)
				MsgBox(GetProEasyMessage(errno, aryErrorParameter), MsgBoxStyle.Exclamation, Me.Text)
			End If
			m_cDBAccess.DbClose()
		Else
			' When the database cannot be opened, the tree keeps only the project stations with no
			' checks set.
			Call GetLastError(errno, aryErrorParameter)
			MsgBox(GetProEasyMessage(errno, aryErrorParameter), MsgBoxStyle.Exclamation, Me.Text)
			Exit Sub
		End If

		For i = 1 To UBound(m_cCfSampleDB)
			With m_cCfSampleDB(i)
				sKey = GetTreeViewNodeKey(.NodeName)
				k = 0
				' Finds the project station with the same name; if several match, the last one
				' wins. k stays 0 when the saved station is not in the project.
				For j As Integer = 1 To UBound(m_cCfSampleNPX)
					If m_cCfSampleNPX(j).NodeName = .NodeName Then k = j
				Next
				If k = 0 Then
					n = treNodeList.Nodes.Add(, , sKey, .NodeName)
					n.ForeColor = System.Convert.ToUInt32(ColorTranslator.ToOle(Color.Red))
					' Makes room for the extra station so that CheckDBSaveData also writes it back
					' on OK.
					ReDim Preserve m_cCfSampleNPX(UBound(m_cCfSampleNPX) + 1)
					k = UBound(m_cCfSampleNPX)
					If .NodeType = enumNodeType.AGP Or .NodeType = enumNodeType.WinGP Then
						For g = 1 To constEndBlock
							treNodeList.Nodes.Add(sKey, MSComctlLib.TreeRelationshipConstants.tvwChild, sKey & "|" & Strings.Right("0" & CStr(g), 2), LoadResString(GROUP_CAPTION) & g)
						Next
					End If
				End If
				' The saved entry replaces the project entry, so its checks, groups and table
				' settings are what OK later copies into and saves.
				m_cCfSampleNPX(k) = m_cCfSampleDB(i)
				' Station and group checks come from the saved entry; group g is read from Item(g)
				' under key suffix "|01" to "|64".
				treNodeList.Nodes(sKey).Checked = .Checked
				If .NodeType = enumNodeType.AGP Or .NodeType = enumNodeType.WinGP Then
					For g = 1 To constEndBlock
						treNodeList.Nodes(sKey & "|" & Strings.Right("0" & CStr(g), 2)).Checked = .Item(g)
					Next
				End If
				' These settings are stored on every station, so with several saved stations the
				' values shown are those of the last one.
				chkSync.Checked = .CheckSync
				chkCfFileDelete.Checked = .CheckDelCfFile
				NumUdDelDay.Value = .DelBeforeDay
				insertAsString.Checked = .CheckInsertType
				txtTableName.Text = .TableName
				' TableUnit is expected to be one of D, M, Y, N or S; for example "M" gives InStr
				' = 2 and checks Option2(1).
				Option2(InStr("DMYNS", .TableUnit) - 1).Checked = True
			End With
		Next
	End Sub

	''' <summary>
	''' Copies the tree's station and group checks and the other settings into m_cCfSampleNPX, the
	''' array SaveParameter writes.
	''' </summary>
	Private Sub CheckDBSaveData()
		' Every station, red ones included, receives the same sync, delete, days, insert-type,
		' table-unit and table-name values.
		Dim i As Integer
		Dim g As Short
		Dim sKey As String

		For i = 1 To UBound(m_cCfSampleNPX)
			With m_cCfSampleNPX(i)
				sKey = GetTreeViewNodeKey(.NodeName)
				' Reads the checks back under the same keys built by AddTreeViewNode and
				' SetTreeViewNodeData.
				.Checked = treNodeList.Nodes(sKey).Checked
				If .NodeType = enumNodeType.AGP Or .NodeType = enumNodeType.WinGP Then
					For g = 1 To constEndBlock
						.Item(g) = treNodeList.Nodes(sKey & "|" & Strings.Right("0" & CStr(g), 2)).Checked
					Next
				End If
				.CheckSync = chkSync.Checked
				.CheckDelCfFile = chkCfFileDelete.Checked
				.DelBeforeDay = NumUdDelDay.Value
				.CheckInsertType = insertAsString.Checked
				' Maps the selected option to its letter; for example Option2(2) gives
				' Mid("DMYNS", 3, 1) = "Y". If none is checked, TableUnit keeps its previous
				' value.
				For g = 0 To 4
					If Option2(g).Checked Then .TableUnit = Mid("DMYNS", g + 1, 1)
				Next
				.TableName = txtTableName.Text
			End With
		Next
	End Sub

	''' <summary>
	''' Copies what the user entered in the connection control into the fields, so the form's
	''' properties return the edited values after OK.
	''' </summary>
	Private Sub GetDBAccessProperty()
		'DBAccess用のプロパティを取得
		With DbConnection
			m_strSQLServerName = .ServerName
			m_bAttestation = CBool(.AttestationListIndex)
			m_strUserName = .UserName
			m_strPassword = .Password
			m_strDatabaseName = .DatabaseName
			m_lngConnectionTime = .ConnectionTime
			m_intRetryCount = .RetryCount
			m_lngSQLTimeout = .SQLTimeout
		End With
	End Sub
	
	''' <summary>
	''' Does nothing until m_cDBAccess exists; ActionId and the fixed table name go along with the
	''' connection fields.
	''' </summary>
	Private Sub SetDBAccessProperty()
		'DBAccess用のプロパティを設定
		If m_cDBAccess Is Nothing Then Exit Sub
		With m_cDBAccess
			.SQLServerName = m_strSQLServerName
			.Attestation = m_bAttestation
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			.SQLTimeout = m_lngSQLTimeout
			.ActionId = m_strActionID
			.DBTableName = constCfSampleTbl
		End With
	End Sub

    ''' <summary>
    ''' Enables the day counter and moves focus to it when deletion is turned on, and disables it
    ''' otherwise.
    ''' </summary>
    Private Sub chkCfFileDelete_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCfFileDelete.CheckStateChanged
        Dim IsEnable As Boolean
        On Error GoTo ErrorHandler_

        If chkCfFileDelete.CheckState = System.Windows.Forms.CheckState.Checked Then
            IsEnable = True
            Call CFFileDeleteEnable(IsEnable)
            NumUdDelDay.Focus()
        Else
            IsEnable = False
            Call CFFileDeleteEnable(IsEnable)
        End If

        Exit Sub

ErrorHandler_:
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Checks run in order (table name in specified mode, delete days, server name, connection
    ''' state), and any failure returns without saving or closing.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim ret As Short
        Dim errorMessage(0) As String
        Dim errorCode As Integer

        '必須入力チェック

        If Option2(4).Checked Then
            ' ValidateTableName's codes -1, -2 and -3 each map to one message; any other value
            ' lets the save go ahead.
            ret = modCommonFunction.ValidateTableName((txtTableName.Text))
            If ret = -1 Then
                MsgBox(LoadResString(TABLENAME_ERROR_MSG), MsgBoxStyle.OKOnly, Me.Text) 'テーブル名には "].[ が含まれている"
                Exit Sub
            End If
            If ret = -2 Then
                MsgBox(LoadResString(TABLENAME_LONG_MSG), MsgBoxStyle.OKOnly, Me.Text) 'テーブル名は 85 文字以内でなければなりません。
                Exit Sub
            End If
            If ret = -3 Then
                MsgBox(LoadResString(TABLENAME_UNDERBAR_MSG), MsgBoxStyle.OKOnly, Me.Text) 'テーブル名先頭に不正な文字が含まれています。
                Exit Sub
            End If
        End If

        ' Errors after this point are reported and the connection is closed in the handler below.
        On Error GoTo ErrorHandler_

        '削除日数が数値でかつ空でないかチェック
        errorCode = CheckDelBeforeDay()
        ' errorMessage stays a one-element array with an empty slot when passed as message
        ' parameters.
        If errorCode <> 0 Then
            MsgBox(GetProEasyMessage(errorCode, errorMessage), MsgBoxStyle.Exclamation, Me.Text)
            NumUdDelDay.Focus()
            Exit Sub
        End If

        ' Saving is refused while no server name is set in the connection control.
        If DbConnection.ServerName = vbNullString Then
            MsgBox(GetProEasyMessage(-1062205944, errorMessage), MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        ' After a connection field changes, the user must confirm; choosing OK marks the
        ' connection as accepted and continues.
        If Not m_bDBConnectSuccess Then
            Select Case MsgBox(LoadResString(SQL_NON_CONNECT_MSG), MsgBoxStyle.OKCancel + MsgBoxStyle.Question, Me.Text)
                Case MsgBoxResult.OK
                    m_bDBConnectSuccess = True
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        End If

        '送信ノードリストの作成
        Call CheckDBSaveData()

        'データベース接続
        Call GetDBAccessProperty()
        Call SetDBAccessProperty()

        ' The connection is opened with the values just copied from the control; a save failure is
        ' reported, the connection is closed and the form stays open.
        If m_cDBAccess.DbOpen() = 0 Then
            'データ挿入処理
            If m_cDBAccess.SaveParameter(Me.m_cCfSampleNPX) <> 0 Then
                Call GetLastError(errorCode, errorMessage)
                MsgBox(GetProEasyMessage(errorCode, errorMessage), MsgBoxStyle.Exclamation, Me.Text)
                Call m_cDBAccess.DbClose()
                Exit Sub
            End If
            Call m_cDBAccess.DbClose()
        Else
            Call GetLastError(errorCode, errorMessage)
            MsgBox(GetProEasyMessage(errorCode, errorMessage), MsgBoxStyle.Exclamation, Me.Text)
            Exit Sub
        End If

        '終了処理
        bProCfSampleSheetResult = True
        ' The form is hidden rather than closed, so the caller can still read
        ' bProCfSampleSheetResult and the connection properties.
        Me.Hide()

        Exit Sub

ErrorHandler_:
        ReDim errorMessage(0)
        errorMessage(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, errorMessage), MsgBoxStyle.Exclamation, Me.Text)
        If Not m_cDBAccess Is Nothing Then Call m_cDBAccess.DbClose()

    End Sub

    ''' <summary>
    ''' intResult 0 means the connection test in the control succeeded.
    ''' </summary>
    Private Sub DBConnection_ConnectionClick(ByVal eventSender As System.Object, ByVal eventArgs As DBConCtl.DBConnection.ConnectionClickEventArgs) Handles DbConnection.ConnectionClick
        On Error GoTo ErrorHandler_

        Dim errMessage(0) As String

        ' On success OK is enabled, except in specified-table mode with an empty name, which
        ' matches CheckTableNameLen.
        If eventArgs.intResult = 0 Then
            '成功だった場合にのみ、テーブルデータをNode-Checkプロパティにセットする
            MsgBox(LoadResString(CONNECT_SUCCESS_MSG), MsgBoxStyle.Information, Me.Text) 'サーバーへの接続が完了しました。
            'OK通常時活性化
            If Option2(4).Checked And Len(txtTableName.Text) = 0 Then
            Else
                cmdOK.Enabled = True
                cmdOK.Focus()
            End If
            m_bDBConnectSuccess = True
            ' Copies the tested values into the fields and m_cDBAccess, then reloads saved
            ' settings into the tree when an open succeeds.
            Call GetDBAccessProperty()
            Call SetDBAccessProperty()
            ' The tree is refreshed whenever DbOpen succeeded.
            If m_cDBAccess.DbOpen() = 0 Then
                Call m_cDBAccess.DbClose()

                'テーブルからのセット
                Call SetTreeViewNodeData()
            End If
        Else
            ' On failure, focus moves to Cancel and OK will ask for confirmation until a later
            ' test succeeds.
            MsgBox(GetProEasyMessage(-1062205948, errMessage), MsgBoxStyle.Exclamation, Me.Text)
            cmdCancel.Focus()
            m_bDBConnectSuccess = False
        End If
        Exit Sub

ErrorHandler_:
        ReDim errMessage(0)
        errMessage(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, errMessage), MsgBoxStyle.Exclamation, Me.Text)
        If Not m_cDBAccess Is Nothing Then Call m_cDBAccess.DbClose()

    End Sub

    ''' <summary>
    ''' Editing authentication, password, server or user name marks the connection as unconfirmed.
    ''' </summary>
    Private Sub DBConnection_AttestationChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.AttestationChange
        m_bDBConnectSuccess = False
    End Sub

    Private Sub DBConnection_PasswordChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.PasswordChange
        m_bDBConnectSuccess = False
    End Sub

    Private Sub DBConnection_ServerNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.ServerNameChange
        m_bDBConnectSuccess = False
    End Sub

    Private Sub DBConnection_UserNameChange(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DbConnection.UserNameChange
        m_bDBConnectSuccess = False
    End Sub

    ''' <summary>
    ''' Value is only read, never changed; the back colors are converted back from the OLE values
    ''' stored in the constants.
    ''' </summary>
    Private Sub CFFileDeleteEnable(ByRef Value As Boolean)
        'サンプリングファイル削除日指定の状態を設定
        '　Value => CheckBox の値

        NumUdDelDay.Enabled = Value
        If Value Then
            NumUdDelDay.BackColor = ColorTranslator.FromOle(constEnableBackColor)
        Else
            NumUdDelDay.BackColor = ColorTranslator.FromOle(constDisableBackColor)
        End If

    End Sub

    ''' <summary>
    ''' Returns 0 when deletion is off or the day text is valid, and otherwise a message code for
    ''' GetProEasyMessage.
    ''' </summary>
    Private Function CheckDelBeforeDay() As Integer
        'サンプリングファイル削除日数の入力値チェック関数
        '　戻り値 : 0              = チェックOK
        '         : 0以外の値      = チェックNG


        CheckDelBeforeDay = 0

        'チェックボックスが ON であるならば実行
        If chkCfFileDelete.CheckState = System.Windows.Forms.CheckState.Checked Then

            '何もセットされていなかったら
            If Len(NumUdDelDay.Text) = 0 Then

                ' Empty text is rejected first, then any decimal point, then non-numeric text.
                CheckDelBeforeDay = -1062205934

            Else
                '小数点を含んでいたら
                If InStr(NumUdDelDay.Text, ".") <> 0 Then

                    CheckDelBeforeDay = -1062205937

                ElseIf Not IsNumeric(NumUdDelDay.Text) Then
                    '数値以外だったら
                    CheckDelBeforeDay = -1062205933

                Else
                    Dim i As Short
                    Dim charCode As Short
                    ' Text that IsNumeric accepts can still hold non-digits: "1e2" passes
                    ' IsNumeric, but 'e' (code 101) lies outside 48 to 57, and "-3" fails on '-'
                    ' (45).
                    For i = 1 To Len(NumUdDelDay.Text)
                        charCode = Asc(Mid(NumUdDelDay.Text, i, 1))
                        If charCode < 48 Or 57 < charCode Then
                            CheckDelBeforeDay = -1062205933
                            Exit For
                        End If
                    Next

                End If
            End If

        End If

    End Function

    ''' <summary>
    ''' A False result tells the caller nothing was saved; the form is hidden, not closed.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        bProCfSampleSheetResult = False

        Me.Hide()

    End Sub

    Private Sub Option2_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option2.CheckedChanged
        ' CheckedChanged also fires for the button being unchecked, so only the newly checked one
        ' updates the table name state.
        If CBool(eventSender.Checked) Then
            Dim Index As Short = Option2.GetIndex(eventSender)
            SetTableNameState()
        End If
    End Sub

    ''' <summary>
    ''' Re-evaluates the table name state after arrow keys move the selection.
    ''' </summary>
    Private Sub Option2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Option2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = Option2.GetIndex(eventSender)
        SetTableNameState()
    End Sub

    Private Sub treNodeList_NodeCheck(ByVal eventSender As System.Object, ByVal eventArgs As AxMSComctlLib.ITreeViewEvents_NodeCheckEvent) Handles treNodeList.NodeCheck
        ' Parent state is updated first from the clicked node and its siblings, then the clicked
        ' node's state is pushed down to all its descendants.
        Call SetParent(eventArgs.Node)
        Call SetChiled(eventArgs.Node)
    End Sub

    ''' <summary>
    ''' Sets each ancestor to checked when any of its children is checked, climbing recursively to
    ''' the root. Example: checking group 3 alone checks its station; unchecking it while all other
    ''' groups are unchecked unchecks the station.
    ''' </summary>
    Private Sub SetParent(ByRef n As MSComctlLib.Node)
        Dim p As MSComctlLib.Node
        Dim s As MSComctlLib.Node
        Dim isChk As Boolean
        'チェックが親ノードに対して波及する
        '*親ノードの子の順序が
        '1        '子
        '   |     |
        '2    3    '兄弟１
        '     |    |
        '     4    '兄弟２
        '          |
        '          5
        '=>2をOn/Off した場合、3をOR演算する
        'Onの場合は全体がOn(そのため扱い上は問題ない)
        'Offの場合、3と一致する(ノードは2,3なのでAND演算する必要がない)
        p = n.Parent
        If p Is Nothing Then
            Exit Sub
        End If

        '兄弟ノードの状態確認
        isChk = n.Checked
        ' The sibling walk starts from FirstSibling, so it includes n itself and every other child
        ' of p.
        s = n.FirstSibling
        Do While (Not s Is Nothing)
            isChk = (isChk Or s.Checked)
            s = s.Next
        Loop

        p.Checked = isChk
        Call SetParent(p)
    End Sub

    ''' <summary>
    ''' Gives every descendant of n the same checked state, depth-first. Example: checking a station
    ''' checks all 64 of its groups.
    ''' </summary>
    Private Sub SetChiled(ByRef n As MSComctlLib.Node)
        '親がチェック状態であれば子ノードも全てチェック状態にする
        Dim c As MSComctlLib.Node
        Dim s As MSComctlLib.Node
        c = n.Child
        If c Is Nothing Then
            Exit Sub
        End If
        s = c.FirstSibling
        Do While Not (s Is Nothing)
            s.Checked = n.Checked
            Call SetChiled(s)
            s = s.Next
        Loop
    End Sub

    ''' <summary>
    ''' Options 0 to 3 use a generated table name, so the text box is disabled and OK enabled.
    ''' Option 4 needs a name, so OK then depends on the text length.
    ''' </summary>
    Private Sub SetTableNameState()
        If Option2(0).Checked Or Option2(1).Checked Or Option2(2).Checked Or Option2(3).Checked Then
            txtTableName.Enabled = False
            txtTableName.BackColor = ColorTranslator.FromOle(System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.InactiveBorder))
            cmdOK.Enabled = True

        ElseIf Option2(4).Checked Then
            txtTableName.Enabled = True
            txtTableName.BackColor = ColorTranslator.FromOle(constEnableBackColor)
            Call CheckTableNameLen()

        Else
            ' With no option checked, the form behaves as in the non-specified modes.
            txtTableName.Enabled = False
            txtTableName.BackColor = ColorTranslator.FromOle(System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.InactiveBorder))
            cmdOK.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The connection properties must be set before the form loads, because FormInitialize copies
    ''' them into DbConnection; after OK they return the values the user edited.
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
    ''' Shown in lblVersion during FormInitialize, so it also must be set before Load.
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
    ''' Set to True by the caller when nothing has been saved yet; SetTreeViewNodeData clears it
    ''' after skipping the database read.
    ''' </summary>
    Public Property IsFirstSetup() As Boolean
        Get
            IsFirstSetup = m_bIsFirstSetup
        End Get
        Set(ByVal Value As Boolean)
            m_bIsFirstSetup = Value
        End Set
    End Property

    ''' <summary>
    ''' Recomputes the OK button state when focus leaves and after each key release.
    ''' </summary>
    Private Sub txtTableName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTableName.Leave
        'フォーカスを外した時
        Call CheckTableNameLen()
    End Sub

    Private Sub txtTableName_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtTableName.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Call CheckTableNameLen()
    End Sub

    ''' <summary>
    ''' An empty table name disables OK. Callers invoke this only in specified mode or from the text
    ''' box, which is enabled only in that mode.
    ''' </summary>
    Private Sub CheckTableNameLen()
        'テーブル名が何も入力されていない場合はボタンを使用不可にする
        If Len(txtTableName.Text) = 0 Then
            cmdOK.Enabled = False
        Else
            cmdOK.Enabled = True
        End If
    End Sub


End Class
