' Holds one procedure that takes a function name and has an empty body.
Option Strict Off
Option Explicit On 

Module modDebugFunction

    Sub OutputExceptionMessage(ByVal strFunctionName As String)

    End Sub

End Module
