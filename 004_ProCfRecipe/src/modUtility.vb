''' <summary>
''' Helpers for native data: turning a null-terminated byte buffer into a string, checking for
''' digits-only text, and converting a Unix time_t to local time using the Windows time-zone
''' settings.
''' </summary>
Module modUtility
	
	Private Declare Function GetTimeZoneInformation Lib "kernel32" (ByRef lpTimeZoneInformation As TIME_ZONE_INFORMATION) As Integer
	Private Declare Sub CopyMemory Lib "kernel32"  Alias "RtlMoveMemory"(ByRef Destination As Byte, ByRef Source As Byte, ByVal Length As Integer)
	
	Private Structure SYSTEMTIME
		Dim wYear As Short
		Dim wMonth As Short
		Dim wDayOfWeek As Short
		Dim wDay As Short
		Dim wHour As Short
		Dim wMinute As Short
		Dim wSecond As Short
		Dim wMilliseconds As Short
	End Structure
	
	''' <summary>
	''' Layout passed to GetTimeZoneInformation, where the two 32-element Short arrays hold the
	''' UTF-16 zone names inline.
	''' </summary>
	Private Structure TIME_ZONE_INFORMATION
		Dim Bias As Integer
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> Public StandardName() As Short
		Dim StandardDate As SYSTEMTIME
		Dim StandardBias As Integer
		<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> Public DaylightName() As Short
		Dim DaylightDate As SYSTEMTIME
		Dim DaylightBias As Integer
		Public Sub Initialize()
			Dim StandardName(32) As String
			Dim DaylightName(32) As String
		End Sub
	End Structure
	
	Public Function GetStringtoBytes(ByRef bytes() As Byte) As String
		' CHAR型はBYTE型として扱う
		Dim intLenWork As Short
		Dim abytWork() As Byte
		On Error GoTo ErrorHandler
		
		For intLenWork = 0 To UBound(bytes)
			' The loop ends at the first zero byte, so intLenWork becomes the text length:
			' {65,66,0,67} gives 2 and decodes to "AB".
			If bytes(intLenWork) = 0 Then Exit For
			
		Next 
		If intLenWork > UBound(bytes) Then
			intLenWork = UBound(bytes) + 1
		End If
		' A leading zero gives ReDim abytWork(-1), an empty array, and the copy is skipped. On any
		' error the function returns Nothing.
		ReDim abytWork(intLenWork - 1)
		If intLenWork > 0 Then CopyMemory(abytWork(0), bytes(0), intLenWork)
		'アンマネージドコード
        GetStringtoBytes = System.Text.Encoding.Default.GetString(abytWork)
        '終了処理
ErrorHandler: 
	End Function
	
	Public Function IsNumber(ByRef sText As String) As Boolean
		'文字列が数字で構成されているか調べる
		'戻り値True : 数字 False : 非数字
		Dim nText As Integer
		Dim i As Short
		IsNumber = True
		nText = Len(sText)
		If nText = 0 Then
			IsNumber = False
			Exit Function
		End If
		For i = 1 To nText
			' nText is reused to hold the character code, since the loop bound was fixed when the
			' For began.
			nText = Asc(Mid(sText, i, 1))
			' Only ASCII 48 to 57, the characters 0 to 9, pass. Signs, spaces and decimal points
			' make the result False.
			If nText < 48 Or nText > 57 Then
				IsNumber = False
				Exit For
			End If
		Next 
	End Function
	
	''' <summary>
	''' Bias is UTC minus local time in minutes, so local time is UTC minus Bias * 60 seconds, with
	''' DaylightBias added to Bias during daylight time. For UTC+9 the Bias is -540, and time_t 0
	''' gives 1970-01-01 09:00.
	''' </summary>
	Public Function GetDateTime(ByVal time_t As Integer) As Date
		'time_tをローカルタイムで取得する
		'TimeZoneBias取得
		Dim TimeZoneInfo As TIME_ZONE_INFORMATION
		Dim res As Integer
		Dim TimeZoneBias As Integer
		TimeZoneInfo = New TIME_ZONE_INFORMATION
		res = GetTimeZoneInformation(TimeZoneInfo)
		' A result of -1 means the call failed, so the bias falls back to 0 and the result is the
		' UTC time unshifted. A result of 2 means daylight time is in effect: Bias 300 with
		' DaylightBias -60 gives 240, so 14400 seconds are subtracted.
		If res <> -1 Then
			TimeZoneBias = TimeZoneInfo.Bias
			If res = 2 Then TimeZoneBias = TimeZoneBias + TimeZoneInfo.DaylightBias
		Else
			TimeZoneBias = 0
		End If
		'time_tをローカルタイムに修正
		GetDateTime = DateAdd(Microsoft.VisualBasic.DateInterval.Second, time_t - (TimeZoneBias * 60), #1/1/1970#)
	End Function
End Module
