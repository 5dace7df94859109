' Holds database connection settings and one action's identity, and uses them to load and save
' that action's cache settings and tag lists, and to run one data collection cycle for its tags.
' Table helper objects share the connection that modDbAccess owns, so the properties must be set
' and DbOpen called before any Load, Save or Clear method. A cycle runs in order:
' AppendQueuingRecord queues one device read per tag into unmanaged buffers; ProcessReadAction
' executes the queue and copies values into the tags; ProcessDataConversion converts them;
' SaveProcessData stores them and writes device values back. FreeHGlobal releases the buffers
' afterwards. Every tag array is read from index 1, and index 0 is a placeholder.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class clsDBAccessDataCollection
	
    ''' <summary>
    ''' Prefix for the source text of every error and event message, followed by the action name,
    ''' e.g. "ProProcess:" &amp; m_strActionName.
    ''' </summary>
    Private Const API_NAME As String = "ProProcess:"
    Private Const EVENT_LOG_OFFSET_ID As Short = 1001
	''' <summary>
	''' Resource string IDs passed to VB6.LoadResString to get the event log text for each cache
	''' step and for a successful device write-back.
	''' </summary>
	Private Const CACHE_CREATE_EVE As Short = 1001
	Private Const CACHE_DELETE_EVE As Integer = 1002
	Private Const CACHE_RECORD_EVE As Integer = 1003
	Private Const CACHE_START_EVE As Integer = 1004
	Private Const CACHE_STOP_EVE As Integer = 1005
	Private Const LIMIT_CTRL_ANN_EVE As Integer = 1006
	
	'*** XML:ProProcess.xml DB Define Label ***
	'** T_TagName **
	Private Const constTagLabel As String = "TagName" 'タグ名
	Private Const constDescLabel As String = "Description" 'タグ説明
	Private Const constTypeLabel As String = "Type" 'タグ定義名
	'** T_ProcessData **
	Private Const constActionLabel As String = "ActionID" '動作Id
	Private Const constNodeNameLabel As String = "StationName" 'ステーション名
	Private Const constMachineNameLabel As String = "EquipmentName" '装置名
	Private Const constDevAddressLabel As String = "DeviceAddress" 'デバイスアドレス
	Private Const constDataTypeLabel As String = "DataType" 'データタイプ
	Private Const constDataSizeLabel As String = "Count" 'データサイズ
	''' <summary>
	''' The stored table unit is one letter; for "S" it is joined with the TableName column (see
	''' LoadCacheParameter).
	''' </summary>
	Private Const constTableUnit As String = "TableUnit" 'テーブル分割数単位
	Private Const constCacheEnable As String = "Cache" 'キャッシュイネーブルタグ
	Private Const constPollingCycle As String = "CachePolling" 'ポーリング周期
	Private Const constTableUnitTableName As String = "TableName" 'テーブルユニットテーブル名
	
	'---

    Private m_strSQLServerName As String 'SQLサーバ名
    Private m_bAttestation As Boolean 'セキュリティ
    Private m_strUserName As String 'ユーザID
    Private m_strPassword As String 'パスワード
    Private m_strDatabaseName As String 'データベース名
    Private m_lngConnectionTime As Integer 'コネクションタイムアウト
	''' <summary>
	''' SaveProcessData loops from 0 to this value, so it makes RetryCount + 1 attempts in total.
	''' </summary>
	Private m_intRetryCount As Short ' Retry回数（デフォルト 1)
	Private m_lngSQLTimeout As Integer 'SQLタイムアウト
	
	Private m_strActionID As String 'データ動作ID
	Private m_strDBTableName As String 'データベースのテーブル名
	Private m_strTempFolderName As String 'テンポラリデータファイル出力名
	Private m_strActionName As String '収集処理（動作名）
	Private m_bCacheEnable As Boolean 'キャッシュイネーブル
	Private m_strTableUnit As String 'テーブルユニット
	
	''' <summary>
	''' Set once at the start of ProcessReadAction and stamped on the stored data by
	''' SaveProcessData, so every tag in a cycle shares one time.
	''' </summary>
	Private m_dDataCollectionTime As Date 'データ収集時間
	''' <summary>
	''' Managed copies of the read values, indexed like the tag array (1..UBound), with slot 0
	''' unused.
	''' </summary>
	Private m_vntRawData() As Object 'キャッシュ領域によるデータ格納域
    ''' <summary>
    ''' One unmanaged block per tag, indexed like the tag array, allocated in AppendQueuingRecord,
    ''' filled by the queued reads and released by FreeHGlobal.
    ''' </summary>
    Public ptr_m_vntRawData() As IntPtr 'キャッシュ領域によるデータ格納域
    ''' <summary>
    ''' Owns the open connection; each table helper below borrows it through its Con property.
    ''' </summary>
    Dim modDbAccess As New modDbAccess

    ''' <summary>
    ''' Opens the connection from the stored properties and returns 0 on success or -1 on any
    ''' nonzero result; the error text from the open call is not passed back.
    ''' </summary>
    Public Function DbOpen() As Short
        Dim error_number As Short 'データベースオープン状態
        Dim strLastError As String = "" '最後のエラー
        DbOpen = -1
        ' Closing first means repeated calls (ProcessDataConversion and SaveProcessData both call
        ' this) reuse one connection slot rather than leaving an earlier one open.
        Call DbClose()
        error_number = modDbAccess.DbOpen(m_strSQLServerName, m_bAttestation, m_strUserName, m_strPassword, m_strDatabaseName, m_lngConnectionTime, strLastError, m_lngSQLTimeout)
        If error_number <> 0 Then
        Else
            DbOpen = 0
        End If
    End Function

    Public Sub DbClose()
        Call modDbAccess.DbClose()
    End Sub

    ''' <summary>
    ''' Always replaces cCacheManagement with a new object, so the caller gets defaults ("D", 1000,
    ''' False) when the read fails (returns -1) or finds no row (returns 0).
    ''' </summary>
    Public Function LoadCacheParameter(ByRef cCacheManagement As clsCacheManagement) As Short
        Dim error_number As Short 'エラーコード保持
        Dim lngCount As Integer
        Dim strUnitFinal As String 'テーブルユニットファイナル
        Dim strTableUnit As String 'テーブルユニット
        Dim strTableName As String 'テーブルユニットテーブル名

        Dim tableAction As New clsA_Table
        Dim strLastError As String = "" 'ラストエラー保持
        LoadCacheParameter = -1
        cCacheManagement = New clsCacheManagement
        tableAction.Con = modDbAccess.Con
        tableAction.TableName = m_strDBTableName
        error_number = tableAction.DbActionRead(m_strActionID, strLastError, m_lngSQLTimeout)
        ' A failed read still leaves the defaults in place, but the result stays -1.
        If error_number = -1 Then
            cCacheManagement.TableUnit = "D"
            cCacheManagement.PollingCycle = 1000
            cCacheManagement.CacheEnable = False
            Exit Function
        End If
        ' Only row 0 is used; any further rows for this action are ignored.
        lngCount = tableAction.ReadCount
        If lngCount = 0 Then
            cCacheManagement.TableUnit = "D"
            cCacheManagement.PollingCycle = 1000
            cCacheManagement.CacheEnable = False

            LoadCacheParameter = 0
            Exit Function
        End If


        '取得したデータをセット
        strTableUnit = tableAction.ReadValue(0, constTableUnit) '"D"/"W"/"M"/"Y"/"S"
        strTableName = tableAction.ReadValue(0, constTableUnitTableName)

        ' The "S" unit carries a table name, e.g. unit "S" and name "T1" give "S.T1";
        ' SaveCacheParameter splits that form back into two columns.
        If strTableUnit = "S" Then
            strUnitFinal = strTableUnit & "." & strTableName
        Else
            strUnitFinal = strTableUnit
        End If
        cCacheManagement.TableUnit = strUnitFinal
        ' Option Strict Off lets the column values convert implicitly to the Boolean and numeric
        ' properties.
        cCacheManagement.CacheEnable = tableAction.ReadValue(0, constCacheEnable)
        cCacheManagement.PollingCycle = tableAction.ReadValue(0, constPollingCycle)

        'データベースクロース
        tableAction.DbActionClose()

        LoadCacheParameter = 0
    End Function

    ''' <summary>
    ''' Reads the tag rows stored for m_strActionID and returns them in slots 1..n, with slot 0
    ''' empty. On a read error (-1) or no rows (0) the caller gets a one-element array holding
    ''' Nothing, so UBound is 0 and loops from 1 do nothing.
    ''' </summary>
    Public Function LoadProcessTagParameter(ByRef cTagManagement() As clsTagManagement) As Short
        Dim error_number As Short 'エラーコード保持
        Dim lngCount As Integer
        Dim i As Integer 'タグ数
        Dim tableAction As New clsA_Table '動作テーブルオブジェクト
        Dim strLastError As String 'ラストエラー保持
        strLastError = ""
        LoadProcessTagParameter = -1

        Dim cTagParamBuff(0) As clsTagManagement

        cTagParamBuff(0) = New clsTagManagement
        tableAction.Con = modDbAccess.Con
        tableAction.TableName = m_strDBTableName
        error_number = tableAction.DbActionRead(m_strActionID, strLastError, m_lngSQLTimeout)
        If error_number = -1 Then
            ReDim cTagManagement(0)
            cTagManagement(0) = Nothing
            Exit Function
        End If
        lngCount = tableAction.ReadCount
        If lngCount = 0 Then
            ReDim cTagManagement(0)
            cTagManagement(0) = Nothing
            LoadProcessTagParameter = 0
            Exit Function
        End If


        ' ReDim without Preserve drops the object made above, so slot 0 of the result is Nothing.
        ReDim cTagParamBuff(lngCount)

        '取得したデータをセット
        For i = 1 To lngCount
            cTagParamBuff(i) = New clsTagManagement

            ' Row i - 1 goes to slot i; e.g. 3 rows fill slots 1 to 3.
            cTagParamBuff(i).TagName = tableAction.ReadValue(i - 1, constTagLabel)
            cTagParamBuff(i).NodeName = tableAction.ReadValue(i - 1, constNodeNameLabel)
            cTagParamBuff(i).MachineName = tableAction.ReadValue(i - 1, constMachineNameLabel)
            cTagParamBuff(i).DeviceAddress = tableAction.ReadValue(i - 1, constDevAddressLabel)
            cTagParamBuff(i).DataType = tableAction.ReadValue(i - 1, constDataTypeLabel)
            cTagParamBuff(i).DataSize = tableAction.ReadValue(i - 1, constDataSizeLabel)
        Next i

        'データベースクロース
        tableAction.DbActionClose()

        ' The result is a copy of the buffer, so the caller's array is independent of the local
        ' one.
        cTagManagement = VB6.CopyArray(cTagParamBuff)

        LoadProcessTagParameter = 0

    End Function

    ''' <summary>
    ''' Reads the whole tag name table, not filtered by action, through the helper's default
    ''' indexer. Unlike LoadProcessTagParameter, on failure (-1) or no rows (0) slot 0 holds a new,
    ''' empty clsTagManagement rather than Nothing.
    ''' </summary>
    Public Function LoadTagParameter(ByRef cTagManagement() As clsTagManagement) As Short 'cac03961.cls・・・タグパラメータ読み込みメソッド
        Dim error_number As Short 'エラーコード保持
        Dim lngCount As Integer
        Dim i As Integer 'タグ数

        Dim tableAction As New clsT_TagName '動作テーブルオブジェクト
        Dim strLastError As String 'ラストエラー保持
        strLastError = ""
        LoadTagParameter = -1

        Dim cTagParamBuff(0) As clsTagManagement

        cTagParamBuff(0) = New clsTagManagement
        tableAction.Con = modDbAccess.Con
        error_number = tableAction.DbTagRead(strLastError, m_lngSQLTimeout)
        If error_number = -1 Then
            cTagManagement = VB6.CopyArray(cTagParamBuff)
            Exit Function
        End If
        lngCount = tableAction.ReadCount
        If lngCount = 0 Then
            cTagManagement = VB6.CopyArray(cTagParamBuff)
            LoadTagParameter = 0
            Exit Function
        End If


        ReDim cTagParamBuff(lngCount)

        '取得したデータをセット
        For i = 1 To lngCount
            cTagParamBuff(i) = New clsTagManagement

            cTagParamBuff(i).TagName = tableAction(i - 1, constTagLabel)
            ' A DBNull description becomes Nothing; IIf evaluates both branches, so the column is
            ' read twice either way.
            cTagParamBuff(i).TagDescription = IIf((IsDBNull(tableAction(i - 1, constDescLabel))), Nothing, tableAction(i - 1, constDescLabel))
            cTagParamBuff(i).TagType = tableAction(i - 1, constTypeLabel)
            
        Next i

        'データベースクロース
        tableAction.DbTagClose()

        cTagManagement = VB6.CopyArray(cTagParamBuff)

        LoadTagParameter = 0

    End Function

    ''' <summary>
    ''' Deletes every row of m_strDBTableName whose ActionID matches and maps the result to -1 or 0.
    ''' </summary>
    Public Function ClearProcessTagParameter() As Short
        Dim tableAction As New clsA_Table
        Dim strLastError As String = ""
        tableAction.Con = modDbAccess.Con
        tableAction.TableName = m_strDBTableName
        tableAction.Field(constActionLabel, True) = m_strActionID
        ' -2 (no rows yet) is not an error.
        ClearProcessTagParameter = IIf(tableAction.DbDelete(strLastError, m_lngSQLTimeout) = -1, -1, 0)
    End Function

    ''' <summary>
    ''' Writes slots 1..UBound as one row each, keyed by action and tag name, and returns -1 at the
    ''' first failed write. Rows written before that failure stay written. An array with UBound 0
    ''' writes nothing and returns 0.
    ''' </summary>
    Public Function SaveProcessTagParameter(ByRef cTagManagement() As clsTagManagement) As Short
        Dim tableAction As New clsA_Table
        Dim strLastError As String = ""
        Dim i As Integer
        SaveProcessTagParameter = -1
        tableAction.Con = modDbAccess.Con
        tableAction.TableName = m_strDBTableName
        For i = 1 To UBound(cTagManagement)
            ' Clears the field values left from the previous row, so no column carries over to the
            ' next tag.
            tableAction.FieldClear()
            tableAction.Field(constActionLabel, True) = m_strActionID
            tableAction.Field(constTagLabel, True) = cTagManagement(i).TagName
            tableAction.Field(constNodeNameLabel, False) = cTagManagement(i).NodeName
            tableAction.Field(constMachineNameLabel, False) = cTagManagement(i).MachineName
            tableAction.Field(constDevAddressLabel, False) = cTagManagement(i).DeviceAddress
            ' The display form of the data type is converted to its stored string before writing.
            tableAction.Field(constDataTypeLabel, False) = DataTypeDispStringToDBString(cTagManagement(i).DataType)
            tableAction.Field(constDataSizeLabel, False) = CInt(cTagManagement(i).DataSize)
            If tableAction.DbUpdateInsert(strLastError, m_lngSQLTimeout) = -1 Then Exit Function
        Next i
        SaveProcessTagParameter = 0
    End Function

    ''' <summary>
    ''' Stores the cache settings as one row for this action, splitting a combined unit such as
    ''' "S.T1" back into unit and table name.
    ''' </summary>
    Public Function SaveCacheParameter(ByVal cCacheManagement As clsCacheManagement) As Short
        Dim tableAction As New clsA_Table
        Dim strLastError As String = ""
        ' Appending "" turns a Nothing unit into an empty string before Split. The limit of 2
        ' means "S.a.b" gives ("S", "a.b") and "D" gives ("D").
        Dim strUnit() As String = Split(cCacheManagement.TableUnit & "", ".", 2)
        tableAction.Con = modDbAccess.Con
        tableAction.TableName = m_strDBTableName
        tableAction.Field(constActionLabel, True) = m_strActionID
        tableAction.Field(constTableUnit, False) = strUnit(0)
        ' UBound is 0 or 1 because of the split limit, so the table name is element 1 when present
        ' and "" otherwise.
        tableAction.Field(constTableUnitTableName, False) = IIf(UBound(strUnit) > 0, strUnit(UBound(strUnit)), "")
        tableAction.Field(constCacheEnable, False) = cCacheManagement.CacheEnable
        tableAction.Field(constPollingCycle, False) = cCacheManagement.PollingCycle
        SaveCacheParameter = IIf(tableAction.DbUpdateInsert(strLastError, m_lngSQLTimeout) = -1, -1, 0)
    End Function

    ''' <summary>
    ''' Starts a read queue on the handle, then for each tag allocates an unmanaged buffer and
    ''' queues one read into it. The read is cache based or direct, chosen by CacheEnable. Returns
    ''' -1 only when the queue cannot start; the results of the individual queue calls are not
    ''' checked here.
    ''' </summary>
    Public Function AppendQueuingRecord(ByVal hProServerHandle As Integer, ByVal CacheEnable As Boolean, ByRef cTag() As clsTagManagement) As Short
        Dim result As Integer 'キュー投入結果
        Dim i As Short 'タグ数
        Dim strReserved(0) As String '予約キー(未使用)

        AppendQueuingRecord = -1
        '----- 読み込み用キューの初期化 -----
        result = BeginQueuingReadM(hProServerHandle)
        ' Any nonzero result is a failure; it is stored with SetLastError for the caller, and
        ' nothing is allocated.
        If result Then
            Call SetLastError(result, strReserved)
            Exit Function
        End If
        '----- データ格納領域の準備 -----
        If UBound(cTag) Then
            ' Both arrays are sized to the tag array so that tag i, managed value i and buffer i
            ' share one index.
            ReDim m_vntRawData(UBound(cTag))
            ReDim ptr_m_vntRawData(UBound(cTag))
            For i = 1 To UBound(cTag)
                m_vntRawData(i) = New Object
                ' The buffer must outlive this call because the queued read writes into it later,
                ' during ExecuteQueuingAccessM in ProcessReadAction.
                ptr_m_vntRawData(i) = System.Runtime.InteropServices.Marshal.AllocHGlobal(24)
                ' Zeroes the first pointer-sized bytes of the block before any read fills it.
                System.Runtime.InteropServices.Marshal.WriteIntPtr(ptr_m_vntRawData(i), CType(0, IntPtr))
                If CacheEnable Then
                    ' The device is named station "." machine, e.g. NodeName "N1" and MachineName
                    ' "M1" give "N1.M1".
                    Call ReadDeviceVariantM(hProServerHandle, cTag(i).NodeName & "." & cTag(i).MachineName, cTag(i).DeviceAddress, ptr_m_vntRawData(i), CShort(cTag(i).DataSize), DataTypeDBStringToNum((cTag(i).DataType)))
                Else
                    Call ReadDeviceVariantDM(hProServerHandle, cTag(i).NodeName & "." & cTag(i).MachineName, cTag(i).DeviceAddress, ptr_m_vntRawData(i), CShort(cTag(i).DataSize), DataTypeDBStringToNum((cTag(i).DataType)))
                End If
            Next i
        End If
        AppendQueuingRecord = 0
    End Function

    ''' <summary>
    ''' Runs one collection cycle and returns the first nonzero status from reading, converting or
    ''' saving, or 0. Conversion and saving still run after read failures, so tags that did read are
    ''' stored. A runtime error is logged with its description rather than raised, and the result
    ''' keeps any status set before it.
    ''' </summary>
    Public Function ProcessReadAction(ByVal hProServerHandle As Integer, ByVal hProserverHandleWR As Integer, ByRef cTag() As clsTagManagement) As Integer
        '   機能      : ProcessReadActionメソッドは、動作定義に対するデータ収集を行います
        On Error GoTo ProcessReadAction_ERROR
        Dim status As Integer
        Dim m_intCnt As Integer
        Dim strReserved() As String '予約キー(未使用)
        ProcessReadAction = 0
        ' Taken before reading, so the stored time marks the start of the cycle.
        m_dDataCollectionTime = Now() '2004.8.10 [modify] データ収集時間処理ミス Chg
        ' A tag array with UBound 0 skips the whole cycle and returns 0.
        If UBound(cTag) Then
            '----- まとめ読み込み -----
            '2004.3.31 [modify] IsQueuingSuccess判定を全て完了後に行うように変更 Chg
            '2004.3.31 [add] データ読み込みを全て行なった後にProcessDataConversionを実施 Add
            '<データ読み込み>
            status = ExecuteQueuingAccessM(hProServerHandle)
            ' A nonzero status means at least one queued read may have failed, so each item is
            ' checked on its own.
            If status Then
                If ProcessReadAction = 0 Then
                    ProcessReadAction = status
                End If
                '2004.3.31 [modify] IsQueuingSuccess判定を全て完了後に行うように変更 Chg
                '----- ReadDeviceVariantM成功判定・値の格納 -----
                '<データ読み込み失敗時処理 ※値格納 & エラーメッセージ格納>
                For m_intCnt = 1 To UBound(cTag)
                    ' Queue items are zero-based in the order AppendQueuingRecord queued them, so
                    ' tag 1 is item 0.
                    status = IsQueuingAccessSucceededM(hProServerHandle, m_intCnt - 1)
                    If status Then
                        ' 実行結果がFALSEの場合
                        cTag(m_intCnt).RawData = Nothing
                        ReDim strReserved(0)
                        ' The device is named in the message, e.g. "N1.M1.D100".
                        strReserved(0) = cTag(m_intCnt).NodeName & "." & cTag(m_intCnt).MachineName & "." & cTag(m_intCnt).DeviceAddress
                        '▽----- エラーメッセージ編集処理 -----△
                        Call OutputErrorMessageEx(hProServerHandle, &HC0B00633, strReserved, API_NAME & m_strActionName)
                        If ProcessReadAction = 0 Then
                            ProcessReadAction = status
                        End If
                        '△-----------------------------------▲
                    Else
                        '<データ読み込み成功時処理 ※値格納>
                        m_vntRawData(m_intCnt) = NativeVariant.GetObjectForNativeVariant(ptr_m_vntRawData(m_intCnt))
                        cTag(m_intCnt).RawData = m_vntRawData(m_intCnt)
                    End If
                Next m_intCnt
            Else
                '<対象タグNo全てReadDeviceVariantM成功時処理>
                '----- 値格納 -----
                '<全てのタグが読み込み成功時処理 ※値格納>
                For m_intCnt = 1 To UBound(cTag)
                    m_vntRawData(m_intCnt) = NativeVariant.GetObjectForNativeVariant(ptr_m_vntRawData(m_intCnt))
                    cTag(m_intCnt).RawData = m_vntRawData(m_intCnt)
                Next m_intCnt
            End If
            '----- 型変換処理 -----
            status = ProcessDataConversion(hProServerHandle, cTag)
            If status Then
                If ProcessReadAction = 0 Then
                    ProcessReadAction = status 'データ変換処理にてエラーが発生した場合、処理結果を1度保持する
                End If
            End If
            ' Passes both handles: the first for messages, the second for device write-back.
            status = SaveProcessData(hProServerHandle, hProserverHandleWR, cTag)
            If status Then
                If ProcessReadAction = 0 Then
                    ProcessReadAction = status
                    Exit Function
                End If
            End If
        End If
        Exit Function

' Only this message is produced; the error is not raised again, so the caller sees only the return
' value.
ProcessReadAction_ERROR: 'エラー検出時の処理
        ReDim strReserved(0)
        strReserved(0) = Err.Description
        Call OutputErrorMessageEx(hProServerHandle, &HC0B00601, strReserved, API_NAME & ActionName) 'エラーメッセージ 表示
    End Function

    ''' <summary>
    ''' Opens its own connection, converts each tag's RawData into a Double or a String, and closes
    ''' the connection again. Failed tags are logged and given Nothing, and the first error code is
    ''' returned. A runtime error closes the connection and is raised again with the same number.
    ''' </summary>
    Public Function ProcessDataConversion(ByVal hProServerHandle As Integer, ByRef cTag() As clsTagManagement) As Integer
        '   機能      : ProcessDataConversionメソッドは、集録した収集値の型変換を行います
        Dim objDbProcessDataSave As New clsDbProcessDataSave
        Dim strStringValue As String = "" '変換済データ(PS_SDT_STRING)
        Dim dblValue As Double '変換済データ(PS_SDT_AFLOAT)
        Dim ErrorCode As Integer '関数結果
        Dim strReserved(0) As String '予約キー
        Dim strTagType As String = ""
        Dim m_intCnt As Short
        On Error GoTo ProcessDataConversion_ERROR
        ProcessDataConversion = 0
        ' The converter needs the open connection and is also handed modDbAccess.
        Call DbOpen()
        objDbProcessDataSave.Con = modDbAccess.Con
        For m_intCnt = 1 To UBound(cTag)
            ' Tags whose read failed reach here with RawData = Nothing and skip conversion.
            If IsNothing(cTag(m_intCnt).RawData) Then
                cTag(m_intCnt).ConvertValue = Nothing
            Else
                '<ReadDeviceVariantMの取得値の型判定>
                If cTag(m_intCnt).DataType = "String" Then
                    Dim tmp As String
                    'キャスト
                    tmp = CType(cTag(m_intCnt).RawData, String)
                    cTag(m_intCnt).RawData = TrimNull(CType(tmp, String))
                End If
                '<全タグの型変換処理 ※必要なタグのReadDeviceVariantM結果処理考慮なし>
                Select Case objDbProcessDataSave.ConvertValue((cTag(m_intCnt).TagName), (cTag(m_intCnt).DataType), (cTag(m_intCnt).RawData), dblValue, strStringValue, strTagType, modDbAccess)
                    Case 0 ' PS_SDT_AFLOAT
                        cTag(m_intCnt).ConvertValue = dblValue
                    Case 1 ' PS_SDT_STRING
                        cTag(m_intCnt).ConvertValue = strStringValue
                    Case Else 'その他　処理に失敗した場合
                        cTag(m_intCnt).ConvertValue = Nothing
                        '**処理失敗時処理**'
                        Call GetLastError(ErrorCode, strReserved)
                        '▽----- エラーメッセージ編集処理 -----△
                        Call OutputErrorMessageEx(hProServerHandle, ErrorCode, strReserved, API_NAME & ActionName)
                        If ProcessDataConversion = 0 Then
                            ProcessDataConversion = ErrorCode
                        End If
                        '△-----------------------------------▲
                End Select
            End If
        Next m_intCnt
        Call DbClose()
        Exit Function

ProcessDataConversion_ERROR: 'エラー検出時の処理
        ' The connection is closed before raising again, so a failure does not leave it open.
        Dim eErrNum As Object = Err.Number
        Call DbClose()
        Err.Clear()
        Err.Raise(eErrNum) ' エラーコードは保持される
    End Function

    ''' <summary>
    ''' Stores one cycle's data with retries: each attempt opens the database, sends the start
    ''' notice, writes the data, writes back any device values the save object lists, sends the end
    ''' notice and closes. Attempts run RetryCount + 1 times, e.g. RetryCount 1 allows two. It stops
    ''' after the first attempt whose open and write both return 0, or whose write returns below -5.
    ''' </summary>
    Public Function SaveProcessData(ByVal hProServerHandle As Integer, ByVal hProserverHandleWR As Integer, ByRef cTag() As clsTagManagement) As Integer
        '**** SaveProcessData:処理振り分け関数 Ver.1.0.0 ****
        '   機能      : データ格納関数
        '   返り値    :
        '         数値：エラーコード（処理が正常に終了した場合には、引数．エラーコード）
        '             成功："正の値(PS_NO_ERROR)" 、失敗："負値(error_number)"
        Dim objDbProcessDataSave As New clsDbProcessDataSave
        On Error GoTo SaveProcessData_ERROR
        Dim intCnt As Short '途中経過格納数
        Dim m_intCnt As Integer
        Dim m_intCnt2 As Integer
        Dim open_result As Short 'DBオープン結果
        Dim process_result As Short ' PS_DBStartProcess戻値
        Dim write_result As Short 'データ格納処理戻値
        Dim after_result As Short ' PS_DBEndProcess戻値
        Dim error_number As Integer '結果格納用
        Dim devList() As clsDeviceInfo '書き込みデバイスリスト
        Dim strReserved() As String
        Dim strLastError As String 'ラストエラー保持
        Dim eErrNum As Object
        SaveProcessData = 0
        strLastError = ""
        ReDim strReserved(0)
        For intCnt = 0 To m_intRetryCount
            '----- DBオープン -----
            open_result = DbOpen()
            '----- PS_DBのオープン成否されたか? -----
            If open_result = 0 Then
                '<オープン成功時処理>
                '----- 接続セット -----
                objDbProcessDataSave.Con = modDbAccess.Con
                '----- フィールド属性セット -----
                objDbProcessDataSave.ActionId = m_strActionID
                ' The table unit comes from this class's TableUnit property, not from the loaded
                ' cache settings.
                objDbProcessDataSave.TableUnit = m_strTableUnit
                objDbProcessDataSave.DateTime = m_dDataCollectionTime
                ' Hands the tag values to the save object before the write step reads them.
                Call objDbProcessDataSave.SetTagNameValue(cTag)
                '----- データ格納処理開始通知 PS_DBStartProcess -----
                On Error GoTo L0
                ' A negative result is logged; only -1 also skips the write and the end notice
                ' below, and other negative values still continue.
                process_result = modDbAccess.DbPreProcess(strLastError)
                If process_result < 0 Then
                    Call GetLastError(error_number, strReserved)
                    '▽----- エラーメッセージ編集処理 -----△
                    Call OutputErrorMessageEx(hProServerHandle, error_number, strReserved, API_NAME & ActionName)
                    If SaveProcessData = 0 Then
                        SaveProcessData = error_number
                    End If
                    '△-----------------------------------▲
                End If
                '----- 既に登録されていた場合には、処理を行わない -----
                If process_result <> -1 Then
                    '----- データ格納処理 -----
                    write_result = objDbProcessDataSave.ProcessDataWrite(strLastError, m_lngSQLTimeout)
                    ' Any nonzero result is a failure; the device write-back below still runs.
                    If write_result Then
                        Call GetLastError(error_number, strReserved)
                        '▽----- エラーメッセージ編集処理 -----△
                        Call OutputErrorMessageEx(hProServerHandle, error_number, strReserved, API_NAME & ActionName)
                        If SaveProcessData = 0 Then
                            SaveProcessData = error_number
                        End If
                        '△-----------------------------------▲
                    End If
                    '----- データ書き込み処理 -----
                    For m_intCnt = 1 To objDbProcessDataSave.WriteDeviceListCount
                        ' The default indexer returns the device list for index m_intCnt; each
                        ' list is read from index 1.
                        devList = objDbProcessDataSave(m_intCnt)
                        For m_intCnt2 = 1 To UBound(devList)
                            With devList(m_intCnt2)
                                ' Write-back goes through the second handle, hProserverHandleWR,
                                ' while messages still go through hProServerHandle; the value is
                                ' converted for its data type first.
                                error_number = WriteDeviceVariantDM(hProserverHandleWR, _
                                                                    .StationName & "." & _
                                                                    .EquipmentName, _
                                                                    .DeviceAddress, _
                                                                    ChangeData(.Value, .DataType), _
                                                                    .Count, _
                                                                    DataTypeDBStringToNum((.DataType)))
                                If error_number Then
                                    ReDim strReserved(0)
                                    strReserved(0) = .StationName & "." & _
                                                    .EquipmentName & "." & _
                                                    .DeviceAddress
                                    '▽----- エラーメッセージ編集処理 -----△
                                    Call OutputErrorMessageEx(hProServerHandle, &HC0B00634, strReserved, API_NAME & m_strActionName)
                                    ' Unlike the other steps, a failed device write always
                                    ' overwrites the result, even when an earlier error was kept.
                                    SaveProcessData = &HC0B00634
                                    '△-----------------------------------▲
                                Else
                                    'WriteDeviceVariantDMによる書き込み成功
                                    Call OutputEventMessage(API_NAME & m_strActionName, _
                                                    VB6.LoadResString(LIMIT_CTRL_ANN_EVE) & "(" & .StationName & "." & .EquipmentName & "." & .DeviceAddress & ")")
                                End If
                            End With
                        Next m_intCnt2
                    Next m_intCnt
                End If
                '----- データ格納処理終了通知 PS_DBEndProcess -----
                If process_result <> -1 Then
                    ' The end notice is sent only when the start notice did not return -1, so the
                    ' two calls stay paired.
                    after_result = modDbAccess.DbAfterProcess(strLastError, m_lngSQLTimeout)
                    If after_result Then
                        Call GetLastError(error_number, strReserved)
                        '▽----- エラーメッセージ編集処理 -----△
                        Call OutputErrorMessageEx(hProServerHandle, error_number, strReserved, API_NAME & m_strActionName)
                        If SaveProcessData = 0 Then
                            SaveProcessData = error_number
                        End If
                        '△-----------------------------------▲
                    End If
                End If
                ' Errors after this point go back to the outer handler, which only closes and
                ' raises again; the L0 handler covered the span between the notices.
                On Error GoTo SaveProcessData_ERROR
                '----- DBのクローズを行う -----
                Call DbClose()
            Else
                ' A failed open is reported only on the last attempt; earlier failures just retry.
                If intCnt = m_intRetryCount Then
                    '▽----- エラーメッセージ編集処理 -----△
                    Call GetLastError(error_number, strReserved)
                    Call OutputErrorMessageEx(hProServerHandle, error_number, strReserved, API_NAME & m_strActionName)
                    If SaveProcessData = 0 Then
                        SaveProcessData = error_number
                    End If
                    '△-----------------------------------▲
                End If
            End If
            ' And binds tighter than Or, so this reads (open_result = 0 And write_result = 0) Or
            ' write_result < -5. When the start notice returned -1 the write is skipped and
            ' write_result keeps its earlier value, which is 0 on the first attempt, so the loop
            ' ends.
            If open_result = 0 And write_result = 0 Or write_result < -5 Then
                'DBオープン成功かつデータ格納処理成功、または
                'データ格納処理の結果が-5未満の場合は終了
                Exit Function
            End If
        Next intCnt
        Exit Function
' Catches errors raised between the start and end notices. It still sends the end notice when the
' start did not return -1, then closes and raises the same error number.
L0:
        eErrNum = Err.Number
        If process_result <> -1 Then
            after_result = modDbAccess.DbAfterProcess(strLastError, m_lngSQLTimeout)
            If after_result Then
                Call GetLastError(error_number, strReserved)
                '▽----- エラーメッセージ編集処理 -----△
                Call OutputErrorMessageEx(hProServerHandle, error_number, strReserved, API_NAME & m_strActionName)
                '△-----------------------------------▲
            End If
        End If
        Call DbClose()
        Err.Clear()
        Err.Raise(eErrNum) ' エラーコードは保持される
        Exit Function
' Handles errors outside the notice span: closes the connection and raises the same number again.
SaveProcessData_ERROR:  ' エラーの場合
        eErrNum = Err.Number
        Call DbClose()
        Err.Clear()
        Err.Raise(eErrNum) ' エラーコードは保持される
        Exit Function
    End Function

    ''' <summary>
    ''' Creates a named device cache with the given polling cycle. Returns 0 and logs an event on
    ''' success; otherwise it stores the code with SetLastError and returns -1.
    ''' </summary>
    Public Function CreateDeviceCache(ByVal hProServerHandle As Integer, ByVal CacheName As String, ByVal PollingCycle As Integer) As Short
        Dim error_number As Integer 'エラーコード格納
        Dim strReserved(0) As String 'エラーテキスト格納
        CreateDeviceCache = -1
        error_number = PS_CreateCacheM(hProServerHandle, CacheName, PollingCycle) 'キャッシュの作成
        If error_number Then
            Call SetLastError(error_number, strReserved)
        Else
            Call OutputEventMessage(API_NAME & m_strActionName, VB6.LoadResString(CACHE_CREATE_EVE)) 'イベントログメッセージ 表示
            CreateDeviceCache = 0
        End If
    End Function

    ''' <summary>
    ''' Destroys the named cache; same result and logging pattern as CreateDeviceCache.
    ''' </summary>
    Public Function DeleteDeviceCache(ByVal hProServerHandle As Integer, ByVal CacheName As String) As Short
        Dim error_number As Integer 'エラーコード格納
        Dim strEmpty(0) As String 'エラーテキスト格納
        DeleteDeviceCache = -1
        error_number = PS_DestroyCacheM(hProServerHandle, CacheName) 'キャッシュの削除
        If error_number Then
            Call SetLastError(error_number, strEmpty)
        Else
            Call OutputEventMessage(API_NAME & m_strActionName, VB6.LoadResString(CACHE_DELETE_EVE)) 'イベントログメッセージ 表示
            DeleteDeviceCache = 0
        End If
    End Function

    ''' <summary>
    ''' Registers each tag (slots 1..UBound) as a record of the named cache by NodeName and address.
    ''' A failed tag is logged and the loop continues, and the closing event is written even when
    ''' some tags failed.
    ''' </summary>
    Public Sub AppendDeviceCacheRecord(ByVal hProServerHandle As Integer, ByVal CacheName As String, ByRef cTag() As clsTagManagement)
        Dim error_number As Integer 'エラーコード格納
        Dim i As Short 'タグ数
        Dim strReserved(0) As String 'エラーテキスト格納
        For i = 1 To UBound(cTag)
            error_number = PS_EntryCacheRecordM(hProServerHandle, CacheName, cTag(i).NodeName, cTag(i).DeviceAddress, DataTypeDBStringToNum((cTag(i).DataType)), cTag(i).DataSize) 'キャッシュレコードの登録
            If error_number Then
                Call OutputErrorMessageEx(hProServerHandle, error_number, strReserved, API_NAME & m_strActionName) 'エラーメッセージ 表示
            End If
        Next i
        Call OutputEventMessage(API_NAME & m_strActionName, VB6.LoadResString(CACHE_RECORD_EVE)) 'イベントログメッセージ 表示
    End Sub

    ''' <summary>
    ''' Starts polling the named cache; returns 0 and logs an event, or stores the error code and
    ''' returns -1.
    ''' </summary>
    Public Function StartDeviceCache(ByVal hProServerHandle As Integer, ByVal CacheName As String) As Short
        Dim error_number As Integer 'エラーコード格納
        Dim strReserved(0) As String 'エラーテキスト格納
        StartDeviceCache = -1
        error_number = PS_StartCacheM(hProServerHandle, CacheName) 'キャッシュの取得開始
        If error_number Then
            Call SetLastError(error_number, strReserved)
        Else
            Call OutputEventMessage(API_NAME & m_strActionName, VB6.LoadResString(CACHE_START_EVE)) 'イベントログメッセージ 表示
            StartDeviceCache = 0
        End If
    End Function

    ''' <summary>
    ''' Stops polling the named cache; same pattern as StartDeviceCache.
    ''' </summary>
    Public Function StopDeviceCache(ByVal hProServerHandle As Integer, ByVal CacheName As String) As Short
        Dim error_number As Integer 'エラーコード格納
        Dim strReserved(0) As String 'エラーテキスト格納
        StopDeviceCache = -1
        error_number = PS_StopCacheM(hProServerHandle, CacheName) 'キャッシュの取得終了
        If Not error_number = 0 Then
            Call SetLastError(error_number, strReserved)
        Else
            Call OutputEventMessage(API_NAME & m_strActionName, VB6.LoadResString(CACHE_STOP_EVE)) 'イベントログメッセージ 表示
            StopDeviceCache = 0
        End If
    End Function

    Private Function TrimNull(ByRef Data As String) As String '最初にくるヌルの場所が１以降ならばそこでトリム
        Dim setdata As Short
        ' InStr is 1-based: "AB" & Chr(0) & "C" gives 3 and Left keeps "AB"; a leading null gives
        ' 1 and an empty string.
        setdata = InStr(1, Data, Chr(0))
        If setdata > 0 Then
            TrimNull = Left(Data, setdata - 1)
        Else
            TrimNull = Data
        End If
    End Function

    ''' <summary>
    ''' Frees every nonzero buffer in slots 1 and up. Each freed slot is set back to zero, so a
    ''' second call frees nothing twice; the array itself is kept.
    ''' </summary>
    Public Function FreeHGlobal() As Short ' 解放処理 ptr_m_vntRawDataのMarshal.AllocHGlobal()による領域の解放
        Dim count As Integer

        If ptr_m_vntRawData Is Nothing Then Return 0 ' no tags: nothing was allocated
        For count = 1 To ptr_m_vntRawData.Length - 1
            If ptr_m_vntRawData(count) <> IntPtr.Zero Then
                System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr_m_vntRawData(count))
                ptr_m_vntRawData(count) = Nothing
            End If
        Next

        Return 0
    End Function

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

    ''' <summary>
    ''' Connection timeout passed to modDbAccess.DbOpen.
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
    ''' Number of extra attempts in SaveProcessData; 0 means a single attempt.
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
    ''' Key that selects this action's rows in every read, save and delete on DBTableName.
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
    ''' Table read and written by the action-table methods; LoadTagParameter does not use it.
    ''' </summary>
    Public Property DBTableName() As String
        Get
            DBTableName = m_strDBTableName
        End Get
        Set(ByVal Value As String)
            m_strDBTableName = Value
        End Set
    End Property


    Friend Property TempFolderName() As String
        Get
            TempFolderName = m_strTempFolderName
        End Get
        Set(ByVal Value As String)
            m_strTempFolderName = Value
        End Set
    End Property

    ''' <summary>
    ''' Appended to API_NAME as the source of every message; ProcessReadAction and the other methods
    ''' use both this property and its field, which hold the same value.
    ''' </summary>
    Public Property ActionName() As String
        Get
            ActionName = m_strActionName
        End Get
        Set(ByVal Value As String)
            m_strActionName = Value
        End Set
    End Property

    Public Property CacheEnable() As Boolean
        Get
            CacheEnable = m_bCacheEnable
        End Get
        Set(ByVal Value As Boolean)
            m_bCacheEnable = Value
        End Set
    End Property

    ''' <summary>
    ''' Stamped on stored data in SaveProcessData; separate from the unit loaded into
    ''' clsCacheManagement.
    ''' </summary>
    Public Property TableUnit() As String
        Get
            TableUnit = m_strTableUnit
        End Get
        Set(ByVal Value As String)
            m_strTableUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' SQL timeout passed to every read, write, delete and notice call, and to DbOpen.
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
