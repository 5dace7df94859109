' Runs one configured recipe action. It reads the action's transfer settings from a SQL Server
' table and looks up a recipe by a fixed ID or by an index value read from a controller device. It
' then copies the recipe's image and CSV files to a node's CF card and writes its parameter values
' and title to device addresses. InitRecipeAction must run first: it caches the settings in
' m_cTransParm and the server handle in m_hProServerHandle, which RecipeAction and every helper
' read afterwards. Helpers signal failure by returning -1 after SetLastError, and RecipeAction
' fetches that number with GetLastError and logs it.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports VB = Microsoft.VisualBasic
Imports System.Text
Imports DBConCtl
Imports Microsoft.VisualBasic.Compatibility.VB6
''' <summary>
''' The connection settings must be assigned through the properties before any method runs. One
''' instance keeps one modDbAccess connection and the settings loaded by InitRecipeAction for later
''' RecipeAction calls.
''' </summary>
Friend Class clsDBAccessRecipe

    '''================================================================================
    '''定数宣言
    '''================================================================================

    '''================================================================================
    ''''' データファイル（CSV)のファイルフォルダー
    '''================================================================================
    Private Const constCFCsvFolder As String = "FILE"

    '''================================================================================
    ''''' データファイル（Image)のファイルフォルダー
    '''================================================================================
    Private Const constCFImageFolder As String = "DATA"

    '''================================================================================
    ''''' 機能識別名定数
    '''================================================================================
    Private Const API_NAME As String = "ProMultiRecipe:"

    '''================================================================================
    ''''' ログオフセットID
    '''================================================================================
    Private Const EVENT_LOG_OFFSET_ID As Short = 1001

    '''-------------------------------------------------------------------
    '''  イベントログメッセージ
    '''-------------------------------------------------------------------
    Private Const IMAGE_DL_EVE As Short = 0 + EVENT_LOG_OFFSET_ID
    ''' <summary>
    ''' Resource string IDs follow the 1001 offset: CSV download is 1002, parameter transfer 1003
    ''' and title transfer 1004. The index message is built from 1005 and 1006 placed around the
    ''' recipe's index value.
    ''' </summary>
    Private Const CSV_DL_EVE As Integer = 1 + EVENT_LOG_OFFSET_ID
    Private Const PARMS_TRANS_EVE As Integer = 2 + EVENT_LOG_OFFSET_ID
    Private Const TITLE_TRANS_EVE As Integer = 3 + EVENT_LOG_OFFSET_ID
    Private Const INDEX1_EVE As Integer = 4 + EVENT_LOG_OFFSET_ID
    Private Const INDEX2_EVE As Integer = 5 + EVENT_LOG_OFFSET_ID

    '''-------------------------------------------------------------------
    ''''' フィールド定数
    ''' --------------------------------------------------------------------------------
    ''''' アクションラベル
    ''' --------------------------------------------------------------------------------
    Private Const constActionLabel As String = "ActionID"

    '''-----------------------------------------------------------------------------
    ''''' Table関連
    '''-----------------------------------------------------------------------------
    Private Const constRecipeTableName As String = "RecipeTableName" ''Table名
    ''' <summary>
    ''' These are the column names of the transfer settings table. LoadTransferParameter reads the
    ''' same set that SaveTransferParameter writes, so a name changed here changes both.
    ''' </summary>
    Private Const constRecipeID As String = "RecipeID"  ''レシピID


    '''-----------------------------------------------------------------------------
    ''''' レシピIndex関連
    '''-----------------------------------------------------------------------------
    ''''' Index検索
    Private Const constIndexSearch As String = "IndexSearch"

    ''''' Index Node名
    Private Const constIndexNodeName As String = "IndexStationName"

    ''''' Indexデバイス制御器名
    Private Const constIndexMachineName As String = "IndexEquipmentName"

    ''''' Indexアドレス
    Private Const constIndexDeviceAddress As String = "IndexDeviceAddress"

    ''''' Indexデータタイプ
    Private Const constIndexDataType As String = "IndexDataType"

    ''''' Indexデータ長
    Private Const constIndexDataSize As String = "IndexCount"

    '''-----------------------------------------------------------------------------
    ''''' タイトル
    '''-----------------------------------------------------------------------------
    ''''' タイトル書込み
    Private Const constTitleWrite As String = "TitleWrite"

    ''''' タイトルNode名
    Private Const constTitleNodeName As String = "TitleStationName"

    ''''' タイトルデバイス制御器名
    Private Const constTitleMachineName As String = "TitleEquipmentName"

    ''''' タイトルアドレス
    Private Const constTitleDeviceAddress As String = "TitleDeviceAddress"

    ''''' タイトルデータ長
    Private Const constTitleDataSize As String = "TitleCount"

    '''-----------------------------------------------------------------------------
    ''''' レシピパラメータ関連
    '''-----------------------------------------------------------------------------
    ''''' レシピ書込み
    Private Const constRecipe As String = "ParameterWrite"

    ''''' レシピNode名
    Private Const constRecipeNodeName As String = "ParameterStationName"

    ''''' レシピデバイス制御器名
    Private Const constRecipeMachineName As String = "ParameterEquipmentName"

    ''''' レシピアドレス
    Private Const constRecipeDeviceAddress As String = "ParameterDeviceAddress"

    ''''' レシピデータタイプ
    Private Const constRecipeDataType As String = "ParameterDataType"

    ''''' レシピデータ長
    Private Const constRecipeDataSize As String = "ParameterCount"

    '''-----------------------------------------------------------------------------
    ''''' CsvFile関連
    '''-----------------------------------------------------------------------------
    ''''' CsvFile書込み
    Private Const constCsvWrite As String = "CsvWrite"

    ''''' CsvFileNode名
    Private Const constCsvNodeName As String = "CsvStationName"

    '''-----------------------------------------------------------------------------
    ''''' ImageFile関連
    '''-----------------------------------------------------------------------------
    ''''' ImageFile書込み
    Private Const constImageWrite As String = "ImageWrite"

    ''''' ImageFileNode名
    Private Const constImageNodeName As String = "ImageStationName"

    ''' -----------------------------------------------------------------------------
    ''''' 共通項目
    '''-----------------------------------------------------------------------------
    ''''' レシピID
    Private Const constID As String = "ID"

    ''''' レシピインデックス
    Private Const constIndex As String = "Index"

    ''''' レシピタイトル
    Private Const constTitle As String = "Title"

    ''''' CSVファイル名
    Private Const constToCSVFile As String = "toTextFile"
    Private Const constFromCsvFile As String = "fromTextFile"

    ''''' イメージファイル名
    Private Const constToImageFile As String = "toImageFile"
    ''' <summary>
    ''' These are the destination folders on the CF card: image files go under DATA and CSV files
    ''' under FILE. Each is passed to the delete and write calls together with the recipe's file
    ''' name.
    ''' </summary>
    Private Const constImageFolder As String = "DATA"

    ''''' CSVフォルダー
    Private Const constCsvFolder As String = "FILE"

    ''''' SQL-SERVERサーバー名
    Private m_strSQLServerName As String

    ''''' 認証(Windows認証 = true, SQLServer認証= false
    Private m_bAttestation As Boolean

    ''''' ユーザー名
    Private m_strUserName As String

    ''''' パスワード
    Private m_strPassword As String

    ''''' データベース名
    Private m_strDatabaseName As String

    ''''' 接続タイムアウト時間(秒)
    Private m_lngConnectionTime As Integer

    ''''' リトライ回数
    Private m_intRetryCount As Short

    ''''' SQL発行タイムアウト時間(秒)
    Private m_lngSQLTimeout As Integer

    ''''' アクションID
    Private m_strActionID As String

    ''''' テーブル名
    Private m_strDBTableName As String

    ''''' テンポラリーフォルダー名
    Private m_strTempFolderName As String

    ''''' アクション名
    Private m_strActionName As String

    ''''' ProテスクSERVER.DLL ハンドル
    Private m_hProServerHandle As Integer

    ''''' レシピ転送データクラス
    Private m_cRecipeParm As clsR_MultiRecipe

    ''''' 設定パラメータ
    Private m_cTransParm As clsParameterManagement

    ''' <summary>
    ''' Holds the single database connection that DbOpen and DbClose act on. Every table class in
    ''' this file is handed its Con, so their reads need this connection to be open.
    ''' </summary>
    Private modDbAccess As New modDbAccess

    ''' <summary>
    ''' Closes any connection left over, then opens a new one from the stored server,
    ''' authentication, user, password, database, connection time and SQL timeout settings. The
    ''' diagnostic text from the open is discarded.
    ''' </summary>
    Public Function DbOpen() As Short
        Dim lRet As Short
        Dim lRetDbOpen As Short
        Dim strDbAccessDiagnostic As String

        strDbAccessDiagnostic = ""

        lRet = -1

        '-------------------------------------------------------------------
        '   ＤＢオープン前処理
        '-------------------------------------------------------------------
        Call DbClose()

        '-----------------------------------------------------------------
        '   DBオープン処理
        '-----------------------------------------------------------------
        lRetDbOpen = modDbAccess.DbOpen(m_strSQLServerName, m_bAttestation, m_strUserName, m_strPassword, m_strDatabaseName, m_lngConnectionTime, strDbAccessDiagnostic, m_lngSQLTimeout)
        ' Any nonzero result from modDbAccess leaves lRet at -1, so callers only ever see -1 or 0.
        If lRetDbOpen <> 0 Then

            ''''' ＤＢオープンエラー

        Else
            lRet = 0
        End If

        DbOpen = lRet

    End Function

    ''' <summary>
    ''' DbOpen calls this before reconnecting. The init and lookup routines call it after their
    ''' reads, so the connection is not held between steps.
    ''' </summary>
    Public Sub DbClose()

        '------------------------------------------------------
        ''''' データベースクローズ処理
        '------------------------------------------------------
        Call modDbAccess.DbClose()

    End Sub

    '
    ':::戻り値  : エラー番号
    Public Function LoadTransferParameter(ByRef cParameterManagement As clsParameterManagement) As Short
        ' Reads the settings row for m_strActionID from m_strDBTableName and copies row 0's
        ' columns into a new clsParameterManagement. It returns -1 with the output Nothing when
        ' the read fails, 0 with Nothing when no row matches, and 0 with the filled object
        ' otherwise. Callers must therefore test for Nothing as well as the return code. It uses
        ' the current connection, so DbOpen must have succeeded first.
        Dim clsA_Table As New clsA_Table    '転送パラメータ設定テーブルアクセス用クラス
        Dim strDbAccessDiagnostic As String
        Dim lRet As Short
        Dim lRetRead As Short

        Dim nRow As Integer

        strDbAccessDiagnostic = ""

        lRet = -1

        Dim cTransParm As New clsParameterManagement

        With clsA_Table

            .Con = modDbAccess.Con
            .TableName = m_strDBTableName

            lRetRead = .DbActionRead(m_strActionID, strDbAccessDiagnostic, m_lngSQLTimeout)

            ' This early exit jumps to CloseTable, past DbActionClose; so does the empty-result
            ' exit below. The table action is closed only on the path that fills the object.
            If lRetRead = -1 Then

                cParameterManagement = Nothing
                GoTo CloseTable
            End If

            nRow = .ReadCount

            ' An empty result is not treated as an error here. It returns 0 but leaves the output
            ' Nothing, and InitRecipeAction turns that into a failure.
            If nRow = 0 Then

                ''データが一レコードもありません。
                cParameterManagement = Nothing
                lRet = 0
                GoTo CloseTable

            Else

                'レシピテーブル名（名称)
                cTransParm.RecipeTableName = CType(.ReadValue(0, constRecipeTableName), String)

                'レシピID
                cTransParm.RecipeID = CType(.ReadValue(0, constRecipeID), Integer)

                'Index検索
                cTransParm.IndexChecked = CType(.ReadValue(0, constIndexSearch), Boolean)

                'Index Node名
                cTransParm.IndexNodeName = .ReadValue(0, constIndexNodeName)

                'Indexデバイス制御器名
                cTransParm.IndexMachineName = .ReadValue(0, constIndexMachineName)

                'Indexアドレス
                cTransParm.IndexDeviceAddress = .ReadValue(0, constIndexDeviceAddress)

                'Indexデータタイプ
                cTransParm.IndexDataType = .ReadValue(0, constIndexDataType)

                'Indexデータ長
                cTransParm.IndexDataSize = .ReadValue(0, constIndexDataSize)


                'タイトル書込み
                cTransParm.TitleChecked = CType(.ReadValue(0, constTitleWrite), Boolean)

                'Titleノード名
                cTransParm.TitleNodeName = .ReadValue(0, constTitleNodeName)

                'Titleデバイス制御器名
                cTransParm.TitleMachineName = .ReadValue(0, constTitleMachineName)

                'Titleアドレス
                cTransParm.TitleDeviceAddress = .ReadValue(0, constTitleDeviceAddress)

                'Titleデータ長
                cTransParm.TitleDataSize = .ReadValue(0, constTitleDataSize)

                'レシピ書込み
                cTransParm.RecipeChecked = CType(.ReadValue(0, constRecipe), Boolean)


                'レシピノード名
                cTransParm.RecipeNodeName = .ReadValue(0, constRecipeNodeName)

                'レシピデバイス制御器名
                cTransParm.RecipeMachineName = .ReadValue(0, constRecipeMachineName)

                'レシピアドレス
                cTransParm.RecipeDeviceAddress = .ReadValue(0, constRecipeDeviceAddress)

                'レシピデータタイプ
                cTransParm.RecipeDataType = .ReadValue(0, constRecipeDataType)

                'レシピデータ長
                cTransParm.RecipeDataSize = .ReadValue(0, constRecipeDataSize)

                'CsvFileの書込み
                cTransParm.CsvFileChecked = CType(.ReadValue(0, constCsvWrite), Boolean)

                'CsvFileのNode名
                cTransParm.CsvFileNodeName = .ReadValue(0, constCsvNodeName)

                'ImageFileの書込み
                cTransParm.ImageFileChecked = CType(.ReadValue(0, constImageWrite), Boolean)

                'ImageFileのNode名
                cTransParm.ImageFileNodeName = .ReadValue(0, constImageNodeName)

            End If

            'データベースクローズ処理
            Call .DbActionClose()

            ' The caller's variable is replaced only after every column has been copied. Only row
            ' 0 is used; if several rows share the action ID, the rest are ignored.
            cParameterManagement = cTransParm

            lRet = 0

        End With

CloseTable:

        LoadTransferParameter = lRet

    End Function

    ''' <summary>
    ''' Writes the settings row for the action ID (update, else insert). Needs an open connection.
    ''' </summary>
    Public Function SaveTransferParameter(ByVal cParameter As clsParameterManagement) As Short
        Dim clsA_Table As New clsA_Table
        Dim strDbAccessDiagnostic As String = ""

        With clsA_Table
            .Con = modDbAccess.Con
            .TableName = m_strDBTableName
            .FieldClear()
            ' Only the action ID is passed with True; every other column uses False. The column
            ' list matches what LoadTransferParameter reads, so both must change together.
            .Field(constActionLabel, True) = m_strActionID
            .Field(constRecipeTableName, False) = cParameter.RecipeTableName
            .Field(constRecipeID, False) = cParameter.RecipeID
            .Field(constIndexSearch, False) = cParameter.IndexChecked
            .Field(constIndexNodeName, False) = cParameter.IndexNodeName
            .Field(constIndexMachineName, False) = cParameter.IndexMachineName
            .Field(constIndexDeviceAddress, False) = cParameter.IndexDeviceAddress
            .Field(constIndexDataType, False) = cParameter.IndexDataType
            .Field(constIndexDataSize, False) = cParameter.IndexDataSize
            .Field(constTitleWrite, False) = cParameter.TitleChecked
            .Field(constTitleNodeName, False) = cParameter.TitleNodeName
            .Field(constTitleMachineName, False) = cParameter.TitleMachineName
            .Field(constTitleDeviceAddress, False) = cParameter.TitleDeviceAddress
            .Field(constTitleDataSize, False) = cParameter.TitleDataSize
            .Field(constRecipe, False) = cParameter.RecipeChecked
            .Field(constRecipeNodeName, False) = cParameter.RecipeNodeName
            .Field(constRecipeMachineName, False) = cParameter.RecipeMachineName
            .Field(constRecipeDeviceAddress, False) = cParameter.RecipeDeviceAddress
            .Field(constRecipeDataType, False) = cParameter.RecipeDataType
            .Field(constRecipeDataSize, False) = cParameter.RecipeDataSize
            .Field(constCsvWrite, False) = cParameter.CsvFileChecked
            .Field(constCsvNodeName, False) = cParameter.CsvFileNodeName
            .Field(constImageWrite, False) = cParameter.ImageFileChecked
            .Field(constImageNodeName, False) = cParameter.ImageFileNodeName
            ' 0 (updated) and 1 (inserted) both mean saved.
            If .DbUpdateInsert(strDbAccessDiagnostic, m_lngSQLTimeout) = -1 Then Return -1
        End With
        ' Any result from DbUpdateInsert other than -1 counts as saved, and the diagnostic text is
        ' not returned to the caller.
        Return 0
    End Function

    ''' <summary>
    ''' Returns the recipe table names through a fresh clsR_MultiRecipe bound to the current
    ''' connection, so DbOpen must have succeeded first. Only the SQL timeout is passed along.
    ''' </summary>
    Public Function LoadRecipeTables() As String()

        Dim clsMultiRecipe As New clsR_MultiRecipe

        clsMultiRecipe.Con = modDbAccess.Con

        LoadRecipeTables = clsMultiRecipe.GetRecipeTableList(m_lngSQLTimeout)

    End Function


    ''' <summary>
    ''' Returns the recipe IDs in the named table. The table name goes unchanged to
    ''' clsR_MultiRecipe, and an open connection is required.
    ''' </summary>
    Public Function LoadRecipeIDs(ByVal RecipeTableName As String) As Integer()

        Dim clsMultiRecipe As New clsR_MultiRecipe

        clsMultiRecipe.Con = modDbAccess.Con

        clsMultiRecipe.TableName = RecipeTableName

        LoadRecipeIDs = clsMultiRecipe.GetRecipeIdList(m_lngSQLTimeout)

    End Function


    ''' <summary>
    ''' Works like LoadRecipeIDs but returns the recipe index strings of the named table.
    ''' </summary>
    Public Function LoadRecipeIndexs(ByVal RecipeTableName As String) As String()

        Dim clsMultiRecipe As New clsR_MultiRecipe

        clsMultiRecipe.Con = modDbAccess.Con

        clsMultiRecipe.TableName = RecipeTableName

        LoadRecipeIndexs = clsMultiRecipe.GetRecipeIndexList(m_lngSQLTimeout)

    End Function

    ''' <summary>
    ''' Reads one recipe from RecipeTableName into a new clsR_MultiRecipe. RecipeID is typed Object
    ''' so that its runtime type can choose between an ID search and an index search.
    ''' </summary>
    Public Function LoadRecipeParameter(ByVal RecipeTableName As String, _
                                        ByVal RecipeID As Object, _
                                        ByRef cRecipe As clsR_MultiRecipe) As Short

        Dim strDbAccessDiagnostic As String ''エラーの診断結果
        Dim lRet As Short
        Dim lRetRead As Short
        Dim clsMultiRecipe As New clsR_MultiRecipe

        strDbAccessDiagnostic = ""

        ''戻り値をエラー(-1)に設定
        lRet = -1

        With clsMultiRecipe

            .Con = modDbAccess.Con
            .TableName = RecipeTableName

            ' A non-string value, such as Integer 12 from LoadParameterFixedSearch, sets SerchID.
            ' A string, such as the trimmed text read from the index device, sets SerchIndex. Only
            ' one of the two is set on this new object.
            If VarType(RecipeID) <> VariantType.String Then
                .SerchID = RecipeID
            Else
                .SerchIndex = RecipeID
            End If

            lRetRead = .RecipeRead(strDbAccessDiagnostic, m_lngSQLTimeout)

            ' Any nonzero read result maps to -1 with cRecipe Nothing. On 0, the caller receives
            ' this same object holding the read data.
            If lRetRead <> 0 Then

                cRecipe = Nothing
            Else

                ''リードデータの設定
                cRecipe = clsMultiRecipe
                lRet = 0
            End If

        End With

        ''Recipeの読み込み
        LoadRecipeParameter = lRet

    End Function

    ''' <summary>
    ''' Must be called before RecipeAction. It opens the database, loads the settings into
    ''' m_cTransParm, keeps the server handle and closes the connection again. It returns 0 only
    ''' when the database opened and a settings row was found. A failed open is logged and returns
    ''' -1. A failed settings read is logged and then also returns -1, because m_cTransParm is
    ''' Nothing.
    ''' </summary>
    Public Function InitRecipeAction(ByVal hProServerHandle As Integer) As Integer
        On Error GoTo ERROR_HANDLER
        Dim lngErrorNumber As Integer
        Const lNumberParameter As Short = 1
        Dim astrMessageParameter(lNumberParameter - 1) As String
        Dim lRet As Integer

        lRet = -1

        '' DBアクセスオープン
        If DbOpen() = 0 Then
            '転送パラメータ読込み。
            If LoadTransferParameter(m_cTransParm) <> 0 Then
                Call GetLastError(lngErrorNumber, astrMessageParameter)

                ''	クラス名 + 関数名 出力を追加する
                Call OutputErrorMessageEx(hProServerHandle, lngErrorNumber, astrMessageParameter, API_NAME & ActionName)
            End If
            ' The handle is kept only on the path where the database opened. RecipeAction and all
            ' download and transfer helpers use it for their server calls.
            m_hProServerHandle = hProServerHandle
            ' The connection is closed again here because the lookup routines reopen it for each
            ' attempt.
            DbClose()
        Else
            Call GetLastError(lngErrorNumber, astrMessageParameter)

            ''	クラス名 + 関数名 出力を追加する
            Call OutputErrorMessageEx(hProServerHandle, lngErrorNumber, astrMessageParameter, API_NAME & ActionName)
            Return lRet
        End If
        ' This check covers both a failed read and an empty result, since LoadTransferParameter
        ' sets the field to Nothing in each case.
        If m_cTransParm Is Nothing Then
            Return lRet
        End If
        '' 成功終了
        Return 0

' Any runtime error closes the database and is raised again with only its number. The message text
' and source of the original error are reset by Err.Clear.
ERROR_HANDLER:
        ''エラーへの対応
        Dim errno As Object = Err.Number
        DbClose()
        Err.Clear()
        Err.Raise(errno)
        Return lRet
    End Function

    ''' <summary>
    ''' Performs the configured action: it finds the recipe, then runs the enabled steps in a fixed
    ''' order of image, CSV, parameters and title. A failed step is logged and the following steps
    ''' still run. The return value is the error number of the first failure, or 0. With no settings
    ''' loaded, it returns 0 without doing anything.
    ''' </summary>
    Public Function RecipeAction() As Integer
        Dim lRet As Integer
        Dim lngErrorNumber As Integer
        Dim clsMultiRecipe As New clsR_MultiRecipe
        Const lNumberParameter As Short = 1
        Dim astrMessageParameter(lNumberParameter - 1) As String

        lRet = 0
        With m_cTransParm
            If m_cTransParm IsNot Nothing Then

                ' IndexChecked decides how the recipe is found: either by a value read live from
                ' the index device, or by the fixed RecipeID stored in the settings.
                If .IndexChecked = True Then
                    ''Indexで検索する場合
                    ''Indexによる読込み
                    If LoadParameterIndexSearch(clsMultiRecipe) <> 0 Then

                        ''DBアクセスエラー(指定されたデータのレシピパラメータが存在しません(ObjectNumber：))
                        Call GetLastError(lngErrorNumber, astrMessageParameter)
                        ''	クラス名 + 関数名 出力を追加する
                        Call OutputErrorMessageEx(m_hProServerHandle, lngErrorNumber, astrMessageParameter, API_NAME & m_strActionName)

                        ' lRet keeps only the first error. Later failures are logged but do not
                        ' change the number returned.
                        If lRet = 0 Then
                            lRet = lngErrorNumber
                        End If

                    Else
                        ' On success, the event text places the found recipe's Index between
                        ' resource strings INDEX1_EVE and INDEX2_EVE.
                        OutputEventMessage(API_NAME & m_strActionName, LoadResString(INDEX1_EVE) & "(" & clsMultiRecipe.Index & ")" & LoadResString(INDEX2_EVE))
                    End If

                Else
                    ''IDで検索する場合
                    ''IDによる読込み
                    If LoadParameterFixedSearch(clsMultiRecipe) <> 0 Then

                        ''DBアクセスエラー(指定されたデータのレシピパラメータが存在しません(ObjectNumber：))
                        Call GetLastError(lngErrorNumber, astrMessageParameter)
                        ''	クラス名 + 関数名 出力を追加する
                        Call OutputErrorMessageEx(m_hProServerHandle, lngErrorNumber, astrMessageParameter, API_NAME & m_strActionName)

                        If lRet = 0 Then
                            lRet = lngErrorNumber
                        End If

                    Else
                        ' The fixed-ID path logs the same index message, showing the Index of the
                        ' recipe that was read by ID.
                        OutputEventMessage(API_NAME & m_strActionName, LoadResString(INDEX1_EVE) & "(" & clsMultiRecipe.Index & ")" & LoadResString(INDEX2_EVE))
                    End If
                End If

                If lRet <> 0 Then clsMultiRecipe = Nothing ' also when the index read or DbOpen failed
                ' Because of the line above, the steps below run only after a successful lookup. A
                ' failed LoadRecipeParameter also leaves the ByRef object Nothing.
                If clsMultiRecipe IsNot Nothing Then
                    ' The image step runs first; its failure does not stop the CSV, parameter or
                    ' title steps.
                    If .ImageFileChecked = True Then
                        If DownloadImageFile(clsMultiRecipe) <> 0 Then

                            ''DBアクセスエラー( CFカードへの書き込みに失敗しました)
                            Call GetLastError(lngErrorNumber, astrMessageParameter)
                            ''	クラス名 + 関数名 出力を追加する
                            Call OutputErrorMessageEx(m_hProServerHandle, lngErrorNumber, astrMessageParameter, API_NAME & m_strActionName)

                            If lRet = 0 Then
                                lRet = lngErrorNumber
                            End If

                        Else
                            ''正常時のイベントログを出力します(イメージファイルダウンロード)
                            OutputEventMessage(API_NAME & m_strActionName, LoadResString(IMAGE_DL_EVE)) ''1001
                        End If
                    End If
                    ' The CSV step runs even when the image step failed. Its error number is
                    ' returned only if no earlier step failed.
                    If .CsvFileChecked = True Then
                        If DownloadCsvFile(clsMultiRecipe) <> 0 Then

                            ''DBアクセスエラー(テキストファイルのCFへの書き込みに失敗しました)
                            Call GetLastError(lngErrorNumber, astrMessageParameter)
                            ''	クラス名 + 関数名 出力を追加する
                            Call OutputErrorMessageEx(m_hProServerHandle, lngErrorNumber, astrMessageParameter, API_NAME & m_strActionName)

                            If lRet = 0 Then
                                lRet = lngErrorNumber
                            End If

                        Else
                            ''正常時のイベントログを出力します
                            OutputEventMessage(API_NAME & m_strActionName, LoadResString(CSV_DL_EVE))
                        End If
                    End If

                    ' The parameter values are written after both file downloads. They come from
                    ' the same recipe object that was read by the lookup.
                    If .RecipeChecked = True Then
                        If TransferRecipeParameter(clsMultiRecipe) <> 0 Then

                            ''DBアクセスエラー(CFカードへの書き込みで失敗したデータのレシピパラメータの値を書き込みできませんでした)

                            Call GetLastError(lngErrorNumber, astrMessageParameter)

                            ''	クラス名 + 関数名 出力を追加する
                            Call OutputErrorMessageEx(m_hProServerHandle, lngErrorNumber, astrMessageParameter, API_NAME & m_strActionName)

                            If lRet = 0 Then
                                lRet = lngErrorNumber
                            End If

                        Else
                            ''正常時のイベントログを出力します
                            OutputEventMessage(API_NAME & m_strActionName, LoadResString(PARMS_TRANS_EVE))
                        End If
                    End If

                    ' The title is written last, using the Title of the same recipe object.
                    If .TitleChecked = True Then
                        '' タイトル書込みの場合
                        If TransferRecipeTitle(clsMultiRecipe) <> 0 Then

                            ''DBアクセスエラー(CFカードへの書き込みで失敗したデータのレシピパラメータの値を書き込みできませんでした)
                            Call GetLastError(lngErrorNumber, astrMessageParameter)

                            ''	クラス名 + 関数名 出力を追加する
                            Call OutputErrorMessageEx(m_hProServerHandle, lngErrorNumber, astrMessageParameter, API_NAME & m_strActionName)

                            If lRet = 0 Then
                                lRet = lngErrorNumber
                            End If

                        Else
                            ''正常時のイベントログを出力します
                            OutputEventMessage(API_NAME & m_strActionName, LoadResString(TITLE_TRANS_EVE))
                        End If
                    End If
                End If

            End If

        End With

        ''成功した時の戻り値を設定する
        RecipeAction = lRet

    End Function

    '''
    ''':::機能   :   レシピのイメージデータファイルをCFカードへ書き込む
    '''            
    ''':::戻り値 :  成功--0, 失敗--(-1)
    '''************************************************************************************
    Private Function DownloadImageFile(ByRef cRecipe As clsR_MultiRecipe) As Integer
        ' Each step jumps to ERROR_PROC on a nonzero result: look up the node, check the CF card,
        ' delete any old file of the same name, read the free space, write the recipe's image data
        ' to a local temp file, compare sizes, copy the temp file to the card and delete it. With
        ' no settings loaded, it returns 0 without touching the card.
        Dim lRet As Integer
        Dim iRetCF As Integer
        Dim iRevSize As Integer
        Dim cfNodeName As New FixedLengthString(64)
        Dim cfControllerName As New FixedLengthString(64)
        Dim cfDeviceName As New FixedLengthString(64)
        Dim cfPlcName As New FixedLengthString(64)
        Dim iFreeSpase As Integer
        Dim dbFreeSpace As Double
        Const lNumberParameter As Short = 1
        Dim astrMessageParameter(lNumberParameter - 1) As String

        lRet = -1

        '''-----------------------------------------------------------------------------

        If m_cTransParm IsNot Nothing Then
            '''-----------------------------------------------------------------
            '''   転送データ書込みコマンド実行
            '''-----------------------------------------------------------------
            With m_cTransParm

                ' Only the return code of the node lookup is checked. It rejects an unusable
                ' ImageFileNodeName before the card is accessed, and the four 64-character buffers
                ' are filled but not read afterwards.
                iRetCF = GetNodePropertyM(m_hProServerHandle, CType(.ImageFileNodeName, String), 3000, cfNodeName.Value, cfControllerName.Value, cfDeviceName.Value, cfPlcName.Value)

                If iRetCF <> 0 Then
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If

                ' This card check must return 0 before any file on the card is deleted or written.
                iRetCF = EasyIsCFCardM(m_hProServerHandle, CType(.ImageFileNodeName, String))
                If iRetCF <> 0 Then
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If

                ''''' 既存ファイル削除
                Call EasyFileDeleteInCfCard(CType(.ImageFileNodeName, String), constImageFolder, cRecipe.toImageFile)

                ''''' 空き容量取得
                iRetCF = EasyGetCfFreeSpaceM(m_hProServerHandle, CType(.ImageFileNodeName, String), iFreeSpase)
                If iRetCF <> 0 Then
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If

                Dim outSRecipe As Integer
                ' FreeFile gives an unused VB file number for the temporary copy.
                outSRecipe = FreeFile()

                Dim tempFileName As String
                ' The temp path is a plain concatenation. For example, TempFolderName "C:\Tmp\",
                ' ActionName "Act1" and toImageFile "logo.bmp" give "C:\Tmp\Act1_logo.bmp". The
                ' folder name therefore needs a trailing separator, and actions with different
                ' names get different temp files.
                tempFileName = m_strTempFolderName & m_strActionName & "_" & cRecipe.toImageFile

                ''''' イメージファイル保存
                FileOpen(outSRecipe, tempFileName, OpenMode.Binary, OpenAccess.Write)
                FilePut(outSRecipe, cRecipe.fromImageFile)
                FileClose(outSRecipe)

                ''''' ファイルサイズチェック
                iRevSize = FileLen(tempFileName)

                ' The card reports free bytes in a signed 32-bit Integer, and these lines read it
                ' as unsigned. For example, -1 (all bits set) keeps 2147483647 from the low 31
                ' bits, and the set top bit adds 2^31, giving 4294967295.
                dbFreeSpace = (iFreeSpase And &H7FFFFFFF)
                If (iFreeSpase And &H80000000) Then
                    dbFreeSpace = 2 ^ 31 + dbFreeSpace
                End If

                ' A file larger than the free space is deleted locally and reported with a fixed
                ' error code instead of being sent. The old file on the card has already been
                ' removed at this point.
                If iRevSize > dbFreeSpace Then
                    Kill(tempFileName)
                    iRetCF = -1062205950
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If

                ''''' ファイル書込み
                Dim strBuf As IntPtr
                ' The write call takes the temp path as an unmanaged ANSI string. That memory is
                ' freed right after the call, whether or not the write succeeded.
                strBuf = StringToHGlobalAnsi(tempFileName)
                iRetCF = EasyFileWriteInCfCard(CType(.ImageFileNodeName, String), strBuf, constImageFolder, cRecipe.toImageFile)
                FreeHGlobal(strBuf)
                ' The temp file is removed before the write result is checked, so it is also gone
                ' after a failed write.
                If Not IsNothing(Dir(tempFileName)) Then
                    Kill(tempFileName)
                End If

                '''-----------------------------------------------------------------------------
                If iRetCF <> 0 Then
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If

            End With

        End If

        '''-----------------------------------------------------------------------------
        DownloadImageFile = 0
        Exit Function
        '''-----------------------------------------------------------------------------
ERROR_PROC:

        ''''' エラー番号を保持
        SetLastError(iRetCF, astrMessageParameter)

        ' lRet is still -1 here, so every failure returns -1, and the detailed code is left in the
        ' last-error store.
        DownloadImageFile = lRet

    End Function

    '''
    ''':::機能   :   レシピのCSVデータファイルをCFカードへ書き込む
    '''            
    ''':::戻り値 :  成功--0, 失敗--(-1)
    '''************************************************************************************
    Private Function DownloadCsvFile(ByRef cRecipe As clsR_MultiRecipe) As Integer
        '函数的返回值
        Dim lRet As Integer
        ' Follows the same steps as DownloadImageFile, but writes the recipe's CSV text under the
        ' FILE folder, using the CsvFileNodeName and toTextFile names.
        Dim iRetCF As Integer
        'CSV文件大小
        Dim iRevSize As Integer
        Dim tempFileName As String

        Dim cfNodeName As New FixedLengthString(64)
        Dim cfControllerName As New FixedLengthString(64)
        Dim cfDeviceName As New FixedLengthString(64)
        Dim cfPlcName As New FixedLengthString(64)
        '判断CF卡的剩余容量
        Dim iFreeSpase As Integer
        '用于存储CF卡的剩余容量大小
        Dim dbFreeSpace As Double
        Const lNumberParameter As Short = 1
        Dim astrMessageParameter(lNumberParameter - 1) As String

        '初期化
        lRet = -1

        '''-----------------------------------------------------------------------------

        '如果存在执行动作
        If m_cTransParm IsNot Nothing Then
            '''-----------------------------------------------------------------
            '''   転送データ書込みコマンド実行
            '''-----------------------------------------------------------------
            With m_cTransParm

                ' Only the return code is checked; a nonzero result stops the download before the
                ' card is touched.
                iRetCF = GetNodePropertyM(m_hProServerHandle, CType(.CsvFileNodeName, String), 3000, cfNodeName.Value, cfControllerName.Value, cfDeviceName.Value, cfPlcName.Value)

                If iRetCF <> 0 Then
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If

                '''-----------------------------------------------------------------
                iRetCF = EasyIsCFCardM(m_hProServerHandle, CType(.CsvFileNodeName, String))
                If iRetCF <> 0 Then
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If
                '''-----------------------------------------------------------------

                ''''' 既存ファイル削除
                '删除原先的文件
                Call EasyFileDeleteInCfCard(CType(.CsvFileNodeName, String), constCsvFolder, cRecipe.toTextFile)

                ''''' 空き容量取得
                '获取可利用空间
                iRetCF = EasyGetCfFreeSpaceM(m_hProServerHandle, CType(.CsvFileNodeName, String), iFreeSpase)
                If iRetCF <> 0 Then
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If

                '创建一个新的文件
                Dim outSRecipe As Integer
                outSRecipe = FreeFile()
                ' The temp name follows the image pattern, e.g. "C:\Tmp\" & "Act1" & "_" & "r.csv"
                ' gives "C:\Tmp\Act1_r.csv", so TempFolderName needs a trailing separator.
                tempFileName = m_strTempFolderName & m_strActionName & "_" & cRecipe.toTextFile
                FileOpen(outSRecipe, tempFileName, OpenMode.Binary, OpenAccess.Write)
                FilePut(outSRecipe, cRecipe.fromTextFile)
                FileClose(outSRecipe)


                ''''' ファイルサイズチェック
                iRevSize = FileLen(tempFileName)

                ' Reads the signed free-space value as unsigned, as in DownloadImageFile: a value
                ' of -2147483648 (top bit only) becomes 2147483648.
                dbFreeSpace = (iFreeSpase And &H7FFFFFFF)
                If (iFreeSpase And &H80000000) Then
                    dbFreeSpace = 2 ^ 31 + dbFreeSpace
                End If

                ' An oversized file is deleted locally and reported with the fixed error code, and
                ' nothing is written to the card.
                If iRevSize > dbFreeSpace Then
                    Kill(tempFileName)
                    iRetCF = -1062205950
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If


                ''''' ファイル書込み
                '将新的文件写入数据存储器中
                Dim strBuf As IntPtr
                ' The ANSI copy of the path exists only for the duration of the write call.
                strBuf = StringToHGlobalAnsi(tempFileName)
                iRetCF = EasyFileWriteInCfCard(CType(.CsvFileNodeName, String), strBuf, constCsvFolder, cRecipe.toTextFile)
                FreeHGlobal(strBuf)
                ' The temp file is deleted whether or not the card write succeeded.
                If Not IsNothing(Dir(tempFileName)) Then
                    Kill(tempFileName)
                End If

                '''-----------------------------------------------------------------------------
                If iRetCF <> 0 Then
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If

            End With

        End If

        '''-----------------------------------------------------------------------------
        DownloadCsvFile = 0
        Exit Function
        '''-----------------------------------------------------------------------------
ERROR_PROC:

        ''''' エラー番号を保持
        SetLastError(iRetCF, astrMessageParameter)

        DownloadCsvFile = lRet

    End Function

    ''' <summary>
    ''' Writes each recipe item value to consecutive offsets from RecipeDeviceAddress, one value per
    ''' call, and stops after RecipeDataSize items. The first failed call ends the transfer, and
    ''' values already written stay written.
    ''' </summary>
    Private Function TransferRecipeParameter(ByRef cRecipe As clsR_MultiRecipe) As Integer
        Dim lRet As Integer
        Dim iRetCF As Integer
        Const lNumberParameter As Short = 1
        Dim astrMessageParameter(lNumberParameter - 1) As String
        Dim i As Short
        Dim cfNodeName As New FixedLengthString(64)
        Dim cfControllerName As New FixedLengthString(64)
        Dim cfDeviceName As New FixedLengthString(64)
        Dim cfPlcName As New FixedLengthString(64)
        Dim values() As Object
        Dim objectName As FixedLengthString = New FixedLengthString(257)
        lRet = -1


        If m_cTransParm IsNot Nothing Then

            With m_cTransParm

                iRetCF = GetNodePropertyM(m_hProServerHandle, CType(.RecipeNodeName, String), 3000, cfNodeName.Value, cfControllerName.Value, cfDeviceName.Value, cfPlcName.Value)

                If iRetCF <> 0 Then
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If

                ' Items are numbered from 1 in clsR_MultiRecipe and from 0 here. For example, with
                ' RecipeItemCount 3, values(0) to values(2) receive items 1 to 3. A count of 0
                ' gives an empty array, so nothing is written and the function returns 0.
                ReDim values(cRecipe.RecipeItemCount - 1)

                For i = 0 To CType(cRecipe.RecipeItemCount - 1, Short)
                    values(i) = cRecipe.RecipeItemValue(CType(i + 1, Short))
                Next

                '''-----------------------------------------------------------------
                '''   データ転送セット                        
                '''-----------------------------------------------------------------
                For i = 0 To CType(cRecipe.RecipeItemCount - 1, Short)
                    ' RecipeDataSize caps the count. With 10 items and RecipeDataSize 4, only
                    ' offsets 0 to 3 are written.
                    If i > .RecipeDataSize - 1 Then
                        Exit For
                    End If
                    ' Null database values are skipped, so the device at that offset keeps its
                    ' previous content while the offset still advances.
                    If (IsDBNull(values(i)) <> True) Then
                        ' Converts the base address plus offset i into the device name for that
                        ' item, placing it in objectName's 257-character buffer. The numeric form
                        ' of RecipeDataType is used.
                        iRetCF = ChgSymbolToDevName(CType(.RecipeNodeName & "." & .RecipeMachineName, String), CType(.RecipeDeviceAddress, String), objectName.Value, i, DataTypeDBStringToNum(CType(.RecipeDataType, String)))
                        If iRetCF <> 0 Then
                            astrMessageParameter(0) = ""
                            GoTo ERROR_PROC
                        End If

                        ' The device name is re-encoded through GetObjectName and written with a
                        ' count of 1, using the same converted data type as the name lookup.
                        iRetCF = WriteDeviceVariantDM(m_hProServerHandle, CType(.RecipeNodeName & "." & .RecipeMachineName, String), GetObjectName(objectName.Value), values(i), 1, DataTypeDBStringToNum(CType(.RecipeDataType, String)))
                        If iRetCF <> 0 Then
                            astrMessageParameter(0) = ""
                            GoTo ERROR_PROC
                        End If
                    End If

                Next

            End With

        End If


        '''-----------------------------------------------------------------------------

        TransferRecipeParameter = 0

        Exit Function


        '''-----------------------------------------------------------------------------
ERROR_PROC:

        ''''' エラー番号を保持

        SetLastError(iRetCF, astrMessageParameter)
        ''''' エラー終了

        TransferRecipeParameter = lRet

    End Function

    ''' <summary>
    ''' Returns the string built by GetStringtoBytes from the Shift_JIS bytes of the device name.
    ''' That string is what the device write call receives.
    ''' </summary>
    Private Function GetObjectName(ByRef iUnicodeString As String) As String
        Dim bb() As Byte
        bb = System.Text.Encoding.Unicode.GetBytes(iUnicodeString)

        ''UNICODE -> JIS

        bb = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(iUnicodeString)

        GetObjectName = GetStringtoBytes(bb)
        bb = Nothing

    End Function

    ''' <summary>
    ''' Writes the recipe's Title to TitleDeviceAddress in a single call. It passes TitleDataSize as
    ''' the count and the fixed type code 12, unlike the parameter path, which converts a configured
    ''' type.
    ''' </summary>
    Private Function TransferRecipeTitle(ByRef cRecipe As clsR_MultiRecipe) As Integer
        Dim lRet As Integer
        Dim iRetCF As Integer
        Const lNumberParameter As Short = 1
        Dim astrMessageParameter(lNumberParameter - 1) As String
        Dim cfNodeName As New FixedLengthString(64)
        Dim cfControllerName As New FixedLengthString(64)
        Dim cfDeviceName As New FixedLengthString(64)
        Dim cfPlcName As New FixedLengthString(64)
        lRet = -1

        If m_cTransParm IsNot Nothing Then

            With m_cTransParm

                ' The node lookup must succeed before the write; only its return code is used.
                iRetCF = GetNodePropertyM(m_hProServerHandle, CType(.TitleNodeName, String), 3000, cfNodeName.Value, cfControllerName.Value, cfDeviceName.Value, cfPlcName.Value)

                If iRetCF <> 0 Then
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If

                '''-----------------------------------------------------------------
                ''''' データ転送セット

                iRetCF = WriteDeviceVariantDM(m_hProServerHandle, CType(.TitleNodeName & "." & .TitleMachineName, String), CType(.TitleDeviceAddress, String), cRecipe.Title, CType(.TitleDataSize, Short), 12)
                If iRetCF <> 0 Then
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If

                '''-----------------------------------------------------------------
            End With

        End If

        '''-----------------------------------------------------------------------------

        TransferRecipeTitle = 0

        Exit Function

        '''-----------------------------------------------------------------------------
ERROR_PROC:

        ''''' エラー番号を保持
        SetLastError(iRetCF, astrMessageParameter)
        TransferRecipeTitle = lRet
    End Function

    ''' <summary>
    ''' Looks up the recipe by the RecipeID stored in the settings, retrying both the open and the
    ''' read. The loop runs RetryCount + 1 times and stops at the first success; for example,
    ''' RetryCount 2 gives up to three attempts. Each attempt opens and closes its own connection.
    ''' </summary>
    Private Function LoadParameterFixedSearch(ByRef clsMultiRecipe As clsR_MultiRecipe) As Integer
        On Error GoTo ERROR_HANDLER
        Dim lRet As Integer
        Dim lngErrorNumber As Integer
        Dim lretry As Short
        Dim iRetCF As Short
        Const lNumberParameter As Short = 2
        Dim astrMessageParameter(lNumberParameter - 1) As String

        lRet = -1

        If m_cTransParm IsNot Nothing Then
            With m_cTransParm

                For lretry = 0 To m_intRetryCount
                    ''データベースオープン
                    iRetCF = DbOpen()
                    If iRetCF = 0 Then
                        ''データの取得
                        iRetCF = LoadRecipeParameter(CType(.RecipeTableName, String), CType(.RecipeID, Integer), clsMultiRecipe)
                        DbClose()
                    End If
                    If iRetCF = 0 Then
                        Exit For
                    End If
                Next lretry

                ' After the last failed attempt, the stored error and its parameters are fetched,
                ' then stored again through ERROR_PROC before -1 is returned.
                If iRetCF <> 0 Then
                    ''DBエラーの場合
                    GetLastError(lngErrorNumber, astrMessageParameter)
                    GoTo ERROR_PROC
                End If
            End With

            Return 0 ''正常終了
        End If
        Return lRet

ERROR_PROC:
        SetLastError(lngErrorNumber, astrMessageParameter)
        Return lRet

' Runtime errors close the connection and are raised again with only their number, as in
' InitRecipeAction.
ERROR_HANDLER:
        ''エラーへの対応
        Dim errno As Object = Err.Number
        DbClose()
        Err.Clear()
        Err.Raise(errno)
        Return lRet

    End Function

    ''' <summary>
    ''' Reads the current index value from the index device, then looks up the recipe with it, using
    ''' the same retry loop as LoadParameterFixedSearch. The device is read once, before the loop,
    ''' so every attempt uses the same value.
    ''' </summary>
    Private Function LoadParameterIndexSearch(ByRef clsMultiRecipe As clsR_MultiRecipe) As Integer
        Dim lRet As Integer
        Dim lretry As Short
        Dim iRetCF As Integer
        Dim iRetDb As Short
        Dim strObjectName As Object
        Dim iRevNumerical As Object
        Dim cfNodeName As New FixedLengthString(64)
        Dim cfControllerName As New FixedLengthString(64)
        Dim cfDeviceName As New FixedLengthString(64)
        Dim cfPlcName As New FixedLengthString(64)

        On Error GoTo ERROR_HANDLER

        lRet = -1

        Const lNumberParameter As Short = 1
        Dim astrMessageParameter(lNumberParameter - 1) As String

        strObjectName = New Object()

        If m_cTransParm IsNot Nothing Then
            With m_cTransParm

                iRetCF = GetNodePropertyM(m_hProServerHandle, CType(.IndexNodeName, String), 3000, cfNodeName.Value, cfControllerName.Value, cfDeviceName.Value, cfPlcName.Value)

                If iRetCF <> 0 Then
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If

                Dim pVariant As IntPtr = AllocHGlobal(24) ' a VARIANT read through NativeVariant (VT_ARRAY on Mono)
                iRetCF = ReadDeviceVariantDM(m_hProServerHandle, CType(.IndexNodeName & "." & .IndexMachineName, String), CType(.IndexDeviceAddress, String), pVariant, CType(.IndexDataSize, Short), DataTypeDBStringToNum(CType(.IndexDataType, String)))
                ' The native VARIANT is turned into a managed object only when the read succeeded.
                ' The buffer is freed on both paths before the result is checked.
                If iRetCF = 0 Then strObjectName = NativeVariant.GetObjectForNativeVariant(pVariant)
                FreeHGlobal(pVariant)
                If iRetCF <> 0 Then
                    astrMessageParameter(0) = ""
                    GoTo ERROR_PROC
                End If

                ' A string result is cut at its first null character and used as an index text,
                ' which LoadRecipeParameter treats as a SerchIndex lookup. Any other result is
                ' indexed as an array and its last element is used; for example, {0, 0, 42} gives
                ' 42, which takes the ID branch.
                If VarType(strObjectName) = VariantType.String Then
                    iRevNumerical = TrimNull(CType(strObjectName, String))
                Else
                    iRevNumerical = strObjectName(UBound(strObjectName))
                End If


                For lretry = 0 To m_intRetryCount

                    ''データベースオープン
                    iRetDb = DbOpen()
                    If iRetDb = 0 Then

                        ''データの取得
                        iRetDb = LoadRecipeParameter(.RecipeTableName, iRevNumerical, clsMultiRecipe)

                        DbClose()
                    End If
                    If iRetDb = 0 Then
                        Exit For
                    End If
                Next lretry

                ' The stored error number is read into iRetCF so that ERROR_PROC can store it
                ' again with its message parameters.
                If iRetDb <> 0 Then
                    ''DBエラーの場合
                    GetLastError(iRetCF, astrMessageParameter)
                    GoTo ERROR_PROC
                End If

            End With
            Return 0 ''正常終了
        End If
        Return lRet

ERROR_PROC:
        SetLastError(iRetCF, astrMessageParameter)
        Return lRet

ERROR_HANDLER:
        ''エラーへの対応
        Dim errno As Object = Err.Number
        DbClose()
        Err.Clear()
        Err.Raise(errno)
        Return lRet

    End Function

    ''' <summary>
    ''' Returns the text before the first null character. For example, "AB" &amp; vbNullChar &amp;
    ''' "C" gives "AB", a leading null gives "", and text with no null is returned unchanged.
    ''' </summary>
    Private Function TrimNull(ByRef Data As String) As String
        Dim intPos As Short

        intPos = InStr(1, Data, vbNullChar)

        If (intPos > 0) Then
            TrimNull = Left(Data, intPos - 1)
            Exit Function
        End If

        TrimNull = Data
    End Function
    ''' <summary>
    ''' Server name passed to modDbAccess.DbOpen on every open.
    ''' </summary>
    Public Property SQLServerName() As String
        Get

            SQLServerName = m_strSQLServerName

        End Get
        Set(ByVal Value As String)

            m_strSQLServerName = Value

        End Set
    End Property

    ''' <summary>
    ''' True selects Windows authentication. The user name and password are passed to DbOpen either
    ''' way.
    ''' </summary>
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

    ''' <summary>
    ''' Connection timeout in seconds, given to DbOpen.
    ''' </summary>
    Public Property ConnectionTime() As Integer
        Get

            ConnectionTime = m_lngConnectionTime

        End Get
        Set(ByVal Value As Integer)

            m_lngConnectionTime = Value

        End Set
    End Property

    ''' <summary>
    ''' The lookup loops run from 0 to this value, so 0 means one attempt and 2 means up to three.
    ''' </summary>
    Public Property RetryCount() As Short
        Get

            RetryCount = m_intRetryCount

        End Get
        Set(ByVal Value As Short)

            m_intRetryCount = Value

        End Set
    End Property

    ''' <summary>
    ''' Selects the settings row that LoadTransferParameter reads and SaveTransferParameter writes.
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
    ''' Name of the settings table. The recipe table name itself comes from the settings row.
    ''' </summary>
    Public Property DBTableName() As String
        Get

            DBTableName = m_strDBTableName

        End Get
        Set(ByVal Value As String)

            m_strDBTableName = Value

        End Set
    End Property

    ''' <summary>
    ''' Prefix for local temp files. Because it is joined by plain concatenation, it needs a
    ''' trailing path separator.
    ''' </summary>
    Friend Property TempFolderName() As String
        Get

            TempFolderName = m_strTempFolderName

        End Get
        Set(ByVal Value As String)

            m_strTempFolderName = Value

        End Set
    End Property

    ''' <summary>
    ''' Appended to API_NAME as the log source, and placed in temp file names before the recipe's
    ''' file name.
    ''' </summary>
    Public Property ActionName() As String
        Get

            ActionName = m_strActionName

        End Get
        Set(ByVal Value As String)

            m_strActionName = Value

        End Set
    End Property

    ''' <summary>
    ''' Passed to every SQL call made by this class, including the open.
    ''' </summary>
    Public Property SQLTimeout() As Integer
        Get

            SQLTimeout = m_lngSQLTimeout

        End Get
        Set(ByVal Value As Integer)

            m_lngSQLTimeout = Value

        End Set
    End Property

End Class
