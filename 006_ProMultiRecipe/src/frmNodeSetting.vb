' Shows a dialog that lists controller nodes in a combo box so the user can pick one, and keeps
' the chosen node name and whether OK was pressed. On Load, FormInitialize sets the captions from
' resource strings and fills the list through LoadNPXNode, then preselects an entry. A caller may
' set NodeName before showing the form to preselect that node. After the form closes, the caller
' reads NodeName and OKButtonStatus. DefInstance provides one shared instance and rebuilds it once
' the old one is disposed.
Imports Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmNodeSetting
    Inherits System.Windows.Forms.Form
    '========================================================================================
    ' モジュール名          : frmNodeSetting
    ' 処理概要              : 制御局選択のダイアログ
    '                        プロジェクトファイルの制御局の設定用のデータを作成する
    '  戻り値              : None
    '  機能                : None
    '========================================================================================

#Region "Windows フォーム デザイナによって生成されたコード "
    Public Sub New()
        MyBase.New()
        ' The first instance built becomes the default instance only while DefInstance is creating
        ' it, or when this form type declares the assembly's entry point. Any error from that
        ' check is ignored.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'スタートアップ フォームについては、最初に作成されたインスタンスが既定インスタンスになります。
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
#End Region

#Region "アップグレード ウィザードのサポート コード"
    Private Shared m_vb6FormDefInstance As frmNodeSetting
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' The getter raises m_InitializingDefInstance around the constructor call, so New stores the
    ''' fresh instance as the default.
    ''' </summary>
    Public Shared Property DefInstance() As frmNodeSetting
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmNodeSetting()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmNodeSetting)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    '---<< メンバー変数定義 >>-------------------------------------------------------------

    '定数
    Private Const FORM_CAPTION As Short = 171        'フォームのキャプション
    ''' <summary>
    ''' These values are resource IDs passed to LoadResString for the caption texts.
    ''' </summary>
    Private Const NODE_CAPTION As Short = 172        '制御モジュールの設定というタイトル
    Private Const NODE_NAME_CAPTION As Short = 173   '局名というタイトル
    Private Const OK_CAPTION As Short = 174          'OK
    Private Const CANCEL_CAPTION As Short = 175      'キャンセル

    ''' <summary>
    ''' Holds the preselection set through NodeName, and later the text taken from the combo box on
    ''' OK.
    ''' </summary>
    Private m_strNodeName As String                  '局名
    Private m_bOKButtonStatus As Boolean             'OKイベント後のステータス

    '========================================================================================
    ' プロシージャ名    : frmNodeSetting_Load
    ' 処理概要          : 制御局選択ダイアログがロードされた時に処理を行なう
    '  戻り値          : None
    '  機能            : None
    '========================================================================================
    Private Sub frmNodeSetting_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Any error while initialising is shown as a message box, and the dialog stays open.
        On Error GoTo ErrorHandler

        'Form の初期化
        FormInitialize()
        Exit Sub

ErrorHandler:
        MsgBox(GetProEasyMessage(&HC0B00601, New String() {Err.Description}), MsgBoxStyle.Exclamation, Me.Text)

    End Sub

    '========================================================================================
    ' プロシージャ名     : FormInitialize
    ' 処理概要         : Formの初期化
    '  戻り値         : None
    '  機能           : None
    '========================================================================================
    Private Sub FormInitialize()

        Dim lResCount As Short          'LoadNPXNodeの戻り値

        'フォームのタイトル
        Me.Text = LoadResString(FORM_CAPTION)
        'フレームのタイトル
        Me.fraNodeName.Text = LoadResString(NODE_CAPTION)
        '局名
        Me.lblNodeNameLabel.Text = LoadResString(NODE_NAME_CAPTION)
        'OK
        Me.cmdOK.Text = LoadResString(OK_CAPTION)
        'キャンセル
        Me.cmdCancel.Text = LoadResString(CANCEL_CAPTION)

        'コンボボックスにPMC局のノード名を設定する
        lResCount = LoadNPXNode()

        ' Errors from preselecting are ignored; for example, SelectedIndex = 0 on an empty combo
        ' box, when node loading failed, would otherwise raise an error.
        On Error Resume Next

        '前に参加局が選択されていた場合、その局名を選択する
        If m_strNodeName <> vbNullString Then
            Me.cmbNodeName.Text = m_strNodeName
        Else
            '最初のコンボボックスを選択状態にしておく
            Me.cmbNodeName.SelectedIndex = 0
        End If
        ' Restores normal error handling after the selection step.
        On Error GoTo 0

    End Sub

    '========================================================================================
    ' プロシージャ名     : LoadNPXNode
    ' 処理概要         : PMC局のノード名をコンボボックスに設定する
    '  戻り値         : 成功時 0、失敗時 -1
    '  機能           : None
    '========================================================================================
    Private Function LoadNPXNode() As Short

        'NPX関連
        Dim NPXInformation As New clsNPXInformation     'NPX情報クラス

        Dim i As Integer                'ループ用変数
        Dim Node As _INPXNode           'NPX情報構造体
        Dim Nodes() As clsNodeInformation

        ' Starts as -1, so if GetInformation returns nonzero the combo box stays empty and the
        ' result is failure.
        LoadNPXNode = -1

        If NPXInformation.GetInformation <> 0S Then


        Else

            'NodeInfoを取得
            Nodes = CopyArray(NPXInformation.GetNodeInfos())
            ' The loop starts at index 1, so element 0 of the node array is never added.
            For i = 1 To UBound(Nodes)
                Node = Nodes(i)
                'PMCの場合
                If CBool(Nodes(i).NodeType) And Not (Nodes(i).NodeType = ProEasyNodeType.NPX_NodeType_GP) Then
                    Me.cmbNodeName.Items.Add(Nodes(i).Name)
                End If
            Next

            ' Reports success even when no node passed the filter.
            LoadNPXNode = 0
        End If
    End Function

    '========================================================================================
    ' プロシージャ名     : cmdCancel_Click
    ' 処理概要         : キャンセルされた場合、終了
    '  戻り値         : None
    '  機能           : None
    '========================================================================================
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        ' Cancel leaves m_bOKButtonStatus untouched, so it reads False only if nothing set it True
        ' earlier on this instance.
        Me.Close()

    End Sub

    '========================================================================================
    ' プロシージャ名     : cmdOK_Click
    ' 処理概要         : OK選択された場合、目標の文字データを取得し、フォームの終了
    '  戻り値         : None
    '  機能           : None
    '========================================================================================
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        '選択された局名
        m_strNodeName = Me.cmbNodeName.Text

        ' Set after the text is captured. The text can be empty when the list had no entries.
        m_bOKButtonStatus = True

        Me.Close()

    End Sub

    '----<< プロパティー >>

    '========================================================================================
    ' プロパティー名     : NodeName
    ' 処理概要         : 選択された局名を読み込みます。
    '                    選択された局名を設定します。
    '  戻り値         : None
    '  機能           : None
    '========================================================================================
    Public Property NodeName() As String
        Get
            NodeName = m_strNodeName
        End Get
        Set(ByVal strNodeName As String)
            ' Assign before the form loads so FormInitialize can preselect this name in the combo
            ' box.
            m_strNodeName = strNodeName
        End Set
    End Property

    '========================================================================================
    ' プロパティー名     : OKButtonStatus
    ' 処理概要         : OKボタンの返り値を読み込みます。
    '                    OKボタンの返り値を設定します。
    '  戻り値         : None
    '  機能           : None
    '========================================================================================
    Public Property OKButtonStatus() As Boolean
        Get
            OKButtonStatus = m_bOKButtonStatus
        End Get
        Set(ByVal bFLAG As Boolean)
            ' Lets a caller reset the flag, for example before showing the same instance again.
            m_bOKButtonStatus = bFLAG
        End Set
    End Property
End Class
