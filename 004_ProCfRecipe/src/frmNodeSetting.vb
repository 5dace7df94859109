Option Strict Off
Option Explicit On

Imports ProEasy.ProEasyServer
Imports Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Dialog that lists the node names, without the supervisor, so one can be picked. The caller may
''' preset NodeName and reads it back when OKButtonStatus is True. After Cancel, it still holds the
''' preset value.
''' </summary>
Friend Class frmNodeSetting
	Inherits System.Windows.Forms.Form

#Region "既定インスタンス"

    Private Shared m_vb6FormDefInstance As frmNodeSetting
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' A disposed default instance is replaced by a new one on the next read.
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

#Region "メンバー変数"
    ''' <summary>
    ''' フォームタイトル
    ''' </summary>
    ''' <remarks></remarks>
    Const FORM_CAPTION As Short = 119

    ''' <summary>
    ''' 参加局
    ''' </summary>
    ''' <remarks></remarks>
    Const NODE_CAPTION As Short = 120

    ''' <summary>
    ''' 局名
    ''' </summary>
    ''' <remarks></remarks>
    Const NODE_NAME_CAPTION As Short = 121

    ''' <summary>
    ''' OKボタン
    ''' </summary>
    ''' <remarks></remarks>
    Const OK_CAPTION As Short = 122

    ''' <summary>
    ''' キャンセルボタン
    ''' </summary>
    ''' <remarks></remarks>
    Const CANCEL_CAPTION As Short = 123

    ''' <summary>
    ''' Node type of the server node itself, which is not offered as a station.
    ''' </summary>
    Const NodeType_Supervisor As ProEasyNodeType = ProEasyNodeType.NPX_NodeType_ProServer

	''' <summary>
	''' 局名
	''' </summary>
	''' <remarks></remarks>
	Private m_strNodeName As String

	''' <summary>
	''' OKボタンの状態
	''' </summary>
	''' <remarks></remarks>
	Private m_bOKButtonStatus As Boolean

#End Region

#Region "フォームイベント処理"

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub frmNodeSetting_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'フォームの初期化
        FormInitialize()

    End Sub

    ''' <summary>
    ''' フォームを初期化する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FormInitialize()

        'OKボタンの状態
        m_bOKButtonStatus = False

        'フォームタイトル
        Me.Text = LoadResString(FORM_CAPTION)

        '参加局
        Me.fraNodeName.Text = LoadResString(NODE_CAPTION)

        '局名
        Me.lblNodeNameLabel.Text = LoadResString(NODE_NAME_CAPTION)

        'OKボタン
        Me.cmdOK.Text = LoadResString(OK_CAPTION)

        'キャンセルボタン
        Me.cmdCancel.Text = LoadResString(CANCEL_CAPTION)

        'コンボボックスに局名を追加
        LoadNPXNode()

        'タグ番号に応じて設定
        On Error Resume Next
        ' The list is filled only at Load, so a name preset through NodeName is applied again
        ' here. Nothing and an empty string both count as no name. Errors are ignored, so an empty
        ' list, where index 0 does not exist, leaves no selection instead of failing Load.
        If m_strNodeName <> vbNullString Then
            Me.cmbNodeName.Text = m_strNodeName
        Else

            '大部分の場合、パラメータは設定しない、一つだけ局名を選択するとよい
            Me.cmbNodeName.SelectedIndex = 0
        End If
        ' Error suppression ends here so that later errors are not hidden.
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' 局名をコンボボックスに追加する
    ''' </summary>
    ''' <returns>処理結果
    ''' 　０－成功
    ''' 　－１－失敗
    ''' </returns>
    ''' <remarks></remarks>
    Private Function LoadNPXNode() As Short

        ' Returns 0 on success and -1 when the node information cannot be read. On failure the
        ' combo box stays empty.
        Dim NPXInfo As clsNPXInformation
        Dim nodeInfo As _INPXNode
        Dim index As Integer

		LoadNPXNode = -1

		'局情報をクリアする
		NPXInfo = New clsNPXInformation()

        '局情報を取得する
        If NPXInfo.GetInformation() <> CShort(0) Then
            GoTo LoadNPXNode_Exit
        End If

        '局情報
        Dim nodeInfos() As clsNodeInformation
        nodeInfos = CopyArray(NPXInfo.GetNodeInfos)

        ' The array is 1-based, so element 0 is skipped.
        For index = 1 To UBound(nodeInfos)
            nodeInfo = nodeInfos(index)

            'スーパーバイザーの情報を追加しない
            If nodeInfos(index).NodeType <> NodeType_Supervisor Then

                '局名
                Me.cmbNodeName.Items.Add(nodeInfos(index).Name)
            End If
        Next index

		'終了
		LoadNPXNode = 0

LoadNPXNode_Exit:

	End Function

#End Region

#Region "各種ボタン処理"
	''' <summary>
	''' 【キャンセル】ボタンクリック時の処理
	''' </summary>
	''' <param name="eventSender"></param>
	''' <param name="eventArgs"></param>
	''' <remarks></remarks>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		'フォームを閉じる
		Me.Close()

	End Sub

    ''' <summary>
    ''' 【ＯＫ】ボタンクリック時の処理
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        '局名を取得する
        m_strNodeName = Me.cmbNodeName.Text

        'OKボタン押下
        m_bOKButtonStatus = True

        'フォームを閉じる
        Me.Close()
    End Sub

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' ＰＬＣ局名設定プロパティ
    ''' </summary>
    ''' <value>局名</value>
    ''' <returns>局名</returns>
    ''' <remarks></remarks>
    Public Property NodeName() As String
        Get
            NodeName = m_strNodeName
        End Get
        Set(ByVal Value As String)
            ' The name is stored before the combo box is touched, so it still reaches Load even if
            ' setting the text fails and the error is ignored.
            On Error GoTo err_Renamed
            m_strNodeName = Value
            Me.cmbNodeName.Text = Value
            Exit Property
err_Renamed:
        End Set
    End Property

	''' <summary>
	''' 　OKボタンステータスの設定／取得
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Property OKButtonStatus() As Boolean
		Get
			OKButtonStatus = m_bOKButtonStatus
		End Get
		Set(ByVal Value As Boolean)
			m_bOKButtonStatus = Value
		End Set
	End Property

#End Region


End Class
