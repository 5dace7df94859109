' Stand-in for the ActiveX MSFlexGrid control (AxMSFlexGridLib.AxMSFlexGrid, MSFlexGridLib
' constants): a drawn read-only grid of text cells with fixed header rows/columns, the members
' and the ClickEvent/DblClick/KeyPressEvent events the forms use. Widths and cell positions are
' in twips, as the ActiveX control has them.
Imports System.ComponentModel

Namespace MSFlexGridLib

    ''' <summary>
    ''' Only one alignment constant is defined; MSFlexGrid's enumeration runs from flexAlignLeftTop
    ''' (0) through flexAlignGeneral (9).
    ''' </summary>
    Public Enum AlignmentSettings
        flexAlignLeftCenter = 1
    End Enum

    ''' <summary>
    ''' flexSortNone (0) and the numeric, string and custom orders of MSFlexGrid are left out.
    ''' </summary>
    Public Enum FlexGridSortConstants
        flexSortGenericAscending = 1
        flexSortGenericDescending = 2
    End Enum

End Namespace

Namespace AxMSFlexGridLib

    Public Class DMSFlexGridEvents_KeyPressEvent
        Public keyAscii As Short

        Public Sub New(ByVal keyAscii As Short)
            Me.keyAscii = keyAscii
        End Sub
    End Class

    ' The grid itself, with the indexed members as properties (TextMatrix(r, c) = x);
    ' AxMSFlexGrid adds the get_/set_ forms that other callers use.
    Public Class FlexGridBase
        Inherits Control
        Implements ISupportInitialize

        Private Const DefaultWidth As Integer = 960
        Private Const AlignGeneral As Integer = 9
        Private ReadOnly m_Text As New List(Of String())
        Private ReadOnly m_Fore As New List(Of Color())
        Private ReadOnly m_Width As New List(Of Integer)
        Private ReadOnly m_Align As New List(Of Integer)
        Private m_Cols As Integer
        Private m_FixedRows As Integer = 1
        Private m_FixedCols As Integer = 1
        Private m_Row As Integer = 1
        Private m_Col As Integer = 1
        Private m_Top As Integer = 1
        Private m_Left As Integer = 1
        Private m_MouseRow As Integer
        Private m_MouseCol As Integer
        Private ReadOnly m_VScroll As New VScrollBar With {.Dock = DockStyle.Right, .Visible = False}
        Private ReadOnly m_HScroll As New HScrollBar With {.Dock = DockStyle.Bottom, .Visible = False}

        Public Event ClickEvent As EventHandler
        Public Event DblClick As EventHandler
        Public Event KeyPressEvent(ByVal sender As Object, ByVal e As DMSFlexGridEvents_KeyPressEvent)

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            Controls.Add(m_VScroll)
            Controls.Add(m_HScroll)
            AddHandler m_VScroll.ValueChanged, Sub() ScrollTo(m_FixedRows + m_VScroll.Value, m_Left)
            AddHandler m_HScroll.ValueChanged, Sub() ScrollTo(m_Top, m_FixedCols + m_HScroll.Value)
            Cols = 2
            Rows = 2
        End Sub

        ' The saved ActiveX state is accepted and not used.
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Property Rows As Integer
            Get
                Return m_Text.Count
            End Get
            Set(ByVal value As Integer)
                Do While m_Text.Count < value
                    m_Text.Add(New String(m_Cols - 1) {})
                    m_Fore.Add(New Color(m_Cols - 1) {})
                Loop
                If m_Text.Count > value Then
                    m_Text.RemoveRange(value, m_Text.Count - value)
                    m_Fore.RemoveRange(value, m_Fore.Count - value)
                End If
                Changed()
            End Set
        End Property

        Public Property Cols As Integer
            Get
                Return m_Cols
            End Get
            Set(ByVal value As Integer)
                m_Cols = value
                For i As Integer = 0 To m_Text.Count - 1
                    Dim t As String() = m_Text(i), f As Color() = m_Fore(i)
                    ReDim Preserve t(value - 1), f(value - 1)
                    m_Text(i) = t
                    m_Fore(i) = f
                Next
                Do While m_Width.Count < value
                    m_Width.Add(DefaultWidth)
                    m_Align.Add(AlignGeneral)
                Loop
                If m_Width.Count > value Then
                    m_Width.RemoveRange(value, m_Width.Count - value)
                    m_Align.RemoveRange(value, m_Align.Count - value)
                End If
                Changed()
            End Set
        End Property

        Public Property FixedRows As Integer
            Get
                Return m_FixedRows
            End Get
            Set(ByVal value As Integer)
                m_FixedRows = value
                Changed()
            End Set
        End Property

        Public Property FixedCols As Integer
            Get
                Return m_FixedCols
            End Get
            Set(ByVal value As Integer)
                m_FixedCols = value
                Changed()
            End Set
        End Property

        Public Property TextMatrix(ByVal Row As Integer, ByVal Col As Integer) As String
            Get
                Return If(m_Text(Row)(Col), "")
            End Get
            Set(ByVal value As String)
                m_Text(Row)(Col) = value
                Invalidate()
            End Set
        End Property

        Public Property ColWidth(ByVal Col As Integer) As Integer
            Get
                Return m_Width(Col)
            End Get
            Set(ByVal value As Integer)
                ' Col -1 is not handled and fails on the list index, whereas MSFlexGrid's
                ' ColWidth(-1) sets the width of every column.
                m_Width(Col) = value
                Changed()
            End Set
        End Property

        ' flexAlign* value: (horizontal left/center/right) * 3 + (vertical top/center/bottom),
        ' 9 = general (numbers right, text left). Col -1 sets every column.
        Public Property ColAlignment(ByVal Col As Integer) As Integer
            Get
                Return m_Align(Col)
            End Get
            Set(ByVal value As Integer)
                For i As Integer = 0 To m_Cols - 1
                    If Col = -1 OrElse Col = i Then m_Align(i) = value
                Next
                Invalidate()
            End Set
        End Property

        Public Property Row As Integer
            Get
                Return m_Row
            End Get
            Set(ByVal value As Integer)
                ' Any value is stored without a range check; MSFlexGrid raises an error when Row
                ' is set outside the grid.
                m_Row = value
                Invalidate()
            End Set
        End Property

        Public Property Col As Integer
            Get
                Return m_Col
            End Get
            Set(ByVal value As Integer)
                ' As with Row, no range check is made here, while MSFlexGrid rejects a column
                ' outside the grid.
                m_Col = value
                Invalidate()
            End Set
        End Property

        ' Colour of the text of the cell at Row, Col.
        Public Property CellForeColor As Color
            Get
                Return m_Fore(m_Row)(m_Col)
            End Get
            Set(ByVal value As Color)
                m_Fore(m_Row)(m_Col) = value
                Invalidate()
            End Set
        End Property

        ''' <summary>
        ''' Read-only here; in MSFlexGrid TopRow can also be set to scroll the grid.
        ''' </summary>
        Public ReadOnly Property TopRow As Integer
            Get
                Return m_Top
            End Get
        End Property

        ''' <summary>
        ''' Likewise read-only, though MSFlexGrid lets LeftCol be set to scroll horizontally.
        ''' </summary>
        Public ReadOnly Property LeftCol As Integer
            Get
                Return m_Left
            End Get
        End Property

        ' Row and column under the mouse at the last mouse event.
        Public ReadOnly Property MouseRow As Integer
            Get
                Return m_MouseRow
            End Get
        End Property

        Public ReadOnly Property MouseCol As Integer
            Get
                Return m_MouseCol
            End Get
        End Property

        ' Position of the cell at Row, Col inside the grid, in twips.
        Public ReadOnly Property CellLeft As Integer
            Get
                Return ColX(m_Col) * TwipsPerPixel(True)
            End Get
        End Property

        Public ReadOnly Property CellTop As Integer
            Get
                Return RowY(m_Row) * TwipsPerPixel(False)
            End Get
        End Property

        Public Sub RemoveItem(ByVal Index As Integer)
            m_Text.RemoveAt(Index)
            m_Fore.RemoveAt(Index)
            Changed()
        End Sub

        ' Empties every cell's text and colour; the grid keeps its size.
        Public Sub Clear()
            For i As Integer = 0 To m_Text.Count - 1
                m_Text(i) = New String(m_Cols - 1) {}
                m_Fore(i) = New Color(m_Cols - 1) {}
            Next
            Invalidate()
        End Sub

        ' Sorts the non-fixed rows by column Col; only the generic orders (1 ascending,
        ' 2 descending: numbers as numbers, other text as text) are done.
        Public WriteOnly Property Sort As Integer
            Set(ByVal value As Integer)
                If value <> 1 AndAlso value <> 2 OrElse m_Text.Count <= m_FixedRows Then Exit Property
                Dim c As Integer = m_Col
                Dim order As New List(Of Integer)
                ' Every non-fixed row is sorted on the single column Col; MSFlexGrid sorts only
                ' the selected rows from Row to RowSel, keyed on columns Col through ColSel.
                For i As Integer = m_FixedRows To m_Text.Count - 1
                    order.Add(i)
                Next
                order.Sort(Function(a, b)
                               Dim x As String = TextMatrix(a, c), y As String = TextMatrix(b, c)
                               Dim r As Integer = If(IsNumeric(x) AndAlso IsNumeric(y), CDbl(x).CompareTo(CDbl(y)), String.Compare(x, y, StringComparison.CurrentCulture))
                               If value = 2 Then r = -r
                               Return If(r <> 0, r, a.CompareTo(b))
                           End Function)
                Dim t As New List(Of String())(m_Text), f As New List(Of Color())(m_Fore)
                For i As Integer = 0 To order.Count - 1
                    m_Text(m_FixedRows + i) = t(order(i))
                    m_Fore(m_FixedRows + i) = f(order(i))
                Next
                Invalidate()
            End Set
        End Property

        Private Shared s_Tpp As Integer()

        ' Twips per screen pixel (15 at 96 dpi).
        Private Shared Function TwipsPerPixel(ByVal x As Boolean) As Integer
            If s_Tpp Is Nothing Then
                s_Tpp = {15, 15}
                Try
                    Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                        If g.DpiX > 0 AndAlso g.DpiY > 0 Then s_Tpp = {CInt(1440 / g.DpiX), CInt(1440 / g.DpiY)}
                    End Using
                Catch
                End Try
            End If
            Return s_Tpp(If(x, 0, 1))
        End Function

        Private Function W(ByVal c As Integer) As Integer
            Return m_Width(c) \ TwipsPerPixel(True)
        End Function

        Private ReadOnly Property RowHeight As Integer
            Get
                Return Math.Max(16, Font.Height + 3)
            End Get
        End Property

        ' Pixel position of a column or row as drawn now (fixed ones first, then from
        ' LeftCol/TopRow on).
        Private Function ColX(ByVal c As Integer) As Integer
            Dim x As Integer = 0
            For i As Integer = 0 To Math.Min(c, m_FixedCols) - 1
                x += W(i)
            Next
            If c < m_FixedCols Then Return x
            For i As Integer = m_Left To c - 1
                x += W(i)
            Next
            For i As Integer = c To m_Left - 1
                x -= W(i)
            Next
            Return x
        End Function

        Private Function RowY(ByVal r As Integer) As Integer
            If r < m_FixedRows Then Return r * RowHeight
            Return (m_FixedRows + r - m_Top) * RowHeight
        End Function

        ' After a change of size: keeps Row/Col and the scroll position inside the grid.
        Private Sub Changed()
            m_Row = Math.Min(m_Row, m_Text.Count - 1)
            If m_Row < m_FixedRows AndAlso m_Text.Count > m_FixedRows Then m_Row = m_FixedRows
            m_Col = Math.Min(m_Col, m_Cols - 1)
            If m_Col < m_FixedCols AndAlso m_Cols > m_FixedCols Then m_Col = m_FixedCols
            ScrollTo(m_Top, m_Left)
        End Sub

        Private Function VisibleRows() As Integer
            Return Math.Max(1, (ClientSize.Height - If(m_HScroll.Visible, m_HScroll.Height, 0)) \ RowHeight - m_FixedRows)
        End Function

        Private Sub ScrollTo(ByVal top As Integer, ByVal left As Integer)
            If m_Width.Count < m_Cols Then Exit Sub
            Dim n As Integer = m_Text.Count - m_FixedRows, fit As Integer = VisibleRows()
            m_Top = Math.Max(m_FixedRows, Math.Min(top, m_FixedRows + n - fit))
            Dim nc As Integer = m_Cols - m_FixedCols, total As Integer = 0
            For i As Integer = 0 To m_Cols - 1
                total += W(i)
            Next
            m_Left = Math.Max(m_FixedCols, Math.Min(left, m_Cols - 1))
            m_VScroll.Visible = n > fit
            If m_VScroll.Visible Then
                m_VScroll.Maximum = n - 1
                m_VScroll.LargeChange = fit
                m_VScroll.Value = m_Top - m_FixedRows
            End If
            m_HScroll.Visible = total > ClientSize.Width - If(m_VScroll.Visible, m_VScroll.Width, 0) AndAlso nc > 0
            If m_HScroll.Visible Then
                m_HScroll.Maximum = nc - 1
                m_HScroll.LargeChange = 1
                m_HScroll.Value = m_Left - m_FixedCols
            End If
            Invalidate()
        End Sub

        ' Rows and columns in drawing order.
        Private Function Shown(ByVal fixedCount As Integer, ByVal first As Integer, ByVal count As Integer) As List(Of Integer)
            Dim l As New List(Of Integer)
            For i As Integer = 0 To Math.Min(fixedCount, count) - 1
                l.Add(i)
            Next
            For i As Integer = Math.Max(first, fixedCount) To count - 1
                l.Add(i)
            Next
            Return l
        End Function

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics, h As Integer = RowHeight
            g.Clear(SystemColors.AppWorkspace)
            For Each r As Integer In Shown(m_FixedRows, m_Top, m_Text.Count)
                Dim y As Integer = RowY(r)
                If y > ClientSize.Height Then Exit For
                For Each c As Integer In Shown(m_FixedCols, m_Left, m_Cols)
                    Dim x As Integer = ColX(c), wd As Integer = W(c)
                    If x > ClientSize.Width Then Exit For
                    If wd <= 0 Then Continue For
                    Dim fixedCell As Boolean = r < m_FixedRows OrElse c < m_FixedCols
                    Dim current As Boolean = Not fixedCell AndAlso r = m_Row AndAlso c = m_Col
                    Dim rc As New Rectangle(x, y, wd, h)
                    Using b As New SolidBrush(If(fixedCell, SystemColors.Control, If(current, SystemColors.Highlight, SystemColors.Window)))
                        g.FillRectangle(b, rc)
                    End Using
                    g.DrawRectangle(If(fixedCell, SystemPens.ControlDark, SystemPens.ControlLight), x, y, wd - 1, h - 1)
                    Dim s As String = TextMatrix(r, c), a As Integer = m_Align(c)
                    If a = AlignGeneral Then a = If(IsNumeric(s), 7, 1)
                    Dim flags As TextFormatFlags = TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix Or
                        {TextFormatFlags.Left, TextFormatFlags.HorizontalCenter, TextFormatFlags.Right}(a \ 3 Mod 3) Or
                        {TextFormatFlags.Top, TextFormatFlags.VerticalCenter, TextFormatFlags.Bottom}(a Mod 3)
                    Dim fore As Color = m_Fore(r)(c)
                    If fore.IsEmpty Then fore = If(current, SystemColors.HighlightText, ForeColor)
                    TextRenderer.DrawText(g, s, Font, Rectangle.Inflate(rc, -2, 0), fore, flags)
                Next
            Next
        End Sub

        Protected Overrides Sub OnResize(ByVal e As EventArgs)
            MyBase.OnResize(e)
            ScrollTo(m_Top, m_Left)
        End Sub

        Private Sub HitTest(ByVal px As Integer, ByVal py As Integer)
            m_MouseRow = -1
            m_MouseCol = -1
            For Each r As Integer In Shown(m_FixedRows, m_Top, m_Text.Count)
                If py >= RowY(r) AndAlso py < RowY(r) + RowHeight Then m_MouseRow = r
            Next
            For Each c As Integer In Shown(m_FixedCols, m_Left, m_Cols)
                If px >= ColX(c) AndAlso px < ColX(c) + W(c) Then m_MouseCol = c
            Next
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            HitTest(e.X, e.Y)
            MyBase.OnMouseMove(e)
        End Sub

        ' A click on a data cell makes it the current cell.
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            Focus()
            HitTest(e.X, e.Y)
            If m_MouseRow >= m_FixedRows AndAlso m_MouseCol >= m_FixedCols Then
                m_Row = m_MouseRow
                m_Col = m_MouseCol
                Invalidate()
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            ScrollTo(m_Top - Math.Sign(e.Delta) * 3, m_Left)
            MyBase.OnMouseWheel(e)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            RaiseEvent ClickEvent(Me, e)
        End Sub

        Protected Overrides Sub OnDoubleClick(ByVal e As EventArgs)
            MyBase.OnDoubleClick(e)
            RaiseEvent DblClick(Me, e)
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Select Case keyData
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Enter
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ' Arrow keys move the current cell among the data cells and scroll it into view.
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            ' Only the four arrow keys are handled; MSFlexGrid also moves the current cell with
            ' Page Up, Page Down, Home and End.
            Dim r As Integer = m_Row, c As Integer = m_Col
            Select Case e.KeyCode
                Case Keys.Up : r -= 1
                Case Keys.Down : r += 1
                Case Keys.Left : c -= 1
                Case Keys.Right : c += 1
            End Select
            If r >= m_FixedRows AndAlso r < m_Text.Count AndAlso c >= m_FixedCols AndAlso c < m_Cols AndAlso (r <> m_Row OrElse c <> m_Col) Then
                m_Row = r
                m_Col = c
                ScrollTo(Math.Max(Math.Min(m_Top, r), r - VisibleRows() + 1), Math.Min(m_Left, c))
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            RaiseEvent KeyPressEvent(Me, New DMSFlexGridEvents_KeyPressEvent(CShort(AscW(e.KeyChar))))
        End Sub
    End Class

    ''' <summary>
    ''' Only these four get_/set_ forms exist; the wrapper generated for the ActiveX control also
    ''' has get_ColWidth, get_ColAlignment and the forms of its other indexed properties.
    ''' </summary>
    Public Class AxMSFlexGrid
        Inherits FlexGridBase

        Public Shadows Function get_TextMatrix(ByVal Row As Integer, ByVal Col As Integer) As String
            Return TextMatrix(Row, Col)
        End Function

        Public Shadows Sub set_TextMatrix(ByVal Row As Integer, ByVal Col As Integer, ByVal Value As String)
            TextMatrix(Row, Col) = Value
        End Sub

        Public Shadows Sub set_ColWidth(ByVal Col As Integer, ByVal Value As Integer)
            ColWidth(Col) = Value
        End Sub

        Public Shadows Sub set_ColAlignment(ByVal Col As Integer, ByVal Value As Integer)
            ColAlignment(Col) = Value
        End Sub
    End Class

End Namespace
