' Modal dialog that lets the user pick a process tag read from the database table
' A_ProcessTagDevice and bind it to a node, machine and symbol or device address chosen in the
' SymbolIconLib controls. The caller sets the connection and tag properties, then calls
' ShowDialog_Renamed with the tags already placed on the plate. Loading runs FormInitialize, which
' reads the tags, drops those already placed, fills the combo box and restores the previous node,
' machine and symbol. Picking a tag shows its type and description and keeps it as the current
' tag. cmdOK_Click copies the choices back into the properties and raises AdditionButtonClick, and
' the caller reads the results through the properties once the dialog closes.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Drawing
Partial Friend Class frmTagAssign
	Inherits System.Windows.Forms.Form
	
    '◆メッセージリソース定数定義
    Private Const FORM_CAPTION As Short = 131  '画面タイトル
    Private Const ENTRY_TAG_CAPTION As Short = 132 'データベース登録タグ枠名称
    Private Const TAG_NAME_CAPTION As Short = 133  'タグ名名称
    Private Const TYPE_CAPTION As Short = 134  'タイプ名称
    Private Const ANALOG_CAPTION As Short = 135    'アナログ名称
    Private Const DIGITAL_CAPTION As Short = 136   'デジタル名称
    Private Const STRING_CAPTION As Short = 137    '文字名称
    Private Const DESCRIPTION_CAPTION As Short = 138   '説明名称
    Private Const ENTRY_TAG_DEVICE_CAPTION As Short = 139  'タグ割付けするシンボル／デバイスアドレス枠名称
    Private Const TARGET_NAME_CAPTION As Short = 140   '局名名称
    Private Const APPARATUS_NAME_CAPTION As Short = 141    '機器名名称
    Private Const DEVICE_ADDRESS_CAPTION As Short = 142    'デバイスアドレス名称
    Private Const DATA_TYPE_CAPTION As Short = 143 'データタイプ名称
    Private Const DATA_SIZE_CAPTION As Short = 144 'データ個数名称
    Private Const OK_CAPTION As Short = 145    '「OK」ボタン名称
    Private Const CANCEL_CAPTION As Short = 146    '「キャンセル」ボタン名称

    '◆プロパティ用メンバー変数定義
    Private m_strSQLServerName As String    'SQLサーバー名称
    ''' <summary>
    ''' These connection settings are read only in FormInitialize, where they are copied into the
    ''' database access object, so they must be set before ShowDialog_Renamed is called.
    ''' </summary>
    Private m_bAttestation As Boolean      '認証設定
    Private m_strUserName As String    'ユーザー名称
    Private m_strPassword As String    'パスワード名称
    Private m_strDatabaseName As String    'データベース名称
    Private m_lngConnectionTime As Integer    '接続タイムアウト設定
    Private m_intRetryCount As Short         'リトライ回数
    Private m_strActionID As String    'アクション識別名称
    Private m_lngSQLTimeout As Integer    'SQLタイムアウト設定

    ''' <summary>
    ''' The ★ fields work both ways: FormInitialize uses them to restore the previous choice, and
    ''' cmdOK_Click overwrites them with the user's new choice.
    ''' </summary>
    Private m_strTagName As String     '★ダイアログボックスパラメータ「タグ名」
    Private m_strTagType As String     '★ダイアログボックスパラメータ「タグタイプ」
    Private m_strTagDescription As String  '★ダイアログボックスパラメータ「タグ説明文」
    Private m_strNodeName As String    '★ダイアログボックスパラメータ「局名」
    Private m_strMachineName As String     '★ダイアログボックスパラメータ「機器名」
    Private m_strSymbolDeviceName As String        '★ダイアログボックスパラメータ「デバイスアドレス名」
    Private m_intSymbolDataType As Short      '★ダイアログボックスパラメータ「タグにデータタイプ」
    Private m_intSymbolDataSize As Short      '★ダイアログボックスパラメータ「データ個数」
    ''' <summary>
    ''' Decides both which tags FormInitialize filters out and whether cmdOK_Click closes the
    ''' dialog.
    ''' </summary>
    Private m_bAdditionRequest As Boolean     '★ダイアログボックスパラメータ「タグ追加依頼」
    Private m_strOKCaption As String       '★ダイアログボックスパラメータ「OKボタン名称」
    Private m_strCancelCaption As String    '★ダイアログボックスパラメータ「取消しボタン名称」
    ''' <summary>
    ''' Set to True by cmdOK_Click and False by cmdCancel_Click, so the caller can tell after the
    ''' modal dialog returns how it was ended.
    ''' </summary>
    Private m_bOKButtonStatus As Boolean      '★ダイアログボックスパラメータ「ダイアログボックス終了理由」


    '◆メンバー変数定義
    Private m_bAdditionStatus As Boolean       'タグ追加処理状態
    Private m_cDBAccess As clsDBAccessDataCollection        'データベースアクセスオブジェクト
    ''' <summary>
    ''' Both tag arrays are used from index 1 upward; index 0 is only a placeholder, and entries may
    ''' be set to Nothing when filtered out.
    ''' </summary>
    Private m_cTag() As clsTagManagement       'データベースに登録されているタグマネージメントオブジェクト集合
    Private m_cEntryTag() As clsTagManagement      'すでに登録されているプレート上のタグマネージメントオブジェクト集合
    ''' <summary>
    ''' Stays Nothing until a tag is selected in the combo box, and cmdOK_Click does nothing while
    ''' it is Nothing.
    ''' </summary>
    Private m_cCurrentTag As clsTagManagement      '現在のタグオブジェクト
    ''' <summary>
    ''' The flag is passed ByRef, so a handler can set it to False to make cmdOK_Click close the
    ''' dialog instead of keeping it open.
    ''' </summary>
    Public Event AdditionButtonClick(ByRef AdditionRequest As Boolean)

    '◆関数名：　　cmbTagName_SelectedIndexChanged()
    '◆機能:コンボボックスの項目選択イベント
    '◆引数：eventSender：イベント発生オブジェクト
    '　　　 eventArgs　:イベント引数
    '********************************

    Private Sub cmbTagName_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbTagName.SelectedIndexChanged
        '*****************************
        '変数定義
        '*****************************
        Dim strTagType As String
        Dim strText As String
        Dim strResult() As String
        Dim lngNowTagCount As Short
        strText = ""
        ' Any failure below, including an out-of-range index, jumps to the handler that shows the
        ' error text in a message box.
        On Error GoTo cmbTagName_SelectedIndexChanged_Error
        '現在のタグオブジェクトを取得します。

        For lngNowTagCount = 1 To UBound(m_cTag) Step 1
            If Not m_cTag(lngNowTagCount) Is Nothing Then
                If cmbTagName.Text = m_cTag(lngNowTagCount).TagName Then
                    Exit For
                End If
            End If
        Next

        '選択したタグのタイプを取得します。
        strTagType = UCase(m_cTag(lngNowTagCount).TagType)
        ' Types other than "A" or "D" leave strText as the empty string, so the type label is
        ' cleared.
        Select Case strTagType
            Case "A"
                strText = My.Resources.str135
            Case "D"
                strText = My.Resources.str136
        End Select


        'タグタイプを表示します。
        lblType.Text = strText

        'タグの説明文を表示します。
        txtDescription.Text = m_cTag(lngNowTagCount).TagDescription

        '現在のタグ情報を退避します。
        m_cCurrentTag = m_cTag(lngNowTagCount)
        ' Exit Sub keeps the normal path from falling into the error handler below.
        Exit Sub

