Option Strict Off
Option Explicit On
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' Finds the alarm files on each checked node's CF card that are new or changed since the last run,
''' and loads them into the database. GetCfNodeInfo checks that the card is present. For node types
''' 1 and 3 it asks for the divided-file count and sends the node to GetAlarm_AGP when that count is
''' non-zero, otherwise to GetAlarm_GP; node type 2 always goes to GetAlarm_GP. Each collector has
''' the card write its file list into a per-action folder, reads the saved and the current list
''' block by block with ReadCfFileListData or its _AGP twin, compares them with DiffCfFile, and
''' passes the differences to WriteDB_CfFile, which copies each file to a CSV and saves it through
''' modDbAccess. After all blocks the current list replaces the saved one, and the old records of
''' files that failed are written back into it so the next run finds them changed again. Throughout,
''' the first non-zero status is the one returned, while later failures are only logged.
''' </summary>
Module modCfAction

	'メモリカードブロック開始定数
	Private Const constStartBlock As Short = 1
	'メモリカードブロック終了定数
	Private Const constEndBlock As Short = 8
	'CFカードのファイルリストファイルのディレクトリ名定数
	Private Const DF_CfFileListFolder As String = "CfAlarm"
	''' <summary>
	''' Name of the card folder whose list is requested and from which WriteDB_CfFile copies.
	''' IsCollectTargetFolder also compares folder names against it, and its five characters are
	''' what the Len 5 and Left 5 tests there rely on.
	''' </summary>
	Private Const DF_CFFolderName As String = "ALARM"
	'Windows判定用定数
	Private Const strSystemDrive As String = "C:\"
	''' <summary>
	''' Joined straight after the common application data folder and followed by
	''' DF_CfFileListFolder, an underscore and the action id, which gives the per-action list folder
	''' used when the program path contains the system drive.
	''' </summary>
	Private Const strTemporaryDataPath As String = "\Peltetro\Pro-Server EX\content\ProCfAlarm\"

    ''' <summary>
    ''' FAT date and time are 16-bit values, hence the Short parameters.
    ''' </summary>
    Public Declare Function DosDateTimeToFileTime Lib "kernel32.dll" (ByVal wFatDate As Short, ByVal wFatTime As Short, ByRef lpFileTime As FILETIME) As Integer
    ''' <summary>
    ''' Returns -1, 0 or 1; callers test only zero against non-zero.
    ''' </summary>
    Public Declare Function CompareFileTime Lib "kernel32.dll" (ByRef lpFileTime1 As FILETIME, ByRef lpFileTime2 As FILETIME) As Integer


	''' <summary>
	''' One record of a card file list. Each VBFixedArray bound is an upper bound, so the record is
	''' 9+4+3+4+9+3 = 32 bytes, and a list file must be a whole multiple of that.
	''' </summary>
	Public Structure tp_CfFileList
		''' <summary>
		''' Nine bytes of name text. GetCfFileName trims it and joins it to the extension to form
		''' the key used in every collection of this module.
		''' </summary>
		<VBFixedArray(8)> Public bFileName() As Byte
		''' <summary>
		''' Four bytes of extension text. Unlike the name, it is used untrimmed, so any padding it
		''' holds counts toward the 11-character length that CheckCfBlockNo requires.
		''' </summary>
		<VBFixedArray(3)> Public bExt() As Byte
		<VBFixedArray(2)> Public bDummy() As Byte
		''' <summary>
		''' Compared with the saved size in DiffCfFile. A change in size alone is enough to make the
		''' file a load target, even when the timestamp is the same.
		''' </summary>
		Public dwFileSize As Integer
		''' <summary>
		''' Nine bytes of hex text. GetCfFileTime reads bytes 0 to 7, and ReadCfFileListData
		''' replaces the whole array in OldFileListData with m_OldFileTimeStamp.
		''' </summary>
		<VBFixedArray(8)> Public bFileTimeStamp() As Byte
		<VBFixedArray(2)> Public bDummy2() As Byte

		''' <summary>
		''' Call this before use. The arrays start as Nothing, and the ReDim bounds must equal the
		''' VBFixedArray bounds so every record keeps the same length.
		''' </summary>
		Public Sub Initialize()
			ReDim bFileName(8)
			ReDim bExt(3)
			ReDim bDummy(2)
			ReDim bFileTimeStamp(8)
			ReDim bDummy2(2)

		End Sub
	End Structure

	''' <summary>
	''' Extended record with a 261-byte folder name: 9+4+3+4+9+261+2 = 292 bytes. The two lengths
	''' differ, which lets each reader recognise a list saved in the other format.
	''' </summary>
	Public Structure tp_CfFileListAGP
		<VBFixedArray(8)> Public bFileName() As Byte
		<VBFixedArray(3)> Public bExt() As Byte
		<VBFixedArray(2)> Public bDummy() As Byte
		Public dwFileSize As Integer
		<VBFixedArray(8)> Public bFileTimeStamp() As Byte
		''' <summary>
		''' An upper bound of 260 gives 261 bytes. ReadCfFileListData_AGP trims this text into
		''' FolderName, which WriteDB_CfFile_AGP uses both to choose the folder to copy from and to
		''' ask IsCollectTargetFolder whether to load the file.
		''' </summary>
		<VBFixedArray(260)> Public bFolderName() As Byte
		<VBFixedArray(1)> Public bDummy2() As Byte

		''' <summary>
		''' Same rule as tp_CfFileList.Initialize. Each ReDim bound, including bFolderName(260), has
		''' to match its VBFixedArray bound, or the record length used for the size checks and for
		''' Random-mode access changes.
		''' </summary>
		Public Sub Initialize()
			ReDim bFileName(8)
			ReDim bExt(3)
			ReDim bDummy(2)
			ReDim bFileTimeStamp(8)
			ReDim bFolderName(260)
			ReDim bDummy2(1)

		End Sub

	End Structure

	''' <summary>
	''' Win32 FILETIME layout, a 64-bit count split into low and high 32-bit halves. It is passed
	''' ByRef to the two kernel32 declarations above and stored on each list entry as TimeStamp.
	''' </summary>
	Public Structure FILETIME
		Dim dwLowDateTime As Integer
		Dim dwHighDateTime As Integer
	End Structure

	Public Structure SYSTEMTIME
		Dim wYear As Short
		Dim wMonth As Short
		Dim wDayOfWeek As Short
		Dim wDay As Short
		Dim wHour As Short
		Dim wMinute As Short
		Dim wSecond As Short
		Dim wMilliseconds As Short
	End Structure
	''' <summary>
	''' Nine bytes, the same size as bFileTimeStamp. ReadCfFileListData copies it into every entry's
	''' OldFileListData, so SetOldFileTimeStamp must run before any list is read.
	''' </summary>
	Private m_OldFileTimeStamp(8) As Byte
	''' <summary>
	''' Writes the same nine fixed bytes on every call, the last one zero. Calling it again
	''' therefore changes nothing, and GetCfFileTime never reads byte 8.
	''' </summary>
	Public Sub SetOldFileTimeStamp()
		'内部変数にセットする
		Dim i As Integer
		m_OldFileTimeStamp(0) = 48
		m_OldFileTimeStamp(1) = 48
		m_OldFileTimeStamp(2) = 48
		m_OldFileTimeStamp(3) = 48
		m_OldFileTimeStamp(4) = 48
		m_OldFileTimeStamp(5) = 48
		m_OldFileTimeStamp(6) = 50
		m_OldFileTimeStamp(7) = 49
		m_OldFileTimeStamp(8) = &H0
	End Sub

    '//################################################################################
    '//機能　: CF内のアラームファイル情報を収集し、ファイルリストに格納する
    '//　　　　処理終了後、DB登録処理を行う
    '//戻り値:0:成功、0以外は失敗（エラーコード）
    '//################################################################################
	Public Function GetCfNodeInfo(ByRef cNode As clsNodeManagement, ByRef ActionId As String, ByRef sActionName As String, ByRef objDBAccessAlarmHistory As clsDBAccessAlarmHistory, ByRef modDbAccess As modDbAccess) As Integer

		' First holds the result of the card check, and later the result of whichever collector
		' runs for the node.
		Dim lFuncStatus As Integer
		' Filled ByRef by EasyGetCfDivFileCount as a signed 16-bit value. It is turned into the
		' unsigned lDivFileCount below.
		Dim nTmpDivFileCount As Short
		Dim lRtStatus As Integer 'モジュール内部処理を返すためのメンバー変数

		' Unsigned divided-file count, 0 to 65535. It is handed to GetAlarm_AGP and on to
		' IsCollectTargetFolder.
		Dim lDivFileCount As Integer
		Dim lReturnValue As Integer

		'ノード内部変数初期化
        lRtStatus = 0

		' Nodes that are not checked return 0 without contacting the card.
		If cNode.Checked = True Then
			'CF接続チェック処理（EasyApi）
            lFuncStatus = EasyIsCFCardM(objDBAccessAlarmHistory.ProServerHandle, cNode.NodeName)
			' Zero means the card is connected. Any other value skips collection for this node,
			' and the value is logged and returned in the Else branch below.
			If lFuncStatus = 0 Then    '関数処理正常終了（CF接続中）
				'ヨゴレエリアPLC（GP4000系）の場合
				If cNode.NodeType = 1 Or cNode.NodeType = 3 Then
					'分割ファイルの数を取得(拡張パラメータを取得するAPI)
					On Error GoTo ExtParamError
                    ' The On Error jump covers only this call. An error raised by it goes to
                    ' ExtParamError, while an error code it returns is handled by the tests that
                    ' follow.
                    lReturnValue = EasyGetCfDivFileCount(cNode.NodeName, nTmpDivFileCount)

					On Error GoTo 0	'元に戻す

					'on error を判定用に使用しているためここから
					If lReturnValue = -1061224423 Then '0x3F03 コンポーネントがサポートされていない
						' A count of 0 routes the node to GetAlarm_GP below, the same as a node
						' that reports no divided files.
						nTmpDivFileCount = 0
						'古いシステムプロジェクトとみなす
					ElseIf lReturnValue <> 0 Then
                        ' A failed query is logged and returned at once; no list is read for this
                        ' node.
                        OutPutLog(objDBAccessAlarmHistory.ProServerHandle, lReturnValue, "", objDBAccessAlarmHistory.ApiName, objDBAccessAlarmHistory.ActionName)
                        ' lRtStatus is still 0 at this point, so the query's own return code is
                        ' the value this function returns.
                        If lRtStatus = 0 Then
                            lRtStatus = lReturnValue
                        End If
                        Return lRtStatus 'エラー発生
					End If
					'on error を判定用に使用しているためここまで

					'実処理
                    If nTmpDivFileCount <> 0 Then '拡張パラメータ取得成功

						'分割ファイル数（符号なし）を取得
						If nTmpDivFileCount < 0 Then
							' The API returns the count in a signed Short; adding 65536 restores
							' the unsigned value, so -1 becomes 65535.
							lDivFileCount = nTmpDivFileCount + 65536
						Else
							lDivFileCount = nTmpDivFileCount
						End If
                        ' The count goes in so that WriteDB_CfFile_AGP loads only files in folders
                        ' that IsCollectTargetFolder accepts for this count.
                        lFuncStatus = GetAlarm_AGP(cNode, ActionId, objDBAccessAlarmHistory, lDivFileCount, modDbAccess)
					Else '拡張パラメータ取得失敗(GP機or旧プロジェクト)
                        lFuncStatus = GetAlarm_GP(cNode, ActionId, objDBAccessAlarmHistory, modDbAccess)
					End If
                ElseIf cNode.NodeType = 2 Then
                    ' Node type 2 uses the flat list without asking for a divided-file count. Any
                    ' node type other than 1, 2 or 3 keeps lFuncStatus 0 from the card check, so
                    ' nothing is collected and 0 is returned.
                    lFuncStatus = GetAlarm_GP(cNode, ActionId, objDBAccessAlarmHistory, modDbAccess)
				End If

                '取得処理中エラーが発生している場合
                If lFuncStatus <> 0 Then
                    If lRtStatus = 0 Then
                        lRtStatus = lFuncStatus
                    End If
                End If
            Else 'CFカード取り出し中
                ' The card check failed, for example because the card is out. No list is read, and
                ' this code becomes the result.
                OutPutLog(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, "", objDBAccessAlarmHistory.ApiName, objDBAccessAlarmHistory.ActionName)
                If lRtStatus = 0 Then
                    lRtStatus = lFuncStatus
                End If
            End If
		End If

        '--- 終了処理 ---
        Return lRtStatus

