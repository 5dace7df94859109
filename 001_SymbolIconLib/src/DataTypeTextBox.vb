' Shows a data type name in a read-only style text box and lets the user pick a new type from a
' dialog. A click or any key press in the text box calls ShowDlg_DataType. That method creates
' either frmDataType or frmDataTypeForTag, depending on SupportLevel, and places it just under the
' control while keeping it on the primary screen. The dialog reports its choice through
' OnSetDataType, which is written back through the DataType property; the property stores the
' value, refreshes the text from resources and raises change events. The resize handlers keep the
' container and the control exactly as tall as the text box, and the property-bag routines load
' and save DlgModal, DataType and SupportLevel with matching defaults.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
<Microsoft.VisualBasic.ComClass(DataTypeTextBox.ClassId, DataTypeTextBox.InterfaceId, DataTypeTextBox.EventsId)> _
Partial Public Class DataTypeTextBox
	Inherits System.Windows.Forms.UserControl
	'**********************************************************************************
	' DataTypeTextBox.ctl : データタイプ変更用テキストボックス・コントロール
	'
	' Comments : テキストボックスをクリックすると、データタイプを設定するダイアログを
	'            表示して、データタイプを取得します。
	'**********************************************************************************

#Region "COM GUID"
    ''' <summary>
    ''' These GUIDs are passed to the ComClass attribute and identify the class, its interface and
    ''' its event interface to COM clients, so editing any of them breaks existing registrations of
    ''' the control.
    ''' </summary>
    Public Const ClassId As String = "BFB3FDD4-0CA3-4AC9-87FA-0A50C0F9842F"
    Public Const InterfaceId As String = "EB4F3B99-8A79-4206-B9D7-0771542D0417"
    Public Const EventsId As String = "E552E0C4-1732-4245-B700-E79ECD301F05"
#End Region

    'Interface  IChangeableDataType : データタイプが変化したときにイベントを発生
    Event DataTypeChange()

    'インターフェース
    Event SupportLevelChange()

    'Interface  IDlgModalChange:モーダル・モード変更
    Event DlgModalChange()

	''' <summary>
	''' Passed as the first argument of every AppError call in this class, so each reported error
	''' names this control.
	''' </summary>
	Private Const DF_FncName As String = "DataTypeTextBox"

    Private WithEvents m_SymbolTreeControl As SymbolTreeBox


	''' <summary>
	''' After ShowDlg_DataType runs, only one of these two fields holds a dialog and the other is
	''' Nothing. Both route their OnSetDataType event into DataTypeDlg_OnSetDataType.
	''' </summary>
	Private WithEvents m_DataTypeDlg As frmDataType
	Private WithEvents m_DataTypeDlgForTag As frmDataTypeForTag

	''' <summary>
	''' Used only by the Enabled setter: Window colour when enabled, GrayText when disabled.
	''' </summary>
	Private Text_Default_Color As Color = System.Drawing.SystemColors.Window
	Private Text_Disable_Color As Color = System.Drawing.SystemColors.GrayText


	'*************************************************************
	'読込み時に利用する定数値
	'*************************************************************
	Enum DlgModalType
		''' <summary>
		''' Passed to the dialog inside a clsDlgModalMode object. DlgModalMode is the default used
		''' by InitProperties, ReadProperties and WriteProperties.
		''' </summary>
		DlgModalMode = 1
		DlgModelessMode = 0
	End Enum

	''' <summary>
	''' SupportLevelTagImport makes ShowDlg_DataType open frmDataTypeForTag; any other value opens
	''' frmDataType.
	''' </summary>
	Enum SupportLevelType
		SupportLevelDefault = 0
		SupportLevelTagImport = 1
	End Enum

	''' <summary>
	''' The DataType setter and SetDataType map every member to a resource string except easyNULL,
	''' easyBOOL and easySymbolSheet, which fall to Case Else and leave the text box empty.
	''' </summary>
	Enum easyAppKind
		easyNULL = 0
		easyBit = 1
		easySignedWord = 2
		easyUnsignedWord = 3
		easyHexWord = 4
		easyBCDWord = 5
		easySignedDWord = 6
		easyUnsignedDWord = 7
		easyHexDWord = 8
		easyBCDDWord = 9
		easyFloat = 10
		easyReal = 11
		easyStr = 12
		easySignedByte = 13
		easyUnsignedByte = 14
		easyHexByte = 15
		easyBCDByte = 16
		easyTIME = 17
		easyTIME_OF_DAY = 18
		easyDATE = 19
		easyDATE_AND_TIME = 20
		easyBOOL = 513
		easygroup = 32768
		easySymbolSheet = 36864
	End Enum

	'*************************************************************
	'プライベート変数の宣言
	'*************************************************************

	'モーダル・モード
	Private m_DlgModal As DlgModalType
	'データタイプ
	Private m_easyAppKind As easyAppKind
	'サポートレベル（アプリケーション種類）
	Private m_SupportLevel As SupportLevelType

	''' <summary>
	''' Creates a new dialog on every call, so nothing carries over from an earlier dialog instance.
	''' It positions the dialog next to this control and hands it the current DataType and DlgModal.
	''' The chosen type comes back through the dialog's OnSetDataType event, not as a return value.
	''' </summary>
	Private Sub ShowDlg_DataType()
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        '機能：データタイプ選択ダイアログボックスの表示
        '入力：なし
        '返り：なし
        '機能説明：
        '更新：2004/6/9
        '*****************************************************************

        If m_SupportLevel = SupportLevelType.SupportLevelTagImport Then
            ' Clearing the other field means only the dialog that was just created can raise
            ' OnSetDataType into this control.
            m_DataTypeDlgForTag = New frmDataTypeForTag
            m_DataTypeDlg = Nothing
        Else
            m_DataTypeDlg = New frmDataType
            m_DataTypeDlgForTag = Nothing
        End If

        ' GetWindowRect fills POINTAPI with the control's screen rectangle and returns nonzero on
        ' success. Option Strict Off lets that Integer be tested directly by If.
        Dim POINTAPI As RECT
        Dim lRet As Integer
        lRet = GetWindowRect(Me.Handle.ToInt32, POINTAPI)
        Dim MyLeft As Single
        Dim MyTop As Single
        Dim Width As Integer
        Dim Height As Integer
        If lRet Then
            MyLeft = POINTAPI.left_Renamed
            ' The default place is directly below the control. For example, a control whose top is
            ' 500 and whose height is 20 puts the dialog's top at 520.
            MyTop = POINTAPI.top + Me.Height

            If m_SupportLevel = SupportLevelType.SupportLevelTagImport Then
                Width = m_DataTypeDlgForTag.Width
                Height = m_DataTypeDlgForTag.Height
            Else
                Width = m_DataTypeDlg.Width
                Height = m_DataTypeDlg.Height
            End If

            ' If the dialog would run past the right edge of the primary screen, it is
            ' right-aligned with the control instead. Example: screen width 1920, left 1800 and
            ' dialog width 300 gives 2100, which is over 1920, so with the control's right edge at
            ' 1900 the left becomes 1600.
            If MyLeft + Width > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Width Then
                MyLeft = POINTAPI.Right_Renamed - Width
            End If
            ' Right-aligning a dialog wider than the control's right edge can give a negative
            ' left, so it is pinned to 0.
            If MyLeft < 0 Then
                MyLeft = 0
            End If
            ' If the dialog would run below the primary screen, it is flipped to sit above the
            ' control. Example: screen height 1080, top 1000, control height 20 and dialog height
            ' 300 gives 1020 + 300 = 1320, which is over 1080, so the top becomes 1000 - 300 =
            ' 700.
            If MyTop + Height > System.Windows.Forms.Screen.PrimaryScreen.Bounds.Height Then
                MyTop = POINTAPI.top - Height
            End If
            If MyTop < 0 Then
                MyTop = 0
            End If

            If m_SupportLevel = SupportLevelType.SupportLevelTagImport Then
                m_DataTypeDlgForTag.SetBounds(MyLeft, MyTop, Width, Height)
            Else
                m_DataTypeDlg.SetBounds(MyLeft, MyTop, Width, Height)
            End If
        Else
            ' GetWindowRect failed, so MyLeft and MyTop are still 0 and only the location is
            ' changed. In tag mode m_DataTypeDlg is Nothing, so the null-conditional call does
            ' nothing and the tag dialog keeps its own position.
            m_DataTypeDlg?.SetBounds(MyLeft, MyTop, Width, Height, System.Windows.Forms.BoundsSpecified.Location)
        End If

        Me.Focus()

        ' The current values are wrapped in helper objects because the dialog's ShowDialog_Renamed
        ' takes clsDataType and clsDlgModalMode arguments.
        Dim DataTypeIn As New clsDataType
        DataTypeIn.DataType = Me.DataType
        Dim DlgModalModeIn As New clsDlgModalMode
        DlgModalModeIn.DlgModal = Me.DlgModal
        If m_SupportLevel = SupportLevelType.SupportLevelTagImport Then
            m_DataTypeDlgForTag.ShowDialog_Renamed(Me, DataTypeIn, DlgModalModeIn)
        Else
            m_DataTypeDlg.ShowDialog_Renamed(Me, DataTypeIn, DlgModalModeIn)
        End If
        DataTypeIn = Nothing
        DlgModalModeIn = Nothing
    End Sub

    ''' <summary>
    ''' Each wrapper passes its own name so that an AppError report shows which dialog raised the
    ''' event.
    ''' </summary>
    Private Sub m_DataTypeDlg_OnSetDataType(ByRef selectDataType As clsDataType) Handles m_DataTypeDlg.OnSetDataType
        DataTypeDlg_OnSetDataType(selectDataType, "m_DataTypeDlg_OnSetDataType")
    End Sub

    Private Sub m_DataTypeDlgForTag_OnSetDataType(ByRef selectDataType As clsDataType) Handles m_DataTypeDlgForTag.OnSetDataType
        DataTypeDlg_OnSetDataType(selectDataType, "m_DataTypeDlgForTag_OnSetDataType")
    End Sub

    ''' <summary>
    ''' Writes through the DataType property rather than SetDataType, so a selection from the dialog
    ''' also raises OnDataTypeChanged. Any error is reported under the name the caller passed in,
    ''' and the control keeps whatever state it had reached.
    ''' </summary>
    Private Sub DataTypeDlg_OnSetDataType(ByRef selectDataType As clsDataType, ByRef FunctionName As String)
        'データタイプが選択されたら
        'エラートラップ設定
        On Error GoTo ErrorHandler

        Me.DataType = selectDataType.DataType()

        Exit Sub
