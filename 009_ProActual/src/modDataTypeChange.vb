Option Strict Off
Option Explicit On
''' <summary>
''' Each data type appears in three forms that must stay in step: a caption resource (str501 to
''' str520), a database key (constBit to constDateAndTime) and a numeric code from 1 to 20. Adding a
''' type means extending the constants and all five functions below together.
''' </summary>
Module modDataTypeChange
    ''' <summary>
    ''' The caption ids double as resource names and sit 500 above the numeric code. For example,
    ''' SIGNED_32BIT_CAPTION = 506 pairs with My.Resources.str506 and with code 6.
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
    ''' <summary>
    ''' The 8-bit types come after String (codes 13 to 16) rather than next to the 16-bit ones.
    ''' Sorting by code therefore does not group types by width.
    ''' </summary>
    Public Const SIGNED_8BIT_CAPTION As Short = 513
    Public Const UNSIGNED_8BIT_CAPTION As Short = 514
    Public Const HEX_8BIT_CAPTION As Short = 515
    Public Const BCD_8BIT_CAPTION As Short = 516
    ''' <summary>
    ''' The time and date types continue the sequence at 517 to 520. A new type would take 521 and
    ''' code 21, so no existing code shifts.
    ''' </summary>
    Public Const TIME_CAPTION As Short = 517
    Public Const TIME_OF_DAY_CAPTION As Short = 518
    Public Const DATE_CAPTION As Short = 519
    Public Const DATE_AND_TIME_CAPTION As Short = 520


    '' ウィンドウＤＬＬのデータタイプ（DB保存用）
    Public Const constBit As String = "Bit"                     '単数／複数ビット
    ''' <summary>
    ''' These keys, together with constBit, are the text kept in the database. Changing one makes
    ''' existing saved values convert to 0 or Nothing instead of a type.
    ''' </summary>
    Public Const constSignedWord As String = "16Bit(Signed)"    '17以上の整数／負の整数  SHORT型
    Public Const constUnsignedWord As String = "16Bit(UnSigned)"    '0以上の整数 SHORT型
    Public Const constHexWord As String = "16Bit(HEX)"            '気にしない UNSIGNED SHORT型
    Public Const constBCDWord As String = "16Bit(BCD)"            '気にしない UNSIGNED SHORT型
    Public Const constSignedDWord As String = "32Bit(Signed)"
    Public Const constUnsignedDWord As String = "32Bit(UnSigned)"
    Public Const constHexDWord As String = "32Bit(HEX)"           '気にしない  UNSIGNED INT型
    Public Const constBCDDWord As String = "32Bit(BCD)"           '気にしない  UNSIGNED INT型
    Public Const constFloat As String = "Float"                 '浮動小数点数 
    Public Const constReal As String = "Double"                    '倍精度小数点数 
    Public Const constString As String = "String"                '文字列
    Public Const constSignedByte As String = "8Bit(Signed)"    '17以上の整数／負の整数  SHORT型
    Public Const constUnsignedByte As String = "8Bit(UnSigned)"    '0以上の整数 SHORT型
    Public Const constHexByte As String = "8Bit(HEX)"            '気にしない UNSIGNED SHORT型
    Public Const constBCDByte As String = "8Bit(BCD)"            '気にしない UNSIGNED SHORT型
    Public Const constTime As String = "TIME"                   '時間
    Public Const constTimeOfDay As String = "TIME_OF_DAY"       '一日の時間
    Public Const constDate As String = "DATE"                   '日付
    Public Const constDateAndTime As String = "DATE_AND_TIME"   '日付／時間

    '#####################################################################################################
    'データ型の相互変換
    '#####################################################################################################
    Function DataTypeDispStringToNum(ByVal DataType As String) As Short
        ' Input is matched against the caption text the resources return, not against the database
        ' keys. Cases are tried top to bottom and the first equal one wins, so if two captions
        ' were identical, the later type could never be returned.
        Select Case DataType
            Case My.Resources.str501    'Bit
                DataTypeDispStringToNum = 1
            Case My.Resources.str502    '16Bit Signed
                DataTypeDispStringToNum = 2
            Case My.Resources.str503    '16Bit Unsigned
                DataTypeDispStringToNum = 3
            Case My.Resources.str504    '16Bit HEX
                DataTypeDispStringToNum = 4
            Case My.Resources.str505    '16Bit BCD
                DataTypeDispStringToNum = 5
            Case My.Resources.str506    '32Bit Signed
                DataTypeDispStringToNum = 6
            Case My.Resources.str507    '32Bit Unsigned
                DataTypeDispStringToNum = 7
            Case My.Resources.str508    '32Bit HEX
                DataTypeDispStringToNum = 8
            Case My.Resources.str509    '32Bit BCD
                DataTypeDispStringToNum = 9
            Case My.Resources.str510    'Float
                DataTypeDispStringToNum = 10
            Case My.Resources.str511    'Double
                DataTypeDispStringToNum = 11
            Case My.Resources.str512    'String
                DataTypeDispStringToNum = 12
            Case My.Resources.str513    '8Bit Signed
                DataTypeDispStringToNum = 13
            Case My.Resources.str514    '8Bit Unsigned
                DataTypeDispStringToNum = 14
            Case My.Resources.str515    '8Bit HEX
                DataTypeDispStringToNum = 15
            Case My.Resources.str516    '8Bit BCD
                DataTypeDispStringToNum = 16
            Case My.Resources.str517    'Time
                DataTypeDispStringToNum = 17
            Case My.Resources.str518    'Time of Day
                DataTypeDispStringToNum = 18
            Case My.Resources.str519    'Date
                DataTypeDispStringToNum = 19
            Case My.Resources.str520    'Date and Time
                DataTypeDispStringToNum = 20
            Case Else
                ' 0 marks an unknown caption. Valid codes start at 1, so callers can test for 0.
                DataTypeDispStringToNum = 0
        End Select
    End Function

    ''' <summary>
    ''' This is the inverse of DataTypeDispStringToNum: code N maps to resource str(500+N), for
    ''' example 13 to str513.
    ''' </summary>
    Function DataTypeNumToDispString(ByVal DataType As Short) As String
        Select Case DataType
            Case 1
                DataTypeNumToDispString = My.Resources.str501   'Bit
            Case 2
                DataTypeNumToDispString = My.Resources.str502   '16Bit Signed
            Case 3
                DataTypeNumToDispString = My.Resources.str503   '16Bit Unsigned
            Case 4
                DataTypeNumToDispString = My.Resources.str504   '16Bit HEX
            Case 5
                DataTypeNumToDispString = My.Resources.str505   '16Bit BCD
            Case 6
                DataTypeNumToDispString = My.Resources.str506   '32Bit Signed
            Case 7
                DataTypeNumToDispString = My.Resources.str507   '32Bit Unsigned
            Case 8
                DataTypeNumToDispString = My.Resources.str508   '32Bit HEX
            Case 9
                DataTypeNumToDispString = My.Resources.str509   '32Bit BCD
            Case 10
                DataTypeNumToDispString = My.Resources.str510   'Float
            Case 11
                DataTypeNumToDispString = My.Resources.str511   'Double
            Case 12
                DataTypeNumToDispString = My.Resources.str512   'String
            Case 13
                DataTypeNumToDispString = My.Resources.str513   '8Bit Signed
            Case 14
                DataTypeNumToDispString = My.Resources.str514   '8Bit Unsigned
            Case 15
                DataTypeNumToDispString = My.Resources.str515   '8Bit HEX
            Case 16
                DataTypeNumToDispString = My.Resources.str516   '8Bit BCD
            Case 17
                DataTypeNumToDispString = My.Resources.str517   'Time
            Case 18
                DataTypeNumToDispString = My.Resources.str518   'Time of Day
            Case 19
                DataTypeNumToDispString = My.Resources.str519   'Date
            Case 20
                DataTypeNumToDispString = My.Resources.str520   'Date and Time
            Case Else
                ' Codes outside 1 to 20, including the 0 returned by a failed lookup, give
                ' Nothing. An unknown value therefore stays unknown through a round trip instead
                ' of raising an error.
                DataTypeNumToDispString = Nothing
        End Select
    End Function

    ''' <summary>
    ''' This converts a stored key to its caption. A key must equal one of the constants as written;
    ''' anything else returns Nothing.
    ''' </summary>
    Function DataTypeDBStringToDispString(ByVal DataType As String) As String
        Select Case DataType
            Case constBit                   'Bit
                DataTypeDBStringToDispString = My.Resources.str501   'Bit
            Case constSignedWord            '16Bit Signed
                DataTypeDBStringToDispString = My.Resources.str502   '16Bit Signed
            Case constUnsignedWord          '16Bit Unsigned
                DataTypeDBStringToDispString = My.Resources.str503   '16Bit Unsigned
            Case constHexWord               '16Bit HEX
                DataTypeDBStringToDispString = My.Resources.str504   '16Bit HEX
            Case constBCDWord               '16Bit BCD
                DataTypeDBStringToDispString = My.Resources.str505   '16Bit BCD
            Case constSignedDWord           '32Bit Signed
                DataTypeDBStringToDispString = My.Resources.str506   '32Bit Signed
            Case constUnsignedDWord         '32Bit Unsigned
                DataTypeDBStringToDispString = My.Resources.str507   '32Bit Unsigned
            Case constHexDWord              '32Bit HEX
                DataTypeDBStringToDispString = My.Resources.str508   '32Bit HEX
            Case constBCDDWord              '32Bit BCD
                DataTypeDBStringToDispString = My.Resources.str509   '32Bit BCD
            Case constFloat                 'Float
                DataTypeDBStringToDispString = My.Resources.str510   'Float
            Case constReal                  'Double
                DataTypeDBStringToDispString = My.Resources.str511   'Double
            Case constString                'String
                DataTypeDBStringToDispString = My.Resources.str512   'String
            Case constSignedByte            '8Bit Signed
                DataTypeDBStringToDispString = My.Resources.str513   '8Bit Signed
            Case constUnsignedByte          '8Bit Unsigned
                DataTypeDBStringToDispString = My.Resources.str514   '8Bit Unsigned
            Case constHexByte               '8Bit HEX
                DataTypeDBStringToDispString = My.Resources.str515   '8Bit HEX
            Case constBCDByte               '8Bit BCD
                DataTypeDBStringToDispString = My.Resources.str516   '8Bit BCD
            Case constTime                  'Time
                DataTypeDBStringToDispString = My.Resources.str517   'Time
            Case constTimeOfDay             'Time of Day
                DataTypeDBStringToDispString = My.Resources.str518   'Time of Day
            Case constDate                  'Date
                DataTypeDBStringToDispString = My.Resources.str519   'Date
            Case constDateAndTime           'Date and Time
                DataTypeDBStringToDispString = My.Resources.str520   'Date and Time
            Case Else
                ' The result is Nothing here, not an empty caption. Callers must check for Nothing
                ' before using the result as text.
                DataTypeDBStringToDispString = Nothing
        End Select
    End Function

    ''' <summary>
    ''' This is the inverse of DataTypeDBStringToDispString: it turns a caption back into the key
    ''' kept in the database.
    ''' </summary>
    Function DataTypeDispStringToDBString(ByVal DataType As String) As String
        Select Case DataType
            Case My.Resources.str501                   'Bit
                DataTypeDispStringToDBString = constBit              'Bit
            Case My.Resources.str502            '16Bit Signed
                DataTypeDispStringToDBString = constSignedWord       '16Bit Signed
            Case My.Resources.str503            '16Bit Unsigned
                DataTypeDispStringToDBString = constUnsignedWord     '16Bit Unsigned
            Case My.Resources.str504               '16Bit HEX
                DataTypeDispStringToDBString = constHexWord          '16Bit HEX
            Case My.Resources.str505              '16Bit BCD
                DataTypeDispStringToDBString = constBCDWord          '16Bit BCD
            Case My.Resources.str506           '32Bit Signed
                DataTypeDispStringToDBString = constSignedDWord      '32Bit Signed
            Case My.Resources.str507           '32Bit Unsigned
                DataTypeDispStringToDBString = constUnsignedDWord    '32Bit Unsigned
            Case My.Resources.str508               '32Bit HEX
                DataTypeDispStringToDBString = constHexDWord         '32Bit HEX
            Case My.Resources.str509               '32Bit BCD
                DataTypeDispStringToDBString = constBCDDWord         '32Bit BCD
            Case My.Resources.str510                    'Float
                DataTypeDispStringToDBString = constFloat            'Float
            Case My.Resources.str511                    'Double
                DataTypeDispStringToDBString = constReal             'Double
            Case My.Resources.str512                   'String
                DataTypeDispStringToDBString = constString           'String
            Case My.Resources.str513                '8Bit Signed
                DataTypeDispStringToDBString = constSignedByte      '8Bit Signed
            Case My.Resources.str514                '8Bit Unsigned
                DataTypeDispStringToDBString = constUnsignedByte    '8Bit Unsigned
            Case My.Resources.str515                  '8Bit HEX
                DataTypeDispStringToDBString = constHexByte         '8Bit HEX
            Case My.Resources.str516                   '8Bit BCD
                DataTypeDispStringToDBString = constBCDByte         '8Bit BCD
            Case My.Resources.str517                         'Time
                DataTypeDispStringToDBString = constTime          'Time
            Case My.Resources.str518                'Time of Day
                DataTypeDispStringToDBString = constTimeOfDay       'Time of Day
            Case My.Resources.str519                         'Date
                DataTypeDispStringToDBString = constDate          'Date
            Case My.Resources.str520                  'Date and Time
                DataTypeDispStringToDBString = constDateAndTime   'Date and Time
            Case Else
                ' An unrecognised caption yields Nothing rather than a key. Nothing in this
                ' function stops that value from being passed on, so callers must check it before
                ' storing.
                DataTypeDispStringToDBString = Nothing
        End Select
    End Function

    ''' <summary>
    ''' This gives the same code as DataTypeDispStringToNum for the same type. For example,
    ''' constHexDWord and str508 both give 8, so the two tables must be edited together.
    ''' </summary>
    Function DataTypeDBStringToNum(ByVal DataType As String) As Short
        Select Case DataType
            Case constBit                   'Bit
                DataTypeDBStringToNum = 1
            Case constSignedWord            '16Bit Signed
                DataTypeDBStringToNum = 2
            Case constUnsignedWord          '16Bit Unsigned
                DataTypeDBStringToNum = 3
            Case constHexWord               '16Bit HEX
                DataTypeDBStringToNum = 4
            Case constBCDWord               '16Bit BCD
                DataTypeDBStringToNum = 5
            Case constSignedDWord           '32Bit Signed
                DataTypeDBStringToNum = 6
            Case constUnsignedDWord         '32Bit Unsigned
                DataTypeDBStringToNum = 7
            Case constHexDWord              '32Bit HEX
                DataTypeDBStringToNum = 8
            Case constBCDDWord              '32Bit BCD
                DataTypeDBStringToNum = 9
            Case constFloat                 'Float
                DataTypeDBStringToNum = 10
            Case constReal                  'Double
                DataTypeDBStringToNum = 11
            Case constString                'String
                DataTypeDBStringToNum = 12
            Case constSignedByte            '8Bit Signed
                DataTypeDBStringToNum = 13
            Case constUnsignedByte          '8Bit Unsigned
                DataTypeDBStringToNum = 14
            Case constHexByte               '8Bit HEX
                DataTypeDBStringToNum = 15
            Case constBCDByte               '8Bit BCD
                DataTypeDBStringToNum = 16
            Case constTime                  'Time
                DataTypeDBStringToNum = 17
            Case constTimeOfDay             'Time of Day
                DataTypeDBStringToNum = 18
            Case constDate                  'Date
                DataTypeDBStringToNum = 19
            Case constDateAndTime           'Date and Time
                DataTypeDBStringToNum = 20
            Case Else
                ' 0 again marks no match, the same convention as DataTypeDispStringToNum.
                DataTypeDBStringToNum = 0
        End Select
    End Function
End Module
