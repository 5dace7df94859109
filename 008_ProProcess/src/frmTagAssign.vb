' Provides the dialog that assigns a process tag to a device address. On load it reads tag
' definitions from the A_ProcessTagDevice table through clsDBAccessDataCollection and drops tags
' already present in the caller's entry list; in edit mode the tag being edited is kept. It then
' fills the tag combo box and restores the preset node, machine, symbol, data type and size. The
' caller sets connection, mode and preset properties, then calls ShowDialog_Renamed with the
' existing entries. Picking a tag shows its type and description; OK copies the choice back into
' the same properties and raises AdditionButtonClick. In add mode the dialog stays open after OK.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Friend Class frmTagAssign
    Inherits System.Windows.Forms.Form
    '==========================================================================*/
    '  ファイル名  ： frmTagAssign.vb
    '
    '  機能        ： 登録管理タグ選択フォームクラス定義
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    '  2001/09/23  修正   3.5.0  (0j) 割付された機器が定義されていない場合の処理
    '  2005/03/04  修正   8.0    (0a) ソースフォント対応 NO.259,284,285
    '  2005/08/05  修正   8.0.0.0 (00) ソースフォント稼動確認時修正
    '
    '==========================================================================*/
#Region "Default Instance"
    ''' <summary>
    ''' Shared default instance that DefInstance hands out; the constructor stores the first
    ''' qualifying instance here.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmTagAssign
    ''' <summary>
    ''' True only while DefInstance runs New, so the constructor knows to register itself as the
    ''' default instance.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean
    Public Sub New()
        MyBase.New()
        ' An instance becomes the default only if none exists yet and either DefInstance is
        ' creating it or this form type declares the assembly entry point; any other New leaves
        ' the default unchanged.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' Reflection can fail, for example when there is no entry point, so errors are
                ' swallowed and the instance simply is not registered.
                Try
                    'スタートアップ フォームの場合は最初のインスタンスを既定インスタンスとします。
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
        ' cmdOK_Click has no Handles clause, so it is wired here; this must follow
        ' InitializeComponent, which creates cmdOK.
        AddHandler cmdOK.Click, AddressOf cmdOK_Click
    End Sub
    ''' <summary>
    ''' Returns the stored instance, creating a fresh one when there is none or the previous form
    ''' was disposed, so callers never get a closed form back; the setter replaces it outright.
    ''' </summary>
    Public Shared Property DefInstance() As frmTagAssign
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmTagAssign()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmTagAssign)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region
#Region "Option Definitions"
    '使用する定数を定義します。
    Private Const FORM_CAPTION As Short = 131
    ''' <summary>
    ''' These values, like FORM_CAPTION, are string resource IDs passed to VB6.LoadResString;
    ''' changing one changes which resource text a label shows.
    ''' </summary>
    Private Const ENTRY_TAG_CAPTION As Short = 132
    Private Const TAG_NAME_CAPTION As Short = 133
    Private Const TYPE_CAPTION As Short = 134
    Private Const ANALOG_CAPTION As Short = 135
    Private Const DIGITAL_CAPTION As Short = 136
    Private Const STRING_CAPTION As Short = 137
    Private Const DESCRIPTION_CAPTION As Short = 138
    Private Const ENTRY_TAG_DEVICE_CAPTION As Short = 139
    Private Const TARGET_NAME_CAPTION As Short = 140
    Private Const APPARATUS_NAME_CAPTION As Short = 141
    Private Const DEVICE_ADDRESS_CAPTION As Short = 142
    Private Const DATA_TYPE_CAPTION As Short = 143
    Private Const DATA_SIZE_CAPTION As Short = 144
    Private Const OK_CAPTION As Short = 145
    Private Const CANCEL_CAPTION As Short = 146
    '使用するイベントを定義します。
    Public Event AdditionButtonClick(ByRef AdditionRequest As Boolean)
    '使用する変数を定義します。
    'プロパティ変数
    Private m_strSQLServerName As String
    ''' <summary>
    ''' These connection settings are copied into a new clsDBAccessDataCollection only inside
    ''' FormInitialize, so changing them after the form has loaded has no effect on that load.
    ''' </summary>
    Private m_bAttestation As Boolean
    Private m_strUserName As String
    Private m_strPassword As String
    Private m_strDatabaseName As String
    Private m_lngConnectionTime As Integer
    Private m_intRetryCount As Short
    Private m_strActionID As String
    Private m_lngSQLTimeout As Integer
    ''' <summary>
    ''' The tag and device fields act both ways: before showing they are presets used to restore the
    ''' selection, and cmdOK_Click overwrites them with the user's choice.
    ''' </summary>
    Private m_strTagName As String
    Private m_strTagType As String
    Private m_strTagDescription As String
    Private m_strNodeName As String
    Private m_strMachineName As String
    Private m_strSymbolDeviceName As String
    Private m_intSymbolDataType As Short
    Private m_intSymbolDataSize As Short
    ''' <summary>
    ''' Selects add mode (True) or edit mode (False); it controls which tags are excluded, which tag
    ''' is preselected and whether OK closes the form.
    ''' </summary>
    Private m_bAdditionRequest As Boolean
    Private m_strOKCaption As String
    Private m_strCancelCaption As String
    ''' <summary>
    ''' Set True by OK and False by Cancel; closing the window any other way leaves whatever value
    ''' it held before.
    ''' </summary>
    Private m_bOKButtonStatus As Boolean
    ''' <summary>
    ''' Set True by OK and never cleared by this form, so a caller reusing the instance must reset
    ''' it.
    ''' </summary>
    Private m_bAdditionStatus As Boolean
    'クラス変数
    Private m_cDBAccess As clsDBAccessDataCollection
    ''' <summary>
    ''' Tag candidates loaded from the database; slot 0 is a placeholder, and entries excluded as
    ''' already assigned are set to Nothing rather than removed.
    ''' </summary>
    Private m_cTag() As clsTagManagement
    ''' <summary>
    ''' Tags already assigned, copied in by ShowDialog_Renamed; only slots 1 and up are read.
    ''' </summary>
    Private m_cEntryTag() As clsTagManagement
    ''' <summary>
    ''' Tag last picked in the combo box; cmdOK_Click does nothing while it is Nothing.
    ''' </summary>
    Private m_cCurrentTag As clsTagManagement
