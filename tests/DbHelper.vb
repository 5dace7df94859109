' Test helper: opens MESActionDB through the part's own modDbAccess and runs a statement with
' "?" parameters on that connection.
Friend Module DbHelper

    Friend Function Db() As modDbAccess
        Dim d As New modDbAccess, e As String = ""
        Xunit.Assert.Equal(0S, d.DbOpen("(local)\SQLEXPRESS", True, "", "", "MESActionDB", 5, e, 30))
        Return d
    End Function

    Friend Function Exec(ByVal d As modDbAccess, ByVal sql As String, ParamArray values() As Object) As ADODB.Recordset
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = d.Con
        cmd.CommandText = sql
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters(i).Value = values(i)
        Next
        Return cmd.Execute()
    End Function

End Module