' The error description is passed as the single message parameter.
cmbTagName_SelectedIndexChanged_Error:
        ReDim strResult(0)
        strResult(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, strResult), MsgBoxStyle.Exclamation, Text)
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' Nothing is saved until a tag has been chosen and the symbol control reports a valid
        ' check result.
        If m_cCurrentTag Is Nothing OrElse Not SymbolTreeBox.SymbolCheckResult Then Exit Sub
        m_strTagName = cmbTagName.Text
        m_strTagDescription = txtDescription.Text
        m_strNodeName = NodeListBox.NodeName
        m_strMachineName = MachineListBox.MachineName
        ' The device name joins node, machine and symbol with dots, e.g. node "N1", machine "M1",
        ' symbol "S" gives "N1.M1.S".
        m_strSymbolDeviceName = m_strNodeName & "." & m_strMachineName & "." & SymbolTreeBox.SymbolText
        m_intSymbolDataType = DataTypeTextBox.DataType
        ' The Decimal value is converted implicitly to Short because Option Strict is Off; a value
        ' above 32767 would raise an overflow.
        m_intSymbolDataSize = NumericUpDown.Value
        m_bOKButtonStatus = True
        m_bAdditionStatus = True
        ' The handler may change m_bAdditionRequest, and the check below reads the value it leaves
        ' behind.
        RaiseEvent AdditionButtonClick(m_bAdditionRequest)
        ' In add mode the dialog stays open for the next tag.
        If Not m_bAdditionRequest Then Me.Close()
    End Sub

    '◆関数名：　　cmdCancel_Click()
    '◆機能:「キャンセル」ボタンのクリックイベント
    '◆引数：eventSender：イベント発生オブジェクト
    '　　　 eventArgs　:イベント引数
    '********************************
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        'OKボタンの状態をFalse（「取消しボタン」Click）にセットします。
        m_bOKButtonStatus = False

        ' Closing the modal dialog returns control to ShowDialog_Renamed.
        Me.Close()
    End Sub

    '◆関数名：　　frmTagAssign_Load()
    '◆機能:フォームのLOADイベント
    '◆引数：eventSender：イベント発生オブジェクト
    '　　　 eventArgs　:イベント引数
    '********************************
    Private Sub frmTagAssign_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Errors re-raised by FormInitialize are caught here and shown as a message, so the form
        ' still opens.
        On Error GoTo frmTagAssign_Load_Error

        FormInitialize()

        Exit Sub

