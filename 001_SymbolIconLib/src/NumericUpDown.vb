' A COM-visible user control that wraps an inner NumericUpDown1, placed inside picContainer, and
' exposes Value, Increment, Max, Min and Enabled as Integer and Boolean properties. Each property
' reads from or writes to the inner control and raises its own change event. Values set through
' the Value property or SetValue are clamped to the inner range before assignment. Typed text is
' filtered through a scratch TextBox, clamped by SizeCheckValue, and reported through ValueChanged
' only when it differs from the value captured at the last KeyDown. Every guarded member sends
' errors to AppError with this class name and the member name.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
''' <summary>
''' ComClass takes the three GUID constants below, so the COM identity that registered clients see
''' depends on them staying unchanged.
''' </summary>
<Microsoft.VisualBasic.ComClass(NumericUpDown.ClassId, NumericUpDown.InterfaceId, NumericUpDown.EventsId)> Public Class NumericUpDown

#Region "COM GUID"
    Public Const ClassId As String = "8DDC9203-EC2B-4772-BBD3-D7DD965708E6"
    Public Const InterfaceId As String = "FEF4FEE6-6C02-4474-B2F7-A0AB0D763D18"
    Public Const EventsId As String = "FE68FEB0-89E8-4164-8ADB-5A1CDAF18924"
#End Region

    'UPGRADE_NOTE: イベント ValueChange はクラス NumericUpDown に移動されました。クラス NumericUpDown の新しいインスタンスを作成してイベントを呼び出すことができます。
    Public Event ValueChange() 'UPGRADE_ISSUE: イベントの引数などが異なっているため、新しい実装を使用できない可能性があるため、ValueChange イベントを変換できません。'1111170
    'UPGRADE_NOTE: イベント IncrementChange はクラス NumericUpDown に移動されました。クラス NumericUpDown の新しいインスタンスを作成してイベントを呼び出すことができます。
    Public Event IncrementChange()
    'UPGRADE_NOTE: イベント EnabledChange はクラス NumericUpDown に移動されました。クラス NumericUpDown の新しいインスタンスを作成してイベントを呼び出すことができます。
    Public Event EnabledChange()
    'UPGRADE_NOTE: イベント MaxChange はクラス NumericUpDown に移動されました。クラス NumericUpDown の新しいインスタンスを作成してイベントを呼び出すことができます。
    Public Event MaxChange()
    'UPGRADE_NOTE: イベント MinChange はクラス NumericUpDown に移動されました。クラス NumericUpDown の新しいインスタンスを作成してイベントを呼び出すことができます。
    Public Event MinChange()

    ''' <summary>
    ''' Text_Default_Color and Text_Disable_Color are set before InitializeComponent, because the
    ''' Enabled setter reads them to pick the inner control's background.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        Text_Default_Color = System.Drawing.SystemColors.Window
        Text_Disable_Color = System.Drawing.SystemColors.GrayText

        ' この呼び出しは、by Windows フォーム Designer で必要です。
        InitializeComponent()
    End Sub

#Region "1．変数宣言 "
    ''' <summary>
    ''' Passed as the first argument of every AppError call, so error reports name this class.
    ''' </summary>
    Const DF_FncName As String = "NumericUpDown"
    ''' <summary>
    ''' Raised only from the text-change path, with Nothing as its EventArgs, unlike the
    ''' parameterless change events above.
    ''' </summary>
    Public Event ValueChanged(ByVal Sender As System.Object, ByVal e As System.EventArgs)
    Private m_ChgMaxMin As Boolean     ' Max Min の変更フラグ
    Private m_bSetValue As Boolean     ' 属性として Value変更 

    Private m_udButtonChange As Boolean  ' スピンボタンによる変更
    Private m_bTxtChange As Boolean  ' テキストによる変更 
    ''' <summary>
    ''' Holds the inner Value as a string, captured on KeyDown; the text-change handler compares its
    ''' clamped result against it.
    ''' </summary>
    Private m_txtNumeric As String     ' テキストデータ
