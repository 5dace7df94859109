' Takes collected equipment-status tag values, converts each one to a numeric tag value with a
' stored procedure, and saves a batch of them as one row in an actual-data table, then runs a
' limit check and gathers device records for tags that crossed a limit. The caller sets Con,
' ActionId, TableUnit and DateTime, can call ConvertValue for single values, loads the batch with
' SetTagNameValue, and then calls ActualDataWrite. SetTagNameValue fills the shared 1-based arrays
' mTagName, mTagDataType and mTagValue, and ActualDataWrite reads them. ActualDataWrite creates
' the table and any missing tag columns, inserts the row, and fills mWriteDeviceList, which
' WriteDeviceList and WriteDeviceListCount then expose. TagNameValueClear resets this state so the
' next batch starts empty.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility
Friend Class clsDbActualDataSave

    ''' <summary>
    ''' Shared connection; every command in this class sets ActiveConnection to it, so it must be
    ''' open before ConvertValue or ActualDataWrite runs.
    ''' </summary>
    Public Con As ADODB.Connection
    ''' <summary>
    ''' Forms part of the generated table name when TableUnit starts with Y, M, D or N.
    ''' </summary>
    Public ActionId As String
    ''' <summary>
    ''' Only the first character selects the table naming scheme. For "S" the table name is the text
    ''' after the first two characters, so "S_Log1" gives "Log1".
    ''' </summary>
    Public TableUnit As String
    ''' <summary>
    ''' Written to the Datetime column of each inserted row, and formatted into the table-name
    ''' suffix for the Y, M and D units.
    ''' </summary>
    Public DateTime As Date

    '収集設備状態保存用
    Private mTagCount As Short
    ''' <summary>
    ''' The three arrays run in parallel and are 1-based: entry i of each describes the same tag,
    ''' index 0 is unused, and the valid range is 1..mTagCount.
    ''' </summary>
    Private mTagName() As String
    Private mTagDataType() As String
    Private mTagValue() As Double
    ''' <summary>
    ''' Each filled element holds a 1-based clsDeviceInfo array for one tag whose limit check
    ''' returned status 1, 2 or -2. Index 0 is unused.
    ''' </summary>
    Private mWriteDeviceList() As Object
    ''' <summary>
    ''' Number of filled mWriteDeviceList entries; ActualDataWrite resets it to 0 at the start of
    ''' the limit phase.
    ''' </summary>
    Private mWriteDeviceListCount As Integer

    ''' <summary>
    ''' Copies MemLen bytes from a Short into an Integer. Copying into an Integer that starts at
    ''' zero gives zero-extension on little-endian Windows: Short -1 (all bits set) becomes 65535
    ''' when 2 bytes are copied, and 255 when 1 byte is copied.
    ''' </summary>
    Private Declare Sub memcpy Lib "kernel32" Alias "RtlMoveMemory" (ByRef MemDst As Integer, ByRef MemSrc As Short, ByVal MemLen As Integer)

    '****************************************************
    '*** 機能 : 収集設備状態保存用の値を文字列データに変換する
    '*** 引数 : TagName      I tag名
    '***      : DataType     Io データタイプ文字列(読み込み時に上書き)
    '***      : RawValue     I 変換する値
    '***      : tagValue     Oデータタイプ文字列から設定を読み込んだ結果を返す
    '***      : modDbAccess  I tagValueを出力しているメソッドを参照するため
    '*** 戻値 : 0:正常 負数:エラー
    '*** 備考 : なし
    '****************************************************

    Public Function ConvertValue(ByRef TagName As String, ByRef DataType As String, _
                                 ByRef RawValue As Object, ByRef tagValue As Double, _
                                 ByRef ErrMsg As String, ByRef SQLTimeout As Integer, _
                                 ByRef modDbAccess As modDbAccess) _
                                 As Short

        ' ErrMsg stays empty on every early exit; only the L22 path fills it.
        ErrMsg = ""

        '定義済みTagか調べる（定義済みの静的配列を検索）
        Dim tmpt As Object
        ' The check may overwrite DataType. A result of -1 returns -10 and a result of 1 returns
        ' -9; any other result continues. These early exits skip L22, so no error is recorded
        ' through SetLastError.
        tmpt = modDbAccess.DbTagTypeCheck(TagName, DataType)
        If tmpt = -1 Then       'TagListがない場合
            '内部エラー Directoryの更新必要
            ConvertValue = -10
            Exit Function
        ElseIf tmpt = 1 Then    '禁止Tagである場合の処理
            '編集禁止のTagだが、不明なので型が設定されていない可能性がある。
            ConvertValue = -9
            Exit Function
        End If

        ' String tags are rejected with -9, the same code used for forbidden tags, so a caller
        ' cannot tell the two apart from the return value.
        If DataType = "String" Then   '文字列データなら終了
            ConvertValue = -9
            Exit Function
        End If

        ' Time-related values skip the stored procedure and are assigned directly. No error
        ' handler is active yet, so a RawValue that cannot convert to Double raises the error to
        ' the caller instead of reaching L22.
        If DataType = "TIME" Or DataType = "TIME_OF_DAY" Or DataType = "DATE" Or DataType = "DATE_AND_TIME" Then   '時間関連なら値設定終了
            tagValue = RawValue
            ConvertValue = 0
            Exit Function
        End If

        ' Preset to -100 so that a range failure, or any runtime error before the status is read,
        ' falls into the Case Else branch of L22.
        ConvertValue = -100

        Dim objCommand As ADODB.Command

        objCommand = New ADODB.Command

        objCommand.ActiveConnection = Con
        ' The timeout applies to the single stored-procedure call below.
        objCommand.CommandTimeout = SQLTimeout     '実行時にタイムアウト設定

        '変換するデータが型の範囲内であるか確認
        On Error GoTo L22
        ' From here on, any runtime error jumps to L22. BCD limits are the largest value each
        ' width holds in decimal digits: 2, 4 and 8 digits. For example, an 8Bit(BCD) value of 123
        ' returns -100.
        If DataType = "8Bit(BCD)" Then
            'BCD変換
            If RawValue < 0 Or RawValue > 99 Then
                ConvertValue = -100 'BCDエラー
                GoTo L22
            End If
        ElseIf DataType = "16Bit(BCD)" Then
            'BCD変換
            If RawValue < 0 Or RawValue > 9999 Then
                ConvertValue = -100 'BCDエラー
                GoTo L22
            End If
        ElseIf DataType = "32Bit(BCD)" Then
            'BCD変換
            If RawValue < 0 Or RawValue > 99999999 Then
                ConvertValue = -100 'BCDエラー
                GoTo L22
            End If
        End If

        '文字列データを整数値に変換
        objCommand.Parameters.Append(objCommand.CreateParameter("@TagName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 80, Reflection.Missing.Value))
        ' The append order (TagName, DataType, RawValue, Status, TagValue, TagString) must match
        ' the procedure's parameter order, because ADO binds by position unless NamedParameters is
        ' set.
        objCommand.Parameters.Item("@TagName").Value = TagName

        objCommand.Parameters.Append(objCommand.CreateParameter("@DataType", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 30, Reflection.Missing.Value))
        objCommand.Parameters.Item("@DataType").Value = DataType

        'データタイプに応じて値設定
        Select Case DataType
            'Integer系
            Case "16Bit(Signed)", "16Bit(UnSigned)", "16Bit(BCD)", "16Bit(HEX)", "Bit"
                ' 16-bit types are narrowed to Short first, so a value outside -32768..32767
                ' raises an error and returns -100. Copying 2 bytes into a zeroed Integer passes
                ' the raw word unsigned, so -1 arrives as 65535; the procedure receives @DataType
                ' to interpret the sign.
                objCommand.CommandText = "ProcIntToTagValue"
                objCommand.Parameters.Append(objCommand.CreateParameter("@RawValue", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, Reflection.Missing.Value))
                Dim TmpData As Integer = 0
                Dim TmpRaw As Short = RawValue
                memcpy(TmpData, TmpRaw, 2)  '1ワードデータをコピー
                objCommand.Parameters.Item("@RawValue").Value = TmpData 'コピーしたデータをparameterに渡す
            ' 32-bit values go straight to Integer with no byte copy, so negative values keep
            ' their sign.
            Case "32Bit(Signed)", "32Bit(UnSigned)", "32Bit(BCD)", "32Bit(HEX)"
                objCommand.CommandText = "ProcIntToTagValue"
                objCommand.Parameters.Append(objCommand.CreateParameter("@RawValue", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, Reflection.Missing.Value))
                Dim TmpData As Integer = RawValue
                objCommand.Parameters.Item("@RawValue").Value = TmpData 'コピーしたデータをparameterに渡す
            'Float系
            Case "Float", "Double"
                ' Floating-point types use a separate procedure with a Double parameter instead of
                ' the integer one.
                objCommand.CommandText = "ProcDoubleToTagValue"
                objCommand.Parameters.Append(objCommand.CreateParameter("@RawValue", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, Reflection.Missing.Value))
                objCommand.Parameters.Item("@RawValue").Value = CDbl(RawValue)
            'Byte系
            Case "8Bit(Signed)", "8Bit(UnSigned)", "8Bit(HEX)", "8Bit(BCD)"
                ' Only the low byte of the Short is copied. For example, -1 gives 255 and 300 (hex
                ' 012C) gives 44. The narrowing to Short can still raise an error for values
                ' outside the Short range.
                objCommand.CommandText = "ProcIntToTagValue"
                objCommand.Parameters.Append(objCommand.CreateParameter("@RawValue", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, Reflection.Missing.Value))
                Dim TmpData As Integer = 0
                Dim TmpRaw As Short = RawValue
                memcpy(TmpData, TmpRaw, 1)  '1バイトデータをコピー
                objCommand.Parameters.Item("@RawValue").Value = TmpData 'コピーしたデータをparameterに渡す
            Case Else
                'Unknown DataType
                ConvertValue = -8
                GoTo L22
        End Select

        objCommand.Parameters.Append(objCommand.CreateParameter("@Status", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput, 0, Reflection.Missing.Value))
        objCommand.Parameters.Append(objCommand.CreateParameter("@TagValue", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamOutput, 0, Reflection.Missing.Value))
        ' @TagString is declared because the procedure returns it, but this method never reads it.
        objCommand.Parameters.Append(objCommand.CreateParameter("@TagString", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamOutput, 64, Reflection.Missing.Value))

        ' adCmdStoredProc is passed in the Execute options because CommandType is never set on
        ' this command; adExecuteNoRecords skips creating a recordset.
        objCommand.Execute(, , ADODB.CommandTypeEnum.adCmdStoredProc Or ADODB.ExecuteOptionEnum.adExecuteNoRecords)

        Dim status As Short
        status = objCommand.Parameters.Item("@Status").Value 'OKかエラーか

        Select Case status
            ' Statuses -4 through -2, 0 and 1 all count as success: tagValue takes @TagValue and
            ' the method returns 0. Any other status becomes the return value. For example, status
            ' -5 returns -5 and is reported by L22 with only the tag name.
            Case -4 To -2, 0, 1
                '値を返す
                tagValue = objCommand.Parameters.Item("@TagValue").Value
                ConvertValue = 0
                GoTo L20
        End Select
        ConvertValue = status
        GoTo L22
L20:
        ' Success exit; it releases the command without touching the error state.
        objCommand = Nothing
        Exit Function
' Shared failure exit. The value of ConvertValue selects the error code and its arguments: -1, -5,
' -6, -7 and -8 each get their own code, and everything else, including -100 and unexpected
' statuses, uses the last one.
L22:
        objCommand = Nothing
        Dim errArgs() As String
        Select Case ConvertValue
            Case -1
                ' ReDim errArgs(2) creates three elements (indices 0..2), one for each message
                ' argument.
                ReDim errArgs(2)
                errArgs(0) = TagName
                errArgs(1) = DataType
                errArgs(2) = CStr(RawValue)
                SetLastError(&HC0B00661, errArgs)
            Case -5
                ReDim errArgs(0)
                errArgs(0) = TagName
                SetLastError(&HC0B00662, errArgs)
            Case -6
                ReDim errArgs(1)
                errArgs(0) = TagName
                errArgs(1) = DataType
                SetLastError(&HC0B00663, errArgs)
            Case -7
                ReDim errArgs(2)
                errArgs(0) = TagName
                errArgs(1) = DataType
                errArgs(2) = CStr(RawValue)
                SetLastError(&HC0B00664, errArgs)
            Case -8
                ReDim errArgs(1)
                errArgs(0) = TagName
                errArgs(1) = DataType
                SetLastError(&HC0B00665, errArgs)
            Case Else
                ReDim errArgs(2)
                errArgs(0) = TagName
                errArgs(1) = DataType
                errArgs(2) = CStr(RawValue)
                SetLastError(&HC0B00666, errArgs)
        End Select
        ' Holds the runtime error text when an exception caused the jump to L22.
        ErrMsg = Err.Description
        Exit Function
    End Function


    '****************************************************
    '*** 機能 : 収集設備状態保存用のTag値の設定
    '*** 引数 : cTag      収集デバイス情報
    '*** 戻値 : なし
    '*** 備考 : なし
    '****************************************************

    Public Sub SetTagNameValue(ByRef cTag() As clsTagManagement)
        ' Two passes: the first counts the tags that have a ConvertValue, and the second copies
        ' them, so the arrays are sized exactly. cTag is read from index 1; element 0 is ignored.
        Dim ctagMaxCount As Short
        Dim i As Short
        Dim j As Short

        ' UBound gives the last index. For example, cTag(0..4) loops i = 1..4.
        ctagMaxCount = UBound(cTag)
        j = 0
        For i = 1 To ctagMaxCount
            If Not IsNothing(cTag(i).ConvertValue) Then
                j = j + 1
            End If
        Next

        ' Example: if tags 1, 3 and 4 have values and tag 2's ConvertValue is Nothing, mTagCount
        ' is 3 and indices 1..3 hold tags 1, 3 and 4 in their original order.
        mTagCount = j
        ' ReDim to mTagCount gives indices 0..mTagCount. When no tag has a value, mTagCount is 0
        ' and the write loops in ActualDataWrite run zero times.
        ReDim mTagName(mTagCount)
        ReDim mTagDataType(mTagCount)
        ReDim mTagValue(mTagCount)
        j = 1
        For i = 1 To ctagMaxCount
            If Not IsNothing(cTag(i).ConvertValue) Then
                mTagName(j) = cTag(i).TagName
                mTagDataType(j) = cTag(i).DataType
                ' The value is converted implicitly to Double under Option Strict Off.
                mTagValue(j) = cTag(i).ConvertValue
                j = j + 1
            End If
        Next

    End Sub

    '****************************************************
    '*** 機能 : 収集設備状態保存用のTag値の配列クリア
    '*** 引数 : なし
    '*** 戻値 : なし
    '*** 備考 : なし
    '****************************************************

    Public Sub TagNameValueClear()
        ' The arrays are left with indices 0..1 rather than emptied. The zeroed counts are what
        ' make ActualDataWrite and WriteDeviceListCount treat the batch as empty.
        ReDim mTagName(1)
        ReDim mTagDataType(1)
        ReDim mTagValue(1)
        ReDim mWriteDeviceList(1)
        mTagCount = 0
        mWriteDeviceListCount = 0
    End Sub

    '****************************************************
    '*** 機能 : 収集設備状態保存用の値をデータベースに格納する
    '*** 引数 : ErrMsg      エラーメッセージ
    '***      : SQLTimeout  タイムアウト
    '*** 戻値 : 0:OK 負数:エラー
    '*** 備考 : なし
    '****************************************************

    Public Function ActualDataWrite(ByRef ErrMsg As String, ByRef SQLTimeout As Integer) As Short

        ' Each phase gets its own command so that the parameter collections of the different
        ' statements and procedures never mix.
        Dim objTableCommand As ADODB.Command
        Dim objAlterCommand As ADODB.Command
        Dim objDateCommand As ADODB.Command
        Dim objAddColumnCommand As ADODB.Command
        Dim objAchievementCommand As ADODB.Command
        Dim objDataCommand As ADODB.Command
        Dim objLimitCommand As ADODB.Command
        Dim objDeviceCommand As ADODB.Command

        objTableCommand = New ADODB.Command
        objAlterCommand = New ADODB.Command
        objDateCommand = New ADODB.Command
        objAddColumnCommand = New ADODB.Command
        objAchievementCommand = New ADODB.Command
        objDataCommand = New ADODB.Command
        objLimitCommand = New ADODB.Command
        objDeviceCommand = New ADODB.Command

        objTableCommand.CommandTimeout = SQLTimeout     '実行時にタイムアウト設定
        objAlterCommand.CommandTimeout = SQLTimeout     '実行時にタイムアウト設定
        objDateCommand.CommandTimeout = SQLTimeout      '実行時にタイムアウト設定
        objAddColumnCommand.CommandTimeout = SQLTimeout      '実行時にタイムアウト設定
        objAchievementCommand.CommandTimeout = SQLTimeout     '実行時にタイムアウト設定
        objDataCommand.CommandTimeout = SQLTimeout       '実行時にタイムアウト設定
        objLimitCommand.CommandTimeout = SQLTimeout     '実行時にタイムアウト設定
        objDeviceCommand.CommandTimeout = SQLTimeout    '実行時にタイムアウト設定

        ' One recordset serves the table check, the column list and each device lookup, so it must
        ' be closed before each reopen.
        Dim objRS As New ADODB.Recordset

        Dim NotExistColumn As String
        Dim strCmd As String
        Dim i As Integer
        Dim j As Integer
        ' Collects, comma-separated, the tags whose existing column has a type that does not
        ' match; a non-empty value makes the method return -9.
        NotExistColumn = ""

        ' Each phase switches to its own handler, so the return code shows where the failure
        ' happened: -1 naming or table check, -2 table creation, -3 column read, -4 column
        ' addition, -8 achievement rate, -5 insert, -6 limit check.
        On Error GoTo L75

        ErrMsg = ""

        Dim TableName As String
        TableName = ""

        ' Y, M and D append the year, year-month or full date of DateTime to "D_ActualData_" and
        ' ActionId; N uses one table per ActionId.
        Select Case Left(TableUnit, 1)
            Case "Y"
                TableName = "D_ActualData_" & ActionId & "_" & VB6.Format(DateTime, "yyyy")
            Case "M"
                TableName = "D_ActualData_" & ActionId & "_" & VB6.Format(DateTime, "yyyymm")
            Case "D"
                TableName = "D_ActualData_" & ActionId & "_" & VB6.Format(DateTime, "yyyymmdd")
            Case "N"    'ID別に作成
                TableName = "D_ActualData_" & ActionId
            Case "S"
                TableName = Right(TableUnit, Len(TableUnit) - 2)
            Case Else
                ' An unknown unit goes to L75 and returns -1, reporting an empty TableName.
                GoTo L75
        End Select

        'テーブル存在チェック
        objTableCommand.ActiveConnection = Con
        objTableCommand.CommandType = ADODB.CommandTypeEnum.adCmdText

        ' No parameters are appended here; indexes 0 and 1 refer to the two ? placeholders, which
        ' take the table name and the owner "dbo".
        objTableCommand.CommandText = "sp_tables ?,?"

        objTableCommand.Parameters.Item(CInt(0)).Value = TableName
        objTableCommand.Parameters.Item(CInt(1)).Value = "dbo"

        objRS.Open(objTableCommand, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        On Error GoTo L76
        objAlterCommand.ActiveConnection = Con
        objAlterCommand.CommandType = ADODB.CommandTypeEnum.adCmdText

        ' An empty result means the table does not exist yet.
        If objRS.EOF = True Then
            objRS.Close()
            ' The new table holds only an identity ID primary key and Datetime; the tag columns
            ' are added further down. A "]" in the name is doubled so it stays inside the bracket
            ' quoting.
            objAlterCommand.CommandText = "CREATE TABLE [dbo].[" & Replace(TableName, "]", "]]") & "](" & _
                                            "[ID] [int] IDENTITY(1,1) NOT NULL," & _
                                            "[Datetime] [datetime] NOT NULL," & _
                                            "CONSTRAINT [PK_" & Replace(TableName, "]", "]]") & "] PRIMARY KEY CLUSTERED " & _
                                            "(" & _
                                                    "[ID] Asc" & _
                                            ")WITH (PAD_INDEX  = OFF, IGNORE_DUP_KEY = OFF) ON [PRIMARY]" & _
                                            ") ON [PRIMARY]"
            objAlterCommand.Execute()

        Else
            objRS.Close()
        End If

        'カラム存在チェック
        On Error GoTo L77
        objDateCommand.ActiveConnection = Con
        objDateCommand.CommandType = ADODB.CommandTypeEnum.adCmdText

        ' Reads the existing columns so that tags already present are not added again and their
        ' SQL types can be checked before the insert.
        objDateCommand.CommandText = "sp_columns ?, ?"

        objDateCommand.Parameters.Item(CInt(0)).Value = TableName
        objDateCommand.Parameters.Item(CInt(1)).Value = "dbo"

        objRS.Open(objDateCommand, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

        Dim ColumnCount As Integer
        ' Room for 1024 tag columns at indices 1..1024. A table with more columns than that raises
        ' an index error, which returns -3.
        Dim ColumnName(1024) As String
        Dim DataType(1024) As String
        Dim tmpName As String
        Dim tmpType As String

        ColumnCount = 0

        Do While Not objRS.EOF
            tmpName = objRS.Fields("COLUMN_NAME").Value
            tmpType = objRS.Fields("TYPE_NAME").Value
            ' ID and Datetime are fixed columns, so they are left out of the tag match.
            If tmpName <> "ID" And tmpName <> "Datetime" Then
                ColumnCount = ColumnCount + 1
                ColumnName(ColumnCount) = tmpName
                DataType(ColumnCount) = tmpType
            End If
            objRS.MoveNext()
        Loop

        objRS.Close()

        ' Trims both arrays to the columns actually found, keeping their contents.
        ReDim Preserve ColumnName(ColumnCount)
        ReDim Preserve DataType(ColumnCount)

        'タグの量分存在チェックを繰り返す
        On Error GoTo L79
        ' columntype(i) keeps the existing SQL type of tag i's value column, or "" when the column
        ' is added during this call; the insert phase uses it to decide between a value and NULL.
        Dim columntype() As String

        ReDim columntype(0)
        If mTagCount >= 1 Then
            ReDim columntype(mTagCount)
        End If
        strCmd = ""
        For i = 1 To mTagCount
            Dim flag As Boolean
            flag = False    '初期化
            columntype(i) = ""
            For j = 1 To ColumnCount
                ' Linear search over the existing columns by exact tag name; only the value column
                ' is matched, not the _plan or _achieve columns.
                If mTagName(i) = ColumnName(j) Then
                    columntype(i) = DataType(j)
                    flag = True
                    Exit For    '存在した
                End If
            Next

            If flag = False Then        'カラムなしの場合
                ' A fresh command is used for each ALTER statement.
                objAddColumnCommand = Nothing   '使い終わりはNothingに
                objAddColumnCommand = New ADODB.Command
                objAddColumnCommand.ActiveConnection = Con
                objAddColumnCommand.CommandType = ADODB.CommandTypeEnum.adCmdText
                objAddColumnCommand.CommandTimeout = SQLTimeout      '実行時にタイムアウト設定
                '以下、カラム名に"]"が含まれる場合の対応
                '"]"は"]]"に変換してからタグ名を入獲する。
                Dim tmpTagname As String       'タグ名
                '変換したタグ用テンポラリーを定義
                tmpTagname = Replace(mTagName(i), "]", "]]")
                ' Integer, BCD, HEX, Bit and Float tags get real columns. Double and time tags get
                ' float value and plan columns, with a real achievement column in all cases. An
                ' unrecognised type goes to L79 and returns -4.
                Select Case mTagDataType(i)
                    'Singleからfloatへの変更は廃止。
                    'Doubleの扱いが不明であるため、VB側がDoubleでもSingle
                    'に変換可能であるなら、SQL側はfloatに入れ込む。
                    Case "16Bit(Signed)", "16Bit(UnSigned)", "16Bit(BCD)", "16Bit(HEX)", "Bit", "32Bit(Signed)", "32Bit(UnSigned)", "32Bit(BCD)", "32Bit(HEX)", "8Bit(Signed)", "8Bit(UnSigned)", "8Bit(HEX)", "8Bit(BCD)", "Float"
                        strCmd = "ALTER TABLE [dbo].[" & Replace(TableName, "]", "]]") & "] ADD " & _
                                "[" & tmpTagname & "] [real] NULL, " & _
                                "[" & tmpTagname & "_plan] [real] NULL, " & _
                                "[" & tmpTagname & "_achieve] [real] NULL"
                    Case "Double"
                        strCmd = "ALTER TABLE [dbo].[" & Replace(TableName, "]", "]]") & "] ADD " & _
                                "[" & tmpTagname & "] [float] NULL, " & _
                                "[" & tmpTagname & "_plan] [float] NULL, " & _
                                "[" & tmpTagname & "_achieve] [real] NULL"
                    Case "TIME", "TIME_OF_DAY", "DATE", "DATE_AND_TIME"
                        strCmd = "ALTER TABLE [dbo].[" & Replace(TableName, "]", "]]") & "] ADD " & _
                            "[" & tmpTagname & "] [float] NULL, " & _
                            "[" & tmpTagname & "_plan] [float] NULL, " & _
                            "[" & tmpTagname & "_achieve] [real] NULL"
                    Case Else
                        GoTo L79
                End Select
                objAddColumnCommand.CommandText = strCmd
                ' Each missing tag adds three columns: the value, <tag>_plan and <tag>_achieve.
                objAddColumnCommand.Execute()   '存在しないタグをテーブルに追加
            End If
        Next

        On Error GoTo L83
        Dim stat() As Integer
        Dim planCount() As Double       '実行時にエラーの回避を図る
        Dim achiveRate() As Single      '実行時にエラーの回避を図る
        ' i is reset so that L83 can tell a failure before the first tag (i = 0) from a failure on
        ' tag i.
        i = 0

        objAchievementCommand.ActiveConnection = Con
        objAchievementCommand.CommandType = ADODB.CommandTypeEnum.adCmdText

        ' CommandType says text, but the Execute options below run the command as a stored
        ' procedure.
        objAchievementCommand.CommandText = "ProcAchievementRate"
        objAchievementCommand.Parameters.Append(objAchievementCommand.CreateParameter("@TagName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 80, Reflection.Missing.Value))
        objAchievementCommand.Parameters.Append(objAchievementCommand.CreateParameter("@TagValue", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, Reflection.Missing.Value))
        objAchievementCommand.Parameters.Append(objAchievementCommand.CreateParameter("@Status", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput, 0, Reflection.Missing.Value))
        objAchievementCommand.Parameters.Append(objAchievementCommand.CreateParameter("@PlanValue", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamOutput, 0, Reflection.Missing.Value))
        objAchievementCommand.Parameters.Append(objAchievementCommand.CreateParameter("@AchievementRate", ADODB.DataTypeEnum.adSingle, ADODB.ParameterDirectionEnum.adParamOutput, 0, Reflection.Missing.Value))

        ' The result arrays follow the 1-based tag indexing; index 0 is unused.
        ReDim stat(0)
        ReDim planCount(0)
        ReDim achiveRate(0)
        If mTagCount >= 1 Then
            ReDim stat(mTagCount)
            ReDim planCount(mTagCount)
            ReDim achiveRate(mTagCount)
        End If

        For i = 1 To mTagCount
            objAchievementCommand.Parameters.Item("@TagName").Value = mTagName(i)
            objAchievementCommand.Parameters.Item("@TagValue").Value = mTagValue(i)

            ' One call per tag, reusing the same parameter objects with new input values.
            objAchievementCommand.Execute(, , ADODB.CommandTypeEnum.adCmdStoredProc Or ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            ' plan and rate are used only when this status is 0; any other status writes NULL for
            ' both.
            stat(i) = objAchievementCommand.Parameters.Item("@Status").Value
            planCount(i) = objAchievementCommand.Parameters.Item("@PlanValue").Value
            achiveRate(i) = objAchievementCommand.Parameters.Item("@AchievementRate").Value
        Next

        On Error GoTo L81
        objDataCommand.ActiveConnection = Con
        objDataCommand.CommandType = ADODB.CommandTypeEnum.adCmdText

        ' The table name is quoted with double quotes here, with inner quotes doubled, unlike the
        ' bracket quoting used in the CREATE and ALTER statements.
        strCmd = "INSERT """ & Replace(TableName, """", """""") & """ ([Datetime]"

        For i = 1 To mTagCount
            '以下、カラム名に"]"が含まれる場合の対応
            Dim tmpTagname As String       'タグ名
            '変換したタグ用テンポラリーを定義
            tmpTagname = Replace(mTagName(i), "]", "]]")
            ' Example with tags A and B: ([Datetime], [A], [A_plan], [A_achieve], [B], [B_plan],
            ' [B_achieve]) followed by seven placeholders, which is 1 + 3 × mTagCount.
            strCmd = strCmd & ", [" & tmpTagname & "], [" & tmpTagname & "_plan], [" & tmpTagname & "_achieve]"
        Next
        strCmd = strCmd & ") VALUES (?"
        For i = 1 To mTagCount
            strCmd = strCmd & ", ?, ?, ?"
        Next
        strCmd = strCmd & ")"

        objDataCommand.CommandText = strCmd
        ' Placeholder 0 is Datetime; tag i uses positions (i-1)*3+1 to (i-1)*3+3, so tag 2 fills
        ' 4, 5 and 6.
        objDataCommand.Parameters.Item(CInt(0)).Value = DateTime

        For i = 1 To mTagCount
            ' Status 0 writes value, plan and rate. When the existing column type does not match
            ' the tag type, all three are written as NULL and the tag is listed in NotExistColumn,
            ' but the row is still inserted.
            If stat(i) = 0 Then
                Select Case mTagDataType(i)
                    'Singleからfloatへの変更は廃止。
                    'Doubleの扱いが不明であるため、VB側がDoubleでもSingle
                    'に変換可能であるなら、SQL側はfloatに入れ込む。
                    Case "16Bit(Signed)", "16Bit(UnSigned)", "16Bit(BCD)", "16Bit(HEX)", "Bit", "32Bit(Signed)", "32Bit(UnSigned)", "32Bit(BCD)", "32Bit(HEX)", "8Bit(Signed)", "8Bit(UnSigned)", "8Bit(HEX)", "8Bit(BCD)", "Float"
                        If columntype(i) = "real" Or columntype(i) = "" Then
                            ' Real columns receive Single values, so integers beyond Single
                            ' precision are rounded.
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = CSng(mTagValue(i))
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 2)).Value = CSng(planCount(i))
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 3)).Value = CSng(achiveRate(i))
                        Else
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = DBNull.Value
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 2)).Value = DBNull.Value
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 3)).Value = DBNull.Value
                            If NotExistColumn <> "" Then
                                NotExistColumn = NotExistColumn & ","
                            End If
                            NotExistColumn = NotExistColumn & mTagName(i)
                        End If
                    Case "Double"
                        If columntype(i) = "float" Or columntype(i) = "" Then
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = CDbl(mTagValue(i))
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 2)).Value = CDbl(planCount(i))
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 3)).Value = CSng(achiveRate(i))
                        Else
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = DBNull.Value
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 2)).Value = DBNull.Value
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 3)).Value = DBNull.Value
                            If NotExistColumn <> "" Then
                                NotExistColumn = NotExistColumn & ","
                            End If
                            NotExistColumn = NotExistColumn & mTagName(i)
                        End If
                    Case "TIME", "TIME_OF_DAY", "DATE", "DATE_AND_TIME"
                        If columntype(i) = "float" Or columntype(i) = "" Then
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = CDbl(mTagValue(i))
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 2)).Value = CDbl(planCount(i))
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 3)).Value = CSng(achiveRate(i))
                        Else
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = DBNull.Value
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 2)).Value = DBNull.Value
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 3)).Value = DBNull.Value
                            If NotExistColumn <> "" Then
                                NotExistColumn = NotExistColumn & ","
                            End If
                            NotExistColumn = NotExistColumn & mTagName(i)
                        End If
                    Case Else
                        ' An unrecognised type aborts the insert and returns -5.
                        GoTo L81
                End Select

            Else
                ' A nonzero achievement status stores only the value; plan and achievement are
                ' written as NULL. Float is split from the integer types here but is handled the
                ' same way.
                Select Case mTagDataType(i)
                    'Singleからfloatへの変更は廃止。
                    'Doubleの扱いが不明であるため、VB側がDoubleでもSingle
                    'に変換可能であるなら、SQL側はfloatに入れ込む。
                    Case "16Bit(Signed)", "16Bit(UnSigned)", "16Bit(BCD)", "16Bit(HEX)", "Bit", "32Bit(Signed)", "32Bit(UnSigned)", "32Bit(BCD)", "32Bit(HEX)", "8Bit(Signed)", "8Bit(UnSigned)", "8Bit(HEX)", "8Bit(BCD)"
                        If columntype(i) = "real" Or columntype(i) = "" Then
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = CSng(mTagValue(i))
                        Else
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = DBNull.Value
                            If NotExistColumn <> "" Then
                                NotExistColumn = NotExistColumn & ","
                            End If
                            NotExistColumn = NotExistColumn & mTagName(i)
                        End If
                        objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 2)).Value = DBNull.Value
                        objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 3)).Value = DBNull.Value
                    Case "Float"
                        If columntype(i) = "real" Or columntype(i) = "" Then
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = CSng(mTagValue(i))
                        Else
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = DBNull.Value
                            If NotExistColumn <> "" Then
                                NotExistColumn = NotExistColumn & ","
                            End If
                            NotExistColumn = NotExistColumn & mTagName(i)
                        End If
                        objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 2)).Value = DBNull.Value
                        objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 3)).Value = DBNull.Value
                    Case "Double"
                        If columntype(i) = "float" Or columntype(i) = "" Then
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = CDbl(mTagValue(i))
                        Else
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = DBNull.Value
                            If NotExistColumn <> "" Then
                                NotExistColumn = NotExistColumn & ","
                            End If
                            NotExistColumn = NotExistColumn & mTagName(i)
                        End If
                        objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 2)).Value = DBNull.Value
                        objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 3)).Value = DBNull.Value
                    Case "TIME", "TIME_OF_DAY", "DATE", "DATE_AND_TIME"
                        If columntype(i) = "float" Or columntype(i) = "" Then
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = CDbl(mTagValue(i))
                        Else
                            objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 1)).Value = DBNull.Value
                            If NotExistColumn <> "" Then
                                NotExistColumn = NotExistColumn & ","
                            End If
                            NotExistColumn = NotExistColumn & mTagName(i)
                        End If
                        objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 2)).Value = DBNull.Value
                        objDataCommand.Parameters.Item(CInt((i - 1) * 3 + 3)).Value = DBNull.Value
                    Case Else
                        'Unknown DataType
                        GoTo L81
                End Select
            End If
        Next i

        ' The row is stored before the limit check, so a later -6 or -7 still leaves it in the
        ' table.
        objDataCommand.Execute()


        ' Limit phase: one procedure call per tag; statuses 1, 2 and -2 trigger a lookup of the
        ' device rows linked to the returned DeviceListId.
        On Error GoTo L82
        Dim tagStatus As Integer
        Dim tagDeviceListId As Integer
        Dim controlTagName As String
        Dim controlExistsFlag As Boolean
        Dim writeDeviceCount As Integer
        objLimitCommand.ActiveConnection = Con
        objLimitCommand.CommandType = ADODB.CommandTypeEnum.adCmdText
        objDeviceCommand.ActiveConnection = Con
        objDeviceCommand.CommandType = ADODB.CommandTypeEnum.adCmdText
        controlExistsFlag = False
        mWriteDeviceListCount = 0
        writeDeviceCount = 1
        controlTagName = ""
        ' Sized so that each tag can add at most one entry.
        ReDim mWriteDeviceList(mTagCount)

        objLimitCommand.CommandText = "ProcLimitControl"
        objLimitCommand.Parameters.Append(objLimitCommand.CreateParameter("@TagName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 80, Reflection.Missing.Value))
        objLimitCommand.Parameters.Append(objLimitCommand.CreateParameter("@TagValue", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, Reflection.Missing.Value))
        objLimitCommand.Parameters.Append(objLimitCommand.CreateParameter("@Status", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput, 0, Reflection.Missing.Value))
        objLimitCommand.Parameters.Append(objLimitCommand.CreateParameter("@DeviceListId", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamOutput, 0, Reflection.Missing.Value))

        For i = 1 To mTagCount
            objLimitCommand.Parameters.Item("@TagName").Value = mTagName(i)
            objLimitCommand.Parameters.Item("@TagValue").Value = mTagValue(i)

            objLimitCommand.Execute(, , ADODB.CommandTypeEnum.adCmdStoredProc Or ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            tagStatus = objLimitCommand.Parameters.Item("@Status").Value
            tagDeviceListId = objLimitCommand.Parameters.Item("@DeviceListId").Value

            ' Only the last tag with status -2 is kept for the error message when several tags
            ' have it.
            If tagStatus = -2 Then      '暴走
                controlExistsFlag = True
                controlTagName = mTagName(i)
            End If

            If tagStatus = 1 Or tagStatus = 2 Or tagStatus = -2 Then    'もし上限を超えた、または下回った場合
                '禁止Tagのフラグを受け取る
                objDeviceCommand.CommandText = "SELECT * FROM T_DeviceList WHERE ID = " & tagDeviceListId
                objRS.Open(objDeviceCommand, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)

                'デバイス情報獲得
                Dim rowCount As Integer
                rowCount = 0

                ' First pass counts the rows to size the array; MoveFirst then rewinds for the
                ' copy pass.
                Do While Not objRS.EOF
                    rowCount = rowCount + 1
                    objRS.MoveNext()
                Loop

                If rowCount <> 0 Then

                    objRS.MoveFirst()

                    Dim rowNo As Integer
                    Dim tmpDeviceInfo() As clsDeviceInfo
                    ' 1-based array sized to the row count; index 0 is unused.
                    ReDim tmpDeviceInfo(rowCount)

                    For rowNo = 1 To rowCount
                        tmpDeviceInfo(rowNo) = New clsDeviceInfo
                        With tmpDeviceInfo(rowNo)
                            .StationName = objRS.Fields("StationName").Value
                            .EquipmentName = objRS.Fields("EquipmentName").Value
                            .DeviceAddress = objRS.Fields("DeviceAddress").Value
                            .DataType = objRS.Fields("DataType").Value
                            ' Normalises the "Unsigned" spelling to the "UnSigned" form used by
                            ' every type comparison in this class.
                            If .DataType = "16Bit(Unsigned)" Then
                                .DataType = "16Bit(UnSigned)"
                            End If
                            If .DataType = "32Bit(Unsigned)" Then
                                .DataType = "32Bit(UnSigned)"
                            End If
                            If .DataType = "8Bit(Unsigned)" Then
                                .DataType = "8Bit(UnSigned)"
                            End If
                            ' Only String devices take their length from the Count field; all
                            ' other devices use a count of 1.
                            If .DataType = "String" Then
                                .Count = objRS.Fields("Count").Value
                            Else
                                .Count = 1
                            End If
                            ' Statuses 1 and -2 write the device row's stored Value. Status 2
                            ' writes zero instead: "0", or "" for String devices.
                            If tagStatus = 1 Or tagStatus = -2 Then
                                .Value = objRS.Fields("Value").Value
                            Else
                                If .DataType = "String" Then
                                    .Value = ""
                                Else
                                    .Value = "0"    'その他の場合"0"
                                End If
                            End If
                        End With
                        objRS.MoveNext()
                    Next

                    mWriteDeviceListCount = mWriteDeviceListCount + 1
                    ' A copy of the array is stored, and the entry is counted only when at least
                    ' one device row was found.
                    mWriteDeviceList(mWriteDeviceListCount) = VB6.CopyArray(tmpDeviceInfo)
                End If
                objRS.Close()
            End If
        Next

        ' Trims the list to the entries filled, so the valid indices are 1..mWriteDeviceListCount.
        ReDim Preserve mWriteDeviceList(mWriteDeviceListCount)

        ' Status -2 takes precedence: it returns -7 even if columns mismatched. Otherwise
        ' mismatched columns return -9, else 0. In every case the insert has already run and the
        ' device list is filled, and ErrMsg stays empty.
        If controlExistsFlag = True Then    '上限を超えた場合の処理
            Dim args(0) As String
            args(0) = controlTagName
            SetLastError(&HC0B0066E, args)
            ActualDataWrite = -7
        Else
            If NotExistColumn <> "" Then    'カラムがないタグ
                Dim args(1) As String
                args(0) = TableName
                args(1) = NotExistColumn
                SetLastError(&HC0B00684, args)
                ActualDataWrite = -9
            Else
                ActualDataWrite = 0
            End If
        End If
        objTableCommand = Nothing
        objAlterCommand = Nothing
        objDateCommand = Nothing
        objAddColumnCommand = Nothing
        objAchievementCommand = Nothing
        objDataCommand = Nothing
        objLimitCommand = Nothing
        objDeviceCommand = Nothing
        objRS = Nothing
        Exit Function

' Every handler below follows the same pattern: release all commands, close the recordset if it is
' open, record a phase-specific error, copy Err.Description and return that phase's code.
L75:
        '内部エラー
        objTableCommand = Nothing
        objAlterCommand = Nothing
        objDateCommand = Nothing
        objAddColumnCommand = Nothing
        objAchievementCommand = Nothing
        objDataCommand = Nothing
        objLimitCommand = Nothing
        objDeviceCommand = Nothing
        If Not objRS Is Nothing Then
            If objRS.State <> ADODB.ObjectStateEnum.adStateClosed Then
                objRS.Close()
            End If
        End If
        objRS = Nothing

        Dim args2(0) As String
        args2(0) = TableName
        SetLastError(&HC0B00667, args2)
        ErrMsg = Err.Description
        ActualDataWrite = -1
        Exit Function

L76:
        'テーブル作成失敗
        objTableCommand = Nothing
        objAlterCommand = Nothing
        objDateCommand = Nothing
        objAddColumnCommand = Nothing
        objAchievementCommand = Nothing
        objDataCommand = Nothing
        objLimitCommand = Nothing
        objDeviceCommand = Nothing
        If Not objRS Is Nothing Then
            If objRS.State <> ADODB.ObjectStateEnum.adStateClosed Then
                objRS.Close()
            End If
        End If
        objRS = Nothing

        Dim args3(0) As String
        args3(0) = TableName
        SetLastError(&HC0B00668, args3)
        ErrMsg = Err.Description
        ActualDataWrite = -2
        Exit Function

L77:
        'Columnチェック失敗
        objTableCommand = Nothing
        objAlterCommand = Nothing
        objDateCommand = Nothing
        objAddColumnCommand = Nothing
        objAchievementCommand = Nothing
        objDataCommand = Nothing
        objLimitCommand = Nothing
        objDeviceCommand = Nothing

        If Not objRS Is Nothing Then
            If objRS.State <> ADODB.ObjectStateEnum.adStateClosed Then
                objRS.Close()
            End If
        End If
        objRS = Nothing

        Dim args4(0) As String
        args4(0) = TableName
        SetLastError(&HC0B00669, args4)
        ErrMsg = Err.Description
        ActualDataWrite = -3
        Exit Function

L79:
        'タグ数分のカラム生成失敗
        objTableCommand = Nothing
        objAlterCommand = Nothing
        objDateCommand = Nothing
        objAddColumnCommand = Nothing
        objAchievementCommand = Nothing
        objDataCommand = Nothing
        objLimitCommand = Nothing
        objDeviceCommand = Nothing
        If Not objRS Is Nothing Then
            If objRS.State <> ADODB.ObjectStateEnum.adStateClosed Then
                objRS.Close()
            End If
        End If
        objRS = Nothing

        Dim args5(1) As String
        args5(0) = TableName
        args5(1) = strCmd
        SetLastError(&HC0B0066A, args5)
        ErrMsg = Err.Description
        ActualDataWrite = -4
        Exit Function

L81:
        'DB書き込み失敗
        objTableCommand = Nothing
        objAlterCommand = Nothing
        objDateCommand = Nothing
        objAddColumnCommand = Nothing
        objAchievementCommand = Nothing
        objDataCommand = Nothing
        objLimitCommand = Nothing
        objDeviceCommand = Nothing

        If Not objRS Is Nothing Then
            If objRS.State <> ADODB.ObjectStateEnum.adStateClosed Then
                objRS.Close()
            End If
        End If
        objRS = Nothing

        Dim args6(1) As String
        args6(0) = TableName
        args6(1) = strCmd
        SetLastError(&HC0B0066B, args6)
        ErrMsg = Err.Description
        ActualDataWrite = -5
        Exit Function

L82:
        'TagStatus取得中にエラー
        objTableCommand = Nothing
        objAlterCommand = Nothing
        objDateCommand = Nothing
        objAddColumnCommand = Nothing
        objAchievementCommand = Nothing
        objDataCommand = Nothing
        objLimitCommand = Nothing
        objDeviceCommand = Nothing

        If Not objRS Is Nothing Then
            If objRS.State <> ADODB.ObjectStateEnum.adStateClosed Then
                objRS.Close()
            End If
        End If
        objRS = Nothing

        Dim args7(1) As String
        If i = 0 Then
            args7(0) = ""
            args7(1) = ""
        Else
            args7(0) = mTagName(i)
            args7(1) = VB6.Format(mTagValue(i))
        End If
        SetLastError(&HC0B0066C, args7)
        ErrMsg = Err.Description
        ActualDataWrite = -6
        Exit Function

L83:
        '達成率取得中にエラー
        objTableCommand = Nothing
        objAlterCommand = Nothing
        objDateCommand = Nothing
        objAddColumnCommand = Nothing
        objAchievementCommand = Nothing
        objDataCommand = Nothing
        objLimitCommand = Nothing
        objDeviceCommand = Nothing

        If Not objRS Is Nothing Then
            If objRS.State <> ADODB.ObjectStateEnum.adStateClosed Then
                objRS.Close()
            End If
        End If
        objRS = Nothing

        Dim args8(1) As String
        If i = 0 Then
            args8(0) = ""
            args8(1) = ""
        Else
            args8(0) = mTagName(i)
            args8(1) = VB6.Format(mTagValue(i))
        End If
        SetLastError(&HC0B0066D, args8)
        ErrMsg = Err.Description
        ActualDataWrite = -8
    End Function

    '****************************************************
    '*** 機能 : デバイス情報（SQL Fatch結果）アクセスプロパティ
    '*** 引数 : Index   読み込み元
    '*** 戻値 : cTagDeviceInfo(Index)   単一デバイス情報
    '*** 備考 : なし
    '****************************************************

    Default Friend ReadOnly Property WriteDeviceList(ByVal Index As Integer) As clsDeviceInfo()
        Get
            ' Default property, so instance(n) returns the device array for the n-th triggered
            ' tag, with n in 1..WriteDeviceListCount. The stored Object is converted late-bound to
            ' clsDeviceInfo().
            WriteDeviceList = mWriteDeviceList(Index)
        End Get
    End Property

    '****************************************************
    '*** 機能 : デバイス情報カウント（SQL Fatch結果）アクセスプロパティ
    '*** 引数 : なし
    '*** 戻値 : cTagDeviceInfo.Count 読み込み値発見数
    '*** 備考 : なし
    '****************************************************

    ReadOnly Property WriteDeviceListCount() As Integer
        Get
            ' Reset to 0 by TagNameValueClear and at the start of the limit phase of
            ' ActualDataWrite.
            WriteDeviceListCount = mWriteDeviceListCount
        End Get
    End Property
End Class
