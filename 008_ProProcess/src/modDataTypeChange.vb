' Translates a data type between three forms: the text shown to the user, read from the string
' resources under IDs 501 to 520; a numeric code from 1 to 20; and a fixed English name such as
' "16Bit(HEX)" kept in the database. Every conversion is a Select Case over the same twenty types
' in the same order, so code n pairs with resource ID 500 + n and with the n-th name constant.
' Input that matches nothing gives 0 from the numeric converters and Nothing from the string
' converters, and does not raise. The module keeps no state, so its functions can be called in any
' order and combined freely, for example name to code and then code to display text.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility.VB6

Module modDataTypeChange

    ''' <summary>
    ''' The caption constants hold resource IDs 501 to 520, one per type, in the same order as the
    ''' numeric codes, so BIT_CAPTION 501 goes with code 1. The functions below pass literal IDs to
    ''' LoadResString, not these constants, so changing a constant here does not change any
    ''' conversion.
    ''' </summary>
    Public Const BIT_CAPTION As Short = 501
    Public Const SIGNED_16BIT_CAPTION As Short = 502
    Public Const UNSIGNED_16BIT_CAPTION As Short = 503
    Public Const HEX_16BIT_CAPTION As Short = 504
    Public Const BCD_16BIT_CAPTION As Short = 505
    Public Const SIGNED_32BIT_CAPTION As Short = 506
    Public Const UNSIGNED_32BIT_CAPTION As Short = 507
    Public Const HEX_32BIT_CAPTION As Short = 508
    Public Const BCD_32BIT_CAPTION As Short = 509
    Public Const FLOAT_CAPTION As Short = 510
    Public Const DOUBLE_CAPTION As Short = 511
    Public Const STRING_CAPTION As Short = 512
    Public Const SIGNED_8BIT_CAPTION As Short = 513
    Public Const UNSIGNED_8BIT_CAPTION As Short = 514
    Public Const HEX_8BIT_CAPTION As Short = 515
    Public Const BCD_8BIT_CAPTION As Short = 516
    Public Const TIME_CAPTION As Short = 517
    Public Const TIME_OF_DAY_CAPTION As Short = 518
    Public Const DATE_CAPTION As Short = 519
    Public Const DATE_AND_TIME_CAPTION As Short = 520

    ''' <summary>
    ''' These names are the stored form of each type and are compared with the input as whole
    ''' strings, so spacing and parentheses must match exactly. Their order matches the caption
    ''' constants above, pairing constBit with 501 and code 1.
    ''' </summary>
    Public Const constBit As String = "Bit"
    Public Const constSignedWord As String = "16Bit(Signed)"
    Public Const constUnsignedWord As String = "16Bit(UnSigned)"
    Public Const constHexWord As String = "16Bit(HEX)"
    Public Const constBCDWord As String = "16Bit(BCD)"
    Public Const constSignedDWord As String = "32Bit(Signed)"
    Public Const constUnsignedDWord As String = "32Bit(UnSigned)"
    Public Const constHexDWord As String = "32Bit(HEX)"
    Public Const constBCDDWord As String = "32Bit(BCD)"
    Public Const constFloat As String = "Float"
    ''' <summary>
    ''' constReal holds "Double" and pairs with resource 511 and code 11.
    ''' </summary>
    Public Const constReal As String = "Double"
    Public Const constString As String = "String"
    Public Const constSignedByte As String = "8Bit(Signed)"
    Public Const constUnsignedByte As String = "8Bit(UnSigned)"
    Public Const constHexByte As String = "8Bit(HEX)"
    Public Const constBCDByte As String = "8Bit(BCD)"
    Public Const constTime As String = "TIME"
    Public Const constTimeOfDay As String = "TIME_OF_DAY"
    Public Const constDate As String = "DATE"
    Public Const constDateAndTime As String = "DATE_AND_TIME"

    '***************************************************************************************
    '   FUNCTION    : DataTypeDispStringToNum
    '
    '   DISCRIPTION : データ型の文字列をデータベースに登録する値に変換する関数
    '
    '   ARGUMENT    : DataType      データ型
    '
    '   RETURN      : 変換後のデータ型
    '
    '***************************************************************************************
    Public Function DataTypeDispStringToNum(ByVal DataType As String) As Short

        ' Each Case calls LoadResString when it is reached, top to bottom, until one equals
        ' DataType, so an unknown string loads all twenty resources before reaching Case Else. If
        ' two resources held the same text, the earlier case would win and the later code could
        ' never be produced from display text.
        Select Case DataType
            ' Resource 501 gives code 1, and each later case keeps the offset of 500; for example,
            ' the text of resource 508 returns 8.
            Case LoadResString(501)
                DataTypeDispStringToNum = 1

            Case LoadResString(502)
                DataTypeDispStringToNum = 2

            Case LoadResString(503)
                DataTypeDispStringToNum = 3

            Case LoadResString(504)
                DataTypeDispStringToNum = 4

            Case LoadResString(505)
                DataTypeDispStringToNum = 5

            Case LoadResString(506)
                DataTypeDispStringToNum = 6

            Case LoadResString(507)
                DataTypeDispStringToNum = 7

            Case LoadResString(508)
                DataTypeDispStringToNum = 8

            Case LoadResString(509)
                DataTypeDispStringToNum = 9

            Case LoadResString(510)
                DataTypeDispStringToNum = 10

            Case LoadResString(511)
                DataTypeDispStringToNum = 11

            Case LoadResString(512)
                DataTypeDispStringToNum = 12

            Case LoadResString(513)
                DataTypeDispStringToNum = 13

            Case LoadResString(514)
                DataTypeDispStringToNum = 14

            Case LoadResString(515)
                DataTypeDispStringToNum = 15

            Case LoadResString(516)
                DataTypeDispStringToNum = 16

            ' The four time and date types take codes 17 to 20, after the 8-bit types. Numeric
            ' order therefore does not follow bit width, since codes 13 to 16 hold the 8-bit
            ' types.
            Case LoadResString(517)
                DataTypeDispStringToNum = 17

            Case LoadResString(518)
                DataTypeDispStringToNum = 18

            Case LoadResString(519)
                DataTypeDispStringToNum = 19

            Case LoadResString(520)
                DataTypeDispStringToNum = 20

            ' 0 is outside the range 1 to 20 and marks an unrecognized display string. Passing it
            ' to DataTypeNumToDispString gives Nothing.
            Case Else
                DataTypeDispStringToNum = 0
        End Select

    End Function

    '***************************************************************************************
    '   FUNCTION    : DataTypeNumToDispString
    '
    '   DISCRIPTION : データ型の数値を表示するための文字列に変換する
    '
    '   ARGUMENT    : DataType      データ型
    '
    '   RETURN      : 変換後のデータ型
    '
    '***************************************************************************************
    Public Function DataTypeNumToDispString(ByVal DataType As Short) As String

        ' Inverse of DataTypeDispStringToNum: code n returns the resource at 500 + n. For example,
        ' 12 loads resource 512, the same text DataTypeDBStringToDispString returns for "String".
        Select Case DataType
            Case 1
                DataTypeNumToDispString = LoadResString(501)

            Case 2
                DataTypeNumToDispString = LoadResString(502)

            Case 3
                DataTypeNumToDispString = LoadResString(503)

            Case 4
                DataTypeNumToDispString = LoadResString(504)

            Case 5
                DataTypeNumToDispString = LoadResString(505)

            Case 6
                DataTypeNumToDispString = LoadResString(506)

            Case 7
                DataTypeNumToDispString = LoadResString(507)

            Case 8
                DataTypeNumToDispString = LoadResString(508)

            Case 9
                DataTypeNumToDispString = LoadResString(509)

            Case 10
                DataTypeNumToDispString = LoadResString(510)

            Case 11
                DataTypeNumToDispString = LoadResString(511)

            Case 12
                DataTypeNumToDispString = LoadResString(512)

            Case 13
                DataTypeNumToDispString = LoadResString(513)

            Case 14
                DataTypeNumToDispString = LoadResString(514)

            Case 15
                DataTypeNumToDispString = LoadResString(515)

            Case 16
                DataTypeNumToDispString = LoadResString(516)

            Case 17
                DataTypeNumToDispString = LoadResString(517)

            Case 18
                DataTypeNumToDispString = LoadResString(518)

            Case 19
                DataTypeNumToDispString = LoadResString(519)

            Case 20
                DataTypeNumToDispString = LoadResString(520)

            ' Codes 0, negatives and anything above 20 return Nothing rather than a resource
            ' string. Callers that call methods on the result must check for Nothing first.
            Case Else
                DataTypeNumToDispString = Nothing
        End Select

    End Function

    '***************************************************************************************
    '   FUNCTION    : DataTypeDBStringToDispString
    '
    '   DISCRIPTION : データベースに登録されているデータ型の文字列を見せるための文字列に変換する
    '
    '   ARGUMENT    : DataType      データ型
    '
    '   RETURN      : 変換後のデータ型
    '
    '***************************************************************************************
    Public Function DataTypeDBStringToDispString(ByVal DataType As String) As String

        ' Compares the stored English name with the constants and returns the display text for the
        ' same type. The returned text depends on the resource table, while the stored name does
        ' not.
        Select Case DataType
            ' "Bit" maps to resource 501, the same text DataTypeNumToDispString returns for code
            ' 1.
            Case constBit
                DataTypeDBStringToDispString = LoadResString(501)

            Case constSignedWord
                DataTypeDBStringToDispString = LoadResString(502)

            Case constUnsignedWord
                DataTypeDBStringToDispString = LoadResString(503)

            Case constHexWord
                DataTypeDBStringToDispString = LoadResString(504)

            Case constBCDWord
                DataTypeDBStringToDispString = LoadResString(505)

            Case constSignedDWord
                DataTypeDBStringToDispString = LoadResString(506)

            Case constUnsignedDWord
                DataTypeDBStringToDispString = LoadResString(507)

            Case constHexDWord
                DataTypeDBStringToDispString = LoadResString(508)

            Case constBCDDWord
                DataTypeDBStringToDispString = LoadResString(509)

            Case constFloat
                DataTypeDBStringToDispString = LoadResString(510)

            Case constReal
                DataTypeDBStringToDispString = LoadResString(511)

            Case constString
                DataTypeDBStringToDispString = LoadResString(512)

            Case constSignedByte
                DataTypeDBStringToDispString = LoadResString(513)

            Case constUnsignedByte
                DataTypeDBStringToDispString = LoadResString(514)

            Case constHexByte
                DataTypeDBStringToDispString = LoadResString(515)

            Case constBCDByte
                DataTypeDBStringToDispString = LoadResString(516)

            Case constTime
                DataTypeDBStringToDispString = LoadResString(517)

            Case constTimeOfDay
                DataTypeDBStringToDispString = LoadResString(518)

            Case constDate
                DataTypeDBStringToDispString = LoadResString(519)

            Case constDateAndTime
                DataTypeDBStringToDispString = LoadResString(520)

            ' Any name outside the twenty constants, including one that differs only in spacing,
            ' returns Nothing.
            Case Else
                DataTypeDBStringToDispString = Nothing
        End Select

    End Function

    '***************************************************************************************
    '   FUNCTION    : DataTypeDispStringToDBString
    '
    '   DISCRIPTION : データ型の文字列をデータベースに登録するものに変換する
    '
    '   ARGUMENT    : DataType      データ型
    '
    '   RETURN      : 変換後のデータ型
    '
    '***************************************************************************************
    Public Function DataTypeDispStringToDBString(ByVal DataType As String) As String

        ' Reverse of DataTypeDBStringToDispString. Like DataTypeDispStringToNum, it loads
        ' resources case by case until one matches, so the input must equal the loaded resource
        ' text exactly. For example, the text of resource 504 returns "16Bit(HEX)".
        Select Case DataType
            Case LoadResString(501)
                DataTypeDispStringToDBString = constBit

            Case LoadResString(502)
                DataTypeDispStringToDBString = constSignedWord

            Case LoadResString(503)
                DataTypeDispStringToDBString = constUnsignedWord

            Case LoadResString(504)
                DataTypeDispStringToDBString = constHexWord

            Case LoadResString(505)
                DataTypeDispStringToDBString = constBCDWord

            Case LoadResString(506)
                DataTypeDispStringToDBString = constSignedDWord

            Case LoadResString(507)
                DataTypeDispStringToDBString = constUnsignedDWord

            Case LoadResString(508)
                DataTypeDispStringToDBString = constHexDWord

            Case LoadResString(509)
                DataTypeDispStringToDBString = constBCDDWord

            Case LoadResString(510)
                DataTypeDispStringToDBString = constFloat

            Case LoadResString(511)
                DataTypeDispStringToDBString = constReal

            Case LoadResString(512)
                DataTypeDispStringToDBString = constString

            Case LoadResString(513)
                DataTypeDispStringToDBString = constSignedByte

            Case LoadResString(514)
                DataTypeDispStringToDBString = constUnsignedByte

            Case LoadResString(515)
                DataTypeDispStringToDBString = constHexByte

            Case LoadResString(516)
                DataTypeDispStringToDBString = constBCDByte

            Case LoadResString(517)
                DataTypeDispStringToDBString = constTime

            Case LoadResString(518)
                DataTypeDispStringToDBString = constTimeOfDay

            Case LoadResString(519)
                DataTypeDispStringToDBString = constDate

            ' The last resource, 520, maps to constDateAndTime. Adding a type means extending this
            ' list and the other four functions at the same position.
            Case LoadResString(520)
                DataTypeDispStringToDBString = constDateAndTime

            ' Unrecognized display text yields Nothing. Passing that to DataTypeDBStringToNum then
            ' gives 0, because none of the constants is empty.
            Case Else
                DataTypeDispStringToDBString = Nothing
        End Select

    End Function

    '***************************************************************************************
    '   FUNCTION    : DataTypeDBStringToNum
    '
    '   DISCRIPTION : データベースに登録されている文字列を数値に変換する関数
    '
    '   ARGUMENT    : DataType      データ型
    '
    '   RETURN      : 変換後のデータ型
    '
    '***************************************************************************************
    Public Function DataTypeDBStringToNum(ByVal DataType As String) As Short

        ' Only constants are compared here, so no resources are loaded. For example, "8Bit(BCD)"
        ' returns 16, and DataTypeNumToDispString(16) then loads resource 516, the same text
        ' DataTypeDBStringToDispString gives for "8Bit(BCD)".
        Select Case DataType
            Case constBit
                DataTypeDBStringToNum = 1

            Case constSignedWord
                DataTypeDBStringToNum = 2

            Case constUnsignedWord
                DataTypeDBStringToNum = 3

            Case constHexWord
                DataTypeDBStringToNum = 4

            Case constBCDWord
                DataTypeDBStringToNum = 5

            Case constSignedDWord
                DataTypeDBStringToNum = 6

            Case constUnsignedDWord
                DataTypeDBStringToNum = 7

            Case constHexDWord
                DataTypeDBStringToNum = 8

            Case constBCDDWord
                DataTypeDBStringToNum = 9

            ' "Float" gives 10 and constReal ("Double") gives 11, keeping the same positions as
            ' resources 510 and 511.
            Case constFloat
                DataTypeDBStringToNum = 10

            Case constReal
                DataTypeDBStringToNum = 11

            Case constString
                DataTypeDBStringToNum = 12

            Case constSignedByte
                DataTypeDBStringToNum = 13

            Case constUnsignedByte
                DataTypeDBStringToNum = 14

            Case constHexByte
                DataTypeDBStringToNum = 15

            Case constBCDByte
                DataTypeDBStringToNum = 16

            Case constTime
                DataTypeDBStringToNum = 17

            Case constTimeOfDay
                DataTypeDBStringToNum = 18

            Case constDate
                DataTypeDBStringToNum = 19

            Case constDateAndTime
                DataTypeDBStringToNum = 20

            ' 0 is returned for any name outside the twenty constants, the same failure value as
            ' DataTypeDispStringToNum, so callers can check both converters for 0 in the same way.
            Case Else
                DataTypeDBStringToNum = 0
        End Select

    End Function


End Module
