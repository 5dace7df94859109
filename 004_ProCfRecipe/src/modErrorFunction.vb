' Keeps a last-error record for the process, made of a code plus message strings and guarded by a
' mutex, and turns error codes into formatted log text. SetLastError takes the mutex and does not
' release it. GetLastError or GetLastErrorMessages copies the stored messages and then releases
' it, so each set is meant to be followed by one of those reads. Message text is loaded into a
' fixed 2048-character buffer and trimmed. Each "{n:s}" placeholder in it is then replaced by the
' n-th parameter through GetFormatStrings and ReplaceString. Destroy releases and closes the
' mutex.
Imports Microsoft.VisualBasic.Compatibility

Module modErrorFunction

	'------< 外部宣言 >------
	'FormatString関連
	Private Const CONST_INDEX As String = "INDEX"
	''' <summary>
	''' Template for a placeholder: INDEX is swapped for a parameter index, giving {0:s}, {1:s} and
	''' so on.
	''' </summary>
	Private Const CONST_FORMATSTRING As String = "{INDEX:s}"
	'エラー関連
	Private m_lngErrCode As Integer ' ErrCode格納領域
	Private m_strErrMessage As String ' Prams1 格納領域
	Private m_strErrMessages() As String ' Prams2 格納領域

	'------< 内部宣言 >------
	Dim mut As New System.Threading.Mutex ' Mutex宣言
	''' <summary>
	''' Calls UnLock first, so a thread that already holds the mutex drops every ownership before it
	''' waits again. WaitOne waits at most 2000 ms, and the method returns either way with any
	''' exception ignored.
	''' </summary>
	Private Sub Lock()
		' 排他制御に入る
		Call UnLock()
		Try
			mut.WaitOne(2000)
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' ReleaseMutex is repeated until it throws, which happens once the calling thread no longer
	''' owns the mutex, so all recursive acquisitions are undone.
	''' </summary>
	Public Sub UnLock()
		'排他制御を解け!
		Do
			Try
				mut.ReleaseMutex()
			Catch ex As Exception
				Exit Do
			End Try
		Loop
	End Sub

	Private Function GetLastErrorCode() As Integer
		'----------------------------------------------------------------
		' 機能説明 : 最後に発生したエラーコードの取得
		' 戻り値   : 最後に発生したエラーコード
		'----------------------------------------------------------------
		GetLastErrorCode = m_lngErrCode
	End Function

	Private Function GetLastErrorMessage() As String
		'----------------------------------------------------------------
		' 機能説明 : 最後に発生したエラーの１番目のパラメータの取得
		' 戻り値   : 最後に発生したエラーの１番目のパラメータ
		'----------------------------------------------------------------
		GetLastErrorMessage = m_strErrMessage
	End Function

	Public Sub GetLastError(ByRef ErrorCode As Integer, ByRef ErrorMessages() As String)
		'----------------------------------------------------------------
		' 機能説明 : 最後に発生したエラーの取得
		' 戻り値   : なし
		'----------------------------------------------------------------
		ErrorCode = m_lngErrCode
		' The copy keeps the caller's array separate from the stored one, which the next
		' SetLastError rebuilds.
		ErrorMessages = VB6.CopyArray(m_strErrMessages)
		Call UnLock()
	End Sub

	Public Function GetLastErrorMessages() As String()
		'----------------------------------------------------------------
		' 機能説明 : 最後に発生したエラーの２番目のパラメータの取得
		' 戻り値   : 最後に発生したエラーの２番目のパラメータ
		'----------------------------------------------------------------
		Dim ret() As String
		ret = VB6.CopyArray(m_strErrMessages)
		Call UnLock()
		GetLastErrorMessages = ret
	End Function

	Private Sub ErrorClear()
		'----------------------------------------------------------------
		' 機能説明 : エラーのクリア
		' 戻り値   : なし
		'----------------------------------------------------------------
		m_lngErrCode = 0
		ReDim m_strErrMessages(0)
	End Sub

	Public Sub SetLastError(ByVal ErrorCode As Integer, ByVal ParamArray ErrorMessage() As String)
		'----------------------------------------------------------------
		' 機能説明 : エラーのセット
		' 戻り値   : なし
		'----------------------------------------------------------------
		Call Lock() ' Lock
		' Clearing leaves the message array with one empty element at index 0. A code of 0 stops
		' with that cleared state and the mutex still held.
		Call ErrorClear()
		If ErrorCode = 0 Then
			Exit Sub
		End If
		m_lngErrCode = ErrorCode
		Dim i As Integer
		For i = 0 To UBound(ErrorMessage)
			' Copying stops at the first entry equal to Nothing, which in VB string comparison
			' also matches an empty string. For {"12", Nothing, "x"} only "12" is stored.
			If ErrorMessage(i) = Nothing Then
				Exit For
			End If
			ReDim Preserve m_strErrMessages(i)
			m_strErrMessages(i) = ErrorMessage(i)
		Next
	End Sub

	Public Function GetProEasyMessageEx(ByVal hProServerHandle As Integer, ByVal ErrorCode As Integer, ByRef Prams() As String) As String
		Dim wMessageBuf As New VB6.FixedLengthString(2048)
		Call EasyLoadErrorMessageExM(hProServerHandle, ErrorCode, wMessageBuf.Value)
		' RTrim removes the space padding of the fixed-length buffer before the placeholders are
		' filled.
		GetProEasyMessageEx = GetFormatStrings(RTrim(wMessageBuf.Value), Prams)
	End Function
	Public Sub OutputErrorMessageEx(ByVal hProServerHandle As Integer, ByVal ErrorCode As Integer, ByRef Prams() As String, ByVal ActName As String)
		Dim wMessage As String
		wMessage = GetProEasyMessageEx(hProServerHandle, ErrorCode, Prams)
		Call EasyOutputLog(4, ActName & ":", wMessage)
	End Sub
	Public Function GetProEasyMessage(ByVal ErrorCode As Integer, ByRef Prams() As String) As String
		Dim wMessageBuf As New VB6.FixedLengthString(2048)
		Call EasyLoadErrorMessageEx(ErrorCode, wMessageBuf.Value)
		GetProEasyMessage = GetFormatStrings(RTrim(wMessageBuf.Value), Prams)
	End Function

	Public Function GetFormatStrings(ByVal Format_Renamed As String, ByRef Args() As String) As String
		Dim i As Short
		On Error GoTo ErrorHandler
		' If Args is Nothing, UBound raises an error and the handler returns the text unchanged.
		' Format "No {0:s} at {1:s}" with Args {"5", "A"} yields "No 5 at A".
		For i = 0 To UBound(Args)
			Format_Renamed = InternalGetFormatString(Format_Renamed, Args(i), i)
		Next
ErrorHandler:
		GetFormatStrings = Format_Renamed
	End Function

	Public Function GetFormatString(ByVal Format_Renamed As String, ByRef Arg As String) As String
		GetFormatString = InternalGetFormatString(Format_Renamed, Arg, 0)
	End Function

	Private Function InternalGetFormatString(ByVal Format_Renamed As String, ByRef Arg As String, ByVal Index As Short) As String
		' Format strings 内の " {INDEX:S} " に "Index" 番目の文字列を挿入する
		On Error GoTo ErrorHandler
		Dim SearchTarget As String
		' Index is converted to text, so an Index of 2 builds the search string {2:s}.
		SearchTarget = ReplaceString(CONST_FORMATSTRING, CONST_INDEX, Index)
		Format_Renamed = ReplaceString(Format_Renamed, SearchTarget, Arg)
ErrorHandler:
		InternalGetFormatString = Format_Renamed
	End Function

	''' <summary>
	''' Replaces every occurrence, continuing the search after each inserted value.
	''' </summary>
	Private Function ReplaceString(ByVal ReplaceValue As String, ByVal OldValue As String, ByVal NewValue As String) As String
		Dim i As Short
		Dim p As Integer = 1
		On Error GoTo ErrorHandler
		Do While True
			i = InStr(p, ReplaceValue, OldValue)
			If i > 0 Then
				ReplaceValue = Left(ReplaceValue, i - 1) & NewValue & Mid(ReplaceValue, i + Len(OldValue))
				' Restarting after the inserted text stops a NewValue that contains OldValue from
				' being replaced again. Replacing a with aa in "a" gives "aa", p becomes 3, and
				' the next InStr finds nothing.
				p = i + Len(NewValue)
			Else
				Exit Do
			End If
		Loop
ErrorHandler:
		ReplaceString = ReplaceValue
	End Function

	Public Sub Destroy()
		Call UnLock()
		mut.Close()
	End Sub

End Module