ErrorHandler:
        Call AppError(DF_FncName, FunctionName, Err.Number, Err.Description, Err.Source)
    End Sub

    ''' <summary>
    ''' Stretches the text box across the container's width. Height is left out of BoundsSpecified,
    ''' so the 0 passed for height is ignored and the text box keeps its own height.
    ''' </summary>
    Private Sub picContainer_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles picContainer.Resize
        'エラートラップ設定
        On Error GoTo ErrorHandler

        'テキストボックスのサイズ変更
        txtDataType.SetBounds(0, 0, picContainer.ClientRectangle.Width, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)

        Exit Sub
ErrorHandler:
        Call AppError(DF_FncName, "picContainer_Resize", Err.Number, Err.Description, Err.Source)

    End Sub

    Private Sub txtDataType_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtDataType.Click
        'データタイプ選択ダイアログ表示エラートラップ設定
        On Error GoTo ErrorHandler

        'データタイプ選択ダイアログ表示
        ShowDlg_DataType()

        Exit Sub
ErrorHandler:
        Call AppError(DF_FncName, "txtDataType_Click", Err.Number, Err.Description, Err.Source)
    End Sub

    ''' <summary>
    ''' Every key press, whatever the key, opens the dialog, so the text is never edited by typing.
    ''' </summary>
    Private Sub txtDataType_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtDataType.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        'エラートラップ設定
        On Error GoTo ErrorHandler

        'データタイプ選択ダイアログ表示
        ShowDlg_DataType()

        Exit Sub
ErrorHandler:
        Call AppError(DF_FncName, "txtDataType_KeyDown", Err.Number, Err.Description, Err.Source)
    End Sub

    Private Sub txtDataType_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles txtDataType.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        Exit Sub
    End Sub

    ''' <summary>
    ''' The container follows the control's width, and then both the container and the control are
    ''' forced to the text box's height, so the control cannot be made taller or shorter than the
    ''' text box.
    ''' </summary>
    Private Sub DataTypeTextBox_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        'エラートラップ設定
        On Error GoTo ErrorHandler


        picContainer.SetBounds(0, 0, Me.ClientRectangle.Width, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)
        picContainer.Height = txtDataType.Height
        Me.Height = txtDataType.Height

        Exit Sub
