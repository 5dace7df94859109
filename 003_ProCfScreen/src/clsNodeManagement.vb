Option Strict Off
Option Explicit On
''' <summary>
''' Settings of one station for the screen-file collection: whether it is read, whether the first
''' run collects every file, and where the files go ("D" database, "I" folder SaveFolder).
''' </summary>
Friend Class clsNodeManagement
	Public Property NodeName As String
	Public Property Checked As Boolean
	Public Property CheckSync As Boolean
	Public Property SaveMethod As String
	Public Property SaveFolder As Object
End Class
