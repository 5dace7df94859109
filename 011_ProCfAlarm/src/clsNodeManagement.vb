''' <summary>
''' One station's alarm collection settings: checked, name, type, blocks 1 to 8 and the
''' first-start synchronisation flag.
''' </summary>
Friend Class clsNodeManagement
	Public Checked As Boolean
	Public NodeName As String
	Public NodeType As Short
	Public CheckSync As Boolean
	Private m_bBlock(8) As Boolean

	Default Public Property Item(ByVal Block As Short) As Boolean
		Get
			Item = m_bBlock(Block)
		End Get
		Set(ByVal Value As Boolean)
			m_bBlock(Block) = Value
		End Set
	End Property
End Class