ErrorHandler:
        Call AppError(DF_FncName, "UserControl_Resize", Err.Number, Err.Description, Err.Source)
    End Sub

    '********************************************************************************************
    'データタイプテキストボックス　メソッド関数
    '********************************************************************************************


    '機能：コントロール使用可能プロパティ
    '入力：
    '返送：なし
    '機能説明：
    '備考：
    Public Property Enabled() As Boolean
        Get
            ' Enabled is read from the inner text box, not from the UserControl itself.
            Enabled = txtDataType.Enabled
        End Get
        Set(ByVal Value As Boolean)
            'エラートラップ設定
            On Error GoTo ErrorHandler

            ' Only the inner text box is disabled; the UserControl stays enabled. The back colour
            ' goes through a Win32/OLE round trip chosen by IIf, which evaluates both colour
            ' conversions every time.
            txtDataType.Enabled = Value
            txtDataType.BackColor = System.Drawing.ColorTranslator.FromOle(IIf(Value, _
                                                    System.Drawing.ColorTranslator.ToWin32(Text_Default_Color), _
                                                    System.Drawing.ColorTranslator.ToWin32(Text_Disable_Color)))

            Exit Property
ErrorHandler:
            Call AppError(DF_FncName, "Enabled", Err.Number, Err.Description, Err.Source)
        End Set
    End Property

    '機能：コントロールそのものを返す（他のコントロールの親コントロールにするため）
    '入力：なし
    '返送：DataTypeTextBox コントロール
    '機能説明：
    '備考：
    Public ReadOnly Property ControlObject() As DataTypeTextBox
        Get
            'エラートラップ設定
            On Error GoTo ErrorHandler

            ControlObject = Me

            Exit Property
