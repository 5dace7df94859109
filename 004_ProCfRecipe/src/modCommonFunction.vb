' Shared constants and standalone helper functions: text separators, SQL connection settings,
' result codes, node types, and routines that format the assembly version, check a text box for an
' in-range whole number, convert text to a value typed by a data type label, and validate a table
' name. The functions keep no shared state and do not call each other. Callers compare their Short
' results against the code constants declared here. Option Strict Off is what allows
' ValidateTableName to call the late-bound regular expression object.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math

Module modCommonFunction

#Region " Definitions "

    Public Const constLogSeparator As String = ":"
    Public Const constPathSeparator As String = "\"
    Public Const constSymbolSeparator As String = "."
    Public Const constRecipeIDSeparator As String = " / "

    '共通定数
    Public Const constOKSelect As Short = 1
    Public Const constCancelSelect As Short = 2

    '「SQL」設定
    Public Const constServerName As String = "(local)\SQLEXPRESS"       'sa
    Public Const constDBName As String = "MESActionDB"
    Public Const constConnectionTime As Short = 10 '接続タイムアウト(秒)
    Public Const constRetryCount As Short = 3   'リトライ回数
    Public Const constSQLTimeout As Short = 30  'SQL自動リトライアウト(秒)
    ''' <summary>
    ''' 32767 is the largest value a Short can hold, so this is the top of the range for a Short
    ''' timeout.
    ''' </summary>
    Public Const constSQLTimeoutmax As Short = 32767  'SQL自動リトライアウトMAX(秒)

    Public Const NodeCheckTimeOut As Short = 3000   'Nodeﾁｪｯｸ時のタイムアウト時間

    'コード定義
    Public Const constOK As Short = 0           '成功
    ''' <summary>
    ''' Negative codes mark failures, so callers can test for any failure with a less-than-zero
    ''' check.
    ''' </summary>
    Public Const constFailer As Short = -1      '失敗
    Public Const constAlreadyConnect As Short = -2      '接続済み

    'レシピテーブル名整合性チェック
    Public Const constTableNameOK As Short = 0          '成功
    ''' <summary>
    ''' ValidateTableName starts at 0 (constTableNameOK) and changes its result only when one of
    ''' these failures is found.
    ''' </summary>
    Public Const constTableNameError As Short = -1      'テーブル名 半角英数字,"_",ハイフン
    Public Const constTableNameLong As Short = -2       'テーブル名 59文字以上NG
    Public Const constTableNameUnderber As Short = -3   'テーブル名 先頭アンダーバーNG

    Public Enum enumNodeType
        ProServer   '0:
        AGP         '1:
        GP          '2:
        WinGP       '3:
        ''' <summary>
        ''' unknown shares the value 0 with ProServer, so a comparison by value cannot tell them
        ''' apart.
        ''' </summary>
        unknown = 0 '0: a node the CF actions skip (005)
    End Enum


#End Region


#Region "Function GetVersionInformation"
    ''' <summary>
    ''' Builds "major.minor.build" with the minor part padded to two digits and the build part to
    ''' three; for example, file version 1, 2, 5 gives "1.02.005".
    ''' </summary>
    Public Function GetVersionInformation() As String
        GetVersionInformation = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMajorPart _
                    & "." & VB6.Format(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileMinorPart, "00") _
                    & "." & VB6.Format(System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location).FileBuildPart, "000")

    End Function
#End Region


#Region "Function CheckInputNumericDataRange"

    Public Function CheckInputNumericDataRange(ByRef TextBoxName As System.Windows.Forms.TextBox, ByVal UpperLimit As Double, ByVal LowerLimit As Double) As Boolean
        '-------------------------------------------------------------------------------
        '   機能        :入力データの範囲チェック
        '   返り値      :True:有効データ，False:無効データ
        '   機能説明    :
        '-------------------------------------------------------------------------------
        CheckInputNumericDataRange = False

        With TextBoxName
            'Ａ_00052
            '入力データの範囲チェック
            Dim InputData As String
            InputData = .Text
            ' The loop accepts only ASCII digits (codes 48 to 57), so a sign, decimal point or
            ' space makes the function return False, and "-5" fails at its first character.
            Dim LenData As Short = VB.Len(InputData)
            Dim n As Short
            Dim m As Short
            '数字チェック
            For n = 1 To LenData
                m = Asc(VB.Mid(InputData, n, 1))
                If (m < 48 Or m > 57) Then Exit Function
            Next n
            'クリア時
            If .Text = vbNullString Then
            Else
                ' Empty text skips this branch and returns False. Otherwise the range is
                ' inclusive: with limits 100 to 200, "150" and "200" return True and "201" returns
                ' False.
                If CDbl(.Text) < LowerLimit Or CDbl(.Text) > UpperLimit Then Exit Function
                CheckInputNumericDataRange = True
            End If

        End With


    End Function
