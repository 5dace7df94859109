Imports System.IO
Imports System.Text.RegularExpressions
Imports ProSramAlarm
Imports Xunit

' The action as the host joins it: its settings sheet (driven by a timer), then a run, on a world
' with a GP station holding SRAM alarm blocks 1-3 and an AGP station.
Public Class ProSramAlarmTests

    ''' <summary>
    ''' Builds the world once per class. The project has stations GP1 and AGP1, and GP1 has three
    ''' alarm files, each with a header and one message, "Alarm 1" to "Alarm 3", which the run test
    ''' expects back.
    ''' </summary>
    Shared Sub New()
        Dim w = Path.Combine(Path.GetTempPath(), "sram12_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(w, "sram", "GP1"))
        File.WriteAllText(Path.Combine(w, "project.txt"), "station GP1 GP ip=10.0.0.1 local=1" & vbLf & "station AGP1 AGP ip=10.0.0.2 local=2" & vbLf)
        For b = 1 To 3
            File.WriteAllText(Path.Combine(w, "sram", "GP1", "alarm" & b & ".csv"), "Date,Message" & vbCrLf & "24/05/01,Alarm " & b & vbCrLf)
        Next
        Environment.SetEnvironmentVariable("PROEASY_WORLD", w)
    End Sub

    ' Runs ParameterSheet; once the sheet shows, act works it (a sheet left open is then hidden).
    ' Message boxes are closed.
    Private Shared Function Sheet(param As String, act As Action(Of frmProSramAlarm), ByRef result As Integer) As String
        Dim out As String = ""
        Dim t As New Timer With {.Interval = 300}, c As New Timer With {.Interval = 300}
        AddHandler c.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Visible AndAlso Not TypeOf f Is frmProSramAlarm Then f.Close() : Exit Sub
                               Next
                           End Sub
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Visible AndAlso TypeOf f Is frmProSramAlarm Then t.Stop() : act(f) : f.Hide() : Exit Sub
                               Next
                           End Sub
        c.Start()
        t.Start()
        result = New ActionContent().ParameterSheet(param, out)
        c.Stop()
        Return out
    End Function

    ''' <summary>
    ''' Tree node keys are "ProSramAlarm" followed by a station name or by station|block.
    ''' </summary>
    Private Shared Function Node(f As frmProSramAlarm, k As String) As MSComctlLib.Node
        Return f.treNodeList.Nodes("ProSramAlarm" & k)
    End Function

    ''' <summary>
    ''' Checks the given nodes on a blank sheet and presses OK. It returns the parameter string and
    ''' ignores the return code.
    ''' </summary>
    Private Shared Function Settings(ParamArray keys() As String) As String
        Dim ret As Integer
        Return Sheet("", Sub(f)
                             For Each k In keys
                                 Node(f, k).Checked = True
                             Next
                             f.cmdOK.PerformClick()
                         End Sub, ret)
    End Function

    <Fact>
    Public Sub SettingsRoundTrip()
        Dim ret As Integer, seen As String = ""
        ' GP1|2 and AGP1|2 are left unchecked, so the reopened sheet must show them off.
        Dim param = Settings("GP1", "GP1|1", "GP1|3", "AGP1", "AGP1|8")
        Sheet(param, Sub(f)
                         seen = String.Join(",", {"GP1", "GP1|1", "GP1|2", "GP1|3", "AGP1", "AGP1|2", "AGP1|8"}.Select(Function(k) Node(f, k).Checked)) &
                                ";" & Node(f, "GP1|2").Text & ";" & Node(f, "GP1|3").Text & ";" & Node(f, "AGP1|2").Text
                         f.cmdCancel.PerformClick()
                     End Sub, ret)
        Assert.Equal(2, ret)
        ' Cancel returns 2. The reopened sheet shows GP1 block 2 as "History Block2", GP1 block 3
        ' as "Log Block3" and AGP1 block 2 as plain "Block2".
        Assert.Equal("True,True,False,True,True,False,True;History Block2;Log Block3;Block2", seen)
    End Sub

    <Fact>
    Public Sub RunStoresTheCheckedBlocksOnly()
        Dim param = Settings("GP1", "GP1|1", "GP1|3")
        Dim action As New ActionContent()
        action.Parameter = param
        Assert.Equal(0, action.InitAction(1, "Alarm1"))
        Assert.Equal(0, action.WriteAction("", 0, Nothing, 0))
        action.DeleteAction()
        Dim con As New ADODB.Connection, rows As New List(Of String)
        con.Open("Provider=SQLOLEDB;Server=(local)\SQLEXPRESS;Trusted_Connection=Yes;Database=MESActionDB")
        ' The table name ends in the 32-hex-digit id taken from the parameter string. Ordering by
        ' Block makes the expected list stable.
        Dim rs = con.Execute("SELECT StationName, Block, Message FROM D_SramAlarm_" & Regex.Match(param, "[0-9A-Fa-f]{32}").Value & " ORDER BY Block")
        Do Until rs.EOF
            rows.Add(rs.Fields(0).Value & " " & rs.Fields(1).Value & " " & rs.Fields(2).Value)
            rs.MoveNext()
        Loop
        con.Close()
        ' Block 2 was unchecked, so only the messages of blocks 1 and 3 are stored.
        Assert.Equal({"GP1 1 Alarm 1", "GP1 3 Alarm 3"}, rows)
    End Sub

End Class
