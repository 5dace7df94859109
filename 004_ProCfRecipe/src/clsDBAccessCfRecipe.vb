' Loads recipe records from the database, writes each one as a CSV file in a temporary folder, and
' transfers it to the CF card of a network node. It also loads and saves the per-action list of
' destination nodes. LoadParameter and SaveParameter use the connection already held in
' modDbAccess, while the recipe path under CfRecipeReadAction opens and closes its own connection
' for each table step through DbOpen and DbClose. CfRecipeReadAction stores the server handle and
' API name in fields that GetNodeStatus, DownloadRecipeFile and OutPutLog read later. Helpers
' report failure by storing an error code through SetError and returning nonzero, and
' CfRecipeReadAction then fetches the last error with GetLastError, logs it and moves to the next
' node.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Imports ADODB
Imports ProCfRecipe.modRecipeDownload
Imports ProCfRecipe.modUtility

''' <summary>
''' 処理名  レシピダウンロード用DBアクセスクラス(clsDBAccessCfRecipe)
''' </summary>
''' <remarks></remarks>
Friend Class clsDBAccessCfRecipe
   '********************************************************************************
   '*  [宣言部]                                                                    *
   '********************************************************************************
   '   プロパティ用変数宣言
   Private m_strSQLServerName As String
   Private m_bAttestation As Boolean
   Private m_strUserName As String
   Private m_strPassword As String
   Private m_strDatabaseName As String
   ''' <summary>
   ''' Connection timeout in seconds, passed only to modDbAccess.DbOpen; m_lngSQLTimeout is the
   ''' separate statement timeout handed to every table call.
   ''' </summary>
   Private m_lngConnectionTime As Integer
   ''' <summary>
   ''' Upper bound of the recipe-load retry loop in CfRecipeReadAction, so a value of 2 allows three
   ''' load attempts.
   ''' </summary>
   Private m_intRetryCount As Short
   Private m_lngSQLTimeout As Integer
   ''' <summary>
   ''' Key value that selects this action's rows in m_strDBTableName, used by both LoadParameter and
   ''' SaveParameter.
   ''' </summary>
   Private m_strActionID As String
   Private m_strDBTableName As String
   ''' <summary>
   ''' Concatenated directly in front of the CSV file name, so it must end with a path separator.
   ''' </summary>
   Private m_strTempFolderName As String
   ''' <summary>
   ''' Appears in the temporary file name and, appended to the API name, as the label in error logs.
   ''' </summary>
   Private m_strActionName As String
   '   パラメータ宣言
   Private m_ApiName As String               'APIコマンド名称
   ''' <summary>
   ''' Set at the start of CfRecipeReadAction and read by GetNodeStatus and DownloadRecipeFile,
   ''' which call the node library without taking the handle as a parameter.
   ''' </summary>
   Private m_hProServerHandle As Integer     'プロサーバーのハンドル番号

   '   テーブル取得用ラベル定数宣言
   Private Const constActionLabel As String = "ActionID"                      'リクエスト・アクションID
   ''' <summary>
   ''' Column names read by LoadParameter and written by SaveParameter; each row pairs one node with
   ''' a recipe number and a CSV file number.
   ''' </summary>
   Private Const constNodeLabel As String = "StationName"
   Private Const constRecipeNumberLabel As String = "RecipeNumber"
   Private Const constFileNumberLabel As String = "FileNumber"
   ''' <summary>
   ''' Prefix of the per-recipe data table name that LoadRecipeDisp builds from the recipe number.
   ''' </summary>
   Private Const constCFRecipeDataTable As String = "R_Recipe_"

   ''' <summary>
   ''' Folder on the CF card that receives the recipe files.
   ''' </summary>
   Private Const DF_CFFOLDER = "FILE"        'CFフォルダー名称
   ''' <summary>
   ''' Prefix of the file name on the card; DownloadRecipeFile builds ZR00003.csv for CSV file
   ''' number 3.
   ''' </summary>
   Private Const DF_CFFILE_TYPE = "ZR"       'CFファイルのタイプ

   ''' <summary>
   ''' The first four recipe entries must carry these four item strings in this order, or
   ''' CheckRecipeData rejects the recipe.
   ''' </summary>
   Private Const DF_RECIPEDISP_HEADER1 = ":DATE"
   Private Const DF_RECIPEDISP_HEADER2 = ":GROUP No."
   Private Const DF_RECIPEDISP_HEADER3 = ":GROUP NAME"
   Private Const DF_RECIPEDISP_HEADER4 = "ITEM NAME"
   '      DBアクセス処理構造体の実体化
   '       DBアクセス処理構造体のフィールド変数を実体化
   Public modDbAccess As modDbAccess

    ''' <summary>
    ''' modDbAccess is created here, and every database method in the class uses it without checking
    ''' for Nothing.
    ''' </summary>
    Public Sub New()
        modDbAccess = New modDbAccess
    End Sub

   '***************************************************************************
   '*  [機能説明]  DB接続処理                                                 *
   '*  [戻り値]    0=正常 -1=異常                                             *
   '*  [機能説明]                                                             *
   '*      ε データベースに接続する                                          *
   '***************************************************************************
   Public Function DbOpen() As Short
      Dim intDbStatus As Short
      Dim strErrInfo As String
      'DB接続
      DbOpen = -1
      ' Any earlier connection is closed before reconnecting; GetTable and GetRecipeDisp each open
      ' and close their own connection in turn.
      Call DbClose()
      strErrInfo = ""
      ' strErrInfo receives the library's error text but is not passed on, so callers only see the
      ' -1 result.
      intDbStatus = modDbAccess.DbOpen(m_strSQLServerName, m_bAttestation, m_strUserName, m_strPassword, m_strDatabaseName, m_lngConnectionTime, strErrInfo, m_lngSQLTimeout)
      If intDbStatus <> 0 Then
         Exit Function
      End If
      DbOpen = 0
   End Function

   '***************************************************************************
   '*  [機能説明]  DB切断処理                                                 *
   '***************************************************************************
   Public Sub DbClose()
      modDbAccess.DbClose()
   End Sub

   ''' <summary>
   ''' Fills cNodeManagement with the destination rows stored under m_strActionID, reading through
   ''' the connection already held by modDbAccess. The result is 1-based, and query row r lands at
   ''' index r + 1. A read failure returns -1 and zero rows return 0; in both cases the caller gets
   ''' the one-element placeholder array, so UBound is 0 and loops from 1 do nothing.
   ''' </summary>
   Public Function LoadParameter(ByRef cNodeManagement() As clsNodeManagement) As Short
      Dim intFunctionStatus As Short   '関数処理状態コード
      Dim strErrInfo As String         'エラー情報用文字列

      Dim lngI As Integer            'カウント用

      Dim clsA_Table As clsA_Table
      Dim cNodeManagementLen As Integer
      Dim cNodeManagementWork() As clsNodeManagement

      clsA_Table = New clsA_Table

      strErrInfo = ""

      LoadParameter = -1

      '   テーブルの作成日・ノード名を取得する

      ReDim cNodeManagementWork(0)
      ' Element 0 is created here so the failure and empty-result paths return a one-element array
      ' that holds an object.
      cNodeManagementWork(0) = New clsNodeManagement

      'テーブル用クラスのプロパティ設定
      clsA_Table.Con = Me.modDbAccess.Con          'DBコネクションを設定
      clsA_Table.TableName = m_strDBTableName      'テーブル名を設定

      'データ取得処理（DBアクセス)
      intFunctionStatus = clsA_Table.DbActionRead(m_strActionID, strErrInfo, m_lngSQLTimeout)
      '   異常の場合
      If intFunctionStatus = -1 Then
         cNodeManagement = CType(VB6.CopyArray(cNodeManagementWork), clsNodeManagement())
         Exit Function    'エラー
      End If

      ' Example: three rows give ReadCount 3, the work array becomes 0..3, and query rows 0, 1 and
      ' 2 fill indexes 1, 2 and 3.
      cNodeManagementLen = clsA_Table.ReadCount

      If cNodeManagementLen = 0 Then
         cNodeManagement = CType(VB6.CopyArray(cNodeManagementWork), clsNodeManagement())
         LoadParameter = 0
         Exit Function
      End If

      ' ReDim without Preserve replaces the placeholder, so after a successful read element 0 is
      ' Nothing.
      ReDim cNodeManagementWork(cNodeManagementLen)

      For lngI = 1 To cNodeManagementLen
         cNodeManagementWork(lngI) = New clsNodeManagement

         '     切り替えノード名取得()
         cNodeManagementWork(lngI).NodeName = CStr(clsA_Table.ReadValue(lngI - 1, constNodeLabel))
         '     レシピ番号取得
         cNodeManagementWork(lngI).RecipeNumber = CInt(clsA_Table.ReadValue(lngI - 1, constRecipeNumberLabel))
         '     CsvファイルNo取得
         cNodeManagementWork(lngI).CsvFileNumber = CInt(clsA_Table.ReadValue(lngI - 1, constFileNumberLabel))

      Next
      '   クローズ処理
      clsA_Table.DbActionClose()

      cNodeManagement = CType(VB6.CopyArray(cNodeManagementWork), clsNodeManagement())

      LoadParameter = 0
   End Function
   ''' <summary>
   ''' Replaces the rows of m_strActionID with one row per entry of cNodeManagement(1 to UBound).
   ''' Returns 0 on success and -1 on failure. Uses the connection already held by modDbAccess.
   ''' </summary>
   Public Function SaveParameter(ByRef cNodeManagement() As clsNodeManagement) As Short
      Dim strErrInfo As String = ""
      Dim lngI As Integer
      Dim clsA_Table As New clsA_Table

      SaveParameter = -1
      clsA_Table.Con = Me.modDbAccess.Con
      clsA_Table.TableName = m_strDBTableName
      clsA_Table.Field(constActionLabel, True) = m_strActionID
      ' -2 (no rows saved yet) is not an error.
      If clsA_Table.DbDelete(strErrInfo, m_lngSQLTimeout) = -1 Then Exit Function
      ' Runs from 1 to UBound and skips the placeholder at index 0, matching the layout
      ' LoadParameter returns; a placeholder-only array writes no rows after the delete.
      For lngI = 1 To UBound(cNodeManagement)
         clsA_Table.FieldClear()
         clsA_Table.Field(constActionLabel, True) = m_strActionID
         clsA_Table.Field(constNodeLabel, True) = cNodeManagement(lngI).NodeName
         clsA_Table.Field(constRecipeNumberLabel, True) = cNodeManagement(lngI).RecipeNumber
         clsA_Table.Field(constFileNumberLabel, False) = cNodeManagement(lngI).CsvFileNumber
         ' Stops at the first failing insert and returns -1, and the remaining entries are not
         ' attempted.
         If clsA_Table.DbUpdateInsert(strErrInfo, m_lngSQLTimeout) = -1 Then Exit Function
      Next
      SaveParameter = 0
   End Function
   '***************************************************************************
   '*  [機能説明]  アクション本体                                             *
   '*  [戻り値]    エラーコード -1=中断                                       *
   '***************************************************************************
   Public Function CfRecipeReadAction(ByVal hProServerHandle As Integer _
                                       , ByRef sApiName As String _
                                       , ByRef cNode() As clsNodeManagement) As Integer
        Dim NodeCount As Integer
        Dim i As Integer
        Dim intFunctionStatus As Integer    'モジュールの関数戻り値

        Dim lRes As Integer                 'ダウンロード処理の戻り値
        Dim strFileName As String   'ファイル名称
        Dim lRecipeCount As Integer
        Dim RecipeData() As tpRecipeDisp

        Dim lRetry As Integer               'リトライ回数用作業変数

        Dim lErrorCode As Integer           'エラーコード格納用変数
        Dim strErrorMessage() As String     'エラーメッセージ格納用変数

        ReDim RecipeData(0)

        ReDim strErrorMessage(0)

        m_hProServerHandle = hProServerHandle
        m_ApiName = sApiName

        ' The result starts at 0 and takes the error code of the first failing node only. Later
        ' failures are logged but do not replace it, and every node is still processed, so 0 means
        ' all nodes succeeded.
        CfRecipeReadAction = 0

        ' Nodes run from index 1 to UBound, so the placeholder at index 0 is never processed.
        NodeCount = UBound(cNode)

        '-------------------------------------------------------------------------
        For i = 1 To NodeCount

            ' Example: temp folder T, action name Act, node N1, recipe 12 and CSV file 3 give T
            ' followed by Act_N1_12_3.csv.
            strFileName = m_strTempFolderName & m_strActionName & "_" & cNode(i).NodeName & "_" & CStr(cNode(i).RecipeNumber) & "_" & CStr(cNode(i).CsvFileNumber) & ".csv"

            '★リトライ処理
            For lRetry = 0 To RetryCount

                ' At most RetryCount + 1 loads are made, and the first 0 result ends the loop; the
                ' extra parentheses pass the recipe number by value, so the ByRef parameter cannot
                ' change the node object.
                intFunctionStatus = LoadRecipeDisp((cNode(i).RecipeNumber), lRecipeCount, RecipeData)
                If intFunctionStatus = 0& Then
                    Exit For
                End If
            Next lRetry

            ' Once the last attempt has failed, the error stored by the helper is logged under the
            ' API and action name and the node is skipped.
            If intFunctionStatus <> 0 Then 'レシピ読み込み失敗
                Call GetLastError(lErrorCode, strErrorMessage)
                Call OutputErrorMessageEx(hProServerHandle, lErrorCode, strErrorMessage, sApiName & Me.ActionName)
                If CfRecipeReadAction = 0 Then
                    CfRecipeReadAction = lErrorCode
                End If
                GoTo NextProcess
            End If

            ' Only a recipe that passes the header check is written and transferred; a rejected
            ' one produces no temporary file.
            If CheckRecipeData(RecipeData, lRecipeCount) Then
                If WriteRecipeFile(strFileName, RecipeData) = 0 Then
                    ' The download runs only after the CSV was written successfully, and a nonzero
                    ' result is logged the same way as a load failure.
                    lRes = DownloadRecipeFile((cNode(i).NodeName), strFileName, (cNode(i).CsvFileNumber))
                    If lRes <> 0 Then
                        Call GetLastError(lErrorCode, strErrorMessage)
                        Call OutputErrorMessageEx(hProServerHandle, lErrorCode, strErrorMessage, sApiName & Me.ActionName)

                        If CfRecipeReadAction = 0 Then
                            CfRecipeReadAction = lErrorCode
                        End If
                    End If
                Else
                    Call GetLastError(lErrorCode, strErrorMessage)
                    Call OutputErrorMessageEx(hProServerHandle, lErrorCode, strErrorMessage, sApiName & Me.ActionName)

                    If CfRecipeReadAction = 0 Then
                        CfRecipeReadAction = lErrorCode
                    End If
                End If
                ' The temporary CSV is removed whether the write or the download succeeded, so
                ' nothing stays in the temp folder for a node that passed the check.
                If System.IO.File.Exists(strFileName) Then
                    Kill(strFileName)
                End If
            Else
                Call GetLastError(lErrorCode, strErrorMessage)
                Call OutputErrorMessageEx(hProServerHandle, lErrorCode, strErrorMessage, sApiName & Me.ActionName)

                If CfRecipeReadAction = 0 Then
                    CfRecipeReadAction = lErrorCode
                End If
            End If

