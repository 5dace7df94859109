Option Strict Off
Option Explicit On

''' <summary>
''' A group name containing a period cannot be told apart from a group name followed by a symbol
''' name.
''' </summary>
Module modGlobal


    ' Symbol Separator
    ' Example: group1.SpeedButton -> where symbol name = SpeedButton, belong to group1

    Public Const SYMBOL_SEPARATOR As String = "."

End Module
