Imports Xunit
Imports ProCfSample

' The CF card sampling action as the runtime and its settings sheet run it, on a world and
' MESActionDB rows that the tests make.
Public Class ProCfSampleTests

    ''' <summary>
    ''' Created once when the class is first used; PROEASY_WORLD points every action and sheet at
    ''' this folder for all tests of the class.
    ''' </summary>
    Private Shared ReadOnly World As String = MakeWorld()
    ''' <summary>
    ''' A new GUID per test instance gives each test its own settings rows and its own D_CfSampling_
    ''' table.
    ''' </summary>
    Private ReadOnly ActionId As String = Guid.NewGuid().ToString("N")

    Private Shared Function MakeWorld() As String
        Dim w As String = IO.Path.Combine(IO.Path.GetTempPath(), "w005_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(w)
        ' GP1 is an ordinary GP; AGP1 is declared as AGP with cfdiv=2. The errors.txt copy is
        ' found four folders above the test output directory.
        IO.File.WriteAllText(IO.Path.Combine(w, "project.txt"), "station SERVER Pro-Server" & vbLf & "station GP1 GP" & vbLf & "station AGP1 AGP cfdiv=2" & vbLf)
        IO.File.Copy(IO.Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "stubs", "ProEasy", "sample", "errors.txt"), IO.Path.Combine(w, "errors.txt"))
        Environment.SetEnvironmentVariable("PROEASY_WORLD", w)
        Return w
    End Function

    ''' <summary>
    ''' Runs one statement on a fresh connection and copies every row into object arrays. A Nothing
    ''' or closed recordset (State 0), as from INSERT or CREATE, gives an empty list. The connection
    ''' is closed before returning.
    ''' </summary>
    Private Shared Function Exec(ByVal sql As String, ParamArray values() As Object) As List(Of Object())
        Dim d As modDbAccess = Db()
        Dim rs As ADODB.Recordset = DbHelper.Exec(d, sql, values)
        Dim rows As New List(Of Object())
        Do While rs IsNot Nothing AndAlso rs.State <> 0 AndAlso Not rs.EOF
            rows.Add(Enumerable.Range(0, rs.Fields.Count).Select(Function(i) rs.Fields(i).Value).ToArray())
            rs.MoveNext()
        Loop
        d.DbClose()
        Return rows
    End Function

    ''' <summary>
    ''' Writes a card file with each "|" turned into CRLF, creating folders as needed. It then
    ''' backdates the last write time by age days, which the deletion test relies on.
    ''' </summary>
    Private Shared Function Card(ByVal station As String, ByVal path As String, ByVal text As String, ByVal age As Integer) As String
        Dim f As String = IO.Path.Combine(World, "cf", station, path)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(f))
        IO.File.WriteAllText(f, text.Replace("|", vbCrLf))
        IO.File.SetLastWriteTime(f, Now.AddDays(-age))
        Return f
    End Function

    ''' <summary>
    ''' Inserts one settings row per station and group. DeleteCfFile is True exactly when delDays
    ''' &gt; 0; InsertAsString 0 and TableUnit 'N' are fixed here.
    ''' </summary>
    Private Sub Setting(ByVal station As String, ByVal group As Integer, ByVal type As Integer, ByVal delDays As Integer, Optional ByVal sync As Boolean = True)
        Exec("INSERT INTO A_CfSamplingDataUpload (ActionID, StationName, GroupNo, NodeType, Synchronize, DeleteCfFile, DeleteBeforeDay, InsertAsString, TableUnit) VALUES (?, ?, ?, ?, ?, ?, ?, 0, 'N')",
             ActionId, station, group, type, sync, delDays > 0, delDays)
    End Sub

    ''' <summary>
    ''' Same parameter sequence as the other actions. InitAction must succeed, and the WriteAction
    ''' result is returned after DeleteAction.
    ''' </summary>
    Private Function Run() As Integer
        Dim h As Integer = modProEasy.ToCSVStart()
        modProEasy.StrToCSV(h, "(local)\SQLEXPRESS") : modProEasy.ShortToCSV(h, 1) : modProEasy.StrToCSV(h, vbLf) : modProEasy.StrToCSV(h, vbLf)
        modProEasy.StrToCSV(h, "MESActionDB") : modProEasy.LongToCSV(h, 5) : modProEasy.ShortToCSV(h, 0) : modProEasy.StrToCSV(h, ActionId) : modProEasy.LongToCSV(h, 30)
        Dim p As String = ""
        modProEasy.ToCSVEnd(h, p)
        Dim a As New ActionContent
        a.Parameter = p
        Assert.Equal(0, a.InitAction(1, "T005"))
        Run = a.WriteAction("", 0, Nothing, 0)
        a.DeleteAction()
    End Function

    Private Function Rows() As String
        ' Rows come back in ID order as "Station,Group,Value1" joined by "|", so the expected
        ' strings also check the order in which rows were stored.
        Return String.Join("|", Exec("SELECT StationName, GroupNo, Value1 FROM D_CfSampling_" & ActionId & " ORDER BY ID").Select(Function(r) String.Join(",", r)))
    End Function

    <Fact>
    Public Sub RunStoresTheRowsOfTheGpLogAndTheAgpGroupFiles()
        ' GP1 with NodeType 2 is given files under LOG. AGP1 with NodeType 1 and group 3 is given
        ' files under SAMP03/00001.
        Card("GP1", "LOG/ZS000001.CSV", "Date,Time,Value1|24/05/01,08:00:00,12|24/05/01,08:01:00,13", 0)
        Card("AGP1", "SAMP03/00001/ZS000001.CSV", "Date,Time,Value1|24/05/01,09:00:00,7", 0)
        Setting("GP1", 0, 2, 0)
        Setting("AGP1", 3, 1, 0)
        Assert.Equal(0, Run())
        ' Within this run AGP1's row was stored before GP1's two rows.
        Assert.Equal("AGP1,3,7|GP1,0,12|GP1,0,13", Rows())
        Card("GP1", "LOG/ZS000002.CSV", "Date,Time,Value1|24/05/02,08:00:00,20", 0)
        ' The second run adds only the new file's row; the three earlier rows are not stored
        ' again.
        Assert.Equal(0, Run())
        Assert.Equal("AGP1,3,7|GP1,0,12|GP1,0,13|GP1,0,20", Rows())
    End Sub

    <Fact>
    Public Sub WithDeleteOnAnOldCardFileIsRemovedAfterItIsStoredAndARecentOneStays()
        ' With DeleteBeforeDay 2, the 10-day-old file is past the limit and the 1-day-old file is
        ' not. Both must still be stored first.
        Dim oldFile As String = Card("GP1", "LOG/ZS000011.CSV", "Date,Time,Value1|24/05/01,08:00:00,1", 10)
        Dim newFile As String = Card("GP1", "LOG/ZS000012.CSV", "Date,Time,Value1|24/05/09,08:00:00,2", 1)
        Setting("GP1", 0, 2, 2)
        Assert.Equal(0, Run())
        Assert.Contains("GP1,0,1", Rows())
        Assert.Contains("GP1,0,2", Rows())
        Assert.False(IO.File.Exists(oldFile))
        Assert.True(IO.File.Exists(newFile))
        ' Removed by hand so the shared world does not carry this recent card file into later
        ' tests.
        IO.File.Delete(newFile)
    End Sub

    <Fact>
    Public Sub WithoutSyncTheFirstRunOnlyTakesEachGroupsBaselineAndTheNextStoresNewFilesOfAllGroups()
        Card("AGP1", "SAMP07/00001/ZS000001.CSV", "Date,Time,Value1|24/05/01,09:00:00,70", 0)
        Card("AGP1", "SAMP08/00001/ZS000001.CSV", "Date,Time,Value1|24/05/01,09:00:00,80", 0)
        Setting("AGP1", 7, 1, 0, False)
        Setting("AGP1", 8, 1, 0, False)
        ' The first run without sync stores nothing for either group, so values 70 and 80 never
        ' appear in the expected rows.
        Assert.Equal(0, Run())
        Card("AGP1", "SAMP07/00001/ZS000002.CSV", "Date,Time,Value1|24/05/02,09:00:00,71", 0)
        Card("AGP1", "SAMP08/00001/ZS000002.CSV", "Date,Time,Value1|24/05/02,09:00:00,81", 0)
        Assert.Equal(0, Run())
        Assert.Equal("AGP1,7,71|AGP1,8,81", Rows())
    End Sub

    <Fact>
    Public Sub AFileWhoseSaveFailedIsStoredByTheNextRun()
        ' The folder is created first so the baseline run sees GP1's LOG even when no earlier test
        ' has written there.
        IO.Directory.CreateDirectory(IO.Path.Combine(World, "cf", "GP1", "LOG"))
        Setting("GP1", 0, 2, 0, False)
        Assert.Equal(0, Run())
        Dim f As String = Card("GP1", "LOG/ZS000031.CSV", "Date,Time,Value1|24/05/03,08:00:00,31", 0)
        ' The table name is taken by a view, so the save fails; once it is gone the next run stores the file.
        Exec("CREATE VIEW D_CfSampling_" & ActionId & " AS SELECT 1 AS x")
        ' Only a nonzero result is required; no particular code is checked.
        Assert.NotEqual(0, Run())
        Exec("DROP VIEW D_CfSampling_" & ActionId)
        Dim ret As Integer = Run()
        ' The file is deleted before the asserts, so a failing assert cannot leave it in the
        ' shared world.
        IO.File.Delete(f)
        Assert.Equal(0, ret)
        Assert.Equal("GP1,0,31", Rows())
    End Sub

    Private Function Sheet(ByVal first As Boolean) As frmProCfSample
        Dim f As New frmProCfSample With {.SQLServerName = "(local)\SQLEXPRESS", .Attestation = True, .DatabaseName = "MESActionDB", .ConnectionTime = 5, .ActionId = ActionId, .SQLTimeout = 30, .IsFirstSetup = first}
        f.Show()
        Return f
    End Function

    <Fact>
    Public Sub TheSheetSavesStationsGroupsAndOptionsAndShowsThemAgain()
        Using f As frmProCfSample = Sheet(True)
            ' Tree keys are "ProCfSample" plus the station; AGP groups add "|" and the group in
            ' two digits.
            f.treNodeList.Nodes("ProCfSampleGP1").Checked = True
            f.treNodeList.Nodes("ProCfSampleAGP1|05").Checked = True
            f.treNodeList.Nodes("ProCfSampleAGP1").Checked = True
            f.chkCfFileDelete.Checked = True
            f.NumUdDelDay.Value = 4
            f.insertAsString.Checked = True
            ' Option2(1) is saved as TableUnit 'M', as the query below expects.
            f.Option2(1).Checked = True
            f.cmdOK.PerformClick()
            Assert.True(f.bProCfSampleSheetResult)
        End Using
        ' Booleans become 1 through -CInt, since CInt(True) is -1. AGP1 is saved as group 5 with
        ' NodeType 1 and GP1 as group 0 with NodeType 2; both share the delete, day, string and
        ' unit options.
        Assert.Equal("AGP1,5,1,1,4,1,M|GP1,0,2,1,4,1,M", String.Join("|", Exec("SELECT StationName, GroupNo, NodeType, DeleteCfFile, DeleteBeforeDay, InsertAsString, TableUnit FROM A_CfSamplingDataUpload WHERE ActionID = ? ORDER BY StationName", ActionId).Select(Function(r) String.Join(",", r.Select(Function(v) If(TypeOf v Is Boolean, -CInt(v), v))))))
        Using f As frmProCfSample = Sheet(False)
            Assert.True(f.treNodeList.Nodes("ProCfSampleAGP1|05").Checked)
            ' Group 06 was never checked, so only the chosen group comes back checked.
            Assert.False(f.treNodeList.Nodes("ProCfSampleAGP1|06").Checked)
            Assert.True(f.chkCfFileDelete.Checked And f.insertAsString.Checked And f.Option2(1).Checked)
            ' NumericUpDown.Value is Decimal, hence the 4D literal.
            Assert.Equal(4D, f.NumUdDelDay.Value)
        End Using
    End Sub

End Class
