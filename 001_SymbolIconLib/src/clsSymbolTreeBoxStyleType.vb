''' <summary>
''' The symbol/group style SymbolTreeBox hands to frmSymbol.
''' </summary>
Friend Class clsSymbolTreeBoxStyleType
    Public Property StyleType() As SymbolTreeBox.SymbolTreeBoxStyleType
End Class