#End Region
#Region "Control Events"
    '==========================================================================
    '  機能        ： タグ名コンボボックス選択変更時イベント
    '
    '  機能説明    ： 選択されたタグの説明、タイプを設定します。
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Private Sub cmbTagName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTagName.SelectedIndexChanged
        ' Finds the candidate tag whose name equals the combo text and shows its type and
        ' description; any error is reported in a message box instead of propagating.
        On Error GoTo L3
        Dim intCount As Short
        Dim strTagType As String
        strTagType = ""
        ' Linear search from slot 1, skipping Nothing slots left by exclusion. If no name matches,
        ' intCount ends one past the upper bound, and the index below raises an error that goes to
        ' L3.
        For intCount = 1 To UBound(m_cTag)
            If Not m_cTag(intCount) Is Nothing Then
                If cmbTagName.Text = m_cTag(intCount).TagName Then
                    Exit For
                End If
            End If
        Next intCount
        ' The type code is compared case-insensitively: "a" or "A" shows the analog caption, and
        ' likewise D for digital and S for string; any other code leaves the type label empty.
        Select Case UCase(m_cTag(intCount).TagType)
            Case "A"
                strTagType = VB6.LoadResString(ANALOG_CAPTION)
            Case "D"
                strTagType = VB6.LoadResString(DIGITAL_CAPTION)
            Case "S"
                strTagType = VB6.LoadResString(STRING_CAPTION)
        End Select
        lblType.Text = strTagType
        txtDescription.Text = m_cTag(intCount).TagDescription
        ' Remembering the tag lets cmdOK_Click accept OK; until a tag is picked here, OK is
        ' ignored.
        m_cCurrentTag = m_cTag(intCount)
        Exit Sub
