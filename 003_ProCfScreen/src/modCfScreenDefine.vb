Option Strict Off
Option Explicit On
Module modCfScreenDefine
	Public Const RET_SUCCESS As Short = 0
	''' <summary>
	''' The error code reported whenever an error handler catches a runtime error.
	''' </summary>
	Public Const MSG_SYSTEM_ERROR As Integer = &HC0B00601
End Module