' Jump target for a failed load; execution continues with the next node.
NextProcess:
        Next i

    End Function
   ''' <summary>
   ''' Accepts the loaded recipe only when it holds more than three entries and entries 1 to 4 are
   ''' the four expected header items; entry 0 is not examined. Example: a count of 3 fails before
   ''' the header test, while a count of 10 with :DATE at index 1 and the other three headers after
   ''' it passes.
   ''' </summary>
   Private Function CheckRecipeData(ByRef RecipeDispBuf() As tpRecipeDisp, _
                             ByRef lRecipeCount As Integer) As Boolean
      CheckRecipeData = False

      Dim lErrorCode As Integer           'エラーコード格納用変数
      Dim strErrorMessage As String       'エラーメッセージ格納用変数

      '   レシピデータ件数が不足
      If lRecipeCount <= 3 Then
         lErrorCode = -1062205928
         strErrorMessage = ""
         Call SetError(lErrorCode, strErrorMessage)
         Exit Function
      End If

      If RecipeDispBuf(1).sItem <> DF_RECIPEDISP_HEADER1 Or _
           RecipeDispBuf(2).sItem <> DF_RECIPEDISP_HEADER2 Or _
           RecipeDispBuf(3).sItem <> DF_RECIPEDISP_HEADER3 Or _
           RecipeDispBuf(4).sItem <> DF_RECIPEDISP_HEADER4 Then
         lErrorCode = -1062205928
         strErrorMessage = ""
         Call SetError(lErrorCode, strErrorMessage)
         Exit Function
      End If


      CheckRecipeData = True
   End Function
   ''' <summary>
   ''' Loads the display rows for one recipe in two connection cycles: GetTable confirms the recipe
   ''' table exists, then GetRecipeDisp reads its rows. RecipeCount and RecipeData are reset on
   ''' entry and again when reading fails, so after any failure the caller sees an empty one-element
   ''' buffer and -1.
   ''' </summary>
   Private Function LoadRecipeDisp(ByRef RecipeNumber As Integer, _
                                    ByRef RecipeCount As Integer, _
                                    ByRef RecipeData() As tpRecipeDisp) As Integer
      Dim strTableName As String   'テーブル名
      LoadRecipeDisp = -1
      RecipeCount = 0
      ReDim RecipeData(0)
      ' Five-digit zero padding, so recipe 12 gives R_Recipe_00012.
      strTableName = constCFRecipeDataTable & VB6.Format(RecipeNumber, "0000#")

      'テーブルの存在確認・初期化
      If Not GetTable(RecipeNumber) Then
         Exit Function
      End If
      'レコード情報を取得する
      If GetRecipeDisp(RecipeNumber, RecipeCount, RecipeData) <> 0 Then
         '（エラー時終了）
         ReDim RecipeData(0)
         Exit Function
      End If

      LoadRecipeDisp = 0
   End Function

    ''' <summary>
    ''' レシピ登録テーブルの存在確認と初期化処理
    ''' </summary>
    ''' <param name="RecipeNumber">テーブルを識別する為に使用するレシピ番号</param>
    ''' <returns>
    ''' <c>True</c>:正常終了 <para/>
    ''' <c>False</c>:異常終了
    ''' </returns>
    Public Function GetTable(ByRef RecipeNumber As Integer) As Boolean
        '    関数：テーブルの存在確認と初期化処理
        '    戻り値：True - 成功   False - 失敗
        Dim blnExist As Boolean  'テーブルの有無フラグ
        Dim lErrorCode As Integer
        Dim vErrorMessage As String

        ' Any runtime error jumps to ErrorTrap, which closes the connection and re-raises only the
        ' error number.
        On Error GoTo ErrorTrap

        GetTable = False

        'データベースオープン
        If DbOpen() <> 0 Then
            GetTable = False
            Exit Function
        End If
        'レシピ登録テーブル存在確認処理
        If RecipeTableExist(RecipeNumber, blnExist, m_lngSQLTimeout, Me.modDbAccess) <> 0 Then
            GetTable = False
            DbClose()
            Exit Function
        End If
        ' A missing table is stored under its own error code, different from the empty-table code
        ' in GetRecipeDisp, so the log shows which stage failed.
        If Not blnExist Then
            'テーブルが存在しない時は、作成されていない旨のエラーを発生させる
            lErrorCode = -1062205930
            vErrorMessage = ""
            Call SetError(lErrorCode, vErrorMessage)
            GetTable = False
        Else
            '読み込み正常終了!!
            GetTable = True
        End If
        ' The connection is closed on every normal exit, so the next step must call DbOpen again.
        DbClose()
        Exit Function
