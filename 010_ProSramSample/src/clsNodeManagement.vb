''' <summary>
''' One station's SRAM sampling settings: checked, name, type, groups 1 to 64 (AGP/WinGP), the
''' table unit and name, and whether the rows are inserted as strings.
''' </summary>
Friend Class clsNodeManagement
	Public Checked As Boolean
	Public NodeName As String
	Public NodeType As enumNodeType
	Public TableUnit As String = "D"
	Public TableName As String = ""
	Public CheckInsertType As Boolean
	Private m_bGroup(64) As Boolean

	Default Public Property Item(ByVal Group As Short) As Boolean
		Get
			Item = m_bGroup(Group)
		End Get
		Set(ByVal Value As Boolean)
			m_bGroup(Group) = Value
		End Set
	End Property
End Class