' Reached only when EasyGetCfDivFileCount raises. A fixed code is logged and returned in place of
' the raised error.
ExtParamError:
        OutPutLog(objDBAccessAlarmHistory.ProServerHandle, -1062205898, "", objDBAccessAlarmHistory.ApiName, objDBAccessAlarmHistory.ActionName)
        If lRtStatus = 0 Then
            lRtStatus = -1062205898
        End If
        Return lRtStatus

	End Function

	''' <summary>
	''' Collects one node's alarm files from the flat card folder. The card writes its current list
	''' to a file, and that list is compared block by block with the list saved by the previous run.
	''' Changed files are loaded. At the end the current list becomes the saved list, and the old
	''' records of files that failed are written back into it. Returns the first non-zero status
	''' met, or 0.
	''' </summary>
	Private Function GetAlarm_GP(ByRef cNode As clsNodeManagement, ByRef ActionId As String, ByRef objDBAccessAlarmHistory As clsDBAccessAlarmHistory, ByRef modDbAccess As modDbAccess) As Integer

		Dim lRtStatus As Integer '自モジュール内部処理を返すためのメンバー変数
		Dim lFuncStatus As Integer
		Dim sErrorMsg As String

		Dim nNodeCounter As Short
		Dim IsLogTableExisted As Boolean
		Dim sNodeCfAlarmFilePath As String
		Dim sCfAlarmFileName As String
		Dim sWorkFilePath As String
		Dim BaseNodeCfFileListColl As Collection
		Dim TmpLoopNodeCfFileListColl As Collection
		Dim DiffNodeCfFileListColl As New Collection
		' Gathers failed entries from all eight blocks. It is written back into the list file only
		' once, after the block loop.
		Dim CfErrorFileListColl As Collection
		' Receives the card's current list. When a saved list exists this is the timestamped work
		' file; otherwise the card writes straight to the saved list path.
		Dim UpdateCfFileListFilePath As String
		' Set by the list call. ReadCfFileListData requires the current list file to hold exactly
		' this many records, and 0 switches that check off. A value of 0 also triggers the file
		' cleanup at the end.
		Dim lReadRecordSize As Integer
		Dim aSearchCriteria() As String
		Dim sWorkCfFileListFolder As String
		Dim bTmpInitialProcFlg As Boolean

		aSearchCriteria = New String() {""}

		'結果を初期化
        lRtStatus = 0

		'作業用CFファイルリストフォルダパスの作成
		sWorkCfFileListFolder = My.Application.Info.DirectoryPath & "\" & DF_CfFileListFolder & "_" & ActionId

		' The test is a case-insensitive substring match, so the common application data folder is
		' used whenever "C:\" appears anywhere in the program path. Only that folder is created
		' here; the folder beside the executable relies on MakeCfFileListFolder.
		If InStr(My.Application.Info.DirectoryPath, strSystemDrive, CompareMethod.Text) <> 0 Then
			sWorkCfFileListFolder = _
			System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & strTemporaryDataPath & _
			DF_CfFileListFolder & "_" & ActionId

            If Not (System.IO.Directory.Exists(sWorkCfFileListFolder)) Then
                Dim objDir As New System.IO.DirectoryInfo(sWorkCfFileListFolder)
                objDir.Create()
            End If
        End If
        '---------------------------------------------------------

        sCfAlarmFileName = ActionId & "_" & cNode.NodeName & ".dat"
		' The saved list from the previous run. Its name carries no timestamp, so every run of
		' this action for this node finds the same file.
		sNodeCfAlarmFilePath = sWorkCfFileListFolder & "\" & sCfAlarmFileName
        ' The work file name carries the current time to the second, so it does not collide with
        ' the saved list's name.
        sWorkFilePath = sWorkCfFileListFolder & "\" & ActionId & "_" & cNode.NodeName & "_" & VB6.Format(Now, "yyyyMMddhhnnss") & ".dat"

        'ベースファイル処理対象ファイル決定
        If System.IO.File.Exists(sNodeCfAlarmFilePath) = True Then
            UpdateCfFileListFilePath = sWorkFilePath  'ﾃﾞﾌｫﾙﾄの更新対象はアクション別一時フォルダ上の日付付ファイル名(Workファイル)
            ' Records whether a previous run left a list. Later steps use it to decide which file
            ' holds the current list, whether a comparison is possible, and which file to remove
            ' when the card reports no records.
            IsLogTableExisted = True

        Else
            UpdateCfFileListFilePath = sNodeCfAlarmFilePath  'ﾃﾞﾌｫﾙﾄの更新対象はアクション別一時フォルダ上の前回処理時に作成したファイル
            IsLogTableExisted = False
        End If

        'ファイルリスト配列取得(処理対象のCFからデータ収集)
        lReadRecordSize = 0
        ' The card writes the list of DF_CFFolderName into UpdateCfFileListFilePath and sets
        ' lReadRecordSize, which the read of that file later expects to equal its number of
        ' records.
        lFuncStatus = EasyGetListInCard(cNode.NodeName, DF_CFFolderName, lReadRecordSize, UpdateCfFileListFilePath)
        '----------------------------------------------------------------------------------------------

        '---- 収集処理 ----
        'ファイルリスト取得成功
        '----------------------------------------------------------------------------------------------
        If lFuncStatus = 0 Then

            'ファイルリストファイル無　かつ　処理対象ノードDefaultSync設定無 の場合、処理スキップ
            If IsLogTableExisted = False And cNode.CheckSync = False Then
                ' The jump also passes over the cleanup at the end. The list just written at the
                ' saved path therefore stays in place even with a record count of 0, and the next
                ' run compares against it.
                GoTo GetAlarmSkip
            End If

            'エラーファイルリストコレクションの作成
            CfErrorFileListColl = New Collection
            'ファイル更新は、全ブロック収集終了後に行う

            'ブロックごとの処理
            For nNodeCounter = constStartBlock To constEndBlock

                ' Blocks 1 to 8 are processed only where the node has that block enabled.
                If cNode.Item(nNodeCounter) = True Then
                    ' New collections for every block, because ReadCfFileListData sets them to
                    ' Nothing when a block has no entries or a read fails.
                    BaseNodeCfFileListColl = New Collection
                    TmpLoopNodeCfFileListColl = New Collection
                    'ベースとなるファイルリストファイルが存在している場合
                    If IsLogTableExisted = True Then
                        'ファイルリストファイルの配列(ベース、仮)を取得
                        lFuncStatus = ReadCfFileListData(sNodeCfAlarmFilePath, nNodeCounter, 0, BaseNodeCfFileListColl, cNode.NodeType, cNode.NodeType <> 2)
                        ' The saved list was read with record count 0, so its length is not
                        ' checked against the card. checkAnotherStructSize is True except on node
                        ' type 2. A saved list in the 292-byte format then gives status 0 with an
                        ' empty base, and the whole current list is loaded; on node type 2 the
                        ' same file is an error instead.
                        If lFuncStatus = 0 Then
                            ' Read only when the saved list was readable. The current list must
                            ' hold exactly lReadRecordSize records.
                            lFuncStatus = ReadCfFileListData(sWorkFilePath, nNodeCounter, lReadRecordSize, TmpLoopNodeCfFileListColl, cNode.NodeType, False)
                        End If
                    Else
                        'ベースとなるファイル情報がない場合は、CFから取得したデータをそのまま利用
                        lFuncStatus = ReadCfFileListData(sNodeCfAlarmFilePath, nNodeCounter, lReadRecordSize, BaseNodeCfFileListColl, cNode.NodeType, False)
                        ' With no earlier list, the card's list was written to the saved path and
                        ' has just been read as the base. DiffCfFile then returns that base whole,
                        ' because IsLogTableExisted is False.
                        TmpLoopNodeCfFileListColl = Nothing

                    End If

                    If lFuncStatus = 0 Then
                        ' Both are Nothing when neither list has entries for this block, or when
                        ' the saved list was in the other format and the current list has no
                        ' entries for the block.
                        If BaseNodeCfFileListColl Is Nothing And TmpLoopNodeCfFileListColl Is Nothing Then
                            '処理なし
                        Else
                            'エラーコレクションを最終的に作成するためには、比較が必要（エラーファイルを次回処理で再処理する為）
                            bTmpInitialProcFlg = cNode.CheckSync
                            ' IsLogTableExisted goes in as bInitProcStatus. False makes DiffCfFile
                            ' return the base list as it is, and True makes it compare the two
                            ' lists.
                            DiffCfFile(BaseNodeCfFileListColl, TmpLoopNodeCfFileListColl, bTmpInitialProcFlg, IsLogTableExisted, DiffNodeCfFileListColl)

                            ' No usable saved list but a current one: DiffCfFile returned the
                            ' whole current list, and all of it is loaded.
                            If BaseNodeCfFileListColl Is Nothing And TmpLoopNodeCfFileListColl IsNot Nothing Then
                                sErrorMsg = cNode.NodeName
                                ' WriteDB_CfFile raises again any error its handlers catch.
                                ' Nothing in this function catches it, so such an error leaves
                                ' here before the list files below are replaced.
                                lFuncStatus = WriteDB_CfFile(sErrorMsg, DiffNodeCfFileListColl, nNodeCounter, objDBAccessAlarmHistory, CfErrorFileListColl, modDbAccess)
                                If lFuncStatus <> 0 Then
                                    If lRtStatus = 0 Then
                                        lRtStatus = lFuncStatus
                                    End If
                                End If

                            Else

                                ' The test mirrors the earlier skip. It passes when a saved list
                                ' exists or when CheckSync is set.
                                If Not (IsLogTableExisted = False And cNode.CheckSync = False) Then
                                    sErrorMsg = cNode.NodeName
                                    lFuncStatus = WriteDB_CfFile(sErrorMsg, DiffNodeCfFileListColl, nNodeCounter, objDBAccessAlarmHistory, CfErrorFileListColl, modDbAccess)
                                    If lFuncStatus <> 0 Then
                                        If lRtStatus = 0 Then
                                            lRtStatus = lFuncStatus
                                        End If
                                    End If

                                End If
                            End If

                            ' Dropped after each block; DiffCfFile builds a new collection on
                            ' every call.
                            DiffNodeCfFileListColl = Nothing
                        End If
                    Else
                        'CFアクセスエラーなどで、本ファイルの取得処理に失敗
                        GetLastError(lFuncStatus, aSearchCriteria)
                        ' A failed read skips only this block. The loop goes on with the next
                        ' enabled block, and this code is kept only if no earlier error was
                        ' recorded.
                        OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
                        If lRtStatus = 0 Then
                            lRtStatus = lFuncStatus
                        End If
                    End If

                    '要素解放
                    BaseNodeCfFileListColl = Nothing
                    TmpLoopNodeCfFileListColl = Nothing
                End If

            Next nNodeCounter

            'ファイルリストファイルの更新
            If System.IO.File.Exists(sWorkFilePath) = True Then
                ' The first argument is the file that gets replaced. The work list must become the
                ' saved list before the failed records are written back, because RecordNo counts
                ' positions in the work list, not in the old saved list.
                ReName_Renamed(sNodeCfAlarmFilePath, sWorkFilePath)
            End If
            ' Runs even when the current list was written straight to the saved path, so files
            ' that failed during a first full load are also written back there.
            UpdateCfFileList_ErrorList(sNodeCfAlarmFilePath, CfErrorFileListColl)

            CfErrorFileListColl = Nothing
            '----------------------------------------------------------------------------------------------

        ElseIf lFuncStatus <> 0 Then   'CFカード取り出し中 または CFカード未接続 または それ以外のエラー
            ' The list call failed, for example because the card is not connected. Nothing is
            ' compared, but the cleanup below still runs.
            OutPutLog(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, "", objDBAccessAlarmHistory.ApiName, objDBAccessAlarmHistory.ActionName)
            If lRtStatus = 0 Then
                lRtStatus = lFuncStatus
            End If

        End If

        '一時ファイル削除
        If IsLogTableExisted = False And lReadRecordSize = 0 Then
            ' No earlier list and a record count of 0. The list just written at the saved path is
            ' removed, so the next run again counts as a first run.
            KillCfFileList(sNodeCfAlarmFilePath)
        ElseIf IsLogTableExisted = True And lReadRecordSize = 0 Then
            ' With an earlier list, only the work file is removed. After a successful run it has
            ' already been moved onto the saved path, so this removes nothing then.
            KillCfFileList(sWorkFilePath)
        End If

GetAlarmSkip:

        Return lRtStatus

	End Function

	''' <summary>
	''' Makes the file at Destination become Source. Source is deleted, Destination is copied onto
	''' it, and Destination is then deleted. Callers pass the saved list as Source and the work file
	''' as Destination, and call this only when the work file exists.
	''' </summary>
	Private Sub ReName_Renamed(ByRef Source As String, ByRef Destination As String)
		'--- 処理概要 ---
		'Destination を Source に置き換える
		'----------------------

		'置き換え先のファイルはKillする
		KillCfFileList(Source)

		'置き換え元のファイルをコピー
		CpFile(Destination, Source)

		'置き換え元のファイル削除
		KillCfFileList(Destination)

	End Sub


    ''' <summary>
    ''' Copies Source onto Destination. ReName_Renamed calls it with its own two arguments swapped,
    ''' so the work file ends up copied onto the saved list path.
    ''' </summary>
    Private Sub CpFile(ByRef Source As String, ByRef Destination As String)
        FileCopy(Source, Destination)
    End Sub

    ''' <summary>
    ''' Kill raises when the file does not exist, hence the check.
    ''' </summary>
    Private Sub KillCfFileList(ByRef sFileName As String)
        If System.IO.File.Exists(sFileName) = True Then
            Kill(sFileName)
        End If
    End Sub

	''' <summary>
	''' Random-mode records are 1-based with a fixed length of Len(tmpFileList), 32 bytes, so
	''' RecordNo 3 overwrites bytes 64 to 95. The file here is the saved list after ReName_Renamed,
	''' whose records are in the same order as the file RecordNo was taken from.
	''' </summary>
	Private Function UpdateCfFileList_ErrorList(ByRef BaseNodeCfAlarmFilePath As String, ByRef oCfErrorFileListCollection As Collection) As Integer
		'機能　： エラーとなったファイルの前回情報をファイルリストファイルに書き戻す（次回処理で再処理する為）
		'引数　： ByRef BaseNodeCfAlarmFilePath　ファイルリストファイル名
		'        ByRef oCfErrorFileListCollection エラーファイルのコレクション
		'戻り値： 0:成功　0以外:失敗

        Dim hFileFuncStatus As Integer    '0以外失敗
        Dim nFileHandle As Short
        Dim objFileList As clsCfFileList
        Dim tmpFileList As tp_CfFileList
        Dim target As Object

        On Error GoTo UpdateCfFileList_ERROR

        '初期化
        hFileFuncStatus = 0
        ' Runs before Len(tmpFileList) is taken as the record length for FileOpen.
        tmpFileList.Initialize()

        '出力条件作成
        If oCfErrorFileListCollection Is Nothing = True Then
            ' A missing or empty error list returns 0 without opening the file, so the list
            ' written this run stays as it is.
            Return hFileFuncStatus  'Nothingの場合、処理を行わない
        ElseIf oCfErrorFileListCollection.Count = 0 Then
            Return hFileFuncStatus
        End If

        'ログファイルを上書きオープンする
        nFileHandle = FreeFile()
        On Error GoTo UpdateCfFileList_OPEN_ERROR
        ' Random mode opens the file without truncating it. Only the record at each RecordNo is
        ' overwritten; every other entry of the saved list stays as this run wrote it.
        FileOpen(nFileHandle, BaseNodeCfAlarmFilePath, OpenMode.Random, , , Len(tmpFileList))
        On Error GoTo UpdateCfFileList_PUT_ERROR

        ' Only clsCfFileList entries are written here. clsCfFileListAGP entries belong to
        ' UpdateCfFileList_ErrorList_AGP, whose record length differs.
        For Each target In oCfErrorFileListCollection

            If TypeOf target Is clsCfFileList Then

                objFileList = target
                'Record指定
                FilePut(nFileHandle, objFileList.OldFileListData, objFileList.RecordNo)

                '解放
                objFileList = Nothing
            End If
        Next

        'ログファイルをクローズする
        FileClose(nFileHandle)
        Return hFileFuncStatus

