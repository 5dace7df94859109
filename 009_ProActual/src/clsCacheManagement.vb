''' <summary>
''' Device cache settings of one action (A_*DataSampling row): table unit ("D", "M", "Y", "N" or
''' "S.&lt;table name&gt;"), polling cycle in ms, and whether the cache is used.
''' </summary>
Friend Class clsCacheManagement
    Public TableUnit As String
    Public PollingCycle As Integer
    Public CacheEnable As Boolean
End Class
