Imports Xunit
Imports ProCfAlarm

' The CF card alarm history action as the runtime and its settings sheet run it, on a world
' (GP0 offline, GP1 and GP2 with alarm files) and MESActionDB rows that the tests make.
Public Class ProCfAlarmTests

    ''' <summary>
    ''' Shared, so the card folders cf/GP0 to GP3/ALARM, the station list with GP0 offline, and the
    ''' copied sample errors file are made once. PROEASY_WORLD is set before any action runs.
    ''' </summary>
    Private Shared ReadOnly World As String = MakeWorld()
    Private ReadOnly ActionId As String = Guid.NewGuid().ToString("N")

    Private Shared Function MakeWorld() As String
        Dim w As String = IO.Path.Combine(IO.Path.GetTempPath(), "w011_" & Guid.NewGuid().ToString("N"))
        For Each s As String In {"GP0", "GP1", "GP2", "GP3"}
            IO.Directory.CreateDirectory(IO.Path.Combine(w, "cf", s, "ALARM"))
        Next
        IO.File.WriteAllText(IO.Path.Combine(w, "project.txt"), "station GP0 GP offline" & vbLf & "station GP1 GP" & vbLf & "station GP2 GP" & vbLf & "station GP3 GP" & vbLf)
        IO.File.Copy(IO.Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "stubs", "ProEasy", "sample", "errors.txt"), IO.Path.Combine(w, "errors.txt"))
        Environment.SetEnvironmentVariable("PROEASY_WORLD", w)
        Return w
    End Function

    Private Shared Sub Card(ByVal station As String, ByVal file As String, ParamArray rows() As String)
        ' Appends each row with a CRLF ending, creating the card file if needed. With no rows it
        ' only creates the file. Calling it again on the same file adds lines, which is how the
        ' tests simulate a card file that changed.
        IO.File.AppendAllText(IO.Path.Combine(World, "cf", station, "ALARM", file), If(rows.Length = 0, "", String.Join("", rows.Select(Function(r) r & vbCrLf))))
    End Sub

    ''' <summary>
    ''' Unlike the single-value helper in the ProActual tests, this returns every row as an array of
    ''' field values. A missing or closed recordset gives an empty list.
    ''' </summary>
    Private Shared Function Exec(ByVal sql As String, ParamArray values() As Object) As List(Of Object())
        Dim d As New modDbAccess, e As String = ""
        Assert.Equal(0S, d.DbOpen("(local)\SQLEXPRESS", True, "", "", "MESActionDB", 5, e, 30))
        Dim cmd As New ADODB.Command With {.ActiveConnection = d.Con, .CommandText = sql}
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters(i).Value = values(i)
        Next
        Dim rs As ADODB.Recordset = cmd.Execute()
        Dim rows As New List(Of Object())
        Do While rs IsNot Nothing AndAlso rs.State <> 0 AndAlso Not rs.EOF
            rows.Add(Enumerable.Range(0, rs.Fields.Count).Select(Function(i) rs.Fields(i).Value).ToArray())
            rs.MoveNext()
        Loop
        d.DbClose()
        Return rows
    End Function

    ''' <summary>
    ''' Builds the same parameter fields as the ProActual tests but returns the action still
    ''' initialized, after asserting InitAction gave 0. The caller runs the triggers and
    ''' DeleteAction.
    ''' </summary>
    Private Function Action() As ActionContent
        Dim h As Integer = modProEasy.ToCSVStart(), p As String = ""
        modProEasy.StrToCSV(h, "(local)\SQLEXPRESS") : modProEasy.ShortToCSV(h, 1) : modProEasy.StrToCSV(h, vbLf) : modProEasy.StrToCSV(h, vbLf)
        modProEasy.StrToCSV(h, "MESActionDB") : modProEasy.LongToCSV(h, 5) : modProEasy.ShortToCSV(h, 0) : modProEasy.StrToCSV(h, ActionId) : modProEasy.LongToCSV(h, 30)
        modProEasy.ToCSVEnd(h, p)
        Action = New ActionContent With {.Parameter = p}
        Assert.Equal(0, Action.InitAction(1, "T011"))
    End Function

    Private Function Stored() As List(Of Object())
        ' ORDER BY ID returns the stored alarms in the order they were inserted.
        Return Exec("SELECT StationName, Block, AlarmDate, Data FROM D_CfAlarm_" & ActionId & " ORDER BY ID")
    End Function

    <Fact>
    Public Sub FirstTriggerWithSyncStoresEveryBlockFileThenOnlyTheChangedOne()
        ' Rows after three header lines are yy/MM/dd, time and message, so "24/05/01,08:00:00"
        ' becomes 1 May 2024 08:00. The test expects ZA files under block 1 and ZH files under
        ' block 2.
        Card("GP1", "ZA00001.CSV", "Alarm history", "Block1", "Date,Time,Message", "24/05/01,08:00:00,Motor overload", "24/05/01,09:30:00,Door open")
        Card("GP1", "ZH00001.CSV", "Alarm history", "Block2", "Date,Time,Message", "24/05/02,10:15:00,Low pressure")
        ' Upload rows give action, station, block and sync flag: offline GP0 block 1, and GP1
        ' blocks 1 and 2, all with sync 1.
        Exec("INSERT INTO A_CfAlarmUpload VALUES (?, 'GP0', 1, 1), (?, 'GP1', 1, 1), (?, 'GP1', 2, 1)", ActionId, ActionId, ActionId)
        Dim a As ActionContent = Action()
        ' The offline GP0 makes the first trigger return nonzero and write "does not respond" to
        ' the log. GP1's three alarms are still stored.
        Assert.NotEqual(0, a.WriteAction("", 0, Nothing, 0))
        Dim r As List(Of Object()) = Stored()
        Assert.Equal({"GP1", 1, New Date(2024, 5, 1, 8, 0, 0), "Motor overload"}, r(0))
        Assert.Equal({"Door open", "Low pressure"}, {r(1)(3), r(2)(3)})
        Assert.Equal(2, CInt(r(2)(1)))
        Assert.Contains("does not respond", IO.File.ReadAllText(IO.Path.Combine(World, "log.txt")))
        ' A second trigger with no card change stores nothing new, so the count stays at 3.
        a.WriteAction("", 0, Nothing, 0)
        Assert.Equal(3, Stored().Count)
        ' Appending one row to the block 2 file means the next trigger stores only that row, as
        ' the fourth.
        Card("GP1", "ZH00001.CSV", "24/05/03,11:00:00,Low level")
        a.WriteAction("", 0, Nothing, 0)
        a.DeleteAction()
        r = Stored()
        Assert.Equal(4, r.Count)
        Assert.Equal({"GP1", 2, New Date(2024, 5, 3, 11, 0, 0), "Low level"}, r(3))
    End Sub

    <Fact>
    Public Sub WithoutSyncTheFirstTriggerOnlyTakesTheCardsListAndLaterFilesAreStored()
        Card("GP2", "ZA00001.CSV", "h", "h", "h", "24/05/01,08:00:00,Old")
        ' With sync 0, the first trigger stores nothing from the file already on the card. Only
        ' the file added afterwards, ZA00002, is stored.
        Exec("INSERT INTO A_CfAlarmUpload VALUES (?, 'GP2', 1, 0)", ActionId)
        Dim a As ActionContent = Action()
        Assert.Equal(0, a.WriteAction("", 0, Nothing, 0))
        Card("GP2", "ZA00002.CSV", "h", "h", "h", "24/06/01,07:00:00,New")
        Assert.Equal(0, a.WriteAction("", 0, Nothing, 0))
        Dim r As List(Of Object()) = Stored()
        Assert.Single(r)
        Assert.Equal("New", r(0)(3))
    End Sub

    <Fact>
    Public Sub AFileThatCannotBeCopiedFromTheCardIsStoredOnTheNextTrigger()
        Card("GP2", "ZH00001.CSV", "h", "h", "h", "24/07/01,06:00:00,Copied later")
        Exec("INSERT INTO A_CfAlarmUpload VALUES (?, 'GP2', 2, 1)", ActionId)
        ' A folder where the local copy of the card file goes makes the copy fail on this trigger.
        Dim blocker As String = IO.Path.Combine(IO.Path.GetTempPath(), "T011_GP2_2.csv")
        IO.Directory.CreateDirectory(blocker)
        Dim a As ActionContent = Action()
        Try
            ' The failed copy makes this trigger return nonzero. Deleting the folder in Finally
            ' frees the path for the next trigger even if the assertion fails.
            Assert.NotEqual(0, a.WriteAction("", 0, Nothing, 0))
        Finally
            IO.Directory.Delete(blocker)
        End Try
        ' The next trigger copies the file and stores its single row once.
        Assert.Equal(0, a.WriteAction("", 0, Nothing, 0))
        a.DeleteAction()
        Dim r As List(Of Object()) = Stored()
        Assert.Single(r)
        Assert.Equal("Copied later", r(0)(3))
    End Sub

    ' Runs ParameterSheet while a timer hands the shown sheet to act.
    Private Shared Function Sheet(ByVal a As ActionContent, ByRef text As String, ByVal act As Action(Of frmProCfAlarm)) As Integer
        ' The timer polls every 300 ms while ParameterSheet blocks showing the sheet, and stops
        ' before calling act so act runs once. Text is passed as both input and result, so each
        ' call's saved text feeds the next.
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               Dim f As frmProCfAlarm = Application.OpenForms.OfType(Of frmProCfAlarm).FirstOrDefault()
                               If f IsNot Nothing AndAlso f.Visible Then t.Stop() : act(f)
                           End Sub
        t.Start()
        Sheet = a.ParameterSheet(text, text)
        t.Dispose()
    End Function

    <Fact>
    Public Sub TheSheetsTextAndSavedStationsBlocksAndSyncComeBack()
        Dim a As New ActionContent, text As String = "", seen As String = ""
        ' The first sheet sets connection time 7 and SQL timeout 45, checks GP2 with its second
        ' and third block nodes, and turns on sync. OK makes ParameterSheet return 1.
        Assert.Equal(1, Sheet(a, text, Sub(f)
                                           f.DbConnection.ConnectionTime = 7
                                           f.DbConnection.SQLTimeout = 45
                                           Dim n As TreeNode = f.treNodeList.Nodes("ProCfAlarmGP2")
                                           n.Checked = True : n.Nodes(1).Checked = True : n.Nodes(2).Checked = True
                                           f.chkSync.Checked = True
                                           f.cmdOK.PerformClick()
                                       End Sub))
        ' A new ActionContent opened with the saved text and then cancelled returns 2. It records
        ' what the sheet reloaded in seen.
        Assert.Equal(2, Sheet(New ActionContent, text, Sub(f)
                                                          With f.treNodeList.Nodes("ProCfAlarmGP2")
                                                              seen = String.Join(",", f.DbConnection.ServerName, f.DbConnection.ConnectionTime, f.DbConnection.SQLTimeout, .Checked, .Nodes(0).Checked, .Nodes(1).Checked, .Nodes(2).Checked, f.treNodeList.Nodes("ProCfAlarmGP1").Checked, f.chkSync.Checked)
                                                          End With
                                                          f.cmdCancel.PerformClick()
                                                      End Sub))
        ' Expected: the server kept, 7 and 45, GP2 checked with its first block node off and the
        ' other two on, GP1 unchecked, and sync on.
        Assert.Equal("(local)\SQLEXPRESS,7,45,True,False,True,True,False,True", seen)
    End Sub

    <Fact>
    Public Sub AFileWithoutExtensionOnTheCardDoesNotStopTheCollection()
        ' A README file with no extension sits beside the alarm file. The trigger still returns 0
        ' and stores exactly the one alarm.
        Card("GP3", "README", "notes")
        Card("GP3", "ZA00001.CSV", "h", "h", "h", "24/05/04,07:00:00,Fan stopped")
        Exec("INSERT INTO A_CfAlarmUpload VALUES (?, 'GP3', 1, 1)", ActionId)
        Dim a As ActionContent = Action()
        Assert.Equal(0, a.WriteAction("", 0, Nothing, 0))
        a.DeleteAction()
        Assert.Equal({"GP3", 1, New Date(2024, 5, 4, 7, 0, 0), "Fan stopped"}, Stored().Single())
    End Sub

End Class