ErrorHandler:
            Call AppError(DF_FncName, "ControlObject", Err.Number, Err.Description, Err.Source)
        End Get
    End Property

    'データタイプ選択ダイアログボックスのモーダルモード
    ' DlgModalModeIn.DlgModal = vbModal  :モーダルにする
    ' DlgModalModeIn.DlgModal = vbModeless  : モードレスにする
    Public Property DlgModal() As DlgModalType
        Get
            DlgModal = m_DlgModal
        End Get
        Set(ByVal Value As DlgModalType)
            'エラートラップ設定
            On Error GoTo ErrorHandler

            ' DlgModalChange is raised on every assignment, even when the value does not change.
            ' The new mode only affects the next dialog opened by ShowDlg_DataType.
            m_DlgModal = Value
            'イベントを発生する
            RaiseEvent DlgModalChange()

            Exit Property
ErrorHandler:
            Call AppError(DF_FncName, "DlgModal", Err.Number, Err.Description, Err.Source)
        End Set
    End Property

    ''' <summary>
    ''' Raised only by the DataType setter, with Nothing as the EventArgs. SetDataType does not
    ''' raise it.
    ''' </summary>
    Public Event OnDataTypeChanged(ByVal Sender As Object, ByVal e As System.EventArgs)

    'rev166 add 
    Public Property DataType() As easyAppKind
        Get
            DataType = m_easyAppKind
        End Get
        Set(ByVal Value As easyAppKind)
            'エラートラップ設定
            On Error GoTo ErrorHandler

            ' The order is: store the value, raise DataTypeChange, set the text, then raise
            ' OnDataTypeChanged. DataTypeChange handlers therefore see the new DataType but the
            ' old text, while OnDataTypeChanged handlers see both updated. There is no check for
            ' an unchanged value, so assigning the same type raises both events again.
            m_easyAppKind = Value

            'イベントを発生する
            RaiseEvent DataTypeChange()

            Select Case Value
                Case easyAppKind.easyBit
                    txtDataType.Text = My.Resources.str111
                Case easyAppKind.easySignedWord
                    txtDataType.Text = My.Resources.str103
                Case easyAppKind.easyUnsignedWord
                    txtDataType.Text = My.Resources.str104
                Case easyAppKind.easyHexWord
                    txtDataType.Text = My.Resources.str105
                Case easyAppKind.easyBCDWord
                    txtDataType.Text = My.Resources.str106
                Case easyAppKind.easySignedDWord
                    txtDataType.Text = My.Resources.str107
                Case easyAppKind.easyUnsignedDWord
                    txtDataType.Text = My.Resources.str108
                Case easyAppKind.easyHexDWord
                    txtDataType.Text = My.Resources.str109
                Case easyAppKind.easyBCDDWord
                    txtDataType.Text = My.Resources.str110
                Case easyAppKind.easyFloat
                    txtDataType.Text = My.Resources.str112
                Case easyAppKind.easyReal
                    txtDataType.Text = My.Resources.str113
                Case easyAppKind.easyStr
                    txtDataType.Text = My.Resources.str114
                Case easyAppKind.easygroup
                    txtDataType.Text = My.Resources.str116
                    'Rev1.051 Add
                Case easyAppKind.easySignedByte
                    txtDataType.Text = My.Resources.str117
                    'Rev1.061 Add
                Case easyAppKind.easyUnsignedByte
                    txtDataType.Text = My.Resources.str118
                Case easyAppKind.easyHexByte
                    txtDataType.Text = My.Resources.str119
                Case easyAppKind.easyBCDByte
                    txtDataType.Text = My.Resources.str120
                Case easyAppKind.easyTIME
                    txtDataType.Text = My.Resources.str121
                Case easyAppKind.easyTIME_OF_DAY
                    txtDataType.Text = My.Resources.str122
                Case easyAppKind.easyDATE
                    txtDataType.Text = My.Resources.str123
                Case easyAppKind.easyDATE_AND_TIME
                    txtDataType.Text = My.Resources.str124
                ' Reached for easyNULL, easyBOOL, easySymbolSheet or any integer that is not a
                ' member of the enum. The value is still stored and still returned by the getter;
                ' only the displayed text is blank.
                Case Else
                    txtDataType.Text = vbNullString
            End Select

            ' Sender is this control, so a handler can read DataType from it directly.
            RaiseEvent OnDataTypeChanged(Me, Nothing)

            Exit Property