#End Region


    Function ChangeData(ByVal SetVal As String, ByVal DataType As String) As Object
        ' If any conversion fails, for example on non-numeric text or an overflowing Short,
        ' control jumps to the label and the function returns the Nothing set below.
        On Error GoTo ChangeData_Err

        Dim dTempVal As Double
        ' An unrecognised DataType falls through to Case Else and returns this plain new Object,
        ' not Nothing.
        Dim objResultVal As New Object

        ChangeData = Nothing

        'Determines the data type.
        Select Case DataType
            Case "16Bit(Signed)", "16Bit(UnSigned)", "16Bit(HEX)", "16Bit(BCD)", "Bit" '1Word 0x0000-0xFFFF(唯一16bit)、-32768~32767、0~65535
                dTempVal = CDbl(SetVal) '変数型が異なるとCInt(HEX値"8000"以上)などで定数オーバとエラーになる？？？
                ' Unsigned and hex values above 32767 are wrapped into the signed 16-bit range:
                ' 65535 gives -1 and 40000 gives -25536. Inputs below -32768 overflow and return
                ' Nothing.
                If dTempVal > 32767 Then
                    objResultVal = CShort(dTempVal - 65536)    'HEXでは8000-FFFFを -32768-（-（65536-32768)-1)で-1~-32767に詰める
                Else
                    objResultVal = CShort(dTempVal)
                End If

            Case "32Bit(Signed)", "32Bit(UnSigned)", "32Bit(HEX)", "32Bit(BCD)"          '2Word  0x00000000-0xFFFFFFFF(唯一32bit)、-2147483648~2147483647、0~4294967295
                dTempVal = CDbl(SetVal) '変数型が異なるとCInt(HEX値"8000"以上)などで定数オーバとエラーになる？？？ 
                ' The same wrap applies at 32 bits, so 4294967295 gives -1 and 3000000000 gives
                ' -1294967296.
                If dTempVal > 2147483647 Then
                    objResultVal = CInt(dTempVal - 4294967296)
                Else
                    objResultVal = CInt(dTempVal)
                End If

            Case "Float"
                objResultVal = CSng(SetVal)
            Case "Double"
                objResultVal = CDbl(SetVal)
            Case "String"
                objResultVal = SetVal

                'Ａ_00064
                'Type毎の範囲に対応
            Case "8Bit(Signed)", "8Bit(UnSigned)", "8Bit(HEX)", "8Bit(BCD)" '1Word 0x00-0xFF(レジスタ上位8bit固定）、-128~127(Signed)、0~255(Usigned 、HEX、BCD)
                dTempVal = CDbl(SetVal)
                ' 8-bit values are wrapped around 256 but stored as Short, so 255 gives -1 and 200
                ' gives -56.
                If dTempVal > 127 Then
                    objResultVal = CShort(dTempVal - 256) '0xFFはオーバーフローのため、-1として処理
                Else
                    objResultVal = CShort(dTempVal)
                End If

            Case "TIME", "TIME_OF_DAY", "DATE", "DATE_AND_TIME"   '2WORD
                objResultVal = CDbl(SetVal)

            Case Else


        End Select

        ' Returning here keeps execution from reaching the error label.
        Return objResultVal

ChangeData_Err:
    End Function

    Public Function ValidateTableName(ByRef TableName As String) As Short
        Dim i As Short
        'テーブル名正当性チェック関係
        Dim S1 As Short
        'Ａ_00137
        S1 = Asc(Left(TableName & " ", 1))      '先頭文字チェック
        If 48 <= S1 And S1 <= 57 Then           'テーブル名の先頭はアルファベット始まり
            ValidateTableName = constTableNameError
        End If
        ' Each check overwrites the result, so when several rules fail, the last failing check
        ' decides the code returned.
        For i = 1 To Len(TableName)
            Select Case Mid(TableName, i, 1)
                '        ＜命名規則＞　使用可能文字①：アルファベット(a-z、A-Z）　②：数字(0-9)　③：_(半角アンダーバー)　④：-(ハイフン)

                'case "(",")"をパラメータ等で使用している為、 テーブル名に使用すると
                'テーブル名一覧にて不具合が発生

                Case " ", "+", "-", "*", "/", "%", "&", "^", "|", "<", ">", "\", ":", "@", ".", ",", """", "[", "]", "#", "?", "\", "="
                    ValidateTableName = constTableNameError
            End Select
        Next i

        If TableName = vbNullString Then
            ValidateTableName = -1
        End If

        '長さチェック
        If System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(TableName) > 122 Then
            ValidateTableName = constTableNameLong
        End If

        '[_]以外の文字を含むこと
        Dim re
        re = VB.CreateObject("VBScript.RegExp")
        ' The pattern matches any character other than an underscore. No match means the name is
        ' all underscores or empty, so an empty name ends with constTableNameUnderber rather than
        ' -1.
        re.Pattern = "[^\_]"
        re.Global = True
        If Not re.Test(TableName) Then
            ValidateTableName = constTableNameUnderber
            Return ValidateTableName
        End If

    End Function


End Module
