Option Strict Off
Option Explicit On
''' <summary>
''' One station's sampling collection settings: checked, name, type, groups 1 to 64 (AGP/WinGP),
''' first-start synchronisation, deletion of card files older than DelBeforeDay days, insert as
''' strings, and the table unit ("D", "M", "Y", "N" or "S" with TableName).
''' </summary>
Friend Class clsNodeManagement
	Public Checked As Boolean
	Public NodeName As String
	Public NodeType As Short
	Public CheckSync As Boolean
	Public CheckDelCfFile As Boolean
	Public DelBeforeDay As Short
	Public CheckInsertType As Boolean
	Public TableUnit As String
	Public TableName As String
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
