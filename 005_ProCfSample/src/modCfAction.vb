' Samples data files from a node's CF card into the database. It lists the card, compares the
' listing with the list saved on the previous pass, stores each new or changed file through a CSV
' copy, then may delete old stored files from the card. GetCfNodeInfo picks the GP path, which
' uses the single LOG folder, or the AGP path, which uses block folders SAMP01 to SAMP64,
' optionally split into numbered subfolders. Both paths run the same chain: a native call writes a
' listing file, ReadCfFileListData_* parses its fixed-size records into a Collection, DiffCfFile*
' picks the changed entries, WriteDB_CfFile_Sample* stores them, DelCfFiles* removes card files,
' and UpdateCfFileList_ErrorList* rewrites the records of failed files so the next pass finds them
' again. The shared m_OldFileTimeStamp template must be filled by SetOldFileTimeStamp before any
' listing is read.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' The only module-level state is m_OldFileTimeStamp, which SetOldFileTimeStamp writes and both
''' list readers read. Everything else passes through parameters and through the listing files kept
''' in the per-action sample folders.
''' </summary>
Module modCfAction
	
	'CFカードの全領域のサンプリングを行う。
	'Procfのサンプルアプリケーションモジュール
	
	'CFファイル一覧レコード構造体
	Public Structure tp_CfFileList
		''' <summary>
		''' Each VBFixedArray(n) holds n+1 bytes (bounds 0 to n). A record is therefore a 9-byte
		''' name, 4-byte extension, 3 filler bytes, 4-byte size, 9-byte timestamp and 3 more filler
		''' bytes. VB file I/O reads the fields in declaration order, and Len of this structure sets
		''' the record length the readers and UpdateCfFileList_ErrorList use.
		''' </summary>
		<VBFixedArray(8)> Public bFileName() As Byte
		<VBFixedArray(3)> Public bExt() As Byte
		<VBFixedArray(2)> Public bDummy() As Byte
		''' <summary>
		''' DiffCfFile compares this value with the previous listing's value, and a size change
		''' alone marks a file as updated.
		''' </summary>
		Public dwFileSize As Integer
		''' <summary>
		''' GetCfFileTime parses this as ASCII hex text: bytes 0-3 give the DOS time and bytes 4-7
		''' the DOS date. It rejects any array whose upper bound is not 8.
		''' </summary>
		<VBFixedArray(8)> Public bFileTimeStamp() As Byte
		<VBFixedArray(2)> Public bDummy2() As Byte
		''' <summary>
		''' 初期化
		''' </summary>
		Public Sub Initialize()
			' The ReDim upper bounds match the VBFixedArray attributes. Array fields of a default
			' structure instance are Nothing until allocated, so this must run before code writes
			' into them.
			ReDim bFileName(8)
			ReDim bExt(3)
			ReDim bDummy(2)
			ReDim bFileTimeStamp(8)
			ReDim bDummy2(2)
		End Sub
	End Structure

    'ADD 2010/02/15 CFカードのサンプリング機能拡張
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> Public Structure tp_CfFileListAGP
        ''' <summary>
        ''' Same leading fields as tp_CfFileList, then a 261-byte folder name and a 2-byte filler,
        ''' 292 bytes in all against 32 for the GP record. Each reader uses the difference in record
        ''' size to recognise a listing written in the other format.
        ''' </summary>
        <VBFixedArray(8)> Public bFileName() As Byte
        <VBFixedArray(3)> Public bExt() As Byte
        <VBFixedArray(2)> Public bDummy() As Byte
        Public dwFileSize As Integer
        <VBFixedArray(8)> Public bFileTimeStamp() As Byte
        ''' <summary>
        ''' ReadCfFileListData_Sample_AGP trims this into FolderName. IsCollectTargetFolder,
        ''' WriteDB_CfFile_Sample_AGP and DelCfFile_AGP then use that name to decide, read and
        ''' delete per folder.
        ''' </summary>
        <VBFixedArray(260)> Public bFolderName() As Byte
        <VBFixedArray(1)> Public bDummy2() As Byte
        ''' <summary>
        ''' 初期化
        ''' </summary>
        Public Sub Initialize()
            ReDim bFileName(8)
            ReDim bExt(3)
            ReDim bDummy(2)
            ReDim bFileTimeStamp(8)
            ' These upper bounds mirror the attributes above. Keep both in step if a field size
            ' changes, or Len and the allocated arrays disagree.
            ReDim bFolderName(260)
            ReDim bDummy2(1)
        End Sub
    End Structure
	
	'ファイルの時間表記
	Public Structure FILETIME
		''' <summary>
		''' The layout matches the Win32 FILETIME (low and high halves of a 64-bit count), so it can
		''' be passed ByRef to the kernel32 declarations below.
		''' </summary>
		Public dwLowDateTime As Integer
		Public dwHighDateTime As Integer
	End Structure
	
	'ファイルの時間表記
	Public Structure SYSTEMTIME
		''' <summary>
		''' The field order mirrors the Win32 SYSTEMTIME. DelCfFile reads only year through second
		''' from it.
		''' </summary>
		Public wYear As Short
		Public wMonth As Short
		Public wDayOfWeek As Short
		Public wDay As Short
		Public wHour As Short
		Public wMinute As Short
		Public wSecond As Short
		Public wMilliseconds As Short
    End Structure

    'サンプリングモード
    Private Enum SampleModeEnum As Integer
        ''' <summary>
        ''' Passed to WriteDB_CfFile_Sample* as lSampleMode: GetSample_GP passes GP and
        ''' GetSample_AGP passes AGP.
        ''' </summary>
        GP = 0
        AGP = 1
    End Enum

	'変更履歴
	'Ver1.4.0

    'サンプリング対象ブロック番号の範囲
    Private Const constStartBlock As Short = 1
    ''' <summary>
    ''' The block numbers scanned by GetSample_AGP. Block n maps to card folder SAMPnn, so 1 to 64
    ''' covers SAMP01 to SAMP64, and IsCollectTargetFolder accepts the same range.
    ''' </summary>
    Private Const constEndBlock As Short = 64

    'CFファイル一覧ファイル格納フォルダ名
    Private Const DF_CfSampleFolder_GP As String = "CfSample_GP"
    ''' <summary>
    ''' Listings are kept in &lt;base&gt;\CfSample_GP_&lt;ActionId&gt; or
    ''' &lt;base&gt;\CfSample_AGP_&lt;ActionId&gt;. Each action therefore keeps its own previous
    ''' listings for each sampling mode.
    ''' </summary>
    Private Const DF_CfSampleFolder_AGP As String = "CfSample_AGP"

	' CFカード上のファイルのタイムスタンプとPro-Server内の前回のタイムスタンプを
	' 比較する場合のタイムスタンプテンプレート(この値とCFカード上のタイムスタンプが
	' 一致しているファイルは更新されていないためCF上のタイムスタンプを変換せずに利用する)
	'--------------------->(8文字目)    (byte = 0)
	Private m_OldFileTimeStamp(8) As Byte

	'タイムスタンプテンプレートの初期化
	Public Sub SetOldFileTimeStamp()
		' Fills the nine-byte template with eight ASCII digit characters and a trailing zero byte,
		' matching the nine-byte bFileTimeStamp field. The readers copy it into each entry's
		' OldFileListData, so it must run before the first read. Otherwise the copied template is
		' unfilled.
		m_OldFileTimeStamp(0) = Asc("0")
		m_OldFileTimeStamp(1) = Asc("0")
		m_OldFileTimeStamp(2) = Asc("0")
		m_OldFileTimeStamp(3) = Asc("0")
		m_OldFileTimeStamp(4) = Asc("0")
		m_OldFileTimeStamp(5) = Asc("0")
		m_OldFileTimeStamp(6) = Asc("2")
		m_OldFileTimeStamp(7) = Asc("1")
		m_OldFileTimeStamp(8) = 0
	End Sub

	'データロギングモードのとき、“LOG”  サンプリングモードのとき、“SAMP”
	Private Const DF_CFFolderName_GP As String = "LOG"
    'ADD 2010/02/15 CFカードのサンプリング機能拡張
    Private Const DF_CFFolderName_AGP As String = "SAMP"
    Private Const DF_CFFolderName As String = ""
	
	'ファイルの時間を比較
	Public Declare Function CompareFileTime Lib "kernel32" (ByRef lpFileTime1 As FILETIME, ByRef lpFileTime2 As FILETIME) As Integer
	'ファイルの時間表記をシステム時間表記に変換
	Public Declare Function FileTimeToSystemTime Lib "kernel32" (ByRef lpFileTime As FILETIME, ByRef lpSystemTime As SYSTEMTIME) As Integer
	'CF内のファイルの時間表記をファイルの時間表記に変換
	Public Declare Function DosDateTimeToFileTime Lib "kernel32.dll"  (ByVal wFatDate As Short, ByVal wFatTime As Short, ByRef lpFileTime As FILETIME) As Integer
	'サンプリングを行う単位
	Public Const DF_TableUnit_Day As String = "D"
	Public Const DF_TableUnit_Month As String = "M"
	Public Const DF_TableUnit_Year As String = "Y"
	Public Const DF_TableUnit_None As String = "N"
	Public Const DF_TableUnit_Specified As String = "S"
	
	''' <summary>
	''' This is matched with InStr and CompareMethod.Text, so any application path containing c:\ in
	''' either case, for example C:\Apps\Sampler, moves the listing folders under the common
	''' application data folder. Other paths keep them beside the executable.
	''' </summary>
	Private Const strSystemDrive As String = "C:\"
	''' <summary>
	''' Appended directly to the common application data folder and followed by the CfSample_*
	''' folder name. It starts and ends with a backslash, so the concatenations add no separators
	''' around it.
	''' </summary>
	Private Const strTemporaryDataPath As String = "\Peltetro\Pro-Server EX\content\ProCfSample\"
	
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Public Function GetCfNodeInfo
    ' &&&    機能名：   指定されたCF情報を取得しCollectionに格納
    ' &&&
    ' &&&    機能　：Pro-ServerのCFカードの情報を取得
    ' &&&            CFに対して排他制御がかかっているかどうかを確認する
    ' &&&            Dbにサンプリング範囲を書き込む
    ' &&&            メモリーカードが存在しない状態ならエラー
    ' &&&            DBに登録を行う
    ' &&&            メッセージの出力を行う
    ' &&&            Dbにサンプリング期間を書き込む
    ' &&&            一時の挿入テーブルを削除する。
    ' &&&            Pro-ServerのCFカードの情報を取得
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：clsNodeManagement　    ：サーバー情報クラス　　　　　　　　　（INPUT）
    ' &&&                  Integer                ：サーバーハンドル                    （INPUT）
    ' &&&                  Collection　           ：取得した情報をCallerに返す値（OUTPUT）  
    ' &&&
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
	Public Function GetCfNodeInfo(ByRef cNode As clsNodeManagement, ByRef ActionId As String, ByRef sActionName As String, ByRef sApiName As String, ByRef objDBAccessSampling As clsDBAccessSampling, ByRef modDbAccess As modDbAccess) As Integer
		
		' EasyGetCfDivFileCount fills this as a Short. Counts above 32767 therefore arrive
		' negative, and they are widened back to the range 0 to 65535 below before use.
		Dim lDivFileCount As Short '存在優先フォルダに存在するファイル数
		' lResult is never changed in this function, so each error branch returns the code it has
		' just received.
		Dim lResult As Integer
		Dim IntermediateResult As Integer
		Dim DivFileCountResult As Integer
		Dim StartRecNo As Integer '開始レコード番号
		Dim pCfName As IntPtr
		lResult = 0
		
		'***** CFカードが実装されていないとき処理を行わない *****
		If cNode.Checked = True Then
			' Each native call gets its own unmanaged ANSI copy of the node name, and the copy is
			' freed immediately after that call.
			pCfName = Marshal.StringToHGlobalAnsi(cNode.NodeName)
			IntermediateResult = modProEasy.EasyIsCFCardM(objDBAccessSampling.ProServerHandle, pCfName)
			Marshal.FreeHGlobal(pCfName)
			If IntermediateResult = 0 Then 'CFカードに対して排他制御がかかっていない
				' AGP and WinGP nodes share the block-folder path, and GP nodes use the single LOG
				' folder. Any other node type falls through with IntermediateResult still 0 from
				' the card check, so nothing is sampled and 0 is returned.
				If cNode.NodeType = modCommonFunction.enumNodeType.AGP Or cNode.NodeType = modCommonFunction.enumNodeType.WinGP Then 'AGP
                    '更新 V1.2.0
					'存在優先フォルダに存在するファイル数
					On Error GoTo JumpError
					' Only this call is guarded. A runtime error jumps to JumpError, and On Error
					' GoTo 0 right after restores normal propagation for the rest of the function.
					pCfName = Marshal.StringToHGlobalAnsi(cNode.NodeName)
					DivFileCountResult = modProEasyUnDoc.EasyGetCfDivFileCount(pCfName, lDivFileCount)
					Marshal.FreeHGlobal(pCfName)
					On Error GoTo 0
					' That specific code is treated as a count of 0, so the AGP path falls back to
					' the plain per-block listing instead of failing. Any other nonzero code is
					' logged and returned before any sampling.
					If DivFileCountResult = -1061224423 Then
						'CFカード未接続のときの戻り値
						lDivFileCount = 0
					Else
						'取得できている場合
						If DivFileCountResult <> 0 Then
							'異常の場合
							
							OutPutLog(objDBAccessSampling.ProServerHandle, DivFileCountResult, "", sApiName, sActionName)
							
							If lResult = 0 Then
								GetCfNodeInfo = DivFileCountResult
								Exit Function
							End If
							GetCfNodeInfo = lResult
							Exit Function
						End If
					End If
					
					' Worked example: a count of 40000 arrives as the Short -25536 and becomes
					' 40000 again, and -1 becomes 65535. A result of 0 makes GetSample_AGP use
					' EasyGetListInCfCard with the GP record format. A positive result selects the
					' recursive listing with the AGP record format.
					If lDivFileCount < 0 Then
						'マイナスの場合は+65536する
						StartRecNo = lDivFileCount + 65536
					Else
						StartRecNo = lDivFileCount
					End If
					
					' StartRecNo is passed in as GetSample_AGP's lDivFileCount argument.
					IntermediateResult = GetSample_AGP(cNode, ActionId, objDBAccessSampling, StartRecNo, modDbAccess)
				ElseIf cNode.NodeType = modCommonFunction.enumNodeType.GP Then 'GP
					IntermediateResult = GetSample_GP(cNode, ActionId, objDBAccessSampling, modDbAccess)
				End If
				' A nonzero code from the sampling path is returned without further logging here.
				If IntermediateResult <> 0 Then
					If lResult = 0 Then
						GetCfNodeInfo = IntermediateResult
						Exit Function
					End If
				End If
			Else
				' The card check failed, so its code is logged under the caller's API and action
				' names and returned without sampling.
				OutPutLog(objDBAccessSampling.ProServerHandle, IntermediateResult, "", sApiName, sActionName)
				If lResult = 0 Then
					GetCfNodeInfo = IntermediateResult
					Exit Function
				End If
			End If
		End If
		GetCfNodeInfo = lResult
		Exit Function
		
