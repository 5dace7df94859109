''' <summary>
''' Example: 001's station/machine/symbol/type/count controls joined as 008's frmTagAssign joins them, and 002's
''' DBConnection panel. Needs PROEASY_WORLD (e.g. stubs/ProEasy/sample).
''' </summary>
Module Example
    Sub Main()
        ' Each picker is placed one row below the previous one, in the order the selection flows:
        ' station, machine, symbol, then data type and count on one row.
        Dim f As New Form With {.Text = "SymbolIconLib / DBConCtl example", .ClientSize = New Size(365, 420)}
        Dim NodeListBox As New SymbolIconLib.NodeListBox With {.Location = New Point(8, 8), .Size = New Size(313, 20)}
        Dim MachineListBox As New SymbolIconLib.MachineListBox With {.Location = New Point(8, 40), .Size = New Size(313, 20)}
        Dim SymbolTreeBox As New SymbolIconLib.SymbolTreeBox With {.Location = New Point(8, 72), .Size = New Size(313, 20)}
        Dim DataTypeTextBox As New SymbolIconLib.DataTypeTextBox With {.Location = New Point(8, 104), .Size = New Size(125, 20)}
        Dim NumericUpDown As New SymbolIconLib.NumericUpDown With {.Location = New Point(150, 104), .Size = New Size(55, 19)}
        Dim lblResult As New Label With {.Location = New Point(8, 132), .Size = New Size(320, 20)}
        Dim DBConnection As New DBConCtl.DBConnection With {.Location = New Point(8, 160)}
        f.Controls.AddRange(New Control() {NodeListBox, MachineListBox, SymbolTreeBox, DataTypeTextBox, NumericUpDown, lblResult, DBConnection})
        ' The pickers are chained by handing each control the one before it: the machine list gets
        ' the station list here, and the symbol tree gets the machine list, data-type box and
        ' count box below.
        MachineListBox.NodeControl = NodeListBox
        With SymbolTreeBox
            ' ArrayStyle for both groups and symbols means the symbol text carries no element
            ' index. In ElementStyle, a symbol with index 2 would read "sym[2]"; in ArrayStyle it
            ' reads just "sym". GroupStyle is used for group entries and SymbolStyle for all other
            ' entries.
            .GroupStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle
            .SymbolStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle
            .EnableGroup = False
            .EnableGroupArraySymbol = True
            .SelectFirstSymbol = False
            .MachineListControl = MachineListBox
            ' The tree and the data-type box are both set to modeless, so their picker dialogs
            ' open the same way.
            .DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModelessMode
            .DataTypeTextControl = DataTypeTextBox
            .NumericUpDownControl = NumericUpDown
        End With
        DataTypeTextBox.DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModelessMode
        DataTypeTextBox.SupportLevel = SymbolIconLib.DataTypeTextBox.SupportLevelType.SupportLevelTagImport
        ' On an accepted symbol the label shows its text, data type and count together, for
        ' example "Accepted: sheet.sym Word x1".
        AddHandler SymbolTreeBox.AfterSymbolSelect, Sub() lblResult.Text = "Accepted: " & SymbolTreeBox.SymbolText & " " & SymbolTreeBox.DataType.ToString() & " x" & SymbolTreeBox.DataCount
        AddHandler SymbolTreeBox.InputSymbolError, Sub() lblResult.Text = "Refused: " & SymbolTreeBox.SymbolText
        ' An intResult of 0 counts as a successful connection; any other value is shown as the
        ' failure code.
        AddHandler DBConnection.ConnectionClick, Sub(sender, e) lblResult.Text = "Connect: " & If(e.intResult = 0, "succeeded", "failed (" & e.intResult & ")")
        ' Init is deferred to the form's Load event, so it runs after every control has been added
        ' and linked.
        AddHandler f.Load, Sub() NodeListBox.Init()
        ' Blocks until the form is closed.
        Application.Run(f)
    End Sub
End Module
