' Converts a zero-terminated byte buffer to text, converts Unix time_t seconds to local time using
' the current Windows time-zone bias, and tests whether text is made only of ASCII digits. The
' helpers are independent and share no state.
Option Explicit On 

Module modUtility
    Private Declare Function GetTimeZoneInformation Lib "kernel32" (ByRef lpTimeZoneInformation As TIME_ZONE_INFORMATION) As Integer
    Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Byte, ByRef Source As Byte, ByVal Length As Integer)
    Private Structure SYSTEMTIME
        Public wYear As Short
        Public wMonth As Short
        Public wDayOfWeek As Short
        Public wDay As Short
        Public wHour As Short
        Public wMinute As Short
        Public wSecond As Short
        Public wMilliseconds As Short
    End Structure

    ''' <summary>
    ''' Mirrors the Win32 TIME_ZONE_INFORMATION layout; each name array is marshaled inline as 32
    ''' UTF-16 units.
    ''' </summary>
    Private Structure TIME_ZONE_INFORMATION
        Public Bias As Integer
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> Public StandardName() As Short
        Public StandardDate As SYSTEMTIME
        Public StandardBias As Integer
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=32)> Public DaylightName() As Short
        Public DaylightDate As SYSTEMTIME
        Public DaylightBias As Integer
        Public Sub Initialize()

        End Sub

    End Structure

    Public Function GetStringtoBytes(ByRef bytes() As Byte) As String
        ' On any error, such as an uninitialized array, the function returns Nothing.
        On Error GoTo GetStringtoBytes_Err
        Dim i As Short
        For i = 0 To UBound(bytes)
            If bytes(i) = 0 Then Exit For
        Next
        ' Example: bytes 65,66,0,67 give i = 2, so "AB" is decoded. With a leading zero byte
        ' nothing is copied and "" is returned.
        If i > UBound(bytes) Then
            i = UBound(bytes) + 1
        End If
        Dim byNewData() As Byte
        ReDim byNewData(i - 1)
        If i > 0 Then CopyMemory(byNewData(0), bytes(0), i)
        ' Encoding.Default follows the machine's default encoding, so non-ASCII bytes decode
        ' according to that setting.
        Return System.Text.Encoding.Default.GetString(byNewData)

GetStringtoBytes_Err:
    End Function


    ''' <summary>
    ''' time_t is seconds since 1970-01-01 UTC. Bias is in minutes with UTC = local + Bias. For
    ''' UTC+9, Bias = -540, which adds 32400 seconds. During daylight time DaylightBias is added
    ''' to Bias.
    ''' </summary>
    Public Function GetDateTime(ByVal time_t As Integer) As Date
        Dim tzi As TIME_ZONE_INFORMATION
        Dim lngResult As Integer, lngBias As Integer

        lngResult = GetTimeZoneInformation(tzi)
        ' &HFFFFFFFF is -1 as an Integer, the failure result; a zero bias is then used, so the
        ' time comes back as UTC.
        If lngResult <> &HFFFFFFFF Then
            lngBias = tzi.Bias
            ' Result 2 means daylight time is in effect; in other cases only Bias is used and
            ' StandardBias is not added.
            If lngResult = 2 Then lngBias = lngBias + tzi.DaylightBias
        Else
            lngBias = 0
        End If

        ' Example: time_t 0 with Bias -540 gives 1970-01-01 09:00; the Date carries no time-zone
        ' kind.
        GetDateTime = DateAdd(DateInterval.Second, (time_t - lngBias * 60), New Date(1970, 1, 1, 0, 0, 0))
    End Function

    Public Function IsNumber(ByRef sText As String) As Boolean
        Dim iLoop As Short
        Dim iTextLen As Short
        Dim iAscii As Integer

        IsNumber = True

        iTextLen = Len(sText)

        ' Empty or Nothing text counts as not a number.
        If iTextLen = 0 Then
            IsNumber = False
            Exit Function
        End If

        For iLoop = 1 To iTextLen

            iAscii = (Asc(Mid(sText, iLoop, 1)))

            ' Only codes 48 to 57, '0' to '9', pass; signs, spaces and decimal points fail, so
            ' "007" is True and "-7" or "1.5" is False.
            If iAscii < 48 Or iAscii > 57 Then
                IsNumber = False
                Exit Function
            End If

        Next iLoop

    End Function

End Module