' Reached only from a runtime error in EasyGetCfDivFileCount. It logs a fixed code and returns it
' in place of any result.
JumpError: 
		'EasyGetCfDivFileCountでエラー発生した時を想定
		OutPutLog(objDBAccessSampling.ProServerHandle, -1062205898, "", sApiName, sActionName)
		If lResult = 0 Then
			lResult = -1062205898
		End If
		GetCfNodeInfo = lResult
	End Function
	
    ''''''UPDATE 2010/07/30  Addメソッドの引数を明示する
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function GetSample_AGP
    ' &&&    機能名：   Pro-Server内にあるcu1ファイルからサンプリングを行った
    ' &&&
    ' &&&    機能　：CF-List(cu1)ファイルの存在確認
    ' &&&            CF-List(cu1)ファイルの存在したならサンプリング対象CF-List(su1)ファイルを作成
    ' &&&            CF-List(cu1)ファイルの存在しない場合CF上のファイル一覧を取得し
    ' &&&            CF-List(cu1)ファイルに書き込む
    ' &&&            DBに登録を行う
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：clsNodeManagement　    ：サーバー情報クラス　　　　　　　　　（INPUT）
    ' &&&                  String                 : サンプリングを行うアクションID　　（INPUT）
    ' &&&                  Integer                ：サーバーハンドル                    （INPUT）
    ' &&&                  Integer                : 存在優先フォルダに存在するファイル数（INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2009/12/03
    ' &&&    更新都歴：
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
	Private Function GetSample_AGP(ByRef cNode As clsNodeManagement, ByRef ActionId As String, ByRef objDBAccessSampling As clsDBAccessSampling, ByRef lDivFileCount As Integer, ByRef modDbAccess As modDbAccess) As Integer
		
		' For each enabled block n it lists card folder SAMPnn into a listing file and compares
		' that with the listing saved for the block on the last pass. It then stores changed files
		' in the database, may delete old files from the card, and replaces the saved listing.
		' Failures reported as codes do not stop the loop: the first nonzero code is kept in
		' IntermediateResult and returned after all 64 blocks. Runtime errors re-raised by the
		' write helpers leave the function at once.
		Dim lResult As Integer
		Dim IntermediateResult As Integer
		Dim StartRecNo As Integer

		Dim CfFileListDataFullPath As String 'StrueのCFファイルのフルパス
		Dim BaseCfFileListDataPath As String '比較元フォルダパス
		Dim OldCfFileListDataFullPath As String '00000_PLC_001.DATへ移動してあったものがここに来る
		Dim BaseCfFileListDataFileName As String '比較元ファイル
		Dim TmpCfFileListDataFileName As String '挿入用一時ファイル
		Dim TmpCfFileListDataFullPath As String '挿入用一時ファイルのフルパス
		Dim CfIDataFullPath As String 'CF内ファイル一覧データファイルのフルパス
		Dim CfFileListCollection As New Collection
		Dim BaseCfFileListCollection As Collection, TmpCfFileListCollection As Collection
		Dim CfErrorFileListCollection As Collection
		Dim CfFolderName As String
		Dim ErrorString(0) As String
		Dim bDBAccessTransactionStatus As Boolean
		Dim bWriteDBStatus As Boolean
		Dim pFilePath As IntPtr
		Dim pFolderName As IntPtr
		
		IntermediateResult = 0
		' The default location is <exe folder>\CfSample_AGP_<ActionId>. This function creates the
		' folder only in the common application data case; in the executable-folder case
		' MakeCfFileListFolder has to create it.
		BaseCfFileListDataPath = VB6.GetPath & "\" & DF_CfSampleFolder_AGP & "_" & ActionId
		
		If InStr(VB6.GetPath, strSystemDrive, CompareMethod.Text) <> 0 Then
			BaseCfFileListDataPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & strTemporaryDataPath & DF_CfSampleFolder_AGP & "_" & ActionId
			If System.IO.Directory.Exists(BaseCfFileListDataPath) = False Then
				Dim dirInfo As IO.DirectoryInfo = New IO.DirectoryInfo(BaseCfFileListDataPath)
				' DirectoryInfo.Create also creates any missing parent folders along the path.
				dirInfo.Create()
			End If
		End If
		
		For Cnt As Integer = constStartBlock To constEndBlock
			' cNode's default indexed property is queried with the block number as a Short, and
			' only blocks for which it returns True are sampled.
			If cNode(CShort(Cnt)) = True Then
				' Right keeps the last two characters, so block 7 gives SAMP07 and block 64 gives
				' SAMP64.
				CfFolderName = DF_CFFolderName_AGP & Right("0" & CStr(Cnt), 2)
				
				' Per-block names: <ActionId>_<NodeName>_SAMPnn.dat is the listing kept from the
				' last pass. The same name with the current time appended as yyyyMMddhhnnss is
				' this pass's temporary listing.
				BaseCfFileListDataFileName = ActionId & "_" & cNode.NodeName & "_" & CfFolderName & ".dat"
				OldCfFileListDataFullPath = BaseCfFileListDataPath & "\" & BaseCfFileListDataFileName
				TmpCfFileListDataFileName = ActionId & "_" & cNode.NodeName & "_" & CfFolderName & "_" & VB6.Format(Now, "yyyyMMddhhnnss") & ".dat"
				TmpCfFileListDataFullPath = BaseCfFileListDataPath & "\" & TmpCfFileListDataFileName
				
				'***** CFファイル一覧ファイルの存在確認 *****
				If System.IO.File.Exists(OldCfFileListDataFullPath) = True Then
					CfFileListDataFullPath = TmpCfFileListDataFullPath
					bDBAccessTransactionStatus = True
				Else
					CfFileListDataFullPath = OldCfFileListDataFullPath
					bDBAccessTransactionStatus = False
				End If
				
                '更新 V1.2.0
				StartRecNo = 0
				' StartRecNo is reset to 0 for each block. It goes to the listing call, then to
				' the readers as their lRecordSize argument, and finally to the cleanup test at
				' the end of the block. A positive split count selects the recursive listing,
				' whose records also carry a folder name.
				If lDivFileCount > 0 Then
					pFilePath = Marshal.StringToHGlobalAnsi(CfFileListDataFullPath)
					pFolderName = Marshal.StringToHGlobalAnsi(cNode.NodeName)
					' pFolderName holds the node name, not a card folder; the block folder SAMPnn
					' is passed as a plain String.
					lResult = modProEasy.EasyGetListRecursivelyInCfCard(pFolderName, CfFolderName, StartRecNo, pFilePath)
					Marshal.FreeHGlobal(pFilePath)
					Marshal.FreeHGlobal(pFolderName)
				Else
					pFilePath = Marshal.StringToHGlobalAnsi(CfFileListDataFullPath)
					pFolderName = Marshal.StringToHGlobalAnsi(cNode.NodeName)
					lResult = modProEasy.EasyGetListInCfCard(pFolderName, CfFolderName, StartRecNo, pFilePath)
					Marshal.FreeHGlobal(pFilePath)
					Marshal.FreeHGlobal(pFolderName)
				End If
				' After a successful listing, a first pass with CheckSync off stops here. Continue
				' For also skips the end-of-block cleanup, so the listing just written stays as
				' the saved listing and nothing is stored or deleted this time.
				If lResult = 0 Then
					If bDBAccessTransactionStatus = False And cNode.CheckSync = False Then
                        Continue For
					End If
					
					' New collections are created for every block. The readers set their
					' collection argument to Nothing when a listing is empty or unreadable, or
					' when a saved listing turns out to be in the other record format.
					CfErrorFileListCollection = New Collection
					BaseCfFileListCollection = New Collection
					TmpCfFileListCollection = New Collection
					
					' The saved listing is read with checkAnotherStructSize True. If it is in the
					' other record format, the read yields Nothing with result 0, and the diff
					' then treats every current file as new. The current listing is read only if
					' the saved one read without error.
					If bDBAccessTransactionStatus = True Then
						CfIDataFullPath = OldCfFileListDataFullPath
						If lDivFileCount > 0 Then
							lResult = ReadCfFileListData_Sample_AGP(cNode, OldCfFileListDataFullPath, 0, BaseCfFileListCollection, Cnt, True)
						Else
							lResult = ReadCfFileListData_Sample(cNode, OldCfFileListDataFullPath, 0, BaseCfFileListCollection, Cnt, True)
						End If
						If lResult = 0 Then
							' CfIDataFullPath tracks the file being read, so the error branch
							' below deletes the listing that failed. If the saved listing is the
							' bad one, the next pass becomes a first pass for this block.
							CfIDataFullPath = TmpCfFileListDataFullPath
							If lDivFileCount > 0 Then
								lResult = ReadCfFileListData_Sample_AGP(cNode, TmpCfFileListDataFullPath, StartRecNo, TmpCfFileListCollection, Cnt, False)
							Else
								lResult = ReadCfFileListData_Sample(cNode, TmpCfFileListDataFullPath, StartRecNo, TmpCfFileListCollection, Cnt, False)
							End If
						End If
					Else
						'前回ファイルが存在しない場合
						CfIDataFullPath = OldCfFileListDataFullPath
						' First pass with CheckSync on: the freshly written listing is read as the
						' base, and TmpCfFileListCollection is set to Nothing. With
						' bDBAccessTransactionStatus False, the diff then returns that whole base
						' list.
						If lDivFileCount > 0 Then
							lResult = ReadCfFileListData_Sample_AGP(cNode, OldCfFileListDataFullPath, StartRecNo, BaseCfFileListCollection, Cnt, False)
						Else
							lResult = ReadCfFileListData_Sample(cNode, OldCfFileListDataFullPath, StartRecNo, BaseCfFileListCollection, Cnt, False)
						End If
						TmpCfFileListCollection = Nothing
					End If
					If lResult = 0 Then
						If lDivFileCount > 0 Then
							' The AGP diff, reader, writer and delete helpers run only when a
							' split count is set. A zero count uses the GP record format and
							' FileName keys even for AGP nodes.
							Call DiffCfFile_AGP(BaseCfFileListCollection, TmpCfFileListCollection, cNode.CheckSync, bDBAccessTransactionStatus, CfFileListCollection)
						Else
							Call DiffCfFile(BaseCfFileListCollection, TmpCfFileListCollection, cNode.CheckSync, bDBAccessTransactionStatus, CfFileListCollection)
						End If
						bWriteDBStatus = False
						' Two routes lead to the database write: a saved listing in the other
						' format (base Nothing, current present), or the ElseIf, whose test is the
						' negation of the Continue For test above. A Nothing change list makes the
						' writers return 0 at once.
						If BaseCfFileListCollection Is Nothing And Not TmpCfFileListCollection Is Nothing Then
							If lDivFileCount > 0 Then
								lResult = WriteDB_CfFile_Sample_AGP(cNode, CfFileListCollection, objDBAccessSampling, CfFolderName, SampleModeEnum.AGP, Cnt, CfErrorFileListCollection, lDivFileCount, modDbAccess)
							Else
								lResult = WriteDB_CfFile_Sample(cNode, CfFileListCollection, objDBAccessSampling, CfFolderName, SampleModeEnum.AGP, Cnt, CfErrorFileListCollection, modDbAccess)
							End If
                            bWriteDBStatus = True
                            If lResult <> 0 Then
                                If IntermediateResult = 0 Then IntermediateResult = lResult
                            End If
                        ElseIf (bDBAccessTransactionStatus = False And cNode.CheckSync = False) = False Then
							If lDivFileCount > 0 Then
								lResult = WriteDB_CfFile_Sample_AGP(cNode, CfFileListCollection, objDBAccessSampling, CfFolderName, SampleModeEnum.AGP, Cnt, CfErrorFileListCollection, lDivFileCount, modDbAccess)
							Else
								lResult = WriteDB_CfFile_Sample(cNode, CfFileListCollection, objDBAccessSampling, CfFolderName, SampleModeEnum.AGP, Cnt, CfErrorFileListCollection, modDbAccess)
							End If
                            bWriteDBStatus = True
                            If lResult <> 0 Then
                                If IntermediateResult = 0 Then IntermediateResult = lResult
                            End If
                        End If
						' Card files are deleted only after a write that returned 0, and
						' DelCfFiles* skips entries in CfErrorFileListCollection. The current
						' listing is used when it exists, otherwise the base listing from a first
						' pass.
						If bWriteDBStatus = True And lResult = 0 Then
							If TmpCfFileListCollection IsNot Nothing Then
								If lDivFileCount > 0 Then
									lResult = DelCfFiles_AGP(objDBAccessSampling.ProServerHandle, cNode, TmpCfFileListCollection, CfErrorFileListCollection)
								Else
									lResult = DelCfFiles(objDBAccessSampling.ProServerHandle, cNode, TmpCfFileListCollection, CfFolderName, CfErrorFileListCollection)
								End If
							Else
								If lDivFileCount > 0 Then
									lResult = DelCfFiles_AGP(objDBAccessSampling.ProServerHandle, cNode, BaseCfFileListCollection, CfErrorFileListCollection)
								Else
									lResult = DelCfFiles(objDBAccessSampling.ProServerHandle, cNode, BaseCfFileListCollection, CfFolderName, CfErrorFileListCollection)
								End If
							End If
							' A deletion failure is reported and recorded, but the listing
							' replacement and error patching below still run.
							If lResult <> 0 Then
								GetLastError(lResult, ErrorString)
                                OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, lResult, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
								If IntermediateResult = 0 Then IntermediateResult = lResult
							End If
						End If
						'更新されたものだけファイル名をかえる。
						If System.IO.File.Exists(TmpCfFileListDataFullPath) Then
							Call ReName_Renamed(OldCfFileListDataFullPath, TmpCfFileListDataFullPath)
						End If
						'Errリストを更新。Bin->Dat+Bin
						If lDivFileCount > 0 Then
							Call UpdateCfFileList_ErrorList_AGP(OldCfFileListDataFullPath, CfErrorFileListCollection)
						Else
							Call UpdateCfFileList_ErrorList(OldCfFileListDataFullPath, CfErrorFileListCollection)
						End If
						CfFileListCollection = Nothing
					Else
						' A listing could not be read. The code is reported, and the listing that
						' failed is deleted, together with the temporary listing when a saved one
						' existed.
						GetLastError(lResult, ErrorString)
                        OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, lResult, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
						If IntermediateResult = 0 Then IntermediateResult = lResult
						If bDBAccessTransactionStatus = True Then
							Call KillCfFileList(CfIDataFullPath)
							Call KillCfFileList(TmpCfFileListDataFullPath)
						Else
							Call KillCfFileList(CfIDataFullPath)
						End If
					End If
					' The collections are released for each block. While StartRecNo is still 0,
					' the end-of-block step then deletes the listing at the saved path after a
					' first pass, or the temporary listing when a saved one existed; after a
					' successful rename that file is already gone.
					BaseCfFileListCollection = Nothing
					TmpCfFileListCollection = Nothing
					CfErrorFileListCollection = Nothing
				Else
					' The listing call failed. The code is only logged and recorded, and the
					' end-of-block cleanup still runs.
					If lResult <> 0 Then
                        OutPutLog(objDBAccessSampling.ProServerHandle, lResult, "", objDBAccessSampling.ApiName, objDBAccessSampling.ActionName)
						If IntermediateResult = 0 Then IntermediateResult = lResult
					End If
				End If
				
				'CF-List(cu1)ファイルが存在しない場合、あらかじめ取得していたCF上のファイル一覧を書き込み
				If bDBAccessTransactionStatus = False And StartRecNo = 0 Then
					' 新規書き込み
					Call KillCfFileList(OldCfFileListDataFullPath)
				ElseIf bDBAccessTransactionStatus = True And StartRecNo = 0 Then
					' 更新書き込みの場合
					Call KillCfFileList(TmpCfFileListDataFullPath)
				End If
			End If
		Next 
		' Returns the first nonzero code recorded across all blocks, or 0.
		GetSample_AGP = IntermediateResult
	End Function
	
    ''''''UPDATE 2010/07/30  Addメソッドの引数を明示する
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function GetSample_GP
    ' &&&    機能名：   Pro-Server内にあるcu1ファイルからサンプリングを行った
    ' &&&
    ' &&&    機能　：CF-List(cu1)ファイルの存在確認
    ' &&&            CF-List(cu1)ファイルの存在したならサンプリング対象CF-List(su1)ファイルを作成
    ' &&&            CF-List(cu1)ファイルの存在しない場合CF上のファイル一覧を取得し
    ' &&&            CF-List(cu1)ファイルに書き込む
    ' &&&            DBに登録を行う
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：clsNodeManagement　    ：サーバー情報クラス　　　　　　　　　（INPUT）
    ' &&&                  String                 : サンプリングを行うアクションID　　（INPUT）
    ' &&&                  Integer                ：サーバーハンドル                    （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&　　 　　　　  2008/09/25 0byte書き込みエラー対応
    ' &&&　　　　　　　　CF-List(cu1)はPro-Server上に存在するファイルを使用してサンプリングをおこなう。
    '                  CFカードからcu1ファイルを削除することに対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
	Private Function GetSample_GP(ByRef cNode As clsNodeManagement, ByRef ActionId As String, ByRef objDBAccessSampling As clsDBAccessSampling, ByRef modDbAccess As modDbAccess) As Integer
		
		' Single-folder form of GetSample_AGP: one LOG folder, one saved listing per action and
		' node, the tp_CfFileList format, block number 0 and no split count. A first pass with
		' CheckSync off exits right after listing. That returns 0 and leaves the new listing as
		' the saved one, because the cleanup at the end is skipped.
		Dim lResult As Integer
		Dim IntermediateResult As Integer
		Dim StartRecNo As Integer

		Dim CfFileListDataFullPath As String 'StrueのCFファイルのフルパス
		Dim BaseCfFileListDataPath As String '比較元フォルダパス
		Dim OldCfFileListDataFullPath As String '00000_PLC_001.DATへ移動してあったものがここに来る
		Dim BaseCfFileListDataFileName As String '比較元ファイル
		Dim TmpCfFileListDataFileName As String '挿入用一時ファイル
		Dim TmpCfFileListDataFullPath As String '挿入用一時ファイルのフルパス
		Dim CfIDataFullPath As String 'CF内ファイル一覧データファイルのフルパス
		Dim CfFileListCollection As New Collection
		Dim BaseCfFileListCollection As Collection, TmpCfFileListCollection As Collection
		Dim CfErrorFileListCollection As Collection
		Dim ErrorString(0) As String
		Dim bDBAccessTransactionStatus As Boolean
		Dim bWriteDBStatus As Boolean
		Dim pFilePath As IntPtr
		Dim pNodeName As IntPtr
		
		IntermediateResult = 0
		' The same location rule as GetSample_AGP applies, with the CfSample_GP_ prefix.
		BaseCfFileListDataPath = VB6.GetPath & "\" & DF_CfSampleFolder_GP & "_" & ActionId
		
		If InStr(VB6.GetPath, strSystemDrive, CompareMethod.Text) <> 0 Then
			BaseCfFileListDataPath = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & strTemporaryDataPath & DF_CfSampleFolder_GP & "_" & ActionId
			If System.IO.Directory.Exists(BaseCfFileListDataPath) = False Then
				Dim dirInfo As IO.DirectoryInfo = New IO.DirectoryInfo(BaseCfFileListDataPath)
				dirInfo.Create()
			End If
		End If
		
		' The GP listing names have no block part: <ActionId>_<NodeName>.Dat, and for this pass
		' the same name with a yyyyMMddhhnnss stamp.
		BaseCfFileListDataFileName = ActionId & "_" & cNode.NodeName & ".Dat"
		OldCfFileListDataFullPath = BaseCfFileListDataPath & "\" & BaseCfFileListDataFileName
		TmpCfFileListDataFileName = ActionId & "_" & cNode.NodeName & "_" & VB6.Format(Now, "yyyyMMddhhnnss") & ".Dat"
		TmpCfFileListDataFullPath = BaseCfFileListDataPath & "\" & TmpCfFileListDataFileName
		
		'***** CFファイル一覧ファイルの存在確認 *****
		If System.IO.File.Exists(OldCfFileListDataFullPath) Then 'CFカード上のファイル一覧ファイル存在する
			CfFileListDataFullPath = TmpCfFileListDataFullPath
			bDBAccessTransactionStatus = True
		Else
			CfFileListDataFullPath = OldCfFileListDataFullPath
			bDBAccessTransactionStatus = False
		End If
		
        '更新 V1.2.0
		StartRecNo = 0
		pFilePath = Marshal.StringToHGlobalAnsi(CfFileListDataFullPath)
		pNodeName = Marshal.StringToHGlobalAnsi(cNode.NodeName)
		' The GP path lists only the LOG folder, through the non-recursive call.
		lResult = modProEasy.EasyGetListInCfCard(pNodeName, DF_CFFolderName_GP, StartRecNo, pFilePath)
		Marshal.FreeHGlobal(pFilePath)
		Marshal.FreeHGlobal(pNodeName)
		If lResult = 0 Then
			If bDBAccessTransactionStatus = False And cNode.CheckSync = False Then
				Exit Function
			End If
			
			CfErrorFileListCollection = New Collection
			BaseCfFileListCollection = New Collection
			TmpCfFileListCollection = New Collection
			
			If bDBAccessTransactionStatus = True Then
				CfIDataFullPath = OldCfFileListDataFullPath
                ' Unlike the AGP path, the saved listing is read with checkAnotherStructSize
                ' False. A saved listing whose size is not a multiple of the GP record therefore
                ' fails with the size error instead of being ignored.
                lResult = ReadCfFileListData_Sample(cNode, OldCfFileListDataFullPath, 0, BaseCfFileListCollection, 0, False)
                If lResult = 0 Then
                    CfIDataFullPath = TmpCfFileListDataFullPath
                    lResult = ReadCfFileListData_Sample(cNode, TmpCfFileListDataFullPath, StartRecNo, TmpCfFileListCollection, 0, False)
                End If
            Else
                '前回ファイルが存在しない場合
                CfIDataFullPath = OldCfFileListDataFullPath
                lResult = ReadCfFileListData_Sample(cNode, OldCfFileListDataFullPath, StartRecNo, BaseCfFileListCollection, 0, False)
                TmpCfFileListCollection = Nothing
            End If
			If lResult = 0 Then
				' DiffCfFile matches entries by FileName. Its result feeds WriteDB_CfFile_Sample
				' with the LOG folder and block 0.
				Call DiffCfFile(BaseCfFileListCollection, TmpCfFileListCollection, cNode.CheckSync, bDBAccessTransactionStatus, CfFileListCollection)
				bWriteDBStatus = False
				If BaseCfFileListCollection Is Nothing And Not TmpCfFileListCollection Is Nothing Then
					lResult = WriteDB_CfFile_Sample(cNode, CfFileListCollection, objDBAccessSampling, DF_CFFolderName_GP, SampleModeEnum.GP, 0, CfErrorFileListCollection, modDbAccess)
					bWriteDBStatus = True
					If lResult <> 0 Then
						If IntermediateResult = 0 Then IntermediateResult = lResult
					End If
				ElseIf (bDBAccessTransactionStatus = False And cNode.CheckSync = False) = False Then
					lResult = WriteDB_CfFile_Sample(cNode, CfFileListCollection, objDBAccessSampling, DF_CFFolderName_GP, SampleModeEnum.GP, 0, CfErrorFileListCollection, modDbAccess)
					bWriteDBStatus = True
					If lResult <> 0 Then
						If IntermediateResult = 0 Then IntermediateResult = lResult
					End If
				End If
				If bWriteDBStatus = True And lResult = 0 Then
					If TmpCfFileListCollection IsNot Nothing Then
                        ' Every deletion targets the LOG folder, because GP entries carry no
                        ' folder of their own.
                        lResult = DelCfFiles(objDBAccessSampling.ProServerHandle, cNode, TmpCfFileListCollection, DF_CFFolderName_GP, CfErrorFileListCollection)
					Else
                        lResult = DelCfFiles(objDBAccessSampling.ProServerHandle, cNode, BaseCfFileListCollection, DF_CFFolderName_GP, CfErrorFileListCollection)
					End If
					If lResult <> 0 Then
						GetLastError(lResult, ErrorString)
                        OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, lResult, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
						If IntermediateResult = 0 Then IntermediateResult = lResult
					End If
				End If
				'更新されたものだけファイル名をかえる。
				If System.IO.File.Exists(TmpCfFileListDataFullPath) = True Then
					' The same listing replacement and failed-record patching as in the AGP path,
					' so the next diff sees the new base.
					Call ReName_Renamed(OldCfFileListDataFullPath, TmpCfFileListDataFullPath)
				End If
				'Errリストを更新。Bin->Dat+Bin
				Call UpdateCfFileList_ErrorList(OldCfFileListDataFullPath, CfErrorFileListCollection)
				CfFileListCollection = Nothing
			Else
				GetLastError(lResult, ErrorString)
                OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, lResult, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
				If IntermediateResult = 0 Then IntermediateResult = lResult
				If bDBAccessTransactionStatus = True Then
					Call KillCfFileList(CfIDataFullPath)
					Call KillCfFileList(TmpCfFileListDataFullPath)
				Else
					Call KillCfFileList(CfIDataFullPath)
				End If
			End If
			BaseCfFileListCollection = Nothing
			TmpCfFileListCollection = Nothing
			CfErrorFileListCollection = Nothing
		Else
			If lResult <> 0 Then
                OutPutLog(objDBAccessSampling.ProServerHandle, lResult, "", objDBAccessSampling.ApiName, objDBAccessSampling.ActionName)
				If IntermediateResult = 0 Then IntermediateResult = lResult
			End If
		End If

        'CF-List(cu1)ファイルが存在しない場合、あらかじめ取得していたCF上のファイル一覧を書き込み
        If bDBAccessTransactionStatus = False And StartRecNo = 0 Then
            ' 新規書き込み
            Call KillCfFileList(OldCfFileListDataFullPath)
        ElseIf bDBAccessTransactionStatus = True And StartRecNo = 0 Then
            ' 更新書き込みの場合
            Call KillCfFileList(TmpCfFileListDataFullPath)
        End If
		' Returns the code kept in IntermediateResult, 0 when every step succeeded.
		GetSample_GP = IntermediateResult
    End Function

