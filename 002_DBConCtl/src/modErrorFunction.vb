' Keeps the latest error code and its list of messages in module state, and builds message text by
' loading a template for an error code and filling its {0:s}, {1:s}, ... placeholders in order.
' SetLastError resets that state through ErrorClear before storing anything, and the public
' getters hand out copies of the message array. The message builders load into a fixed
' 2048-character buffer, trim its padding and pass the text to GetFormatStrings. GetFormatStrings
' calls InternalGetFormatString once per argument, and each of those calls does its substitution
' through ReplaceString.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Module modErrorFunction
	Private Const CONST_INDEX As String = "INDEX"
	''' <summary>
	''' INDEX in this template is swapped for a number, giving placeholders such as {0:s} or {12:s}.
	''' </summary>
	Private Const CONST_FORMATSTRING As String = "{INDEX:s}"
	Private m_lngErrCode As Integer
	Private m_strErrMessage As String
    Private m_strErrMessages() As String

	Private Function GetLastErrorCode() As Integer
		
		GetLastErrorCode = m_lngErrCode
		
	End Function
	
    Private Function GetLastErrorMessage() As String

        GetLastErrorMessage = m_strErrMessage

    End Function

    Public Sub GetLastError(ByRef ErrorCode As Integer, ByRef ErrorMessages() As String)

        ErrorCode = m_lngErrCode

        ' Callers get a copy, so changing the returned array leaves the stored messages as they
        ' are.
        ErrorMessages = VB6.CopyArray(m_strErrMessages)

    End Sub

    Public Function GetLastErrorMessages() As String()

        GetLastErrorMessages = VB6.CopyArray(m_strErrMessages)

    End Function

    Public Sub ErrorClear()

        m_lngErrCode = 0
        ' Leaves a one-element array whose only entry is Nothing, so getters called after a clear
        ' still receive an array.
        ReDim m_strErrMessages(0)

    End Sub

    Public Sub SetLastError(ByVal ErrorCode As Integer, ByVal ParamArray ErrorMessage() As String)
        Dim i As Integer

        ' Clearing first means a call with code 0 leaves no code and no messages from an earlier
        ' error.
        ErrorClear()

        If (ErrorCode = 0) Then
            Exit Sub
        End If

        m_lngErrCode = ErrorCode

        For i = 0 To UBound(ErrorMessage)
            ' Comparing a String to Nothing is also true for an empty string, so storing stops at
            ' the first empty or Nothing argument; e.g. ("a", "", "b") keeps only "a".
            If (ErrorMessage(i) = Nothing) Then
                Exit Sub
            End If
            ReDim Preserve m_strErrMessages(i)
            m_strErrMessages(i) = ErrorMessage(i)
        Next i

    End Sub

    Public Function GetProEasyMessageEx(ByVal hProServerHandle As Integer, ByVal ErrorCode As Integer, ByRef Prams() As String) As String
        ' The buffer comes back padded with trailing spaces, which RTrim removes before the
        ' placeholders are filled.
        Dim strErrorMessage As New VB6.FixedLengthString(2048)

        'エラーコード定義ファイルからエラーメッセージの取得
        Call EasyLoadErrorMessageExM(hProServerHandle, ErrorCode, strErrorMessage.Value)

        'パラメータの置換
        GetProEasyMessageEx = GetFormatStrings(RTrim(strErrorMessage.Value), Prams)

    End Function

    Public Sub OutputErrorMessageEx(ByVal hProServerHandle As Integer, ByVal ErrorCode As Integer, ByRef Prams() As String, ByVal ActName As String)
        Dim strErrorMessage As String

        strErrorMessage = GetProEasyMessageEx(hProServerHandle, ErrorCode, Prams)
        ' The action name plus a colon is passed ahead of the formatted message.
        Call EasyOutputLog(4, ActName & ":", strErrorMessage)

    End Sub

    Public Function GetProEasyMessage(ByVal ErrorCode As Integer, ByRef Prams() As String) As String
        Dim strErrorMessage As New VB6.FixedLengthString(2048)

        'エラーコード定義ファイルからエラーメッセージの取得
        Call EasyLoadErrorMessageEx(ErrorCode, strErrorMessage.Value)

        'パラメータの置換
        GetProEasyMessage = GetFormatStrings(RTrim(strErrorMessage.Value), Prams)

    End Function


    '//------------------------------------------------------------------
    '//	フォーマット文字列を使用して複数の文字列置換を行う	
    '//	@retval	<Format>	置換の結果
    '//------------------------------------------------------------------
    Public Function GetFormatStrings(ByVal Format_Renamed As String, ByRef Args() As String) As String
        Dim i As Short

        On Error GoTo ErrorHandle

        ' Arguments are applied in index order to the growing result, so text inserted for {0:s}
        ' that itself contains {1:s} is then filled by Args(1); e.g. "File {0:s} in {1:s}" with
        ' ("a.txt", "C:") gives "File a.txt in C:".
        For i = 0 To UBound(Args)
            Format_Renamed = InternalGetFormatString(Format_Renamed, Args(i), i)
        Next i

' Normal completion falls through this label too; after an error, e.g. Args never dimensioned so
' UBound fails, the text substituted so far is returned.
ErrorHandle:
        GetFormatStrings = Format_Renamed

    End Function

    '//------------------------------------------------------------------
    '//	フォーマット文字列を使用して文字列置換を行う	
    '//	@retval	<Format>	置換の結果
    '//------------------------------------------------------------------
    Public Function GetFormatString(ByVal Format_Renamed As String, ByRef Arg As String) As String

        GetFormatString = InternalGetFormatString(Format_Renamed, Arg, 0)

    End Function

    '//------------------------------------------------------------------
    '//	フォーマットIndex文字列を使用して文字列置換を行う	
    '//	@retval	<Format>	置換の結果
    '//------------------------------------------------------------------
    Private Function InternalGetFormatString(ByVal Format_Renamed As String, ByRef Arg As String, ByVal Index As Short) As String
        Dim strFormatString As String

        On Error GoTo ErrorHandle

        ' For Index 2 this yields "{2:s}", the placeholder searched for in the template.
        strFormatString = ReplaceString(CONST_FORMATSTRING, CONST_INDEX, CStr(Index))
        Format_Renamed = ReplaceString(Format_Renamed, strFormatString, Arg)

ErrorHandle:
        InternalGetFormatString = Format_Renamed

    End Function


    '//------------------------------------------------------------------
    '//	文字列を置換する関数
    '//	@retval	<ReplaceValue>	置換の結果
    '//------------------------------------------------------------------
    Private Function ReplaceString(ByVal ReplaceValue As String, ByVal OldValue As String, ByVal NewValue As String) As String
        Dim iFindPos As Short
        Dim iStartPos As Short

        On Error GoTo ErrorHandle

        ' Each pass searches again from just after the last inserted text until no match is left.
        ' If a position exceeds the Short range, the error jumps to the handler, which returns the
        ' text replaced so far.
        iStartPos = 1
        Do
            iFindPos = InStr(iStartPos, ReplaceValue, OldValue)
            If iFindPos > 0 Then
                ReplaceValue = Left(ReplaceValue, iFindPos - 1) _
                             & NewValue _
                             & Mid(ReplaceValue, iFindPos + Len(OldValue))
                ' Resuming after the inserted text keeps a NewValue that contains OldValue from
                ' being replaced again; e.g. replacing "X" with "XX" in "aX" gives "aXX", then the
                ' search starts at 4 and finds nothing.
                iStartPos = iFindPos + Len(NewValue)
            Else
                Exit Do
            End If
        Loop

ErrorHandle:
        ReplaceString = ReplaceValue

    End Function

End Module
