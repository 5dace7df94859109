Imports Xunit
Imports ProProcess

' The process data action as the runtime and its settings sheets run it, on a world and
' MESActionDB rows that the tests make.
Public Class ProProcessTests

    ''' <summary>
    ''' Being Shared, the world is built once for the class. xUnit makes a new instance for each
    ''' test, so each test gets its own ActionId (next line). Its A_ rows and the D_ tables named
    ''' after it therefore do not mix with those of other tests.
    ''' </summary>
    Private Shared ReadOnly World As String = MakeWorld()
    Private ReadOnly ActionId As String = Guid.NewGuid().ToString("N")

    ''' <summary>
    ''' Writes a temporary world. GP1 and GP2 each have machine PLC1, but GP2 is marked offline, and
    ''' the memory file seeds GP1.PLC1 words D100, D110, D120 and D121. It then sets PROEASY_WORLD
    ''' to that folder and registers the three tags used by the tests in T_TagName.
    ''' </summary>
    Private Shared Function MakeWorld() As String
        Dim w As String = IO.Path.Combine(IO.Path.GetTempPath(), "w008_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(w)
        IO.File.WriteAllText(IO.Path.Combine(w, "project.txt"), "station SERVER Pro-Server" & vbLf & "station GP1 GP" & vbLf & "machine GP1 PLC1 drivers/PLCDRV.dll" & vbLf & "station GP2 GP offline" & vbLf & "machine GP2 PLC1 drivers/PLCDRV.dll" & vbLf)
        IO.File.WriteAllText(IO.Path.Combine(w, "memory.txt"), "GP1.PLC1 D100 1500" & vbLf & "GP1.PLC1 D110 42" & vbLf & "GP1.PLC1 D120 0x4241" & vbLf & "GP1.PLC1 D121 0x4443" & vbLf)
        ' Set in the process environment, where the action and sheet code run later in this
        ' process can read it.
        Environment.SetEnvironmentVariable("PROEASY_WORLD", w)
        Dim d As modDbAccess = Db()
        ' Each pair is a tag name and its Type value as given. Deleting before inserting lets the
        ' setup run again when rows from an earlier run are still in T_TagName.
        For Each t As String() In {New String() {"P8Speed", "A"}, New String() {"P8Title", "S"}, New String() {"P8Count", "A"}}
            Exec(d, "DELETE FROM T_TagName WHERE TagName = ?", t(0))
            Exec(d, "INSERT INTO T_TagName (TagName, Description, Type) VALUES (?, ?, ?)", t(0), "Test " & t(0), t(1))
        Next
        d.DbClose()
        Return w
    End Function

    ''' <summary>
    ''' Links a tag to GP1.PLC1 at one device address for this test's ActionId. The count is stored
    ''' as given. Tests call it before Run, and between runs to add a tag to an action that has
    ''' already stored data.
    ''' </summary>
    Private Sub AddTag(ByVal tag As String, ByVal address As String, ByVal type As String, ByVal count As Integer)
        Dim d As modDbAccess = Db()
        Exec(d, "INSERT INTO A_ProcessTagDevice (ActionID, TagName, StationName, EquipmentName, DeviceAddress, DataType, Count) VALUES (?, ?, 'GP1', 'PLC1', ?, ?, ?)", ActionId, tag, address, type, count)
        d.DbClose()
    End Sub

    ''' <summary>
    ''' Builds the parameter string through the handle h and runs the action once. The connection
    ''' time 5 and timeout 30 are the ConnectionTime and SQLTimeout that Sheet gives the settings
    ''' sheets. InitAction must return 0 before WriteAction. Run returns WriteAction's code, so
    ''' tests can expect 0 or non-zero, and DeleteAction runs either way.
    ''' </summary>
    Private Function Run() As Integer
        Dim h As Integer = modProEasy.ToCSVStart()
        modProEasy.StrToCSV(h, "(local)\SQLEXPRESS") : modProEasy.ShortToCSV(h, 1) : modProEasy.StrToCSV(h, vbLf) : modProEasy.StrToCSV(h, vbLf)
        modProEasy.StrToCSV(h, "MESActionDB") : modProEasy.LongToCSV(h, 5) : modProEasy.ShortToCSV(h, 0) : modProEasy.StrToCSV(h, ActionId) : modProEasy.LongToCSV(h, 30)
        Dim p As String = ""
        ' p is filled through the ByRef argument with the finished string, which becomes the
        ' action's Parameter.
        modProEasy.ToCSVEnd(h, p)
        Dim a As New ActionContent
        a.Parameter = p
        Assert.Equal(0, a.InitAction(1, "T008"))
        Run = a.WriteAction("", 0, Nothing, 0)
        a.DeleteAction()
    End Function

    ''' <summary>
    ''' With no table given, reads this action's monthly table,
    ''' D_ProcessData_&lt;ActionId&gt;_&lt;yyyyMM&gt; for the current month. ORDER BY ID returns
    ''' rows in insert order. DBNull becomes the text NULL and each row is its fields joined by
    ''' commas, so two stored runs read as "NULL,1500" and "42,1500".
    ''' </summary>
    Private Function Rows(ByVal columns As String, Optional ByVal table As String = Nothing) As List(Of String)
        Dim d As modDbAccess = Db()
        Dim rs As ADODB.Recordset = Exec(d, "SELECT " & columns & " FROM " & If(table, "D_ProcessData_" & ActionId & "_" & Now.ToString("yyyyMM")) & " ORDER BY ID")
        Rows = New List(Of String)
        Do While Not rs.EOF
            Dim v As New List(Of String)
            For i As Integer = 0 To rs.Fields.Count - 1
                v.Add(If(IsDBNull(rs.Fields(i).Value), "NULL", CStr(rs.Fields(i).Value)))
            Next
            Rows.Add(String.Join(",", v))
            rs.MoveNext()
        Loop
        d.DbClose()
    End Function

    <Fact>
    Public Sub RunStoresOneRowWithTheNumericAndTheStringValueThenAddsTheColumnOfANewTag()
        Dim d As modDbAccess = Db()
        ' TableUnit 'M' with an empty TableName is the setup under which rows land in the monthly
        ' table that Rows reads by default.
        Exec(d, "INSERT INTO A_ProcessDataSampling (ActionID, TableUnit, TableName, Cache, CachePolling) VALUES (?, 'M', '', 0, 1000)", ActionId)
        d.DbClose()
        AddTag("P8Speed", "D100", "16Bit(Signed)", 1)
        AddTag("P8Title", "D120", "String", 4)
        Assert.Equal(0, Run())
        ' One run gives exactly one row, holding the value seeded at D100 and the four-word string
        ' tag starting at D120.
        Assert.Equal({"1500,ABCD"}, Rows("P8Speed, P8Title"))
        AddTag("P8Count", "D110", "16Bit(UnSigned)", 1)
        Assert.Equal(0, Run())
        ' After the second run, the first row has NULL for the new P8Count column and the second
        ' row has both values. The table is extended with the column, and the earlier rows are
        ' kept.
        Assert.Equal({"NULL,1500", "42,1500"}, Rows("P8Count, P8Speed"))
    End Sub

    <Fact>
    Public Sub ATagThatCannotBeReadLeavesItsColumnNullWhileTheOthersAreStored()
        Dim d As modDbAccess = Db()
        Exec(d, "INSERT INTO A_ProcessDataSampling (ActionID, TableUnit, TableName, Cache, CachePolling) VALUES (?, 'M', '', 0, 1000)", ActionId)
        d.DbClose()
        AddTag("P8Speed", "D100", "16Bit(Signed)", 1)
        AddTag("P8Count", "D110", "16Bit(UnSigned)", 1)
        Assert.Equal(0, Run())
        d = Db()
        ' Moving P8Count to the offline GP2 makes its read fail. Run then returns non-zero, but it
        ' still stores a row with P8Speed and NULL for P8Count.
        Exec(d, "UPDATE A_ProcessTagDevice SET StationName = 'GP2' WHERE ActionID = ? AND TagName = 'P8Count'", ActionId) ' GP2 is offline
        d.DbClose()
        Assert.NotEqual(0, Run())
        Assert.Equal({"1500,42", "1500,NULL"}, Rows("P8Speed, P8Count"))
    End Sub

    <Fact>
    Public Sub ANamedTableUnitStoresInTheNamedTable()
        Dim d As modDbAccess = Db()
        ' TableUnit 'S' with TableName P8_<ActionId> sends the row to that table instead of the
        ' monthly one, so Rows is given the name explicitly.
        Exec(d, "INSERT INTO A_ProcessDataSampling (ActionID, TableUnit, TableName, Cache, CachePolling) VALUES (?, 'S', ?, 1, 200)", ActionId, "P8_" & ActionId)
        d.DbClose()
        AddTag("P8Speed", "D100", "16Bit(Signed)", 1)
        Assert.Equal(0, Run())
        Assert.Equal({"1500"}, Rows("P8Speed", "P8_" & ActionId))
    End Sub

    ''' <summary>
    ''' Uses the same connection values as Run. TableUnit "S.P8Table" is saved as separate TableUnit
    ''' and TableName columns, which the first sheet test rejoins with a dot. Show runs the form's
    ''' Load before the test touches its controls.
    ''' </summary>
    Private Function Sheet() As frmTagSelectTable
        Dim f As New frmTagSelectTable With {.SQLServerName = "(local)\SQLEXPRESS", .Attestation = True, .DatabaseName = "MESActionDB", .ConnectionTime = 5, .ActionId = ActionId, .SQLTimeout = 30, .TableUnit = "S.P8Table"}
        f.Show()
        Return f
    End Function

    ' Clicks the button that opens the tag dialog while a timer fills the dialog, presses OK and
    ' closes it.
    Private Shared Sub Assign(ByVal button As Button, ByVal tag As String, ByVal type As SymbolIconLib.DataTypeTextBox.easyAppKind, ByVal symbol As String, ByVal count As Integer)
        ' The test relies on PerformClick not returning until frmTagAssign closes. The timer's
        ' tick therefore runs inside that dialog's message loop, fills it, and stops itself on the
        ' first tick that finds the dialog visible.
        Dim t As New Timer With {.Interval = 300}
        AddHandler t.Tick, Sub()
                               For Each n As Form In Application.OpenForms
                                   If TypeOf n Is frmTagAssign AndAlso n.Visible Then
                                       t.Stop()
                                       Dim a As frmTagAssign = CType(n, frmTagAssign)
                                       a.cmbTagName.Text = tag
                                       a.NodeListBox.NodeName = "GP1"
                                       a.MachineListBox.MachineName = "PLC1"
                                       a.DataTypeTextBox.DataType = type
                                       a.SymbolTreeBox.SymbolText = symbol
                                       a.NumericUpDown.Value = count
                                       a.cmdOK.PerformClick()
                                       ' If OK leaves the dialog open because the input was
                                       ' refused, Cancel closes it. The button click then returns
                                       ' and the test fails on its assertions instead of hanging.
                                       If a.Visible Then a.cmdCancel.PerformClick()
                                       Exit For
                                   End If
                               Next
                           End Sub
        t.Start()
        button.PerformClick()
        t.Dispose()
    End Sub

    <Fact>
    Public Sub TheTagTableSavesAddedTagsCacheAndTableNameAndShowsThemAgain()
        ' The first sheet adds P8Title, chooses device cache option 0 and a sample rate of 500,
        ' then saves. The second sheet must load all three back from the database.
        Using f As frmTagSelectTable = Sheet()
            Assign(f.cmdAdd, "P8Title", SymbolIconLib.DataTypeTextBox.easyAppKind.easyStr, "D120", 4)
            f.optDeviceCache(0).Checked = True
            f.NumUdSampleRate.Text = "500"
            f.cmdOK.PerformClick()
            Assert.True(f.SheetResult)
        End Using
        Using f As frmTagSelectTable = Sheet()
            ' Row 1, columns 1 to 4, hold the tag name, the station.machine.address, the type text
            ' and the count.
            Assert.Equal("P8Title|GP1.PLC1.D120|String|4", String.Join("|", Enumerable.Range(1, 4).Select(Function(c) f.grdTagAssignTable.TextMatrix(1, c))))
            Assert.True(f.optDeviceCache(0).Checked)
            Assert.Equal("500", f.NumUdSampleRate.Text)
        End Using
        Dim d As modDbAccess = Db()
        Dim rs As ADODB.Recordset = Exec(d, "SELECT TableUnit, TableName FROM A_ProcessDataSampling WHERE ActionID = ?", ActionId)
        Assert.Equal("S.P8Table", rs.Fields(0).Value & "." & rs.Fields(1).Value)
        d.DbClose()
    End Sub

    <Fact>
    Public Sub ModifyOnAnEmptyTagTableAddsTheTagAndKeepsTheHeader()
        Using f As frmTagSelectTable = Sheet()
            ' The header is captured first, so the test can show that Modify on an empty grid
            ' fills row 1 and leaves row 0 as it was.
            Dim header As String = f.grdTagAssignTable.TextMatrix(0, 1)
            Assign(f.cmdModify, "P8Speed", SymbolIconLib.DataTypeTextBox.easyAppKind.easySignedWord, "D100", 1)
            Assert.Equal(header, f.grdTagAssignTable.TextMatrix(0, 1))
            f.cmdOK.PerformClick()
            Assert.True(f.SheetResult)
        End Using
        Using f As frmTagSelectTable = Sheet()
            Assert.Equal("P8Speed|GP1.PLC1.D100", String.Join("|", Enumerable.Range(1, 2).Select(Function(c) f.grdTagAssignTable.TextMatrix(1, c))))
        End Using
    End Sub

    <Fact>
    Public Sub ANamedTableOnFirstSetupLeavesNextOffUntilTheConnectionTest()
        ' IsFirstSetup with a table name and named-table option 4 chosen. No connection test is
        ' run here, so Next must stay disabled.
        Using f As New frmProProcess With {.SQLServerName = "(local)\SQLEXPRESS", .Attestation = True, .DatabaseName = "MESActionDB", .ConnectionTime = 5, .ActionId = ActionId, .SQLTimeout = 30, .IsFirstSetup = True}
            f.Show()
            f.txtTableName.Text = "P8Table"
            f.optTableUnit(4).Checked = True
            Assert.False(f.cmdNext.Enabled)
        End Using
    End Sub

End Class
