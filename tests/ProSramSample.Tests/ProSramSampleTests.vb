Imports System.IO
Imports System.Text.RegularExpressions
Imports ProSramSample
Imports Xunit

' The action as the host joins it: its settings sheet (driven by a timer), then a run, on a world
' with an AGP station (sampling groups 1-3), a GP station and an unreachable GP station.
Public Class ProSramSampleTests

    ''' <summary>
    ''' AGP1 gets sampling_1 to sampling_3, each with one row whose value is ten times the group
    ''' (10, 20, 30). GP1 gets one sampling.csv with two rows. GP9 is marked offline and has no
    ''' folder.
    ''' </summary>
    Shared Sub New()
        Dim w = Path.Combine(Path.GetTempPath(), "sram10_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(w, "sram", "AGP1"))
        Directory.CreateDirectory(Path.Combine(w, "sram", "GP1"))
        File.WriteAllText(Path.Combine(w, "project.txt"), "station AGP1 AGP ip=10.0.0.2 local=2" & vbLf & "station GP1 GP ip=10.0.0.1 local=1" & vbLf & "station GP9 GP ip=10.0.0.9 offline" & vbLf)
        For g = 1 To 3
            File.WriteAllText(Path.Combine(w, "sram", "AGP1", "sampling_" & g & ".csv"), "Date,Value1" & vbCrLf & "24/05/01," & g * 10 & vbCrLf)
        Next
        File.WriteAllText(Path.Combine(w, "sram", "GP1", "sampling.csv"), "Date,Value1" & vbCrLf & "24/05/01,1" & vbCrLf & "24/05/02,2" & vbCrLf)
        Environment.SetEnvironmentVariable("PROEASY_WORLD", w)
    End Sub

    ' Runs ParameterSheet; once the sheet shows, act works it (a sheet left open is then hidden).
    ' Message boxes it opens are closed and
    ' their captions added to shown.
    Private Shared Function Sheet(param As String, act As Action(Of frmProSramSample), ByRef result As Integer, Optional shown As List(Of String) = Nothing) As String
        Dim out As String = ""
        Dim t As New Timer With {.Interval = 300}, c As New Timer With {.Interval = 300}
        AddHandler c.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Visible AndAlso Not TypeOf f Is frmProSramSample Then shown?.Add(f.Text) : f.Close() : Exit Sub
                               Next
                           End Sub
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Visible AndAlso TypeOf f Is frmProSramSample Then t.Stop() : act(f) : f.Hide() : Exit Sub
                               Next
                           End Sub
        c.Start()
        t.Start()
        result = New ActionContent().ParameterSheet(param, out)
        c.Stop()
        Return out
    End Function

    Private Shared Sub Check(f As frmProSramSample, ParamArray keys() As String)
        For Each k In keys
            f.treNodeList.Nodes("ProSramSample" & k).Checked = True
        Next
    End Sub

    ''' <summary>
    ''' Runs the query on the local MESActionDB and returns each row as its fields joined by spaces,
    ''' for example "AGP1 1 10".
    ''' </summary>
    Private Shared Function Rows(sql As String) As List(Of String)
        Dim con As New ADODB.Connection, l As New List(Of String)
        con.Open("Provider=SQLOLEDB;Server=(local)\SQLEXPRESS;Trusted_Connection=Yes;Database=MESActionDB")
        Dim rs = con.Execute(sql)
        Do Until rs.EOF
            l.Add(String.Join(" ", Enumerable.Range(0, rs.Fields.Count).Select(Function(i) CStr(rs.Fields(i).Value))))
            rs.MoveNext()
        Loop
        con.Close()
        Return l
    End Function

    <Fact>
    Public Sub SettingsRoundTrip()
        Dim ret As Integer, seen As String = ""
        ' Saves AGP1 groups 01 and 03 plus GP1, table name SramRound with named-table option 4,
        ' and insertAsString. OK returns 1.
        Dim param = Sheet("", Sub(f)
                                  Check(f, "AGP1", "AGP1|01", "AGP1|03", "GP1")
                                  f.txtTableName.Text = "SramRound"
                                  f.Option2(4).Checked = True
                                  f.insertAsString.Checked = True
                                  f.cmdOK.PerformClick()
                              End Sub, ret)
        Assert.Equal(1, ret)
        ' Connect on the reopened sheet, left without OK, keeps what was saved.
        Sheet(param, Sub(f) CType(f.DbConnection.Controls("cmdConnection"), Button).PerformClick(), ret)
        Sheet(param, Sub(f)
                         seen = String.Join(",", {"AGP1", "AGP1|01", "AGP1|02", "AGP1|03", "GP1", "GP9"}.Select(Function(k) f.treNodeList.Nodes("ProSramSample" & k).Checked)) &
                                ";" & f.Option2(4).Checked & ";" & f.txtTableName.Text & ";" & f.insertAsString.Checked & ";" & f.treNodeList.Nodes("ProSramSampleAGP1").Child.Text & ";" & f.cmdOK.Enabled
                         f.cmdCancel.PerformClick()
                     End Sub, ret)
        Assert.Equal(2, ret)
        ' AGP1|02 and GP9 stay unchecked. Option 4, the name and insertAsString come back, AGP1's
        ' first child reads "Group1", and OK is enabled.
        Assert.Equal("True,True,False,True,True,False;True;SramRound;True;Group1;True", seen)
    End Sub

    <Fact>
    Public Sub RunStoresCheckedGroupsByMonthAndSkipsUnreachableStation()
        Dim ret As Integer
        Dim param = Sheet("", Sub(f)
                                  ' GP9 is checked even though it is offline, and option 1 is
                                  ' chosen, which stores into the monthly table built at the next
                                  ' lines.
                                  Check(f, "AGP1", "AGP1|01", "AGP1|03", "GP1", "GP9")
                                  f.Option2(1).Checked = True
                                  f.cmdOK.PerformClick()
                              End Sub, ret)
        Dim action As New ActionContent()
        action.Parameter = param
        Assert.Equal(0, action.InitAction(1, "Sram1"))
        ' The unreachable GP9 makes WriteAction return non-zero, yet the rows of the reachable
        ' stations are still stored.
        Assert.NotEqual(0, action.WriteAction("", 0, Nothing, 0))
        action.DeleteAction()
        Dim table = "D_SramSampling_" & Regex.Match(param, "[0-9A-Fa-f]{32}").Value & "_" & Now.ToString("yyyyMM")
        ' AGP1 stores groups 1 and 3 with values 10 and 30, and unchecked group 2 is absent. GP1's
        ' single file is stored as group 0 with both rows.
        Assert.Equal({"AGP1 1 10", "AGP1 3 30", "GP1 0 1", "GP1 0 2"}, Rows("SELECT StationName, `Group`, Value1 FROM " & table & " ORDER BY ID"))
    End Sub

    <Fact>
    Public Sub SpecifiedTableNameWithInvalidCharacterIsRefused()
        Dim ret As Integer, stayed As Boolean, shown As New List(Of String)
        ' A space in the table name is refused. After OK the sheet stays visible and exactly one
        ' message box is shown. Cancel then returns 2.
        Sheet("", Sub(f)
                      f.txtTableName.Text = "bad name"
                      f.Option2(4).Checked = True
                      f.cmdOK.PerformClick()
                      stayed = f.Visible
                      f.cmdCancel.PerformClick()
                  End Sub, ret, shown)
        Assert.True(stayed)
        Assert.Equal(2, ret)
        Assert.Single(shown)
    End Sub

End Class