#Region "ファイル、フォルダコピー関係"

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Sub ReName_Renamed()   
    ' &&&    機能名：   挿入用一時ファイルを比較元ファイルへ移動する
    ' &&&
    ' &&&    機能　：比較元ファイルを削除し、挿入用一時ファイルを
    ' &&&            比較元ファイル名でコピーした後、一時ファイルを削除する
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：String                 : 先ファイル名(フルパス)            　　（INPUT）
    ' &&&                  String                 : 元ファイル名(フルパス)              （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Sub ReName_Renamed(ByRef Source As String, ByRef Destination As String)
        ' The first argument is deleted first and then receives a copy of the second argument,
        ' which is deleted last.
        Call KillCfFileList(Source)
        Call CpFile(Destination, Source)
        Call KillCfFileList(Destination)
    End Sub

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Sub CpFile()   
    ' &&&    機能名：   ファイルをコピーする
    ' &&&
    ' &&&    機能　：ファイルをコピーする
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：String                 : 元ファイル名(フルパス)            　　（INPUT）
    ' &&&                  String                 : 先ファイル名(フルパス)              （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Sub CpFile(ByRef Source As String, ByRef Destination As String)
        ' A thin wrapper over FileCopy with arguments in (from, to) order, the reverse of the
        ' order in which ReName_Renamed receives its paths.
        FileCopy(Source, Destination)
    End Sub

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Sub KillCfFileList()   
    ' &&&    機能名：   ファイルを削除
    ' &&&
    ' &&&    機能　：ファイルを削除する（Pro-Server内に一覧ファイルがあった場合そのファイルを
    ' &&& 　　　　　　削除する
    ' &&&
    ' &&&    返り値：なし
    ' &&&            引数：String                 : 削除するファイル名(フルパス)      （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Sub KillCfFileList(ByRef sFileName As String)
        '削除するファイルがあれば削除
        If System.IO.File.Exists(sFileName) = True Then
            ' Missing files are ignored, so callers can clear paths that may never have been
            ' created.
            Kill(sFileName)
        End If
    End Sub


#End Region