frmTagAssign_Load_Error:
        Dim strError(0) As String
        strError(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, strError), MsgBoxStyle.Exclamation, Text)

    End Sub

    '◆関数名：　　ShowDialog_Renamed()
    '◆機能:ダイアログ表示
    '◆引数：ByRef cEntryTag() As clsTagManagement
    '　　　　　cEntryTag():引数：プレート上のタグオブジェクト集合
    '◆戻り値：True: 成功
    '← 0　：失敗
    '********************************
    Public Function ShowDialog_Renamed(ByRef cEntryTag() As clsTagManagement) As Boolean
        '変数定義
        Dim lngEntryTagCount As Short
        ' On any error the function ends without assigning a result, so it returns False.
        On Error GoTo ShowDialog_Renamed_Error

        'すでに登録されているエントリータグオブジェクト集合のメモリを確保します。
        ReDim m_cEntryTag(0)
        ' Copies elements 1 to UBound one at a time, growing the array with each step; element 0
        ' stays Nothing, and an input with UBound 0 leaves only the placeholder.
        For lngEntryTagCount = 1 To UBound(cEntryTag) Step 1
            ReDim Preserve m_cEntryTag(lngEntryTagCount)
            m_cEntryTag(lngEntryTagCount) = cEntryTag(lngEntryTagCount)
        Next

        'ダイアログの表示
        Me.ShowDialog()
        ' Reached only after the modal dialog has closed, because ShowDialog blocks until then.
        Return True