L3:
        ' Shows GetProEasyMessage text for the fixed message code, with the runtime error
        ' description as its single argument.
        Dim astrError(0) As String
        astrError(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, astrError), MsgBoxStyle.Exclamation, Me.Text)
    End Sub
    '==========================================================================
    '  機能        ： キャンセルボタンクリック時イベント
    '
    '  機能説明    ： フォームを終了します
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' OK is accepted only once a tag has been picked and SymbolTreeBox reports a passing
        ' symbol check; otherwise the click is ignored and nothing is stored.
        If m_cCurrentTag Is Nothing OrElse Not SymbolTreeBox.SymbolCheckResult Then Exit Sub
        m_strTagName = cmbTagName.Text
        m_strTagDescription = txtDescription.Text
        m_strNodeName = NodeListBox.NodeName
        m_strMachineName = MachineListBox.MachineName
        ' Builds the full device name as node, machine and symbol joined by dots; node "N1",
        ' machine "M1" and symbol "D100" give "N1.M1.D100".
        m_strSymbolDeviceName = m_strNodeName & "." & m_strMachineName & "." & SymbolTreeBox.SymbolText
        m_intSymbolDataType = DataTypeTextBox.DataType
        ' NumericUpDown.Value is a Decimal and is narrowed implicitly to Short here, which Option
        ' Strict Off allows.
        m_intSymbolDataSize = NumericUpDown.Value
        m_bOKButtonStatus = True
        m_bAdditionStatus = True
        ' The flag is passed ByRef, so a handler can turn add mode off; the close decision below
        ' uses the value after the handlers return.
        RaiseEvent AdditionButtonClick(m_bAdditionRequest)
        ' In add mode the dialog stays open for the next tag.
        If Not m_bAdditionRequest Then Me.Close()
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Marks the result as cancelled before closing so the caller can tell OK from Cancel
        ' through OKButtonStatus.
        m_bOKButtonStatus = False
        Me.Close()
    End Sub
    '==========================================================================
    '  機能        ： フォームロード時イベント
    '
    '  機能説明    ： フォームを初期化します
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Private Sub frmTagAssign_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo L0
        ' Any error from FormInitialize, including one it re-raises after closing the database,
        ' ends up in the message box below, and the form still opens.
        Call FormInitialize()
        Exit Sub
L0:
        Dim astrError(0) As String
        astrError(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, astrError), MsgBoxStyle.Exclamation, Me.Text)
    End Sub
    '==========================================================================/
    '  機能        ： フォーム呼び出しメソッド
    '
    '  機能説明　　： 選択済みタグ情報と、機器選択画面を表示します
    '
    '  引数        ： cEntryTag()      : 選択済みタグ情報コレクションクラス
    '
    '  戻り値      ：False             ；異常終了
    '               True                : 正常終了
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   1.0.0
    '--------------------------------------------------------------------------
    '  2003/09/05  修正   8.0.0.0 (XX)
    '==========================================================================/
    Public Function ShowDialog_Renamed(ByRef cEntryTag() As clsTagManagement) As Boolean
        On Error GoTo L0
        Dim intCount As Short
        ' Rebuilds the entry list on every call; slots 1 to UBound are placed in the same slots
        ' and slot 0 stays Nothing. With an empty list (UBound 0) nothing is excluded.
        ReDim m_cEntryTag(0)
        For intCount = 1 To UBound(cEntryTag)
            ReDim Preserve m_cEntryTag(intCount)
            m_cEntryTag(intCount) = cEntryTag(intCount)
        Next intCount
        ' Blocks until the form closes; Load, and so FormInitialize, runs inside this call and
        ' reads m_cEntryTag, so the copy above must come first.
        Me.ShowDialog()
        ' True only means the dialog ran without error, including after Cancel; OKButtonStatus
        ' tells whether OK was pressed.
        ShowDialog_Renamed = True
        Exit Function
' On any error the function returns its default False without showing a message.
L0:
    End Function
