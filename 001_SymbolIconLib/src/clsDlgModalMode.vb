''' <summary>
''' Whether a picker dialog opens modal or modeless.
''' </summary>
Friend Class clsDlgModalMode
    Public Property DlgModal() As DataTypeTextBox.DlgModalType
End Class