#End Region

    '----------------------------------------
    '　デフォルト値
    '----------------------------------------
    Const m_def_Enabled As Boolean = True
    ''' <summary>
    ''' Default for m_Value in both InitProperties and the property bag, paired with the Max default
    ''' of 10 and the Min default of 0 there.
    ''' </summary>
    Const m_def_Value As Short = 1

    '----------------------------------------
    '　プロパティ変数
    '----------------------------------------
    Dim m_Enabled As Boolean
    ''' <summary>
    ''' m_Value and m_Enabled move only between the property bag and InitProperties; the value and
    ''' Enabled properties read the inner control and the base control instead.
    ''' </summary>
    Dim m_Value As Integer
    Dim Text_Default_Color As System.Drawing.Color
    Dim Text_Disable_Color As System.Drawing.Color

#Region "２．プロパティ定義領域 "
    '----------------------------------------
    '　プロパティ宣言
    '----------------------------------------

    '　使用、未使用プロパティ(コントロール)
    Public ReadOnly Property ControlObject() As NumericUpDown
        Get
            ' On error, control jumps to ErrHnd and AppError; Exit Property keeps the normal path
            ' from falling into the handler, the same pattern used throughout.
            On Error GoTo ErrHnd
            ControlObject = Me

            Exit Property
ErrHnd:
            AppError(DF_FncName, "ControlObject", Err.Number, Err.Description, Err.Source)
        End Get
    End Property

    '　使用、未使用変更
    Public Shadows Property Enabled() As Boolean
        Get
            On Error GoTo ErrHnd
            Enabled = MyBase.Enabled
            Exit Property
ErrHnd:
            AppError(DF_FncName, "Enabled", Err.Number, Err.Description, Err.Source)
        End Get
        Set(ByVal value As Boolean)
            On Error GoTo ErrHnd
            Dim cntl As System.Windows.Forms.Control


            MyBase.Enabled() = value
            ' IIf picks the Win32 form of one colour and FromOle turns it back into a Color, so
            ' the background is the window colour when the control is enabled and the grey-text
            ' colour when it is disabled.
            Me.NumericUpDown1.BackColor = System.Drawing.ColorTranslator.FromOle(IIf(value, System.Drawing.ColorTranslator.ToWin32(Text_Default_Color), System.Drawing.ColorTranslator.ToWin32(Text_Disable_Color)))

            ' EnabledChange is raised after the base and the background have changed but before
            ' the loop below updates each child.
            RaiseEvent EnabledChange()

            '----- 中のコントロールも全て Enable にする -----'
            For Each cntl In Me.Controls
                cntl.Enabled = value
            Next

            Exit Property
ErrHnd:
            AppError(DF_FncName, "Enabled", Err.Number, Err.Description, Err.Source)
        End Set
    End Property


    '　値
    ' 属   性：Read／Write
    ' 説   明：
    ' 　　　　値を設定する
    Public Property value() As Integer
        Get
            On Error GoTo ErrHnd
            ' NumericUpDown1.Value is Decimal; with Option Strict Off it is converted implicitly
            ' to Integer here.
            value = NumericUpDown1.Value
            Exit Property
ErrHnd:
            AppError(DF_FncName, "value", Err.Number, Err.Description, Err.Source)
        End Get
        Set(ByVal value As Integer)
            ' Raised before the assignment and outside the error handler, so handlers still see
            ' the old value.
            RaiseEvent ValueChange()

            On Error GoTo ErrHnd
            '------- 値を自動スピンボックスへ設定 -------'
            m_udButtonChange = True

            m_bSetValue = True

            ' Clamping keeps the inner Value assignment inside its range. With Max 10 and Min 0,
            ' 15 becomes 10, -3 becomes 0, and 7 is kept.
            If value > CDec(NumericUpDown1.Maximum) Then
                NumericUpDown1.Value = NumericUpDown1.Maximum
            Else
                If value < CDec(NumericUpDown1.Minimum) Then
                    NumericUpDown1.Value = NumericUpDown1.Minimum
                Else
                    NumericUpDown1.Value = value
                End If
            End If

            m_bSetValue = False

            Exit Property