ErrorHandler:
            Call AppError(DF_FncName, "DataType", Err.Number, Err.Description, Err.Source)
        End Set
    End Property

    '機能：サポートレベル設定
    '機能説明：
    Public Property SupportLevel() As SupportLevelType
        Get
            SupportLevel = m_SupportLevel
        End Get
        Set(ByVal Value As SupportLevelType)
            'エラートラップ設定
            On Error GoTo ErrorHandler

            ' Only decides which dialog the next ShowDlg_DataType creates. A dialog that is
            ' already open is not replaced.
            m_SupportLevel = Value
            'イベントを発生する
            RaiseEvent SupportLevelChange()

            Exit Property
ErrorHandler:
            Call AppError(DF_FncName, "SupportLevel", Err.Number, Err.Description, Err.Source)
        End Set
    End Property

    '機能：データタイプの設定
    '入力：
    '返送：なし
    '機能説明：
    '備考：
    Friend Sub SetDataType(ByVal value As easyAppKind)
        'エラートラップ設定
        On Error GoTo ErrorHandler

        ' Does the same as the DataType setter except that it never raises OnDataTypeChanged; it
        ' raises only DataTypeChange. The Select Case below repeats the setter's mapping, so a new
        ' type must be added to both lists for its text to appear either way.
        m_easyAppKind = value

        'イベントを発生する
        RaiseEvent DataTypeChange()

        Select Case value
            Case easyAppKind.easyBit
                txtDataType.Text = My.Resources.str111
            Case easyAppKind.easySignedWord
                txtDataType.Text = My.Resources.str103
            Case easyAppKind.easyUnsignedWord
                txtDataType.Text = My.Resources.str104
            Case easyAppKind.easyHexWord
                txtDataType.Text = My.Resources.str105
            Case easyAppKind.easyBCDWord
                txtDataType.Text = My.Resources.str106
            Case easyAppKind.easySignedDWord
                txtDataType.Text = My.Resources.str107
            Case easyAppKind.easyUnsignedDWord
                txtDataType.Text = My.Resources.str108
            Case easyAppKind.easyHexDWord
                txtDataType.Text = My.Resources.str109
            Case easyAppKind.easyBCDDWord
                txtDataType.Text = My.Resources.str110
            Case easyAppKind.easyFloat
                txtDataType.Text = My.Resources.str112
            Case easyAppKind.easyReal
                txtDataType.Text = My.Resources.str113
            Case easyAppKind.easyStr
                txtDataType.Text = My.Resources.str114
            Case easyAppKind.easygroup
                txtDataType.Text = My.Resources.str116
                'Rev1.051 Add
            Case easyAppKind.easySignedByte
                txtDataType.Text = My.Resources.str117
                'Rev1.061
            Case easyAppKind.easyUnsignedByte
                txtDataType.Text = My.Resources.str118
            Case easyAppKind.easyHexByte
                txtDataType.Text = My.Resources.str119
            Case easyAppKind.easyBCDByte
                txtDataType.Text = My.Resources.str120
            Case easyAppKind.easyTIME
                txtDataType.Text = My.Resources.str121
            Case easyAppKind.easyTIME_OF_DAY
                txtDataType.Text = My.Resources.str122
            Case easyAppKind.easyDATE
                txtDataType.Text = My.Resources.str123
            Case easyAppKind.easyDATE_AND_TIME
                txtDataType.Text = My.Resources.str124
            Case Else
                txtDataType.Text = vbNullString
        End Select

        Exit Sub
