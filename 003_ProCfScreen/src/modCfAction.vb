' Tracks the screen capture files held in a CF card folder on each checked node, and stores the
' new or changed ones through the database layer. GetCfNodeInfo has the card's file list written
' to a .dat file. ReadCfFileListData parses that file's fixed-length records into clsCfFileList
' objects keyed by file name. DiffCfFile keeps the entries that are new or whose timestamp or size
' changed, and WriteDB_CfFile pulls each of those files off the card and saves it with retries.
' The list from the previous run stays on disk as the baseline and is replaced by the newest list
' once saving succeeds. Failed records are written back with the m_OldFileTimeStamp bytes, which
' SetOldFileTimeStamp must fill before any list is read.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Module modCfAction
	
	'    *****************************************************************************
	'    アクション情報 (Cfカードスクリーン) ＣＦファイル保存フォルダー名
	'    *****************************************************************************
    Private Const DF_CfFileListFolder As String = "CfScreen"
	
	'    *****************************************************************************
	'    アクション情報 (スクリーンバックアップ) スクリーンファイル保存フォルダー名
	'    *****************************************************************************
    Private Const DF_CFFolderName As String = "CAPTURE"
    ''' <summary>
    ''' Save-method codes compared against the node's SaveMethod. With I, WriteDB_CfFile copies each
    ''' file into the node's save folder and records that copy. With D, it records the local
    ''' temporary copy read from the card.
    ''' </summary>
    Public Const DF_SAVEMETHOD_STRING_D As String = "D"
    Public Const DF_SAVEMETHOD_STRING_I As String = "I"
    ''' <summary>
    ''' When the application path contains this text (compared ignoring case), list folders go under
    ''' the common application-data folder instead of beside the application.
    ''' </summary>
    Private Const strSystemDrive As String = "C:\"
    ''' <summary>
    ''' Relative path appended to the common application-data folder in that case. It starts with a
    ''' separator because GetFolderPath returns a path with no trailing one.
    ''' </summary>
    Private Const strTemporaryDataPath As String = "\Peltetro\Pro-Server EX\content\ProCfScreen\"


    ''' <summary>
    ''' Turns a 16-bit FAT date and time into a FILETIME. A zero result means the conversion failed,
    ''' which GetCfFileTime reports as an error.
    ''' </summary>
    Declare Function DosDateTimeToFileTime Lib "kernel32.dll" (ByVal wFatDate As Short, ByVal wFatTime As Short, ByRef lpFileTime As FILETIME) As Integer
    ''' <summary>
    ''' Returns -1, 0 or 1 as the first FILETIME is earlier than, equal to or later than the second.
    ''' DiffCfFile only tests for non-zero.
    ''' </summary>
    Declare Function CompareFileTime Lib "kernel32" (ByRef lpFileTime1 As FILETIME, ByRef lpFileTime2 As FILETIME) As Integer
    ' --------------------------------------------------------------------------------
    ' [機能]  Cfファイルリストデータ構造体
    ' [補足]  Cfファイルリストファイルは、Cfカードスクリーンフォルダーにて保存される。
    '         フォルダー及びファイルの名称は、以下の規則にて生成される。
    '         フォルダー名："CfScreen_アクションＩＤ"
    '          ファイル名："アクションＩＤ_ノード名.dat"
    '-------------------------------------------------------------------------------
    Public Structure tp_CfFileList
        ''' <summary>
        ''' One 32-byte record of a CF file list file. The VBFixedArray sizes (9, 4, 3, then a
        ''' 4-byte size, 9 and 3) tell Len, FileGet and FilePut how many bytes each field occupies.
        ''' Len of this structure is therefore the record length used to open and validate list
        ''' files.
        ''' </summary>
        <VBFixedArray(9 - 1)> Dim bFileName() As Byte
        ''' <summary>
        ''' Extension bytes; GetCfFileName joins them to the trimmed name with a dot.
        ''' </summary>
        <VBFixedArray(4 - 1)> Dim bExt() As Byte
        <VBFixedArray(3 - 1)> Dim bDummy() As Byte
        ''' <summary>
        ''' Size of the card file in bytes. DiffCfFile treats a changed size as a changed file even
        ''' when the timestamp matches.
        ''' </summary>
        Dim dwFileSize As Integer
        ''' <summary>
        ''' Timestamp as text. The first four bytes are hex digits of the FAT time and the next four
        ''' are hex digits of the FAT date. GetCfFileTime does not read the ninth byte.
        ''' </summary>
        <VBFixedArray(9 - 1)> Dim bFileTimeStamp() As Byte
        <VBFixedArray(3 - 1)> Dim bDummy2() As Byte

        ''' <summary>
        ''' Gives each array its fixed size. A structure that never gets this call keeps Nothing
        ''' arrays until FileGet fills them.
        ''' </summary>
        Public Sub Initialize()
            ReDim bFileName(9 - 1)
            ReDim bExt(4 - 1)
            ReDim bDummy(3 - 1)
            ReDim bFileTimeStamp(9 - 1)
            ReDim bDummy2(3 - 1)
        End Sub
    End Structure 'tp_CfFileList
    ' --------------------------------------------------------------------------------
    '   FILETIME構造体
    ' --------------------------------------------------------------------------------
    Public Structure FILETIME
        ''' <summary>
        ''' Low and high 32-bit halves of the 64-bit file time, laid out as the kernel32 calls
        ''' expect.
        ''' </summary>
        Dim dwLowDateTime As Integer
        Dim dwHighDateTime As Integer
    End Structure
    ' --------------------------------------------------------------------------------
    '   SYSTEMTIME構造体
    ' --------------------------------------------------------------------------------
    Public Structure SYSTEMTIME
        ''' <summary>
        ''' Same field order as the Win32 SYSTEMTIME structure, with each field a 16-bit value.
        ''' </summary>
        Dim wYear As Short 'We need a word (2 bytes)
        Dim wMonth As Short
        Dim wDayOfWeek As Short
        Dim wDay As Short
        Dim wHour As Short ' Hours
        Dim wMinute As Short ' Minutes
        Dim wSecond As Short ' Seconds
        Dim wMilliseconds As Short 'Milliseconds
    End Structure

    ''' <summary>
    ''' Shared placeholder timestamp that ReadCfFileListData copies into each record's
    ''' OldFileListData. It holds the set bytes only after SetOldFileTimeStamp has run, so that
    ''' routine must be called before any list is read.
    ''' </summary>
    Private m_OldFileTimeStamp() As Byte = New Byte(9 - 1) {}
    ''' <summary>
    ''' Fills the nine placeholder bytes in place; calling it again just rewrites the same values.
    ''' </summary>
    Public Sub SetOldFileTimeStamp()

        m_OldFileTimeStamp(0) = 48
        m_OldFileTimeStamp(1) = 48
        m_OldFileTimeStamp(2) = 48
        m_OldFileTimeStamp(3) = 48
        m_OldFileTimeStamp(4) = 48
        m_OldFileTimeStamp(5) = 48
        m_OldFileTimeStamp(6) = 50
        m_OldFileTimeStamp(7) = 49
        m_OldFileTimeStamp(8) = 0

    End Sub

	
	' --------------------------------------------------------------------------------
	' [機能] ノード情報取得関数
	' [引数]    cNode     --> クラスNode
	'           ActionId  --> アクションＩＤ
	' [戻値]  取得成功：0
	'         取得失敗：エラーコード
	' [備考]  フォルダーへの書込み処理、DB書込処理が発生する。
	' --------------------------------------------------------------------------------
    Public Function GetCfNodeInfo(ByRef cNode As clsNodeManagement, ByRef ActionId As String, ByRef sActionName As String, ByRef objDBAccessCFScreen As clsDBAccessCFScreen, ByRef modDbAccess As modDbAccess) As Integer
        ' Handles one node. It checks the card and has the card's file list written next to the
        ' saved baseline, or as the baseline on a first run. It then reads the lists, diffs them,
        ' writes the differences to the database and promotes the new list to baseline. Whether
        ' the baseline file already exists decides which path the card list is written to.
        Dim sCfFileListFolder As String
        Dim lReadCDErr As Integer
        ' CfFileListCollection holds the baseline list. DBCfFileListCollection holds the list just
        ' taken from the card when a baseline existed. CfErrorFileListCollection receives the
        ' entries WriteDB_CfFile could not store.
        Dim CfFileListCollection As Collection
        Dim DBCfFileListCollection As Collection
        Dim DiffCfFileListCollection As New Collection
        Dim CfErrorFileListCollection As Collection
        Dim strErrorMessage(0) As String
        ' Unmanaged ANSI copies of strings for the native calls; each is freed right after its
        ' call.
        Dim pNodeName As IntPtr
        Dim pFileName As IntPtr

        ' Returns 0 or the first non-zero error code met. Later errors are still logged but never
        ' replace an earlier code.
        GetCfNodeInfo = 0

        '　Cfファイルリストフォルダーの生成
        sCfFileListFolder = VB6.GetPath & "\" & DF_CfFileListFolder & "_" & ActionId

        ' Example: an application path on the C: drive gives a folder under CommonApplicationData
        ' named CfScreen_ followed by the action ID. An application path on any other drive keeps
        ' the folder beside the application.
        If InStr(VB6.GetPath, strSystemDrive, CompareMethod.Text) <> 0 Then
            sCfFileListFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & strTemporaryDataPath & DF_CfFileListFolder & "_" & ActionId
        End If
        If System.IO.Directory.Exists(sCfFileListFolder) = False Then
            Dim di As System.IO.DirectoryInfo = _
            New System.IO.DirectoryInfo(sCfFileListFolder)
            ' DirectoryInfo.Create makes every missing level of the path, so the nested
            ' application-data path needs no prior setup.
            di.Create()
        End If

        '　選択されているノードで処理
        If cNode.Checked Then
            Dim listCount As Integer
            Dim sCFCardCfFileListFileName As String
            Dim sCFTempCfFileListFileName As String
            Dim sCFCardFolder As String
            Dim sCFTempFolder As String

            Dim sCFTempCfFileListFileName_Work As Boolean

            Dim sTargetFileName As String
            Dim FolderScreenpFileName As String

            '    ノード情報取得＆オープン
            pNodeName = Marshal.StringToHGlobalAnsi(cNode.NodeName)
            ' Confirms the node's card is usable before asking for its list. A non-zero code is
            ' logged and returned, and the node is skipped.
            lReadCDErr = modProEasy.EasyIsCFCardM(objDBAccessCFScreen.ProServerHandle, pNodeName)
            Marshal.FreeHGlobal(pNodeName)
            If lReadCDErr <> 0 Then

                Call OutPutLog(objDBAccessCFScreen.ProServerHandle, lReadCDErr, "", objDBAccessCFScreen.ApiName, objDBAccessCFScreen.ActionName)
                If GetCfNodeInfo = 0 Then
                    GetCfNodeInfo = lReadCDErr
                End If
            Else

                '　ノード情報リストファイル名設定
                sCFCardCfFileListFileName = ActionId & "_" & cNode.NodeName & ".dat"
                ' Baseline list file, named ActionId_NodeName.dat. It survives between runs and is
                ' what the next run compares against.
                sCFCardFolder = sCfFileListFolder & "\" & sCFCardCfFileListFileName
                ' The temporary name adds the current time to the second, so two runs for the same
                ' node within one second produce the same name.
                sCFTempCfFileListFileName = ActionId & "_" & cNode.NodeName & "_" & VB6.Format(VB.Now, "yyyyMMddhhnnss") & ".dat"
                sCFTempFolder = sCfFileListFolder & "\" & sCFTempCfFileListFileName

                ' If a baseline exists, the card list goes to the temporary file for comparison.
                ' Otherwise it is written straight as the baseline. sCFTempCfFileListFileName_Work
                ' records which case applies.
                If System.IO.File.Exists(sCFCardFolder) = True Then

                    FolderScreenpFileName = sCFTempFolder
                    sCFTempCfFileListFileName_Work = True

                Else
                    FolderScreenpFileName = sCFCardFolder
                    sCFTempCfFileListFileName_Work = False

                End If

                listCount = 0
                pFileName = Marshal.StringToHGlobalAnsi(FolderScreenpFileName)
                pNodeName = Marshal.StringToHGlobalAnsi(cNode.NodeName)
                ' Asks the node to write the list of files in its CAPTURE card folder to
                ' FolderScreenpFileName. listCount is then used as the number of records that file
                ' must hold. When listCount is 0, it is also the sign to delete that file at the
                ' end.
                lReadCDErr = modProEasy.EasyGetListInCard(pNodeName, DF_CFFolderName, listCount, pFileName)
                Marshal.FreeHGlobal(pFileName)
                Marshal.FreeHGlobal(pNodeName)
                If lReadCDErr = 0 Then
                    '　差分チェック対象のCfFileListコレクションを作成する。

                    If sCFTempCfFileListFileName_Work = False And cNode.CheckSync = False Then
                        ' On a first run without CheckSync, the freshly written baseline is kept
                        ' and nothing is sent to the database. The jump also skips the empty-list
                        ' cleanup at the end.
                        GoTo jmpGetCfNodeInfo
                    End If

                    CfErrorFileListCollection = New Collection
                    CfFileListCollection = New Collection
                    DBCfFileListCollection = New Collection

                    ' With a baseline, the old list is read without a record-count check, because
                    ' listCount describes only the new file. The new temporary list is then read
                    ' and checked against listCount.
                    If sCFTempCfFileListFileName_Work = True Then
                        sTargetFileName = sCFCardFolder
                        lReadCDErr = ReadCfFileListData(sCFCardFolder, 0, 0, CfFileListCollection)

                        ' The new list is read only when the baseline parsed cleanly.
                        ' sTargetFileName tracks which file was being read so the failure branch
                        ' can delete it.
                        If lReadCDErr = 0 Then
                            '   Cfカードから取得したＣｆファイルリストファイルを読み込む。
                            sTargetFileName = sCFTempFolder
                            lReadCDErr = ReadCfFileListData(sCFTempFolder, 0, listCount, DBCfFileListCollection)
                        End If
                    Else
                        ' First run: the file just written is the only list, so it is parsed as
                        ' the base and the comparison list stays Nothing.
                        sTargetFileName = sCFCardFolder
                        lReadCDErr = ReadCfFileListData(sCFCardFolder, 0, listCount, CfFileListCollection)
                        DBCfFileListCollection = Nothing

                    End If

                    If lReadCDErr = 0 Then

                        ' Fills DiffCfFileListCollection. On a first run it gets the whole new
                        ' list, otherwise only new or changed entries. It comes back Nothing when
                        ' nothing differs, which makes WriteDB_CfFile return 0 at once.
                        Call DiffCfFile(CfFileListCollection, DBCfFileListCollection, cNode.CheckSync, sCFTempCfFileListFileName_Work, DiffCfFileListCollection)

                        '　ＤＢ書込処理
                        If (CfFileListCollection Is Nothing) And (Not (DBCfFileListCollection Is Nothing)) Then

                            '　前回のＣｆファイルリストファイルにデータが無く、今回取得したＣｆファイルリストファイルが存在する場合


                            lReadCDErr = WriteDB_CfFile(cNode.NodeName, DiffCfFileListCollection, cNode.SaveMethod, objDBAccessCFScreen, cNode.SaveFolder, CfErrorFileListCollection, modDbAccess)
                            If lReadCDErr <> 0 Then
                                If GetCfNodeInfo = 0 Then
                                    GetCfNodeInfo = lReadCDErr
                                End If
                            End If

                        Else

                            ' Skips the write only for a first run without CheckSync.
                            If Not (Not sCFTempCfFileListFileName_Work And (cNode.CheckSync = False)) Then

                                '　差分のＣｆファイルリストデータコレクションを書き込む。
                                lReadCDErr = WriteDB_CfFile(cNode.NodeName, DiffCfFileListCollection, cNode.SaveMethod, objDBAccessCFScreen, cNode.SaveFolder, CfErrorFileListCollection, modDbAccess)
                                If lReadCDErr <> 0 Then
                                    If GetCfNodeInfo = 0 Then
                                        GetCfNodeInfo = lReadCDErr
                                    End If
                                End If

                            End If
                        End If

                        ' On success, failed entries are written back into the baseline, and then
                        ' the temporary list, if one was made, replaces the baseline. On failure
                        ' the temporary list is deleted, so the baseline stays as it was for the
                        ' next run.
                        If lReadCDErr = 0 Then
                            Call UpdateCfFileList_ErrorList(sCFCardFolder, CfErrorFileListCollection)
                            ' Dir returns an empty string when the file does not exist.
                            If Dir(sCFTempFolder) <> "" Then
                                Call ReName_Renamed(sCFCardFolder, sCFTempFolder)
                            End If
                        Else
                            Call KillCfFileList(sCFTempFolder)
                        End If

                        DiffCfFileListCollection = Nothing

                    Else
                        ' A list failed to parse, so the error recorded by ReadCfFileListData is
                        ' fetched and logged.
                        GetLastError(lReadCDErr, strErrorMessage)
                        OutputErrorMessageEx(objDBAccessCFScreen.ProServerHandle, lReadCDErr, strErrorMessage, objDBAccessCFScreen.ApiName & objDBAccessCFScreen.ActionName)
                        If GetCfNodeInfo = 0 Then
                            GetCfNodeInfo = lReadCDErr
                        End If


                        ' With a temporary list, both the file that failed (baseline or temporary)
                        ' and the temporary list are removed; a removed baseline makes the next
                        ' run behave as a first run. Without a temporary list, the baseline just
                        ' written is removed.
                        If sCFTempCfFileListFileName_Work Then
                            Call KillCfFileList(sTargetFileName)
                            Call KillCfFileList(sCFTempFolder)
                        Else
                            Call KillCfFileList(sTargetFileName)
                        End If

                    End If

                    CfFileListCollection = Nothing
                    DBCfFileListCollection = Nothing
                    CfErrorFileListCollection = Nothing
                Else
                    ' EasyGetListInCard failed: the code is logged and kept if it is the first
                    ' error.
                    If lReadCDErr <> 0 Then
                        Call OutPutLog(objDBAccessCFScreen.ProServerHandle, lReadCDErr, "", objDBAccessCFScreen.ApiName, objDBAccessCFScreen.ActionName)
                        If GetCfNodeInfo = 0 Then
                            GetCfNodeInfo = lReadCDErr
                        End If
                    End If
                End If

                ' An empty card list leaves no list file behind: the baseline is removed on a
                ' first run, the temporary list otherwise.
                If (sCFTempCfFileListFileName_Work = False) And (listCount = 0) Then
                    Call KillCfFileList(sCFCardFolder)

                ElseIf (sCFTempCfFileListFileName_Work = True) And (listCount = 0) Then
                    Call KillCfFileList(sCFTempFolder)
                End If
            End If
jmpGetCfNodeInfo:
        End If
    End Function
    ''' <summary>
    ''' Despite the parameter names, the file at Destination ends up at the Source path. Source is
    ''' deleted, Destination is copied onto that path, then Destination is deleted.
    ''' </summary>
    Private Sub ReName_Renamed(ByRef Source As String, ByRef Destination As String)

        Call KillCfFileList(Source)
        Call CpFile(Destination, Source)
        Call KillCfFileList(Destination)

    End Sub
    ''' <summary>
    ''' Thin wrapper over FileCopy; ReName_Renamed deletes the target first.
    ''' </summary>
    Private Sub CpFile(ByRef Source As String, ByRef Destination As String)

        Call FileCopy(Source, Destination)

    End Sub
    Private Sub KillCfFileList(ByRef sFileName As String)

        ' Deletes the file only when Dir finds it, so a missing file is not an error.
        If Dir(sFileName) <> "" Then
            Kill(sFileName)
        End If

    End Sub
    ' --------------------------------------------------------------------------------
    ' [機能] ＤＢ書込処理(Cfカードスクリーン)
    ' [引数]  sNodeName                       I: ノード名称
    '         CfFileListCollection            I: Cfファイルリストコレクション
    '         sSaveMethod             　　    I: 画面保存方法
    '         CFScreenInfo                    I: クラスCFScreen
    '         sSaveFolder                     I: 上書き保存時の格納フォルダー名
    '         CfErrorFileListCollection       I: CfFileリストコレクション(エラー発生分)
    '         ModDbAccess                     I:  クラス ModDBAccess
    ' 　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　　
    ' [戻り値] 正常終了：0
    '          異常終了：エラーコード
    ' [備考]
    ' --------------------------------------------------------------------------------

    Private Function WriteDB_CfFile(ByRef sNodeName As String, ByRef CfFileListCollection As Collection, ByRef sSaveMethod As String, ByRef objDBAccessCFScreen As clsDBAccessCFScreen, ByRef sSaveFolder As Object, ByRef CfErrorListCollection As Collection, ByRef modDbAccess As modDbAccess) As Integer

        ' For each listed file, it re-checks the card, copies the file from the card's CAPTURE
        ' folder to a local temporary path and, for method I, copies it into the save folder. It
        ' then saves a row through modDbCfScreenFile with up to RetryCount + 1 attempts and
        ' deletes the local copy. It returns 0 or the error code set most recently.
        On Error GoTo CollectionError

        Dim lRet As Integer
        Dim lErrWk As Short
        Dim sTmpFolder As String
        Dim sFilePath As String
        Dim sFileDate As String
        Dim i As Integer
        Dim j As Integer
        Dim buf As Object
        Dim objCFScreenFile As clsCfFileList
        Dim sSource As String
        Dim lDbOpenRet As Short
        Dim lDbUpdateRet As Short
        Dim lDbCloseRet As Short
        Dim sFileName As String
        Dim OutPutFileName As String
        Dim strErrorMessage(0) As String
        Dim LastErrNum As Object
        Dim pNodeName As IntPtr
        Dim pSource As IntPtr

        sFilePath = ""
        WriteDB_CfFile = 0

        ' Nothing means DiffCfFile found no differences, so there is nothing to save.
        If CfFileListCollection Is Nothing Then
            Exit Function
        End If

        ' 保存処理
        sFileDate = VB6.Format(VB.Now, "yyyyMMddhhnnss")

        ' Local path prefix for copies taken from the card; the card file name is appended per
        ' entry, giving TempFolderName, ActionName_, the timestamp, _node_ and then the file name.
        sTmpFolder = objDBAccessCFScreen.TempFolderName & objDBAccessCFScreen.ActionName & "_" & sFileDate & "_" & sNodeName & "_"
        '１．保存フォルダーの存在を確認する。
        If sSaveMethod = DF_SAVEMETHOD_STRING_I Then
            '　指定されたフォルダーが存在しない場合は、新規作成する。
            If (CheckSaveFolder(sSaveFolder) = False) Then
                ' A missing save folder that cannot be made fails every entry. The whole input
                ' becomes the caller's error list through the ByRef parameter.
                CfErrorListCollection = CfFileListCollection
                GetLastError(lRet, strErrorMessage)
                OutputErrorMessageEx(objDBAccessCFScreen.ProServerHandle, lRet, strErrorMessage, objDBAccessCFScreen.ApiName & objDBAccessCFScreen.ActionName)
                WriteDB_CfFile = lRet
                Exit Function
            End If

        End If

        For Each buf In CfFileListCollection
            ' Items that are not clsCfFileList are skipped, including their cleanup.
            If TypeOf buf Is clsCfFileList Then
                objCFScreenFile = buf

                sSource = sTmpFolder & objCFScreenFile.FileName

                pNodeName = Marshal.StringToHGlobalAnsi(sNodeName)
                ' The card is re-checked before each file. A failure is recorded with SetError,
                ' and the entry goes to the error branch below without a DB attempt.
                lRet = modProEasy.EasyIsCFCardM(objDBAccessCFScreen.ProServerHandle, pNodeName)
                Marshal.FreeHGlobal(pNodeName)
                If lRet <> 0 Then
                    SetError(lRet, "")

                Else
                    pSource = Marshal.StringToHGlobalAnsi(sSource)
                    pNodeName = Marshal.StringToHGlobalAnsi(sNodeName)
                    ' Copies the card file from the CAPTURE folder to sSource on the local disk.
                    lRet = modProEasy.EasyFileReadInCfCard(pNodeName, DF_CFFolderName, objCFScreenFile.FileName, pSource, i)
                    Marshal.FreeHGlobal(pSource)
                    Marshal.FreeHGlobal(pNodeName)
                    If lRet <> 0 Then
                        SetError(lRet, "")

                    End If

                End If

                If lRet = 0 Then

                    ' Up to RetryCount + 1 attempts; the loop ends early once DbOpen and the save
                    ' both return 0.
                    For j = 0 To objDBAccessCFScreen.RetryCount
                        OutPutFileName = Nothing
                        sFileName = Nothing

                        If sSaveMethod = DF_SAVEMETHOD_STRING_I Then

                            ' Copies sSource into the save folder under
                            ' ActionName_timestamp_node_filename. Because FileName is passed
                            ' ByRef, the object's FileName is rewritten to that prefixed name,
                            ' which the next two lines read.
                            Call FolderScreenFileSave(objDBAccessCFScreen.ActionName, sNodeName, sFileDate, sSource, objCFScreenFile.FileName, sSaveFolder)
                            OutPutFileName = objCFScreenFile.FileName
                            sFileName = System.IO.Path.Combine(sSaveFolder, OutPutFileName)

                        ElseIf sSaveMethod = DF_SAVEMETHOD_STRING_D Then
                            '　スクリーンファイル保存方法が、「D」の場合、OutPutFileNameをCfファイル名にする。
                            OutPutFileName = objCFScreenFile.FileName
                            ' With D, the database row points at the local temporary copy.
                            sFileName = sSource
                        End If

                        If lRet = 0 Then
                            '　ＤＢ処理
                            lDbOpenRet = objDBAccessCFScreen.DbOpen()

                            ' DbOpen returning 0 is success. Any other value counts as a failed
                            ' attempt and is logged only on the last attempt.
                            If lDbOpenRet = 0 Then

                                ' While the pre-process step and the save run, errors go to
                                ' DBPreProcessError, which closes the DB session before
                                ' re-raising.
                                On Error GoTo DBPreProcessError
                                lDbUpdateRet = modDbAccess.DbPreProcess(sFilePath)

                                ' A negative pre-process result is logged. Only -1 skips the save
                                ' and the after-process step; other negative values still go on to
                                ' the save.
                                If lDbUpdateRet < 0 Then
                                    GetLastError(lRet, strErrorMessage)
                                    OutputErrorMessageEx(objDBAccessCFScreen.ProServerHandle, lRet, strErrorMessage, objDBAccessCFScreen.ApiName & objDBAccessCFScreen.ActionName)
                                    WriteDB_CfFile = lRet
                                End If

                                ' Records the action ID, the current time, the node, the output
                                ' file name, the stored path and the save method; sFilePath is
                                ' passed to all three DB steps.
                                If lDbUpdateRet <> -1 Then
                                    ' DBに保存を行う。
                                    lErrWk = CShort(modDbCfScreenFile.DbCfScreenFileSave(objDBAccessCFScreen.ActionId, VB.Now, sNodeName, OutPutFileName, sFileName, sSaveMethod, sFilePath, objDBAccessCFScreen.SQLTimeout, modDbAccess))

                                    If lErrWk <> 0 Then

                                        GetLastError(lRet, strErrorMessage)
                                        OutputErrorMessageEx(objDBAccessCFScreen.ProServerHandle, lRet, strErrorMessage, objDBAccessCFScreen.ApiName & objDBAccessCFScreen.ActionName)
                                        WriteDB_CfFile = lRet
                                    End If

                                End If

                                ' The after-process step runs whenever pre-processing did not
                                ' return -1, even when the save failed.
                                If lDbUpdateRet <> -1 Then
                                    lDbCloseRet = modDbAccess.DbAfterProcess(sFilePath, objDBAccessCFScreen.SQLTimeout)

                                    If lDbCloseRet <> 0 Then
                                        GetLastError(lRet, strErrorMessage)
                                        OutputErrorMessageEx(objDBAccessCFScreen.ProServerHandle, lRet, strErrorMessage, objDBAccessCFScreen.ApiName & objDBAccessCFScreen.ActionName)
                                        WriteDB_CfFile = lRet
                                    End If
                                End If
                                ' Normal error handling is restored before DbClose.
                                On Error GoTo CollectionError
                                objDBAccessCFScreen.DbClose()
                            Else
                                If j = objDBAccessCFScreen.RetryCount Then
                                    GetLastError(lRet, strErrorMessage)
                                    OutputErrorMessageEx(objDBAccessCFScreen.ProServerHandle, lRet, strErrorMessage, objDBAccessCFScreen.ApiName & objDBAccessCFScreen.ActionName)
                                    WriteDB_CfFile = lRet
                                End If
                            End If
                        End If
                        ' Success needs both DbOpen and the save to return 0; otherwise the loop
                        ' tries again.
                        If lDbOpenRet = 0 And lErrWk = 0 Then
                            '　ＤＢ処理に成功した場合、　ループを終了する。
                            Exit For
                        End If
                    Next
                Else
                    ' The card check or the copy from the card failed, so this file is logged and
                    ' no DB attempt is made.
                    OutputErrorMessageEx(objDBAccessCFScreen.ProServerHandle, lRet, strErrorMessage, objDBAccessCFScreen.ApiName & objDBAccessCFScreen.ActionName)
                    WriteDB_CfFile = lRet

                End If
                objCFScreenFile = Nothing
                buf = Nothing

                If Dir(sSource) <> "" Then
                    Kill(sSource)
                End If
            End If
        Next
        ' Normal exit, so the handlers below run only on errors.
        Exit Function