ErrHnd:
            AppError(DF_FncName, "value", Err.Number, Err.Description, Err.Source)
        End Set
    End Property

    '　クリック幅
    ' 属   性：Read／Write
    ' 説   明：
    ' 　　　　クリック幅を設定する
    Public Property Increment() As Integer
        Get
            On Error GoTo ErrHnd
            Increment = NumericUpDown1.Increment
            Exit Property
ErrHnd:
            AppError(DF_FncName, "Increment", Err.Number, Err.Description, Err.Source)
        End Get
        Set(ByVal value As Integer)
            On Error GoTo ErrHnd
            ' The Integer is widened to the inner Decimal Increment; the getter converts it back
            ' to Integer.
            NumericUpDown1.Increment = value
            RaiseEvent IncrementChange()
            Exit Property
ErrHnd:
            AppError(DF_FncName, "Increment", Err.Number, Err.Description, Err.Source)
        End Set
    End Property

    '　最大値
    ' 属   性：Read／Write
    ' 説   明：
    ' 　　　　最大値を設定する
    Public Property Max() As Integer
        Get
            On Error GoTo ErrHnd
            Max = NumericUpDown1.Maximum
            Exit Property
ErrHnd:
            AppError(DF_FncName, "Max", Err.Number, Err.Description, Err.Source)
        End Get
        Set(ByVal value As Integer)
            On Error GoTo ErrHnd
            m_ChgMaxMin = True

            ' The inner control keeps Minimum no greater than Maximum and keeps Value inside the
            ' range, so setting Max can also move Min and Value.
            NumericUpDown1.Maximum = value

            m_ChgMaxMin = False
            ' MaxChange fires after m_ChgMaxMin is cleared and the new range is in place.
            RaiseEvent MaxChange()

            Exit Property
ErrHnd:
            AppError(DF_FncName, "Max", Err.Number, Err.Description, Err.Source)
        End Set
    End Property

    '　最小値
    ' 属   性：Read／Write
    ' 説   明：
    ' 　　　　最小値を設定する
    Public Property Min() As Integer
        Get
            On Error GoTo ErrHnd

            Min = NumericUpDown1.Minimum
            Exit Property
ErrHnd:
            AppError(DF_FncName, "Min", Err.Number, Err.Description, Err.Source)
        End Get
        Set(ByVal value As Integer)
            On Error GoTo ErrHnd

            m_ChgMaxMin = True

            NumericUpDown1.Minimum = value

            m_ChgMaxMin = False
            RaiseEvent MinChange()
            Exit Property
ErrHnd:
            AppError(DF_FncName, "Min", Err.Number, Err.Description, Err.Source)
        End Set
    End Property
#End Region

#Region "３．メソッド定義領域 "
    Private Sub picContainer_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picContainer.Resize
        On Error GoTo ErrHnd
        ' Both widths follow the control, then the inner control fills picContainer's client area.
        NumericUpDown1.Width = Me.Width
        picContainer.Width = Me.Width

        NumericUpDown1.SetBounds(0, 0, picContainer.ClientRectangle.Width, picContainer.ClientRectangle.Height, System.Windows.Forms.BoundsSpecified.All)
        Exit Sub
