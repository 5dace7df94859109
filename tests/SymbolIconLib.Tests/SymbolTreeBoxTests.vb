Imports System.Reflection
Imports Xunit

' The picker controls joined as 008's frmTagAssign joins them, on a world of two stations the test writes.
Public Class SymbolTreeBoxTests

    ''' <summary>
    ''' The folder name uses the process id, so every test in one run shares it. ST1.PLC1 has local
    ''' sheet Line1 with Speed, Counts and group Motor, whose members are Current and Running. ST1
    ''' also has global sheet Common with Recipe, and ST2 has machine PLCA.
    ''' </summary>
    Shared Sub New()
        Dim world As String = IO.Path.Combine(IO.Path.GetTempPath(), "w001_" & Process.GetCurrentProcess().Id)
        IO.Directory.CreateDirectory(world)
        IO.File.WriteAllText(IO.Path.Combine(world, "project.txt"), String.Join(vbLf, {
            "station ST1 GP ip=192.168.0.21 local=1", "station ST2 AGP ip=192.168.0.22 local=2",
            "machine ST1 PLC1 drivers/PLC.dll", "machine ST2 PLCA drivers/PLC.dll",
            "sheet ST1.PLC1 Line1 local", "symbol Speed D100 SignedWord 1 ""Line speed""",
            "symbol Counts D110 UnsignedWord 4 ""Counts""", "symbol Motor D200 Group 1 ""Motor""",
            "member Current D200 Float 1 ""Current""", "member Running M10 Bit 1 ""Running""",
            "sheet ST1 Common global", "symbol Recipe D300 SignedDWord 10 ""Recipe"""}) & vbLf)
        Environment.SetEnvironmentVariable("PROEASY_WORLD", world)
    End Sub

    ''' <summary>
    ''' xUnit creates an instance for each test, so each test wires a fresh host form and fresh
    ''' controls. refused counts InputSymbolError events.
    ''' </summary>
    Private ReadOnly host As New Form
    Private ReadOnly node As New NodeListBox, machine As New MachineListBox, box As New SymbolTreeBox
    Private ReadOnly dtype As New DataTypeTextBox, count As New NumericUpDown
    Private refused As Integer

    ' The box is modeless, as in 008's frmTagAssign, so the click returns with the tree open and the
    ' pick arrives when the tree closes.
    Private Shared Sub WaitForPick()
        Dim limit As Date = Now.AddSeconds(10)
        Do While Application.OpenForms.OfType(Of frmSymbol).Any() AndAlso Now < limit
            Application.DoEvents()
        Loop
    End Sub

    ''' <summary>
    ''' Links machine to node and box to machine, dtype and count, then selects the station. The
    ''' first test shows that choosing a station also sets the machine to that station's machine.
    ''' </summary>
    Private Sub Open(ByVal station As String)
        host.Controls.AddRange(New Control() {node, machine, box, dtype, count})
        host.Show()
        machine.NodeControl = node
        box.GroupStyle = SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle
        box.SymbolStyle = SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle
        box.MachineListControl = machine
        box.DataTypeTextControl = dtype
        box.NumericUpDownControl = count
        AddHandler box.InputSymbolError, Sub() refused += 1
        node.Init()
        node.NodeName = station
    End Sub

    <Fact>
    Public Sub ASymbolOfTheMachineValidatesAndSetsTheLinkedTypeAndCount()
        Open("ST2")
        Assert.Equal("PLCA", machine.MachineName)
        ' Switching to ST1 changes the machine from PLCA to PLC1, the only machine of each
        ' station.
        node.NodeName = "ST1"
        Assert.Equal("PLC1", machine.MachineName)
        ' Line1.Counts resolves through the world's symbol line. Its address, UnsignedWord type
        ' and count of 4 are pushed into the box and the linked controls.
        box.SymbolText = "Line1.Counts"
        Assert.True(box.SymbolCheckResult)
        Assert.Equal(DataTypeTextBox.easyAppKind.easyUnsignedWord, dtype.DataType)
        Assert.Equal(4, CInt(count.Value))
        Assert.Equal("D110", box.DeviceAddress)
        host.Close()
    End Sub

    <Fact>
    Public Sub AnUnknownSymbolFailsValidation()
        Open("ST1")
        box.SymbolText = "Line1.NoSuchSymbol"
        Assert.False(box.SymbolCheckResult)
        Assert.True(refused > 0)
        host.Close()
    End Sub

    <Fact>
    Public Sub ADeviceAddressIsAcceptedForItsType()
        Open("ST1")
        ' The type is set first, so the plain address D500 is checked against signed DWord. The
        ' box reports a device address and mirrors that type.
        dtype.DataType = DataTypeTextBox.easyAppKind.easySignedDWord
        box.SymbolText = "D500"
        Assert.True(box.SymbolCheckResult)
        Assert.Equal(SymbolTreeBox.DevType.DevAddr, box.DevAddrType)
        Assert.Equal(DataTypeTextBox.easyAppKind.easySignedDWord, box.DataType)
        host.Close()
    End Sub

    <Fact>
    Public Sub TheSymbolTreeListsTheSheetsAndMembersAndAPickFillsTheBox()
        Open("ST1")
        Dim shown As New List(Of String)
        ' Once frmSymbol is open, the tick records every node text depth first and selects Speed
        ' under the last root, Local:Line1. It then invokes the private tvSymbol_KeyDown with
        ' Return through reflection, the same path a key press takes.
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Dim dlg As frmSymbol = Application.OpenForms.OfType(Of frmSymbol).FirstOrDefault()
                               If dlg Is Nothing Then Exit Sub
                               t.Stop()
                               Dim walk As Action(Of TreeNodeCollection) = Nothing
                               walk = Sub(nodes)
                                          For Each n As TreeNode In nodes
                                              shown.Add(n.Text)
                                              walk(n.Nodes)
                                          Next
                                      End Sub
                               walk(dlg.tvSymbol.Nodes)
                               dlg.tvSymbol.SelectedNode = dlg.tvSymbol.Nodes.Cast(Of TreeNode).Last().Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Speed")
                               GetType(frmSymbol).GetMethod("tvSymbol_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, {dlg.tvSymbol, New KeyEventArgs(Keys.Return)})
                           End Sub
        box.SymbolText = "Line1.Counts"
        t.Start()
        box.cmdSymbol.PerformClick()
        WaitForPick()
        ' The global sheet is listed before the local one. Line1's symbols come out as Counts,
        ' Motor, Speed although Speed is declared first, and Motor's members nest under Motor.
        Assert.Equal({"Global:Common", "Recipe", "Local:Line1", "Counts", "Motor", "Current", "Running", "Speed"}, shown)
        Assert.Equal("Line1.Speed", box.SymbolText)
        Assert.True(box.SymbolCheckResult)
        Assert.Equal(DataTypeTextBox.easyAppKind.easySignedWord, dtype.DataType)
        Assert.Equal(DataTypeTextBox.easyAppKind.easySignedWord, box.DataType)
        Assert.Equal(1, box.DataCount)
        host.Close()
    End Sub

    <Fact>
    Public Sub AnArraySymbolPickedInTheTreeIsAcceptedAndTheTreeOpensOnTheCurrentSymbol()
        Open("ST1")
        Dim opened As String = Nothing
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Dim dlg As frmSymbol = Application.OpenForms.OfType(Of frmSymbol).FirstOrDefault()
                               If dlg Is Nothing Then Exit Sub
                               t.Stop()
                               opened = dlg.tvSymbol.SelectedNode.Text
                               ' Node keys are "TV_" followed by station.machine.sheet.symbol.
                               ' Find searches every level of the tree.
                               dlg.tvSymbol.SelectedNode = dlg.tvSymbol.Nodes.Find("TV_ST1.PLC1.Line1.Counts", True)(0)
                               GetType(frmSymbol).GetMethod("tvSymbol_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dlg, {dlg.tvSymbol, New KeyEventArgs(Keys.Return)})
                           End Sub
        box.SymbolText = "Line1.Motor.Current"
        t.Start()
        box.cmdSymbol.PerformClick()
        WaitForPick()
        ' The tree opened with the box's current symbol, the member Line1.Motor.Current, already
        ' selected.
        Assert.Equal("Current", opened)
        Assert.Equal("Line1.Counts", box.SymbolText)
        Assert.True(box.SymbolCheckResult)
        Assert.Equal(DataTypeTextBox.easyAppKind.easyUnsignedWord, box.DataType)
        Assert.Equal(4, box.DataCount)
        host.Close()
    End Sub

End Class
