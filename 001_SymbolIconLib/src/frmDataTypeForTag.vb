' Shows twenty labels, each tagged with one easyAppKind value, lets the user pick one by click or
' with the arrow keys, and hands the choice back through the OnSetDataType event.
' ShowDialog_Renamed clears highlights, tags the labels, lights the caller's current type through
' the DataType setter and fills the captions before showing the form modally or modelessly. The
' cursor lives in m_keyV (column 0 to 4) and m_keyH (row 0 to 3, or -1 for the Cancel bar
' _Label1_12). Arrow keys move it, and setDataTypeLabel turns the new cell into a clsDataType via
' LabelOkikae and feeds it back through the setter, which lights the label and rewrites the
' cursor. Enter or a click raises OnSetDataType with m_DataType and closes the form; Escape closes
' without raising it.
Option Strict Off
Option Explicit On
Friend Class frmDataTypeForTag
	Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Passed as the first argument of every AppError call in this form; the second argument names
    ''' the method that failed.
    ''' </summary>
    Private Const DF_FncName As String = "frmDataTypeForTag"

    ''' <summary>
    ''' Raised just before the form closes, by Enter or by a label click. Handlers get the object
    ''' held in m_DataType, which is the caller's own object until an arrow key replaces it.
    ''' </summary>
    Public Event OnSetDataType(ByRef selectDataType As clsDataType)

    '****************************************************
    '   メンバー変数
    '****************************************************
    Private m_DataType As clsDataType
    ''' <summary>
    ''' Keeps pointing at the caller's object after arrow keys swap m_DataType for new instances, so
    ''' a click on _Label1_12 can still copy the opening type from it.
    ''' </summary>
    Private m_OldDataType As clsDataType
    ''' <summary>
    ''' Cursor column as LabelOkikae lays it out: column 0 is _Label1_13 to 15, column 1 is
    ''' _Label1_0, 3, 6, 9, column 2 is _Label1_1, 4, 7, 10, column 3 is _Label1_2, 5, 8, 11 and
    ''' column 4 is _Label1_16 to 19. A value of -1 together with m_keyH = -1 means no label matches
    ''' the current type.
    ''' </summary>
    Private m_keyV As Integer ''左|右|下|上
    ''' <summary>
    ''' Cursor row 0 to 3 within the column. Up from row 0 reaches -1, the Cancel bar, while m_keyV
    ''' keeps its column.
    ''' </summary>
    Private m_keyH As Integer

    Private m_KeyScroll1(4) As Integer
    Private m_KeyScroll2(4) As Integer
    Private m_KeyScroll3(5) As Integer

    ''' <summary>
    ''' Colours are held as OLE integers and turned back with FromOle wherever a label is painted.
    ''' The default is the system Control colour, so unselected labels blend with the form.
    ''' </summary>
    Private ReadOnly DF_DEFAULTBGCOLOR As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)
    ''' <summary>
    ''' Background of the single highlighted label.
    ''' </summary>
    Private ReadOnly DF_SELECTBGCOLOR As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.InactiveCaption)

    Public Sub ShowDialog_Renamed(ByRef owner_Renamed As Object, ByRef selectDataType As clsDataType, ByRef cDlgModal As clsDlgModalMode)
        '***************************************************
        '   プロパティ設定
        '***************************************************
        On Error GoTo ErrorHandle
        ' Clears any highlight first, because the setter paints its own label without clearing the
        ' others.
        InitLabel()
        ' Tags must be in place before any key press, since LabelOkikae and the Cancel-bar branch
        ' of setDataTypeLabel read them back.
        SetLabel_AppKind()
        ' Both fields hold the caller's object itself, not a copy, so a click changes
        ' selectDataType directly until a key moves to another type.
        m_DataType = selectDataType
        m_OldDataType = selectDataType

        ' Goes through the setter rather than the field, so it lights the matching label and
        ' places the cursor. For example, easyHexWord lights _Label1_6 and sets column 1, row 2. A
        ' type the setter does not list leaves both cursor fields at -1 and nothing lit. A Nothing
        ' selectDataType fails inside the setter's own handler and leaves m_DataType Nothing, so
        ' Enter then does nothing.
        DataType = m_DataType

        Call SetCaption()
        ' Modeless mode shows the form subclassed and returns at once. ShowDialog blocks until the
        ' form closes, so the choice has already been delivered through OnSetDataType when it
        ' returns.
        If cDlgModal.DlgModal = DataTypeTextBox.DlgModalType.DlgModelessMode Then
            BeginSubClass(Me)   '<<<デバッグ時はコメントにしておくこと
            Me.Show()
        Else
            Me.ShowDialog()
        End If

        Exit Sub

' An error before Show or ShowDialog skips them, so the form is not shown; the error is reported
' under the name ShowDialog.
ErrorHandle:
        If Err.Number <> 0 Then
            AppError(DF_FncName, "ShowDialog", Err.Number, Err.Description, Err.Source)
        End If
    End Sub

    ''' <summary>
    ''' Fills the captions from resources, numbered down each column: str103 to str106 go to
    ''' _Label1_0, 3, 6 and 9 (column 1), str107 to str110 to column 2, and str111 to str114 to
    ''' column 3. Column 0 takes str117 to str119, and column 4 takes str121 to str124. Each caption
    ''' gets one leading space except the bar's.
    ''' </summary>
    Private Sub SetCaption()

        Me._Label1_0.Text = Space(1) + My.Resources.str103
        Me._Label1_1.Text = Space(1) + My.Resources.str107
        Me._Label1_2.Text = Space(1) + My.Resources.str111
        Me._Label1_3.Text = Space(1) + My.Resources.str104
        Me._Label1_4.Text = Space(1) + My.Resources.str108
        Me._Label1_5.Text = Space(1) + My.Resources.str112
        Me._Label1_6.Text = Space(1) + My.Resources.str105
        Me._Label1_7.Text = Space(1) + My.Resources.str109
        Me._Label1_8.Text = Space(1) + My.Resources.str113
        Me._Label1_9.Text = Space(1) + My.Resources.str106
        Me._Label1_10.Text = Space(1) + My.Resources.str110
        Me._Label1_11.Text = Space(1) + My.Resources.str114
        ' The Cancel bar's caption is used as is, without the leading space of the grid labels.
        Me._Label1_12.Text = My.Resources.str115
        Me._Label1_13.Text = Space(1) + My.Resources.str117
        Me._Label1_14.Text = Space(1) + My.Resources.str118
        Me._Label1_15.Text = Space(1) + My.Resources.str119
        Me._Label1_16.Text = Space(1) + My.Resources.str121
        Me._Label1_17.Text = Space(1) + My.Resources.str122
        Me._Label1_18.Text = Space(1) + My.Resources.str123
        Me._Label1_19.Text = Space(1) + My.Resources.str124


    End Sub

    ''' <summary>
    ''' Resets all twenty labels to the default colour. Each path that lights a label runs this
    ''' first, so only one label stays highlighted.
    ''' </summary>
    Private Sub InitLabel()
        Me._Label1_0.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_1.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_2.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_3.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_4.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_5.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_6.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_7.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_8.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_9.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_10.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_11.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_12.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_13.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_14.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_15.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_16.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_17.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_18.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_19.BackColor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)

    End Sub

    ''' <summary>
    ''' Stores each label's easyAppKind value in its Tag, assigning every label once in index order.
    ''' LabelOkikae and the Cancel-bar branch read these Tags, while Label1_Click writes its own
    ''' fixed values, which match these for every label except _Label1_12.
    ''' </summary>
    Private Sub SetLabel_AppKind()

        Dim i As Integer

        For i = 0 To 19
            Select Case i
                Case 0
                    Me._Label1_0.Tag = DataTypeTextBox.easyAppKind.easySignedWord
                Case 1
                    Me._Label1_1.Tag = DataTypeTextBox.easyAppKind.easySignedDWord
                Case 2
                    Me._Label1_2.Tag = DataTypeTextBox.easyAppKind.easyBit
                Case 3
                    Me._Label1_3.Tag = DataTypeTextBox.easyAppKind.easyUnsignedWord
                Case 4
                    Me._Label1_4.Tag = DataTypeTextBox.easyAppKind.easyUnsignedDWord
                Case 5
                    Me._Label1_5.Tag = DataTypeTextBox.easyAppKind.easyFloat
                Case 6
                    Me._Label1_6.Tag = DataTypeTextBox.easyAppKind.easyHexWord
                Case 7
                    Me._Label1_7.Tag = DataTypeTextBox.easyAppKind.easyHexDWord
                Case 8
                    Me._Label1_8.Tag = DataTypeTextBox.easyAppKind.easyReal
                Case 9
                    Me._Label1_9.Tag = DataTypeTextBox.easyAppKind.easyBCDWord
                Case 10
                    Me._Label1_10.Tag = DataTypeTextBox.easyAppKind.easyBCDDWord
                Case 11
                    Me._Label1_11.Tag = DataTypeTextBox.easyAppKind.easyStr
                Case 12
                    ' The Cancel bar carries easySignedWord, the same value as _Label1_0. The
                    ' setter maps that value to _Label1_0, never to the bar.
                    Me._Label1_12.Tag = DataTypeTextBox.easyAppKind.easySignedWord
                Case 13
                    Me._Label1_13.Tag = DataTypeTextBox.easyAppKind.easySignedByte
                Case 14
                    Me._Label1_14.Tag = DataTypeTextBox.easyAppKind.easyUnsignedByte
                Case 15
                    Me._Label1_15.Tag = DataTypeTextBox.easyAppKind.easyHexByte
                Case 16
                    Me._Label1_16.Tag = DataTypeTextBox.easyAppKind.easyTIME
                Case 17
                    Me._Label1_17.Tag = DataTypeTextBox.easyAppKind.easyTIME_OF_DAY
                Case 18
                    Me._Label1_18.Tag = DataTypeTextBox.easyAppKind.easyDATE
                Case 19
                    Me._Label1_19.Tag = DataTypeTextBox.easyAppKind.easyDATE_AND_TIME
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Enter delivers m_DataType and closes, Escape closes without raising OnSetDataType, and each
    ''' arrow moves the cursor and then calls setDataTypeLabel to repaint and rebuild the selection.
    ''' From the no-selection state (-1, -1), any arrow jumps to column 1, row 0, which is
    ''' _Label1_0.
    ''' </summary>
    Private Sub frmDataTypeForTag_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)

        ' Runtime errors in this handler are reported under Form_KeyDown instead of propagating.
        On Error GoTo ErrorHandle
        Select Case KeyCode
            Case Keys.Enter
                ' With no selection, Enter does nothing and the form stays open.
                If DataType Is Nothing Then
                    Exit Sub
                End If

                ' After an arrow key this is a new clsDataType, not the caller's selectDataType,
                ' so the choice reaches the caller only through the event argument.
                RaiseEvent OnSetDataType(m_DataType)
                Me.Close()

            Case Keys.Escape
                ' Escape raises nothing. Arrow keys only ever build new objects, so selectDataType
                ' is left as it was passed in.
                Me.Close()

            Case Keys.Left
                If (m_keyV = -1 And m_keyH = -1) Then
                    m_keyV = 1
                    m_keyH = 0
                ElseIf m_keyH = -1 Then
                    Exit Sub
                ElseIf m_keyV = 1 And m_keyH = 3 Then
                    ''処理なし
                Else
                    ' Column 1, row 3 stays put because column 0 has no row 3 and LabelOkikae
                    ' would return Nothing there. Otherwise Left moves one column and stops at
                    ' column 0; for example, (2, 1) becomes (1, 1), which is _Label1_3.
                    If (m_keyV > 0) Then
                        m_keyV = m_keyV - 1
                    End If
                End If
                setDataTypeLabel()

            Case Keys.Right
                If (m_keyV = -1 And m_keyH = -1) Then
                    m_keyV = 1
                    m_keyH = 0
                ElseIf m_keyH = -1 Then
                    Exit Sub
                ElseIf m_keyV = 3 And m_keyH = 3 Then
                    ''処理なし
                Else
                    ' Right stops at column 4 and leaves column 3, row 3 where it is. For example,
                    ' (1, 2) becomes (2, 2), which is _Label1_7 with easyHexDWord.
                    If (m_keyV < 4) Then
                        m_keyV = m_keyV + 1
                    End If
                End If
                setDataTypeLabel()
            Case Keys.Up
                If (m_keyV = -1 And m_keyH = -1) Then
                    m_keyV = 1
                    m_keyH = 0
                ElseIf m_keyH >= 0 Then
                    ' Up from row 0 goes to -1, the Cancel bar; at -1 the test fails and the
                    ' cursor stays. The column is unchanged, so Down from the bar returns to row 0
                    ' of the same column, for example from (4, -1) to (4, 0), easyTIME.
                    m_keyH = m_keyH - 1
                End If
                setDataTypeLabel()
            Case Keys.Down
                If (m_keyV = -1 And m_keyH = -1) Then
                    m_keyV = 1
                    m_keyH = 0
                ElseIf ((m_keyV = 0 Or m_keyV = 4) And m_keyH = 2) Then
                    ''処理なし
                Else
                    ' Down stops at row 3, and in columns 0 and 4 it stops at row 2. The row only
                    ' grows by one, so Down from the bar always lands on row 0.
                    If (m_keyH < 3) Then
                        m_keyH = m_keyH + 1
                    End If
                End If
                setDataTypeLabel()
        End Select

        Exit Sub