UpdateCfFileList_ERROR:
        Call SetError(-1062205951, Err.Description)
        ' The handlers return 1, not an error code; the code itself is kept through SetError.
        Return 1

UpdateCfFileList_OPEN_ERROR:
        Call SetError(-1062205951, Err.Description)
        Return 1

UpdateCfFileList_PUT_ERROR:
        Call SetError(-1062205951, Err.Description)
        objFileList = Nothing
        ' Only this handler is reached after the file was opened, so only here is it closed.
        FileClose(nFileHandle)
        Return 1
    End Function

    ''' <summary>
    ''' Writes each clsCfFileList entry's FileListData as a 32-byte record after the records the
    ''' file already holds, so record numbers continue from the file's current count. For example, a
    ''' 64-byte file gets its next entry at record 3.
    ''' </summary>
    Private Function WriteCfAlamFileList(ByRef CfFileListCollection As Collection, ByRef sWriteFileName As String) As Integer
        '機能　： ファイルリストをファイルに書き込む
        '引数　： CfFileListCollection　書き込むファイルリスト
        '        sWriteFileName 書き込み先ファイル名
        Dim nFileHandle As Short
        Dim lRtStatus As Integer    '0以外失敗
        Dim objFileList As clsCfFileList
        Dim tmpFileList As tp_CfFileList
        Dim lCurrentCount As Integer
        Dim nLockFilePath As Integer
        Dim target As Object

        'ファイルオープン後エラーなど発生した場合
        On Error GoTo WriteCfAlamFileList_ERROR
        lRtStatus = 0

        tmpFileList.Initialize()

        'uDataの長さにより　長さの違うデータがあった場合、ファイル全体が破損するため新規作成
        If CfFileListCollection Is Nothing Then
            Return lRtStatus
        Else
            nFileHandle = FreeFile()

            lCurrentCount = 0
            'ファイル存在チェック
            If Dir(sWriteFileName, FileAttribute.Normal) <> "" Then
                nLockFilePath = FileLen(sWriteFileName)
                If nLockFilePath Mod Len(tmpFileList) <> 0 Then
                    Kill(sWriteFileName) 'サイズが合わない場合は消す
                Else
                    'レコード数算出（ファイルサイズ/構造体長）
                    lCurrentCount = nLockFilePath / Len(tmpFileList)
                End If
            End If

            lCurrentCount = 0
            If nLockFilePath Mod Len(tmpFileList) <> 0 Then
                Kill(sWriteFileName) 'サイズが合わない場合は消す
            Else
                lCurrentCount = nLockFilePath / Len(tmpFileList)
            End If

            'ログファイルを上書きオープンする
            On Error GoTo WriteCfAlamFileList_FileOpen_ERROR
            FileOpen(nFileHandle, sWriteFileName, OpenMode.Random, , , Len(tmpFileList))

            On Error GoTo WriteCfAlamFileList_PUT_ERROR

            For Each target In CfFileListCollection
                If TypeOf target Is clsCfFileList Then
                    '書き込み時のレコード番号は累積番号
                    lCurrentCount += 1
                    objFileList = target

                    tmpFileList = objFileList.FileListData

                    FilePut(nFileHandle, tmpFileList, lCurrentCount) 'Record指定

                    '解放
                    objFileList = Nothing
                    target = Nothing
                End If
            Next
            'ログファイルをクローズする
            FileClose(nFileHandle)
            Return lRtStatus

        End If
        Exit Function

WriteCfAlamFileList_ERROR:
        Return lRtStatus

WriteCfAlamFileList_FileOpen_ERROR:
        Return lRtStatus

WriteCfAlamFileList_PUT_ERROR:
        FileClose(nFileHandle)
        Return lRtStatus

    End Function

    ''' <summary>
    ''' Loads one block's changed files. For each entry it checks the card again, copies the file to
    ''' a CSV under the temporary folder, and runs pre-process, save and after-process inside a
    ''' retry loop. Entries that cannot be loaded are added to CfErrorListCollection, keyed by file
    ''' name, so their old records can be written back. Returns the first error code met, or 0.
    ''' </summary>
    Private Function WriteDB_CfFile(ByRef sNodeName As String, ByRef CfFileListCollection As Collection, ByRef lBlockNo As Short, ByRef objDBAccessAlarmHistory As clsDBAccessAlarmHistory, ByRef CfErrorListCollection As Collection, ByRef modDbAccess As modDbAccess) As Integer

        '//機能　:CFカードから取得したファイルをアクション別一時ノードフォルダ上に保存する
        '//　　　　保存後のファイルをDB登録処理を行う
        '//戻り値:0:成功、0以外は失敗（エラーコード）

        Dim lReadFileSize As Integer
        Dim i As Integer
        Dim lFuncStatus As Integer
        Dim lDBFuncStatus As Short
        Dim lPreProcStatus As Short
        Dim lSaveStatus As Short
        Dim lAfterProcStatus As Short
        Dim lRtStatus As Integer
        ' Passed ByRef to DbPreProcess, DbCfAlarmSave and DbAfterProcess in turn during each
        ' attempt.
        Dim sQuery As String
        Dim objFileList As clsCfFileList
        ' One CSV name for each action, node and block. Every file of the block is copied to this
        ' same name, and the CSV is deleted after each file, so each file starts from no CSV.
        Dim sCfDbTmpFileName As String
        Dim sErrorMessage As String
        Dim errObj As Object
        Dim aSearchCriteria() As String
        Dim target As Object

        'データ切れエラーなど発生時にError中断する
        On Error GoTo WriteDB_CfFile_ERROR
        lRtStatus = 0
        sQuery = ""
        aSearchCriteria = New String() {""}

        '書き込み対象が存在しない場合、処理スキップ
        If CfFileListCollection Is Nothing Then
            ' Nothing to load: returns 0.
            Exit Function
        End If


        '//  日次テーブル更新データの準備
        sCfDbTmpFileName = objDBAccessAlarmHistory.TempFolderName & objDBAccessAlarmHistory.ActionName & "_" & sNodeName & "_" & CStr(lBlockNo) & ".csv"

        For Each target In CfFileListCollection

            lFuncStatus = 0
            If TypeOf target Is clsCfFileList Then
                ' The card is checked again before every file. If the card is removed partway
                ' through a block, the remaining files fail one by one instead of the loop
                ' stopping.
                objFileList = target
                'オンライン確認
                lFuncStatus = EasyIsCFCardM(objDBAccessAlarmHistory.ProServerHandle, sNodeName)

                ' When the card is present, the Else branch copies objFileList.FileName from
                ' DF_CFFolderName on the card to the CSV path. A failed copy is stored through
                ' SetError and leads to the Else branch further down.
                If lFuncStatus <> 0 Then 'CFカード取り出し中
                    sErrorMessage = ""
                    SetError(lFuncStatus, sErrorMessage)
                Else
                    'CfファイルをCFから一時ノードフォルダにコピー
                    lFuncStatus = EasyFileReadInCfCard(sNodeName, DF_CFFolderName, objFileList.FileName, sCfDbTmpFileName, lReadFileSize)

                    If lFuncStatus <> 0 Then
                        'オンラインエラー発生時（通信エラーなど）
                        sErrorMessage = ""
                        SetError(lFuncStatus, sErrorMessage)
                    End If
                End If

                ' The retry loop runs i from 0 to RetryCount, so a RetryCount of 2 gives up to
                ' three attempts. It ends early once the DB has opened and the save has returned
                ' 0.
                If lFuncStatus = 0 Then
                    'リトライ対応
                    For i = 0 To objDBAccessAlarmHistory.RetryCount
                        'DB接続
                        lDBFuncStatus = objDBAccessAlarmHistory.DbOpen()

                        If lDBFuncStatus = 0 Then
                            'DB日次更新処理の実行
                            On Error GoTo DB_GetValue_Error
                            ' A value of -1 stands for not saved. A pre-process result of -1
                            ' therefore leaves the attempt counted as failed, and the next attempt
                            ' runs.
                            lSaveStatus = -1
                            '前処理
                            lPreProcStatus = modDbAccess.DbPreProcess(sQuery)
                            If lPreProcStatus < 0 Then
                                GetLastError(lFuncStatus, aSearchCriteria)
                                OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
                                If lRtStatus = 0 Then
                                    lRtStatus = lFuncStatus
                                End If
                            End If

                            ' A pre-process result of -1 skips both the save and the
                            ' after-process; other negative results are logged, but the save still
                            ' runs.
                            If lPreProcStatus <> -1 Then
                                lSaveStatus = CShort(DbCfAlarmSave(objDBAccessAlarmHistory.ActionId, sNodeName, lBlockNo, sCfDbTmpFileName, sQuery, objDBAccessAlarmHistory.SQLTimeout, modDbAccess))

                                If lSaveStatus <> 0 Then
                                    GetLastError(lFuncStatus, aSearchCriteria)
                                    OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
                                    If lRtStatus = 0 Then
                                        lRtStatus = lFuncStatus
                                    End If
                                End If

                                'レコード数上限エラーの場合はリトライしない
                                If lSaveStatus = -3 Then
                                    ' Setting i to RetryCount makes the check below add the file
                                    ' to the error list at once. Next then moves i past
                                    ' RetryCount, so no further attempt runs.
                                    i = objDBAccessAlarmHistory.RetryCount
                                End If
                            End If

                            'エラーとなったレコードを格納
                            If lSaveStatus <> 0 And i = objDBAccessAlarmHistory.RetryCount Then
                                ' Added only on the last attempt, so a file that fails once and
                                ' then saves on a later attempt is not written back.
                                CfErrorListCollection.Add(objFileList, objFileList.FileName)
                            End If

                            '後処理
                            If lPreProcStatus <> -1 Then
                                ' The after-process runs whenever the pre-process did not return
                                ' -1, whatever the save result was.
                                lAfterProcStatus = modDbAccess.DbAfterProcess(sQuery, objDBAccessAlarmHistory.SQLTimeout)
                                If lAfterProcStatus <> 0 Then
                                    GetLastError(lFuncStatus, aSearchCriteria)
                                    OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
                                    If lRtStatus = 0 Then
                                        lRtStatus = lFuncStatus
                                    End If
                                End If
                            End If

                            '--- 終了処理 ---
                            On Error GoTo WriteDB_CfFile_ERROR

                            ' Closed after each attempt, and the next attempt opens the DB again.
                            objDBAccessAlarmHistory.DbClose()
                        Else 'DB Open Error
                            '--- Retry 最後だった場合
                            If i = objDBAccessAlarmHistory.RetryCount Then
                                '--- エラー番号、メッセージの退避
                                GetLastError(lFuncStatus, aSearchCriteria)
                                OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
                                If lRtStatus = 0 Then
                                    lRtStatus = lFuncStatus
                                End If
                                'エラーとなったレコードを格納
                                CfErrorListCollection.Add(objFileList, objFileList.FileName)
                            End If
                        End If

                        If lDBFuncStatus = 0 And lSaveStatus = 0 Then
                            Exit For
                        End If
                    Next 'Retryのループ終了
                Else
                    '--- エラー情報格納 ---
                    CfErrorListCollection.Add(objFileList, objFileList.FileName)
                    ' No DB attempt is made for a file that could not be copied or whose card was
                    ' gone. It goes straight to the error list.
                    OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
                    If lRtStatus = 0 Then
                        lRtStatus = lFuncStatus
                    End If
                End If

                '解放
                objFileList = Nothing
                target = Nothing

                'DB処理終了後のファイルの削除
                If System.IO.File.Exists(sCfDbTmpFileName) = True Then
                    ' Deleted after every file, whether or not it loaded, before the next file is
                    ' copied to the same name.
                    Kill(sCfDbTmpFileName)
                End If

            End If
        Next

        Return lRtStatus

DB_GetValue_Error:

        ' Only the error number is kept. It is saved before Err.Clear because the cleanup calls
        ' below can change Err.
        errObj = Err.Number

        ' The after-process is run here as well, so an error raised during the DB work still ends
        ' the statement sequence that the pre-process began.
        If lPreProcStatus <> -1 Then
            lAfterProcStatus = modDbAccess.DbAfterProcess(sQuery, objDBAccessAlarmHistory.SQLTimeout)
            If lAfterProcStatus <> 0 Then
                GetLastError(lFuncStatus, aSearchCriteria)
                OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
            End If
        End If

        modDbAccess.DbClose()

        '--- エラーの再発行 ---
        Err.Clear()
        ' Raised from inside the handler, so the error passes to the caller, GetAlarm_GP, which
        ' has no handler of its own.
        Err.Raise(errObj)

        Return lRtStatus

WriteDB_CfFile_ERROR:

        errObj = Err.Number
        'エラーとなったアラームファイルは次回処理時に再度実施
        modDbAccess.DbClose()
        Err.Clear()

        ' CfErrorListCollection is ByRef, so the caller's error list is replaced by every file of
        ' this block before the error is raised again.
        CfErrorListCollection = CfFileListCollection

        objFileList = Nothing
        target = Nothing

        ' Raised from the handler, so it passes to GetAlarm_GP. The replaced error list is visible
        ' there only if that function catches the error.
        Err.Raise(errObj)

        Return lRtStatus

    End Function

    ''' <summary>
    ''' Gives the block letters CheckCfBlockNo uses for NodeType 2, with "Z" in front: block 1 gives
    ''' "ZA" and block 4 gives "Z4". Out-of-range blocks give "".
    ''' </summary>
    Private Function MakeDataTypeString(ByRef lBlockNo As Short) As String
        MakeDataTypeString = ""
        Select Case lBlockNo
            Case 1
                MakeDataTypeString = "ZA"
            Case 2
                MakeDataTypeString = "ZH"
            Case 3
                MakeDataTypeString = "ZG"
            Case 4
                MakeDataTypeString = "Z4"
            Case 5
                MakeDataTypeString = "Z5"
            Case 6
                MakeDataTypeString = "Z6"
            Case 7
                MakeDataTypeString = "Z7"
            Case 8
                MakeDataTypeString = "Z8"
            Case Else
        End Select

    End Function

    ''' <summary>
    ''' This must build the same path as GetAlarm_GP and GetAlarm_AGP, or those functions look for
    ''' their lists in another folder.
    ''' </summary>
    Public Sub MakeCfFileListFolder(ByRef ActionId As String)
        Dim WorkingCfFileListFolder As String
        '作業用CFファイルリストフォルダパスの作成
        WorkingCfFileListFolder = My.Application.Info.DirectoryPath & "\" & DF_CfFileListFolder & "_" & ActionId

        If InStr(My.Application.Info.DirectoryPath, strSystemDrive, CompareMethod.Text) <> 0 Then
            WorkingCfFileListFolder = _
                System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & strTemporaryDataPath & _
                DF_CfFileListFolder & "_" & ActionId
        End If

        If Not (System.IO.Directory.Exists(WorkingCfFileListFolder)) Then
            ' Creates whichever of the two folders was chosen above, when it does not exist yet.
            MkDir(WorkingCfFileListFolder)
        End If

    End Sub

    ''' <summary>
    ''' Fills diffCfFileListCollection with the entries to load. With bInitProcStatus False it
    ''' returns the base list as it is. Otherwise each current entry is looked up by name in the
    ''' base, and names that are missing or whose timestamp or size changed are added. For example,
    ''' base ZA00001.DAT at 100 bytes against current ZA00001.DAT at 120 bytes plus ZA00002.DAT
    ''' gives both current entries. An empty result comes back as Nothing.
    ''' </summary>
    Private Sub DiffCfFile(ByRef BaseCfFileListCollection As Collection, ByRef TmpCfFileListCollection As Collection, ByRef SyncStatus As Boolean, ByRef bInitProcStatus As Boolean, ByRef diffCfFileListCollection As Collection)
        '機能　：前回のファイルリスト(BaseCfFileListCollection)と今回のファイルリスト(TmpCfFileListCollection)を比較し、
        '　　　　追加・更新されたファイルを diffCfFileListCollection に格納する
        Dim BaseCfFileListColl As Collection
        Dim TmpCfFileListColl As Collection

        Dim BaseObj, TmpObj As Object
        Dim objBaseFileList, objTmpFileList, objDiffFileList As clsCfFileList

        diffCfFileListCollection = Nothing
        diffCfFileListCollection = New Collection '更新のあった差分データを取得する

        objDiffFileList = New clsCfFileList

        ' Precondition: with bInitProcStatus False the base must not be Nothing, or the Count
        ' check at the end fails on Nothing. The callers skip this call when both lists are
        ' Nothing.
        If bInitProcStatus = False Then '前回のファイルリストがない場合
            diffCfFileListCollection = BaseCfFileListCollection
        Else

            ' Only the current list is walked, so a name that is only in the saved list is never
            ' reported, for example a file deleted from the card.
            If BaseCfFileListCollection IsNot Nothing And TmpCfFileListCollection IsNot Nothing Then
                'ベースある、仮がある
                TmpCfFileListColl = TmpCfFileListCollection
                BaseCfFileListColl = BaseCfFileListCollection

                '初期化
                TmpObj = Nothing

                For Each TmpObj In TmpCfFileListColl
                    '要素解放
                    objTmpFileList = Nothing

                    If TypeOf TmpObj Is clsCfFileList Then
                        objTmpFileList = TmpObj

                        '初期化
                        BaseObj = Nothing
                        objBaseFileList = Nothing

                        'ベースファイルから
                        'ファイル名をキーに検索
                        On Error Resume Next

                        ' A Collection lookup with a missing key raises, so Err.Number <> 0 here
                        ' means the file is not in the saved list and is treated as new, for
                        ' example after the card was swapped.
                        BaseObj = BaseCfFileListColl(objTmpFileList.FileName)

                        If Err.Number = 0 Then
                            On Error GoTo 0

                            If TypeOf BaseObj Is clsCfFileList Then
                                'タイムスタンプとサイズの比較
                                objBaseFileList = BaseObj

                                ' CompareFileTime returns 0 only for equal times, so any change of
                                ' timestamp or of size makes the file a load target.
                                If CompareFileTime(objBaseFileList.TimeStamp, objTmpFileList.TimeStamp) <> 0 Or objBaseFileList.FileListData.dwFileSize <> objTmpFileList.FileListData.dwFileSize Then
                                    '更新対象ファイルの条件　①ファイル名が一致、②更新日時が変更、③データサイズが更新されている
                                    objDiffFileList = objTmpFileList
                                    objDiffFileList.UpdateStatus = True
                                    ' For a changed file the previous saved record becomes
                                    ' OldFileListData. If loading fails, that old record is
                                    ' written back, so the mismatch survives to the next run.
                                    objDiffFileList.OldFileListData = objBaseFileList.FileListData
                                    ' Keyed by FileName, the same key the two lists use, so a name
                                    ' occurs only once in the result.
                                    diffCfFileListCollection.Add(objDiffFileList, objDiffFileList.FileName)

                                End If
                            End If
                        Else
                            '前回のデータにはない場合（CFカードを入れ替えた場合）も該当
                            Err.Clear()

                            objDiffFileList = objTmpFileList
                            objDiffFileList.UpdateStatus = True

                            ' A new name keeps the OldFileListData that ReadCfFileListData gave
                            ' it, with the fixed stamp, and that record is what goes back into the
                            ' saved list if its load fails.
                            diffCfFileListCollection.Add(objDiffFileList, objDiffFileList.FileName)

                        End If

                    End If

                    '初期化
                    TmpObj = Nothing
                    objTmpFileList = Nothing
                    BaseObj = Nothing
                    objBaseFileList = Nothing
                    objDiffFileList = Nothing
                Next
            ElseIf BaseCfFileListCollection IsNot Nothing And TmpCfFileListCollection Is Nothing Then
                'すべて更新対象外
            ElseIf BaseCfFileListCollection Is Nothing And TmpCfFileListCollection IsNot Nothing Then
                'ベース無、仮あり
                'すべて更新対象
                diffCfFileListCollection = TmpCfFileListCollection
            Else
                'すべてNothing
                'すべて更新対象外
            End If
        End If

        ' An empty result becomes Nothing, which makes WriteDB_CfFile return 0 without doing
        ' anything.
        If diffCfFileListCollection.Count = 0 Then
            diffCfFileListCollection = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Reads one list file and keeps the records that belong to block lBlockNo, keyed by file name.
    ''' The file must be a whole number of 32-byte records, and exactly lRecordSize records when
    ''' that is not 0. Each kept entry gets its name, FILETIME, block, record number and
    ''' OldFileListData. Returns 0, 1 for a bad name or stamp, or a negative code. On failure, and
    ''' when no record matches, the collection comes back as Nothing.
    ''' </summary>
    Private Function ReadCfFileListData(ByRef sFileName As String, ByRef lBlockNo As Short, ByRef lRecordSize As Integer, ByRef CfFileListCollection As Collection, ByRef NodeType As Short, ByRef checkAnotherStructSize As Boolean) As Integer
        Dim nFilePtr As Short
        Dim lFileLen As Integer
        Dim lFileSeekPosition As Integer
        Dim tmpFileList As tp_CfFileList
        Dim tmpBlankFileList As tp_CfFileList
        Dim CfFileList As tp_CfFileList
        Dim sFileName2 As String
        Dim lFuncStatus As Integer    '関数戻り値
        Dim objTmpFileList As clsCfFileList
        Dim FileTimeStamp As FILETIME
        Dim i As Integer
        Dim tmpFileList2 As tp_CfFileListAGP
        'エラー発生時
        On Error GoTo ReadCfFileListData_ERROR
        'テンポラリ初期化
        tmpFileList.Initialize()
        tmpFileList2.Initialize()
        tmpBlankFileList.Initialize()
        sFileName2 = ""
        lFuncStatus = 0
        ' FileLen on the next line raises when the file is missing. That lands in
        ' ReadCfFileListData_ERROR, which returns -1062205951 with Nothing.
        nFilePtr = FreeFile()
        '------------------------------------------------------------
        lFileLen = FileLen(sFileName)
        ' A 0-byte file is not opened. The collection stays empty and becomes Nothing below, with
        ' status 0.
        If lFileLen > 0 Then

            'ファイルサイズが構造体長の倍数でない場合
            If lFileLen Mod Len(tmpFileList) <> 0 Then

                ' For example, 96 bytes is three records, while a 292-byte extended list leaves
                ' 292 Mod 32 = 4. Only when the caller allows it is a size in whole 292-byte
                ' records taken as the other format, returning 0 with Nothing. A size that is a
                ' multiple of both, such as 2336 bytes (73 records of 32, or 8 of 292), passes the
                ' first test and is read as 32-byte records.
                If checkAnotherStructSize = True Then
                    '拡張形式のファイルの場合
                    If lFileLen Mod Len(tmpFileList2) = 0 Then
                        CfFileListCollection = Nothing '要素なしの為
                        ReadCfFileListData = lFuncStatus
                        Exit Function
                    End If
                End If
                lFuncStatus = 1

                Call SetError(-1062205947, "")
                ReadCfFileListData = -1062205947
                Exit Function
            End If
            'レコード数の指定がある場合
            If lRecordSize <> 0 Then
                ' The / operator divides as floating point, but the size is already a whole
                ' multiple, so an exact record count is compared. For example, 96 bytes passes
                ' against lRecordSize 3.
                If Not lFileLen / Len(tmpFileList) = lRecordSize Then
                    Call SetError(-1062205946, "")
                    ReadCfFileListData = -1062205947
                    Exit Function
                End If
            End If

            'ログファイルをオープンする
            On Error GoTo ReadCfFileListData_FileOpen_ERROR
            ' Random mode with the record length lets each FileGet read one whole record and lets
            ' Seek report record numbers.
            FileOpen(nFilePtr, sFileName, OpenMode.Random, , , Len(tmpFileList))

            On Error GoTo ReadCfFileListData_Read_ERROR
            lFileSeekPosition = 0
            ' Records are read in order; the byte count stops the loop at the end of the file.
            Do While lFileSeekPosition < lFileLen
                tmpFileList = tmpBlankFileList
                CfFileList = tmpBlankFileList

                FileGet(nFilePtr, tmpFileList)

                ' The loop counts bytes, not records. After three FileGet calls on a 96-byte file
                ' the position reaches 96 and the loop ends.
                lFileSeekPosition = lFileSeekPosition + Len(tmpFileList)

                objTmpFileList = New clsCfFileList

                objTmpFileList.FileListData = tmpFileList
                'テンポラリの設定内容を取得
                CfFileList = tmpFileList

                '--- ファイル名作成処理 ---
                If GetCfFileName(objTmpFileList.FileListData.bFileName, objTmpFileList.FileListData.bExt, sFileName2) = 0 Then

                    objTmpFileList.FileName = sFileName2

                    ' Records whose names belong to another block are not added.
                    lFuncStatus = CheckCfBlockNo(objTmpFileList.FileName, lBlockNo, NodeType)
                    '有効なファイル名の場合
                    If lFuncStatus = 0 Then
                        'ファイルタイムスタンプ取得
                        If GetCfFileTime(objTmpFileList.FileListData.bFileTimeStamp, FileTimeStamp) = 0 Then
                            objTmpFileList.TimeStamp = FileTimeStamp
                            objTmpFileList.BlockNo = lBlockNo
                            objTmpFileList.UpdateStatus = True
                            ' In Random mode Seek returns the next record number after FileGet, so
                            ' minus 1 is this record's 1-based number. UpdateCfFileList_ErrorList
                            ' writes back into that same record.
                            objTmpFileList.RecordNo = Seek(nFilePtr) - 1

                            ' OldFileListData keeps this record but with the fixed
                            ' m_OldFileTimeStamp stamp in place of the card's.
                            ' UpdateCfFileList_ErrorList writes OldFileListData back for files
                            ' that failed, and DiffCfFile compares timestamps, so a written-back
                            ' record no longer matches the card and the file is picked up again on
                            ' the next run.
                            For i = 0 To 8
                                CfFileList.bFileTimeStamp(i) = m_OldFileTimeStamp(i)
                            Next
                            objTmpFileList.OldFileListData = CfFileList
                            ' Collection.Add raises on a name already added. That ends in
                            ' ReadCfFileListData_Read_ERROR, which closes the file and returns
                            ' -1062205951 with Nothing.
                            CfFileListCollection.Add(objTmpFileList, objTmpFileList.FileName)

                        Else
                            'error
                            lFuncStatus = 1
                            ' A stamp that cannot be converted stops the whole read, and the
                            ' status-1 test below discards the entries already collected.
                            Exit Do
                        End If
                    Else
                        If lFuncStatus = 2 Then
                            lFuncStatus = 1
                            Exit Do
                        End If
                        lFuncStatus = 0 ' a record of another block is skipped, not an error
                    End If
                Else
                    ' A name that cannot be built also ends the read with status 1.
                    lFuncStatus = 1
                    Exit Do
                End If

                '要素解放
                objTmpFileList = Nothing
            Loop

            '--- 終了処理 ---
            'ログファイルをクローズする
            FileClose(nFilePtr)
        End If

        'コレクションの要素がなければCollection要素解放
        If CfFileListCollection.Count = 0 Then
            CfFileListCollection = Nothing
        End If

        ' Status 1 overrides a non-empty collection, so a read that stopped partway gives the
        ' caller no entries at all.
        If lFuncStatus = 1 Then
            CfFileListCollection = Nothing
        End If

        '--- モジュールの戻り値をセット ---
        Return lFuncStatus

ReadCfFileListData_ERROR:
        Call SetError(-1062205951, Err.Description)
        '--- モジュールの戻り値をセット ---
        lFuncStatus = -1062205951
        CfFileListCollection = Nothing
        Return lFuncStatus

ReadCfFileListData_FileOpen_ERROR:
        Call SetError(-1062205951, Err.Description)
        '--- モジュールの戻り値をセット ---
        lFuncStatus = -1062205951
        CfFileListCollection = Nothing
        Return lFuncStatus

ReadCfFileListData_Read_ERROR:
        Call SetError(-1062205951, Err.Description)
        '--- モジュールの戻り値をセット ---
        lFuncStatus = -1062205951
        'ログファイルをクローズする
        FileClose(nFilePtr)
        'コレクションの要素解放
        CfFileListCollection = Nothing
        Return lFuncStatus

    End Function

    ''' <summary>
    ''' Builds name.extension from the two fixed byte arrays. On failure sFileName stays Nothing,
    ''' SetError is called, and -1062205945 is returned.
    ''' </summary>
    Private Function GetCfFileName(ByRef b_cfFileName() As Byte, ByRef b_cfExt() As Byte, ByRef sFileName As String) As Integer
        'ファイル名と拡張子のバイト列からファイル名を作成する

        Dim cfFileName As String
        Dim cfExt As String

        GetCfFileName = 0
        sFileName = Nothing

        ' The name is trimmed but the extension is not, and the whole result must be 11 characters
        ' to pass CheckCfBlockNo.
        cfFileName = Trim(GetStringtoBytes(b_cfFileName))
        cfExt = GetStringtoBytes(b_cfExt)

        If IsNothing(cfFileName) = False And IsNothing(cfExt) = False Then
            ' For example, a 7-character name and a 3-character extension give 7 + 1 + 3 = 11
            ' characters, the length CheckCfBlockNo accepts.
            sFileName = cfFileName & "." & cfExt
        Else
            Call SetError(-1062205945, "")
            GetCfFileName = -1062205945
        End If

    End Function

    ''' <summary>
    ''' Turns the nine-byte text stamp into a FILETIME through DosDateTimeToFileTime. Returns 0, or
    ''' -1062205945 after SetError for a wrong array size or a date and time the API rejects.
    ''' </summary>
    Private Function GetCfFileTime(ByRef bTime() As Byte, ByRef oFileTime As FILETIME) As Integer

        Dim wFatDate As Short
        Dim wFatTime As Short
        Dim tmp As String
        Dim tmp2 As String
        Dim aryHexDate(3) As Byte
        Dim aryHextime(3) As Byte

        GetCfFileTime = 0
        ' oFileTime is reset to zeros first, so a caller that ignores the result gets a zero time
        ' on failure.
        oFileTime = Nothing

        ' The stamp must have upper bound 8 (9 bytes). Bytes 0 to 3 hold the FAT time and bytes 4
        ' to 7 the FAT date, each as hex text read one character per byte; byte 8 is not read.
        ' Text that is not hex makes the conversion raise, which lands in the caller's active
        ' error handler.
        If UBound(bTime) = 8 Then

            tmp = ""
            Dim i As Integer
            For i = 0 To 3
                tmp = tmp & Chr(bTime(i))
            Next

            Dim checkNegativeNumber As UShort
            Dim checkNegativeNumber2 As UShort
            Dim wHex As UShort
            Dim lDec As Long

            ' Four hex characters give at most FFFF, 65535, which always fits a UShort.
            checkNegativeNumber = CType("&h" & (tmp), UShort)

            ' The FAT value arrives as four hex characters, but DosDateTimeToFileTime takes a
            ' signed Short. Values above 32767 are mapped to the same 16 bits as a negative
            ' number: "8C21" is 35873, 35873 And &H7FFF is 3105, and 3105 - 32768 = -29663, which
            ' is &H8C21 as a Short.
            If checkNegativeNumber > 32767 Then
                '符号付きの値に変換する
                wHex = checkNegativeNumber And &H7FFF
                ' &H8000 is the Integer 32768 here, so the difference is negative and lies between
                ' -32768 and -1, which fits a Short.
                lDec = wHex - &H8000
                wFatTime = CShort(lDec)
            Else
                ' Values up to 32767 have the sign bit clear and fit a Short unchanged.
                wFatTime = checkNegativeNumber
            End If


            tmp2 = ""
            For i = 4 To 7
                tmp2 = tmp2 & Chr(bTime(i))
            Next

            ' The date half is converted in the same way as the time half above, including the
            ' mapping of values above 32767.
            checkNegativeNumber2 = CType("&h" & (tmp2), UShort)

            If checkNegativeNumber2 > 32767 Then
                '符号付きの値に変換する
                wHex = checkNegativeNumber2 And &H7FFF
                lDec = wHex - &H8000
                wFatDate = CShort(lDec)
            Else
                wFatDate = checkNegativeNumber2
            End If


            ' The API returns 0 when the FAT date or time is not valid, which is reported as an
            ' input error.
            If DosDateTimeToFileTime(wFatDate, wFatTime, oFileTime) = 0 Then

                '入力エラー
                GetCfFileTime = -1062205945
                Call SetError(-1062205945, "")

            End If
        Else
            '入力エラー
            GetCfFileTime = -1062205945
            Call SetError(-1062205945, "")
        End If

    End Function

    Private Function CheckCfBlockNo(ByRef cfFileName As String, ByRef lBlockNo As Short, ByRef NodeType As Short) As Integer
        Dim sBlockChar As String
        sBlockChar = ""

        CheckCfBlockNo = 0

        ' A valid name has 11 characters, starts with "Z", and its second character names the
        ' block. For NodeType 2, blocks 1, 2 and 3 use "A", "H" and "G", and blocks 4 to 8 use
        ' their digit. Other node types use the digit for every block, so "Z1" names block 1 there
        ' but not on NodeType 2.
        If Len(cfFileName) = 11 Then
            'ログファイルのみ
            If Left(cfFileName, 1) = "Z" Then
                ' For example, "ZH00001.DAT" returns 0 for block 2 and 1 for every other block on
                ' NodeType 2, while on other node types block 2 needs the name to start "Z2".
                If NodeType = 2 Then
                    Select Case lBlockNo
                        Case 1
                            sBlockChar = "A"
                        Case 2
                            sBlockChar = "H"
                        Case 3
                            sBlockChar = "G"
                        Case 4, 5, 6, 7, 8
                            sBlockChar = CStr(CInt(lBlockNo))
                        Case Else
                            '無視
                    End Select

                    'ファイル名のチェックを行う
                    If Mid(cfFileName, 2, 1) = sBlockChar Then
                        CheckCfBlockNo = 0
                    Else
                        CheckCfBlockNo = 1
                    End If

                Else
                    If Mid(cfFileName, 2, 1) = CStr(CInt(lBlockNo)) Then
                        CheckCfBlockNo = 0
                    Else
                        CheckCfBlockNo = 1
                    End If
                End If
            Else
                CheckCfBlockNo = 1
            End If
        Else
            CheckCfBlockNo = 1
        End If

    End Function

    ''' <summary>
    ''' Wraps the message into a one-element array, the form SetLastError takes.
    ''' </summary>
    Public Sub SetError(ByRef lErrorCode As Integer, ByRef sErrorMessage As String)
        '機能　：エラー処理用のラッパー関数
        Dim aSearchCriteria() As String 'ロギングに渡す検索条件

        ReDim aSearchCriteria(0)
        aSearchCriteria(0) = sErrorMessage
        '共通エラー処理を定義
        Call modErrorFunction.SetLastError(lErrorCode, aSearchCriteria)

    End Sub

    ''' <summary>
    ''' Same one-element wrapping as SetError, but it logs at once through OutputErrorMessageEx,
    ''' with the API name and action name joined into one string.
    ''' </summary>
    Public Sub OutPutLog(ByRef hProServer As Integer, ByRef lErrorCode As Integer, ByRef sErrorMessage As String, ByRef sApiName As String, ByRef sActionName As String)
        '機能　：エラー出力用のラッパー関数
        Dim aSearchCriteria() As String 'ロギングに渡す検索条件

        ReDim aSearchCriteria(0)
        aSearchCriteria(0) = sErrorMessage
        '共通エラー処理を定義
        Call modErrorFunction.OutputErrorMessageEx(hProServer, lErrorCode, aSearchCriteria, sApiName & sActionName)

    End Sub

    ''' <summary>
    ''' Same steps as GetAlarm_GP, for a node whose card holds divided alarm folders. The card list
    ''' is taken recursively, records are 292 bytes and carry a folder name, entries are keyed by
    ''' FilePath, and lDivFileCount limits which folders WriteDB_CfFile_AGP loads. Returns the first
    ''' non-zero status met, or 0.
    ''' </summary>
    Private Function GetAlarm_AGP(ByRef cNode As clsNodeManagement, ByRef ActionId As String, ByRef objDBAccessAlarmHistory As clsDBAccessAlarmHistory, ByRef lDivFileCount As Integer, ByRef modDbAccess As modDbAccess) As Integer
        '機能　：分割ファイル対応ノードのアラームファイル取得処理

        Dim lRtStatus As Integer '自モジュール内部処理を返すためのメンバー変数
        Dim lFuncStatus As Integer
        Dim sErrorMsg As String

        Dim nNodeCounter As Short
        Dim IsLogTableExisted As Boolean
        Dim sNodeCfAlarmFilePath As String
        Dim sCfAlarmFileName As String
        Dim sWorkFilePath As String
        Dim BaseNodeCfFileListColl As Collection
        Dim TmpLoopNodeCfFileListColl As Collection
        Dim DiffNodeCfFileListColl As New Collection
        Dim CfErrorFileListColl As Collection
        Dim UpdateCfFileListFilePath As String
        Dim lReadRecordSize As Integer
        Dim aSearchCriteria() As String
        Dim sWorkCfFileListFolder As String
        Dim bTmpInitialProcFlg As Boolean

        aSearchCriteria = New String() {""}

        '結果を初期化
        lRtStatus = 0

        '作業用CFファイルリストフォルダパスの作成
        sWorkCfFileListFolder = My.Application.Info.DirectoryPath & "\" & DF_CfFileListFolder & "_" & ActionId

        ' Same folder rule as GetAlarm_GP; it must stay in step with MakeCfFileListFolder.
        If InStr(My.Application.Info.DirectoryPath, strSystemDrive, CompareMethod.Text) <> 0 Then
            sWorkCfFileListFolder = _
            System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData) & strTemporaryDataPath & _
            DF_CfFileListFolder & "_" & ActionId

            If Not (System.IO.Directory.Exists(sWorkCfFileListFolder)) Then
                Dim objDir As New System.IO.DirectoryInfo(sWorkCfFileListFolder)
                objDir.Create()
            End If
        End If
        '---------------------------------------------------------


        sCfAlarmFileName = ActionId & "_" & cNode.NodeName & ".dat"
        sNodeCfAlarmFilePath = sWorkCfFileListFolder & "\" & sCfAlarmFileName
        sWorkFilePath = sWorkCfFileListFolder & "\" & ActionId & "_" & cNode.NodeName & "_" & VB6.Format(Now, "yyyyMMddhhnnss") & ".dat"

        'ベースファイル処理対象ファイル決定
        If System.IO.File.Exists(sNodeCfAlarmFilePath) = True Then
            UpdateCfFileListFilePath = sWorkFilePath  'ﾃﾞﾌｫﾙﾄの更新対象はアクション別一時フォルダ上の日付付ファイル名(Workファイル)
            IsLogTableExisted = True

        Else
            UpdateCfFileListFilePath = sNodeCfAlarmFilePath  'ﾃﾞﾌｫﾙﾄの更新対象はアクション別一時フォルダ上の前回処理時に作成したファイル
            IsLogTableExisted = False
        End If

        'ファイルリスト配列取得(処理対象のCFからデータ収集)
        lReadRecordSize = 0
        ' Records here carry a folder name (bFolderName), which IsCollectTargetFolder later checks
        ' against lDivFileCount.
        lFuncStatus = EasyGetListRecursivelyInCard(cNode.NodeName, DF_CFFolderName, lReadRecordSize, UpdateCfFileListFilePath)
        '----------------------------------------------------------------------------------------------

        '---- 収集処理 ----
        'ファイルリスト取得成功
        '----------------------------------------------------------------------------------------------
        If lFuncStatus = 0 Then

            'ファイルリストファイル無　かつ　処理対象ノードDefaultSync設定無 の場合、処理スキップ
            If IsLogTableExisted = False And cNode.CheckSync = False Then
                ' As in GetAlarm_GP, the jump keeps the card list just written as the saved list,
                ' so only later changes get loaded.
                GoTo GetAlarmSkip
            End If


            '//  エラーファイルリストコレクションの作成
            CfErrorFileListColl = New Collection

            'ブロックごとの処理
            For nNodeCounter = constStartBlock To constEndBlock

                If cNode.Item(nNodeCounter) = True Then
                    BaseNodeCfFileListColl = New Collection
                    TmpLoopNodeCfFileListColl = New Collection
                    'ベースとなるファイルリストファイルが存在している場合
                    If IsLogTableExisted = True Then
                        'ファイルリストファイルの配列(ベース、仮)を取得
                        lFuncStatus = ReadCfFileListData_AGP(sNodeCfAlarmFilePath, nNodeCounter, 0, BaseNodeCfFileListColl, cNode.NodeType, True)
                        ' The saved list was read with checkAnotherStructSize True, so a saved
                        ' list in the 32-byte format gives status 0 with an empty base, and the
                        ' whole current list is then loaded.
                        If lFuncStatus = 0 Then
                            ' The current list must again hold exactly lReadRecordSize records of
                            ' 292 bytes.
                            lFuncStatus = ReadCfFileListData_AGP(sWorkFilePath, nNodeCounter, lReadRecordSize, TmpLoopNodeCfFileListColl, cNode.NodeType, False)
                        End If
                    Else
                        'ベースとなるファイル情報がない場合は、CFから取得したデータをそのまま利用
                        lFuncStatus = ReadCfFileListData_AGP(sNodeCfAlarmFilePath, nNodeCounter, lReadRecordSize, BaseNodeCfFileListColl, cNode.NodeType, False)
                        ' As in GetAlarm_GP, the card's list at the saved path has just been read
                        ' as the base, and DiffCfFile_AGP returns it whole.
                        TmpLoopNodeCfFileListColl = Nothing

                    End If

                    If lFuncStatus = 0 Then
                        If BaseNodeCfFileListColl Is Nothing And TmpLoopNodeCfFileListColl Is Nothing Then
                            '処理なし
                        Else
                            bTmpInitialProcFlg = cNode.CheckSync
                            ' Matches entries by FilePath rather than by file name.
                            DiffCfFile_AGP(BaseNodeCfFileListColl, TmpLoopNodeCfFileListColl, bTmpInitialProcFlg, IsLogTableExisted, DiffNodeCfFileListColl)

                            If BaseNodeCfFileListColl Is Nothing And TmpLoopNodeCfFileListColl IsNot Nothing Then
                                sErrorMsg = cNode.NodeName

                                ' lDivFileCount is passed on so only files in the collected
                                ' folders get loaded.
                                lFuncStatus = WriteDB_CfFile_AGP(sErrorMsg, DiffNodeCfFileListColl, nNodeCounter, objDBAccessAlarmHistory, CfErrorFileListColl, lDivFileCount, modDbAccess)
                                If lFuncStatus <> 0 Then
                                    If lRtStatus = 0 Then
                                        lRtStatus = lFuncStatus
                                    End If
                                End If

                            Else
                                If Not (IsLogTableExisted = False And cNode.CheckSync = False) Then
                                    sErrorMsg = cNode.NodeName
                                    ' Errors raised again by WriteDB_CfFile_AGP are not caught
                                    ' here either, so they leave this function before the list
                                    ' files are updated.
                                    lFuncStatus = WriteDB_CfFile_AGP(sErrorMsg, DiffNodeCfFileListColl, nNodeCounter, objDBAccessAlarmHistory, CfErrorFileListColl, lDivFileCount, modDbAccess)
                                    If lFuncStatus <> 0 Then
                                        If lRtStatus = 0 Then
                                            lRtStatus = lFuncStatus
                                        End If
                                    End If

                                End If
                            End If

                            DiffNodeCfFileListColl = Nothing

                        End If
                    Else
                        'CFアクセスエラーなどで、本ファイルの取得処理に失敗
                        GetLastError(lFuncStatus, aSearchCriteria)
                        OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
                        If lRtStatus = 0 Then
                            lRtStatus = lFuncStatus
                        End If
                    End If

                    '要素解放
                    BaseNodeCfFileListColl = Nothing
                    TmpLoopNodeCfFileListColl = Nothing
                End If

            Next 'ブロックごとの処理

            'ファイルリストファイルの更新
            If System.IO.File.Exists(sWorkFilePath) = True Then
                'Workファイルがあった場合に、ファイルリストファイルを置換
                ReName_Renamed(sNodeCfAlarmFilePath, sWorkFilePath)
            End If
            ' Writes back the 292-byte old records of failed entries, at the record numbers taken
            ' from the current list.
            UpdateCfFileList_ErrorList_AGP(sNodeCfAlarmFilePath, CfErrorFileListColl)
            CfErrorFileListColl = Nothing
            '----------------------------------------------------------------------------------------------

        ElseIf lFuncStatus <> 0 Then   'CFカード取り出し中 または CFカード未接続 または それ以外のエラー
            OutPutLog(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, "", objDBAccessAlarmHistory.ApiName, objDBAccessAlarmHistory.ActionName)
            If lRtStatus = 0 Then
                lRtStatus = lFuncStatus
            End If

        End If

        '一時ファイル削除
        If IsLogTableExisted = False And lReadRecordSize = 0 Then
            ' As in GetAlarm_GP, a record count of 0 removes the list written this run: the saved
            ' path on a first run, or the work file otherwise.
            KillCfFileList(sNodeCfAlarmFilePath)
        ElseIf IsLogTableExisted = True And lReadRecordSize = 0 Then
            KillCfFileList(sWorkFilePath)
        End If