#Region "DB登録一般関数"


    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function WriteDB_CfFile_Sample()
    ' &&&    機能名：   書込み処理
    ' &&&
    ' &&&    機能　：書込み処理
    ' &&&            ファイルの存在を確認する
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：clsNodeManagement       ：サーバー情報クラス                 （INPUT）
    ' &&&                  Collection                :ファイル一覧(Cu1)コレクション     （INPUT）
    ' &&&                  clsDBAccessSampling      ：DBアクセス管理クラス                           （INPUT）
    ' &&&                  String                ：CF上のファイル場所名          （INPUT）
    ' &&&                  SampleModeEnum        ：サンプリングモード（GP / AGP) （INPUT）
    ' &&&                  Integer               ：グループ番号                  （INPUT）
    ' &&&                  Collection            :エラーファイルコレクション     （OUTPUT）

    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&　　　　　　　2008/01/11 データベースプロシージャコマンドタイムアウト設定対応
    ' &&&　　　　　　　2008/09/25 0byte書き込みエラー対応
    ' &&&　　　　　　　2008/09/25 0byte書き込みエラー追加対応　null書込み
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function WriteDB_CfFile_Sample(ByRef cNode As clsNodeManagement, ByRef CfFileListCollection As Collection, ByRef objDBAccessSampling As clsDBAccessSampling, ByRef sFolderName As String, ByRef lSampleMode As SampleModeEnum, ByRef lGroupNo As Integer, ByRef CfErrorListCollection As Collection, ByRef modDbAccess As modDbAccess) As Integer
        ' For each clsCfFileList entry it checks the card and converts the card file to a CSV at
        ' one shared temporary path. It then loads the CSV into the database, with up to
        ' RetryCount + 1 attempts. A file that cannot be read or stored is added to
        ' CfErrorListCollection under its FileName. It returns the first error code met, or 0, and
        ' returns 0 at once for a Nothing collection.
        Dim iRecordNumber As Integer
        Dim RetCode As Short
        On Error GoTo GoError

        Dim lResult As Integer
        Dim RecCount As Integer
        Dim FileNumber As Integer
        Dim CopyFilePath As String
        Dim RetsucType As String = ""
        Dim NodeName As String
        Dim Value As Object
        Dim CfFileListData As clsCfFileList
        Dim ErrorString(0) As String 'GetLastError用
        Dim iDbOpenResult As Short
        Dim iDbPreProcess As Short
        Dim iDbAfterProcess As Short
        Dim pCopyFilePath As IntPtr
        Dim pNodeName As IntPtr
        Dim ErrNumber As Object

        lResult = 0

        NodeName = cNode.NodeName

        If CfFileListCollection Is Nothing = True Then
            Exit Function
        End If

        ' One CSV path per action and node is reused for every file and deleted after each one, so
        ' the files are handled strictly one at a time.
        CopyFilePath = objDBAccessSampling.TempFolderName & objDBAccessSampling.ActionName & "_" & NodeName & ".csv"


        For Each Value In CfFileListCollection

            'gfCfFileInfoTable の書き込み
            If TypeOf Value Is clsCfFileList Then
                CfFileListData = CType(Value, clsCfFileList)

                FileNumber = 0
                'CFカードが接続されていないときはエラーとする
                '-----CF上のファイルがオープンされていないことを確認
                pNodeName = Marshal.StringToHGlobalAnsi(NodeName)
                ' The card check is repeated for every file, and a nonzero result skips both the
                ' read and the database step for that file.
                FileNumber = modProEasy.EasyIsCFCardM(objDBAccessSampling.ProServerHandle, pNodeName)
                Marshal.FreeHGlobal(pNodeName)
                If FileNumber <> 0 Then
                    Call SetError(FileNumber, "")
                Else
                    '-----CF上のファイルをCSVファイルに変換する
                    pCopyFilePath = Marshal.StringToHGlobalAnsi(CopyFilePath)
                    pNodeName = Marshal.StringToHGlobalAnsi(NodeName)
                    ' Converts the card file in sFolderName to a CSV at CopyFilePath;
                    ' DbCfSamplingSave then loads that CSV.
                    FileNumber = modProEasy.EasyFileReadInCfCard(pNodeName, sFolderName, CfFileListData.FileName, pCopyFilePath, iRecordNumber)
                    Marshal.FreeHGlobal(pCopyFilePath)
                    Marshal.FreeHGlobal(pNodeName)
                    If FileNumber <> 0 Then
                        Call SetError(FileNumber, "")
                    End If
                End If

                '書込みトランザクション
                If FileNumber = 0 Then
                    ' 2001/12/18 変更： 循環参照対策（暫定） ->
                    For RecCount = 0 To objDBAccessSampling.RetryCount
                        ' Retry loop: with RetryCount 2 there are up to three attempts (RecCount
                        ' 0, 1, 2). Each attempt opens the database, runs the pre-process, save
                        ' and after-process, then closes. A successful open combined with RetCode
                        ' 0 ends the loop early.
                        iDbOpenResult = objDBAccessSampling.DbOpen()
                        If iDbOpenResult = 0 Then
                            ' While the database is open, runtime errors go to JumpError so the
                            ' after-process and close still run before the error is re-raised.
                            ' GoError is restored just before DbClose.
                            On Error GoTo JumpError

                            ' 2004/09/17 追加：トランザクション対応（暫定） ->
                            'アクションログ削除前処理
                            iDbPreProcess = modDbAccess.DbPreProcess(RetsucType)
                            ' Any negative pre-process result is reported, but only -1 skips the
                            ' save and the after-process. Other negative values still continue to
                            ' the save.
                            If iDbPreProcess < 0 Then
                                ' FileNumber is reused as the code argument to GetLastError and to
                                ' the output call, and that code becomes lResult if none was set
                                ' yet.
                                GetLastError(FileNumber, ErrorString)
                                OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, FileNumber, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
                                If lResult = 0 Then lResult = FileNumber
                            End If

                            If iDbPreProcess <> -1 Then
                                ' RetsucType, set by DbPreProcess, goes to both the save and
                                ' DbAfterProcess. The save also gets the block number as a Short
                                ' and the node's CheckInsertType.
                                RetCode = CShort(modDbCfSampling.DbCfSamplingSave(objDBAccessSampling.ActionId, NodeName, CShort(lGroupNo), CopyFilePath, RetsucType, objDBAccessSampling.SQLTimeout, cNode.CheckInsertType, modDbAccess)) 'autoSlotNo 追加2006/05/17

                                If RetCode <> 0 Then
                                    GetLastError(FileNumber, ErrorString)
                                    OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, FileNumber, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
                                    If lResult = 0 Then lResult = FileNumber
                                End If

                                ' A save result of -3 sets RecCount to RetryCount, so the Next
                                ' step ends the loop after this attempt instead of retrying.
                                If RetCode = -3 Then
                                    RecCount = objDBAccessSampling.RetryCount
                                End If
                            End If
                            'アクションログ削除後処理
                            If iDbPreProcess <> -1 Then
                                iDbAfterProcess = modDbAccess.DbAfterProcess(RetsucType, objDBAccessSampling.SQLTimeout)
                                If iDbAfterProcess <> 0 Then
                                    GetLastError(FileNumber, ErrorString)
                                    OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, FileNumber, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
                                    If lResult = 0 Then lResult = FileNumber
                                End If
                            End If
                            On Error GoTo GoError
                            objDBAccessSampling.DbClose()
                        Else
                            ' An open failure is reported only on the last attempt; earlier
                            ' failures retry without output.
                            If RecCount = objDBAccessSampling.RetryCount Then
                                GetLastError(FileNumber, ErrorString)
                                OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, FileNumber, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
                                If lResult = 0 Then lResult = FileNumber
                            End If
                        End If

                        'すべてのタイミングでDBへアクセスできた場合
                        If iDbOpenResult = 0 And RetCode = 0 Then
                            Exit For
                        End If
                    Next RecCount
                    ' After the loop, a failed open or save puts the file on the error list. The
                    ' file then stays on the card, and its listing record is patched for the next
                    ' pass.
                    If iDbOpenResult <> 0 Or RetCode <> 0 Then
                        CfErrorListCollection.Add(CfFileListData, CfFileListData.FileName)
                    End If
                    ' 変更： <-

                Else
                    ' The card check or the CSV conversion failed. The error is reported and the
                    ' file goes on the error list without any database attempt.
                    OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, FileNumber, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
                    If lResult = 0 Then lResult = FileNumber
                    'CFカードに対して排他制御がかかっている場合には
                    'ErrリストにCuファイルを書き込む
                    CfErrorListCollection.Add(CfFileListData, CfFileListData.FileName)
                End If
                CfFileListData = Nothing
                'GetCfFileListInfoTable　のコレクションクラスを削除する
                Value = Nothing
                ' The CSV is removed after each file, whether or not the save succeeded.
                If System.IO.File.Exists(CopyFilePath) = True Then
                    '作成された一時ファイルを削除
                    Kill(CopyFilePath)
                End If
            End If
        Next Value

        WriteDB_CfFile_Sample = lResult
        Exit Function

' Reached on a runtime error while the database is open. It runs the after-process unless the
' pre-process returned -1, closes through modDbAccess, and re-raises the original error number, so
' the remaining files are not processed.
JumpError:
        '-----書込みでエラー発生した時
        'エラーの番号を取得
        ErrNumber = Err.Number

        If iDbPreProcess <> -1 Then
            iDbAfterProcess = modDbAccess.DbAfterProcess(RetsucType, objDBAccessSampling.SQLTimeout)
            If iDbAfterProcess <> 0 Then
                GetLastError(FileNumber, ErrorString)
                OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, FileNumber, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
            End If
        End If
        'DBをCLOSEする
        '2002/11/25 上記エラーが発生した場合、CF-listファイルの更新を行なわないこととする
        modDbAccess.DbClose()

        'エラーの原因をクリア
        Err.Clear()
        'オリジナルのエラーを発生
        Err.Raise(ErrNumber)
        WriteDB_CfFile_Sample = lResult
        Exit Function

' Reached on a runtime error outside the database block. It closes the database and points the
' caller's error list at the whole input collection before re-raising the original error number.
GoError:
        'エラーの番号を取得
        ErrNumber = Err.Number

        '2002/11/25 今回は中断しない
        modDbAccess.DbClose()
        'エラーの原因をクリア
        Err.Clear()

        '全ファイルをエラーリストとして返す
        CfErrorListCollection = CfFileListCollection
        CfFileListData = Nothing
        Value = Nothing

        'オリジナルのエラーを発生
        Err.Raise(ErrNumber)
        WriteDB_CfFile_Sample = lResult
    End Function

