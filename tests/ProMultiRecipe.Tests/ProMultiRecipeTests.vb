Imports Xunit
Imports ProMultiRecipe

' The recipe transfer action as the runtime and its settings sheet run it, on a world and
' MESActionDB rows that the tests make.
Public Class ProMultiRecipeTests

    ''' <summary>
    ''' One recipe table shared by every test of the class, created with two rows when World is
    ''' first built.
    ''' </summary>
    Private Const Table As String = "R_MultiRecipe_T006"
    Private Shared ReadOnly World As String = MakeWorld()
    Private ReadOnly ActionId As String = Guid.NewGuid().ToString("N")

    Private Shared Function MakeWorld() As String
        Dim w As String = IO.Path.Combine(IO.Path.GetTempPath(), "w006_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(w, "cf", "AGP01"))
        ' AGP01 has two machines, PLC1 and PLC2. memory.txt starts empty and collects every device
        ' write.
        IO.File.WriteAllText(IO.Path.Combine(w, "project.txt"), "station AGP01 AGP" & vbLf & "machine AGP01 PLC1 d.dll" & vbLf & "machine AGP01 PLC2 d.dll" & vbLf)
        IO.File.WriteAllText(IO.Path.Combine(w, "memory.txt"), "")
        Environment.SetEnvironmentVariable("PROEASY_WORLD", w)
        Dim d As modDbAccess = Db()
        Exec(d, "DROP TABLE IF EXISTS " & Table)
        ' Index is bracketed because it is a reserved word in SQL.
        Exec(d, "CREATE TABLE " & Table & " (ID INT PRIMARY KEY, [Index] NVARCHAR(32), Title NVARCHAR(64), toTextFile NVARCHAR(64), fromTextFile NVARCHAR(255), toImageFile NVARCHAR(64), fromImageFile LONGBLOB, P1 INT, P2 INT)")
        For i As Integer = 1 To 2
            ' Row i holds ID i, index "B0" & i, "Title" & i, R{i}.CSV containing "P1,i", R{i}.JPG
            ' with bytes {i,2,3}, P1 = 10*i and P2 = 20*i. Row 2 is therefore B02 with P2 = 40.
            Exec(d, "INSERT INTO " & Table & " VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)", i, "B0" & i, "Title" & i, "R" & i & ".CSV", "P1," & i, "R" & i & ".JPG", New Byte() {CByte(i), 2, 3}, 10 * i, 20 * i)
        Next
        d.DbClose()
        Return w
    End Function

    ' The words a run wrote, as the stand-in appends them to memory.txt (last write wins).
    Private Shared Function Mem(ByVal dev As String) As String
        ' Lines look like "AGP01.PLC2 D301 40"; field 2 is the value. A later line overwrites an
        ' earlier one, and a device never written gives Nothing.
        Dim v As String = Nothing
        For Each l As String In IO.File.ReadAllLines(IO.Path.Combine(World, "memory.txt"))
            If l.StartsWith("AGP01.PLC2 " & dev & " ") Then v = l.Split(" "c)(2)
        Next
        Return v
    End Function

    ' A settings row on AGP01's second machine PLC2: fixed recipe ID, or an index read as a string from D500.
    Private Function Run(ByVal recipeId As Integer, ByVal indexSearch As Boolean, Optional ByVal indexDev As String = "D500", Optional ByVal indexType As String = "String") As Integer
        ' The row is inserted positionally, so it must follow A_MultiRecipeWrite's column order.
        ' Only the recipe ID, index search flag, index device and index type vary; the other
        ' columns are literals.
        Dim d As modDbAccess = Db()
        Exec(d, "INSERT INTO A_MultiRecipeWrite VALUES (?, ?, ?, ?, 'AGP01', 'PLC2', ?, ?, 4, 1, 'AGP01', 'PLC2', 'D120', 8, 1, 'AGP01', 'PLC2', 'D300', '16Bit(Signed)', 2, 1, 'AGP01', 1, 'AGP01')",
             ActionId, Table, recipeId, indexSearch, indexDev, indexType)
        d.DbClose()
        Dim a As New ActionContent
        a.Parameter = Params()
        Assert.Equal(0, a.InitAction(1, "T006"))
        Run = a.WriteAction("", 0, Nothing, 0)
        a.DeleteAction()
    End Function

    ''' <summary>
    ''' Same parameter sequence as the other actions, returned rather than used at once so a run can
    ''' skip inserting a settings row.
    ''' </summary>
    Private Function Params() As String
        Dim h As Integer = modProEasy.ToCSVStart()
        modProEasy.StrToCSV(h, "(local)\SQLEXPRESS") : modProEasy.ShortToCSV(h, 1) : modProEasy.StrToCSV(h, vbLf) : modProEasy.StrToCSV(h, vbLf)
        modProEasy.StrToCSV(h, "MESActionDB") : modProEasy.LongToCSV(h, 5) : modProEasy.ShortToCSV(h, 0) : modProEasy.StrToCSV(h, ActionId) : modProEasy.LongToCSV(h, 30)
        Dim p As String = ""
        modProEasy.ToCSVEnd(h, p)
        Return p
    End Function

    <Fact>
    Public Sub WithoutASettingsRowInitFailsAndARunTransfersNothing()
        Dim a As New ActionContent
        a.Parameter = Params()
        ' No A_MultiRecipeWrite row exists for this fresh ActionID. Init returns 1, and
        ' WriteAction returns the fixed code checked here.
        Assert.Equal(1, a.InitAction(1, "T006"))
        Assert.Equal(&HC0B00635, a.WriteAction("", 0, Nothing, 0))
        a.DeleteAction()
    End Sub

    <Fact>
    Public Sub AFixedRecipeGoesToTheDevicesAndTheCard()
        Assert.Equal(0, Run(1, False))
        Assert.Equal({"10", "20"}, {Mem("D300"), Mem("D301")})
        ' A word packs two characters, first in the low byte: "T" is 84 and "i" is 105, so 84 +
        ' 256 * 105 = 26964 = &H6954.
        Assert.Equal(CStr(&H6954), Mem("D120")) ' "Ti"
        Assert.Equal("P1,1", IO.File.ReadAllText(IO.Path.Combine(World, "cf", "AGP01", "FILE", "R1.CSV")))
        ' The bytes are widened to Integer so they compare with the Integer array {1, 2, 3}.
        Assert.Equal({1, 2, 3}, IO.File.ReadAllBytes(IO.Path.Combine(World, "cf", "AGP01", "DATA", "R1.JPG")).Select(Function(b) CInt(b)))
    End Sub

    <Theory>
    <InlineData("B02", "D500", "String", 0, "40")>
    <InlineData("ZZZ", "D500", "String", -1062205905, Nothing)>
    <InlineData("B02", "Q!", "String", -1061224439, Nothing)>
    <InlineData("ZZZ", "D500", "16Bit(Signed)", 0, "40")>
    Public Sub AnIndexSearchTransfersTheRecipeWithThatIndexOrNothing(ByVal index As String, ByVal dev As String, ByVal type As String, ByVal code As Integer, ByVal p2 As String)
        ' A number is searched as the ID; of the 4 words read (D500-D503) the last one counts.
        IO.File.AppendAllText(IO.Path.Combine(World, "memory.txt"), String.Format("AGP01.PLC2 D500 {0}{1}AGP01.PLC2 D501 {2}{1}AGP01.PLC2 D301 0{1}AGP01.PLC2 D120 7{1}AGP01.PLC2 D503 2{1}",
            AscW(index(0)) + 256 * AscW(index(1)), vbLf, AscW(index(2))))
        ' For "B02" the appended lines set D500 to 66 + 256 * 48 = 12354 ("B0") and D501 to 50
        ' ("2"). They reset D301 to 0 and D120 to 7, and set D503 to 2. The CSV is deleted so only
        ' this run can create it.
        Dim csv As String = IO.Path.Combine(World, "cf", "AGP01", "FILE", "R2.CSV")
        IO.File.Delete(csv)
        ' "B02" matches recipe 2, so D301 becomes 40. "ZZZ" as a string matches nothing, and
        ' device "Q!" fails; both return their codes and write nothing. "ZZZ" read as
        ' 16Bit(Signed) uses D503 = 2 as the ID and again reaches recipe 2.
        Assert.Equal(code, Run(1, True, dev, type))
        ' The two-argument If yields p2 unless it is Nothing, in which case D301 must keep the 0
        ' written above.
        Assert.Equal(If(p2, "0"), Mem("D301"))
        Assert.Equal(If(p2 Is Nothing, "7", CStr(&H6954)), Mem("D120"))
        Assert.Equal(p2 IsNot Nothing, IO.File.Exists(csv))
    End Sub

    <Fact>
    Public Sub ACsvTooLargeForTheCardLeavesNoStaleBytesInTheNextOne()
        ' Recipe 1's CSV grown beyond a 100-byte card, then back to "P1,1" on the full-size card.
        Dim project As String = IO.Path.Combine(World, "project.txt")
        Dim text As String = IO.File.ReadAllText(project)
        Dim d As modDbAccess = Db()
        ' The CSV grows to 204 characters, more than the 100-byte card set below.
        Exec(d, "UPDATE " & Table & " SET fromTextFile = ? WHERE ID = 1", "P1,1" & New String("x"c, 200))
        d.DbClose()
        Try
            IO.File.WriteAllText(project, text.Replace("AGP01 AGP", "AGP01 AGP cfsize=100"))
            ' Pushing the write time one minute ahead, and two minutes in the Finally block, keeps
            ' each rewrite of project.txt later than the one before.
            IO.File.SetLastWriteTime(project, Now.AddMinutes(1))
            Assert.Equal(-1062205950, Run(1, False))
        Finally
            ' The Finally block restores the project and the 4-character CSV even if the refusal
            ' assert fails, so later tests see the original data.
            IO.File.WriteAllText(project, text)
            IO.File.SetLastWriteTime(project, Now.AddMinutes(2))
            d = Db()
            Exec(d, "UPDATE " & Table & " SET fromTextFile = 'P1,1' WHERE ID = 1")
            d.DbClose()
        End Try
        ' This run reuses the settings row inserted by Run above. An exact "P1,1" proves that none
        ' of the longer text from the refused attempt remains in the card file.
        Dim a As New ActionContent
        a.Parameter = Params()
        Assert.Equal(0, a.InitAction(1, "T006"))
        Assert.Equal(0, a.WriteAction("", 0, Nothing, 0))
        a.DeleteAction()
        Assert.Equal("P1,1", IO.File.ReadAllText(IO.Path.Combine(World, "cf", "AGP01", "FILE", "R1.CSV")))
    End Sub

    Private Function Sheet() As frmRecipeSetting
        Dim f As New frmRecipeSetting With {.SQLServerName = "(local)\SQLEXPRESS", .Attestation = True, .DatabaseName = "MESActionDB", .ConnectionTime = 5, .ActionId = ActionId, .SQLTimeout = 30}
        f.Show()
        Return f
    End Function

    <Fact>
    Public Sub TheSettingsSheetSavesTheTransferAndShowsItAgain()
        Using f As frmRecipeSetting = Sheet()
            f.cmbRecipeTable.Text = Table
            ' Setting the table name fills the ID list; index 1 is recipe 2, whose title the
            ' viewer then shows.
            f.cmbRecipeID.SelectedIndex = 1
            Assert.Equal("Title2", f.ctrlRecipeViewer.txtTitle.Text)
            f.chkRecipeTransfer.Checked = True
            f.txtRecipeTransfer.Text = "AGP01.PLC1.D300"
            f.txtRecipeTransferType.Text = "16Bit(Signed)"
            f.txtRecipeTransferCount.Text = "2"
            f.chkImageFileDownload.Checked = True
            f.txtImageFileDownload.Text = "AGP01"
            Assert.Empty(CloseDialogs(Sub() f.cmdOK.PerformClick()))
            Assert.True(f.SheetResult)
        End Using
        Using f As frmRecipeSetting = Sheet()
            ' The ID combo shows "ID / Index". The CSV box stays empty because that option was
            ' never set, and title transfer stays unchecked.
            Assert.Equal({"2 / B02", "AGP01.PLC1.D300", "16Bit(Signed)", "2", "AGP01", ""},
                         {f.cmbRecipeID.Text, f.txtRecipeTransfer.Text, f.txtRecipeTransferType.Text, f.txtRecipeTransferCount.Text, f.txtImageFileDownload.Text, f.txtCSVFileDownload.Text})
            Assert.True(f.chkImageFileDownload.Checked And Not f.chkTitleTransfer.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub ARecipeWithoutAnIndexIsListedAndShownByItsId()
        Dim d As modDbAccess = Db()
        ' Recipe 3 has a NULL index, so its entry reads "3 / " with nothing after the slash.
        ' Entries follow ID order, making position 2 recipe 3 and position 3 recipe 4.
        Exec(d, "INSERT INTO " & Table & " VALUES (3, NULL, 'Title3', 'R3.CSV', 'P1,3', 'R3.JPG', ?, 30, 60), (4, 'B04', 'Title4', 'R4.CSV', 'P1,4', 'R4.JPG', ?, 40, 80)", New Byte() {3, 2, 3}, New Byte() {4, 2, 3})
        d.DbClose()
        Try
            Using f As frmRecipeSetting = Sheet()
                Assert.Empty(CloseDialogs(Sub()
                                              f.cmbRecipeTable.Text = Table
                                              f.cmbRecipeID.SelectedIndex = 2
                                          End Sub))
                Assert.Equal({"3 / ", "Title3", "4 / B04"}, {f.cmbRecipeID.Text, f.ctrlRecipeViewer.txtTitle.Text, CStr(f.cmbRecipeID.Items(3))})
            End Using
        Finally
            d = Db()
            ' Removing rows above ID 2 restores the two rows that other tests of the class expect.
            Exec(d, "DELETE FROM " & Table & " WHERE ID > 2")
            d.DbClose()
        End Try
    End Sub

    <Fact>
    Public Sub TheViewerReportsARecipeLoadedWithItsImage()
        Dim png As New IO.MemoryStream
        ' A 3 by 2 bitmap saved as PNG becomes recipe 5's image bytes, and the viewer should
        ' report those dimensions.
        Using b As New Drawing.Bitmap(3, 2)
            b.Save(png, Drawing.Imaging.ImageFormat.Png)
        End Using
        Dim d As modDbAccess = Db()
        Exec(d, "INSERT INTO " & Table & " VALUES (5, 'B05', 'Title5', 'R5.CSV', 'P1,5', 'R5.PNG', ?, 50, 100)", png.ToArray())
        Try
            ' The reader uses d's open connection, so d is closed only in the Finally block, after
            ' the row is deleted.
            Dim r As New clsR_MultiRecipe With {.Con = d.Con, .TableName = Table, .SerchID = 5}
            Assert.Equal(0, r.RecipeRead("", 30))
            Using v As New ctrlRecipeViewer
                Assert.True(v.SetRecipeParameter(r, ActionId))
                Assert.Equal({"3", "2"}, {v.lblImageWidth.Text, v.lblImageHeight.Text})
            End Using
        Finally
            Exec(d, "DELETE FROM " & Table & " WHERE ID = 5")
            d.DbClose()
        End Try
    End Sub

End Class