GetAlarmSkip:

        Return lRtStatus

    End Function

    ''' <summary>
    ''' Same write-back as UpdateCfFileList_ErrorList but with 292-byte records, so RecordNo 2
    ''' starts at byte 292. Only clsCfFileListAGP entries are written.
    ''' </summary>
    Private Function UpdateCfFileList_ErrorList_AGP(ByRef BaseNodeCfAlarmFilePath As String, ByRef oCfErrorFileListCollection As Collection) As Integer
        '機能　： エラーとなったファイルの前回情報をファイルリストファイルに書き戻す（次回処理で再処理する為）
        '戻り値： 0:成功　0以外:失敗

        Dim hFileFuncStatus As Integer    '0以外失敗
        Dim nFileHandle As Short
        Dim objFileList As clsCfFileListAGP
        Dim tmpFileList As tp_CfFileListAGP
        Dim target As Object

        'ファイルオープン後エラーなど発生した場合
        On Error GoTo UpdateCfFileList_AGP_ERROR

        '初期化
        tmpFileList.Initialize()

        hFileFuncStatus = 0

        '出力条件作成
        If oCfErrorFileListCollection Is Nothing = True Then
            Return hFileFuncStatus  'Nothingの場合、処理を行わない
        ElseIf oCfErrorFileListCollection.Count = 0 Then
            Return hFileFuncStatus
        End If

        'ログファイルを上書きオープンする
        nFileHandle = FreeFile()
        On Error GoTo UpdateCfFileList_AGP_OPEN_ERROR
        FileOpen(nFileHandle, BaseNodeCfAlarmFilePath, OpenMode.Random, , , Len(tmpFileList))
        On Error GoTo UpdateCfFileList_AGP_PUT_ERROR

        For Each target In oCfErrorFileListCollection

            If TypeOf target Is clsCfFileListAGP Then

                objFileList = target
                'Record指定
                FilePut(nFileHandle, objFileList.OldFileListData, objFileList.RecordNo)

                '解放
                objFileList = Nothing
            End If
        Next

        'ログファイルをクローズする
        FileClose(nFileHandle)
        Return hFileFuncStatus

