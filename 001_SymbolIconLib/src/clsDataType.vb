''' <summary>
''' The data type handed between DataTypeTextBox and its pickers (frmDataType, frmDataTypeForTag).
''' </summary>
Friend Class clsDataType
    Public Property DataType() As DataTypeTextBox.easyAppKind
End Class