ErrHnd:
        AppError(DF_FncName, "picContainer_Resize", Err.Number, Err.Description, Err.Source)
    End Sub
    '
    ' 機能   : Value値がMINMAXの範囲外の場合は補正する
    '
    ' 引数   : ByVal lValue As Long
    ' 戻り値 :
    ' 機能説明  : -
    ' 備考   : なし
    Private Function SizeCheckValue(ByVal lValue As Integer) As Integer
        ' The bounds come from the Max and Min properties, which convert the inner Decimal limits
        ' to Integer. For example, 12 with Max 10 gives 10.
        SizeCheckValue = lValue

        If lValue > Max Then
            SizeCheckValue = Max
        ElseIf lValue < Min Then
            SizeCheckValue = Min
        End If
    End Function

    '　テキスト変更
    Private Sub txtNumeric_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumericUpDown1.TextChanged
        On Error GoTo ErrHnd
        Dim bRet As String
        Dim bTxt As String
        Dim num_Value As System.Windows.Forms.TextBox

        ' The text is copied into a throwaway TextBox so fTextBoxNumberCheck can edit Text and
        ' SelectionStart without touching the inner control.
        bTxt = NumericUpDown1.Text
        num_Value = New System.Windows.Forms.TextBox
        num_Value.Text = bTxt

        ' The Boolean result is not used; only the edited text matters, and each call removes at
        ' most one character.
        fTextBoxNumberCheck(num_Value)

        ' When filtering leaves empty text, nothing is written to the inner control and no event
        ' is raised.
        If num_Value.Text <> "" Then
            m_bTxtChange = True

            ' Text that CInt cannot convert ends in ErrHnd and AppError.
            bRet = SizeCheckValue(CInt(num_Value.Text))

            ' bRet is a String, so the clamped Integer is compared as text with the KeyDown
            ' snapshot. If "5" was captured and "7" results, ValueChanged fires.
            If bRet <> m_txtNumeric Then
                NumericUpDown1.Value = CInt(bRet)
                RaiseEvent ValueChanged(Me, Nothing)
            Else
                NumericUpDown1.Value = CInt(bRet)
            End If

            m_bTxtChange = False
        Else
            num_Value.Text = Min
        End If
        Exit Sub
ErrHnd:
        AppError(DF_FncName, "txtNumeric_Change", Err.Number, Err.Description, Err.Source)
    End Sub

    '
    ' 機能   : テキストに入力された値が制限以内かをチェック
    '
    ' 引数   : ByRef numTxt As String
    ' 戻り値 :
    ' 機能説明  : -
    ' 備考   : なし
    Private Function fTextBoxNumberCheck(ByVal numTxt As System.Windows.Forms.TextBox) As Boolean
        Dim i As Integer
        Dim wCode As Short

        fTextBoxNumberCheck = False

        ' The scan stops at the first character to remove. Codes 0x20 to 0x2F and codes above 0x3A
        ' are dropped, and a leading "0" is dropped when more characters follow. For example,
        ' "1a2b" becomes "12b", and "05" becomes "5".
        For i = 1 To Len(numTxt.Text)
            wCode = Asc(Mid(numTxt.Text, i, 1))
            If wCode >= &H20 And wCode < &H30 Or wCode > &H3A Then
                fTextBoxNumberCheck = True
                ' Character i is removed by joining the parts before and after it. With "1a2" and
                ' i=2, the result is "1" & "2" = "12".
                numTxt.Text = Mid(numTxt.Text, 1, i - 1) & Mid(numTxt.Text, i + 1, Len(numTxt.Text) - i)

                numTxt.SelectionStart = Len(numTxt.Text)
                numTxt.Focus()
                Exit For
            ElseIf i = 1 And wCode = &H30 And Len(numTxt.Text) > 1 Then
                fTextBoxNumberCheck = True
                numTxt.Text = Mid(numTxt.Text, 1, i - 1) & Mid(numTxt.Text, i + 1, Len(numTxt.Text) - i)
                numTxt.SelectionStart = Len(numTxt.Text)
                numTxt.Focus()
                Exit For
            End If
        Next

    End Function


    ' イベント処理

    Private Sub txtNumeric_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumericUpDown1.Enter
        ' Entering the inner control clears the spin-button flag that MouseDown sets.
        m_udButtonChange = False
    End Sub

    Private Sub txtNumeric_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles NumericUpDown1.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Dividing KeyData by &H10000 moves the modifier bits down, so Shift, Control and Alt give
        ' 1, 2 and 4.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' The snapshot is taken before the keystroke changes the text, giving the text handler a
        ' "before" value to compare with.
        m_txtNumeric = NumericUpDown1.Value

    End Sub

    Private Sub NumericUpDown1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NumericUpDown1.MouseDown
        m_udButtonChange = True
    End Sub

    Private Sub NumericUpDown_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Filling picContainer to the client area raises picContainer_Resize, which in turn sizes
        ' the inner control.
        On Error GoTo ErrHnd
        'UPGRADE_WARNING: オブジェクト Me.picContainer.Left の境界を判断できません。'2057ACC2-4FF1-4F9B-8D1A-25667648CD1D'をクリックしてください。
        'UPGRADE_WARNING: オブジェクト Me.picContainer.Top の境界を判断できません。'2057ACC2-4FF1-4F9B-8D1A-25667648CD1D'をクリックしてください。
        picContainer.SetBounds(0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)
        Exit Sub