UpdateCfFileList_AGP_ERROR:
        Call SetError(-1062205951, Err.Description)
        Return 1

UpdateCfFileList_AGP_OPEN_ERROR:
        Call SetError(-1062205951, Err.Description)
        Return 1

UpdateCfFileList_AGP_PUT_ERROR:
        Call SetError(-1062205951, Err.Description)
        objFileList = Nothing
        FileClose(nFileHandle)
        Return 1

    End Function

    ''' <summary>
    ''' Differs from WriteDB_CfFile in three ways: entries are keyed by FilePath, each file is
    ''' copied from its own FolderName, and files whose folder IsCollectTargetFolder rejects are
    ''' passed over. Those files are neither loaded nor added to the error list, so the saved list
    ''' records them as seen, and they come up again only if their timestamp or size changes.
    ''' </summary>
    Private Function WriteDB_CfFile_AGP(ByRef sNodeName As String, ByRef CfFileListCollection As Collection, ByRef lBlockNo As Short, ByRef objDBAccessAlarmHistory As clsDBAccessAlarmHistory, ByRef CfErrorListCollection As Collection, ByRef lDivFileCount As Integer, ByRef modDbAccess As modDbAccess) As Integer

        '機能　:CFカードから取得したファイルをアクション別一時ノードフォルダ上に保存する
        '　　　　保存後のファイルをDB登録処理を行う

        Dim lReadFileSize As Integer
        Dim i As Integer
        Dim lFuncStatus As Integer
        Dim lDBFuncStatus As Short
        Dim lPreProcStatus As Short
        Dim lSaveStatus As Short
        Dim lAfterProcStatus As Short
        Dim lRtStatus As Integer
        Dim sQuery As String
        Dim objFileList As clsCfFileListAGP
        Dim sCfDbTmpFileName As String
        Dim sErrorMessage As String
        Dim errObj As Object
        Dim aSearchCriteria() As String
        Dim target As Object

        ' True only for an entry in a collected folder whose card check passed. It gates the DB
        ' work, the copy-error branch and the CSV delete.
        Dim bCfOnline As Boolean

        'データ切れエラーなど発生時にError中断する
        On Error GoTo WriteDB_CfFile_AGP_ERROR
        lRtStatus = 0
        sQuery = ""
        aSearchCriteria = New String() {""}

        '書き込み対象が存在しない場合、処理スキップ
        If CfFileListCollection Is Nothing Then
            Exit Function
        End If

        '//  日次テーブル更新データの準備
        sCfDbTmpFileName = objDBAccessAlarmHistory.TempFolderName & _
        objDBAccessAlarmHistory.ActionName & "_" & sNodeName & "_" & CStr(lBlockNo) & ".csv"


        For Each target In CfFileListCollection

            lFuncStatus = 0
            bCfOnline = False

            If TypeOf target Is clsCfFileListAGP Then
                objFileList = target
                'オンライン確認
                lFuncStatus = EasyIsCFCardM(objDBAccessAlarmHistory.ProServerHandle, sNodeName)

                If lFuncStatus <> 0 Then 'CFカード取り出し中
                    sErrorMessage = ""
                    SetError(lFuncStatus, sErrorMessage)
                    ' A missing card here adds the entry to the error list at once, without
                    ' logging it through OutputErrorMessageEx or changing the returned status.
                    CfErrorListCollection.Add(objFileList, objFileList.FilePath)
                Else
                    '収集対象フォルダの場合のみ
                    If IsCollectTargetFolder(lDivFileCount, objFileList.FolderName) = True Then
                        ' The file is read from its own folder, not from DF_CFFolderName as in
                        ' WriteDB_CfFile.
                        bCfOnline = True

                        'CfファイルをCFからノードフォルダにコピー
                        lFuncStatus = EasyFileReadInCfCard(sNodeName, objFileList.FolderName, objFileList.FileName, sCfDbTmpFileName, lReadFileSize)

                        If lFuncStatus <> 0 Then 'CFカード未接続、取り出し中、エラー
                            sErrorMessage = ""
                            SetError(lFuncStatus, sErrorMessage)
                        End If
                    End If

                End If

                ' Same retry rules as WriteDB_CfFile: up to RetryCount + 1 attempts, a save result
                ' of -3 stops at once, and only a failure on the last attempt puts the entry in
                ' the error list.
                If lFuncStatus = 0 And bCfOnline = True Then 'ファイルコピー
                    'リトライ対応
                    For i = 0 To objDBAccessAlarmHistory.RetryCount
                        'DB接続
                        lDBFuncStatus = objDBAccessAlarmHistory.DbOpen()

                        If lDBFuncStatus = 0 Then
                            'DB日次更新処理の実行
                            On Error GoTo DB_GetValue_AGP_Error
                            lSaveStatus = -1

                            '前処理
                            lPreProcStatus = modDbAccess.DbPreProcess(sQuery)
                            If lPreProcStatus < 0 Then
                                GetLastError(lFuncStatus, aSearchCriteria)
                                OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
                                If lRtStatus = 0 Then
                                    lRtStatus = lFuncStatus
                                End If
                            End If

                            If lPreProcStatus <> -1 Then
                                lSaveStatus = CShort(DbCfAlarmSave(objDBAccessAlarmHistory.ActionId, sNodeName, lBlockNo, sCfDbTmpFileName, sQuery, objDBAccessAlarmHistory.SQLTimeout, modDbAccess))

                                If lSaveStatus <> 0 Then
                                    GetLastError(lFuncStatus, aSearchCriteria)
                                    OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
                                    If lRtStatus = 0 Then
                                        lRtStatus = lFuncStatus
                                    End If
                                End If

                                'レコード数上限エラーの場合はリトライしない
                                If lSaveStatus = -3 Then
                                    i = objDBAccessAlarmHistory.RetryCount
                                End If
                            End If

                            'エラーとなったレコードを格納
                            If lSaveStatus <> 0 And i = objDBAccessAlarmHistory.RetryCount Then
                                CfErrorListCollection.Add(objFileList, objFileList.FilePath)
                            End If

                            '後処理
                            If lPreProcStatus <> -1 Then
                                lAfterProcStatus = modDbAccess.DbAfterProcess(sQuery, objDBAccessAlarmHistory.SQLTimeout)
                                If lAfterProcStatus <> 0 Then
                                    GetLastError(lFuncStatus, aSearchCriteria)
                                    OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
                                    If lRtStatus = 0 Then
                                        lRtStatus = lFuncStatus
                                    End If
                                End If
                            End If

                            '--- 終了処理 ---
                            On Error GoTo WriteDB_CfFile_AGP_ERROR

                            objDBAccessAlarmHistory.DbClose()
                        Else
                            'DB Open Error
                            '--- Retry 最後だった場合
                            If i = objDBAccessAlarmHistory.RetryCount Then
                                '--- エラー番号、メッセージの退避
                                GetLastError(lFuncStatus, aSearchCriteria)
                                OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
                                If lRtStatus = 0 Then
                                    lRtStatus = lFuncStatus
                                End If
                                'エラーとなったレコードを格納
                                CfErrorListCollection.Add(objFileList, objFileList.FilePath)
                            End If
                        End If

                        If lDBFuncStatus = 0 And lSaveStatus = 0 Then
                            Exit For
                        End If
                    Next 'Retryのループ終了

                ElseIf bCfOnline = True Then 'ファイルコピー実施中のエラー
                    '--- エラー情報格納 ---
                    CfErrorListCollection.Add(objFileList, objFileList.FilePath)
                    ' Only a failed copy reaches here: the entry was in a collected folder and the
                    ' card was present.
                    OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
                    If lRtStatus = 0 Then
                        lRtStatus = lFuncStatus
                    End If
                End If

                '解放
                objFileList = Nothing
                target = Nothing

                'DB処理終了後のファイルの削除
                If bCfOnline = True And System.IO.File.Exists(sCfDbTmpFileName) = True Then
                    ' Only files that were copied can have left a CSV, so only those delete it.
                    Kill(sCfDbTmpFileName)
                End If

            End If

        Next

        Return lRtStatus

