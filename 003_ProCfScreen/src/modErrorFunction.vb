' Keeps one shared last-error record, a code plus message lines, and builds readable messages by
' filling numbered {n:s} placeholders in text loaded by EasyLoadErrorMessageEx or
' EasyLoadErrorMessageExM. A mutex spans a set-then-read sequence. SetLastError takes ownership
' and keeps it, and GetLastError, GetLastErrorMessages or Destroy release it after the values are
' read. Formatting runs GetFormatStrings through InternalGetFormatString and ReplaceString; errors
' are swallowed and the text built so far is returned.
Option Explicit On 

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module modErrorFunction
    Private Const CONST_INDEX As String = "INDEX"
    ''' <summary>
    ''' Evaluates to "{INDEX:s}"; INDEX is swapped for a number to build each placeholder, e.g.
    ''' "{2:s}".
    ''' </summary>
    Private Const CONST_FORMATSTRING As String = "{" & CONST_INDEX & ":s}"
    Private m_lngErrCode As Integer
    Private m_strErrMessage As String
    ''' <summary>
    ''' Message lines stored by SetLastError; after a clear it holds one element that is Nothing.
    ''' </summary>
    Private m_strErrMessages() As String
    Private mut As New System.Threading.Mutex

    Private Sub Lock()
        ' Releasing first means repeated SetLastError calls on the same thread do not pile up
        ' recursive ownership.
        UnLock()
        Try
            ' Waits at most 2000 ms; on timeout or error the caller goes on without ownership.
            mut.WaitOne(2000)
        Catch
        End Try
    End Sub

    Public Sub UnLock()
        ' A mutex owned recursively needs one release per acquisition, so releases repeat until
        ' ReleaseMutex throws because the thread no longer owns it.
        Do While True
            Try
                mut.ReleaseMutex()
            Catch
                Exit Do
            End Try
        Loop
    End Sub

    Private Function GetLastErrorCode() As Integer
        GetLastErrorCode = m_lngErrCode
    End Function

    Private Function GetLastErrorMessage() As String
        GetLastErrorMessage = m_strErrMessage
    End Function

    Public Sub GetLastError(ByRef ErrorCode As Integer, ByRef ErrorMessages() As String)
        ErrorCode = m_lngErrCode
        ErrorMessages = VB6.CopyArray(m_strErrMessages)
        UnLock()
    End Sub

    Public Function GetLastErrorMessages() As String()
        GetLastErrorMessages = VB6.CopyArray(m_strErrMessages)
        UnLock()
    End Function

    Private Sub ErrorClear()
        m_lngErrCode = 0
        ReDim m_strErrMessages(0)
    End Sub

    Public Sub SetLastError(ByVal ErrorCode As Integer, ByVal ParamArray ErrorMessage() As String)
        Dim iLoop As Integer
        Lock()
        Call ErrorClear()
        If ErrorCode = 0 Then
            Exit Sub
        End If
        m_lngErrCode = ErrorCode
        ' Lines are copied until the first empty or null one; e.g. SetLastError(5, "a", "", "b")
        ' stores code 5 with {"a"} only. With no message arguments the loop does not run.
        For iLoop = 0 To UBound(ErrorMessage)
            If ErrorMessage(iLoop) = vbNullString Then
                Exit Sub
            End If
            ReDim Preserve m_strErrMessages(iLoop)
            m_strErrMessages(iLoop) = ErrorMessage(iLoop)
        Next iLoop

    End Sub

    Public Function GetProEasyMessageEx(ByVal hProServerHandle As Integer, ByVal ErrorCode As Integer, ByRef Prams() As String) As String
        ' RTrim below strips the space padding of this 2048-character buffer before placeholders
        ' are filled.
        Dim strFormat As New VB6.FixedLengthString(2048)
        EasyLoadErrorMessageExM(hProServerHandle, ErrorCode, strFormat.Value)
        GetProEasyMessageEx = GetFormatStrings(RTrim(strFormat.Value), Prams)
    End Function

    Public Sub OutputErrorMessageEx(ByVal hProServerHandle As Integer, ByVal ErrorCode As Integer, ByRef Prams() As String, ByVal ActName As String)
        Dim strMessage As String
        strMessage = GetProEasyMessageEx(hProServerHandle, ErrorCode, Prams)
        EasyOutputLog(4, ActName & ":", strMessage)
    End Sub

    Public Function GetProEasyMessage(ByVal ErrorCode As Integer, ByRef Prams() As String) As String
        Dim strFormat As New VB6.FixedLengthString(2048)
        EasyLoadErrorMessageEx(ErrorCode, strFormat.Value)
        GetProEasyMessage = GetFormatStrings(RTrim(strFormat.Value), Prams)
    End Function

    Public Function GetFormatStrings(ByVal Format_Renamed As String, ByRef Args() As String) As String
        On Error GoTo GetFormatStrings_Err
        Dim iLoop As Short
        For iLoop = 0 To UBound(Args)
            Format_Renamed = InternalGetFormatString(Format_Renamed, Args(iLoop), iLoop)
        Next
GetFormatStrings_Exit:
        GetFormatStrings = Format_Renamed
        Exit Function
GetFormatStrings_Err:
        Resume GetFormatStrings_Exit
    End Function

    Public Function GetFormatString(ByVal Format_Renamed As String, ByRef Arg As String) As String
        ' Fills every occurrence of {0:s} only.
        GetFormatString = InternalGetFormatString(Format_Renamed, Arg)
    End Function

    Private Function InternalGetFormatString(ByVal Format_Renamed As String, ByRef Arg As String, Optional ByVal Index As Short = 0) As String
        On Error GoTo InternalGetFormatString_Err
        Dim strIndexString As String
        strIndexString = ReplaceString(CONST_FORMATSTRING, CONST_INDEX, CStr(Index))
        Format_Renamed = ReplaceString(Format_Renamed, strIndexString, Arg)
InternalGetFormatString_Exit:
        InternalGetFormatString = Format_Renamed
        Exit Function
InternalGetFormatString_Err:
        Resume InternalGetFormatString_Exit
    End Function

    Private Function ReplaceString(ByVal ReplaceValue As String, ByVal OldValue As String, ByVal NewValue As String) As String
        On Error GoTo ReplaceString_Err
        Dim iPoint As Short
        Dim iStart As Short = 1
        Dim blnLoopFlag As Boolean
        blnLoopFlag = True
        Do While blnLoopFlag
            ' Each pass searches from just after the text inserted by the last one.
            iPoint = InStr(iStart, ReplaceValue, OldValue)
            If iPoint > 0 Then
                ReplaceValue = Left(ReplaceValue, iPoint - 1) & NewValue & Mid(ReplaceValue, iPoint + Len(OldValue))
                ' Skipping past the inserted text stops a NewValue that contains OldValue from
                ' being matched again, which would otherwise never end.
                iStart = iPoint + Len(NewValue)
            Else
                blnLoopFlag = False
            End If
        Loop
ReplaceString_Exit:
        ReplaceString = ReplaceValue
        Exit Function
ReplaceString_Err:
        Resume ReplaceString_Exit
    End Function

    Public Sub Destroy()
        UnLock()
        mut.Close()
    End Sub

End Module