#End Region


    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&                                                                        &&&
    ' &&&    関数名：    Sub MakeCfFileListFolder (byval ActionId as String)     &&&
    ' &&&                                                                        &&&
    ' &&&    機能　：    CFファイル一覧ファイル格納フォルダを作成                &&&
    ' &&&                                                                        &&&
    ' &&&    IN      :   ActionId as String -> ActionId                          &&&
    ' &&&    OUT     :   なし                                                    &&&
    ' &&&    戻り値  :   なし                                                    &&&
    ' &&&    備考    :                                                           &&&
    ' &&&----------------------------------------------------------------------&&&
    ' &&&    変更履歴:                                                           &&&
    ' &&&    1.0.1   :   新規                                                    &&&
    ' &&&                                                                        &&&
    ' &&&----------------------------------------------------------------------&&&
    ' &&& 作成日 ：   2002/09/05                                                 &&&
    ' &&&                                                                        &&&
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Public Sub MakeCfFileListFolder(ByRef ActionId As String)

        ' Creates the GP and AGP listing folders for an action, using the same location rule as
        ' GetSample_GP and GetSample_AGP. In the executable-folder case, this module creates those
        ' folders only here.
        Dim FolderName As String

        FolderName = VB6.GetPath & "\" & DF_CfSampleFolder_GP & "_" & ActionId
        'フォルダーの存在の確認
        If InStr(VB6.GetPath, strSystemDrive, CompareMethod.Text) <> 0 Then
            FolderName = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & strTemporaryDataPath & DF_CfSampleFolder_GP & "_" & ActionId
        End If

        If System.IO.Directory.Exists(FolderName) = False Then
            MkDir(FolderName)
        End If

        'ADD 2010/02/15 CFカードのサンプリング機能拡張
        FolderName = VB6.GetPath & "\" & DF_CfSampleFolder_AGP & "_" & ActionId
        'フォルダーの存在の確認
        If InStr(VB6.GetPath, strSystemDrive, CompareMethod.Text) <> 0 Then
            FolderName = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & strTemporaryDataPath & DF_CfSampleFolder_AGP & "_" & ActionId
        End If

        If System.IO.Directory.Exists(FolderName) = False Then
            MkDir(FolderName)
        End If

    End Sub

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Sub DiffCfFile()
    ' &&&    機能名：   前回コンレク時のファイルとの差分を求める
    ' &&&
    ' &&&    機能　："前回ファイルが存在しない場合
    ' &&&            「前回ファイルは存在しないが、前々回の収集ファイルが存在している場合　"
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：Collection  　：比較元情報　　　　　　　　　（INPUT）
    ' &&&                  Collection   　：比較先情報　　　　　　　　　（INPUT）
    ' &&&                  boolean   　 ：同期状態
    ' &&&                  boolean   　 ：前回ファイルの有無
    ' &&&                  Collection   　：差分ファイル情報　　　　　　　　　（OUTPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Sub DiffCfFile(ByRef BaseCfFileListCollection As Collection, ByRef TmpCfFileListCollection As Collection, ByRef SyncStatus As Boolean, ByRef bInitProcStatus As Boolean, ByRef diffCfFileListCollection As Collection)

        ' Builds the set of files to store. With no saved listing (bInitProcStatus False), it
        ' returns the base collection unchanged. With both listings, it keeps each current file
        ' that is missing from the base or differs in timestamp or size. With only the current
        ' listing, it returns that listing. An empty result becomes Nothing.
        diffCfFileListCollection = Nothing
        diffCfFileListCollection = New Collection

        'CFカードは属性「読み出し専用」である事が前提条件
        Dim objTmpCfFileListDataColl As Collection
        Dim objBaseCfFileListDataColl As Collection
        Dim objValue As Object
        Dim objItem As Object
        Dim objTmpCfFileListDataPath As clsCfFileList
        Dim objBasecfListData As clsCfFileList
        Dim objSetitem As New clsCfFileList

        If bInitProcStatus = False Then
            diffCfFileListCollection = BaseCfFileListCollection
        Else
            'CFファイル一覧の比較処理を実施
            If Not BaseCfFileListCollection Is Nothing And Not TmpCfFileListCollection Is Nothing Then
                objTmpCfFileListDataColl = TmpCfFileListCollection '今回
                objBaseCfFileListDataColl = BaseCfFileListCollection '前回が存在する場合
                objValue = Nothing
                ' Only current entries are examined, so a file that appears only in the base
                ' listing is never reported.
                For Each objValue In objTmpCfFileListDataColl
                    objTmpCfFileListDataPath = Nothing
                    If TypeOf objValue Is clsCfFileList Then
                        objTmpCfFileListDataPath = CType(objValue, clsCfFileList)
                        objItem = Nothing
                        objBasecfListData = Nothing
                        ' Under On Error Resume Next, looking up a missing key sets Err.Number,
                        ' and the Else branch below treats that as a new file.
                        On Error Resume Next
                        objItem = objBaseCfFileListDataColl(objTmpCfFileListDataPath.FileName)
                        If Err.Number = 0 Then
                            On Error GoTo 0
                            '今回からのサンプリングで収集された同名ファイルのTimeStamp,サイズ比較
                            If TypeOf objItem Is clsCfFileList Then
                                objBasecfListData = CType(objItem, clsCfFileList) '前回
                                ' CompareFileTime returns 0 only for equal times. So a file with
                                ' the same timestamp but a size of 2048 bytes instead of 1024 is
                                ' still selected, and it takes the base record as OldFileListData
                                ' so a failed save can restore it.
                                If CompareFileTime(objBasecfListData.TimeStamp, objTmpCfFileListDataPath.TimeStamp) <> 0 Or objBasecfListData.FileListData.dwFileSize <> objTmpCfFileListDataPath.FileListData.dwFileSize Then
                                    '不一致か存在または内容が違っているなら更新
                                    objSetitem = objTmpCfFileListDataPath
                                    objSetitem.UpdateStatus = True
                                    objSetitem.OldFileListData = objBasecfListData.FileListData
                                    diffCfFileListCollection.Add(objSetitem, objSetitem.FileName)
                                End If
                            End If
                        Else
                            Err.Clear()
                            objSetitem = objTmpCfFileListDataPath
                            objSetitem.UpdateStatus = True
                            ' A file missing from the base keeps the OldFileListData the reader
                            ' gave it, which carries the timestamp template.
                            diffCfFileListCollection.Add(objSetitem, objSetitem.FileName)
                        End If
                    End If
                    objValue = Nothing
                    objTmpCfFileListDataPath = Nothing
                    objItem = Nothing
                    objBasecfListData = Nothing
                    objSetitem = Nothing
                Next objValue

            ElseIf Not BaseCfFileListCollection Is Nothing And TmpCfFileListCollection Is Nothing Then

                '処理なし（更新がないため）
            ElseIf BaseCfFileListCollection Is Nothing And Not TmpCfFileListCollection Is Nothing Then
                ' Only the current listing exists, for example because the saved one was in the
                ' other record format, so every current file is selected.
                diffCfFileListCollection = TmpCfFileListCollection
            Else
                '存在しないとは限らない；全消去されpro-SeverがOFFLINEの間は一覧ファイルは存在しないが、CFカードにはファイルが有る場合などがありうる
            End If

        End If
        If diffCfFileListCollection IsNot Nothing Then
            ' An empty result becomes Nothing, so the callers' Is Nothing tests and the writer's
            ' early exit treat no changes the same as no listing.
            If diffCfFileListCollection.Count = 0 Then                    'ADD 2017/03/24
                diffCfFileListCollection = Nothing
            End If                                                      'ADD 2017/03/24
        End If                                                          'ADD 2017/03/24
    End Sub

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function ReadCfFileListData_Sample()
    ' &&&    機能名：   ファイル一覧(cu1)の情報をコレクションに書き込み
    ' &&&
    ' &&&    機能　：ファイルオープン
    ' &&&            ファイル読み込み
    ' &&&            コレクションに書き込む
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：String                 ：CF上のファイル場所名              （INPUT）
    ' &&&                  Integer                ：レコードサイズ                    （INPUT）
    ' &&&                  Collection   　：CFファイルリスト情報　　　　　　　　　（INPUT）
    ' &&&                  Integer                ：グループ番号                      （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&　　　　　　　2009/10/08
    '                   CFサンプリング　PLCデータが化けて表示する現象への対策
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function ReadCfFileListData_Sample(ByRef cNode As clsNodeManagement, ByRef sFileName As String, ByRef lRecordSize As Integer, ByRef CfFileListCollection As Collection, ByRef lGroupNo As Integer, ByRef checkAnotherStructSize As Boolean) As Integer
        ' Parses a listing file of tp_CfFileList records into clsCfFileList entries keyed by
        ' FileName. Each entry gets its FILETIME, block number and 1-based record number, plus an
        ' OldFileListData copy whose timestamp bytes hold m_OldFileTimeStamp. An empty file
        ' returns 0 with the collection set to Nothing. Any size, parse or I/O error also sets the
        ' collection to Nothing and returns the error code.
        Dim TyumonTimeStamp As FILETIME
        Dim RetCode As Integer
        On Error GoTo JumpError

        Dim lResult As Integer
        Dim WorkFilehandle As Short
        Dim iFileSize As Integer
        Dim iCount As Integer
        Dim sFileNameString As String
        Dim tppoLTemp As tp_CfFileList
        Dim CfFileListDataTmp As tp_CfFileList
        Dim tppoMem As tp_CfFileList
        Dim CfFileListData As clsCfFileList
        Dim iIndex As Integer
        Dim ErrorString() As String 'GetLastError用
        Dim tppoAnother As tp_CfFileListAGP       'ADD 2010/02/15 CFカードのサンプリング機能拡張

        'CFファイル名用
        sFileNameString = ""

        'ADD START 2008/09/25
        ReDim ErrorString(0)
        lResult = 0
        ' A missing file makes FileLen raise, which lands in JumpError and returns the read-error
        ' code.
        WorkFilehandle = FreeFile()

        'ファイルサイズの取得
        iFileSize = FileLen(sFileName)

        'ファイルがある場合処理実行
        If iFileSize > 0 Then
            'ADD START 2008/09/25
            'CFファイル一覧ファイルのサイズが、CFファイル一覧ファイル構造体の整数倍になっているか？
            'NO
            If iFileSize Mod Len(tppoLTemp) <> 0 Then
                'ADD START 2010/02/15 CFカードのサンプリング機能拡張
                'CFファイル一覧ファイルのサイズが、CFファイル一覧ファイル拡張構造体の整数倍であるか？
                'YES
                '意図としては、cu1ファイルが別形式のcu1ファイルなのかを調べている。
                If checkAnotherStructSize = True Then
                    ' This lets a saved listing in the other record format count as absent rather
                    ' than corrupt. With records of 32 and 292 bytes, a 584-byte file (two AGP
                    ' records) returns 0 and Nothing, while a 100-byte file fails with the size
                    ' error.
                    If iFileSize Mod Len(tppoAnother) = 0 Then
                        CfFileListCollection = Nothing
                        ReadCfFileListData_Sample = lResult
                        Exit Function
                    End If
                End If
                'ADD END　2010/02/15 CFカードのサンプリング機能拡張

                SetError(-1062205947, "")
                ReadCfFileListData_Sample = -1062205947
                Exit Function
            End If

            'ADD START 2008/10/17
            If lRecordSize <> 0 Then
                If iFileSize Mod Len(tppoLTemp) <> 0 Then
                    SetError(-1062205946, "")
                    ReadCfFileListData_Sample = -1062205946
                    Exit Function
                End If
            End If
            'ADD END 2008/10/17

            On Error GoTo FileOpenError
            ' Random mode with record length Len(tppoLTemp) lets FileGet read one record per call.
            ' It also lets UpdateCfFileList_ErrorList write a record back later by the same record
            ' number.
            FileOpen(WorkFilehandle, sFileName, OpenMode.Random, , , Len(tppoLTemp))
            On Error GoTo FileReadError
            iCount = 0
            ' The loop counts bytes, so a 96-byte file gives three FileGet calls of 32 bytes each.
            Do While iCount < iFileSize
                'レコードの読み込み
                tppoLTemp = tppoMem
                CfFileListDataTmp = tppoMem

                'ファイルレコードを取得
                FileGet(WorkFilehandle, tppoLTemp)
                'ファイルレコードサイズの取得
                iCount = iCount + Len(tppoLTemp)
                'CFファイル一覧の情報クラスをインスタンス化
                CfFileListData = New clsCfFileList
                CfFileListData.FileListData = tppoLTemp
                CfFileListDataTmp = tppoLTemp

                'ファイル名の取得 (PLC.LD)
                If GetCfFileName(CfFileListData.FileListData.bFileName, CfFileListData.FileListData.bExt, sFileNameString) = 0 Then
                    'ファイル名称をCfFileListData.FileNameにセット
                    CfFileListData.FileName = sFileNameString
                    'ファイルタイムスタンプの取得 (3A441DBA) ==> (1999/06/26,17:26.52)
                    If GetCfFileTime(CfFileListData.FileListData.bFileTimeStamp, TyumonTimeStamp) = 0 Then
                        'CfFileListData.TimeStampはコンレク時に使う
                        CfFileListData.TimeStamp = TyumonTimeStamp
                        ' BlockNo is the block number from 1 to 64 for AGP callers and 0 for GP.
                        CfFileListData.BlockNo = lGroupNo
                        'DB更新フラグをTRUEにする(更新対象とする)
                        CfFileListData.UpdateStatus = True
                        'Strueのレコード位置を保存する
                        CfFileListData.RecordNo = Seek(WorkFilehandle) - 1
                        'タイムスタンプをフラグ処理用タイムスタンプにコピー
                        For iIndex = 0 To 8
                            ' TimeStamp has already been converted from the card's bytes above,
                            ' before the template is written into the OldFileListData copy.
                            CfFileListDataTmp.bFileTimeStamp(iIndex) = m_OldFileTimeStamp(iIndex)
                        Next iIndex
                        CfFileListData.OldFileListData = CfFileListDataTmp
                        'CfFileListDataのコレクションをCfFileListCollectionにセット（KEY ファイル名）
                        CfFileListCollection.Add(CfFileListData, CfFileListData.FileName)

                    Else
                        ' A bad name or timestamp stops the reading. GetLastError is asked for the
                        ' code the failing helper recorded through SetError, and the partial
                        ' collection is dropped below.
                        GetLastError(RetCode, ErrorString)
                        lResult = RetCode
                        Exit Do
                    End If
                Else
                    GetLastError(RetCode, ErrorString)
                    lResult = RetCode
                    Exit Do
                End If
                CfFileListData = Nothing
            Loop

            FileClose(WorkFilehandle)
        End If

        ' Zero records and errors inside the loop both leave the caller with Nothing, so a partial
        ' list is not handed on.
        If CfFileListCollection Is Nothing = False Then
            '一覧ファイルに０レコードしか書かれていない場合は無いものと同じ扱いに
            If CfFileListCollection.Count = 0 Then
                CfFileListCollection = Nothing
            End If

            'ADD START 2008/09/25
            If lResult <> 0 Then
                CfFileListCollection = Nothing
            End If
        End If
        'ADD END 2008/09/25

        ReadCfFileListData_Sample = lResult
        Exit Function

' All three handlers return the same read-error code with the runtime message attached. Only
' FileReadError has an open file to close.
JumpError:
        SetError(-1062205951, Err.Description)
        lResult = -1062205951
        CfFileListCollection = Nothing
        ReadCfFileListData_Sample = lResult
        Exit Function

FileOpenError:
        SetError(-1062205951, Err.Description)
        lResult = -1062205951
        CfFileListCollection = Nothing
        ReadCfFileListData_Sample = lResult
        Exit Function

