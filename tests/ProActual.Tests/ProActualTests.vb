Imports Xunit
Imports ProActual

' The production result action as the runtime and its settings sheets run it, on a world and
' MESActionDB rows that the tests make.
Public Class ProActualTests

    ''' <summary>
    ''' Shared, so the world folder is made once per test class and PROEASY_WORLD is set before any
    ''' test starts an action.
    ''' </summary>
    Private Shared ReadOnly World As String = MakeWorld()
    ''' <summary>
    ''' Each test instance gets a fresh action id, so its rows and its per-action data table do not
    ''' collide. The two tag names take the first 8 hex characters of the id with a P or Q in front.
    ''' </summary>
    Private ReadOnly ActionId As String = Guid.NewGuid().ToString("N")
    Private ReadOnly Tag1 As String = "P" & ActionId.Substring(0, 8)
    Private ReadOnly Tag2 As String = "Q" & ActionId.Substring(0, 8)

    Private Shared Function MakeWorld() As String
        Dim w As String = IO.Path.Combine(IO.Path.GetTempPath(), "w009_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(w)
        ' GP1 is online and GP9 is marked offline, each with a PLC1. Line1 is a sheet on GP1.PLC1,
        ' and Good is the symbol at D100. The memory file seeds D100 with 150 and D101 with 40,
        ' the values the run test expects to read.
        IO.File.WriteAllText(IO.Path.Combine(w, "project.txt"), "station GP1 GP" & vbLf & "station GP9 GP offline" & vbLf & "machine GP1 PLC1 drivers/PLCDRV.dll" & vbLf & "machine GP9 PLC1 drivers/PLCDRV.dll" & vbLf & "sheet GP1.PLC1 Line1 local" & vbLf & "symbol Good D100 SignedWord 1" & vbLf)
        IO.File.WriteAllText(IO.Path.Combine(w, "memory.txt"), "GP1.PLC1 D100 150" & vbLf & "GP1.PLC1 D101 40" & vbLf)
        Environment.SetEnvironmentVariable("PROEASY_WORLD", w)
        Return w
    End Function

    ''' <summary>
    ''' Opens a new connection per call and binds values to the "?" placeholders by position. It
    ''' returns the first field of the first row, or Nothing when there is no recordset, it is
    ''' closed or it has no rows, and then closes the connection.
    ''' </summary>
    Private Shared Function Exec(ByVal sql As String, ParamArray values() As Object) As Object
        Dim d As modDbAccess = Db(), cmd As New ADODB.Command
        cmd.ActiveConnection = d.Con
        cmd.CommandText = sql
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters(i).Value = values(i)
        Next
        Dim rs As ADODB.Recordset = cmd.Execute()
        Exec = If(rs Is Nothing OrElse rs.State = 0 OrElse rs.EOF, Nothing, rs.Fields(0).Value)
        d.DbClose()
    End Function

    Private Sub MakeTags(ByVal cache As Boolean)
        ' Tag1 gets a plan of 200 and Tag2 none. Tag1 reads signed D100 and Tag2 unsigned D101 on
        ' GP1.PLC1. The sampling row selects daily tables and the given cache flag.
        Exec("INSERT INTO T_TagName (TagName, Description, Type) VALUES (?, 'Good parts', 'A'), (?, 'Rejects', 'A')", Tag1, Tag2)
        Exec("INSERT INTO T_TagPlan (TagName, PlanValue) VALUES (?, 200)", Tag1)
        Exec("INSERT INTO A_ActualTagDevice (ActionID, TagName, StationName, EquipmentName, DeviceAddress, DataType, Count) VALUES (?, ?, 'GP1', 'PLC1', 'D100', '16Bit(Signed)', 1), (?, ?, 'GP1', 'PLC1', 'D101', '16Bit(UnSigned)', 1)", ActionId, Tag1, ActionId, Tag2)
        Exec("INSERT INTO A_ActualDataSampling (ActionID, TableUnit, TableName, Cache, CachePolling) VALUES (?, 'D', '', ?, 100)", ActionId, cache)
    End Sub

    Private Function Run(Optional ByVal database As String = "MESActionDB") As Integer
        ' Builds the parameter text from the server, flag 1, two line-feed fields, the database,
        ' connection time 5, a 0, the action id and SQL timeout 30. Run returns WriteAction's code
        ' and always calls DeleteAction afterwards.
        Dim h As Integer = modProEasy.ToCSVStart()
        modProEasy.StrToCSV(h, "(local)\SQLEXPRESS") : modProEasy.ShortToCSV(h, 1) : modProEasy.StrToCSV(h, vbLf) : modProEasy.StrToCSV(h, vbLf)
        modProEasy.StrToCSV(h, database) : modProEasy.LongToCSV(h, 5) : modProEasy.ShortToCSV(h, 0) : modProEasy.StrToCSV(h, ActionId) : modProEasy.LongToCSV(h, 30)
        Dim p As String = ""
        modProEasy.ToCSVEnd(h, p)
        Dim a As New ActionContent
        a.Parameter = p
        a.InitAction(1, "T009")
        Run = a.WriteAction("", 0, Nothing, 0)
        a.DeleteAction()
    End Function

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub ARunStoresOneRowWithEachTagsValuePlanAndAchievement(ByVal cache As Boolean)
        MakeTags(cache)
        Assert.Equal(0, Run())
        ' The data table is named per action and per day, using today's date formatted as
        ' yyyyMMdd.
        Dim t As String = "D_ActualData_" & ActionId & "_" & Now.ToString("yyyyMMdd")
        Assert.Equal(1L, Exec("SELECT COUNT(*) FROM " & t))
        ' Tag1 reads 150 with plan 200, so achievement is 150 / 200 = 75 percent. Tag2 has no
        ' plan, so its plan and achievement columns are NULL and show as '-'.
        Assert.Equal("150|200|75|40|-|-", Exec("SELECT CONCAT_WS('|', " & Tag1 & ", " & Tag1 & "_plan, " & Tag1 & "_achieve, " & Tag2 & ", COALESCE(" & Tag2 & "_plan, '-'), COALESCE(" & Tag2 & "_achieve, '-')) FROM " & t))
    End Sub

    <Fact>
    Public Sub AnUnreadableDeviceStillLetsTheOtherTagsBeStored()
        MakeTags(False)
        ' Moving Tag2 to the offline GP9 makes its read fail and WriteAction returns nonzero.
        ' Tag1's 150 is still stored.
        Exec("UPDATE A_ActualTagDevice SET StationName = 'GP9' WHERE TagName = ?", Tag2)
        Assert.NotEqual(0, Run())
        Assert.Equal("150", CStr(Exec("SELECT " & Tag1 & " FROM D_ActualData_" & ActionId & "_" & Now.ToString("yyyyMMdd"))))
    End Sub

    <Fact>
    Public Sub AValuePastItsLimitWritesTheDeviceListValueBack()
        MakeTags(False)
        Exec("INSERT INTO T_DeviceList (StationName, EquipmentName, DeviceAddress, DataType, Count, Value) VALUES ('GP1', 'PLC1', 'D500', '16Bit(Signed)', 1, '77')")
        ' The inner Exec supplies the new device list ID. Tag1's 150 is above its upper limit of
        ' 100, so the run writes the listed value 77 to GP1.PLC1 D500, and the world's memory file
        ' records it.
        Exec("INSERT INTO T_TagLimit (TagName, LowerLimit, UpperLimit, DeviceListId) VALUES (?, 0, 100, ?)", Tag1, Exec("SELECT MAX(ID) FROM T_DeviceList"))
        Assert.Equal(0, Run())
        Assert.Contains("GP1.PLC1 D500 77", IO.File.ReadAllLines(IO.Path.Combine(World, "memory.txt")))
    End Sub

    <Fact>
    Public Sub AFailedInitMakesWriteActionRefuse()
        ' With a wrong database InitAction fails, and WriteAction returns this code instead of
        ' collecting.
        Assert.Equal(&HC0B00635, Run("NoSuchDatabase"))
    End Sub

    Private Function Sheet() As frmTagSelectTable
        ' Opens the tag table sheet for this action with the monthly table unit.
        Dim f As New frmTagSelectTable With {.SQLServerName = "(local)\SQLEXPRESS", .Attestation = True, .DatabaseName = "MESActionDB", .ConnectionTime = 5, .ActionId = ActionId, .SQLTimeout = 30, .TableUnit = "M"}
        f.Show()
        Return f
    End Function

    <Fact>
    Public Sub TheSettingsSaveTagsCacheAndUnitAndShowThemAgain()
        Exec("INSERT INTO T_TagName (TagName, Description, Type) VALUES (?, 'Good parts', 'A')", Tag1)
        Using f As frmTagSelectTable = Sheet()
            ' cmdAdd shows frmTagAssign and blocks, so a timer finds the dialog. The timer stops
            ' itself first so the fill-in runs once, then sets tag, station, machine and symbol
            ' and presses OK, then Cancel.
            Dim t As New Timer With {.Interval = 300}
            AddHandler t.Tick, Sub()
                                   For Each n As Form In Application.OpenForms
                                       If TypeOf n Is frmTagAssign AndAlso n.Visible Then
                                           t.Stop()
                                           Dim a As frmTagAssign = CType(n, frmTagAssign)
                                           a.cmbTagName.Text = Tag1
                                           a.NodeListBox.NodeName = "GP1"
                                           a.MachineListBox.MachineName = "PLC1"
                                           a.SymbolTreeBox.SymbolText = "Line1.Good"
                                           a.cmdOK.PerformClick()
                                           a.cmdCancel.PerformClick()
                                           Exit For
                                       End If
                                   Next
                               End Sub
            t.Start()
            f.cmdAdd.PerformClick()
            t.Dispose()
            ' Chooses cache option 0 and a sampling rate of 500 before OK saves everything.
            f.optDeviceCache(0).Checked = True
            f.NumUdSampleRate.Text = "500"
            f.cmdOK.PerformClick()
            Assert.True(f.SheetResult)
        End Using
        Using f As frmTagSelectTable = Sheet()
            ' A second sheet reloads from the database. Row 1, columns 1 to 5, hold the tag, the
            ' full device path, the data type text, the count and the description.
            Assert.Equal(Tag1 & "|GP1.PLC1.Line1.Good|16 bit signed|1|Good parts", String.Join("|", Enumerable.Range(1, 5).Select(Function(c) f.grdTagAssignTable.TextMatrix(1, c))))
            Assert.True(f.optDeviceCache(0).Checked)
            Assert.Equal("500", f.NumUdSampleRate.Text)
        End Using
        ' frmProActual for the same action shows table unit option 1 checked, after the sheet
        ' saved with TableUnit "M".
        Using f As New frmProActual With {.SQLServerName = "(local)\SQLEXPRESS", .Attestation = True, .DatabaseName = "MESActionDB", .ConnectionTime = 5, .ActionId = ActionId, .SQLTimeout = 30}
            f.Show()
            Assert.True(f._optTableUnit_1.Checked)
        End Using
    End Sub

End Class
