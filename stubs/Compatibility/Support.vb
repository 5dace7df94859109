' Stand-in for Microsoft.VisualBasic.Compatibility.VB6 (module functions, FixedLengthString,
' FormShowConstants): only the members the parts call, written from their call sites.
Imports System.Reflection
Imports System.Resources
Imports System.Runtime.CompilerServices
Imports System.Text

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Enum FormShowConstants
        Modeless = 0
        Modal = 1
    End Enum

    ' A VB6 String * n: Value always holds exactly n characters.
    Public Class FixedLengthString
        Private ReadOnly m_Length As Integer
        Private m_Value As String

        Public Sub New(ByVal MaxChars As Integer)
            m_Length = MaxChars
            m_Value = New String(ChrW(0), MaxChars)
        End Sub

        Public Sub New(ByVal MaxChars As Integer, ByVal InitialValue As String)
            Me.New(MaxChars)
            Value = InitialValue
        End Sub

        Public Property Value() As String
            Get
                Return m_Value
            End Get
            Set(ByVal v As String)
                If v Is Nothing Then v = ""
                m_Value = If(v.Length >= m_Length, v.Substring(0, m_Length), v.PadRight(m_Length))
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return m_Value
        End Function
    End Class

    Public Module Support

        Private ReadOnly s_Managers As New Dictionary(Of Assembly, ResourceManager)

        Public Function CopyArray(ByVal Source As Array) As Array
            If Source Is Nothing Then Return Nothing
            Return CType(Source.Clone(), Array)
        End Function

        Public Sub ShowForm(ByVal Form As Form, Optional ByVal Modal As Integer = 0, Optional ByVal ParentForm As Form = Nothing)
            If Modal = FormShowConstants.Modal Then
                Form.ShowDialog(ParentForm)
            ElseIf ParentForm Is Nothing Then
                Form.Show()
            Else
                Form.Show(ParentForm)
            End If
        End Sub

        Public Function GetItemString(ByVal List As ComboBox, ByVal Index As Integer) As String
            Return List.GetItemText(List.Items(Index))
        End Function

        ' VB6 App.Path: the folder of the running program, without a trailing separator.
        Public Function GetPath() As String
            Return Application.StartupPath
        End Function

        Private Function Dpi(ByVal horizontal As Boolean) As Single
            Try
                Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                    Dim d As Single = If(horizontal, g.DpiX, g.DpiY)
                    If d > 0 Then Return d
                End Using
            Catch
            End Try
            Return 96
        End Function

        Public Function TwipsToPixelsX(ByVal X As Double) As Double
            Return X * Dpi(True) / 1440
        End Function

        Public Function TwipsToPixelsY(ByVal Y As Double) As Double
            Return Y * Dpi(False) / 1440
        End Function

        Public Function PixelsToTwipsX(ByVal X As Double) As Double
            Return X * 1440 / Dpi(True)
        End Function

        Public Function PixelsToTwipsY(ByVal Y As Double) As Double
            Return Y * 1440 / Dpi(False)
        End Function

        ' The string "str" & ID from the calling assembly's My.Resources.
        <MethodImpl(MethodImplOptions.NoInlining)>
        Public Function LoadResString(ByVal ID As Integer) As String
            Dim asm As Assembly = Assembly.GetCallingAssembly()
            Dim rm As ResourceManager = Nothing
            SyncLock s_Managers
                If Not s_Managers.TryGetValue(asm, rm) Then
                    For Each n As String In asm.GetManifestResourceNames()
                        If n.EndsWith(".Resources.resources", StringComparison.OrdinalIgnoreCase) Then
                            rm = New ResourceManager(n.Substring(0, n.Length - ".resources".Length), asm)
                            Exit For
                        End If
                    Next
                    s_Managers(asm) = rm
                End If
            End SyncLock
            Dim s As String = If(rm Is Nothing, Nothing, rm.GetString("str" & ID))
            If s Is Nothing Then Throw New MissingManifestResourceException("Resource with identifier '" & ID & "' not found in " & asm.GetName().Name)
            Return s
        End Function

        ' VB6 Format: dates take VB6 tokens (hh 24-hour, nn minutes, m/mm month unless after an hour);
        ' anything else goes to the .NET formatting of Strings.Format.
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If Expression Is Nothing OrElse IsDBNull(Expression) Then Return ""
            If String.IsNullOrEmpty(Style) Then Return CStr(Expression)
            If TypeOf Expression Is Date Then Return FormatDate(CDate(Expression), Style)
            If TypeOf Expression Is String AndAlso Not IsNumeric(Expression) AndAlso IsDate(Expression) Then
                Return FormatDate(CDate(Expression), Style)
            End If
            Return Strings.Format(Expression, Style)
        End Function

        Private Function FormatDate(ByVal d As Date, ByVal style As String) As String
            Dim sb As New StringBuilder()
            Dim afterHour As Boolean = False
            Dim i As Integer = 0
            While i < style.Length
                Dim c As Char = Char.ToLowerInvariant(style(i))
                If c = """"c Then
                    Dim j As Integer = style.IndexOf(""""c, i + 1)
                    If j < 0 Then j = style.Length
                    sb.Append(style, i + 1, j - i - 1)
                    i = j + 1
                    Continue While
                End If
                If c = "\"c AndAlso i + 1 < style.Length Then
                    sb.Append(style(i + 1))
                    i += 2
                    Continue While
                End If
                Dim n As Integer = 1
                While i + n < style.Length AndAlso Char.ToLowerInvariant(style(i + n)) = c
                    n += 1
                End While
                Dim isHour As Boolean = False
                Select Case c
                    Case "y"c
                        sb.Append(If(n >= 3, d.Year.ToString("0000"), If(n = 2, (d.Year Mod 100).ToString("00"), d.DayOfYear.ToString())))
                    Case "m"c
                        If afterHour AndAlso n <= 2 Then
                            sb.Append(d.Minute.ToString(If(n = 2, "00", "0")))
                        ElseIf n >= 4 Then
                            sb.Append(d.ToString("MMMM"))
                        ElseIf n = 3 Then
                            sb.Append(d.ToString("MMM"))
                        Else
                            sb.Append(d.Month.ToString(If(n = 2, "00", "0")))
                        End If
                    Case "d"c
                        sb.Append(If(n >= 4, d.ToString("dddd"), If(n = 3, d.ToString("ddd"), d.Day.ToString(If(n = 2, "00", "0")))))
                    ' h is always on a 24-hour clock here, and the A, P and M of an AM/PM marker
                    ' get no special reading (the M becomes a month or minute token), unlike VB6
                    ' Format, where AM/PM or A/P writes the half of the day and puts h and hh on a
                    ' 12-hour clock.
                    Case "h"c
                        sb.Append(d.Hour.ToString(If(n >= 2, "00", "0")))
                        isHour = True
                    Case "n"c
                        sb.Append(d.Minute.ToString(If(n >= 2, "00", "0")))
                    Case "s"c
                        sb.Append(d.Second.ToString(If(n >= 2, "00", "0")))
                    ' Letters with no case here, such as c, q and w, are copied as written, while
                    ' VB6 Format reads them as the general date, the quarter and the weekday.
                    Case Else
                        sb.Append(style, i, n)
                        i += n
                        Continue While
                End Select
                afterHour = isHour
                i += n
            End While
            Return sb.ToString()
        End Function

    End Module

End Namespace