ErrorHandle:
        If Err.Number <> 0 Then
            AppError(DF_FncName, "Form_KeyDown", Err.Number, Err.Description, Err.Source)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the selection after an arrow key. It clears all highlights, then builds a fresh
    ''' clsDataType for the cell, so keyboard moves never change the caller's object. With m_keyV
    ''' outside 0 to 4 no case matches, every label is left unlit and m_DataType keeps its old
    ''' value.
    ''' </summary>
    Private Sub setDataTypeLabel()
        Dim tempDataType As clsDataType

        Call InitLabel()
        tempDataType = New clsDataType

        ' Every column is handled the same way. A real row goes through the DataType setter with a
        ' new clsDataType, which highlights that label and sets m_keyV and m_keyH again. Row -1
        ' highlights the Cancel bar and swaps in a new clsDataType holding its Tag,
        ' easySignedWord, leaving the cursor where it is.
        Select Case m_keyV
            Case 0
                If (m_keyH <> -1) Then
                    ' Going through the setter lets it paint the label. It also rewrites m_keyV
                    ' and m_keyH from the value, and each grid cell's Tag maps back to that same
                    ' cell. For example, (3, 1) yields easyFloat, and the setter puts the cursor
                    ' back at (3, 1).
                    tempDataType.DataType = LabelOkikae(m_keyV, m_keyH)
                    DataType = tempDataType
                Else
                    ' The setter is bypassed for the bar because it would map the Tag,
                    ' easySignedWord, to _Label1_0 and move the cursor to (1, 0).
                    Me._Label1_12.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    tempDataType.DataType = Me._Label1_12.Tag
                    m_DataType = tempDataType
                End If
            Case 1
                If (m_keyH <> -1) Then
                    tempDataType.DataType = LabelOkikae(m_keyV, m_keyH)
                    DataType = tempDataType
                Else
                    Me._Label1_12.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    tempDataType.DataType = Me._Label1_12.Tag
                    m_DataType = tempDataType
                End If
            Case 2
                If (m_keyH <> -1) Then
                    tempDataType.DataType = LabelOkikae(m_keyV, m_keyH)
                    DataType = tempDataType
                Else
                    Me._Label1_12.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    tempDataType.DataType = Me._Label1_12.Tag
                    m_DataType = tempDataType
                End If
            Case 3
                If (m_keyH <> -1) Then
                    tempDataType.DataType = LabelOkikae(m_keyV, m_keyH)
                    DataType = tempDataType
                Else
                    Me._Label1_12.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    tempDataType.DataType = Me._Label1_12.Tag
                    m_DataType = tempDataType
                End If
            Case 4
                If (m_keyH <> -1) Then
                    tempDataType.DataType = LabelOkikae(m_keyV, m_keyH)
                    DataType = tempDataType
                Else
                    Me._Label1_12.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    tempDataType.DataType = Me._Label1_12.Tag
                    m_DataType = tempDataType
                End If
        End Select
        tempDataType = Nothing
    End Sub

    ''' <summary>
    ''' Maps a cursor cell to the Tag of its label. Column 0 rows 0 to 2 are _Label1_13 to 15,
    ''' columns 1 to 3 read their labels in steps of three, and column 4 is _Label1_16 to 19. Any
    ''' other pair, including column 0 row 3 and row -1, returns Nothing. For example, (2, 3) gives
    ''' the Tag of _Label1_10, easyBCDDWord.
    ''' </summary>
    Private Function LabelOkikae(ByVal intKeyV As Integer, ByVal intKeyH As Integer) As Object

        Dim buf As Object
        buf = Nothing

        If intKeyV = 0 Then
            If intKeyH = 0 Then
                buf = Me._Label1_13.Tag
            ElseIf intKeyH = 1 Then
                buf = Me._Label1_14.Tag
            ElseIf intKeyH = 2 Then
                buf = Me._Label1_15.Tag
            Else
                ''処理なし
            End If
        ElseIf intKeyV = 1 Then
            If intKeyH = 0 Then
                buf = Me._Label1_0.Tag
            ElseIf intKeyH = 1 Then
                buf = Me._Label1_3.Tag
            ElseIf intKeyH = 2 Then
                buf = Me._Label1_6.Tag
            ElseIf intKeyH = 3 Then
                buf = Me._Label1_9.Tag
            Else
                ''処理なし
            End If
        ElseIf intKeyV = 2 Then
            If intKeyH = 0 Then
                buf = Me._Label1_1.Tag
            ElseIf intKeyH = 1 Then
                buf = Me._Label1_4.Tag
            ElseIf intKeyH = 2 Then
                buf = Me._Label1_7.Tag
            ElseIf intKeyH = 3 Then
                buf = Me._Label1_10.Tag
            Else
                ''処理なし
            End If
        ElseIf intKeyV = 3 Then
            If intKeyH = 0 Then
                buf = Me._Label1_2.Tag
            ElseIf intKeyH = 1 Then
                buf = Me._Label1_5.Tag
            ElseIf intKeyH = 2 Then
                buf = Me._Label1_8.Tag
            ElseIf intKeyH = 3 Then
                buf = Me._Label1_11.Tag
            Else
                ''処理なし
            End If
        ElseIf intKeyV = 4 Then
            If intKeyH = 0 Then
                buf = Me._Label1_16.Tag
            ElseIf intKeyH = 1 Then
                buf = Me._Label1_17.Tag
            ElseIf intKeyH = 2 Then
                buf = Me._Label1_18.Tag
            ElseIf intKeyH = 3 Then
                buf = Me._Label1_19.Tag
            Else
                ''処理なし
            End If
        End If


        Return buf

    End Function

    ''' <summary>
    ''' Runs on every close in both display modes; EndSubClass pairs with the BeginSubClass call
    ''' made in modeless mode.
    ''' </summary>
    Private Sub frmDataTypeForTag_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        EndSubClass(Me)

        ' By now OnSetDataType has already been raised if Enter or a click closed the form. After
        ' this, the DataType property reads Nothing.
        m_DataType = Nothing
    End Sub

    ''' <summary>
    ''' One handler serves all twenty labels, told apart by the sender's Name, which is read
    ''' late-bound under Option Strict Off. It writes the chosen value into the object held in
    ''' m_DataType rather than a new one, so before any arrow key it changes the caller's
    ''' selectDataType itself.
    ''' </summary>
    Private Sub Label1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Label1_0.Click, _Label1_1.Click, _Label1_2.Click, _Label1_3.Click, _Label1_4.Click, _Label1_5.Click, _Label1_6.Click, _Label1_7.Click, _Label1_8.Click, _Label1_9.Click, _Label1_10.Click, _Label1_11.Click, _Label1_12.Click, _Label1_13.Click, _Label1_14.Click, _Label1_15.Click, _Label1_16.Click, _Label1_17.Click, _Label1_18.Click, _Label1_19.Click
        Dim Index As String = eventSender.Name.ToString()

        On Error GoTo ErrorHandle

        ' Every label, the Cancel bar included, reports a type and closes the form; _Label1_12
        ' reports the type the dialog was opened with.
        Select Case Index

            Case "_Label1_0"
                ' These values are written out here rather than read from the Tags.
                m_DataType.DataType = DataTypeTextBox.easyAppKind.easySignedWord
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_1"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easySignedDWord
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_2"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyBit
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_3"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyUnsignedWord
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_4"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyUnsignedDWord
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_5"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyFloat
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_6"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyHexWord
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_7"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyHexDWord
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_8"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyReal
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_9"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyBCDWord
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_10"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyBCDDWord
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_11"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyStr
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_12"

                ' Before any arrow key, m_DataType and m_OldDataType are the same object, so this
                ' leaves the value unchanged. After an arrow key, it copies the opening type into
                ' the new object.
                m_DataType.DataType = m_OldDataType.DataType
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_13"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easySignedByte
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_14"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyUnsignedByte
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_15"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyHexByte
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_16"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyTIME
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_17"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyTIME_OF_DAY
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_18"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyDATE
                RaiseEvent OnSetDataType(m_DataType)

            Case "_Label1_19"

                m_DataType.DataType = DataTypeTextBox.easyAppKind.easyDATE_AND_TIME
                RaiseEvent OnSetDataType(m_DataType)

        End Select
        ' Reached after every case. An error inside the Select jumps to the handler and skips this
        ' close, so the form stays open.
        Me.Close()
        Exit Sub

