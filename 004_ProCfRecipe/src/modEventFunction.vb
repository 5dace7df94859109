' Writes an event message to the log with code 64, prefixed by the action name and
' null-terminated.
Imports Microsoft.VisualBasic.Compatibility

Module modEventFunction
	
	Public Sub OutputEventMessage(ByVal ActName As String, ByVal EventMessage As Object)
		Dim strMessage As New VB6.FixedLengthString(2048)
		strMessage.Value = EventMessage & vbNullChar
		Call EasyOutputLog(64, ActName & ":", strMessage.Value)
	End Sub
End Module
