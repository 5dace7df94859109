''' <summary>
''' Holds OutputExceptionMessage, which takes a function name and does nothing.
''' </summary>
Module modDebugFunction

    Public Sub OutputExceptionMessage(ByVal strFunctionName As String)
    End Sub

End Module