ShowDialog_Renamed_Error:
    End Function

    '◆関数名：　　FormInitialize()
    '◆機能:フォームの初期化
    '********************************
    Private Sub FormInitialize()
        '*****************************
        '変数定義
        '*****************************
        Dim lngLastErrorNo As Integer
        Dim strErrorParam() As String
        Dim lngNowTagCount As Short
        Dim lngNowEntryTagCount As Short

        ' Errors here go to the handler at the end, which closes the database and passes the error
        ' on to frmTagAssign_Load.
        On Error GoTo FormInitialize_Error

        ' Gives GetLastError a one-element array to fill with message parameters.
        strErrorParam = New String() {""}


        'フォーム名称の定義
        Text = My.Resources.str131

        'エントリータグ枠名称の定義
        fraEntryTag.Text = My.Resources.str132

        'タグ名称の定義
        lblTagNameLabel.Text = My.Resources.str133

        'タイプ名称の定義
        lblTypeLabel.Text = My.Resources.str134

        '説明名称の定義
        lblDescriptionLabel.Text = My.Resources.str138

        'タグで登録するシンボル／デバイスアドレス枠名称の定義
        fraSymbolDevice.Text = My.Resources.str139

        '局名名称の定義
        lblNodeNameLabel.Text = My.Resources.str140

        '機器名名称の定義
        lblMachineNameLabel.Text = My.Resources.str141

        'デバイスアドレス名称の定義
        lblSymbolFullPathLabel.Text = My.Resources.str142

        'データタイプ名称の定義
        lblDataTypeLabel.Text = My.Resources.str143

        'データ個数名称の定義
        lblDataSizeLabel.Text = My.Resources.str144

        'OKボタン名称の定義
        cmdOK.Text = m_strOKCaption

        '取消しボタン名称の定義
        cmdCancel.Text = m_strCancelCaption


        '機器プロパティに局オブジェクトをセットします。
        MachineListBox.NodeControl = NodeListBox


        '(2-10)シンボルツリープロパティをセットします。

        With SymbolTreeBox
            .GroupStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle
            .SymbolStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle
            .EnableGroup = False
            .EnableGroupArraySymbol = True
            .SelectFirstSymbol = False
            ' Links the symbol tree to the machine list, data type box and numeric box so that a
            ' symbol choice updates those controls.
            .MachineListControl = MachineListBox
            .DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModalMode
            .DataTypeTextControl = DataTypeTextBox
            .NumericUpDownControl = NumericUpDown
        End With

        DataTypeTextBox.DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModalMode
        DataTypeTextBox.SupportLevel = SymbolIconLib.DataTypeTextBox.SupportLevelType.SupportLevelDefault
        ' Initialized after the links are set, because MachineListBox depends on NodeListBox
        ' through NodeControl.
        NodeListBox.Init()

        'データベースアクセスオブジェクトのメモリを確保します。
        m_cDBAccess = New clsDBAccessDataCollection

        'データベースアクセスオブジェクトのプロパティをセットします。
        With m_cDBAccess
            .SQLServerName = m_strSQLServerName
            .Attestation = m_bAttestation
            .UserName = m_strUserName
            .Password = m_strPassword
            .DatabaseName = m_strDatabaseName
            .ConnectionTime = m_lngConnectionTime
            .RetryCount = m_intRetryCount
            ' The tags are read from this table.
            .DBTableName = "A_ProcessTagDevice"
            .ActionId = m_strActionID
            .SQLTimeout = m_lngSQLTimeout
        End With

        'タグオブジェクトのメモリを確保します。
        ReDim m_cTag(0)
        ' Index 0 gets a placeholder object; LoadTagParameter fills the array, and every loop
        ' below starts at 1.
        m_cTag(0) = New clsTagManagement

        'データベースをオープンします。

        If m_cDBAccess.DbOpen = 0 Then
            'データベースからタグパラメータを読み込みます。
            If m_cDBAccess.LoadTagParameter(m_cTag) <> 0 Then
                ' A failed load is reported but not fatal: the database is still closed, and
                ' initialization goes on with whatever m_cTag holds.
                GetLastError(lngLastErrorNo, strErrorParam)
                MsgBox(GetProEasyMessage(lngLastErrorNo, strErrorParam), MsgBoxStyle.Exclamation, Text)
            End If
            'データベースをクローズします。
            m_cDBAccess.DbClose()
        Else
            ' If the database cannot be opened, the message is shown and initialization stops,
            ' leaving the combo box empty and the node and symbol controls unset.
            GetLastError(lngLastErrorNo, strErrorParam)
            MsgBox(GetProEasyMessage(lngLastErrorNo, strErrorParam), MsgBoxStyle.Exclamation, Text)
            ' Stops before the filtering loops, so the tag list is never filtered or shown.
            Exit Sub
        End If

        ' Removes tags already on the plate. Example: placed tags T1 and T2, database tags T1, T2
        ' and T3; in add mode only T3 remains, and in edit mode with m_strTagName = "T2", both T2
        ' and T3 remain.
        For lngNowTagCount = 1 To UBound(m_cTag) Step 1
            For lngNowEntryTagCount = 1 To UBound(m_cEntryTag) Step 1
                If Not m_cTag(lngNowTagCount) Is Nothing Then
                    If m_cTag(lngNowTagCount).TagName = m_cEntryTag(lngNowEntryTagCount).TagName Then
                        ' The Nothing check sits inside the inner loop, so once a tag is removed,
                        ' later entry tags no longer compare against it.
                        If m_bAdditionRequest = True Then
                            'タグ追加依頼中
                            m_cTag(lngNowTagCount) = Nothing
                        Else
                            '編集依頼中
                            If m_strTagName <> m_cTag(lngNowTagCount).TagName Then
                                '編集したタグ名と一致しない場合
                                'タグオブジェクトを残さない
                                m_cTag(lngNowTagCount) = Nothing
                            End If
                        End If
                    End If
                End If
            Next
        Next

        'タグコンテンツを設定するにより、コンボボックスからタグオブジェクト名称を表示します。
        For lngNowTagCount = 1 To UBound(m_cTag) Step 1
            ' Entries set to Nothing by the filter are skipped, so the combo box lists only the
            ' tags that remain.
            If Not m_cTag(lngNowTagCount) Is Nothing Then
                cmbTagName.Items.Add(m_cTag(lngNowTagCount).TagName)
            End If
        Next

        '局名を設定します。
        If Not m_strNodeName Is Nothing Then
            ' A Nothing node name leaves the node control on its own default.
            NodeListBox.NodeName = m_strNodeName
        End If

        ' The machine, symbol, data type and count are restored only when the node control reports
        ' back the same name it was given.
        If NodeListBox.NodeName = m_strNodeName Then
            NodeListBox.NodeName = m_strNodeName
            '機器名を設定する
            MachineListBox.MachineName = m_strMachineName
            'シンボルツリープロパティをセットします。
            SymbolTreeBox.SymbolText = m_strSymbolDeviceName
            'シンボルデータタイププロパティをセットします。
            SymbolTreeBox.DataType = m_intSymbolDataType
            'シンボルデータ個数プロパティをセットします。
            SymbolTreeBox.DataCount = m_intSymbolDataSize
        End If

        ' When no node was passed in, the node chosen by the control is kept as the parameter.
        If m_strNodeName Is Nothing Then
            m_strNodeName = NodeListBox.NodeName
        End If

        ' In edit mode, setting Text to the stored tag name selects the matching item, which runs
        ' cmbTagName_SelectedIndexChanged; errors from this step are ignored.
        If m_bAdditionRequest = False Then
            'タグ名を設定します。
            On Error Resume Next
            cmbTagName.Text = m_strTagName
            On Error GoTo 0

        Else
            '◆ADDボタンをセットされた場合---------------------------------------
            If cmbTagName.Items.Count > 0 Then
                ' In add mode the first remaining tag is preselected, which fills in the type,
                ' description and current tag through the selection event.
                cmbTagName.SelectedIndex = 0
            End If
            '--------------------------------------------------------------------
        End If
        Exit Sub

