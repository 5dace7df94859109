' Test helper: runs an action while a timer closes the message box (or dialog) it opens, and
' keeps the captions of what it closed.
Public Module FormHelper

    Public Function CloseDialogs(ByVal action As Action) As List(Of String)
        Dim closed As New List(Of String)
        Dim known As New List(Of Form)
        For Each f As Form In Application.OpenForms
            known.Add(f)
        Next
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If Not known.Contains(f) AndAlso f.Visible Then
                                       closed.Add(f.Text)
                                       f.Close()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return closed
    End Function

End Module