#End Region
#Region "Usage Methods"
    '==========================================================================/
    '  機能        ： フォーム初期化メソッド
    '
    '  機能説明　　： タグ情報、機器情報の設定を行います。
    '
    '  引数        ： なし
    '
    '  戻り値      ： なし
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   1.0.0
    '--------------------------------------------------------------------------
    '  2005/03/04  修正   8.0    (0a) ソースフォント対応 NO.259,284,285
    '  2005/08/05  修正   8.0.0.0 (00) ソースフォント稼動確認時修正
    '==========================================================================/
    Private Sub FormInitialize()
        On Error GoTo L0
        Dim lngErrorCode As Integer
        Dim astrError(0) As String
        Dim intRowCount As Short
        Dim intEntryTagCount As Short
        ' Captions come from string resources, except the OK and Cancel buttons, which take the
        ' OKCaption and CancelCaption properties.
        Me.Text = VB6.LoadResString(FORM_CAPTION)
        fraEntryTag.Text = VB6.LoadResString(ENTRY_TAG_CAPTION)
        lblTagNameLabel.Text = VB6.LoadResString(TAG_NAME_CAPTION)
        lblTypeLabel.Text = VB6.LoadResString(TYPE_CAPTION)
        lblDescriptionLabel.Text = VB6.LoadResString(DESCRIPTION_CAPTION)
        fraSymbolDevice.Text = VB6.LoadResString(ENTRY_TAG_DEVICE_CAPTION)
        lblNodeNameLabel.Text = VB6.LoadResString(TARGET_NAME_CAPTION)         '(0a)2005/03/04
        lblMachineNameLabel.Text = VB6.LoadResString(APPARATUS_NAME_CAPTION)   '(0a)2005/03/04
        lblSymbolFullPathLabel.Text = VB6.LoadResString(DEVICE_ADDRESS_CAPTION)
        lblDataTypeLabel.Text = VB6.LoadResString(DATA_TYPE_CAPTION)
        lblDataSizeLabel.Text = VB6.LoadResString(DATA_SIZE_CAPTION)
        cmdOK.Text = m_strOKCaption
        cmdCancel.Text = m_strCancelCaption
        ' Links the device controls in a chain (node list to machine list to symbol tree, with the
        ' data-type box and count spinner), before NodeListBox.Init and before any preset values
        ' are applied below.
        MachineListBox.NodeControl = NodeListBox
        With SymbolTreeBox
            .GroupStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle
            .SymbolStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle
            .EnableGroup = False
            .EnableGroupArraySymbol = True
            .SelectFirstSymbol = False
            .MachineListControl = MachineListBox
            .DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModelessMode
            .DataTypeTextControl = DataTypeTextBox
            .NumericUpDownControl = NumericUpDown
        End With
        DataTypeTextBox.DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModelessMode
        DataTypeTextBox.SupportLevel = SymbolIconLib.DataTypeTextBox.SupportLevelType.SupportLevelTagImport '(00)2005/08/05
        NodeListBox.Init()
        'プロパティで与えられた情報より、DBAccessClassを設定します。
        m_cDBAccess = New clsDBAccessDataCollection
        With m_cDBAccess
            .SQLServerName = m_strSQLServerName
            .Attestation = m_bAttestation
            .UserName = m_strUserName
            .Password = m_strPassword
            .DatabaseName = m_strDatabaseName
            .ConnectionTime = m_lngConnectionTime
            .RetryCount = m_intRetryCount
            .DBTableName = "A_ProcessTagDevice"
            .ActionId = m_strActionID
            .SQLTimeout = m_lngSQLTimeout
        End With
        'ワーク変数 m_cTag の初期化(ReDim and Delete)
        ReDim m_cTag(0)
        ' Slot 0 holds a placeholder object; the loops below start at 1 and never read it.
        m_cTag(0) = New clsTagManagement
        'データベースオープン
        If m_cDBAccess.DbOpen = 0 Then
            'タグデータを取得します。Indexには構成順で番号が順に振られていること
            If m_cDBAccess.LoadTagParameter(m_cTag) <> 0 Then
                ' A failed tag load is reported but not fatal: the database is still closed and
                ' the form continues with whatever m_cTag holds.
                GetLastError(lngErrorCode, astrError)
                MsgBox(GetProEasyMessage(lngErrorCode, astrError), MsgBoxStyle.Exclamation, Me.Text)
            End If
            ' Closed right after loading, so the database connection is not held while the dialog
            ' is open.
            m_cDBAccess.DbClose()
        Else
            GetLastError(lngErrorCode, astrError)
            MsgBox(GetProEasyMessage(lngErrorCode, astrError), MsgBoxStyle.Exclamation, Me.Text)
            ' If the database cannot be opened, initialisation stops here: the combo stays empty
            ' and no preset node, machine or symbol is restored.
            Exit Sub 'Change 2001/09/23
        End If
        '既にタグ割り当てがなされているものを除外します
        For intRowCount = 1 To UBound(m_cTag)
            ' Entry tags with the same name as a candidate remove that candidate. In add mode
            ' every match is removed; in edit mode the tag being edited is kept. With entries T1
            ' and T2, candidates T1, T2 and T3, and TagName T2, edit mode shows T2 and T3 while
            ' add mode shows only T3.
            For intEntryTagCount = 1 To UBound(m_cEntryTag)
                If Not m_cTag(intRowCount) Is Nothing Then
                    If m_cTag(intRowCount).TagName = m_cEntryTag(intEntryTagCount).TagName Then
                        If m_bAdditionRequest Then
                            m_cTag(intRowCount) = Nothing
                        Else
                            If m_strTagName <> m_cTag(intRowCount).TagName Then
                                m_cTag(intRowCount) = Nothing
                            End If
                        End If
                    End If
                End If
            Next intEntryTagCount
        Next intRowCount
        'タグ名コンボボックスを設定します
        For intRowCount = 1 To UBound(m_cTag)
            ' Only candidates that survived exclusion are listed, in their loaded order.
            If Not m_cTag(intRowCount) Is Nothing Then
                cmbTagName.Items.Add(m_cTag(intRowCount).TagName)
            End If
        Next intRowCount
        'デバイスアドレス指定座標を局名から設定します 'Change 2001/09/23
        If Not m_strNodeName Is Nothing Then
            ' A preset node name is applied only when one was given.
            NodeListBox.NodeName = m_strNodeName
        End If
        ' The machine, symbol, data type and count presets are applied only when the node list
        ' reports the same node name as the preset after the assignment.
        If NodeListBox.NodeName = m_strNodeName Then
            NodeListBox.NodeName = m_strNodeName
            MachineListBox.MachineName = m_strMachineName
            SymbolTreeBox.SymbolText = m_strSymbolDeviceName
            SymbolTreeBox.DataType = m_intSymbolDataType
            SymbolTreeBox.DataCount = m_intSymbolDataSize
        End If
        'タグ名でスクロールします
        If m_strNodeName Is Nothing Then
            ' With no preset node, the property takes the node list's current node so the caller
            ' can read it back.
            m_strNodeName = NodeListBox.NodeName
        End If
        ' Edit mode preselects the tag named by TagName, and the error trap skips it if that is
        ' not possible. Add mode selects the first item, which raises SelectedIndexChanged and so
        ' sets m_cCurrentTag, making OK usable at once.
        If Not m_bAdditionRequest Then
            On Error Resume Next 'タグ名コンボボックスに該当タグがなければ設定せず終了する
            cmbTagName.Text = m_strTagName
            On Error GoTo 0
        Else
            If cmbTagName.Items.Count > 0 Then cmbTagName.SelectedIndex = 0
        End If
        Exit Sub
