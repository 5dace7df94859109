' Wraps a database connection form in a user control exposed to COM: text boxes for server, user
' name and password, a two-entry combo box, a read-only database-name label, and Connect and
' Details buttons. Almost every public property reads or writes a child control directly, so the
' controls themselves hold the state; only the connection time, retry count and SQL timeout live
' in private fields. User actions on the children are forwarded as the control's own events,
' always with the control as sender. The Connect button calls DbOpen on a modDbAccess instance
' with the current property values and reports its result through ConnectionClick. The Details
' button exchanges the three numeric settings with a modal dialog and raises a change event for
' each setting that comes back different.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices

''' <summary>
''' ComClass registers the class for COM clients under these three GUIDs, so the values must stay
''' fixed once clients have been built against them.
''' </summary>
<ComClass(DBConnection.ClassId, DBConnection.InterfaceId, DBConnection.EventsId)> _
Public Class DBConnection
    Public Const ClassId As String = "DFBEC6AA-9EEA-462E-8383-42A6CA00168C"
    Public Const InterfaceId As String = "E6570E04-6FAF-4451-B101-AE6B69471975"
    Public Const EventsId As String = "3D34FF61-F26F-4709-B1CB-410BBE23CB80"

    ''' <summary>
    ''' The system colors as OLE values, so FromOle returns the color of the current scheme. The
    ''' enable value matches the text boxes' Window color and the disable value matches the labels'
    ''' Control color.
    ''' </summary>
    Private ReadOnly constEnableBackColor As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window)    '有効背景色
    ''' <summary>
    ''' Stored as OLE integers like the enable color, so they can be passed straight to FromOle and
    ''' used as the default values in WriteProperties.
    ''' </summary>
    Private ReadOnly constDisableBackColor As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)   '無効背景色
    Private ReadOnly constDefaultForeColor As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.ControlText)
    Private Const SERVER_NAME_CAPTION As Short = 101
    Private Const ATTESTATION_CAPTION As Short = 102
    Private Const USER_NAME_CAPTION As Short = 103
    Private Const PASSWORD_CAPTION As Short = 104
    Private Const DATABASE_NAME_CAPTION As Short = 105
    Private Const SQL_SERVER_CAPTION As Short = 106
    Private Const WINDOWS_CAPTION As Short = 107
    Private Const CONNECT_CAPTION As Short = 108
    Private Const DETAILS_CAPTION As Short = 109
    Private Const TABLE_UNIT_CAPTION As Short = 110
    Private Const DAY_CAPTION As Short = 111
    Private Const MONTH_CAPTION As Short = 112
    Private Const YEAR_CAPTION As Short = 113
    ''' <summary>
    ''' These defaults are used in two places: UserControl_Initialize sets them as starting values,
    ''' and UserControl_WriteProperties passes them as the default arguments. Changing one therefore
    ''' changes both the starting value and the value treated as the default when saving.
    ''' </summary>
    Private Const constServerName As String = "(local)\SQLEXPRESS"    '既定サーバ名
    Private Const constDBName As String = "MESActionDB"                  '既定DB名
    Private Const constDefaultConnTime As Short = 10        '既定接続時間
    Private Const constDefaultRetryCnt As Short = 3         '既定リトライ回数
    Private Const constDefaultSQLTimeout As Short = 30      '既定SQLタイムアウト
    ''' <summary>
    ''' Backing field for ConnectionTime. Like the retry and timeout fields below, it takes any
    ''' value it is given without a range check.
    ''' </summary>
    Private m_lngConnectionTime As Integer
    Private m_intRetryCount As Short
    Private m_bTableUnitEnable As Boolean
    Private m_bTableUnitVisible As Boolean
    Private m_lngSQLTimeout As Integer


    <ProgId("ConnectionClickEventArgs_NET.ConnectionClickEventArgs")> _
    Public NotInheritable Class ConnectionClickEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Carries the Short returned by DbOpen to ConnectionClick listeners. The ByRef constructor
        ''' parameter is copied into this field, so the event args do not track the caller's
        ''' variable.
        ''' </summary>
        Public intResult As Short
        Sub New(ByRef intResult As Short)
            Me.intResult = intResult
        End Sub
    End Class

    <ProgId("TableUnitClickEventArgs_NET.TableUnitClickEventArgs")> _
    Public NotInheritable Class TableUnitClickEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Copies the option index given to optTableUnit_Click, so listeners can tell which option
        ''' was clicked.
        ''' </summary>
        Public Index As Short
        Sub New(ByRef Index As Short)
            Me.Index = Index
        End Sub
    End Class

    ''' <summary>
    ''' Every event below except TableUnitClick and ConnectionClick is raised with Nothing as its
    ''' EventArgs, so handlers must not dereference e.
    ''' </summary>
    Delegate Sub ServerNameChangeEventHandler(Sender As Object, e As EventArgs)
    Public Event ServerNameChange As ServerNameChangeEventHandler

    Delegate Sub ServerNameLostFocusEventHandler(Sender As Object, e As EventArgs)
    Public Event ServerNameLostFocus As ServerNameLostFocusEventHandler

    Delegate Sub AttestationChangeEventHandler(Sender As Object, e As EventArgs)
    Public Event AttestationChange As AttestationChangeEventHandler

    Delegate Sub UserNameChangeEventHandler(Sender As Object, e As EventArgs)
    Public Event UserNameChange As UserNameChangeEventHandler

    Delegate Sub UserNameLostFocusEventHandler(Sender As Object, e As EventArgs)
    Public Event UserNameLostFocus As UserNameLostFocusEventHandler

    Delegate Sub PasswordChangeEventHandler(Sender As Object, e As EventArgs)
    Public Event PasswordChange As PasswordChangeEventHandler

    Delegate Sub PasswordLostFocusEventHandler(Sender As Object, e As EventArgs)
    Public Event PasswordLostFocus As PasswordLostFocusEventHandler

    Delegate Sub TableUnitClickEventHandler(Sender As Object, e As TableUnitClickEventArgs)
    Public Event TableUnitClick As TableUnitClickEventHandler

    Delegate Sub ConnectionClickEventHandler(Sender As Object, e As ConnectionClickEventArgs)
    Public Event ConnectionClick As ConnectionClickEventHandler

    Delegate Sub ConnectionTimeChangeEventHandler(Sender As Object, e As EventArgs)
    Public Event ConnectionTimeChange As ConnectionTimeChangeEventHandler

    Delegate Sub RetryCountChangeEventHandler(Sender As Object, e As EventArgs)
    Public Event RetryCountChange As RetryCountChangeEventHandler

    Delegate Sub SQLTimeoutChangeEventHandler(Sender As Object, e As EventArgs)
    Public Event SQLTimeoutChange As SQLTimeoutChangeEventHandler

    ''' <summary>
    ''' One instance per control. cmdConnection_Click uses it to open the connection and then close
    ''' it.
    ''' </summary>
    Dim modDbAccess As modDbAccess

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        ' Created before InitializeComponent, so it already exists when designer-wired handlers
        ' start firing during initialization.
        modDbAccess = New modDbAccess

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UserControl_Initialize()

    End Sub

    ''' <summary>
    ''' Copies the three numeric settings into a new frmDetailSetting, shows it modally, then reads
    ''' them back. Each setting is assigned, and its change event raised, only when the returned
    ''' value differs. For example, if ConnectionTime is 10 and the dialog returns 15,
    ''' ConnectionTimeChange fires; if RetryCount goes in and comes back as 3, RetryCountChange does
    ''' not fire.
    ''' </summary>
    Private Sub cmdDetailsSetting_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDetailsSetting.Click
        ' 詳細設定のオブジェクトを生成
        Dim frmDetailSetting As New frmDetailSetting

        ' サーバー接続時間を詳細設定に反映
        frmDetailSetting.ServerConnectionTime = Me.ConnectionTime
        ' リトライ回数を詳細設定に反映
        frmDetailSetting.RetryCount = Me.RetryCount
        ' SQLタイムアウトを詳細設定に反映
        frmDetailSetting.SQLTimeout = Me.SQLTimeout

        ' モーダルで画面を表示
        VB6.ShowForm(frmDetailSetting, 1, Me.ParentForm)

        ' The comparison only runs after ShowForm returns. Because the form is shown modally, the
        ' user has closed it by this point.
        If Not Me.ConnectionTime = frmDetailSetting.ServerConnectionTime Then
            ' 返ってきたサーバー接続時間を格納
            Me.ConnectionTime = frmDetailSetting.ServerConnectionTime
            RaiseEvent ConnectionTimeChange(Me, Nothing)
        End If

        If Not Me.RetryCount = frmDetailSetting.RetryCount Then
            ' 返ってきたリトライ回数を格納
            Me.RetryCount = frmDetailSetting.RetryCount
            RaiseEvent RetryCountChange(Me, Nothing)
        End If

        If Not Me.SQLTimeout = frmDetailSetting.SQLTimeout Then

            ' 返ってきたSQLタイムアウトを格納
            Me.SQLTimeout = frmDetailSetting.SQLTimeout
            RaiseEvent SQLTimeoutChange(Me, Nothing)
        End If

        ' オブジェクト解放
        frmDetailSetting.Dispose()
        ' The form has already been disposed, so nothing may read its properties after this line.
        frmDetailSetting = Nothing

    End Sub

    ''' <summary>
    ''' Loads the captions from resources and fills the combo box with exactly two items. It then
    ''' applies the default server name, database name and numeric settings.
    ''' </summary>
    Private Sub UserControl_Initialize()

        lblServerNameLabel.Text = My.Resources.str101
        lblAttestationLabel.Text = My.Resources.str102
        lblUserNameLabel.Text = My.Resources.str103
        lblPasswordLabel.Text = My.Resources.str104
        lblDatabaseNameLabel.Text = My.Resources.str105
        With cmbAttestation
            .Items.Add(My.Resources.str106)
            .Items.Add(My.Resources.str107)
            ' Selecting index 1 fires cmbAttestation_SelectedIndexChanged. That handler disables
            ' the user-name and password boxes, so the control starts with those fields
            ' unavailable.
            .SelectedIndex = 1
        End With
        cmdConnection.Text = My.Resources.str108
        cmdDetailsSetting.Text = My.Resources.str109
        txtServerName.Text = constServerName
        lblDatabaseName.Text = constDBName
        txtUserName.BackColor = System.Drawing.ColorTranslator.FromOle(constDisableBackColor)
        txtPassword.BackColor = System.Drawing.ColorTranslator.FromOle(constDisableBackColor)
        ConnectionTime = constDefaultConnTime '10
        RetryCount = constDefaultRetryCnt '3
        SQLTimeout = constDefaultSQLTimeout '30
        ' These flags are set here, but the TableUnit properties below do not read them.
        m_bTableUnitEnable = True
        m_bTableUnitVisible = True
    End Sub

    ''' <summary>
    ''' PropBag is late bound, so each WriteProperty call is resolved at run time. Every call passes
    ''' a name, the current value and a default. Colors go in as OLE integers, so they can be
    ''' compared against the OLE defaults captured in the fields above.
    ''' </summary>
    Private Sub UserControl_WriteProperties(ByRef PropBag As Object)

        With PropBag
            ' サーバー名項目の情報を書く
            .WriteProperty("ServerNameEnable", Me.ServerNameEnable, True)
            .WriteProperty("ServerName", Me.ServerName, Nothing)
            ' ToOle turns the Color property back into the same integer form as
            ' constEnableBackColor. Values that match the scheme's Window color therefore match
            ' the default.
            .WriteProperty("ServerNameBackColor", System.Drawing.ColorTranslator.ToOle(Me.ServerNameBackColor), constEnableBackColor)
            .WriteProperty("ServerNameForeColor", System.Drawing.ColorTranslator.ToOle(Me.ServerNameForeColor), constDefaultForeColor)
            ' 認証項目の情報を書く
            .WriteProperty("AttestationEnable", Me.AttestationEnable, True)
            .WriteProperty("AttestationBackColor", System.Drawing.ColorTranslator.ToOle(Me.AttestationBackColor), constEnableBackColor)
            .WriteProperty("AttestationForeColor", System.Drawing.ColorTranslator.ToOle(Me.AttestationForeColor), constDefaultForeColor)
            ' The default listed here is 0, while UserControl_Initialize selects index 1.
            .WriteProperty("AttestationListIndex", Me.AttestationListIndex, 0)
            .WriteProperty("Attestation", Me.Attestation, Nothing)
            ' ユーザー名項目の情報を書く
            .WriteProperty("UserNameEnable", Me.UserNameEnable, True)
            .WriteProperty("UserName", Me.UserName, Nothing)
            .WriteProperty("UserNameBackColor", System.Drawing.ColorTranslator.ToOle(Me.UserNameBackColor), constEnableBackColor)
            .WriteProperty("UserNameForeColor", System.Drawing.ColorTranslator.ToOle(Me.UserNameForeColor), constDefaultForeColor)
            ' パスワード項目の情報を書く
            .WriteProperty("PasswordEnable", Me.PasswordEnable, True)
            .WriteProperty("Password", Me.Password, Nothing)
            .WriteProperty("PasswordBackColor", System.Drawing.ColorTranslator.ToOle(Me.PasswordBackColor), constEnableBackColor)
            .WriteProperty("PasswordForeColor", System.Drawing.ColorTranslator.ToOle(Me.PasswordForeColor), constDefaultForeColor)
            ' データベース項目の情報を書く
            .WriteProperty("DatabaseNameEnable", Me.DatabaseNameEnable, True)
            .WriteProperty("DatabaseName", Me.DatabaseName, Nothing)
            ' The database name is shown in a label, so its default background is the Control
            ' color rather than the Window color used for the text boxes.
            .WriteProperty("DatabaseNameBackColor", System.Drawing.ColorTranslator.ToOle(Me.DatabaseNameBackColor), constDisableBackColor)
            .WriteProperty("DatabaseNameForeColor", System.Drawing.ColorTranslator.ToOle(Me.DatabaseNameForeColor), constDefaultForeColor)
            ' 接続項目の情報を書く
            .WriteProperty("ConnectionEnable", Me.ConnectionEnable, True)
            ' 詳細設定項目の情報を書く
            .WriteProperty("DetailsSettingEnable", Me.DetailsSettingEnable, True)
            ' サーバー接続時間の情報を書く
            .WriteProperty("ConnectionTime", Me.ConnectionTime, constDefaultConnTime)
            ' リトライ回数の情報を書く
            .WriteProperty("RetryCount", Me.RetryCount, constDefaultRetryCnt)
            ' SQLタイムアウトの情報を書く
            .WriteProperty("SQLTimeout", Me.SQLTimeout, constDefaultSQLTimeout)
        End With
    End Sub

    ''' <summary>
    ''' Fires on every keystroke and on any assignment to ServerName, including the one made during
    ''' initialization.
    ''' </summary>
    Private Sub txtServerName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtServerName.TextChanged
        RaiseEvent ServerNameChange(Me, Nothing)
    End Sub

    Private Sub txtServerName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtServerName.Leave
        RaiseEvent ServerNameLostFocus(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Index 0 makes the user-name and password boxes editable with the Window background. Index 1
    ''' disables them with the Control background. For any other index, such as -1 after the
    ''' selection is cleared, neither branch runs and the boxes keep their state, but
    ''' AttestationChange is still raised.
    ''' </summary>
    Private Sub cmbAttestation_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbAttestation.SelectedIndexChanged
        Select Case cmbAttestation.SelectedIndex
            Case 0
                Me.UserNameEnable = True
                Me.UserNameBackColor = System.Drawing.ColorTranslator.FromOle(constEnableBackColor)
                Me.PasswordEnable = True
                Me.PasswordBackColor = System.Drawing.ColorTranslator.FromOle(constEnableBackColor)
            Case 1
                Me.UserNameEnable = False
                Me.UserNameBackColor = System.Drawing.ColorTranslator.FromOle(constDisableBackColor)
                Me.PasswordEnable = False
                Me.PasswordBackColor = System.Drawing.ColorTranslator.FromOle(constDisableBackColor)
        End Select
        RaiseEvent AttestationChange(Me, Nothing)
    End Sub

    Private Sub txtUserName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUserName.TextChanged

        RaiseEvent UserNameChange(Me, Nothing)
    End Sub

    Private Sub txtUserName_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUserName.Leave
        RaiseEvent UserNameLostFocus(Me, Nothing)
    End Sub

    Private Sub txtPassword_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPassword.TextChanged
        RaiseEvent PasswordChange(Me, Nothing)
    End Sub

    Private Sub txtPassword_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPassword.Leave

        RaiseEvent PasswordLostFocus(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Wraps the option index in TableUnitClickEventArgs so listeners receive which option was
    ''' clicked.
    ''' </summary>
    Private Sub optTableUnit_Click(ByRef Index As Short)
        RaiseEvent TableUnitClick(Me, New TableUnitClickEventArgs(Index))
    End Sub

    ''' <summary>
    ''' Tries a connection with the current field values. On a zero result it closes the connection
    ''' again straight away, then reports the result to the host through ConnectionClick.
    ''' </summary>
    Private Sub cmdConnection_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdConnection.Click
        On Error GoTo L0
        ' 接続結果を保存
        Dim intResult As Short

        ' SQL発行関数戻り値
        Dim strSQLCmd As String = ""

        ' Both buttons are disabled for the duration of DbOpen, so neither a second connect nor a
        ' settings change can start during the attempt.
        ConnectionEnable = False
        DetailsSettingEnable = False
        ' DB接続
        intResult = modDbAccess.DbOpen(ServerName, _
                                       IIf(AttestationListIndex <> 0, True, False), _
                                       UserName, _
                                       Password, _
                                       DatabaseName, _
                                       ConnectionTime, _
                                       strSQLCmd, _
                                       SQLTimeout)
        If intResult = 0 Then
            ' DB切断
            modDbAccess.DbClose()
        End If
        ConnectionEnable = True
        DetailsSettingEnable = True
        ' The host learns the outcome only through this event, reading intResult from the event
        ' args. ConnectionClickEventArgs is raised only on this path.
        RaiseEvent ConnectionClick(Me, New ConnectionClickEventArgs(intResult))
        Exit Sub

' Reached when an error is raised after On Error GoTo. It closes the connection and leaves without
' raising ConnectionClick or running the re-enable lines above.
L0:
        modDbAccess.DbClose()
    End Sub

    '********************************************************************
    '   機能：DB接続ユーザーコントロールの項目取得、設定プロパティ
    '   引数：無し
    '   戻値：各項目の取得、設定値
    '********************************************************************

    Public Property ServerNameEnable As Boolean
        Get
            ' Each property below that names a child control reads or writes that control
            ' directly, so its value always reflects what is on screen and there is no separate
            ' cached copy to keep in sync.
            Return txtServerName.Enabled
        End Get
        Set
            txtServerName.Enabled = value
        End Set
    End Property

    Public Property ServerName As String
        Get
            Return txtServerName.Text
        End Get
        Set
            txtServerName.Text = Value
        End Set
    End Property

    Public Property ServerNameBackColor As Color
        Get
            Return txtServerName.BackColor
        End Get
        Set
            txtServerName.BackColor = value
        End Set
    End Property

    Public Property ServerNameForeColor As Color
        Get
            Return txtServerName.ForeColor
        End Get
        Set
            txtServerName.ForeColor = Value
        End Set
    End Property

    Public Property AttestationEnable As Boolean
        Get
            Return cmbAttestation.Enabled
        End Get
        Set
            cmbAttestation.Enabled = value
        End Set
    End Property

    Public Property AttestationBackColor As Color
        Get
            Return cmbAttestation.BackColor
        End Get
        Set
            cmbAttestation.BackColor = Value
        End Set
    End Property

    Public Property AttestationForeColor As Color
        Get
            Return cmbAttestation.ForeColor
        End Get
        Set
            cmbAttestation.ForeColor = Value
        End Set
    End Property

    Public Property AttestationListIndex As Short
        Get
            Return cmbAttestation.SelectedIndex
        End Get
        Set
            ' Assigning a new index fires cmbAttestation_SelectedIndexChanged, which enables or
            ' disables the user-name and password boxes. In Windows Forms, an index outside -1 to
            ' Items.Count - 1 throws ArgumentOutOfRangeException.
            cmbAttestation.SelectedIndex = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the displayed text of the selection. The setter selects the first item
    ''' whose text equals the value exactly. If no item matches, the selection is left unchanged and
    ''' no event fires. For example, passing the text of the first item selects index 0 and makes
    ''' the user-name and password boxes editable.
    ''' </summary>
    Public Property Attestation As String
        Get
            Return cmbAttestation.Text
        End Get
        Set
            Dim intLoopCnt As Short

            For intLoopCnt = 0 To cmbAttestation.Items.Count - 1
                ' GetItemString returns the item's display text, so the match is on what the user
                ' sees rather than on object identity.
                If VB6.GetItemString(Me.cmbAttestation, intLoopCnt) = Value Then
                    cmbAttestation.SelectedIndex = intLoopCnt
                    Exit For
                End If
            Next intLoopCnt
        End Set
    End Property

    Public Property UserNameEnable As Boolean
        Get
            Return txtUserName.Enabled
        End Get
        Set
            txtUserName.Enabled = value
        End Set
    End Property

    Public Property UserName As String
        Get
            Return txtUserName.Text
        End Get
        Set
            ' Assigning text here raises UserNameChange through the TextChanged handler, just as
            ' typing does.
            txtUserName.Text = Value
        End Set
    End Property

    Public Property UserNameBackColor As Color
        Get
            Return txtUserName.BackColor
        End Get
        Set
            txtUserName.BackColor = Value
        End Set
    End Property

    Public Property UserNameForeColor As Color
        Get
            Return txtUserName.ForeColor
        End Get
        Set
            txtUserName.ForeColor = Value
        End Set
    End Property

    Public Property PasswordEnable As Boolean
        Get
            Return txtPassword.Enabled
        End Get
        Set
            txtPassword.Enabled = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return txtPassword.Text
        End Get
        Set
            ' Like UserName, setting this raises PasswordChange.
            txtPassword.Text = Value
        End Set
    End Property

    Public Property PasswordBackColor As Color
        Get
            Return txtPassword.BackColor
        End Get
        Set
            txtPassword.BackColor = Value
        End Set
    End Property

    Public Property PasswordForeColor As Color
        Get
            Return txtPassword.ForeColor
        End Get
        Set
            txtPassword.ForeColor = Value
        End Set
    End Property

    Public Property DatabaseNameEnable As Boolean
        Get
            Return lblDatabaseName.Enabled
        End Get
        Set
            lblDatabaseName.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by a label, so the user cannot edit it and it changes only through this property or
    ''' the constDBName default. The value is passed to DbOpen as the database name.
    ''' </summary>
    Public Property DatabaseName As String
        Get
            Return lblDatabaseName.Text
        End Get
        Set
            lblDatabaseName.Text = Value
        End Set
    End Property

    Public Property DatabaseNameBackColor As Color
        Get
            Return lblDatabaseName.BackColor
        End Get
        Set
            lblDatabaseName.BackColor = Value
        End Set
    End Property

    Public Property DatabaseNameForeColor As Color
        Get
            Return lblDatabaseName.ForeColor
        End Get
        Set
            lblDatabaseName.ForeColor = Value
        End Set
    End Property

    'テーブル単位項目は、実装するかどうか未定です

    Public Property TableUnitEnable As Boolean
        Get
        End Get
        Set
        End Set
    End Property

    Public Property TableUnitVisible As Boolean
        Get
        End Get
        Set
        End Set
    End Property

    ''' <summary>
    ''' cmdConnection_Click turns this off and back on around the connection attempt, so a host
    ''' value set during that time is overwritten.
    ''' </summary>
    Public Property ConnectionEnable As Boolean
        Get
            Return cmdConnection.Enabled
        End Get
        Set
            cmdConnection.Enabled = value
        End Set
    End Property

    Public Property DetailsSettingEnable As Boolean
        Get
            Return cmdDetailsSetting.Enabled
        End Get
        Set
            cmdDetailsSetting.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to DbOpen as the connection time and exchanged with frmDetailSetting. Setting it
    ''' directly does not raise ConnectionTimeChange; only the Details dialog does.
    ''' </summary>
    Public Property ConnectionTime As Integer
        Get
            Return m_lngConnectionTime
        End Get
        Set
            m_lngConnectionTime = value
        End Set
    End Property

    ''' <summary>
    ''' Stored and exchanged with the Details dialog, with any Short accepted. Direct assignment
    ''' does not raise RetryCountChange.
    ''' </summary>
    Public Property RetryCount As Short
        Get
            Return m_intRetryCount
        End Get
        Set
            m_intRetryCount = value
        End Set
    End Property

    ''' <summary>
    ''' Passed to DbOpen as its last argument. As with the other settings, only a changed value
    ''' returned from the Details dialog raises SQLTimeoutChange.
    ''' </summary>
    Public Property SQLTimeout As Integer
        Get
            Return m_lngSQLTimeout
        End Get
        Set
            m_lngSQLTimeout = value
        End Set
    End Property

End Class