ErrorHandler:
        Call AppError(DF_FncName, "SetDataType", Err.Number, Err.Description, Err.Source)
    End Sub

    '機能：プロパティの初期化
    '入力：
    '返送：なし
    '機能説明：
    '備考：
    Private Sub UserControl_InitProperties()
        ' These defaults match the ones used by ReadProperties and WriteProperties. The text box
        ' is not refreshed here, because the DataType setter is not called.
        m_easyAppKind = easyAppKind.easySignedWord
        m_DlgModal = DlgModalType.DlgModalMode
        m_SupportLevel = SupportLevelType.SupportLevelDefault
    End Sub

    '機能：プロパティの読込み
    '入力：なし
    '返送：なし
    '機能説明：
    '備考：
    Private Sub UserControl_ReadProperties(ByRef PropBag As Object)
        'エラートラップ設定
        On Error GoTo ErrorHandler

        'rev1.06 変更　+++++++++++++++++++++++++++++++++++++++++++++++
        m_DlgModal = PropBag.ReadProperty("DlgModal", DlgModalType.DlgModalMode)
        'rev163 change
        m_easyAppKind = PropBag.ReadProperty("DataType", easyAppKind.easySignedWord)
        'rev166 change
        DataType = m_easyAppKind
        'rev1.06 追加 +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        m_SupportLevel = PropBag.ReadProperty("SupportLevel", SupportLevelType.SupportLevelDefault)
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

        Exit Sub

' Reached when a ReadProperty call or the DataType assignment fails. Fields read before the
' failure keep their new values and later ones keep their previous values. DataType is applied
' through the property before SupportLevel is read, so handlers of the events raised during
' loading still see the previous SupportLevel.
ErrorHandler:
        Call AppError(DF_FncName, "UserControl_ReadProperties", Err.Number, Err.Description, Err.Source)
    End Sub

    '機能：この関数は開放時に呼ばれる
    '入力：なし
    '返送：なし
    '機能説明：
    '備考：
    Private Sub UserControl_Terminate()
        ' Assigning Nothing to a WithEvents field also detaches this class's handlers from the old
        ' dialog, so a released dialog can no longer call back into the control.
        On Error GoTo ErrorHandler
        If Not (m_DataTypeDlg Is Nothing) Then
            m_DataTypeDlg = Nothing
        End If
        If Not (m_DataTypeDlgForTag Is Nothing) Then
            m_DataTypeDlgForTag = Nothing
        End If

        Exit Sub

ErrorHandler:
        Call AppError(DF_FncName, "UserControl_Terminate", Err.Number, Err.Description, Err.Source)

    End Sub

    '機能：プロパティの保存
    '入力：なし
    '返送：なし
    '機能説明：
    '備考：
    Private Sub UserControl_WriteProperties(ByRef PropBag As Object)
        'エラートラップ設定
        On Error GoTo ErrorHandler

        'rev1.06 変更＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋
        PropBag.WriteProperty("DlgModal", m_DlgModal, DlgModalType.DlgModalMode)
        'rev163 change
        PropBag.WriteProperty("DataType", m_easyAppKind, easyAppKind.easySignedWord)

        'rev1.06 追加＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋
        PropBag.WriteProperty("SupportLevel", m_SupportLevel, SupportLevelType.SupportLevelDefault)
        '＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋＋

        Exit Sub

' Each WriteProperty call passes the same default that ReadProperties supplies for that key, so a
' value missing from the bag reads back unchanged. Errors are reported through AppError and are
' not raised to the caller.
ErrorHandler:
        Call AppError(DF_FncName, "UserControl_WriteProperties", Err.Number, Err.Description, Err.Source)
    End Sub
End Class
