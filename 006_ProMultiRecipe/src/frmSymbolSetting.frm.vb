' Runs a dialog for picking a station, a machine and a symbol or device address with its data type
' and count. A caller sets the properties before showing the form. On Load, FormInitialize loads
' captions, links the lists, symbol tree, data type box and up-down control, and restores the
' preset selection. OK copies the choices into the fields and sets OKButtonStatus only when the
' symbol tree's check passes, while Cancel just closes. DefInstance holds one shared form and
' recreates it once it is disposed.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class frmSymbolSetting

	''' <summary>
	''' Stores itself as the shared default instance only while DefInstance is constructing it, or
	''' when the program's entry point is declared on this form; the Try swallows any failure of
	''' that entry-point check. cmdOK_Click has no Handles clause, so the AddHandler here is what
	''' connects it, placed after InitializeComponent builds the controls.
	''' </summary>
	Public Sub New()
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try 
					'ロードに失敗することがあります: http://go.microsoft.com/fwlink/?LinkId=35102
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
		AddHandler cmdOK.Click, AddressOf cmdOK_Click
	End Sub

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As frmSymbolSetting
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Creates a fresh form when none is held or the held one is disposed, so a closed dialog is
	''' replaced on next access; the flag set around New makes the constructor register itself, and
	''' the setter lets a caller swap or clear the shared instance.
	''' </summary>
	Public Shared Property DefInstance() As frmSymbolSetting
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmSymbolSetting
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmSymbolSetting)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region 

    '-----------------------------------------------------------------------------
    '   定数定義

    Private Const FORM_CAPTION As Short = 161
    ''' <summary>
    ''' Together with FORM_CAPTION, these are resource string IDs 161 to 169 that FormInitialize
    ''' passes to VB6.LoadResString for the caption, labels and buttons.
    ''' </summary>
    Private Const SYMBOL_DEVICE_CAPTION As Short = 162
    Private Const NODE_NAME_CAPTION As Short = 163
    Private Const MACHINE_NAME_CAPTION As Short = 164
    Private Const DEVICE_ADDRESS_CAPTION As Short = 165
    Private Const DATA_TYPE_CAPTION As Short = 166
    Private Const DATA_SIZE_CAPTION As Short = 167
    Private Const OK_CAPTION As Short = 168
    Private Const CANCEL_CAPTION As Short = 169

    Private Const constIndexSearch As Short = 1
    Private Const constTitle As Short = 2
    Private Const constRecipe As Short = 3

    '-----------------------------------------------------------------------------
    '   変数定義

    Private m_strNodeName As String                       '局名
    Private m_strMachineName As String                    '機器名
    Private m_strSymbolDeviceName As String               'シンボル／デバイスアドレス
    Private m_intSymbolDataType As Short                  'データタイプ
    Private m_intSymbolDataSize As Short                  'データ個数
    ''' <summary>
    ''' Becomes True only in cmdOK_Click after the symbol check passes; Cancel or closing the window
    ''' leaves whatever value the caller set.
    ''' </summary>
    Private m_bOKButtonStatus As Boolean                  'OKボタン状態
    Private m_intGroup As Short                           'グループ
    ''' <summary>
    ''' Read only in FormInitialize as the tree's SymbolStyle, so it must be set before the form
    ''' loads.
    ''' </summary>
    Private m_intSymbolTreeStyle As Short                  '抽出状況(0:デバイス 1:シンボル 2:デバイス・ローカルシンボル 3:デバイス・グローバルシンボル 4:グローバルシンボル)

    '-----------------------------------------------------------------------------
    '   フォーム初期化処理

    Private Sub frmSymbolSetting_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim IgnoreNodes() As String

        Call Me.FormInitialize()
    End Sub

    '-----------------------------------------------------------------------------
    '   キャプションの初期化

    Private Sub FormInitialize()
        Me.Text = VB6.LoadResString(FORM_CAPTION)
        Me.fraSymbolDevice.Text = VB6.LoadResString(SYMBOL_DEVICE_CAPTION)
        Me.lblNodeNameLabel.Text = VB6.LoadResString(NODE_NAME_CAPTION)
        Me.lblMachineNameLabel.Text = VB6.LoadResString(MACHINE_NAME_CAPTION)
        Me.lblSymbolFullPathLabel.Text = VB6.LoadResString(DEVICE_ADDRESS_CAPTION)
        Me.lblDataTypeLabel.Text = VB6.LoadResString(DATA_TYPE_CAPTION)
        Me.lblDataSizeLabel.Text = VB6.LoadResString(DATA_SIZE_CAPTION)
        Me.cmdOK.Text = VB6.LoadResString(OK_CAPTION)
        Me.cmdCancel.Text = VB6.LoadResString(CANCEL_CAPTION)
        ' Chains the controls: the machine list gets the node list, and the symbol tree gets the
        ' machine list, data type box and up-down control, whose values cmdOK_Click later reads.
        Me.MachineListBox.NodeControl = Me.NodeListBox
        With Me.SymbolTreeBox
            .GroupStyle = CShort(SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ElementStyle)
            .SymbolStyle = CShort(m_intSymbolTreeStyle)
            .EnableGroup = False
            .EnableGroupArraySymbol = True
            .SelectFirstSymbol = False
            .MachineListControl = MachineListBox
            .DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModalMode
            .DataTypeTextControl = Me.DataTypeTextBox
            .NumericUpDownControl = Me.NumericUpDown
        End With

        Me.DataTypeTextBox.DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModalMode

        Call Me.NodeListBox.Init()

        If m_strNodeName IsNot Nothing Then
            Me.NodeListBox.NodeName = m_strNodeName
        End If

        ' Reading NodeName back shows whether the preset station was taken; if the list reports
        ' another name, say "B" for a preset "A", the other presets are not restored. With no
        ' preset, Nothing equals an empty name under VB string comparison, so restoring still
        ' runs.
        If (NodeListBox.NodeName = m_strNodeName) Then
            Me.NodeListBox.NodeName = m_strNodeName
            Me.MachineListBox.MachineName = m_strMachineName
            Me.SymbolTreeBox.SymbolText = m_strSymbolDeviceName
            Me.SymbolTreeBox.DataType = CType(m_intSymbolDataType, SymbolIconLib.DataTypeTextBox.easyAppKind)
            Me.SymbolTreeBox.DataCount = m_intSymbolDataSize
        End If

        ' With no preset, keeps the list's current station so NodeName reports it even if the user
        ' cancels.
        If m_strNodeName Is Nothing Then
            m_strNodeName = NodeListBox.NodeName
        End If

    End Sub

    '-----------------------------------------------------------------------------
    '   フォーム処理　キャンセルボタンクリック

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        ' A failed check leaves the dialog open with no field or OKButtonStatus changed.
        If Not Me.SymbolTreeBox.SymbolCheckResult Then Exit Sub
        m_strNodeName = Me.NodeListBox.NodeName
        m_strMachineName = Me.MachineListBox.MachineName
        m_strSymbolDeviceName = Me.SymbolTreeBox.SymbolText
        ' Type and count come from the data type box and up-down control that FormInitialize
        ' handed to the symbol tree.
        m_intSymbolDataType = Me.DataTypeTextBox.DataType
        m_intSymbolDataSize = Me.NumericUpDown.value
        m_bOKButtonStatus = True
        Me.Close()
    End Sub

    '-----------------------------------------------------------------------------
    '   フォーム処理　プロパティーの定義

    Public Property NodeName() As String
        Get
            NodeName = m_strNodeName
        End Get
        Set(ByVal Value As String)
            m_strNodeName = Value
        End Set
    End Property
    Public Property MachineName() As String
        Get
            MachineName = m_strMachineName
        End Get
        Set(ByVal Value As String)
            m_strMachineName = Value
        End Set
    End Property
    Public Property SymbolDeviceName() As String
        Get
            SymbolDeviceName = m_strSymbolDeviceName
        End Get
        Set(ByVal Value As String)
            m_strSymbolDeviceName = Value
        End Set
    End Property
    Public Property SymbolDataType() As Short
        Get
            SymbolDataType = m_intSymbolDataType
        End Get
        Set(ByVal Value As Short)
            m_intSymbolDataType = Value
        End Set
    End Property
    Public Property SymbolDataSize() As Short
        Get
            SymbolDataSize = m_intSymbolDataSize
        End Get
        Set(ByVal Value As Short)
            m_intSymbolDataSize = Value
        End Set
    End Property
    ''' <summary>
    ''' The other properties keep their preset values after Cancel, so callers check this first.
    ''' </summary>
    Public Property OKButtonStatus() As Boolean
        Get
            OKButtonStatus = m_bOKButtonStatus
        End Get
        Set(ByVal Value As Boolean)
            m_bOKButtonStatus = Value
        End Set
    End Property
    Public Property Group() As Short
        Get
            Group = m_intGroup
        End Get
        Set(ByVal Value As Short)
            m_intGroup = Value
        End Set
    End Property
    Public Property SymbolTreeStyle() As Short
        Get
            SymbolTreeStyle = m_intSymbolTreeStyle
        End Get
        Set(ByVal Value As Short)
            m_intSymbolTreeStyle = Value
        End Set
    End Property

End Class