L0:
        ' Keeps the error number so it survives the cleanup below.
        Dim lngTmp As Object
        lngTmp = Err.Number
        ' The database is closed on any failure as long as the access object was created, even
        ' when the error occurred after the normal close.
        If Not m_cDBAccess Is Nothing Then m_cDBAccess.DbClose()
        Err.Clear()
        ' Re-raises the saved number so the handler in frmTagAssign_Load reports it.
        Err.Raise(lngTmp)
    End Sub
#End Region
#Region "Property Definitions"
    '==========================================================================/
    '  機能        ： マイクロソフトＳＱＬサーバープロパティ
    '
    '  機能説明　　： マイクロソフトＳＱＬサーバープロパティです。
    '
    '  備考        ： マイクロソフトＳＱＬサーバープロパティに設定された情報を元に
    '                 データベース接続を行います。
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Public Property SQLServerName() As String
        Get
            ' Read only by FormInitialize when it builds the database access object, so it must be
            ' set before the form is shown.
            SQLServerName = m_strSQLServerName
        End Get
        Set(ByVal Value As String)
            m_strSQLServerName = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： 認証モードプロパティ
    '
    '  機能説明　　： 認証モードを設定します。
    '
    '  備考        ： ENT-301のため使用しません。
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Public Property Attestation() As Boolean
        Get
            Attestation = m_bAttestation
        End Get
        Set(ByVal Value As Boolean)
            m_bAttestation = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： ユーザＩＤプロパティ
    '
    '  機能説明　　： データベース接続時のユーザ名を設定します
    '
    '  備考        ： ENT-301のため使用しません。
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Public Property UserName() As String
        Get
            UserName = m_strUserName
        End Get
        Set(ByVal Value As String)
            m_strUserName = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： パスワードプロパティ
    '
    '  機能説明　　： データベース接続時のパスワードを設定します。
    '
    '  備考        ： ENT-301のため使用しません。
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Public Property Password() As String
        Get
            Password = m_strPassword
        End Get
        Set(ByVal Value As String)
            m_strPassword = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： DatabaseNameプロパティ
    '
    '  機能説明　　： 機器情報等が格納されているデータベース名を設定します。
    '                 通常は"pro1_Project_settings"を設定します。
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   1.0.0
    '--------------------------------------------------------------------------
    Public Property DatabaseName() As String
        Get
            DatabaseName = m_strDatabaseName
        End Get
        Set(ByVal Value As String)
            ' Copied to the database access object at load time, like the other connection
            ' properties.
            m_strDatabaseName = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： 接続時間プロパティ
    '
    '  機能説明　　： 接続時間を設定します
    '
    '  備考        ： ENT-301のため使用しません。
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Public Property ConnectionTime() As Integer
        Get
            ConnectionTime = m_lngConnectionTime
        End Get
        Set(ByVal Value As Integer)
            m_lngConnectionTime = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： 接続回数プロパティ
    '
    '  機能説明　　： 接続可能回数を設定します
    '
    '  備考        ： ENT-301のため使用しません。
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.2.00
    '--------------------------------------------------------------------------
    Public Property RetryCount() As Short
        Get
            RetryCount = m_intRetryCount
        End Get
        Set(ByVal Value As Short)
            m_intRetryCount = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： オートメーションオブジェクトＩＤプロパティ
    '
    '  機能説明　　： 操作を行っているオートメーションオブジェクトのIDを設定します
    '
    '  備考        ： ENT-301のため使用しません。
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Public Property ActionId() As String
        Get
            ActionId = m_strActionID
        End Get
        Set(ByVal Value As String)
            m_strActionID = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： タグ名プロパティ
    '
    '  機能説明　　： フォームに表示するタグ名を設定します
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   1.0.0
    '--------------------------------------------------------------------------
    Public Property TagName() As String
        Get
            TagName = m_strTagName
        End Get
        Set(ByVal Value As String)
            ' As input in edit mode it names the tag kept in the list and preselected; after OK it
            ' holds the chosen combo text.
            m_strTagName = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： タグタイププロパティ
    '
    '  機能説明　　： フォームに表示するタグタイプを設定します
    '
    '  備考        ： ENT-301のため使用しません。
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Public Property TagType() As String
        Get
            TagType = m_strTagType
        End Get
        Set(ByVal Value As String)
            m_strTagType = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： タグ説明プロパティ
    '
    '  機能説明　　： フォームに表示するタグ説明を設定します
    '
    '  備考        ： ENT-301のため使用しません。
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Public Property TagDescription() As String
        Get
            TagDescription = m_strTagDescription
        End Get
        Set(ByVal Value As String)
            ' After OK it holds the description box text as it was at the time of the click.
            m_strTagDescription = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： ノード名プロパティ
    '
    '  機能説明　　： フォームに表示する局名を設定します。
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   1.0.0
    '--------------------------------------------------------------------------
    Public Property NodeName() As String
        Get
            NodeName = m_strNodeName

        End Get
        Set(ByVal Value As String)
            ' Nothing means no preset, and FormInitialize then fills it from the node list; after
            ' OK it holds the node list's current node.
            m_strNodeName = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： マシン名プロパティ
    '
    '  機能説明　　： フォームに表示する機器名を設定します。
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   1.0.0
    '--------------------------------------------------------------------------
    Public Property MachineName() As String
        Get
            MachineName = m_strMachineName
        End Get
        Set(ByVal Value As String)
            ' Preset for the machine list when the node matches; after OK it holds the machine
            ' list's current machine.
            m_strMachineName = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： シンボル名プロパティ
    '
    '  機能説明　　： フォームに表示するシンボル名を設定します。
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   1.0.0
    '--------------------------------------------------------------------------
    Public Property SymbolDeviceName() As String
        Get
            SymbolDeviceName = m_strSymbolDeviceName
        End Get
        Set(ByVal Value As String)
            ' As output it is the dotted node, machine and symbol name built by cmdOK_Click; as
            ' input it is passed unchanged to SymbolTreeBox.SymbolText.
            m_strSymbolDeviceName = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： シンボルデータ型プロパティ
    '
    '  機能説明　　： フォームに表示するシンボルデータ型を設定します。
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   1.0.0
    '--------------------------------------------------------------------------
    Public Property SymbolDataType() As Short
        Get
            SymbolDataType = m_intSymbolDataType
        End Get
        Set(ByVal Value As Short)
            ' After OK it holds DataTypeTextBox.DataType; as input it presets
            ' SymbolTreeBox.DataType.
            m_intSymbolDataType = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： シンボルデータサイズプロパティ
    '
    '  機能説明　　： フォームに表示するシンボルデータサイズを設定します。
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   1.0.0
    '--------------------------------------------------------------------------
    Public Property SymbolDataSize() As Short
        Get
            SymbolDataSize = m_intSymbolDataSize
        End Get
        Set(ByVal Value As Short)
            ' After OK it holds the spinner value; as input it presets SymbolTreeBox.DataCount.
            m_intSymbolDataSize = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： OK側ボタン状態プロパティ
    '
    '  機能説明　　： OK側ボタンの状態プロパティです。
    '
    '  備考        ： ボタン操作に応じてtrue/false を返します。
    '                 キャンセルボタンを押した場合、false が返ります。
    '                 OKボタンを押した場合、true が返ります。
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Public Property OKButtonStatus() As Boolean
        Get
            OKButtonStatus = m_bOKButtonStatus
        End Get
        Set(ByVal Value As Boolean)
            ' The caller reads this after the dialog returns to tell OK from Cancel.
            m_bOKButtonStatus = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： 追加要求プロパティ
    '
    '  機能説明　　： 追加要求の有無を設定します
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Public Property AdditionRequest() As Boolean
        Get
            AdditionRequest = m_bAdditionRequest
        End Get
        Set(ByVal Value As Boolean)
            ' Must be set before the form loads, because FormInitialize reads it to decide
            ' exclusion and preselection; handlers of AdditionButtonClick may also change it
            ' through the ByRef argument.
            m_bAdditionRequest = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： OKボタンキャプションプロパティ
    '
    '  機能説明　　： OKボタンのキャプションを設定します
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Public Property OKCaption() As String
        Get
            OKCaption = m_strOKCaption
        End Get
        Set(ByVal Value As String)
            ' Applied to cmdOK.Text during FormInitialize, so it must be set before the form is
            ' shown.
            m_strOKCaption = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： キャンセルボタンキャプションプロパティ
    '
    '  機能説明　　： キャンセルボタンキャプションを設定します。
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Public Property CancelCaption() As String
        Get
            CancelCaption = m_strCancelCaption
        End Get
        Set(ByVal Value As String)
            ' Applied to cmdCancel.Text during FormInitialize, at the same point as the OK
            ' caption.
            m_strCancelCaption = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： 追加状態プロパティ
    '
    '  機能説明　　： 追加の完了状態を返します。
    '
    '  備考        ： 
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2001/04/18  新規   3.4.0
    '--------------------------------------------------------------------------
    Public Property AdditionStatus() As Boolean
        Get
            AdditionStatus = m_bAdditionStatus
        End Get
        Set(ByVal Value As Boolean)
            ' Becomes True on the first accepted OK and stays True until the caller resets it.
            m_bAdditionStatus = Value
        End Set
    End Property
    '==========================================================================/
    '  機能        ： SQLタイムアウト設定プロパティ
    '
    '  機能説明　　： SQLタイムアウトを設定します。'0a
    '
    '--------------------------------------------------------------------------
    '   変更履歴
    '  日 付       区 分  版 数  変更内容
    '  2005/03/04  修正   8.0    (0a) ソースフォント対応 NO.259,284,285
    '  2005/08/03  修正   8.0.0.0 (05)
    '                               タイムアウト値を同時定義としアラーム制御の値を引き継ぐ。
    '                               定価理由：業務側値による。
    '==========================================================================/
    Public Property SQLTimeout() As Integer
        Get
            SQLTimeout = m_lngSQLTimeout
        End Get
        Set(ByVal Value As Integer)
            ' Passed to the database access object's SQLTimeout when the form loads.
            m_lngSQLTimeout = Value
        End Set
    End Property

#End Region
End Class