ErrorTrap:
        lErrorCode = Err.Number
        DbClose()
        Err.Clear()
        ' Raising inside the handler passes the error to the caller; LoadRecipeDisp and
        ' CfRecipeReadAction set no handler, so it also ends the node loop.
        Err.Raise(lErrorCode)
        GetTable = False
    End Function
   Private Function GetRecipeDisp(ByRef RecipeNumber As Integer, _
                                  ByRef RecipeCount As Integer, _
                                  ByRef RecipeData() As tpRecipeDisp) As Integer

      Dim lErrorCode As Integer
      Dim vErrorMessage As String

      On Error GoTo ErrorTrap

      ' Returns 0 only when GetRecipeTable succeeds and yields at least one row. A successful
      ' query with no rows becomes -1 with its own error code, and a failed query returns -1 with
      ' RecipeCount reset to 0.
      GetRecipeDisp = 0
      RecipeCount = 0

      'データベースオープン
      If DbOpen() <> 0 Then
         GetRecipeDisp = -1
         RecipeCount = 0
         Exit Function
      End If
      'レシピデータ取得処理
      If GetRecipeTable(RecipeNumber, RecipeData, RecipeCount, m_lngSQLTimeout, Me.modDbAccess) = 0 Then
         If RecipeCount = 0 Then
            'レコードが無い場合
            GetRecipeDisp = -1
            lErrorCode = -1062205929
            vErrorMessage = ""
            Call SetError(lErrorCode, vErrorMessage)
         End If
      Else
         GetRecipeDisp = -1
         RecipeCount = 0
         GoTo EndProc
      End If
