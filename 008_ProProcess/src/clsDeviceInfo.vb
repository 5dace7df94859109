''' <summary>
''' Holds one device reading's location, data type, element count and value as plain fields.
''' </summary>
Friend Class clsDeviceInfo

    Public StationName As String
    Public EquipmentName As String
    Public DeviceAddress As String
    Public DataType As String
    Public Count As Integer
    Public Value As String

End Class