FileReadError:
        SetError(-1062205951, Err.Description)
        lResult = -1062205951
        FileClose(WorkFilehandle)
        CfFileListCollection = Nothing
        ReadCfFileListData_Sample = lResult
        Exit Function

    End Function

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function GetCfFileName()
    ' &&&    機能名：   ファイル名称とファイル拡張子を取得
    ' &&&
    ' &&&    機能　：例：('PLC     ','LD ')　==> ('PLC.LD')
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：Byte()               ：ファイル名称                       （INPUT）
    ' &&&                  Byte()               ：ファイル拡張子                     （INPUT）
    ' &&&                  String               ：ファイル名称 & "." & ファイル拡張子（OUTPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function GetCfFileName(ByRef b_cfFileName() As Byte, ByRef b_cfExt() As Byte, ByRef sFileName As String) As Integer

        ' Joins the fixed name and extension bytes as name.ext, trimming only the name part. If
        ' either conversion yields Nothing, it records an error code through SetError, returns -1
        ' rather than that code, and leaves sFileName Nothing.
        Dim lResult As Integer
        Dim sbuf As String
        Dim sExt As String

        lResult = 0
        sFileName = Nothing

        sbuf = Trim(GetStringtoBytes(b_cfFileName))
        sExt = GetStringtoBytes(b_cfExt)


        If IsNothing(sbuf) = False And IsNothing(sExt) = False Then
            sFileName = sbuf & "." & sExt
        Else
            SetError(-1062205945, "")
            lResult = -1
        End If

        GetCfFileName = lResult

    End Function


    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function GetCfFileTime()
    ' &&&    機能名：   ファイルのタイムスタンプを取得
    ' &&&
    ' &&&    機能　：CF内のファイルタイムスタンプをFILETIME構造体へ変換する
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：Byte()                 ：CFカード内でのファイルタイムスタンプ(INPUT）
    ' &&&                  FILETIME               ：ファイルタイムスタンプ            （OUTPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function GetCfFileTime(ByRef bTime() As Byte, ByRef oFileTime As FILETIME) As Integer

        ' Turns the nine-byte ASCII timestamp into a FILETIME. Bytes 0-3 are four hex digits for
        ' the DOS time and bytes 4-7 four hex digits for the DOS date, and DosDateTimeToFileTime
        ' combines the two. Any array whose upper bound is not 8 is rejected with the timestamp
        ' error code.
        Dim lResult As Integer
        Dim iDate As Short
        Dim sWork2 As String
        Dim iTime As Short
        Dim sWork As String
        Dim ByteFrom(3) As Byte
        Dim ByteTo(3) As Byte
        Dim iCount As Integer
        Dim HexToNum As UShort
        Dim NumToInt As Long
        Dim HexToNum2 As UShort


        lResult = 0
        oFileTime = Nothing

        'bTimeサイズ取得
        If UBound(bTime) = 8 Then
            '時刻情報と日付の取得
            '前半のタイムドメインであるtimeの場所は0〜３(LowerOrderであるため）
            'ex.3A441DBA→hex "4A3A" "BA1D" then num "19002" "47901" then int "-14534" "13565"


            sWork = ""
            For iCount = 0 To 3
                ' Chr of each byte rebuilds the hex text. A non-hex character makes CUShort raise,
                ' and the calling reader's active handler catches the error.
                sWork = sWork & Chr(bTime(iCount))
            Next

            HexToNum = CUShort("&h" & sWork)
            ' DosDateTimeToFileTime takes 16-bit Shorts, so a value above 32767 is mapped to the
            ' same bit pattern: (x And &H7FFF) + Short.MinValue equals x - 65536. For example, hex
            ' C000 is 49152 and becomes 16384 - 32768 = -16384, and FFFF becomes -1.
            If HexToNum > 32767 Then
                NumToInt = CLng(HexToNum And &H7FFF) + Short.MinValue
                iTime = CShort(NumToInt)
            Else
                iTime = CShort(HexToNum)
            End If

            sWork2 = ""
            For iCount = 4 To 7
                sWork2 = sWork2 & Chr(bTime(iCount))
            Next

            HexToNum2 = CUShort("&h" & sWork2)
            If HexToNum2 > 32767 Then
                NumToInt = CLng(HexToNum2 And &H7FFF) + Short.MinValue
                iDate = CShort(NumToInt)
            Else
                iDate = CShort(HexToNum2)
            End If

            'ファイルタイムスタンプの構造体への変換
            'エラーが発生した場合
            If DosDateTimeToFileTime(iDate, iTime, oFileTime) = 0 Then
                ' A zero return from the API marks the conversion as failed, and the timestamp
                ' error code is recorded.
                lResult = -1062205945
                SetError(-1062205945, "")
            End If

        Else
            SetError(-1062205945, "")
            lResult = -1062205945
        End If

        GetCfFileTime = lResult

    End Function


    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function DelCfFiles()
    ' &&&    機能名：   CFファイル一覧のCfFileをCF上から削除する
    ' &&&
    ' &&&    機能　：エラーファイル以外のCF情報はCFカードから削除を行う
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：Integer                ：サーバーハンドル                    （INPUT）
    ' &&&                  clsNodeManagement       ：サーバー情報クラス                  （INPUT）
    ' &&&                  Collection   　：CFファイルリスト情報　　　　　　　　　（INPUT）
    ' &&&                  String                ：CF上のファイル場所名              （INPUT）
    ' &&&                  Collection            ：エラーファイルコレクション　　　  （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function DelCfFiles(ByRef hProServer As Integer, ByRef cNode As clsNodeManagement, ByRef DelNodeList As Collection, ByRef sFolderName As String, ByRef ErrFileCollection As Collection) As Integer

        ' Walks the given listing and calls DelCfFile for each file that is not on the error list.
        ' It stops at the first nonzero result and returns it, and a Nothing list returns 0.
        Dim lResult As Integer
        Dim objValue As Object
        Dim objItem As clsCfFileList

        lResult = 0
        If DelNodeList Is Nothing Then
        Else
            For Each objValue In DelNodeList
                objItem = Nothing

                If TypeOf objValue Is clsCfFileList Then
                    objItem = CType(objValue, clsCfFileList)

                    '削除（ファイル作成時刻比較 ==> cNode.DelBeforeDay）
                    If CompareErrorFileName(objItem.FileName, ErrFileCollection) = True Then
                        lResult = DelCfFile(hProServer, cNode, objItem, sFolderName)
                    End If
                    objItem = Nothing

                    If lResult <> 0 Then
                        Exit For
                    End If
                End If
            Next objValue
        End If

        DelCfFiles = lResult

    End Function


    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function CompareErrorFileName()
    ' &&&    機能名：   記録ファイル名とErrファイル名の比較
    ' &&&
    ' &&&    機能　：記録ファイル名とErrファイル名の比較
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：String                 ：ファイル名                        （INPUT）
    ' &&&                  Collection            ：エラーファイルコレクション　　　  （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function CompareErrorFileName(ByRef FileName As String, ByRef ErrFileCollection As Collection) As Boolean

        Dim objValue As Object
        Dim objItem As clsCfFileList

        ' A linear scan by FileName; a Nothing or empty error list leaves the result True.
        CompareErrorFileName = True
        If ErrFileCollection Is Nothing Then Exit Function

        For Each objValue In ErrFileCollection
            objItem = Nothing

            If TypeOf objValue Is clsCfFileList Then
                objItem = CType(objValue, clsCfFileList)

                If FileName = objItem.FileName Then
                    CompareErrorFileName = False
                    Exit For
                End If
            End If
        Next objValue
    End Function

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function DelCfFile()
    ' &&&    機能名：   CFから指定ファイル名のファイルを削除する
    ' &&&
    ' &&&    機能　：CFから指定ファイル名のファイルを削除する
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：Integer                ：サーバーハンドル                    （INPUT）
    ' &&&                  clsNodeManagement       ：サーバー情報クラス                  （INPUT）
    ' &&&                  clsCfFileList   　：CFファイルリスト情報　　　　　　　　　（INPUT)
    ' &&&                  String                 ：CF上のファイル場所名              （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function DelCfFile(ByRef hProServer As Integer, ByRef cNode As clsNodeManagement, ByRef cCfFileList As clsCfFileList, ByRef sFolderName As String) As Integer

        ' Deletes one card file only when the node allows deletion, a retention day count is set,
        ' and the file is old enough. In every other case it returns 0 and leaves the file. The
        ' card state is checked again right before the delete.
        Dim lResult As Integer
        Dim sTimeBuf As SYSTEMTIME
        Dim OldTime As DateTime
        Dim RetCode As Integer
        Dim FileNumber As Integer
        Dim pCfName As IntPtr

        lResult = 0

        If cNode.CheckDelCfFile = True Then
            '削除条件が存在する場合
            If IsDBNull(cNode.DelBeforeDay) = False Then
                '非DBNULL値だった場合
                RetCode = FileTimeToSystemTime(cCfFileList.TimeStamp, sTimeBuf)
                OldTime = Date.FromOADate(DateSerial(sTimeBuf.wYear, sTimeBuf.wMonth, sTimeBuf.wDay).ToOADate +
                                TimeSerial(sTimeBuf.wHour, sTimeBuf.wMinute, sTimeBuf.wSecond).ToOADate)

                ' DelBeforeDay - (DelBeforeDay * 2) equals -DelBeforeDay, so the cutoff is now
                ' minus that many days. A file is deleted once it is at least DelBeforeDay days
                ' old: with DelBeforeDay 2, a file stamped 2.5 days ago is deleted and one stamped
                ' 1 day ago stays on the card.
                If OldTime <= DateAdd(DateInterval.Day, CDbl(cNode.DelBeforeDay - (cNode.DelBeforeDay * 2)), Now) Then
                    'ファイルのタイムスタンプがnodeのｎ日前以前ならば
                    ' CFカードの状態をチェックする。
                    pCfName = Marshal.StringToHGlobalAnsi(cNode.NodeName)
                    FileNumber = modProEasy.EasyIsCFCardM(hProServer, pCfName)
                    Marshal.FreeHGlobal(pCfName)
                    If FileNumber <> 0 Then
                        SetError(FileNumber, "")
                        lResult = FileNumber
                    Else
                        'CF上のファイルを削除
                        FileNumber = modProEasy.EasyFileDeleteInCfCard(cNode.NodeName, sFolderName, cCfFileList.FileName)
                        If FileNumber <> 0 Then
                            SetError(FileNumber, "")
                            lResult = FileNumber
                        End If
                    End If

                End If
            End If
        End If

        DelCfFile = lResult

    End Function

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function UpdateCfFileList_ErrorList
    ' &&&    機能名：   書込みが出来なかったCfFileの一覧を元のファイルに書き戻す
    ' &&&
    ' &&&    機能　：  書込みが出来なかったCfFileの一覧を元のファイルに書き戻す
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：String   　：CFファイル一覧ファイルのパス　　　　　（INPUT）
    ' &&&　　　　　　　　　　　 Collection            ：エラーファイルコレクション　　　  （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function UpdateCfFileList_ErrorList(ByRef BaseNodeCfSampleFilePath As String, ByRef oCfErrorFileListCollection As Collection) As Integer
        ' Opens the saved listing in Random mode with the tp_CfFileList record length. For each
        ' error entry it overwrites record RecordNo with the entry's OldFileListData, so the file
        ' shows as changed on the next pass. A Nothing or empty list returns 0 without opening the
        ' file. Any runtime error records the read-error code and returns 1.
        On Error GoTo UpdateUpFolderCfListFileJumpError
        '元の一覧ファイルを開く
        '一覧ファイルへの追加書き込み
        Dim lResult As Integer
        Dim Crec As tp_CfFileList
        Crec = Nothing
        lResult = 0

        'ErrorListが存在しないならば書込みもする必要はない。

        If oCfErrorFileListCollection Is Nothing Then
            UpdateCfFileList_ErrorList = lResult
            Exit Function
        End If
        If oCfErrorFileListCollection.Count = 0 Then
            UpdateCfFileList_ErrorList = lResult
            Exit Function
        End If


        Dim Fileindex As Short
        Dim cCfFileListData As clsCfFileList
        Dim objValue As Object

        Fileindex = FreeFile()


        On Error GoTo FileOpenError1

        FileOpen(Fileindex, BaseNodeCfSampleFilePath, OpenMode.Random, , , Len(Crec))
        On Error GoTo FileOpenError

        For Each objValue In oCfErrorFileListCollection
            If TypeOf objValue Is clsCfFileList Then
                cCfFileListData = CType(objValue, clsCfFileList)
                '先頭から一覧ファイルのレコードが書かれているので置き換える
                FilePut(Fileindex, cCfFileListData.OldFileListData, cCfFileListData.RecordNo)
                cCfFileListData = Nothing
            End If
        Next objValue

        FileClose(Fileindex)

        UpdateCfFileList_ErrorList = lResult
        Exit Function

UpdateUpFolderCfListFileJumpError:
        SetError(-1062205951, Err.Description)
        UpdateCfFileList_ErrorList = 1
        Exit Function
FileOpenError1:
        SetError(-1062205951, Err.Description)
        UpdateCfFileList_ErrorList = 1
        Exit Function


FileOpenError:

        SetError(-1062205951, Err.Description)
        cCfFileListData = Nothing
        FileClose(Fileindex)
        UpdateCfFileList_ErrorList = 1
        Exit Function

    End Function

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Public Sub SetError()
    ' &&&    機能名：   エラーコードの設定
    ' &&&
    ' &&&    機能　：エラーコードを設定する
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：Integer                ：エラーコード                      （INPUT）
    ' &&&                  String                ：エラーメッセージ                  （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Public Sub SetError(ByRef lErrorCode As Integer, ByRef sErrorMessage As String)
        ' Wraps the message in a one-element array for SetLastError. Most callers pass an empty
        ' message; the file handlers pass Err.Description.
        Dim sErrArray(0) As String

        sErrArray(0) = sErrorMessage

        Call SetLastError(lErrorCode, sErrArray)

    End Sub

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Public Sub OutPutLog
    ' &&&    機能名：   OutPutLogを起動
    ' &&&
    ' &&&    機能　：OutPutLogを起動
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：Integer                ：サーバーハンドル                  （INPUT）
    ' &&&                  Integer                ：エラーコード                      （INPUT）
    ' &&&                  String                ：エラーメッセージ                  （INPUT）
    ' &&&                  String                ：API名                             （INPUT）
    ' &&&                  String                ：アクション名                      （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2001/12/05
    ' &&&    更新都歴：Ver1.1.0　update 2003/12/25
    ' &&&　　　　　　　Pro-ServerEX対応
    ' &&&    　　　　　OSEK対応
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Public Sub OutPutLog(ByRef hProServer As Integer, ByRef lErrorCode As Integer, ByRef sErrorMessage As String, ByRef sApiName As String, ByRef sActionName As String)
        ' Forwards the code and message to OutputErrorMessageEx, with the API and action names
        ' joined without a separator into one string.
        Dim sErrArray(0) As String
        sErrArray(0) = sErrorMessage

        Call OutputErrorMessageEx(hProServer, lErrorCode, sErrArray, sApiName & sActionName)

    End Sub

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function WriteDB_CfFile_Sample_AGP
    ' &&&    機能名：   書込み処理
    ' &&&
    ' &&&    機能　：書込み処理
    ' &&&            ファイルの存在を確認する
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：clsNodeManagement       ：サーバー情報クラス                 （INPUT）
    ' &&&                  Collection                :ファイル一覧(Cu1)コレクション     （INPUT）
    ' &&&                  clsDBAccessSampling      ：DBアクセス管理クラス                           （INPUT）
    ' &&&                  String                ：CF上のファイル場所名          （INPUT）
    ' &&&                  SampleModeEnum        ：サンプリングモード（GP / AGP) （INPUT）
    ' &&&                  Integer               ：グループ番号                  （INPUT）
    ' &&&                  Collection            :エラーファイルコレクション     （OUTPUT）
    ' &&&                  Integer               : 存在優先フォルダに存在するファイル数（INPUT）

    ' &&&    備考　：更新履歴
    ' &&&    作成日：2009/12/03
    ' &&&    更新都歴：
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function WriteDB_CfFile_Sample_AGP(ByRef cNode As clsNodeManagement, ByRef CfFileListCollection As Collection, ByRef objDBAccessSampling As clsDBAccessSampling, ByRef sFolderName As String, ByRef lSampleMode As SampleModeEnum, ByRef lGroupNo As Integer, ByRef CfErrorListCollection As Collection, ByRef lDivFileCount As Integer, ByRef modDbAccess As modDbAccess) As Integer
        ' Same retry and error flow as WriteDB_CfFile_Sample, but for clsCfFileListAGP entries.
        ' Each file is read from its own FolderName on the card, only folders that pass
        ' IsCollectTargetFolder are stored, and error entries are keyed by FilePath.
        Dim iRecordNumber As Integer
        Dim bExecFlag As Boolean
        Dim RetCode As Short
        On Error GoTo GoError

        Dim lResult As Integer
        Dim RecCount As Integer
        Dim FileNumber As Integer
        Dim CopyFilePath As String
        Dim RetsucType As String = ""
        Dim NodeName As String
        Dim Value As Object
        Dim CfFileListData As clsCfFileListAGP
        Dim ErrorString(0) As String 'GetLastError用
        Dim iDbOpenResult As Short
        Dim iDbPreProcess As Short
        Dim iDbAfterProcess As Short
        Dim pCopyFilePath As IntPtr
        Dim pNodeName As IntPtr
        Dim ErrNumber As Object


        lResult = 0

        NodeName = cNode.NodeName

        If CfFileListCollection Is Nothing = True Then
            Exit Function
        End If

        CopyFilePath = objDBAccessSampling.TempFolderName & objDBAccessSampling.ActionName & "_" & NodeName & ".csv"


        For Each Value In CfFileListCollection

            'gfCfFileInfoTable の書き込み
            If TypeOf Value Is clsCfFileListAGP Then
                CfFileListData = CType(Value, clsCfFileListAGP)

                FileNumber = 0
                bExecFlag = False
                'CFカードが接続されていないときはエラーとする
                '-----CF上のファイルがオープンされていないことを確認
                pNodeName = Marshal.StringToHGlobalAnsi(cNode.NodeName)
                FileNumber = modProEasy.EasyIsCFCardM(objDBAccessSampling.ProServerHandle, pNodeName)
                Marshal.FreeHGlobal(pNodeName)
                If FileNumber <> 0 Then
                    Call SetError(FileNumber, "")
                Else
                    '-----サンプリングを行うフォルダ名かどうか。
                    'TRUEの時書込みトランザクション実行
                    If IsCollectTargetFolder(lDivFileCount, CfFileListData.FolderName) = True Then

                        bExecFlag = True

                        '-----CF上のファイルをCSVファイルに変換する
                        pCopyFilePath = Marshal.StringToHGlobalAnsi(CopyFilePath)
                        pNodeName = Marshal.StringToHGlobalAnsi(NodeName)
                        FileNumber = modProEasy.EasyFileReadInCfCard(pNodeName, CfFileListData.FolderName, CfFileListData.FileName, pCopyFilePath, iRecordNumber)
                        Marshal.FreeHGlobal(pCopyFilePath)
                        Marshal.FreeHGlobal(pNodeName)
                        If FileNumber <> 0 Then
                            Call SetError(FileNumber, "")
                        End If

                    End If
                End If

                '2001/12/18 変更： 循環参照対策（暫定） ->
                If FileNumber = 0 And bExecFlag = True Then
                    ' Entered only for a target-folder file whose CSV was produced; the retry
                    ' rules match WriteDB_CfFile_Sample.
                    For RecCount = 0 To objDBAccessSampling.RetryCount
                        iDbOpenResult = objDBAccessSampling.DbOpen()
                        If iDbOpenResult = 0 Then
                            On Error GoTo JumpError

                            '2004/09/17 追加：トランザクション対応（暫定） ->
                            'アクションログ削除前処理
                            iDbPreProcess = modDbAccess.DbPreProcess(RetsucType)
                            If iDbPreProcess < 0 Then
                                GetLastError(FileNumber, ErrorString)
                                OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, FileNumber, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
                                If lResult = 0 Then lResult = FileNumber
                            End If

                            If iDbPreProcess <> -1 Then
                                RetCode = CShort(modDbCfSampling.DbCfSamplingSave(objDBAccessSampling.ActionId, NodeName, CShort(lGroupNo), CopyFilePath, RetsucType, objDBAccessSampling.SQLTimeout, cNode.CheckInsertType, modDbAccess)) 'autoSlotNo 追加2006/05/17

                                If RetCode <> 0 Then
                                    GetLastError(FileNumber, ErrorString)
                                    OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, FileNumber, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
                                    If lResult = 0 Then lResult = FileNumber
                                End If

                                If RetCode = -3 Then
                                    RecCount = objDBAccessSampling.RetryCount
                                End If

                            End If
                            'アクションログ削除後処理
                            If iDbPreProcess <> -1 Then
                                iDbAfterProcess = modDbAccess.DbAfterProcess(RetsucType, objDBAccessSampling.SQLTimeout)
                                If iDbAfterProcess <> 0 Then
                                    GetLastError(FileNumber, ErrorString)
                                    OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, FileNumber, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
                                    If lResult = 0 Then lResult = FileNumber
                                End If
                            End If
                            On Error GoTo GoError
                            objDBAccessSampling.DbClose()
                        Else
                            If RecCount = objDBAccessSampling.RetryCount Then
                                GetLastError(FileNumber, ErrorString)
                                OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, FileNumber, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
                                If lResult = 0 Then lResult = FileNumber
                            End If
                        End If

                        'すべてのタイミングでDBへアクセスできた場合
                        If iDbOpenResult = 0 And RetCode = 0 Then
                            Exit For
                        End If
                    Next RecCount
                    If iDbOpenResult <> 0 Or RetCode <> 0 Then
                        ' FilePath is the key here, matching how DiffCfFile_AGP and
                        ' CompareErrorFileName_AGP identify entries.
                        CfErrorListCollection.Add(CfFileListData, CfFileListData.FilePath)
                    End If
                Else
                    If bExecFlag = True Then
                        OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, FileNumber, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
                        If lResult = 0 Then lResult = FileNumber
                        'CFカードに対して排他制御がかかっている場合には
                        'ErrリストにCuファイルを書き込む
                        CfErrorListCollection.Add(CfFileListData, CfFileListData.FilePath)
                    End If
                End If

                ' 変更： <-

                CfFileListData = Nothing
                'GetCfFileListInfoTable　のコレクションクラスを削除する
                Value = Nothing

                'サンプリングを行わないフォルダの時は  書込みファイルは作成されていない。
                If bExecFlag = True And System.IO.File.Exists(CopyFilePath) = True Then
                    '作成された一時ファイルを削除
                    Kill(CopyFilePath)
                End If
            End If

        Next Value

        WriteDB_CfFile_Sample_AGP = lResult
        Exit Function

' Same recovery as WriteDB_CfFile_Sample: it runs the after-process if the pre-process ran,
' closes, then re-raises, so the remaining entries are skipped.
JumpError:
        '-----書込みでエラー発生した時
        'エラーの番号を取得
        ErrNumber = Err.Number

        If iDbPreProcess <> -1 Then
            iDbAfterProcess = modDbAccess.DbAfterProcess(RetsucType, objDBAccessSampling.SQLTimeout)
            If iDbAfterProcess <> 0 Then
                GetLastError(FileNumber, ErrorString)
                OutputErrorMessageEx(objDBAccessSampling.ProServerHandle, FileNumber, ErrorString, objDBAccessSampling.ApiName & objDBAccessSampling.ActionName)
            End If
        End If
        'DBをCLOSEする
        '2002/11/25 上記エラーが発生した場合、CF-listファイルの更新を行なわないこととする
        modDbAccess.DbClose()

        'エラーの原因をクリア
        Err.Clear()
        'オリジナルのエラーを発生
        Err.Raise(ErrNumber)
        WriteDB_CfFile_Sample_AGP = lResult
        Exit Function

' Points the caller's error list at the full input collection, then re-raises the original error
' number.
GoError:
        'エラーの番号を取得
        ErrNumber = Err.Number

        '2002/11/25 今回は中断しない
        modDbAccess.DbClose()
        'エラーの原因をクリア
        Err.Clear()

        '全ファイルをエラーリストとして返す
        CfErrorListCollection = CfFileListCollection
        CfFileListData = Nothing
        Value = Nothing

        'オリジナルのエラーを発生
        Err.Raise(ErrNumber)
        WriteDB_CfFile_Sample_AGP = lResult
    End Function

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Sub DiffCfFile_AGP()
    ' &&&    機能名：   前回コンレク時のファイルとの差分を求める
    ' &&&
    ' &&&    機能　：  "前回ファイルが存在しない場合
    ' &&&                「前回ファイルは存在しないが、前々回の収集ファイルが存在している場合"
    '                   CFファイルパスの比較を行うように修正
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：Collection   　：CFファイルリスト情報　　　　　　　　　（INPUT)
    ' &&&                  Collection   　：CFファイルリスト情報　　　　　　　　　（INPUT)
    ' &&&                  boolean   　 ：同期状態
    ' &&&                  boolean   　 ：前回ファイルの有無
    ' &&&                  Collection   　：差分ファイル情報　　　　　　　　　（OUTPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2009/12/03
    ' &&&    更新都歴：
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Sub DiffCfFile_AGP(ByRef BaseCfFileListCollection As Collection, ByRef TmpCfFileListCollection As Collection, ByRef SyncStatus As Boolean, ByRef bInitProcStatus As Boolean, ByRef diffCfFileListCollection As Collection)

        ' Same selection rules as DiffCfFile, but entries are matched and keyed by FilePath
        ' instead of FileName.
        diffCfFileListCollection = Nothing
        diffCfFileListCollection = New Collection

        'CFカードは属性「読み出し専用」である事が前提条件
        Dim objTmpCfFileListDataColl As Collection
        Dim objBaseCfFileListDataColl As Collection
        Dim objValue As Object
        Dim objItem As Object
        Dim objTmpCfFileListDataPath As clsCfFileListAGP
        Dim objBasecfListData As clsCfFileListAGP
        Dim objSetitem As New clsCfFileListAGP

        If bInitProcStatus = False Then
            diffCfFileListCollection = BaseCfFileListCollection
        Else

            'CFファイル一覧の比較処理を実施
            If Not BaseCfFileListCollection Is Nothing And Not TmpCfFileListCollection Is Nothing Then
                objTmpCfFileListDataColl = TmpCfFileListCollection '今回
                objBaseCfFileListDataColl = BaseCfFileListCollection '前回が存在する場合
                objValue = Nothing
                For Each objValue In objTmpCfFileListDataColl
                    objTmpCfFileListDataPath = Nothing
                    If TypeOf objValue Is clsCfFileListAGP Then
                        objTmpCfFileListDataPath = CType(objValue, clsCfFileListAGP)
                        objItem = Nothing
                        objBasecfListData = Nothing

                        On Error Resume Next
                        ' Under Resume Next a missing FilePath key raises an error, and the Else
                        ' branch treats that as a new file.
                        objItem = objBaseCfFileListDataColl(objTmpCfFileListDataPath.FilePath)
                        If Err.Number = 0 Then

                            On Error GoTo 0

                            '今回からのサンプリングで収集された同名ファイルのTimeStamp,サイズ比較
                            If TypeOf objItem Is clsCfFileListAGP Then
                                objBasecfListData = CType(objItem, clsCfFileListAGP) '前回
                                If CompareFileTime(objBasecfListData.TimeStamp, objTmpCfFileListDataPath.TimeStamp) <> 0 Or objBasecfListData.FileListData.dwFileSize <> objTmpCfFileListDataPath.FileListData.dwFileSize Then
                                    '不一致か存在または内容が違っているなら更新
                                    objSetitem = objTmpCfFileListDataPath
                                    objSetitem.UpdateStatus = True
                                    objSetitem.OldFileListData = objBasecfListData.FileListData
                                    diffCfFileListCollection.Add(objSetitem, objSetitem.FilePath)
                                End If
                            End If
                        Else
                            Err.Clear()
                            objSetitem = objTmpCfFileListDataPath
                            objSetitem.UpdateStatus = True
                            diffCfFileListCollection.Add(objSetitem, objSetitem.FilePath)
                        End If
                    End If
                    objValue = Nothing
                    objTmpCfFileListDataPath = Nothing
                    objItem = Nothing
                    objBasecfListData = Nothing
                    objSetitem = Nothing
                Next objValue

            ElseIf Not BaseCfFileListCollection Is Nothing And TmpCfFileListCollection Is Nothing Then

                '処理なし（更新がないため）

            ElseIf BaseCfFileListCollection Is Nothing And Not TmpCfFileListCollection Is Nothing Then
                diffCfFileListCollection = TmpCfFileListCollection
            Else
                '存在しないとは限らない；全消去されpro-SeverがOFFLINEの間は一覧ファイルは存在しないが、CFカードにはファイルが有る場合などがありうる
            End If

        End If
        If diffCfFileListCollection IsNot Nothing Then
            If diffCfFileListCollection.Count = 0 Then                    'ADD 2017/03/24
                diffCfFileListCollection = Nothing
            End If                                                      'ADD 2017/03/24
        End If                                                          'ADD 2017/03/24
    End Sub


    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function ReadCfFileListData_Sample_AGP
    ' &&&    機能名：   ファイル一覧(cu1)の情報をコレクションに書き込み
    ' &&&
    ' &&&    機能　：ファイルオープン
    ' &&&            ファイル読み込み
    ' &&&            コレクションに書き込む
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：String                 ：CF上のファイル場所名              （INPUT）
    ' &&&                  Integer                ：レコードサイズ                    （INPUT）
    ' &&&                  Collection   　：CFファイルリスト情報　　　　　　　　　（INPUT）
    ' &&&                  Integer                ：グループ番号                      （INPUT）
    ' &&&                  Boolean                : 別構造体サイズのチェック　　  （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2009/12/03
    ' &&&    更新都歴：
    ' &&&                  2010/03/04                : 変数名修正　　　  （UPDATE)
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function ReadCfFileListData_Sample_AGP(ByRef cNode As clsNodeManagement, ByRef sFileName As String, ByRef lRecordSize As Integer, ByRef CfFileListCollection As Collection, ByRef lGroupNo As Integer, ByRef checkAnotherStructSize As Boolean) As Integer
        ' Reads tp_CfFileListAGP records the same way ReadCfFileListData_Sample reads GP records.
        ' It also fills FolderName from the trimmed folder bytes and keys entries by FilePath.
        ' With checkAnotherStructSize True, a file sized for tp_CfFileList counts as absent.
        Dim TyumonTimeStamp As FILETIME
        Dim RetCode As Integer
        On Error GoTo JumpError

        Dim lResult As Integer
        Dim WorkFilehandle As Short
        Dim iFileSize As Integer
        Dim iCount As Integer
        Dim sFileNameString As String
        Dim tppoLTemp As tp_CfFileListAGP       'UPDATE 2010/02/15 CFカードのサンプリング機能拡張
        Dim CfFileListDataTmp As tp_CfFileListAGP
        Dim tppoMem As tp_CfFileListAGP
        Dim CfFileListData As clsCfFileListAGP
        Dim iIndex As Integer
        Dim ErrorString() As String 'GetLastError用
        Dim tppoAnother As tp_CfFileList  'ADD 2010/02/15 CFカードのサンプリング機能拡張

        'CFファイル名用
        sFileNameString = ""

        'ADD START 2008/09/25
        ReDim ErrorString(0)
        lResult = 0
        WorkFilehandle = FreeFile()

        'ファイルサイズの取得
        iFileSize = FileLen(sFileName)

        'ファイルがある場合処理実行
        If iFileSize > 0 Then
            'ADD START 2008/09/25
            'CFファイル一覧ファイルのサイズが、CFファイル一覧ファイル構造体の整数倍になっているか？
            'NO
            If iFileSize Mod Len(tppoLTemp) <> 0 Then       'UPDATE 2010/02/15 CFカードのサンプリング機能拡張
                'CFファイル一覧ファイルのサイズが、別形式のCFファイル一覧ファイル構造体の整数倍であるか？
                'YES
                '意図としては、cu1ファイルが別形式のcu1ファイルなのかを調べている。
                If checkAnotherStructSize = True Then                      'ADD 2010/02/15 CFカードのサンプリング機能拡張
                    ' For example, a 64-byte file (two 32-byte GP records) is not a multiple of
                    ' 292, so with the check enabled it returns 0 and Nothing.
                    If iFileSize Mod Len(tppoAnother) = 0 Then      'UPDATE 2010/02/15 CFカードのサンプリング機能拡張
                        CfFileListCollection = Nothing                    'ADD 2010/02/15 CFカードのサンプリング機能拡張
                        ReadCfFileListData_Sample_AGP = lResult           'ADD 2010/02/15 CFカードのサンプリング機能拡張
                        Exit Function                                     'ADD 2010/02/15 CFカードのサンプリング機能拡張
                    End If                                            'ADD 2010/02/15 CFカードのサンプリング機能拡張
                End If                                             'ADD 2010/02/15 CFカードのサンプリング機能拡張

                SetError(-1062205947, "")
                ReadCfFileListData_Sample_AGP = -1062205947
                Exit Function
            End If
            If lRecordSize <> 0 Then
                If iFileSize Mod Len(tppoLTemp) <> 0 Then
                    SetError(-1062205946, "")
                    ReadCfFileListData_Sample_AGP = -1062205946
                    Exit Function
                End If
            End If
            'ADD END 2008/09/25
            On Error GoTo FileOpenError
            FileOpen(WorkFilehandle, sFileName, OpenMode.Random, , , Len(tppoLTemp))
            On Error GoTo FileReadError
            iCount = 0
            Do While iCount < iFileSize
                'レコードの読み込み
                tppoLTemp = tppoMem
                CfFileListDataTmp = tppoMem
                'ファイルレコードを取得
                FileGet(WorkFilehandle, tppoLTemp)
                'ファイルレコードサイズの取得
                iCount = iCount + Len(tppoLTemp)
                'CFファイル一覧の情報クラスをインスタンス化
                CfFileListData = New clsCfFileListAGP
                CfFileListData.FileListData = tppoLTemp
                CfFileListDataTmp = tppoLTemp

                'ファイル名の取得 (PLC.LD)
                If GetCfFileName(CfFileListData.FileListData.bFileName, CfFileListData.FileListData.bExt, sFileNameString) = 0 Then
                    'ファイル名称をCfFileListData.FileNameにセット
                    CfFileListData.FileName = sFileNameString
                    'ファイルタイムスタンプの取得 (3A441DBA) ==> (1999/06/26,17:26.52)
                    If GetCfFileTime(CfFileListData.FileListData.bFileTimeStamp, TyumonTimeStamp) = 0 Then
                        'CfFileListData.TimeStampはコンレク時に使う
                        CfFileListData.TimeStamp = TyumonTimeStamp
                        CfFileListData.BlockNo = lGroupNo
                        'DB更新フラグをTRUEにする(更新対象とする)
                        CfFileListData.UpdateStatus = True
                        'Strueのレコード位置を保存する
                        CfFileListData.RecordNo = Seek(WorkFilehandle) - 1
                        'タイムスタンプをフラグ処理用タイムスタンプにコピー
                        For iIndex = 0 To 8
                            CfFileListDataTmp.bFileTimeStamp(iIndex) = m_OldFileTimeStamp(iIndex)
                        Next iIndex
                        CfFileListData.OldFileListData = CfFileListDataTmp
                        'フォルダ名の取得
                        CfFileListData.FolderName = Trim(GetStringtoBytes(CfFileListData.FileListData.bFolderName))

                        'CfFileListDataのコレクションをCfFileListCollectionにセット（KEY ファイルパス）
                        CfFileListCollection.Add(CfFileListData, CfFileListData.FilePath)

                    Else
                        GetLastError(RetCode, ErrorString)
                        lResult = RetCode
                        Exit Do
                    End If
                Else
                    GetLastError(RetCode, ErrorString)
                    lResult = RetCode
                    Exit Do
                End If
                CfFileListData = Nothing
            Loop
            FileClose(WorkFilehandle)
        End If

        '一覧ファイルに０レコードしか書かれていない場合は無いものと同じ扱いに
        If CfFileListCollection.Count = 0 Then
            CfFileListCollection = Nothing
        End If
        'ADD START 2008/09/25
        If lResult <> 0 Then
            CfFileListCollection = Nothing
        End If
        'ADD END 2008/09/25

        ReadCfFileListData_Sample_AGP = lResult
        Exit Function