' Handler for errors during the DB steps. It finishes the after-process step if needed, closes the
' session through modDbAccess and re-raises the original error number. That error passes to the
' caller because it is raised inside an active handler.
DBPreProcessError:
        LastErrNum = Err.Number

        If lDbUpdateRet <> -1 Then
            lDbCloseRet = modDbAccess.DbAfterProcess(sFilePath, objDBAccessCFScreen.SQLTimeout)

            If lDbCloseRet <> 0 Then
                GetLastError(lRet, strErrorMessage)
                OutputErrorMessageEx(objDBAccessCFScreen.ProServerHandle, lRet, strErrorMessage, objDBAccessCFScreen.ApiName & objDBAccessCFScreen.ActionName)
            End If
        End If
        modDbAccess.DbClose()

        Err.Clear()
        Err.Raise(LastErrNum)

        Exit Function
' Any other error hands the whole input collection back as the error list, closes the DB session
' and re-raises the error to the caller.
CollectionError:
        CfErrorListCollection = CfFileListCollection

        objCFScreenFile = Nothing
        buf = Nothing

        LastErrNum = Err.Number
        modDbAccess.DbClose()
        Err.Clear()
        Err.Raise(LastErrNum)

    End Function
    Private Function FolderScreenFileSave(ByRef sActionName As String, ByRef sNodeName As String, ByRef sFileDate As String, ByRef in_strFileName As String, ByRef oFileName As String, ByRef sSaveFolderName As Object) As Integer

        ' Returns 0 after copying, or -1 when CopySceenFile fails. The renamed oFileName reaches
        ' the caller because it is ByRef. Example: action A1, node N1 and file X.BMP give
        ' A1_timestamp_N1_X.BMP.
        FolderScreenFileSave = 0

        oFileName = sActionName & "_" & sFileDate & "_" & sNodeName & "_" & oFileName

        If CopySceenFile(sSaveFolderName, in_strFileName, oFileName) = False Then
            FolderScreenFileSave = -1
            Exit Function
        End If

    End Function
    ' --------------------------------------------------------------------------------
    ' [機能] 保存フォルダー存在チェック関数
    ' [引数] sSaveFolderName      --> 保存フォルダー名
    ' [戻値] フォルダー生成成功：True
    '       　フォルダー生成失敗：False
    ' [備考] 保存フォルダーが存在しない場合は、フォルダーを生成する。
    ' --------------------------------------------------------------------------------
    Private Function CheckSaveFolder(ByRef sSaveFolderName As Object) As Boolean

        ' Returns True when the folder exists or is made. A Nothing or DBNull name, or a failed
        ' creation, returns False with an error code set through SetError. Unexpected exceptions
        ' go to UnExpectedErr.
        On Error GoTo UnExpectedErr

        Dim oFileSystemObject As Scripting.FileSystemObject
        Dim oFolder As Scripting.Folder
        Dim ArrayFolderName() As String
        Dim FolderName As String
        Dim i As Integer
        Dim LastErrNum As Integer
        Dim strErrorMessage As String

        CheckSaveFolder = True

        If IsDBNull(sSaveFolderName) Then
            CheckSaveFolder = False
            LastErrNum = -1062205932
            strErrorMessage = ""
            SetError(LastErrNum, strErrorMessage)
            Exit Function

        ElseIf IsNothing(sSaveFolderName) Then
            CheckSaveFolder = False
            LastErrNum = -1062205932
            strErrorMessage = ""
            SetError(LastErrNum, strErrorMessage)
            Exit Function
        End If

        oFileSystemObject = New Scripting.FileSystemObject

        ' フォルダー存在チェック
        If oFileSystemObject.DriveExists(sSaveFolderName) = False Then

            ' A bare drive name counts as existing; otherwise missing folders are created one
            ' level at a time.
            If oFileSystemObject.FolderExists(sSaveFolderName) = False Then

                ' Example: D:\Save\Day splits into D:, Save and Day. The loop then checks D:\Save
                ' and D:\Save\Day in turn and creates each one that is missing.
                ArrayFolderName = Split(Replace(sSaveFolderName, System.IO.Path.DirectorySeparatorChar, "\"), "\")

                FolderName = ArrayFolderName(0)
                For i = 1 To UBound(ArrayFolderName)
                    FolderName = FolderName & "\" & ArrayFolderName(i)
                    If oFileSystemObject.FolderExists(FolderName) = False Then

                        oFolder = oFileSystemObject.CreateFolder(FolderName)

                        ' CreateFolder normally throws on failure, which lands in UnExpectedErr;
                        ' the Nothing test covers a call that returns no object.
                        If oFolder Is Nothing Then
                            CheckSaveFolder = False
                            oFolder = Nothing
                            LastErrNum = -1062205931
                            strErrorMessage = ""
                            SetError(LastErrNum, strErrorMessage)
                            Exit For
                        Else
                            oFolder = Nothing
                        End If
                    End If
                Next
            End If
        End If
ResouceRelease:
        ' 終了処理
        '
        oFileSystemObject = Nothing
        ArrayFolderName = Nothing
        Exit Function

        ' 関数独自の異常処理
        '
UnExpectedErr:

        ' Records the runtime's message with a fixed error code and returns False.
        LastErrNum = -1062205951
        strErrorMessage = Err.Description
        SetError(LastErrNum, strErrorMessage)
        Err.Description = strErrorMessage
        CheckSaveFolder = False
        oFileSystemObject = Nothing
        oFolder = Nothing
        ArrayFolderName = Nothing

    End Function
    Private Function CopySceenFile(ByRef sSaveFolderName As Object, ByRef sSaveFileName As String, ByRef sOutPutFileName As String) As Boolean

        ' Copies sSaveFileName to sSaveFolderName\sOutPutFileName with FileSystemObject. If the
        ' copy throws, it returns False and sets an error code.
        On Error GoTo UnExpectedErr

        Dim oFileSystemObject As Scripting.FileSystemObject
        Dim LastErrNum As Integer
        Dim strErrorMessage As String
        ' オブジェクト生成

        CopySceenFile = True

        oFileSystemObject = New Scripting.FileSystemObject

        ' ファイルコピー
        oFileSystemObject.CopyFile(sSaveFileName, sSaveFolderName & "\" & sOutPutFileName)

ResourceRelease:
        ' 終了処理

        oFileSystemObject = Nothing

        Exit Function

        ' 関数独自の異常処理
        '
UnExpectedErr:

        LastErrNum = -1062205951
        strErrorMessage = Err.Description
        SetError(LastErrNum, strErrorMessage)
        Err.Description = strErrorMessage
        CopySceenFile = False
        oFileSystemObject = Nothing

    End Function
    Private Function MakeScreenFileFolder(ByRef sSaveFolderName As String, ByRef sMakeFolder As String) As Boolean

        ' Creates the single subfolder sMakeFolder inside sSaveFolderName. The parent must already
        ' exist because CreateFolder makes only the last level. On failure it returns False
        ' without calling SetError.
        On Error GoTo UnExpectedErr

        '日付、時刻フォルダー作成

        Dim strFolderName As String
        Dim oFileSystemObject As Scripting.FileSystemObject
        Dim oFolder As Scripting.Folder

        MakeScreenFileFolder = True

        strFolderName = sSaveFolderName & "\" & sMakeFolder

        ' オブジェクト生成
        oFileSystemObject = New Scripting.FileSystemObject

        ' フォルダー存在チェック
        If oFileSystemObject.FolderExists(strFolderName) = False Then

            ' フォルダー生成
            oFolder = oFileSystemObject.CreateFolder(strFolderName)

            If oFolder Is Nothing Then
                MakeScreenFileFolder = False
            End If
            oFolder = Nothing
        End If
ResourceRelease:
        ' 終了処理

        oFileSystemObject = Nothing

        Exit Function

        ' 関数独自の異常処理
        '
UnExpectedErr:

        MakeScreenFileFolder = False
        oFolder = Nothing
        oFileSystemObject = Nothing

    End Function
	
	' --------------------------------------------------------------------------------
	' [機能] Cfファイルリストフォルダー生成関数
	' [引数] ActionId      --> IN アクションＩＤ
	' [戻値] 無し
	' [備考] Cfカードスクリーンは、アプリケーションのルートディレクトリーの下に
	'        サブフォルダーを作成し、その下に.datファイルをフォルダー単位に
	'        分割して格納する。
	' --------------------------------------------------------------------------------
	Public Sub MakeCfFileListFolder(ByRef ActionId As String)
        ' Builds the same list folder path as GetCfNodeInfo. MkDir creates only the last level, so
        ' the parent folder must already exist.
        Dim sCfFileListFolder As String

        '　Cfファイルリストフォルダー存在チェック
        sCfFileListFolder = VB6.GetPath & "\" & DF_CfFileListFolder & "_" & ActionId

        If InStr(VB6.GetPath, strSystemDrive, CompareMethod.Text) <> 0 Then
            sCfFileListFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & strTemporaryDataPath & DF_CfFileListFolder & "_" & ActionId
        End If
        '　Cfファイルリストフォルダー生成
        If System.IO.Directory.Exists(sCfFileListFolder) = False Then

            MkDir(sCfFileListFolder)
        End If


    End Sub
	
	' --------------------------------------------------------------------------------
	' [機能]  Cfファイルコレクション、差分比較処理
	' [引数]  BaseCfFileListCollection  -->  BaseCfファイルリストコレクション
	'         TmpCfFileListCollection   -->  Tempカードファイルリストコレクション
	'         SyncStatus:               -->   更新状態（True：更新あり、False 更新なし）
	'         bInitProcStatus           -->   前回のCfファイルリストの有無
	'         diffCfFileListCollection  -->   差分Cfファイルリストコレクション
	' [戻値]  無し
	' [備考]
	' --------------------------------------------------------------------------------
    Private Sub DiffCfFile(ByRef BaseCfFileListCollection As Collection, ByRef TmpCfFileListCollection As Collection, ByRef SyncStatus As Boolean, ByRef bInitProcStatus As Boolean, ByRef diffCfFileListCollection As Collection)

        ' Compares the new list (TmpCfFileListCollection) against the baseline
        ' (BaseCfFileListCollection) by file name. On a first run it returns the baseline whole.
        Dim CollBase As Collection
        Dim CollComp As Collection
        Dim c As Object
        Dim c2 As Object
        Dim objCFScreenFile As clsCfFileList
        Dim FileListDataForCfFileList As New clsCfFileList
        Dim FileListForDiffObj As clsCfFileList



        ' The output parameter is always replaced, so whatever the caller passed in is discarded.
        diffCfFileListCollection = Nothing
        diffCfFileListCollection = New Collection

        If bInitProcStatus = False Then
            ' First run: every entry of the only list counts as new, and ReadCfFileListData
            ' already set UpdateStatus to True on each.
            diffCfFileListCollection = BaseCfFileListCollection
        Else
            If (Not (BaseCfFileListCollection Is Nothing)) And (Not (TmpCfFileListCollection Is Nothing)) Then
                '　Cfファイルコレクションの差分
                CollBase = TmpCfFileListCollection
                CollComp = BaseCfFileListCollection
                c = Nothing

                For Each c In CollBase
                    objCFScreenFile = Nothing

                    If TypeOf c Is clsCfFileList Then
                        objCFScreenFile = c
                        c2 = Nothing
                        FileListForDiffObj = Nothing

                        ' Collection.Item raises when the key is absent, so the lookup runs under
                        ' Resume Next and Err.Number tells found from missing. Keys match ignoring
                        ' case.
                        On Error Resume Next

                        c2 = CollComp.Item(objCFScreenFile.FileName)

                        If Err.Number = 0 Then

                            On Error GoTo 0

                            If TypeOf c2 Is clsCfFileList Then
                                FileListForDiffObj = c2
                                ' An entry counts as changed when the FILETIMEs differ or the
                                ' sizes differ. Example: the same timestamp with size 1000 before
                                ' and 1200 now adds the new entry, keeping the old record in
                                ' OldFileListData.
                                If CompareFileTime(FileListForDiffObj.TimeStamp, objCFScreenFile.TimeStamp) <> 0 Or FileListForDiffObj.FileListData.dwFileSize <> objCFScreenFile.FileListData.dwFileSize Then
                                    FileListDataForCfFileList = objCFScreenFile
                                    FileListDataForCfFileList.UpdateStatus = True
                                    FileListDataForCfFileList.OldFileListData = FileListForDiffObj.FileListData

                                    Call diffCfFileListCollection.Add(FileListDataForCfFileList, FileListDataForCfFileList.FileName)

                                End If
                            End If
                        Else
                            ' Not in the baseline, so it is a new file. It is added with the
                            ' OldFileListData that ReadCfFileListData gave it, which carries the
                            ' placeholder timestamp.
                            Err.Clear()
                            FileListDataForCfFileList = objCFScreenFile
                            FileListDataForCfFileList.UpdateStatus = True
                            Call diffCfFileListCollection.Add(FileListDataForCfFileList, FileListDataForCfFileList.FileName)
                        End If
                    End If

                    c = Nothing
                    objCFScreenFile = Nothing

                    c2 = Nothing
                    FileListForDiffObj = Nothing
                    FileListDataForCfFileList = Nothing
                Next

            ElseIf (Not (BaseCfFileListCollection Is Nothing)) And (TmpCfFileListCollection Is Nothing) Then
            ElseIf (BaseCfFileListCollection Is Nothing) And (Not (TmpCfFileListCollection Is Nothing)) Then
                ' TmpカードCFFileListコレクション
                diffCfFileListCollection = TmpCfFileListCollection
            Else
                ' False エラー 通常はあり得ない。
            End If
        End If

        ' An empty result becomes Nothing, so WriteDB_CfFile does nothing.
        If diffCfFileListCollection.Count = 0 Then
            diffCfFileListCollection = Nothing
        End If

    End Sub
	
	' --------------------------------------------------------------------------------
	' [機能] Cfファイルリストデータ読込関数
	' [引数]  sFileName           -->  ファイル名
	'         CfFileListCollection -->  Cfファイルコレクション
	' [戻値]  正常終了：0
	'         異常終了：1
	' [備考]  本関数では、指定のファイル名よりデータを読込み、構造体に転記後、
	'         Collectionに格納する処理を行う。
	' --------------------------------------------------------------------------------
    Private Function ReadCfFileListData(ByRef sFileName As String, ByRef lBlockNo As Short, ByRef lRecordSize As Integer, ByRef CfFileListCollection As Collection) As Integer

        ' Returns 0 with CfFileListCollection filled, or 1 with it set to Nothing. An empty file
        ' or an empty list also leaves it Nothing, with result 0. A missing file makes FileLen
        ' throw into UnExpectedErr.
        On Error GoTo UnExpectedErr

        ' ************************************************************
        '   変数定義
        ' ************************************************************
        Dim lfile As Short '    ファイルハンドル
        Dim i As Integer '    カウンタ
        Dim lFileLength As Integer '   ファイル長
        Dim CfFileList As tp_CfFileList
        Dim CfFileListWk As tp_CfFileList
        Dim CfFileListTmp As tp_CfFileList
        Dim objFileListData As clsCfFileList
        Dim strErrorMessage As String
        Dim strFileTime_ As FILETIME
        Dim sCfFileName As String
        Dim i_ As Integer
        Dim LastErrNum As Integer

        '　領域クリア
        ' --------------------------------------------------------------------------------

        ReadCfFileListData = 0
        sCfFileName = ""

        '   ファイルハンドルの獲得
        lfile = CShort(FreeFile())

        '   ファイルよりCfカード情報を取得する
        lFileLength = CInt(FileLen(sFileName))

        If lFileLength <= 0 Then
            '　ファイルがない場合は何もしない　正常復帰
        Else

            ' The length must be a whole number of 32-byte records.
            If lFileLength Mod Len(CfFileList) <> 0 Then
                ReadCfFileListData = 1
                LastErrNum = -1062205947
                strErrorMessage = ""
                SetError(LastErrNum, strErrorMessage)
                '    アクションログへのエラー出力関数の呼び出し処理
                Exit Function
            Else
                ' When lRecordSize is given, it must equal the record count. Example: a 320-byte
                ' file holds 10 records, so lRecordSize 10 passes and 9 fails.
                If lRecordSize <> 0 Then
                    If lFileLength / Len(CfFileList) <> lRecordSize Then
                        ReadCfFileListData = 1
                        LastErrNum = -1062205946
                        strErrorMessage = ""
                        SetError(LastErrNum, strErrorMessage)
                        '    アクションログへのエラー出力関数の呼び出し処理
                        Exit Function
                    End If
                End If
            End If

            On Error GoTo FileOpenError
            ' Random mode with the record length lets FileGet read one tp_CfFileList per call and
            ' gives RecordNo below its meaning.
            FileOpen(lfile, sFileName, OpenMode.Random, , , Len(CfFileList))

            On Error GoTo ReadError

            i = 0

            ' i counts bytes read, so the loop runs once per record.
            Do While i < lFileLength

                ' Resetting to the empty CfFileListWk gives FileGet a fresh structure each time.
                CfFileList = CfFileListWk
                CfFileListTmp = CfFileListWk

                ' A record number of -1 reads the next record in sequence.
                FileGet(lfile, CfFileList, -1)

                i = i + Len(CfFileList)


                '   Cfファイルリストデータより、各項目を抽出する。
                '   Cfファイルリストデータを読込み、clsCfFileListクラスモジュールにてプロパティーを保持する。

                objFileListData = New clsCfFileList
                objFileListData.FileListData = CfFileList


                CfFileListTmp = CfFileList

                ' A record whose name or timestamp cannot be decoded stops the loop and fails the
                ' whole read.
                If GetCfFileName(objFileListData.FileListData.bFileName, objFileListData.FileListData.bExt, sCfFileName) = 0 Then
                    objFileListData.FileName = sCfFileName
                    If GetCfFileTime(objFileListData.FileListData.bFileTimeStamp, strFileTime_) = 0 Then
                        objFileListData.TimeStamp = strFileTime_
                        objFileListData.BlockNo = lBlockNo

                        ' Every parsed entry starts as updated; DiffCfFile decides which ones are
                        ' actually sent.
                        objFileListData.UpdateStatus = True

                        ' After record n is read, Seek returns n + 1, so RecordNo is the 1-based
                        ' number of this record. UpdateCfFileList_ErrorList writes back to that
                        ' position.
                        objFileListData.RecordNo = CInt(Seek(lfile) - 1)

                        ' OldFileListData is this record with its timestamp replaced by the
                        ' placeholder bytes. TimeStamp was already decoded from the real bytes
                        ' above.
                        For i_ = 0 To 9 - 1

                            CfFileListTmp.bFileTimeStamp(i_) = m_OldFileTimeStamp(i_)

                        Next

                        objFileListData.OldFileListData = CfFileListTmp

                        ' The file name is the key, so a duplicate name raises inside Add, goes to
                        ' ReadError and fails the read.
                        CfFileListCollection.Add(objFileListData, objFileListData.FileName)

                    Else
                        ReadCfFileListData = 1
                        Exit Do
                    End If
                Else
                    ReadCfFileListData = 1
                    Exit Do
                End If
                objFileListData = Nothing
            Loop
            FileClose(lfile)

        End If

        ' Nothing, rather than an empty collection, marks a list with no entries, which DiffCfFile
        ' and WriteDB_CfFile test for.
        If CfFileListCollection.Count = 0 Then
            CfFileListCollection = Nothing
        End If

        If ReadCfFileListData = 1 Then
            CfFileListCollection = Nothing
        End If

        Exit Function

' All three handlers record the same error code with the runtime's message and return 1; ReadError
' also closes the open file.
UnExpectedErr:

        LastErrNum = -1062205951
        strErrorMessage = Err.Description
        SetError(LastErrNum, strErrorMessage)
        Err.Description = strErrorMessage
        CfFileListCollection = Nothing
        ReadCfFileListData = 1
        Exit Function
FileOpenError:

        LastErrNum = -1062205951
        strErrorMessage = Err.Description
        SetError(LastErrNum, strErrorMessage)
        Err.Description = strErrorMessage
        CfFileListCollection = Nothing
        ReadCfFileListData = 1
        Exit Function
ReadError:

        LastErrNum = -1062205951
        strErrorMessage = Err.Description
        SetError(LastErrNum, strErrorMessage)
        Err.Description = strErrorMessage
        FileClose(lfile)
        CfFileListCollection = Nothing
        ReadCfFileListData = 1

    End Function
	
	' --------------------------------------------------------------------------------
	' [機能] Cfファイル名取得
	' [引数]  b_cfFileName  -->  IN Cfファイル名
	'         b_cfExt       -->  IN Cf拡張子
	'         sFileName     -->  OUT ファイル名
	' [戻値]  正常終了：0
	'       　異常終了：1
	' --------------------------------------------------------------------------------
    Private Function GetCfFileName(ByRef b_cfFileName() As Byte, ByRef b_cfExt() As Byte, ByRef sFileName As String) As Integer

        ' Builds NAME.EXT from the two fixed byte fields: the name is trimmed and the extension is
        ' kept as converted. Returns 1 and sets an error code when either part converts to
        ' Nothing.
        Dim strErrorMessage As String
        Dim FileNameFromCardFileList As String
        Dim DBExt As String
        Dim LastErrNum As Integer

        GetCfFileName = 0

        sFileName = Nothing


        FileNameFromCardFileList = Trim(GetStringtoBytes(b_cfFileName))
        DBExt = GetStringtoBytes(b_cfExt)

        If IsNothing(FileNameFromCardFileList) = False And IsNothing(DBExt) = False Then
            sFileName = FileNameFromCardFileList & "." & DBExt
            Exit Function
        Else
            GetCfFileName = 1
            LastErrNum = -1062205945
            strErrorMessage = ""
            SetError(LastErrNum, strErrorMessage)
            Exit Function
        End If

    End Function
	
	' --------------------------------------------------------------------------------
	' [機能] Cfファイルタイムスタンプ取得
	' [引数]  bTime         -->  タイムスタンプ（先頭４バイト：時刻、次の４バイト：日付）
	'         oFileTime     -->  FILETIME構造体
	' [戻値]  正常終了（0）
	'         異常終了（0以外）
	' --------------------------------------------------------------------------------
    Private Function GetCfFileTime(ByRef bTime() As Byte, ByRef oFileTime As FILETIME) As Integer

        ' Decodes the nine timestamp bytes. The first four are read as ASCII hex digits for the
        ' FAT time and the next four for the FAT date; the ninth is ignored. The two 16-bit values
        ' go to DosDateTimeToFileTime, and any other array size returns 1.
        Dim LastErrNum As Integer
        Dim strErrorMessage As String
        Dim wkBlock_Hex As String
        Dim wkBlock_Long As Long
        Dim HighDateTime As Short
        Dim LowDateTime As Short
        Dim HighBuf As String
        Dim LowBuf As String
        Dim HexHighBuf(3) As Byte
        Dim HexLowBuf(3) As Byte
        Dim i As Integer
        Dim uLowValue As UShort
        Dim uHighValue As UShort

        GetCfFileTime = 0
        oFileTime = Nothing

        ' UBound 8 means exactly nine bytes.
        If UBound(bTime) = 8 Then
            LowBuf = ""
            For i = 0 To 4 - 1
                LowBuf = LowBuf & CStr(Chr(bTime(i)))
            Next

            wkBlock_Hex = "&h" & LowBuf
            ' CUShort parses the &h text. A non-hex character throws, and with no handler here the
            ' exception reaches ReadError in ReadCfFileListData.
            uLowValue = CUShort(wkBlock_Hex)

            ' Reinterprets the unsigned value as a signed 16-bit one, because the API parameter is
            ' Short. Example: text 8001 gives 32769; clearing bit 15 leaves 1, and 1 - 32768 =
            ' -32767, the same bit pattern held as a Short.
            If uLowValue > 32767 Then
                wkBlock_Long = uLowValue And 32767 'Sign bitが０より
                wkBlock_Long = wkBlock_Long + -32767 - 1
                LowDateTime = CShort(wkBlock_Long)
            Else
                LowDateTime = CShort(uLowValue)
            End If

            HighBuf = ""
            For i = 4 To 8 - 1
                HighBuf = HighBuf & CStr(Chr(bTime(i)))
            Next

            wkBlock_Hex = "&h" & HighBuf
            uHighValue = CUShort(wkBlock_Hex)

            ' Same signed conversion for the date half.
            If uHighValue > 32767 Then
                wkBlock_Long = uHighValue And 32767 'Sign bitが０より
                wkBlock_Long = wkBlock_Long + -32767 - 1
                HighDateTime = CShort(wkBlock_Long)
            Else
                HighDateTime = CShort(uHighValue)
            End If

            'FATタイムスタンプ変換関数
            If DosDateTimeToFileTime(HighDateTime, LowDateTime, oFileTime) = 0 Then
                GetCfFileTime = 1  '戦略的に定義したコード
                LastErrNum = -1062205945
                strErrorMessage = ""
                SetError(LastErrNum, strErrorMessage)
                Exit Function
            End If

        Else
            GetCfFileTime = 1
            LastErrNum = -1062205945
            strErrorMessage = ""
            SetError(LastErrNum, strErrorMessage)
            Exit Function
        End If

    End Function
	
	' --------------------------------------------------------------------------------
	' [機能] Cfファイルのブロック番号チェック
	' [引数]  cfFileName  -->  IN ファイル名
	'         lBlockNo    -->  IN ブロック番号
	' [戻値]  真：一致（0）
	'         偽：不一致  (1)
	' [備考]
	' --------------------------------------------------------------------------------
    Private Function CheckCfBlockNo(ByRef cfFileName As String, ByRef lBlockNo As Short) As Integer

        ' Returns 0 only for an 11-character name starting with Z whose second character, read as
        ' a number, equals lBlockNo. Example: Z3 followed by nine more characters with lBlockNo 3
        ' gives 0. A non-numeric second character makes CShort throw into LengthError, which
        ' returns 1.
        On Error GoTo LengthError

        CheckCfBlockNo = 0

        ' ファイル名長チェック
        If Len(cfFileName) <> 11 Then
            CheckCfBlockNo = 1
            Exit Function
        End If
        If Left(cfFileName, 1) = "Z" Then

            If CShort(Mid(cfFileName, 2, 1)) = lBlockNo Then
                CheckCfBlockNo = 0
            Else
                CheckCfBlockNo = 1
            End If

        Else
            CheckCfBlockNo = 1
        End If

        Exit Function

LengthError:

        CheckCfBlockNo = 1

    End Function
	
	
	' --------------------------------------------------------------------------------
	' [機能] 正常時のCfFileListコレクションの更新
	' [引数]  BaseNodeCfScreenFilePath    -->    BaseFilePath
	'         oCfErrorFileListCollection  -->    CfFileLIstCollection
	' [戻値]  更新結果　0：正常　1：異常
	' [備考]
	' --------------------------------------------------------------------------------
	'
    Private Function UpdateCfFileList_ErrorList(ByRef BaseNodeCfScreenFilePath As String, ByRef oCfErrorFileListCollection As Collection) As Integer

        ' Writes each failed entry's OldFileListData back over the record at its RecordNo in the
        ' baseline list file. Those records hold either the placeholder timestamp or the previous
        ' record. The next comparison therefore sees them as changed again, unless the card's
        ' timestamp and size happen to match.
        On Error GoTo Errorhandler

        Dim CfFileList As tp_CfFileList
        Dim objFileListData As clsCfFileList
        Dim c As Object
        Dim hFile As Short
        Dim strErrorMessage As String
        Dim LastErrNum As Integer

        UpdateCfFileList_ErrorList = 0

        ' Nothing or an empty error list leaves the file untouched and returns 0.
        If oCfErrorFileListCollection Is Nothing Then
            Exit Function
        End If

        '　エラーがない場合は何もせずに戻る。
        If oCfErrorFileListCollection.Count = 0 Then
            Exit Function
        End If

        '　ファイルオープン
        hFile = CShort(FreeFile())

        ' A failed open has nothing to close, while a failed write goes to a handler that closes
        ' the file.
        On Error GoTo ErrorhandleEventLog


        ' Opening with the record length makes RecordNo address whole records.
        FileOpen(hFile, BaseNodeCfScreenFilePath, OpenMode.Random, , , Len(CfFileList))

        On Error GoTo EventLogError

        For Each c In oCfErrorFileListCollection

            If TypeOf c Is clsCfFileList Then
                objFileListData = c

                FilePut(hFile, objFileListData.OldFileListData, objFileListData.RecordNo)
                objFileListData = Nothing
            End If
        Next
        FileClose(hFile)

        Exit Function
Errorhandler:

        LastErrNum = -1062205951
        strErrorMessage = Err.Description
        SetError(LastErrNum, strErrorMessage)
        Err.Description = strErrorMessage
        UpdateCfFileList_ErrorList = 1
        Exit Function

ErrorhandleEventLog:

        LastErrNum = -1062205951
        strErrorMessage = Err.Description
        SetError(LastErrNum, strErrorMessage)
        Err.Description = strErrorMessage
        UpdateCfFileList_ErrorList = 1
        Exit Function
EventLogError:

        LastErrNum = -1062205951
        strErrorMessage = Err.Description
        SetError(LastErrNum, strErrorMessage)
        Err.Description = strErrorMessage
        objFileListData = Nothing
        FileClose(hFile)
        UpdateCfFileList_ErrorList = 1

    End Function
	
	''' <summary>
	''' Wraps the message in a one-element array, the form passed to SetLastError.
	''' </summary>
	Public Sub SetError(ByRef lErrorCode As Integer, ByRef sErrorMessage As String)

        Dim strErrorMessage(0) As String

        strErrorMessage(0) = sErrorMessage
        SetLastError(lErrorCode, strErrorMessage)

    End Sub
	
	''' <summary>
	''' Logs through OutputErrorMessageEx with the API name and action name joined into one string.
	''' </summary>
	Public Sub OutPutLog(ByRef hProServer As Integer, ByRef lErrorCode As Integer, ByRef sErrorMessage As String, ByRef sApiName As String, ByRef sActionName As String)

        Dim strErrorMessage(0) As String

        strErrorMessage(0) = sErrorMessage
        Call OutputErrorMessageEx(hProServer, lErrorCode, strErrorMessage, sApiName & sActionName)

    End Sub
End Module
