Imports Xunit
Imports ProCfRecipe

' The recipe download action as the runtime and its settings sheet run it, on a world and
' MESActionDB rows that the tests make.
Public Class ProCfRecipeTests

    ''' <summary>
    ''' Built once by a shared initializer, before any test of the class runs. It also sets
    ''' PROEASY_WORLD, so every action and sheet created afterwards works on this temporary folder.
    ''' Tests share it, so files and rows left by one test are visible to the next.
    ''' </summary>
    Private Shared ReadOnly World As String = MakeWorld()
    ''' <summary>
    ''' These four item/value pairs become the first four lines of a recipe. The refusal theory
    ''' replaces them with four other pairs and expects the run to be refused.
    ''' </summary>
    Private Shared ReadOnly Header() As String = {":DATE", "2026/12/01", ":GROUP No.", "1", ":GROUP NAME", "G", "ITEM NAME", "VALUE"}
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own ActionID and does not
    ''' collide with settings rows written by other tests.
    ''' </summary>
    Private ReadOnly ActionId As String = Guid.NewGuid().ToString("N")

    Private Shared Function MakeWorld() As String
        Dim w As String = IO.Path.Combine(IO.Path.GetTempPath(), "w004_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(IO.Path.Combine(w, "cf", "GP01"))
        IO.Directory.CreateDirectory(IO.Path.Combine(w, "cf", "GP02"))
        ' There are three stations. GP02 alone carries cfsize=10, and the refusal theory uses it
        ' as a card without room for the recipe.
        IO.File.WriteAllText(IO.Path.Combine(w, "project.txt"), "station SERVER Pro-Server" & vbLf & "station GP01 GP" & vbLf & "station GP02 GP cfsize=10" & vbLf)
        Environment.SetEnvironmentVariable("PROEASY_WORLD", w)
        Return w
    End Function

    ''' <summary>
    ''' Drops and recreates R_Recipe_ plus the number in five digits; 9101 gives R_Recipe_09101. It
    ''' also replaces that number's R_RecipeIndex row, then stores items as name/value pairs. An
    ''' odd-length array would index past its end at items(i + 1).
    ''' </summary>
    Private Shared Sub MakeRecipe(ByVal number As Integer, ByVal items() As String)
        Dim d As modDbAccess = Db()
        Dim t As String = "R_Recipe_" & number.ToString("00000")
        Exec(d, "DROP TABLE IF EXISTS " & t)
        Exec(d, "CREATE TABLE " & t & " (Line INT PRIMARY KEY, Item NVARCHAR(255), Value NVARCHAR(255))")
        Exec(d, "DELETE FROM R_RecipeIndex WHERE RecipeNumber = ?", number)
        Exec(d, "INSERT INTO R_RecipeIndex (RecipeNumber, ConditionName) VALUES (?, ?)", number, "Condition " & number)
        For i As Integer = 0 To items.Length - 1 Step 2
            Exec(d, "INSERT INTO " & t & " (Line, Item, Value) VALUES (?, ?, ?)", i \ 2 + 1, items(i), items(i + 1))
        Next
        d.DbClose()
    End Sub

    ''' <summary>
    ''' Stores the download settings under this test's ActionID, packs the connection parameters,
    ''' and requires InitAction to return 0. It returns whatever WriteAction returns; DeleteAction
    ''' still runs after the result is assigned to the function name.
    ''' </summary>
    Private Function Run(ByVal station As String, ByVal recipe As Integer, ByVal file As Integer) As Integer
        Dim d As modDbAccess = Db()
        Exec(d, "INSERT INTO A_CfRecipeDownload (ActionID, StationName, RecipeNumber, FileNumber) VALUES (?, ?, ?, ?)", ActionId, station, recipe, file)
        d.DbClose()
        Dim h As Integer = modProEasy.ToCSVStart()
        ' The same field sequence builds the parameter string in all four test classes: server, a
        ' short 1, two vbLf, database name, 5, 0, the ActionID and 30.
        modProEasy.StrToCSV(h, "(local)\SQLEXPRESS") : modProEasy.ShortToCSV(h, 1) : modProEasy.StrToCSV(h, vbLf) : modProEasy.StrToCSV(h, vbLf)
        modProEasy.StrToCSV(h, "MESActionDB") : modProEasy.LongToCSV(h, 5) : modProEasy.ShortToCSV(h, 0) : modProEasy.StrToCSV(h, ActionId) : modProEasy.LongToCSV(h, 30)
        Dim p As String = ""
        modProEasy.ToCSVEnd(h, p)
        Dim a As New ActionContent
        a.Parameter = p
        Assert.Equal(0, a.InitAction(1, "T004"))
        Run = a.WriteAction("", 0, Nothing, 0)
        a.DeleteAction()
    End Function

    <Fact>
    Public Sub RunWritesTheRecipeAsCsvToTheStationsCard()
        MakeRecipe(9101, Header.Concat({"Temperature", "180", "Time", "45"}).ToArray())
        Assert.Equal(0, Run("GP01", 9101, 12))
        ' File number 12 becomes ZR00012.csv under the station's FILE folder. The lines are joined
        ' with "|" so that the whole file is compared in one string.
        Assert.Equal(":DATE,2026/12/01|:GROUP No.,1|:GROUP NAME,G|ITEM NAME,VALUE|Temperature,180|Time,45",
                     String.Join("|", IO.File.ReadAllLines(IO.Path.Combine(World, "cf", "GP01", "FILE", "ZR00012.csv"))))
    End Sub

    <Theory>
    <InlineData(False, "GP01", -1062205928)>
    <InlineData(True, "GP02", -1062205950)>
    Public Sub ARecipeWithoutTheHeaderOrACardWithoutRoomIsRefused(ByVal withHeader As Boolean, ByVal station As String, ByVal code As Integer)
        ' In the False case the first four pairs are not the header, so GP01 has room but the
        ' content is refused. In the True case the header is present but GP02's cfsize=10 leaves
        ' no room. Neither case may leave a file.
        MakeRecipe(9102, If(withHeader, Header, {"A", "1", "B", "2", "C", "3", "D", "4"}).Concat({"Time", "45"}).ToArray())
        Assert.Equal(code, Run(station, 9102, 13))
        Assert.False(IO.File.Exists(IO.Path.Combine(World, "cf", station, "FILE", "ZR00013.csv")))
    End Sub

    <Fact>
    Public Sub AnEmptyRecipeIsRefusedAsHavingNoData()
        ' With an empty array the loop never runs, so the table exists with its index row but has
        ' no lines.
        MakeRecipe(9104, {})
        Assert.Equal(-1062205929, Run("GP01", 9104, 14))
    End Sub

    <Fact>
    Public Sub EditingTheServerNameAfterAGoodConnectionDisablesNext()
        ' After Show, a good connection with these settings enables Next. Changing only the server
        ' name in the connection control must disable Next again.
        Using f As New frmCfRecipe With {.SQLServerName = "(local)\SQLEXPRESS", .Attestation = True, .DatabaseName = "MESActionDB", .ConnectionTime = 5, .ActionId = ActionId, .SQLTimeout = 30}
            f.Show()
            Assert.True(f.cmdNext.Enabled)
            f.DbConnection.ServerName = "(local)\OTHER"
            Assert.False(f.cmdNext.Enabled)
        End Using
    End Sub

    Private Function Sheet() As frmCfRecipeSetting
        Dim f As New frmCfRecipeSetting With {.SQLServerName = "(local)\SQLEXPRESS", .Attestation = True, .DatabaseName = "MESActionDB", .ConnectionTime = 5, .ActionId = ActionId, .SQLTimeout = 30}
        f.Show()
        Return f
    End Function

    ''' <summary>
    ''' ListItems is 1-based, and SubItems(1) holds the recipe number as text. The function returns
    ''' -1 when no row has it.
    ''' </summary>
    Private Shared Function Row(ByVal list As AxMSComctlLib.AxListView, ByVal recipe As Integer) As Integer
        For i As Integer = 1 To list.ListItems.Count
            If list.ListItems.Item(i).SubItems(1) = CStr(recipe) Then Return i
        Next
        Return -1
    End Function

    <Fact>
    Public Sub TheSettingsSheetSavesTheChosenRecipeAndShowsItAgain()
        MakeRecipe(9103, Header)
        Using f As frmCfRecipeSetting = Sheet()
            f.lvRecipeList.ListItems.Item(Row(f.lvRecipeList, 9103)).Selected = True
            ' cmdAdd opens frmFileNumberSetting modally, so PerformClick blocks until it closes.
            ' This timer ticks inside the dialog's message loop, stops itself so it fires only
            ' once, enters file number 21 and presses OK.
            Dim t As New Timer With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   For Each n As Form In Application.OpenForms
                                       If TypeOf n Is frmFileNumberSetting AndAlso n.Visible Then
                                           t.Stop()
                                           CType(n, frmFileNumberSetting).nudFieldNumber.Value = 21
                                           CType(n, frmFileNumberSetting).cmdOK.PerformClick()
                                           Exit For
                                       End If
                                   Next
                               End Sub
            t.Start()
            f.cmdAdd.PerformClick()
            t.Dispose()
            ' The node is set directly on the label, which is then expected back from the saved
            ' settings.
            f.lblNode.Text = "GP01"
            f.cmdOK.PerformClick()
            Assert.True(f.SheetResult)
        End Using
        Using f As frmCfRecipeSetting = Sheet()
            ' Once saved, the recipe leaves the available list and appears in the download list.
            ' Its file number shows as 21 padded to "00021".
            Assert.Equal(-1, Row(f.lvRecipeList, 9103))
            Assert.Equal("00021", f.lvCfWriteRecipe.ListItems.Item(Row(f.lvCfWriteRecipe, 9103)).SubItems(2))
            Assert.Equal("GP01", f.lblNode.Text)
        End Using
    End Sub

End Class
