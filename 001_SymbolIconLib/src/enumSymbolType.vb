''' <summary>
''' Offset kind passed to ChgSymbolToDevName: the device name of the symbol itself.
''' </summary>
Friend Enum enumSymbolType
    esDevName = 0
End Enum
