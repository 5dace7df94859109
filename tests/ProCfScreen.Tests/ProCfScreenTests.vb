Imports Xunit
Imports ProCfScreen

' The CF card screen-file action as the runtime and its settings sheet run it, on a world and
' MESActionDB rows that the tests make.
Public Class ProCfScreenTests

    ''' <summary>
    ''' Shared by all tests of the class and made before the first one. Only GP1 gets a CAPTURE
    ''' folder.
    ''' </summary>
    Private Shared ReadOnly World As String = MakeWorld()
    Private ReadOnly ActionId As String = Guid.NewGuid().ToString("N")

    Private Shared Function MakeWorld() As String
        Dim w As String = IO.Path.Combine(IO.Path.GetTempPath(), "w003_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(w, "cf", "GP1", "CAPTURE"))
        IO.File.WriteAllText(IO.Path.Combine(w, "project.txt"), "station SERVER Pro-Server" & vbLf & "station GP1 GP" & vbLf & "station GP2 GP" & vbLf)
        IO.File.Copy(IO.Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "stubs", "ProEasy", "sample", "errors.txt"), IO.Path.Combine(w, "errors.txt"))
        Environment.SetEnvironmentVariable("PROEASY_WORLD", w)
        Return w
    End Function

    ''' <summary>
    ''' Returns rows as a two-dimensional array whose width comes from the first row. With no rows
    ''' the upper bound is -1, so GetLength(0) is 0. Two rows of three columns give bounds (1, 2).
    ''' </summary>
    Private Shared Function Exec(ByVal sql As String, ParamArray values() As Object) As Object(,)
        Dim d As modDbAccess = Db()
        Dim rs As ADODB.Recordset = DbHelper.Exec(d, sql, values)
        Dim rows As New List(Of Object())
        If rs IsNot Nothing AndAlso rs.State <> 0 Then
            Do While Not rs.EOF
                rows.Add(Enumerable.Range(0, rs.Fields.Count).Select(Function(i) rs.Fields(i).Value).ToArray())
                rs.MoveNext()
            Loop
        End If
        d.DbClose()
        Dim r(rows.Count - 1, If(rows.Count = 0, 0, rows(0).Length - 1)) As Object
        For i As Integer = 0 To rows.Count - 1
            For j As Integer = 0 To rows(i).Length - 1
                r(i, j) = rows(i)(j)
            Next
        Next
        Return r
    End Function

    ''' <summary>
    ''' Seeding Random with the size makes the content depend only on the size. Rewriting a file
    ''' with a new size therefore also changes its bytes.
    ''' </summary>
    Private Shared Function Card(ByVal file As String, ByVal size As Integer) As Byte()
        Dim b(size - 1) As Byte
        Call New Random(size).NextBytes(b)
        IO.File.WriteAllBytes(IO.Path.Combine(World, "cf", "GP1", "CAPTURE", file), b)
        Return b
    End Function

    Private Function Run() As Integer
        Dim h As Integer = modProEasy.ToCSVStart()
        modProEasy.StrToCSV(h, "(local)\SQLEXPRESS") : modProEasy.ShortToCSV(h, 1) : modProEasy.StrToCSV(h, vbLf) : modProEasy.StrToCSV(h, vbLf)
        modProEasy.StrToCSV(h, "MESActionDB") : modProEasy.LongToCSV(h, 5) : modProEasy.ShortToCSV(h, 0) : modProEasy.StrToCSV(h, ActionId) : modProEasy.LongToCSV(h, 30)
        Dim p As String = ""
        modProEasy.ToCSVEnd(h, p)
        Dim a As New ActionContent
        a.Parameter = p
        Assert.Equal(0, a.InitAction(1, "T003"))
        Run = a.WriteAction("", 0, Nothing, 0)
        a.DeleteAction()
    End Function

    <Fact>
    Public Sub RunStoresNewCaptureFilesInTheTableAndLaterOnlyChangedOnes()
        ' Both files are new to this test's table, so the first run stores them as IDs 1 and 2.
        Dim f1() As Byte = Card("CP000001.BMP", 3000), f2() As Byte = Card("CP000002.BMP", 1234)
        Exec("INSERT INTO A_CfScreenFileUpload (ActionID, StationName, Checked, Synchronize, SaveMethod) VALUES (?, 'GP1', 1, 1, 'D')", ActionId)
        Assert.Equal(0, Run())
        Dim t As String = "D_CfScreenFile_" & ActionId
        Dim r(,) As Object = Exec("SELECT StationName, FileName, Image FROM " & t & " ORDER BY FileName")
        Assert.Equal({"GP1", "CP000001.BMP", "GP1", "CP000002.BMP"}, {r(0, 0), r(0, 1), r(1, 0), r(1, 1)})
        Assert.Equal(f1, r(0, 2))
        Assert.Equal(f2, r(1, 2))
        ' The new size and seed change CP000002.BMP. The second run must add exactly one row, with
        ' ID above 2 and the new bytes, and leave CP000001 alone.
        f2 = Card("CP000002.BMP", 777)
        Assert.Equal(0, Run())
        r = Exec("SELECT FileName, Image FROM " & t & " WHERE ID > 2")
        Assert.Equal(1, r.GetLength(0))
        Assert.Equal("CP000002.BMP", r(0, 0))
        Assert.Equal(f2, r(0, 1))
    End Sub

    <Fact>
    Public Sub WithSaveMethodIEachFileIsCopiedToTheFolderAndItsPathStored()
        Dim f1() As Byte = Card("CP000001.BMP", 3000)
        ' The nested "sub" folder does not exist before the run.
        Dim folder As String = IO.Path.Combine(World, "saved_" & ActionId, "sub")
        Exec("INSERT INTO A_CfScreenFileUpload (ActionID, StationName, Checked, Synchronize, SaveMethod, SaveFolder) VALUES (?, 'GP1', 1, 1, 'I', ?)", ActionId, folder)
        Assert.Equal(0, Run())
        Dim r(,) As Object = Exec("SELECT FileName, FilePath, Image FROM D_CfScreenFile_" & ActionId & " WHERE FileName LIKE '%CP000001.BMP'")
        ' With SaveMethod 'I' the stored name starts with the name given to InitAction plus "_".
        ' Image stays NULL, and FilePath is the folder joined with that name, holding the original
        ' bytes.
        Assert.StartsWith("T003_", r(0, 0))
        Assert.IsType(Of DBNull)(r(0, 2))
        Assert.Equal(IO.Path.Combine(folder, r(0, 0)), r(0, 1))
        Assert.Equal(f1, IO.File.ReadAllBytes(r(0, 1)))
    End Sub

    Private Function Sheet(ByVal first As Boolean) As frmProCfScreen
        Dim f As New frmProCfScreen With {.SQLServerName = "(local)\SQLEXPRESS", .Attestation = True, .DatabaseName = "MESActionDB", .ConnectionTime = 5, .ActionId = ActionId, .SQLTimeout = 30, .IsFirstSetup = first}
        f.Show()
        Return f
    End Function

    <Fact>
    Public Sub TheSheetSavesStationsSyncAndFolderAndShowsThemAgain()
        Using f As frmProCfScreen = Sheet(True)
            ' Only GP2 is checked, yet the saved table holds a row for GP1 as well, with Checked
            ' False. Sync, SaveMethod and folder are the same on both rows.
            f.treNodeList.Nodes("ProCfScreenGP2").Checked = True
            f.chkSync.Checked = True
            ' Option2(0) is saved as SaveMethod 'I'.
            f.Option2(0).Checked = True
            f.txtFolderSelect.Text = World
            f.cmdOK.PerformClick()
            Assert.True(f.bProCFScreenSheetResult)
        End Using
        Dim r(,) As Object = Exec("SELECT StationName, Checked, Synchronize, SaveMethod, SaveFolder FROM A_CfScreenFileUpload WHERE ActionID = ? ORDER BY StationName", ActionId)
        Assert.Equal({"GP1", False, True, "I", World, "GP2", True, True, "I", World}, {r(0, 0), CBool(r(0, 1)), CBool(r(0, 2)), r(0, 3), r(0, 4), r(1, 0), CBool(r(1, 1)), CBool(r(1, 2)), r(1, 3), r(1, 4)})
        Using f As frmProCfScreen = Sheet(False)
            Assert.True(f.treNodeList.Nodes("ProCfScreenGP2").Checked)
            Assert.False(f.treNodeList.Nodes("ProCfScreenGP1").Checked)
            Assert.True(f.chkSync.Checked And f.Option2(0).Checked)
            Assert.Equal(World, f.txtFolderSelect.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectOnAReopenedSheetKeepsTheSavedStationsWhenTheProjectHasANewOne()
        ' The saved settings name only GP2, while project.txt also lists GP1.
        Exec("INSERT INTO A_CfScreenFileUpload (ActionID, StationName, Checked, Synchronize, SaveMethod) VALUES (?, 'GP2', 1, 1, 'D')", ActionId)
        Using f As frmProCfScreen = Sheet(False)
            ' Pressing Connect on a sheet opened with IsFirstSetup False must keep GP2 checked and
            ' leave its saved row checked.
            CloseDialogs(Sub() CType(f.DbConnection.Controls("cmdConnection"), Button).PerformClick())
            Assert.True(f.treNodeList.Nodes("ProCfScreenGP2").Checked)
        End Using
        Dim r(,) As Object = Exec("SELECT StationName, Checked FROM A_CfScreenFileUpload WHERE ActionID = ?", ActionId)
        Assert.Equal({"GP2", True}, {r(0, 0), CBool(r(0, 1))})
    End Sub

End Class
