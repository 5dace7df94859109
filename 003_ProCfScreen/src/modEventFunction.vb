' Logs an event message under the action name via EasyOutputLog, null-terminated and padded or cut
' to 2048 characters.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module modEventFunction

    Public Sub OutputEventMessage(ByVal ActName As String, ByVal EventMessage As Object)


        Dim strMessage As New VB6.FixedLengthString(2048)

        strMessage.Value = EventMessage & vbNullChar

        EasyOutputLog(64, ActName & ":", strMessage.Value)

    End Sub

End Module