EndProc:
      DbClose()
      Exit Function

ErrorTrap:
      lErrorCode = Err.Number
      DbClose()
      Err.Clear()
      Err.Raise(lErrorCode)
      GetRecipeDisp = -1
   End Function
   ''' <summary>
   ''' Checks that a node answers and has a CF card. An unmanaged ANSI copy of the node name goes to
   ''' GetNodePropertyM, which fills four 64-character buffers, and only if that returns 0 is
   ''' EasyIsCFCardM called with the same pointer. The first nonzero result is returned unchanged
   ''' and also stored as the error code through SetError.
   ''' </summary>
   Private Function GetNodeStatus(ByRef sNodeName As String) As Integer
        Dim sNodeDriveName As New VB6.FixedLengthString(64)
        Dim sNodeParentName As New VB6.FixedLengthString(64)
        Dim sNodeFileSystemName As New VB6.FixedLengthString(64)
        Dim sProtocolName As New VB6.FixedLengthString(64)

        Dim strErrorMessage As String       'エラーメッセージ格納用変数
        Dim lNodePtrPtr As IntPtr               'ノード名称へのポインタ

        GetNodeStatus = 0

        sNodeDriveName.Value = Space(64)
        sNodeParentName.Value = Space(64)
        sNodeFileSystemName.Value = Space(64)
        sProtocolName.Value = Space(64)

        '2.	上位Node有り
        '2.1.	上位Nodeの親WGP名称、DD／RC名を取得し、ファイル情報を更新
        lNodePtrPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(sNodeName)

        GetNodeStatus = modProEasy.GetNodePropertyM(m_hProServerHandle, lNodePtrPtr, 3000, _
                                                    sNodeDriveName.Value, sNodeParentName.Value, _
                                                    sNodeFileSystemName.Value, sProtocolName.Value)

        '2.1.2.	レスポンスがフロッピーじゃない場合
        If GetNodeStatus = 0 Then

            '2.1.1.	通信できる場合
            GetNodeStatus = modProEasy.EasyIsCFCardM(m_hProServerHandle, lNodePtrPtr)

        End If

        ' No return occurs between the allocation and this line, so the ANSI copy is freed
        ' whichever call failed.
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lNodePtrPtr)

        If GetNodeStatus <> 0 Then
            '（エラー時終了）
            strErrorMessage = ""
            Call SetError(GetNodeStatus, strErrorMessage)
        End If

    End Function

    ''' <summary>
    ''' レシピ表示データをクライアントのファイル名称を指定しテキスト出力する
    ''' </summary>
    ''' <param name="strFileName"></param>
    ''' <param name="RecipeData"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function WriteRecipeFile(ByRef strFileName As String, _
                                    ByRef RecipeData() As tpRecipeDisp) As Integer
        '   [機能名] レシピ表示データをクライアントのファイル名で作成処理
        '   [手順] 01.ファイル初期化
        '        ; ファイルを出力する為にオープン 
        '        ; レコード作成処理()
        '        ; 一行目以降 
        '         ; レコードを作成する 
        '        ; ファイルのクローズ 
        '        ; 正常終了 
        '        ; クライアントのファイルに書き込む 
        '        ; エラー時処理() 
        '        ; 失敗終了 
        '        ; レコード作成処理() 
        '        ; 成功

        Dim hConfigFile As Short      'クライアントファイルハンドル
        Dim lErrorCode As Integer
        Dim vErrorMessage As String
        Dim lRecord As Integer

        ' Errors before the file is opened go to ErrTrap, which has no handle to close; after the
        ' open they go to StepTrap, which also closes the file.
        On Error GoTo ErrTrap

        'ーーーーーーーーーーーーーーーーーーーーーー
        '初期化
        'ーーーーーーーーーーーーーーーーーーーーーー

        '   既存ファイルの削除
        If System.IO.File.Exists(strFileName) Then
            Call Kill(strFileName)
        End If

        WriteRecipeFile = 0

        hConfigFile = FreeFile()

        Call FileOpen(hConfigFile, strFileName, OpenMode.Output)

        'レコード作成処理
        On Error GoTo StepTrap

        'レシピ情報レコード作成
        For lRecord = 1 To UBound(RecipeData)
            ' Each entry becomes one line of item and value separated by a comma, starting at
            ' index 1 so element 0 is skipped; the first line starts with :DATE and a comma.
            Call PrintLine(hConfigFile, RecipeData(lRecord).sItem _
                           & "," & RecipeData(lRecord).sValue)
        Next

        Call FileClose(hConfigFile)

        Exit Function

ErrTrap:

        ' Both handlers store the same error code with the runtime error text as the message and
        ' return -1.
        lErrorCode = -1062205951
        vErrorMessage = Err.Description

        Call SetError(lErrorCode, vErrorMessage)
        Err.Description = vErrorMessage
        WriteRecipeFile = -1
        Exit Function

StepTrap:

        lErrorCode = -1062205951
        vErrorMessage = Err.Description
        Call SetError(lErrorCode, vErrorMessage)
        Err.Description = vErrorMessage

        WriteRecipeFile = -1

        Call FileClose(hConfigFile)
        Exit Function
    End Function

   ''' <summary>
   ''' Transfers one local CSV to the node's CF card. It reads the file size, checks the node and
   ''' card, deletes any earlier copy of the target on the card, compares the free space with the
   ''' file size, then writes the file. The result is 0 on success and -1 on any failure, with the
   ''' specific code stored by SetError here or in the helper.
   ''' </summary>
   Private Function DownloadRecipeFile(ByRef sNodeName As String, _
                                       ByRef strFileName As String, _
                                       ByRef CsvFileNumber As Integer) As Integer
        Dim lTrasLen As Double      'ファイル転送長サイズ
        Dim lRes As Integer
        Dim iFreeLen As Integer     'CFカードの空き容量
        Dim strCfFileName As String
        Dim pNode As IntPtr         'ホスト情報へのポインター変数
        Dim pfileBuf As IntPtr      'ファイルバッファ情報へのポインター変数

        Dim lErrorCode As Integer

        Dim vErrorMessage As String
        Dim lFileCount As Integer
        DownloadRecipeFile = 0

        On Error GoTo ErrTrap

        ' A missing file or a size error ends the transfer before any unmanaged memory is
        ' allocated.
        lRes = GetFileSize(strFileName, lFileCount)

        'ファイルサイズ取得失敗
        If lRes Then
            '（エラー時終了）
            Return -1
        End If

        lRes = GetNodeStatus(sNodeName)

        If lRes <> 0 Then
            '（エラー時終了）
            Return -1
        End If
        strCfFileName = (DF_CFFILE_TYPE & VB6.Format(CsvFileNumber, "0000#") & ".csv")

        ' pNode is allocated here and freed near the end, so every later path must reach the
        ' FreeHGlobal calls rather than return.
        pNode = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(sNodeName)

        lRes = modProEasy.EasyFileDeleteInCfCard(pNode, DF_CFFOLDER, strCfFileName)

        ' Resetting lRes makes the free-space query run whether or not the delete succeeded.
        lRes = 0

        '2.2.	上位Nodeの空き容量情報を取得
        If lRes = 0 Then

            ' A failed free-space query is stored as the error code, and the nonzero lRes then
            ' skips both the capacity check and the write.
            lRes = modProEasy.EasyGetCfFreeSpaceM(m_hProServerHandle, pNode, iFreeLen)

            If lRes Then
                '（エラー時終了）
                vErrorMessage = ""
                Call SetError(lRes, vErrorMessage)
            End If
        End If

        'underflowになる場合を補正
        lTrasLen = iFreeLen And &H7FFFFFFF
        ' The free space arrives as a signed 32-bit value and is widened in a Double to its
        ' unsigned amount: -1, with all bits set, gives 2147483647 + 2147483648 = 4294967295,
        ' while positive values pass through unchanged.
        If (iFreeLen And &H80000000) <> 0 Then
            lTrasLen = lTrasLen + 2147483648.0
        End If

        '6.2.	転送容量分の空き容量が無い場合
        If lRes = 0 Then
            ' The transfer is refused when the file is larger than the free space. The node name
            ' is stored as the message so the log names the node, and lRes becomes -1 to skip the
            ' write.
            If lTrasLen < lFileCount Then
                lRes = -1062205950
                Call SetError(lRes, sNodeName)
                lRes = -1
            End If
        End If

        'CFカードのフォルダーにファイルを転送する
        If lRes = 0 Then

            ' pfileBuf is allocated only when the free-space check passes; otherwise it is still
            ' IntPtr.Zero at the FreeHGlobal call below.
            pfileBuf = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(strFileName)

            lRes = modProEasy.EasyFileWriteInCfCard(pNode, pfileBuf, DF_CFFOLDER, strCfFileName)

            If lRes Then
                '（エラー時終了）
                vErrorMessage = ""
                Call SetError(lRes, vErrorMessage)
            End If
        End If

        ' A nonzero lRes left by the query, the capacity check or the write makes the result -1.
        If lRes Then
            '（エラー時終了）
            DownloadRecipeFile = -1

        End If

        Call System.Runtime.InteropServices.Marshal.FreeHGlobal(pNode)
        Call System.Runtime.InteropServices.Marshal.FreeHGlobal(pfileBuf)

        Exit Function

ErrTrap:

        lErrorCode = -1062205951
        vErrorMessage = Err.Description

        Call SetError(lErrorCode, vErrorMessage)
        Err.Description = vErrorMessage
        DownloadRecipeFile = -1
        Exit Function

    End Function
    ''' <summary>
    ''' Reports a local file's size in bytes through FileSize using the Scripting FileSystemObject.
    ''' It returns 0 on success, and -1 with an error code stored when the file is missing or the
    ''' query raises. A size too large for Integer fails the conversion and takes the ErrTrap path.
    ''' </summary>
    Private Function GetFileSize(ByRef sFileName As String, ByRef FileSize As Integer) As Integer
        Dim fso As Scripting.FileSystemObject       'ファイルシステムオブジェクト変数
        Dim ofStatus As Scripting.File

        Dim lErrorCode As Integer
        Dim vErrorMessage As String
        FileSize = 0
        GetFileSize = 0

        On Error GoTo ErrTrap

        fso = New Scripting.FileSystemObject

        If fso.FileExists(sFileName) Then

            ofStatus = fso.GetFile(sFileName)
            FileSize = ofStatus.Size

            ofStatus = Nothing
        Else
            vErrorMessage = ""
            lErrorCode = -1062205927
            Call SetError(lErrorCode, vErrorMessage)
            GetFileSize = -1
        End If

        fso = Nothing
        Exit Function