FormInitialize_Error:
        ' The error number is kept before Err.Clear, because clearing would lose it.
        Dim lngErrorNumber As Object
        lngErrorNumber = Err.Number

        If Not m_cDBAccess Is Nothing Then
            m_cDBAccess.DbClose()
        End If

        ' The database is closed, then the same error number is raised again so the Load handler
        ' shows it.
        Err.Clear()
        Err.Raise(lngErrorNumber)
    End Sub


#Region "プロパティ定義"

    ''' <summary>
    ''' The connection properties only store values; they take effect when FormInitialize copies
    ''' them into the database access object.
    ''' </summary>
    Public Property SQLServerName() As String
        Get
            Return m_strSQLServerName
        End Get
        Set(ByVal Value As String)
            m_strSQLServerName = Value
        End Set
    End Property

    Public Property Attestation() As Boolean
        Get
            Return m_bAttestation
        End Get
        Set(ByVal Value As Boolean)
            m_bAttestation = Value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return m_strUserName
        End Get
        Set(ByVal Value As String)
            m_strUserName = Value
        End Set
    End Property

    Public Property Password() As String
        Get
            Return m_strPassword
        End Get
        Set(ByVal Value As String)
            m_strPassword = Value
        End Set
    End Property

    Public Property DatabaseName() As String
        Get
            Return m_strDatabaseName
        End Get
        Set(ByVal Value As String)
            m_strDatabaseName = Value
        End Set
    End Property

    Public Property ConnectionTime() As Integer
        Get
            Return m_lngConnectionTime
        End Get
        Set(ByVal Value As Integer)
            m_lngConnectionTime = Value
        End Set
    End Property

    Public Property RetryCount() As Short
        Get
            Return m_intRetryCount
        End Get
        Set(ByVal Value As Short)
            m_intRetryCount = Value
        End Set
    End Property

    Public Property ActionId() As String
        Get
            Return m_strActionID
        End Get
        Set(ByVal Value As String)
            m_strActionID = Value
        End Set
    End Property

    ''' <summary>
    ''' TagName is both the input used to reselect the tag being edited and the output written by
    ''' cmdOK_Click.
    ''' </summary>
    Public Property TagName() As String
        Get
            Return m_strTagName
        End Get
        Set(ByVal Value As String)
            m_strTagName = Value
        End Set
    End Property

    Public Property TagType() As String
        Get
            Return m_strTagType
        End Get
        Set(ByVal Value As String)
            m_strTagType = Value
        End Set
    End Property

    Public Property TagDescription() As String
        Get
            Return m_strTagDescription
        End Get
        Set(ByVal Value As String)
            m_strTagDescription = Value
        End Set
    End Property

    Public Property NodeName() As String
        Get
            Return m_strNodeName
        End Get
        Set(ByVal Value As String)
            m_strNodeName = Value
        End Set
    End Property

    Public Property MachineName() As String
        Get
            Return m_strMachineName
        End Get
        Set(ByVal Value As String)
            m_strMachineName = Value
        End Set
    End Property

    ''' <summary>
    ''' SymbolDeviceName is passed to the symbol tree as given and returned from cmdOK_Click as the
    ''' dotted node.machine.symbol string.
    ''' </summary>
    Public Property SymbolDeviceName() As String
        Get
            Return m_strSymbolDeviceName
        End Get
        Set(ByVal Value As String)
            m_strSymbolDeviceName = Value
        End Set
    End Property

    Public Property SymbolDataType() As Short
        Get
            Return m_intSymbolDataType
        End Get
        Set(ByVal Value As Short)
            m_intSymbolDataType = Value
        End Set
    End Property

    Public Property SymbolDataSize() As Short
        Get
            Return m_intSymbolDataSize
        End Get
        Set(ByVal Value As Short)
            m_intSymbolDataSize = Value
        End Set
    End Property

    ''' <summary>
    ''' Read OKButtonStatus after ShowDialog_Renamed returns to find out whether the user confirmed
    ''' or cancelled.
    ''' </summary>
    Public Property OKButtonStatus() As Boolean
        Get
            Return m_bOKButtonStatus
        End Get
        Set(ByVal Value As Boolean)
            m_bOKButtonStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' AdditionRequest must be set before the dialog loads, because FormInitialize reads it to
    ''' filter the tag list.
    ''' </summary>
    Public Property AdditionRequest() As Boolean
        Get
            Return m_bAdditionRequest
        End Get
        Set(ByVal Value As Boolean)
            m_bAdditionRequest = Value
        End Set
    End Property

    Public Property OKCaption() As String
        Get
            Return m_strOKCaption
        End Get
        Set(ByVal Value As String)
            m_strOKCaption = Value
        End Set
    End Property

    Public Property CancelCaption() As String
        Get
            Return m_strCancelCaption
        End Get
        Set(ByVal Value As String)
            m_strCancelCaption = Value
        End Set
    End Property

    ''' <summary>
    ''' AdditionStatus is set to True by cmdOK_Click and never reset by this form.
    ''' </summary>
    Public Property AdditionStatus() As Boolean
        Get
            Return m_bAdditionStatus
        End Get
        Set(ByVal Value As Boolean)
            m_bAdditionStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' SQLTimeout is copied into the database access object together with the other connection
    ''' settings.
    ''' </summary>
    Public Property SQLTimeout() As Integer
        Get
            Return m_lngSQLTimeout
        End Get
        Set(ByVal Value As Integer)
            m_lngSQLTimeout = Value
        End Set
    End Property
#End Region

End Class