JumpError:
        SetError(-1062205951, Err.Description)
        lResult = -1062205951
        CfFileListCollection = Nothing
        ReadCfFileListData_Sample_AGP = lResult
        Exit Function

FileOpenError:
        SetError(-1062205951, Err.Description)
        lResult = -1062205951
        CfFileListCollection = Nothing
        ReadCfFileListData_Sample_AGP = lResult
        Exit Function

FileReadError:
        SetError(-1062205951, Err.Description)
        lResult = -1062205951
        FileClose(WorkFilehandle)
        CfFileListCollection = Nothing
        ReadCfFileListData_Sample_AGP = lResult
        Exit Function

    End Function

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function DelCfFiles_AGP
    ' &&&    機能名：   CFファイル一覧のCfFileをCF上から削除する
    ' &&&
    ' &&&    機能　：エラーファイル以外のCF情報はCFカードから削除を行う
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：Integer                ：サーバーハンドル                    （INPUT）
    ' &&&                  clsNodeManagement       ：サーバー情報クラス                  （INPUT）
    ' &&&                  Collection   　：CFファイルリスト情報　　　　　　　　　（INPUT）
    ' &&&                  Collection            ：エラーファイルコレクション　　　  （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2009/12/03
    ' &&&    更新都歴：
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function DelCfFiles_AGP(ByRef hProServer As Integer, ByRef cNode As clsNodeManagement, ByRef DelNodeList As Collection, ByRef ErrFileCollection As Collection) As Integer

        ' Same as DelCfFiles, but it matches error entries by FilePath, and DelCfFile_AGP takes
        ' the folder from each entry instead of from one folder argument.
        Dim lResult As Integer
        Dim objValue As Object
        Dim objItem As clsCfFileListAGP

        lResult = 0
        If DelNodeList Is Nothing Then
        Else
            For Each objValue In DelNodeList
                objItem = Nothing

                If TypeOf objValue Is clsCfFileListAGP Then
                    objItem = CType(objValue, clsCfFileListAGP)

                    '削除（ファイル作成時刻比較 ==> cNode.DelBeforeDay）
                    If CompareErrorFileName_AGP(objItem.FilePath, ErrFileCollection) = True Then
                        lResult = DelCfFile_AGP(hProServer, cNode, objItem)
                    End If
                    objItem = Nothing

                    If lResult <> 0 Then
                        Exit For
                    End If
                End If
            Next objValue
        End If

        DelCfFiles_AGP = lResult

    End Function


    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function CompareErrorFileName_AGP
    ' &&&    機能名：   記録ファイル名とErrファイル名の比較
    ' &&&
    ' &&&    機能　：記録ファイル名とErrファイル名の比較
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：String                 ：ファイルパス                      （INPUT）
    ' &&&                  Collection            ：エラーファイルコレクション　　　  （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2009/12/03
    ' &&&    更新都歴：
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function CompareErrorFileName_AGP(ByRef FilePath As String, ByRef ErrFileCollection As Collection) As Boolean

        Dim objValue As Object
        Dim objItem As clsCfFileListAGP

        ' Returns False when an error entry has the same FilePath. Otherwise it returns True,
        ' including when the list is Nothing.
        CompareErrorFileName_AGP = True
        If ErrFileCollection Is Nothing Then Exit Function

        For Each objValue In ErrFileCollection
            objItem = Nothing

            If TypeOf objValue Is clsCfFileListAGP Then
                objItem = CType(objValue, clsCfFileListAGP)

                If FilePath = objItem.FilePath Then
                    CompareErrorFileName_AGP = False
                    Exit For
                End If
            End If
        Next objValue
    End Function

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function DelCfFile_AGP()
    ' &&&    機能名：   CFから指定ファイル名のファイルを削除する
    ' &&&
    ' &&&    機能　：CFから指定ファイル名のファイルを削除する
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：Integer                ：サーバーハンドル                    （INPUT）
    ' &&&                  clsNodeManagement       ：サーバー情報クラス                  （INPUT）
    ' &&&                  clsCfFileListAGP   　：CFファイルリスト情報　　　　　　　　　（INPUT)
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2009/12/03
    ' &&&    更新都歴：
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function DelCfFile_AGP(ByRef hProServer As Integer, ByRef cNode As clsNodeManagement, ByRef cCfFileList As clsCfFileListAGP) As Integer

        ' Same deletion conditions and age cutoff as DelCfFile. Here the file is removed from its
        ' own FolderName, and the node name goes to the native call as an unmanaged ANSI copy that
        ' is freed right after.
        Dim lResult As Integer
        Dim sTimeBuf As SYSTEMTIME
        Dim OldTime As DateTime
        Dim RetCode As Integer
        Dim FileNumber As Integer
        Dim pCfName As IntPtr

        lResult = 0

        If cNode.CheckDelCfFile = True Then
            '削除条件が存在する場合
            If IsDBNull(cNode.DelBeforeDay) = False Then
                '非DBNULL値だった場合
                RetCode = FileTimeToSystemTime(cCfFileList.TimeStamp, sTimeBuf)
                OldTime = Date.FromOADate(DateSerial(sTimeBuf.wYear, sTimeBuf.wMonth, sTimeBuf.wDay).ToOADate +
                                TimeSerial(sTimeBuf.wHour, sTimeBuf.wMinute, sTimeBuf.wSecond).ToOADate)

                If OldTime <= DateAdd(DateInterval.Day, CDbl(cNode.DelBeforeDay - (cNode.DelBeforeDay * 2)), Now) Then
                    'ファイルのタイムスタンプがnodeのｎ日前以前ならば
                    ' CFカードの状態をチェックする。
                    pCfName = Marshal.StringToHGlobalAnsi(cNode.NodeName)
                    FileNumber = modProEasy.EasyIsCFCardM(hProServer, pCfName)
                    Marshal.FreeHGlobal(pCfName)
                    If FileNumber <> 0 Then
                        SetError(FileNumber, "")
                        lResult = FileNumber
                    Else
                        'ADD 2010/02/15 CFカードのサンプリング機能拡張
                        pCfName = Marshal.StringToHGlobalAnsi(cNode.NodeName)
                        FileNumber = modProEasy.EasyFileDeleteInCfCard(pCfName, cCfFileList.FolderName, cCfFileList.FileName)
                        Marshal.FreeHGlobal(pCfName)

                        If FileNumber <> 0 Then
                            SetError(FileNumber, "")
                            lResult = FileNumber
                        End If
                    End If

                End If
            End If
        End If

        DelCfFile_AGP = lResult

    End Function

    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    ' &&&    関数名：   Private Function UpdateCfFileList_ErrorList_AGP
    ' &&&    機能名：   書込みが出来なかったCfFileの一覧を元のファイルに書き戻す
    ' &&&
    ' &&&    機能　：  書込みが出来なかったCfFileの一覧を元のファイルに書き戻す
    ' &&&
    ' &&&    返り値：
    ' &&&            引数：String   　：CFファイル一覧ファイルのパス　　　　　（INPUT）
    ' &&&　　　　　　　　　　　 Collection            ：エラーファイルコレクション　　　  （INPUT）
    ' &&&    備考　：更新履歴
    ' &&&    作成日：2009/12/03
    ' &&&    更新都歴：
    ' &&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&&
    Private Function UpdateCfFileList_ErrorList_AGP(ByRef BaseNodeCfSampleFilePath As String, ByRef oCfErrorFileListCollection As Collection) As Integer
        ' Same record patching as UpdateCfFileList_ErrorList, but with the tp_CfFileListAGP record
        ' length. Opening with the 32-byte GP length would put every 292-byte record at the wrong
        ' offset.
        On Error GoTo UpdateUpFolderCfListFileJumpError
        '元の一覧ファイルを開く
        '一覧ファイルへの追加書き込み
        Dim lResult As Integer
        Dim Crec As tp_CfFileListAGP      'UPDATE 2010/02/15 CFカードのサンプリング機能拡張
        Crec = Nothing
        lResult = 0

        'ErrorListが存在しないならば書込みもする必要はない。
        If oCfErrorFileListCollection Is Nothing Then
            UpdateCfFileList_ErrorList_AGP = lResult
            Exit Function
        End If
        If oCfErrorFileListCollection.Count = 0 Then
            UpdateCfFileList_ErrorList_AGP = lResult
            Exit Function
        End If

        Dim Fileindex As Short
        Dim cCfFileListData As clsCfFileListAGP
        Dim objValue As Object

        Fileindex = FreeFile()

        On Error GoTo FileOpenError1

        FileOpen(Fileindex, BaseNodeCfSampleFilePath, OpenMode.Random, , , Len(Crec))
        On Error GoTo FileOpenError

        For Each objValue In oCfErrorFileListCollection
            If TypeOf objValue Is clsCfFileListAGP Then
                cCfFileListData = CType(objValue, clsCfFileListAGP)
                '先頭から一覧ファイルのレコードが書かれているので置き換える
                FilePut(Fileindex, cCfFileListData.OldFileListData, cCfFileListData.RecordNo)
                cCfFileListData = Nothing
            End If
        Next objValue

        FileClose(Fileindex)

        UpdateCfFileList_ErrorList_AGP = lResult
        Exit Function

