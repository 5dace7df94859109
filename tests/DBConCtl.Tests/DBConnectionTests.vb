Imports Xunit

' The DBConnection panel as an action's settings sheet hosts it, against the running MariaDB.
Public Class DBConnectionTests

    ''' <summary>
    ''' Puts the panel on a shown form, fills in the server, authentication choice and database, and
    ''' presses the connect button. The ConnectionClick handler copies e.intResult out. If the event
    ''' never fires, Short.MinValue comes back, which fails both the 0 check and the success case.
    ''' </summary>
    Private Function Connect(ByVal database As String) As Short
        Dim result As Short = Short.MinValue
        Using host As New Form
            Dim panel As New DBConnection
            host.Controls.Add(panel)
            host.Show()
            panel.ServerName = "(local)\SQLEXPRESS"
            panel.AttestationListIndex = 1
            panel.DatabaseName = database
            AddHandler panel.ConnectionClick, Sub(sender, e) result = e.intResult
            panel.cmdConnection.PerformClick()
        End Using
        Return result
    End Function

    <Fact>
    Public Sub ConnectReportsSuccessOnTheDatabaseAndFailureOnAWrongName()
        Assert.Equal(0S, Connect("MESActionDB"))
        Dim failed As Short = Short.MinValue
        ' A failed connection opens a message box that would block the click. CloseDialogs closes
        ' it from its timer so Connect can return the failure code.
        FormHelper.CloseDialogs(Sub() failed = Connect("NoSuchDb"))
        Assert.NotEqual(0S, failed)
    End Sub

    <Fact>
    Public Sub DetailsRefusesARetryCountOutOfRange()
        Using dialog As New frmDetailSetting
            dialog.ServerConnectionTime = 10
            dialog.RetryCount = 3
            dialog.SQLTimeout = 30
            dialog.Show()
            dialog.txtRetryCount.Text = "99"
            ' Exactly one message box is raised for 99. RetryCount keeps its old 3 and the dialog
            ' stays visible, so OK refused the value without closing.
            Dim shown As List(Of String) = FormHelper.CloseDialogs(Sub() dialog.cmdOK.PerformClick())
            Assert.Single(shown)
            Assert.Equal(3S, dialog.RetryCount)
            Assert.True(dialog.Visible)
            ' The value 32 is then accepted where 99 was refused, and it is stored in RetryCount.
            dialog.txtRetryCount.Text = "32"
            dialog.cmdOK.PerformClick()
            Assert.Equal(32S, dialog.RetryCount)
        End Using
    End Sub

End Class
