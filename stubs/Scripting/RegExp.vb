' Stand-in for VBScript.RegExp (COM), over System.Text.RegularExpressions: only the members the
' parts call. Created by CreateObject("VBScript.RegExp").
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace VBScript

    <ComVisible(True), ProgId("VBScript.RegExp")>
    Public Class RegExp
        Public Property Pattern As String = ""
        Public Property [Global] As Boolean

        Public Function Test(ByVal sourceString As String) As Boolean
            Return Regex.IsMatch(sourceString, Pattern, RegexOptions.ECMAScript)
        End Function
    End Class

End Namespace
