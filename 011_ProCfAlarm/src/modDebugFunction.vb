' Holds OutputExceptionMessage, which accepts a function name but has an empty body, so calls do
' nothing.
Option Strict Off
Option Explicit On
Module modDebugFunction
	' ============================================================
	'   関数名  ：OutputExceptionMessage
	' -------------------------------------------------------------
	Sub OutputExceptionMessage(ByVal strFunctionName As String)
	End Sub
End Module