ErrTrap:

        lErrorCode = -1062205951
        vErrorMessage = Err.Description

        Call SetError(lErrorCode, vErrorMessage)
        Err.Description = vErrorMessage
        GetFileSize = -1
        ofStatus = Nothing
        fso = Nothing

        Exit Function

    End Function
   ''' <summary>
   ''' Wraps the message in the one-element array that modErrorFunction.SetLastError takes, and
   ''' passes the code through unchanged.
   ''' </summary>
   Private Sub SetError(ByRef lErrorCode As Integer, ByRef sErrorMessage As String)

      Dim sSetErrorMessage(0) As String

      sSetErrorMessage(0) = sErrorMessage

      Call modErrorFunction.SetLastError(lErrorCode, sSetErrorMessage)

   End Sub
   ''' <summary>
   ''' Logs through modErrorFunction with a label of m_ApiName, which only CfRecipeReadAction sets,
   ''' followed by the given action name.
   ''' </summary>
   Private Sub OutPutLog(ByRef hProServer As Integer, ByRef lErrorCode As Integer, ByRef sErrorMessage As String, ByRef sActionName As String)

      Dim sSetErrorMessage(0) As String

      sSetErrorMessage(0) = sErrorMessage

      Call modErrorFunction.OutputErrorMessageEx(hProServer, lErrorCode, sSetErrorMessage, m_ApiName & sActionName)

   End Sub
   '***************************************************************************
   '*  [機能説明]  データベースサーバ名称 プロパティ設定処理                  *
   '***************************************************************************
   Public Property SQLServerName() As String
      Get
         '   フィールド変数からプロパティ値を返す
         SQLServerName = m_strSQLServerName
      End Get
      Set(ByVal Value As String)
         '   フィールド変数にプロパティ値を設定
         m_strSQLServerName = Value
      End Set
   End Property

   '***************************************************************************
   '*  [機能説明]  データベースサーバでのMicrosoftセキュリティ連携 プロパティ *
   '*  [機能説明]          設定処理（「True」・「False」を設定可）            *
   '***************************************************************************
   Public Property Attestation() As Boolean
      Get
         '   フィールド変数からプロパティ値を返す
         Attestation = m_bAttestation
      End Get
      Set(ByVal Value As Boolean)
         '   フィールド変数にプロパティ値を設定
         m_bAttestation = Value
      End Set
   End Property

   '***************************************************************************
   '*  [機能説明]  ユーザーID プロパティ設定処理                              *
   '***************************************************************************
   Public Property UserName() As String
      Get
         '   フィールド変数からプロパティ値を返す
         UserName = m_strUserName
      End Get
      Set(ByVal Value As String)
         '   フィールド変数にプロパティ値を設定
         m_strUserName = Value
      End Set
   End Property

   '***************************************************************************
   '*  [機能説明]  パスワード プロパティ設定処理                              *
   '***************************************************************************
   Public Property Password() As String
      Get
         '   フィールド変数からプロパティ値を返す
         Password = m_strPassword
      End Get
      Set(ByVal Value As String)
         '   フィールド変数にプロパティ値を設定
         m_strPassword = Value
      End Set
   End Property

   '***************************************************************************
   '*  [機能説明]  データベース名称 プロパティ設定処理                        *
   '***************************************************************************
   Public Property DatabaseName() As String
      Get
         '   フィールド変数からプロパティ値を返す
         DatabaseName = m_strDatabaseName
      End Get
      Set(ByVal Value As String)
         '   フィールド変数にプロパティ値を設定
         m_strDatabaseName = Value
      End Set
   End Property

   '***************************************************************************
   '*  [機能説明]  DBとの接続時にタイムアウトになるまでの期間（秒単位）      *
   '***************************************************************************
   Public Property ConnectionTime() As Integer
      Get
         '   フィールド変数からプロパティ値を返す
         ConnectionTime = m_lngConnectionTime
      End Get
      Set(ByVal Value As Integer)
         '   フィールド変数にプロパティ値を設定
         m_lngConnectionTime = Value
      End Set
   End Property

   '***************************************************************************
   '*  [機能説明]  DB接続リトライ回数の設定関数                               *
   '***************************************************************************
   Public Property RetryCount() As Short
      Get
         '   フィールド変数からプロパティ値を返す
         RetryCount = m_intRetryCount
      End Get
      Set(ByVal Value As Short)
         '   フィールド変数にプロパティ値を設定
         m_intRetryCount = Value
      End Set
   End Property

   '***************************************************************************
   '*  [機能説明]  ActionID プロパティ設定処理                                *
   '***************************************************************************
   Public Property ActionId() As String
      Get
         '   フィールド変数からプロパティ値を返す
         ActionId = m_strActionID
      End Get
      Set(ByVal Value As String)
         '   フィールド変数にプロパティ値を設定
         m_strActionID = Value
      End Set
   End Property
   '***************************************************************************
   '*  [機能説明]  テーブル名称 プロパティ設定処理                            *
   '***************************************************************************
   Public Property DBTableName() As String
      Get
         '   フィールド変数からプロパティ値を返す
         DBTableName = m_strDBTableName
      End Get
      Set(ByVal Value As String)
         '   フィールド変数にプロパティ値を設定
         m_strDBTableName = Value
      End Set
   End Property
   '***************************************************************************
   '*  [機能説明]  一時フォルダー名称 プロパティ設定処理                     *
   '*  入力 :ByVal Value As String                                            *
   '*  機能 :一時フォルダー名称をフィールド変数に設定する                    *
   '***************************************************************************
   Friend Property TempFolderName() As String
      Get
         '   フィールド変数からプロパティ値を返す
         TempFolderName = m_strTempFolderName
      End Get
      Set(ByVal Value As String)
         'フィールド変数にプロパティ値を設定
         m_strTempFolderName = Value
      End Set
   End Property

   Public Property ActionName() As String
      Get
         ActionName = m_strActionName
      End Get
      Set(ByVal Value As String)
         m_strActionName = Value
      End Set
   End Property

   '***************************************************************************
   '*  [機能説明]  SQL実行時にタイムアウトになるまでの期間（秒単位）         *
   '***************************************************************************
   Public Property SQLTimeout() As Integer
      Get
         '   フィールド変数からプロパティ値を返す
         SQLTimeout = m_lngSQLTimeout
      End Get
      Set(ByVal Value As Integer)
         '   フィールド変数にプロパティ値を設定
         m_lngSQLTimeout = Value
      End Set
   End Property


End Class