UpdateUpFolderCfListFileJumpError:
        SetError(-1062205951, Err.Description)
        UpdateCfFileList_ErrorList_AGP = 1
        Exit Function
FileOpenError1:
        SetError(-1062205951, Err.Description)
        UpdateCfFileList_ErrorList_AGP = 1
        Exit Function

FileOpenError:
        SetError(-1062205951, Err.Description)
        cCfFileListData = Nothing
        FileClose(Fileindex)
        UpdateCfFileList_ErrorList_AGP = 1
        Exit Function

    End Function

    ''' <summary>
    ''' Decides whether WriteDB_CfFile_Sample_AGP should store files from a card folder. With no
    ''' split count, the name must be exactly SAMPnn with nn from 01 to 64. With a split count, it
    ''' must be SAMPnn followed by a backslash and a five-digit number no greater than nMaxdir.
    ''' </summary>
    Private Function IsCollectTargetFolder(ByRef lDivFileCount As Integer, ByRef sFolderName As String) As Boolean

        Dim bResult As Boolean
        Dim FolderNumber As String

        bResult = False

        If lDivFileCount = 0 Then

            ' For example, SAMP07 passes, while SAMP7 (5 characters), SAMP65 and LOG001 all fail.
            If Len(sFolderName) = 6 And Left(sFolderName, 4) = DF_CFFolderName_AGP Then

                FolderNumber = Mid(sFolderName, 5, 2)
                'フォルダの5-6桁目が数字かの判定
                If IsNumber(FolderNumber) = True And CShort(FolderNumber) >= 1 And CShort(FolderNumber) <= 64 Then
                    bResult = True
                End If
            End If


        Else

            ' The expected shape is 12 characters, for example SAMP03\00012: block digits at
            ' positions 5-6, a backslash at position 7, and the subfolder number at positions
            ' 8-12.
            If Len(sFolderName) = 12 And Left(sFolderName, 4) = DF_CFFolderName_AGP And Mid(sFolderName, 7, 1) = "\" Then
                FolderNumber = Mid(sFolderName, 5, 2)
                'フォルダの5-6桁目が数字かの判定
                If IsNumber(FolderNumber) = True And CShort(FolderNumber) >= 1 And CShort(FolderNumber) <= 64 Then
                    Dim StartRecString As String = Mid(sFolderName, 8, 5)
                    If IsNumber(StartRecString) = False Then
                        GoTo Exit_Function
                    End If
                    Dim nStartRec As Integer
                    Dim nMaxdir As Integer
                    Dim Amari As Integer

                    nStartRec = CInt(StartRecString)

                    ' nMaxdir is 65535 / count - 1 when the count divides 65535 evenly, otherwise
                    ' the whole quotient. With a count of 100 the remainder is 35 and nMaxdir is
                    ' 655, so SAMP03\00655 passes and SAMP03\00656 fails. A count of 5 divides
                    ' evenly, which gives 13107 - 1 = 13106.
                    Amari = 65535 Mod lDivFileCount
                    If Amari = 0 Then
                        nMaxdir = CInt((65535 / lDivFileCount) - 1)
                    Else
                        nMaxdir = CInt((65535 - Amari) / lDivFileCount)
                    End If

                    If nStartRec <= nMaxdir Then
                        bResult = True
                    End If

                End If
            End If
        End If
' A non-numeric subfolder part jumps here with bResult still False.
Exit_Function:
        IsCollectTargetFolder = bResult

    End Function

End Module