ErrHnd:
        AppError(DF_FncName, "UserControl_Resize", Err.Number, Err.Description, Err.Source)
    End Sub

    ''' <summary>
    ''' SetValue clamps the same way as the value setter but uses the Max and Min properties, clears
    ''' m_udButtonChange instead of setting it, and leaves m_bSetValue alone. It can be called only
    ''' from within the assembly.
    ''' </summary>
    Friend Sub SetValue(ByVal lValue As Integer)
        RaiseEvent ValueChange()
        On Error GoTo ErrHnd
        m_udButtonChange = False

        If lValue > Max Then
            NumericUpDown1.Value = Max
        ElseIf lValue < Min Then
            NumericUpDown1.Value = Min
        Else
            NumericUpDown1.Value = lValue
        End If
        Exit Sub
ErrHnd:
        AppError(DF_FncName, "SetValue", Err.Number, Err.Description, Err.Source)
    End Sub

    '---------------------------------------------------------------
    ' プロパティの初期化
    '---------------------------------------------------------------
    Private Sub UserControl_InitProperties()
        ' Resets the stored defaults and both change flags.
        m_Enabled = m_def_Enabled
        m_Value = m_def_Value

        m_ChgMaxMin = False
        m_bSetValue = False
    End Sub

    '----------------------------------------
    '　プロパティの読込み
    '----------------------------------------
    Private Sub UserControl_ReadProperties(ByRef PropBag As Object)
        On Error GoTo ErrHnd
        ' PropBag is late-bound under Option Strict Off; each read supplies a fallback default.
        m_Enabled = PropBag.ReadProperty("Enabled", m_def_Enabled)
        m_Value = PropBag.ReadProperty("Value", m_def_Value)
        NumericUpDown1.Increment = PropBag.ReadProperty("Increment", 1)
        ' Maximum is set before Minimum, so the range bound that is set later can move the other
        ' one.
        NumericUpDown1.Maximum = PropBag.ReadProperty("Max", 10)
        NumericUpDown1.Minimum = PropBag.ReadProperty("Min", 0)

        m_ChgMaxMin = False
        Exit Sub
ErrHnd:
        AppError(DF_FncName, "UserControl_ReadProperties", Err.Number, Err.Description, Err.Source)
    End Sub

    '----------------------------------------
    '　プロパティの書込み
    '----------------------------------------
    Private Sub UserControl_WriteProperties(ByRef PropBag As Object)
        On Error GoTo ErrHnd
        ' The default arguments match those in ReadProperties (True, 1, 10, 0), so a saved and
        ' reloaded bag yields the same settings.
        PropBag.WriteProperty("Enabled", m_Enabled, True)
        PropBag.WriteProperty("Value", m_Value, m_def_Value)
        PropBag.WriteProperty("Increment", NumericUpDown1.Increment, 1)
        PropBag.WriteProperty("Max", NumericUpDown1.Maximum, 10)
        PropBag.WriteProperty("Min", NumericUpDown1.Minimum, 0)
        Exit Sub
ErrHnd:
        AppError(DF_FncName, "UserControl_WriteProperties", Err.Number, Err.Description, Err.Source)
    End Sub

#End Region

End Class