ErrorHandle:
        If Err.Number <> 0 Then
            AppError(DF_FncName, "Label1_Click", Err.Number, Err.Description, Err.Source)
        End If
    End Sub
    '****************************************************
    '   プロパティ
    '****************************************************

    Public Property DataType() As clsDataType
        Get
            ' Returns the current selection. After an arrow key this is the object built by
            ' setDataTypeLabel; after the form closes it is Nothing.
            Return m_DataType
        End Get
        Set(ByVal Value As clsDataType)
            ' Setting stores the object, lights its label and moves the cursor to that label's
            ' cell. It does not clear other highlights except in the no-match case, so callers run
            ' InitLabel first.
            On Error GoTo ErrorHandle
            ' The object is stored before Value.DataType is read, so a Nothing Value still ends up
            ' in m_DataType before the failed read reaches the handler.
            m_DataType = Value

            ' Each case is the inverse of LabelOkikae. For example, easyFloat lights _Label1_5 and
            ' sets column 3, row 1, and LabelOkikae(3, 1) returns that label's Tag.
            Select Case Value.DataType
                Case DataTypeTextBox.easyAppKind.easyBit
                    Me._Label1_2.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 3
                    m_keyH = 0
                Case DataTypeTextBox.easyAppKind.easySignedWord
                    Me._Label1_0.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 1
                    m_keyH = 0
                Case DataTypeTextBox.easyAppKind.easyUnsignedWord
                    Me._Label1_3.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 1
                    m_keyH = 1
                Case DataTypeTextBox.easyAppKind.easyHexWord
                    Me._Label1_6.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 1
                    m_keyH = 2
                Case DataTypeTextBox.easyAppKind.easyBCDWord
                    Me._Label1_9.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 1
                    m_keyH = 3
                Case DataTypeTextBox.easyAppKind.easySignedDWord
                    Me._Label1_1.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 2
                    m_keyH = 0
                Case DataTypeTextBox.easyAppKind.easyUnsignedDWord
                    Me._Label1_4.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 2
                    m_keyH = 1
                Case DataTypeTextBox.easyAppKind.easyHexDWord
                    Me._Label1_7.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 2
                    m_keyH = 2
                Case DataTypeTextBox.easyAppKind.easyBCDDWord
                    Me._Label1_10.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 2
                    m_keyH = 3
                Case DataTypeTextBox.easyAppKind.easyFloat
                    Me._Label1_5.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 3
                    m_keyH = 1
                Case DataTypeTextBox.easyAppKind.easyReal
                    Me._Label1_8.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 3
                    m_keyH = 2
                Case DataTypeTextBox.easyAppKind.easyStr
                    Me._Label1_11.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 3
                    m_keyH = 3
                Case DataTypeTextBox.easyAppKind.easySignedByte
                    Me._Label1_13.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 0
                    m_keyH = 0
                Case DataTypeTextBox.easyAppKind.easyUnsignedByte
                    Me._Label1_14.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 0
                    m_keyH = 1
                Case DataTypeTextBox.easyAppKind.easyHexByte
                    Me._Label1_15.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 0
                    m_keyH = 2
                Case DataTypeTextBox.easyAppKind.easyTIME
                    Me._Label1_16.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 4
                    m_keyH = 0
                Case DataTypeTextBox.easyAppKind.easyTIME_OF_DAY
                    Me._Label1_17.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 4
                    m_keyH = 1
                Case DataTypeTextBox.easyAppKind.easyDATE
                    Me._Label1_18.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 4
                    m_keyH = 2
                Case DataTypeTextBox.easyAppKind.easyDATE_AND_TIME
                    Me._Label1_19.BackColor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    m_keyV = 4
                    m_keyH = 3
                Case Else
                    ''要素キャンセル
                    InitLabel()
                    ' Both fields at -1 mark no selection. KeyDown tests this pair first and jumps
                    ' to (1, 0) on any arrow.
                    m_keyV = -1
                    m_keyH = -1
            End Select
            Exit Property

ErrorHandle:
            ' Reported under the name DataType; the cursor fields keep whatever values they had
            ' before the failure.
            If Err.Number <> 0 Then
                AppError(DF_FncName, "DataType", Err.Number, Err.Description, Err.Source)
            End If
        End Set
    End Property
End Class
