' Loads one action's tag list and cache settings from database tables, saves them back, and runs a
' collection cycle against a device server. The single modDbAccess connection is shared: each
' table or writer object gets its Con after DbOpen, so they all act on the connection that DbOpen
' last opened. In a cycle, AppendQueuingRecord allocates one unmanaged buffer per tag and queues a
' read into it. ActualReadAction then runs the queue, copies each buffer into the tag's RawData,
' and passes the tags to ActualDataConversion and then SaveActualData. FreeHGlobal releases the
' buffers. Tag arrays are 1-based with slot 0 ignored, and methods return 0 on success and -1 or a
' nonzero error code otherwise.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Friend Class clsDBAccessDataCollection
    ''' <summary>
    ''' Prefix joined to the action name to form the source label on every error and event message
    ''' written here.
    ''' </summary>
    Const API_NAME As String = "ProActual:"
    Const EVENT_LOG_OFFSET_ID As Short = 1001

    ''' <summary>
    ''' Each event constant is appended to "str" to build a resource key; for example, 1001 gives
    ''' "str1001", the text logged after a cache is created.
    ''' </summary>
    Const CACHE_CREATE_EVE As Short = 1001
    Const CACHE_DELETE_EVE As Integer = 1002
    Const CACHE_RECORD_EVE As Integer = 1003
    Const CACHE_START_EVE As Integer = 1004
    Const CACHE_STOP_EVE As Integer = 1005

    ''' <summary>
    ''' Builds the resource key "str1006", logged after each successful write-back in
    ''' SaveActualData.
    ''' </summary>
    Const LIMIT_CTRL_ANN_EVE As Integer = 1006

    ''' <summary>
    ''' Column names read from the tag table by LoadTagParameter.
    ''' </summary>
    Const constTagLabel As String = "TagName"
    Const constDescLabel As String = "Description"
    Const constTypeLabel As String = "Type"

    ''' <summary>
    ''' Column names of the action table, shared by the load and save methods so that both address
    ''' the same columns.
    ''' </summary>
    Const constActionLabel As String = "ActionID"
    Const constNodeNameLabel As String = "StationName"
    Const constMachineNameLabel As String = "EquipmentName"
    Const constDevAddressLabel As String = "DeviceAddress"
    Const constDataTypeLabel As String = "DataType"
    Const constDataSizeLabel As String = "Count"

    ''' <summary>
    ''' Cache settings columns; the unit and its table name are stored apart and LoadCacheParameter
    ''' joins them as "S.&lt;name&gt;".
    ''' </summary>
    Const constTableUnit As String = "TableUnit"

    Const constCacheEnable As String = "Cache"
    Const constPollingCycle As String = "CachePolling"

    Const constTableUnitTableName As String = "TableName"

    ''' <summary>
    ''' Connection settings, handed unchanged to modDbAccess.DbOpen on every DbOpen call.
    ''' </summary>
    Private m_strSQLServerName As String
    Private m_bAttestation As Boolean
    Private m_strUserName As String
    Private m_strPassword As String
    Private m_strDatabaseName As String
    Private m_lngConnectionTime As Integer
    ''' <summary>
    ''' SaveActualData loops from 0 to this value, so a value of 2 allows up to three
    ''' connect-and-write attempts.
    ''' </summary>
    Private m_intRetryCount As Short
    ''' <summary>
    ''' Timeout passed to every query and write issued by this class.
    ''' </summary>
    Private m_lngSQLTimeout As Integer
    ''' <summary>
    ''' Key that selects this action's rows in the action table for both loading and saving.
    ''' </summary>
    Private m_strActionID As String
    Private m_strDBTableName As String
    Private m_strTempFolderName As String
    Private m_strActionName As String
    Private m_bCacheEnable As Boolean
    Private m_strTableUnit As String
    ''' <summary>
    ''' Set once at the start of ActualReadAction and used as the DateTime of the written record, so
    ''' all values of one cycle share one timestamp.
    ''' </summary>
    Private m_dDataCollectionTime As Date

    ''' <summary>
    ''' Values copied out of the unmanaged buffers, at the same index as the tag they belong to;
    ''' slot 0 is never filled.
    ''' </summary>
    Private m_vntRawData() As Object
    ''' <summary>
    ''' One unmanaged block per tag, at the same index as cTag, allocated by AppendQueuingRecord and
    ''' released by FreeHGlobal; slot 0 is never allocated.
    ''' </summary>
    Public ptr_m_vntRawData() As IntPtr

    ''' <summary>
    ''' The one connection helper for this instance; every table object borrows its Con, so closing
    ''' it affects all of them.
    ''' </summary>
    Private modDbAccess As modDbAccess

    ''' <summary>
    ''' Only the helper is created here; no connection exists until DbOpen is called.
    ''' </summary>
    Public Sub New()
        modDbAccess = New modDbAccess()
    End Sub

    ''' <summary>
    ''' Always closes the current connection first, so each call starts from a fresh connection.
    ''' Returns 0 only when modDbAccess.DbOpen returns 0; any other result gives -1. The last SQL
    ''' command text it fills in is discarded.
    ''' </summary>
    Public Function DbOpen() As Short

        Dim strLastCommand As String = ""

        DbOpen = -1

        '’’’’’’’’’’’’’’’’’’’’’’’’’’
        'DBのOPEN
        '’’’’’’’’’’’’’’’’’’’’’’’’’’
        Call DbClose()

        'UPGRADE_WARNING: オブジェクト DbOpen() の下限を確認できません。 クリックして詳細を参照してください。
        Select Case modDbAccess.DbOpen(m_strSQLServerName, m_bAttestation, m_strUserName, m_strPassword, m_strDatabaseName, m_lngConnectionTime, strLastCommand, m_lngSQLTimeout)
            Case 0
            Case Else
                Exit Function
        End Select

        DbOpen = 0

    End Function

    ''' <summary>
    ''' Closes the shared connection that all table objects of this class use.
    ''' </summary>
    Public Sub DbClose()
        Call modDbAccess.DbClose()
    End Sub

    ''' <summary>
    ''' Reads this action's row from the action table and builds a new cache settings object, which
    ''' replaces the caller's reference. The connection must already be open. If the read fails, the
    ''' defaults are still assigned but the result is -1; if no row matches, the same defaults are
    ''' returned with 0.
    ''' </summary>
    Public Function LoadCacheParameter(ByRef cCacheManagement As clsCacheManagement) As Short

        Dim iRet As Short
        Dim lngresult As Integer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'DBへの接続
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim clsGetTableInfo As clsA_Table
        Dim cCacheManagementWork As clsCacheManagement
        Dim strLastCommand As String = ""

        LoadCacheParameter = -1

        clsGetTableInfo = New clsA_Table
        cCacheManagementWork = New clsCacheManagement

        '’’’’’’’’’’’’’’’’’’’’’’’’’’
        'テーブル情報の取得
        '’’’’’’’’’’’’’’’’’’’’’’’’’’
        clsGetTableInfo.Con = modDbAccess.Con
        clsGetTableInfo.TableName = m_strDBTableName

        'UPGRADE_WARNING: オブジェクト clsGetTableInfo.DbActionRead() の下限を確認できません。 クリックして詳細を参照してください。
        Select Case clsGetTableInfo.DbActionRead(m_strActionID, strLastCommand, m_lngSQLTimeout)
            ' Read failure: the caller still gets a usable default object (unit "D", 1000 polling
            ' cycle, cache off), but the return value stays -1.
            Case -1 'DBと操作されたビューが存在しない
                '’’’’’’’’’’’’’’’’’’’’’’’’’
                'Default値を設定する
                '’’’’’’’’’’’’’’’’’’’’’’’’’
                cCacheManagementWork.TableUnit = "D"
                cCacheManagementWork.PollingCycle = 1000
                cCacheManagementWork.CacheEnable = False
                cCacheManagement = cCacheManagementWork
                Exit Function
            Case Else

        End Select

        ' Only row 0 is used below; any further rows for the same action ID are ignored.
        lngresult = clsGetTableInfo.ReadCount

        '’’’’’’’’’’’’’’’’’’’’’’’’’
        'Default値を設定する
        '’’’’’’’’’’’’’’’’’’’’’’’’’
        If lngresult = 0 Then
            cCacheManagementWork.TableUnit = "D"
            cCacheManagementWork.PollingCycle = 1000
            cCacheManagementWork.CacheEnable = False
            cCacheManagement = cCacheManagementWork
            LoadCacheParameter = 0
            Exit Function
        End If

        Dim strTableUnit As String
        Dim strTableBase As String

        'UPGRADE_WARNING: オブジェクト clsGetTableInfo.ReadValue() の下限を確認できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm"をクリックしてください。
        strTableUnit = clsGetTableInfo.ReadValue(0, constTableUnit)
        'UPGRADE_WARNING: オブジェクト clsGetTableInfo.ReadValue() の下限を確認できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm"をクリックしてください。
        strTableBase = clsGetTableInfo.ReadValue(0, constTableUnitTableName)
        ' Unit "S" carries a table name; for example, unit "S" with TableName "T1" becomes "S.T1",
        ' the form that SaveCacheParameter splits again.
        If strTableUnit = "S" Then
            cCacheManagementWork.TableUnit = strTableUnit & "." & strTableBase
        Else
            cCacheManagementWork.TableUnit = strTableUnit
        End If

        'UPGRADE_WARNING: オブジェクト clsGetTableInfo.ReadValue() の下限を確認できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm"をクリックしてください。
        cCacheManagementWork.CacheEnable = clsGetTableInfo.ReadValue(0, constCacheEnable)
        'UPGRADE_WARNING: オブジェクト clsGetTableInfo.ReadValue() の下限を確認できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm"をクリックしてください。
        cCacheManagementWork.PollingCycle = clsGetTableInfo.ReadValue(0, constPollingCycle)

        'Table Close
        clsGetTableInfo.DbActionClose()

        ' The caller's reference is replaced only after every field is set, so on the early exits
        ' it gets a complete default object.
        cCacheManagement = cCacheManagementWork
        LoadCacheParameter = 0
    End Function

    ''' <summary>
    ''' Loads this action's tag rows into a new 1-based array that replaces the caller's array. On a
    ''' read failure or an empty table, the caller gets a one-slot array holding Nothing, with -1 or
    ''' 0 respectively.
    ''' </summary>
    Public Function LoadActualTagParameter(ByRef cTagManagement() As clsTagManagement) As Short

        Dim iRet As Short
        Dim strLastCommand As String
        Dim intTagCount As Integer
        Dim intTagIndex As Integer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'DBへの接続
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim clsGetTableInfo As clsA_Table

        strLastCommand = ""

        LoadActualTagParameter = -1

        ' Slot 0 holds a placeholder object; the data rows are stored from slot 1 onward.
        Dim cTagManagementWork(0) As clsTagManagement
        cTagManagementWork(0) = New clsTagManagement
        clsGetTableInfo = New clsA_Table
        '’’’’’’’’’’’’’’’’’’’’’’’’’’
        'テーブル情報の取得
        '’’’’’’’’’’’’’’’’’’’’’’’’’’
        clsGetTableInfo.Con = modDbAccess.Con
        clsGetTableInfo.TableName = m_strDBTableName

        'UPGRADE_WARNING: オブジェクト clsGetTableInfo.DbActionRead() の下限を確認できません。 クリックして詳細を参照してください。
        Select Case clsGetTableInfo.DbActionRead(m_strActionID, strLastCommand, m_lngSQLTimeout)
            ' The caller's array is replaced by a single Nothing slot, so loops from 1 to UBound
            ' over it do nothing.
            Case -1 'DBと操作されたビューが存在しない
                ReDim cTagManagement(0)
                cTagManagement(0) = Nothing
                Exit Function
            Case Else

        End Select


        ' The row count fixes the array size: n rows give slots 0..n.
        intTagCount = clsGetTableInfo.ReadCount


        '’’’’’’’’’’’’’’’’’’’’’’’’’
        'Default値を設定する
        '’’’’’’’’’’’’’’’’’’’’’’’’’
        If intTagCount = 0 Then
            ReDim cTagManagement(0)
            cTagManagement(0) = Nothing
            LoadActualTagParameter = 0
            Exit Function
        End If

        '’’’’’’’’’’’’’’’’’’’’’’’’’
        'テーブルのタグデータを保存
        '’’’’’’’’’’’’’’’’’’’’’’’’’
        ReDim Preserve cTagManagementWork(intTagCount)
        ' Table row r-1 goes into slot r; for example, 3 rows fill slots 1, 2 and 3 from rows 0, 1
        ' and 2.
        For intTagIndex = 1 To intTagCount
            cTagManagementWork(intTagIndex) = New clsTagManagement
            'UPGRADE_WARNING: オブジェクト clsGetTableInfo.ReadValue() の下限を確認できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm"をクリックしてください。
            cTagManagementWork(intTagIndex).TagName = clsGetTableInfo.ReadValue(intTagIndex - 1, constTagLabel)
            'UPGRADE_WARNING: オブジェクト clsGetTableInfo.ReadValue() の下限を確認できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm"をクリックしてください。
            cTagManagementWork(intTagIndex).NodeName = clsGetTableInfo.ReadValue(intTagIndex - 1, constNodeNameLabel)
            'UPGRADE_WARNING: オブジェクト clsGetTableInfo.ReadValue() の下限を確認できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm"をクリックしてください。
            cTagManagementWork(intTagIndex).MachineName = clsGetTableInfo.ReadValue(intTagIndex - 1, constMachineNameLabel)
            'UPGRADE_WARNING: オブジェクト clsGetTableInfo.ReadValue() の下限を確認できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm"をクリックしてください。
            cTagManagementWork(intTagIndex).DeviceAddress = clsGetTableInfo.ReadValue(intTagIndex - 1, constDevAddressLabel)
            'UPGRADE_WARNING: オブジェクト clsGetTableInfo.ReadValue() の下限を確認できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm"をクリックしてください。
            cTagManagementWork(intTagIndex).DataType = clsGetTableInfo.ReadValue(intTagIndex - 1, constDataTypeLabel)

            ' Each tag is read as a single element; Count is not read back from the table.
            cTagManagementWork(intTagIndex).DataSize = 1
        Next

        'Table Close
        clsGetTableInfo.DbActionClose()

        '’’’’’’’’’’’’’’’’’’’’’’’’’’

        'テーブルのタグデータを返す
        '’’’’’’’’’’’’’’’’’’’’’’’’’’
        'UPGRADE_ISSUE: 配列のコピー関数 CopyArray にはアップグレード ウィザードから取得できないパラメータがあります。 '"ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm#6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
        cTagManagement = VB6.CopyArray(cTagManagementWork)
        ' The caller receives the work array through CopyArray, with the placeholder still in slot
        ' 0.
        LoadActualTagParameter = 0
    End Function

    ''' <summary>
    ''' Reads the whole tag table through clsT_TagName, without an action ID filter, into a 1-based
    ''' array. On a read failure or an empty table, the caller gets the one-placeholder array, with
    ''' -1 or 0 respectively.
    ''' </summary>
    Public Function LoadTagParameter(ByRef cTagManagement() As clsTagManagement) As Short

        Dim iRet As Short
        Dim strLastCommand As String
        Dim intTagCount As Integer
        Dim intTagIndex As Integer
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'DBへの接続
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim clsGetTAGINFO As clsT_TagName

        strLastCommand = ""

        LoadTagParameter = -1

        Dim cTagManagementWork(0) As clsTagManagement
        cTagManagementWork(0) = New clsTagManagement
        clsGetTAGINFO = New clsT_TagName
        '’’’’’’’’’’’’’’’’’’’’’’’’’’
        'テーブル情報の取得
        '’’’’’’’’’’’’’’’’’’’’’’’’’’
        clsGetTAGINFO.Con = modDbAccess.Con

        'UPGRADE_WARNING: オブジェクト clsGetTAGINFO.DbTagRead() の下限を確認できません。 クリックして詳細を参照してください。
        Select Case clsGetTAGINFO.DbTagRead(strLastCommand, m_lngSQLTimeout)
            ' Unlike LoadActualTagParameter, failure returns the placeholder array rather than a
            ' Nothing slot.
            Case -1 'DBと操作されたビューが存在しない
                'UPGRADE_ISSUE: 配列のコピー関数 CopyArray にはアップグレード ウィザードから取得できないパラメータがあります。 '"ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm#6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
                cTagManagement = VB6.CopyArray(cTagManagementWork)
                Exit Function
            Case Else
        End Select


        intTagCount = clsGetTAGINFO.ReadCount

        '’’’’’’’’’’’’’’’’’’’’’’’’’
        'Default値を設定する
        '’’’’’’’’’’’’’’’’’’’’’’’’’
        If intTagCount = 0 Then
            'UPGRADE_ISSUE: 配列のコピー関数 CopyArray にはアップグレード ウィザードから取得できないパラメータがあります。 '"ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm#6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
            cTagManagement = VB6.CopyArray(cTagManagementWork)
            LoadTagParameter = 0
            Exit Function
        End If

        '’’’’’’’’’’’’’’’’’’’’’’’’’
        'テーブルのタグデータを保存
        '’’’’’’’’’’’’’’’’’’’’’’’’’
        ReDim Preserve cTagManagementWork(intTagCount)
        ' Rows whose Type is "S" are skipped, but their slots remain, holding Nothing; for
        ' example, rows {A, S, B} give slots 1=A, 2=Nothing, 3=B, so callers must check each slot.
        For intTagIndex = 1 To intTagCount
            'UPGRADE_WARNING: オブジェクト clsGetTAGINFO() の下限を確認できません。 クリックして詳細を参照してください。
            'UPGRADE_WARNING: オブジェクト cTagManagementWork() の下限を確認できません。 クリックして詳細を参照してください。
            If clsGetTAGINFO(intTagIndex - 1, constTypeLabel) <> "S" Then
                ' The description column may be DBNull, which is stored as Nothing; IIf evaluates
                ' both branches, so the column is read twice.
                cTagManagementWork(intTagIndex) = New clsTagManagement
                'UPGRADE_WARNING: オブジェクト clsGetTAGINFO() の下限を確認できません。 クリックして詳細を参照してください。
                cTagManagementWork(intTagIndex).TagName = clsGetTAGINFO(intTagIndex - 1, constTagLabel)
                'UPGRADE_WARNING: オブジェクト clsGetTAGINFO() の下限を確認できません。 クリックして詳細を参照してください。
                cTagManagementWork(intTagIndex).TagDescription = IIf(IsDBNull(clsGetTAGINFO(intTagIndex - 1, constDescLabel)) = True, Nothing, clsGetTAGINFO(intTagIndex - 1, constDescLabel))
                'UPGRADE_WARNING: オブジェクト clsGetTAGINFO() の下限を確認できません。 クリックして詳細を参照してください。
                cTagManagementWork(intTagIndex).TagType = clsGetTAGINFO(intTagIndex - 1, constTypeLabel)
            End If
        Next

        'Table Close
        clsGetTAGINFO.DbTagClose()

        '’’’’’’’’’’’’’’’’’’’’’’’’’’

        'テーブルのタグデータを返す
        '’’’’’’’’’’’’’’’’’’’’’’’’’’

        'UPGRADE_ISSUE: 配列のコピー関数 CopyArray にはアップグレード ウィザードから取得できないパラメータがあります。 '"ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm#6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
        cTagManagement = VB6.CopyArray(cTagManagementWork)
        ' Success is reported even when every row was filtered out as type "S".
        LoadTagParameter = 0

    End Function

    ''' <summary>
    ''' Deletes all rows for this action ID from the action table. Only a delete result of -1 maps
    ''' to -1; any other result gives 0.
    ''' </summary>
    Public Function ClearActualTagParameter() As Short
        Dim tableAction As New clsA_Table
        tableAction.Con = modDbAccess.Con
        tableAction.TableName = m_strDBTableName
        tableAction.Field(constActionLabel, True) = m_strActionID
        ' -2 (no rows yet) is not an error.
        ClearActualTagParameter = IIf(tableAction.DbDelete("", m_lngSQLTimeout) = -1, -1, 0)
    End Function

    ''' <summary>
    ''' Writes one row per tag, keyed by action ID and tag name, through update-or-insert. It stops
    ''' at the first failed write and returns -1, so rows written before the failure stay in the
    ''' table. An array with UBound 0 writes nothing and returns 0.
    ''' </summary>
    Public Function SaveActualTagParameter(ByRef cTagManagement() As clsTagManagement) As Short
        Dim tableAction As New clsA_Table
        Dim i As Integer
        SaveActualTagParameter = -1
        tableAction.Con = modDbAccess.Con
        tableAction.TableName = m_strDBTableName
        ' Starts at 1 to skip the placeholder slot; FieldClear stops the previous tag's values
        ' from carrying into this row.
        For i = 1 To UBound(cTagManagement)
            tableAction.FieldClear()
            tableAction.Field(constActionLabel, True) = m_strActionID
            tableAction.Field(constTagLabel, True) = cTagManagement(i).TagName
            tableAction.Field(constNodeNameLabel, False) = cTagManagement(i).NodeName
            tableAction.Field(constMachineNameLabel, False) = cTagManagement(i).MachineName
            tableAction.Field(constDevAddressLabel, False) = cTagManagement(i).DeviceAddress
            ' DataType is stored in its database form, converted from the display string held on
            ' the tag.
            tableAction.Field(constDataTypeLabel, False) = DataTypeDispStringToDBString(cTagManagement(i).DataType)
            tableAction.Field(constDataSizeLabel, False) = CInt(cTagManagement(i).DataSize)
            ' Returns with -1 still set; later tags are not attempted.
            If tableAction.DbUpdateInsert("", m_lngSQLTimeout) = -1 Then Exit Function
        Next i
        SaveActualTagParameter = 0
    End Function

    ''' <summary>
    ''' Writes the cache settings row for this action ID through update-or-insert and returns -1
    ''' only when that call returns -1.
    ''' </summary>
    Public Function SaveCacheParameter(ByVal cCacheManagement As clsCacheManagement) As Short
        Dim tableAction As New clsA_Table
        ' "S.<name>" is kept as unit S plus its table name; LoadCacheParameter joins them again.
        Dim strUnit() As String = Split(cCacheManagement.TableUnit & "", ".", 2)
        tableAction.Con = modDbAccess.Con
        tableAction.TableName = m_strDBTableName
        tableAction.Field(constActionLabel, True) = m_strActionID
        tableAction.Field(constTableUnit, False) = strUnit(0)
        ' For example, "S.T1" splits into {"S","T1"}, storing unit S and TableName T1; "D" splits
        ' into {"D"}, storing an empty TableName. Because the split limit is 2, "S.a.b" keeps
        ' "a.b" as the table name.
        tableAction.Field(constTableUnitTableName, False) = IIf(UBound(strUnit) > 0, strUnit(UBound(strUnit)), "")
        tableAction.Field(constCacheEnable, False) = cCacheManagement.CacheEnable
        tableAction.Field(constPollingCycle, False) = cCacheManagement.PollingCycle
        ' Any result other than -1 is reported as success.
        SaveCacheParameter = IIf(tableAction.DbUpdateInsert("", m_lngSQLTimeout) = -1, -1, 0)
    End Function

    ''' <summary>
    ''' Starts a queued read on the device server, then registers one read per tag into a new
    ''' unmanaged buffer. The registration order must match the tag order, because ActualReadAction
    ''' checks the queue by index. If the queue cannot start, the error is recorded with
    ''' SetLastError and the result is -1.
    ''' </summary>
    Public Function AppendQueuingRecord(ByVal hProServerHandle As Integer, ByVal CacheEnable As Boolean, ByRef cTag() As clsTagManagement) As Short

        Dim iRet As Short
        Dim strErr(0) As String
        Dim shtIndex As Short
        Dim lngResult As Integer

        AppendQueuingRecord = -1

        lngResult = BeginQueuingReadM(hProServerHandle)
        If lngResult <> 0 Then
            'エラーメッセージ
            Call SetLastError(lngResult, strErr)
            Exit Function
        End If

        'リングキューが接続完了後の場合、すべて取込み中に設定する
        'UPGRADE_WARNING: 配列の下限は常に 0 です。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm"をクリックしてください。
        If UBound(cTag) <> 0 Then
            ' Both arrays are sized to the tag array, so buffer i belongs to tag i; slot 0 is left
            ' empty in each.
            ReDim m_vntRawData(UBound(cTag))
            ReDim ptr_m_vntRawData(UBound(cTag))

            For shtIndex = 1 To UBound(cTag)
                m_vntRawData(shtIndex) = New Object
                ' Allocates a 24-byte block and zeroes its first pointer-sized slot before the
                ' read is registered, so the block does not start with leftover memory.
                ptr_m_vntRawData(shtIndex) = Runtime.InteropServices.Marshal.AllocHGlobal(24)
                Runtime.InteropServices.Marshal.WriteIntPtr(ptr_m_vntRawData(shtIndex), System.IntPtr.Zero)
                ' CacheEnable selects between the two read calls; both receive the same
                ' "Node.Machine" name, address, size and numeric data type.
                If CacheEnable = True Then
                    Call ReadDeviceVariantM(hProServerHandle, cTag(shtIndex).NodeName & "." & cTag(shtIndex).MachineName, cTag(shtIndex).DeviceAddress, ptr_m_vntRawData(shtIndex), CShort(cTag(shtIndex).DataSize), DataTypeDBStringToNum(cTag(shtIndex).DataType))
                Else
                    Call ReadDeviceVariantDM(hProServerHandle, cTag(shtIndex).NodeName & "." & cTag(shtIndex).MachineName, cTag(shtIndex).DeviceAddress, ptr_m_vntRawData(shtIndex), CShort(cTag(shtIndex).DataSize), DataTypeDBStringToNum(cTag(shtIndex).DataType))
                End If
            Next
        End If

        AppendQueuingRecord = 0

    End Function

    ''' <summary>
    ''' Runs one collection cycle and returns 0 or the first nonzero code met. It stamps the cycle
    ''' time, runs the queued reads, copies each value into the tag's RawData, converts the values,
    ''' then saves them. When the tag array holds no data slots, only the timestamp is updated. A
    ''' runtime error is logged with its description, and the value set up to that point is
    ''' returned.
    ''' </summary>
    Public Function ActualReadAction(ByVal hProServerHandle As Integer, ByVal hProserverHandleWR As Integer, ByRef cTag() As clsTagManagement) As Integer

        On Error GoTo Err_Renamed
        '''''''''''''''''''''''''''''''''''''''''
        'データ収集
        '''''''''''''''''''''''''''''''''''''''''
        Dim I As Integer
        Dim lngResult As Integer
        Dim strErr(0) As String
        ActualReadAction = 0

        ' Captured before the reads, so the saved timestamp marks when the cycle started rather
        ' than when the write happened.
        m_dDataCollectionTime = Now
        'UPGRADE_WARNING: 配列の下限は常に 0 です。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm"をクリックしてください。
        If UBound(cTag) <> 0 Then

            'キューの取込み完了待ち
            lngResult = ExecuteQueuingAccessM(hProServerHandle)

            '取込み完了した値を取得する
            If lngResult <> 0 Then
                ' A nonzero queue result becomes the return code, and each tag is then checked one
                ' by one instead of all of them being dropped.
                If ActualReadAction = 0 Then
                    ActualReadAction = lngResult
                End If

                For I = 1 To UBound(cTag)
                    ' The queue is indexed from 0 while tags start at 1, hence I - 1; tag 3 is
                    ' queue entry 2.
                    lngResult = IsQueuingAccessSucceededM(hProServerHandle, I - 1)
                    If lngResult <> 0 Then
                        ' A failed tag gets RawData Nothing, so ActualDataConversion skips it and
                        ' sets its ConvertValue to Nothing.
                        cTag(I).RawData = Nothing
                        'エラーメッセージ
                        ReDim strErr(0)
                        strErr(0) = cTag(I).NodeName & "." & cTag(I).MachineName & "." & cTag(I).DeviceAddress
                        'UPGRADE_WARNING: オブジェクト cTag() の下限を確認できません。 クリックして詳細を参照してください。
                        Call OutputErrorMessageEx(hProServerHandle, &HC0B00633, strErr, API_NAME & m_strActionName)
                        If ActualReadAction = 0 Then
                            ActualReadAction = lngResult
                        End If
                    Else
                        ' Copies the value from the unmanaged buffer into a managed object before
                        ' it is attached to the tag.
                        m_vntRawData(I) = NativeVariant.GetObjectForNativeVariant(ptr_m_vntRawData(I))
                        cTag(I).RawData = m_vntRawData(I)
                    End If
                Next
            Else
                ' Every read succeeded, so each buffer is copied without a per-entry check.
                For I = 1 To UBound(cTag)
                    m_vntRawData(I) = NativeVariant.GetObjectForNativeVariant(ptr_m_vntRawData(I))
                    cTag(I).RawData = m_vntRawData(I)
                Next
            End If

            'データを変換する

            lngResult = ActualDataConversion(hProServerHandle, cTag)
            ' A conversion error is recorded, but the save still runs, so tags that converted are
            ' written.
            If lngResult <> 0 Then
                If ActualReadAction = 0 Then
                    ActualReadAction = lngResult
                End If
            End If

            'データを保存する
            lngResult = SaveActualData(hProServerHandle, hProserverHandleWR, cTag)
            ' The first nonzero code wins; a save error replaces the result only when nothing
            ' failed earlier.
            If lngResult <> 0 Then
                If ActualReadAction = 0 Then
                    ActualReadAction = lngResult
                    Exit Function
                End If
            End If

        End If
        Exit Function

' Logs the runtime error under the action name and does not re-raise it.
Err_Renamed:

        ReDim strErr(0)
        strErr(0) = Err.Description
        Call OutputErrorMessageEx(hProServerHandle, &HC0B00601, strErr, API_NAME & ActionName)
    End Function
    ''' <summary>
    ''' Opens the connection, converts each tag's RawData through clsDbActualDataSave.ConvertValue
    ''' into ConvertValue, then closes the connection. A tag without RawData or with a failed
    ''' conversion gets Nothing. The first error code is returned; a runtime error closes the
    ''' connection and is raised again to the caller.
    ''' </summary>
    Public Function ActualDataConversion(ByVal hProServerHandle As Integer, ByRef cTag() As clsTagManagement) As Integer
        On Error GoTo Err_Renamed

        'データベースへの接続
        Dim cActualData As New clsDbActualDataSave
        Dim ConvertValue As Double

        Dim currentLoop As Short
        Dim iRet As Short
        Dim strLastCommand As String
        Dim strErr(0) As String

        Dim lngResult As Integer
        Dim lngErrRet As Integer
        Dim vntErrNumber As Object

        ActualDataConversion = 0
        strLastCommand = ""
        ' DbOpen closes and reopens the shared connection, so any connection opened earlier is
        ' replaced here.
        DbOpen()
        cActualData.Con = modDbAccess.Con

        For currentLoop = 1 To UBound(cTag)
            ' Tags that failed to read are skipped and not counted as conversion errors.
            If IsNothing(cTag(currentLoop).RawData) = False Then

                With cActualData
                    'UPGRADE_WARNING: オブジェクト .ConvertValue() の下限を確認できません。 クリックして詳細を参照してください。
                    iRet = .ConvertValue(cTag(currentLoop).TagName, cTag(currentLoop).DataType, cTag(currentLoop).RawData, ConvertValue, strLastCommand, m_lngSQLTimeout, modDbAccess)
                    'UPGRADE_WARNING: オブジェクト .ConvertValue() の下限を確認できません。 クリックして詳細を参照してください。
                    If iRet <> 0 Then
                        ' The error details come from GetLastError and are logged; the first code
                        ' becomes the return value, and the loop continues with the next tag.
                        cTag(currentLoop).ConvertValue = Nothing
                        Call GetLastError(lngErrRet, strErr)
                        'UPGRADE_WARNING: オブジェクト cTag() の下限を確認できません。 クリックして詳細を参照してください。
                        Call OutputErrorMessageEx(hProServerHandle, lngErrRet, strErr, API_NAME & ActionName)
                        If ActualDataConversion = 0 Then
                            ActualDataConversion = lngErrRet
                        End If
                    Else
                        cTag(currentLoop).ConvertValue = ConvertValue
                    End If
                End With
            Else
                cTag(currentLoop).ConvertValue = Nothing
            End If
        Next

        ' Closes the connection on the normal path; the handler below closes it on the error path.
        DbClose()

        Exit Function
' Closes the connection before re-raising, so the error does not leave the connection open.
Err_Renamed:
        vntErrNumber = Err.Number
        Call DbClose()
        Err.Clear()
        'UPGRADE_WARNING: コード未解決の Raise を変換すると、エラー コールに時間がかかることがあります。 '"ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm#FDC5931F-429E-4E6E-905F-9B2A121266A0"' をクリックしてください。
        Err.Raise(vntErrNumber)
    End Function
    ''' <summary>
    ''' Writes the converted values of one cycle to the database, then performs the write-backs that
    ''' the writer lists, retrying the whole sequence up to RetryCount more times. Each pass opens
    ''' the connection, runs pre-processing, the write and post-processing, then closes. The first
    ''' error code is usually kept, though a failed write-back sets its own code. Runtime errors
    ''' close the connection and are raised again to the caller.
    ''' </summary>
    Public Function SaveActualData(ByVal hProServerHandle As Integer, ByVal hProserverHandleWR As Integer, ByRef cTag() As clsTagManagement) As Integer
        On Error GoTo Err_Renamed

        'データベースへの接続
        Dim iRet As Short
        Dim iTime As Short
        Dim iWriteRet As Short
        Dim iAfterRet As Short
        Dim strLastCommand As String
        Dim strErr(0) As String

        Dim cDBWriteData As New clsDbActualDataSave

        Dim lngResult As Integer
        Dim lngErrRet As Integer
        Dim vntErrNumber As Object

        Dim cGetNodeInfo() As clsDeviceInfo
        Dim lngListIndex As Integer
        Dim I As Integer

        SaveActualData = 0
        strLastCommand = ""
        ' iWriteRet is declared once for the whole function, so its value carries from one pass to
        ' the next.
        For iTime = 0 To m_intRetryCount

            iRet = DbOpen()

            If iRet = 0 Then

                '’’’’’’’’’’’’’’’’’’’’’’’’’
                'テーブル情報の設定
                '’’’’’’’’’’’’’’’’’’’’’’’’’
                cDBWriteData.Con = modDbAccess.Con
                ' Every pass gives the writer this action's ID, table unit and the cycle timestamp
                ' taken in ActualReadAction.
                cDBWriteData.ActionId = m_strActionID
                cDBWriteData.TableUnit = m_strTableUnit
                cDBWriteData.DateTime = m_dDataCollectionTime

                '’’’’’’’’’’’’’’’’’’’’’’’’’
                'データ書込み用のデータを設定する
                '’’’’’’’’’’’’’’’’’’’’’’’’’
                cDBWriteData.SetTagNameValue(cTag)

                '’’’’’’’’’’’’’’’’’’’’’’’’’
                'DBへのデータの書き込み
                '’’’’’’’’’’’’’’’’’’’’’’’’’
                On Error GoTo CommitError

                ' A result of -1 skips the write and post-processing; any other negative result is
                ' logged but the write still goes ahead; for example, -2 logs an error and
                ' continues.
                lngResult = modDbAccess.DbPreProcess(strLastCommand)
                If lngResult < 0 Then

                    Call GetLastError(lngErrRet, strErr)
                    'UPGRADE_WARNING: オブジェクト cTag() の下限を確認できません。 クリックして詳細を参照してください。
                    Call OutputErrorMessageEx(hProServerHandle, lngErrRet, strErr, API_NAME & ActionName)

                    If SaveActualData = 0 Then
                        SaveActualData = lngErrRet
                    End If
                End If
                ' The write and the write-back loop run only when pre-processing did not return
                ' -1.
                If lngResult <> -1 Then
                    iWriteRet = cDBWriteData.ActualDataWrite(strLastCommand, m_lngSQLTimeout)
                    'UPGRADE_WARNING: オブジェクト cDBWriteData.ActualDataWrite() の下限を確認できません。 クリックして詳細を参照してください。
                    If iWriteRet <> 0 Then
                        Call GetLastError(lngErrRet, strErr)
                        'UPGRADE_WARNING: オブジェクト cTag() の下限を確認できません。 クリックして詳細を参照してください。
                        Call OutputErrorMessageEx(hProServerHandle, lngErrRet, strErr, API_NAME & ActionName)

                        If SaveActualData = 0 Then
                            SaveActualData = lngErrRet
                        End If
                    End If

                    ' Each list entry is a 1-based array of device entries; each entry is written
                    ' through the separate write handle, while errors are logged on the read
                    ' handle.
                    For lngListIndex = 1 To cDBWriteData.WriteDeviceListCount

                        'Loop肯定制御の追加
                        'UPGRADE_WARNING: オブジェクト cDBWriteData() の下限を確認できません。 クリックして詳細を参照してください。
                        cGetNodeInfo = cDBWriteData.WriteDeviceList(lngListIndex)
                        For I = 1 To UBound(cGetNodeInfo)

                            'UPGRADE_WARNING: オブジェクト cDBWriteData.Item() の下限を確認できません。 クリックして詳細を参照してください。
                            '書き込み
                            With cGetNodeInfo(I)
                                ' The value is converted with ChangeData for its data type before
                                ' being written as Count elements.
                                lngErrRet = WriteDeviceVariantDM(hProserverHandleWR, .StationName & "." & .EquipmentName, .DeviceAddress, ChangeData(.Value, .DataType), CShort(.Count), DataTypeDBStringToNum(.DataType))
                                If lngErrRet <> 0 Then
                                    'エラーメッセージ
                                    ReDim strErr(0)
                                    strErr(0) = .StationName & "." & .EquipmentName & "." & .DeviceAddress
                                    ' A failed write-back is logged with the station, equipment
                                    ' and address, then sets the return value to its own code,
                                    ' replacing any earlier one.
                                    Call OutputErrorMessageEx(hProServerHandle, &HC0B00634, strErr, API_NAME & m_strActionName)
                                    'リミットコントロールアナウンス動作時書き込み失敗
                                    SaveActualData = &HC0B00634
                                Else
                                    ' A successful write-back logs the "str1006" event text with
                                    ' the target address in brackets.
                                    Call OutputEventMessage(API_NAME & m_strActionName, My.Resources.ResourceManager.GetString("str" & CStr(LIMIT_CTRL_ANN_EVE)) & "(" & .StationName & "." & .EquipmentName & "." & .DeviceAddress & ")")
                                End If
                            End With
                        Next
                    Next
                End If

                ' Post-processing runs whenever pre-processing was not -1, even if the write
                ' itself failed.
                If lngResult <> -1 Then
                    ''’’’’’’’’’’’’’’’’’’’’’’’’’
                    ''DBのローカルキャッシュのデータをDBに書き込する
                    ''’’’’’’’’’’’’’’’’’’’’’’’’’
                    iAfterRet = modDbAccess.DbAfterProcess(strLastCommand, m_lngSQLTimeout)
                    If iAfterRet <> 0 Then
                        Call GetLastError(lngErrRet, strErr)
                        'UPGRADE_WARNING: オブジェクト cTag() の下限を確認できません。 クリックして詳細を参照してください。
                        Call OutputErrorMessageEx(hProServerHandle, lngErrRet, strErr, API_NAME & m_strActionName)

                        If SaveActualData = 0 Then
                            SaveActualData = lngErrRet
                        End If
                    End If
                End If

                ' Outside the write section, runtime errors go back to the general handler that
                ' only closes the connection.
                On Error GoTo Err_Renamed

                DbClose()

            ElseIf iTime = m_intRetryCount Then 'DBへの接続を失敗した場合
                ' A failed connect is reported only on the last pass; with RetryCount 2, the
                ' failures at passes 0 and 1 are silent.
                Call GetLastError(lngErrRet, strErr)
                'UPGRADE_WARNING: オブジェクト cTag() の下限を確認できません。 クリックして詳細を参照してください。
                Call OutputErrorMessageEx(hProServerHandle, lngErrRet, strErr, API_NAME & m_strActionName)

                If SaveActualData = 0 Then
                    SaveActualData = lngErrRet
                End If
            End If

            'Loop制御
            '' DBへの接続、書込が成功した場合
            '' データベース書込スキップした場合
            '' データベースへの書き込み異常の場合
            If (iRet = 0 And iWriteRet = 0) Or iWriteRet < -5 Then
                ' The loop ends once a pass both connected and wrote with 0, or when the write
                ' returned a code below -5; for example, -6 stops the retries while -3 allows
                ' another pass.
                Exit Function
            End If

        Next iTime

        Exit Function