DB_GetValue_AGP_Error:

        errObj = Err.Number

        If lPreProcStatus <> -1 Then
            lAfterProcStatus = modDbAccess.DbAfterProcess(sQuery, objDBAccessAlarmHistory.SQLTimeout)
            If lAfterProcStatus <> 0 Then
                GetLastError(lFuncStatus, aSearchCriteria)
                OutputErrorMessageEx(objDBAccessAlarmHistory.ProServerHandle, lFuncStatus, aSearchCriteria, objDBAccessAlarmHistory.ApiName & objDBAccessAlarmHistory.ActionName)
            End If
        End If

        modDbAccess.DbClose()

        '--- エラーの再発行 ---
        Err.Clear()
        ' Raised from the handler, so the error passes to GetAlarm_AGP, as in WriteDB_CfFile.
        Err.Raise(errObj)

        Return lRtStatus

WriteDB_CfFile_AGP_ERROR:

        errObj = Err.Number
        'エラーとなったアラームファイルは次回処理時に再度実施
        modDbAccess.DbClose()
        Err.Clear()

        ' As in WriteDB_CfFile, the caller's error list is replaced by every file of this block
        ' before the error is raised again.
        CfErrorListCollection = CfFileListCollection

        objFileList = Nothing
        target = Nothing

        Err.Raise(errObj)

        Return lRtStatus

    End Function

    ''' <summary>
    ''' Same comparison as DiffCfFile, over clsCfFileListAGP entries matched by FilePath. An entry
    ''' loads when it is missing from the base or its timestamp or size differ, and an empty result
    ''' comes back as Nothing.
    ''' </summary>
    Private Sub DiffCfFile_AGP(ByRef BaseCfFileListCollection As Collection, ByRef TmpCfFileListCollection As Collection, ByRef SyncStatus As Boolean, ByRef bInitProcStatus As Boolean, ByRef diffCfFileListCollection As Collection)
        '機能　：前回のファイルリスト(BaseCfFileListCollection)と今回のファイルリスト(TmpCfFileListCollection)を比較し、
        '　　　　追加・更新されたファイルを diffCfFileListCollection に格納する

        Dim BaseCfFileListColl As Collection
        Dim TmpCfFileListColl As Collection

        Dim BaseObj, TmpObj As Object
        Dim objBaseFileList, objTmpFileList, objDiffFileList As clsCfFileListAGP

        diffCfFileListCollection = Nothing
        diffCfFileListCollection = New Collection '更新のあった差分データを取得する

        objDiffFileList = New clsCfFileListAGP

        ' Same precondition as in DiffCfFile: with bInitProcStatus False the base must not be
        ' Nothing.
        If bInitProcStatus = False Then '前回のファイルリストがない場合
            diffCfFileListCollection = BaseCfFileListCollection
        Else
            If BaseCfFileListCollection IsNot Nothing And TmpCfFileListCollection IsNot Nothing Then
                'ベースある、仮がある
                TmpCfFileListColl = TmpCfFileListCollection
                BaseCfFileListColl = BaseCfFileListCollection

                '初期化
                TmpObj = Nothing

                For Each TmpObj In TmpCfFileListColl
                    '要素解放
                    objTmpFileList = Nothing

                    If TypeOf TmpObj Is clsCfFileListAGP Then
                        objTmpFileList = TmpObj

                        '初期化
                        BaseObj = Nothing
                        objBaseFileList = Nothing

                        'ファイルパスをキーに検索
                        On Error Resume Next

                        ' The lookup key is FilePath, the same key ReadCfFileListData_AGP used
                        ' when filling the saved list.
                        BaseObj = BaseCfFileListColl(objTmpFileList.FilePath)

                        If Err.Number = 0 Then
                            On Error GoTo 0

                            If TypeOf BaseObj Is clsCfFileListAGP Then
                                'タイムスタンプとサイズの比較
                                objBaseFileList = BaseObj

                                If CompareFileTime(objBaseFileList.TimeStamp, objTmpFileList.TimeStamp) <> 0 Or objBaseFileList.FileListData.dwFileSize <> objTmpFileList.FileListData.dwFileSize Then
                                    '更新対象ファイルの条件　①ファイル名が一致、②更新日時が変更、③データサイズが更新されている
                                    objDiffFileList = objTmpFileList
                                    objDiffFileList.UpdateStatus = True
                                    objDiffFileList.OldFileListData = objBaseFileList.FileListData
                                    ' Keyed by FilePath like the lists it came from, so a FilePath
                                    ' occurs only once in the result.
                                    diffCfFileListCollection.Add(objDiffFileList, objDiffFileList.FilePath)

                                End If
                            End If
                        Else
                            '前回のデータにはない場合
                            Err.Clear()

                            objDiffFileList = objTmpFileList
                            objDiffFileList.UpdateStatus = True

                            diffCfFileListCollection.Add(objDiffFileList, objDiffFileList.FilePath)

                        End If

                    End If

                    '初期化
                    TmpObj = Nothing
                    objTmpFileList = Nothing
                    BaseObj = Nothing
                    objBaseFileList = Nothing
                    objDiffFileList = Nothing
                Next
            ElseIf BaseCfFileListCollection IsNot Nothing And TmpCfFileListCollection Is Nothing Then
                'すべて更新対象外
            ElseIf BaseCfFileListCollection Is Nothing And TmpCfFileListCollection IsNot Nothing Then
                'ベース無、仮あり
                'すべて更新対象
                diffCfFileListCollection = TmpCfFileListCollection
            Else
                'すべてNothing
                'すべて更新対象外
            End If
        End If

        If diffCfFileListCollection.Count = 0 Then
            diffCfFileListCollection = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Same reading rules as ReadCfFileListData, with 292-byte records. Each entry also gets its
    ''' trimmed folder name and is keyed by FilePath. With checkAnotherStructSize True, a file sized
    ''' in whole 32-byte records but not 292-byte ones is taken as the other format; for example 96
    ''' bytes, since 96 Mod 292 = 96 and 96 Mod 32 = 0.
    ''' </summary>
    Private Function ReadCfFileListData_AGP(ByRef sFileName As String, ByRef lBlockNo As Short, ByRef lRecordSize As Integer, ByRef CfFileListCollection As Collection, ByRef NodeType As Short, ByRef checkAnotherStructSize As Boolean) As Integer
        Dim nFilePtr As Short
        Dim lFileLen As Integer
        Dim lFileSeekPosition As Integer
        Dim tmpFileList As tp_CfFileListAGP
        Dim tmpBlankFileList As tp_CfFileListAGP
        Dim CfFileList As tp_CfFileListAGP
        Dim sFileName2 As String

        Dim lFuncStatus As Integer    '関数戻り値
        Dim objTmpFileList As clsCfFileListAGP

        Dim FileTimeStamp As FILETIME

        Dim i As Integer

        Dim tmp2FileList As tp_CfFileList

        'エラー発生時
        On Error GoTo ReadCfFileListData_AGP_ERROR

        'テンポラリ初期化
        tmpFileList.Initialize()
        tmpBlankFileList.Initialize()
        tmp2FileList.Initialize()
        sFileName2 = ""
        lFuncStatus = 0

        nFilePtr = FreeFile()

        '------------------------------------------------------------
        lFileLen = FileLen(sFileName)
        'ファイル長が１以上であれば処理を行う

        If lFileLen > 0 Then

            'ファイルサイズが構造体長の倍数でない場合
            If lFileLen Mod Len(tmpFileList) <> 0 Then

                If checkAnotherStructSize = True Then
                    '旧形式のファイルの場合
                    If lFileLen Mod Len(tmp2FileList) = 0 Then
                        CfFileListCollection = Nothing '要素なしの為
                        ReadCfFileListData_AGP = lFuncStatus
                        Exit Function
                    End If
                End If
                lFuncStatus = 1

                Call SetError(-1062205947, "")
                ReadCfFileListData_AGP = -1062205947
                Exit Function

            End If

            'レコード数の指定がある場合、ファイルのレコード数と一致しなければNG
            If lRecordSize <> 0 Then
                ' The record count reported for the listing must match the file: with lRecordSize
                ' 3 the file must hold exactly 3 records of Len(tmpFileList) bytes.
                If Not lFileLen / Len(tmpFileList) = lRecordSize Then
                    Call SetError(-1062205946, "")
                    ReadCfFileListData_AGP = -1062205947
                    Exit Function
                End If
            End If

            'ログファイルをオープンする
            On Error GoTo ReadCfFileListData_AGP_FileOpen_ERROR
            FileOpen(nFilePtr, sFileName, OpenMode.Random, , , Len(tmpFileList))

            On Error GoTo ReadCfFileListData_AGP_Read_ERROR

            lFileSeekPosition = 0
            Do While lFileSeekPosition < lFileLen
                tmpFileList = tmpBlankFileList
                CfFileList = tmpBlankFileList

                FileGet(nFilePtr, tmpFileList)

                lFileSeekPosition = lFileSeekPosition + Len(tmpFileList)

                objTmpFileList = New clsCfFileListAGP

                objTmpFileList.FileListData = tmpFileList
                'テンポラリの設定内容を取得
                CfFileList = tmpFileList

                '--- ファイル名作成処理 ---
                If GetCfFileName(objTmpFileList.FileListData.bFileName, objTmpFileList.FileListData.bExt, sFileName2) = 0 Then

                    objTmpFileList.FileName = sFileName2

                    lFuncStatus = CheckCfBlockNo(objTmpFileList.FileName, lBlockNo, NodeType)

                    '有効なファイル名の場合
                    If lFuncStatus = 0 Then

                        'ファイルタイムスタンプ取得
                        If GetCfFileTime(objTmpFileList.FileListData.bFileTimeStamp, FileTimeStamp) = 0 Then

                            objTmpFileList.TimeStamp = FileTimeStamp
                            objTmpFileList.BlockNo = lBlockNo
                            objTmpFileList.UpdateStatus = True
                            ' 1-based number of the record just read;
                            ' UpdateCfFileList_ErrorList_AGP writes back into that same record.
                            objTmpFileList.RecordNo = Seek(nFilePtr) - 1

                            For i = 0 To 8
                                CfFileList.bFileTimeStamp(i) = m_OldFileTimeStamp(i)
                            Next
                            objTmpFileList.OldFileListData = CfFileList
                            'フォルダ名の取得
                            objTmpFileList.FolderName = Trim(GetStringtoBytes(objTmpFileList.FileListData.bFolderName))

                            ' FolderName is filled in before the entry is added under its
                            ' FilePath. A FilePath already present makes Add raise, which ends in
                            ' ReadCfFileListData_AGP_Read_ERROR with Nothing.
                            CfFileListCollection.Add(objTmpFileList, objTmpFileList.FilePath)

                        Else
                            'error
                            lFuncStatus = 1
                            Exit Do
                        End If
                    Else
                        If lFuncStatus = 2 Then
                            lFuncStatus = 1
                            Exit Do
                        End If
                        lFuncStatus = 0 ' a record of another block is skipped, not an error
                    End If

                Else
                    lFuncStatus = 1
                    Exit Do
                End If
                '要素解放
                objTmpFileList = Nothing

            Loop

            '--- 終了処理 ---
            'ログファイルをクローズする
            FileClose(nFilePtr)
        End If

        'コレクションの要素がなければCollection要素解放
        If CfFileListCollection.Count = 0 Then
            CfFileListCollection = Nothing
        End If

        If lFuncStatus = 1 Then
            CfFileListCollection = Nothing
        End If

        '--- モジュールの戻り値をセット ---
        Return lFuncStatus

ReadCfFileListData_AGP_ERROR:

        Call SetError(-1062205951, Err.Description)

        '--- モジュールの戻り値をセット ---
        lFuncStatus = -1062205951
        CfFileListCollection = Nothing
        Return lFuncStatus

ReadCfFileListData_AGP_FileOpen_ERROR:

        Call SetError(-1062205951, Err.Description)

        '--- モジュールの戻り値をセット ---
        lFuncStatus = -1062205951
        CfFileListCollection = Nothing
        Return lFuncStatus

ReadCfFileListData_AGP_Read_ERROR:

        Call SetError(-1062205951, Err.Description)

        '--- モジュールの戻り値をセット ---
        lFuncStatus = -1062205951
        'ログファイルをクローズする
        FileClose(nFilePtr)

        'コレクションの要素解放
        CfFileListCollection = Nothing

        Return lFuncStatus

    End Function

    ''' <summary>
    ''' Decides from the divided-file count whether a card folder is loaded. With a count of 0 only
    ''' "ALARM" itself qualifies. Otherwise the folder must be "ALARM\" followed by five digits
    ''' whose value does not exceed 65535 divided by the count, minus one when the division is
    ''' exact.
    ''' </summary>
    Private Function IsCollectTargetFolder(ByRef lDivFileCount As Integer, ByRef sFolderName As String) As Boolean
        '--- 処理概要 ---
        'パラメータを元に、収集対象のCF内フォルダ名かどうかを判断し結果を返す
        '[パラメータ]
        '   lDivFileCount   :分割ファイル数
        '   sFolderName     :CF内フォルダ名
        '[対象フォルダ]
        '   分割ファイル数が0（分割なし）の場合
        '       "ALARM"
        '   分割ありの場合
        '       "ALARM\nnnnn"
        '----------------------
        Dim sWork As String
        Dim lWork As Integer
        Dim remainder As Integer
        Dim lMaxFolderNumber As Integer

        IsCollectTargetFolder = False

        ' With no divided files, only the top folder itself is collected.
        If lDivFileCount = 0 Then
            ' Len 5 together with equality to DF_CFFolderName means exactly "ALARM", so
            ' "ALARM\00001" is rejected when there are no divided files.
            If Len(sFolderName) = 5 And sFolderName = DF_CFFolderName Then
                IsCollectTargetFolder = True
            End If
        Else
            'Len = 11で、ALARM＼と数字のフォルダであれば対象
            If Len(sFolderName) = 11 And Left(sFolderName, 5) = DF_CFFolderName _
			 And Mid(sFolderName, 6, 1) = "\" Then
                '数字部分切り出し（"ALARM"+"\"の次から5文字）
                sWork = Mid(sFolderName, 7, 5)
                ' A folder such as "ALARM\00012" gives "00012" here, which CInt turns into 12.
                If Not IsNumber(sWork) Then Exit Function
                lWork = CInt(sWork)

                'フォルダ番号の上限を求める（65535を分割数で分ける）
                remainder = 65535 Mod lDivFileCount

                ' Worked: a count of 5 gives remainder 0 and a limit of 13107 - 1 = 13106. A count
                ' of 2 gives remainder 1 and (65535 - 1) / 2 = 32767. A count of 65535 gives 1 - 1
                ' = 0, so only "ALARM\00000" is collected.
                If remainder = 0 Then
                    lMaxFolderNumber = CInt(65535 / lDivFileCount - 1)
                Else
                    lMaxFolderNumber = CInt((65535 - remainder) / lDivFileCount)
                End If

                ' The limit is inclusive. With a limit of 13106, folder 13106 is collected and
                ' folder 13107 is not.
                If Not lWork > lMaxFolderNumber Then  '上限以下であれば対象
                    IsCollectTargetFolder = True
                End If

            End If

        End If

    End Function

End Module