' An error during the write section still runs post-processing when pre-processing was not -1,
' then closes the connection and raises the error again.
CommitError:
        vntErrNumber = Err.Number
        If lngResult <> -1 Then
            iAfterRet = modDbAccess.DbAfterProcess(strLastCommand, m_lngSQLTimeout)
            If iAfterRet <> 0 Then

                Call GetLastError(lngErrRet, strErr)
                'UPGRADE_WARNING: オブジェクト cTag() の下限を確認できません。 クリックして詳細を参照してください。
                Call OutputErrorMessageEx(hProServerHandle, lngErrRet, strErr, API_NAME & m_strActionName)
            End If
        End If
        Call DbClose()
        Err.Clear()
        'UPGRADE_WARNING: コード未解決の Raise を変換すると、エラー コールに時間がかかることがあります。 '"ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm#FDC5931F-429E-4E6E-905F-9B2A121266A0"' をクリックしてください。
        Err.Raise(vntErrNumber)
        Exit Function
' Closes the connection, then raises the same error number to the caller.
Err_Renamed:
        vntErrNumber = Err.Number
        Call DbClose()
        Err.Clear()
        'UPGRADE_WARNING: コード未解決の Raise を変換すると、エラー コールに時間がかかることがあります。 '"ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm#FDC5931F-429E-4E6E-905F-9B2A121266A0"' をクリックしてください。
        Err.Raise(vntErrNumber)
    End Function
    ''' <summary>
    ''' Creates a named cache on the device server with the given polling cycle. On failure the code
    ''' is stored with SetLastError and the result is -1; on success the "str1001" event is logged.
    ''' </summary>
    Public Function CreateDeviceCache(ByVal hProServerHandle As Integer, ByVal CacheName As String, ByVal PollingCycle As Integer) As Short

        Dim lngProsvResult As Integer
        Dim strErr(0) As String

        CreateDeviceCache = -1

        lngProsvResult = PS_CreateCacheM(hProServerHandle, CacheName, PollingCycle)
        If lngProsvResult <> 0 Then
            'エラーメッセージ
            Call SetLastError(lngProsvResult, strErr)
            Exit Function
        End If

        'エベントメッセージ
        Call OutputEventMessage(API_NAME & m_strActionName, My.Resources.ResourceManager.GetString("str" & CStr(CACHE_CREATE_EVE)))

        CreateDeviceCache = 0

    End Function

    ''' <summary>
    ''' Removes the named cache. Failure is stored with SetLastError and gives -1; success logs the
    ''' "str1002" event.
    ''' </summary>
    Public Function DeleteDeviceCache(ByVal hProServerHandle As Integer, ByVal CacheName As String) As Short

        Dim lngProsvResult As Integer
        Dim strErr(0) As String

        DeleteDeviceCache = -1

        lngProsvResult = PS_DestroyCacheM(hProServerHandle, CacheName)
        If lngProsvResult <> 0 Then
            'エラーメッセージ
            Call SetLastError(lngProsvResult, strErr)
            Exit Function
        End If

        'エベントメッセージ
        Call OutputEventMessage(API_NAME & m_strActionName, My.Resources.ResourceManager.GetString("str" & CStr(CACHE_DELETE_EVE)))

        DeleteDeviceCache = 0

    End Function

    ''' <summary>
    ''' Registers one cache record per tag, starting at slot 1. A failed registration is logged and
    ''' the loop moves on, and the "str1003" event is logged after the loop even if some records
    ''' failed. Only NodeName is passed as the station, unlike the read calls, which join NodeName
    ''' and MachineName.
    ''' </summary>
    Public Sub AppendDeviceCacheRecord(ByVal hProServerHandle As Integer, ByVal CacheName As String, ByRef cNode() As clsTagManagement)

        Dim shtDevIndex As Short
        Dim lngProsvResult As Integer
        Dim strErr(0) As String

        ' An array with UBound 0 registers nothing but still logs the event.
        For shtDevIndex = 1 To UBound(cNode)
            lngProsvResult = PS_EntryCacheRecordM(hProServerHandle, CacheName, cNode(shtDevIndex).NodeName, cNode(shtDevIndex).DeviceAddress, DataTypeDBStringToNum(cNode(shtDevIndex).DataType), CShort(cNode(shtDevIndex).DataSize))
            If lngProsvResult <> 0 Then
                'エラーメッセージ
                Call OutputErrorMessageEx(hProServerHandle, lngProsvResult, strErr, API_NAME & m_strActionName)
            End If
        Next shtDevIndex

        'エベントメッセージ
        Call OutputEventMessage(API_NAME & m_strActionName, My.Resources.ResourceManager.GetString("str" & CStr(CACHE_RECORD_EVE)))

    End Sub

    ''' <summary>
    ''' Starts polling for the named cache; failure is stored with SetLastError and gives -1,
    ''' success logs "str1004".
    ''' </summary>
    Public Function StartDeviceCache(ByVal hProServerHandle As Integer, ByVal CacheName As String) As Short

        Dim lngProsvResult As Integer
        Dim strErr(0) As String

        StartDeviceCache = -1

        lngProsvResult = PS_StartCacheM(hProServerHandle, CacheName)
        If lngProsvResult <> 0 Then
            'エラーメッセージ
            Call SetLastError(lngProsvResult, strErr)
            Exit Function
        End If

        'エベントメッセージ
        Call OutputEventMessage(API_NAME & m_strActionName, My.Resources.ResourceManager.GetString("str" & CStr(CACHE_START_EVE)))

        StartDeviceCache = 0

    End Function

    ''' <summary>
    ''' Stops the named cache; failure is stored with SetLastError and gives -1, success logs
    ''' "str1005".
    ''' </summary>
    Public Function StopDeviceCache(ByVal hProServerHandle As Integer, ByVal CacheName As String) As Short

        Dim lngProsvResult As Integer
        Dim strErr(0) As String

        StopDeviceCache = -1

        lngProsvResult = PS_StopCacheM(hProServerHandle, CacheName)
        If lngProsvResult <> 0 Then
            'エラーメッセージ
            Call SetLastError(lngProsvResult, strErr)
            Exit Function
        End If

        'エベントメッセージ
        Call OutputEventMessage(API_NAME & m_strActionName, My.Resources.ResourceManager.GetString("str" & CStr(CACHE_STOP_EVE)))

        StopDeviceCache = 0

    End Function

    'キャラクタ文標の末尾のNull Characterを削除する
    Private Function TrimNull(ByRef Data As String) As String
        ' Cuts the string at the first null character; for example, "ab" followed by a null and
        ' "cd" gives "ab". A string without a null character is returned as it is.
        Dim nullPos As Short

        nullPos = InStr(1, Data, vbNullChar)
        If nullPos > 0 Then
            TrimNull = VB.Left(Data, nullPos - 1)
        Else
            TrimNull = Data
        End If
    End Function
    ''' <summary>
    ''' Frees every buffer that AppendQueuingRecord allocated and resets each pointer to Zero, so a
    ''' second call frees nothing twice. The return value is never set, so it is always 0.
    ''' </summary>
    Public Function FreeHGlobal() As Short
        Dim lngLoopCount As Integer
        If ptr_m_vntRawData Is Nothing Then Exit Function ' no tags were queued
        ' Starts at 1 because slot 0 is never allocated.
        For lngLoopCount = 1 To ptr_m_vntRawData.Length - 1
            If (ptr_m_vntRawData(lngLoopCount) <> IntPtr.Zero) Then
                Runtime.InteropServices.Marshal.FreeHGlobal(ptr_m_vntRawData(lngLoopCount))
                ptr_m_vntRawData(lngLoopCount) = IntPtr.Zero
            End If
        Next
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

    Public Property ConnectionTime() As Integer
        Get
            ConnectionTime = m_lngConnectionTime
        End Get
        Set(ByVal Value As Integer)
            m_lngConnectionTime = Value
        End Set
    End Property

    ''' <summary>
    ''' Number of extra attempts SaveActualData makes after the first; 0 means a single attempt.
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
    ''' Selects which rows the load, save and clear methods address, and is passed to the writer as
    ''' the record's action ID.
    ''' </summary>
    Public Property ActionId() As String
        Get
            ActionId = m_strActionID
        End Get
        Set(ByVal Value As String)
            m_strActionID = Value
        End Set
    End Property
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
    ''' Appended to the API prefix to label the source of every logged message.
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
    ''' Only stored here; AppendQueuingRecord takes its own CacheEnable argument instead of reading
    ''' this value.
    ''' </summary>
    Public Property CacheEnable() As Boolean
        Get
            CacheEnable = m_bCacheEnable
        End Get
        Set(ByVal Value As Boolean)
            m_bCacheEnable = Value
        End Set
    End Property
    ''' <summary>
    ''' Passed to the writer in SaveActualData on every pass.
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
    ''' Handed to every table and writer call as its SQL timeout.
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
