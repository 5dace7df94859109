' Shows a symbol picker: a tree of sheets and the symbols below them, with an index box (ibIndex)
' for array symbols, and reports the choice through Closed_Renamed. ShowDialog_Renamed copies the
' owner's options and the sheet list, and Initialize adds one root per matching sheet.
' CreateNPXNode fills a node's children, and every Expand fires tvSymbol_AfterExpand, which fills
' and expands each child in turn, so the tree is built down to nodes with no children.
' m_ExpandState is shared by these paths: an error during expansion clears it, and the remaining
' building loops stop. SelectNode then walks a dotted symbol path to preselect a node and its
' array indexes. Enter or a left double-click commits a selectable symbol into NodeName,
' MachineName and SymbolName and closes with True, while Escape or any other close raises
' Closed_Renamed(False).
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports SymbolIconLib.SymbolTreeBox
Imports System.Windows.Forms

Friend Class frmSymbol
    Inherits System.Windows.Forms.Form

#Region "定数宣言"
    Const DF_FncName As String = "frmSymbol"
    ''' <summary>
    ''' OLE color passed through ColorTranslator.FromOle to mark sheet roots and symbols that cannot
    ''' be committed.
    ''' </summary>
    Const DF_NOTSELECT_NODECOLOR As Integer = &H808080
    Const TREEVIEW_KEY_PREFIX As String = "TV_"
#End Region

#Region "変数宣言"
    ''' <summary>
    ''' Read zero-based as m_SheetInfos(i - 1) for i = 1 to m_SheetCount, so the array must hold at
    ''' least m_SheetCount entries.
    ''' </summary>
    Private m_SheetInfos() As clsSheetInformation               'シート情報
    Private m_SheetCount As Integer                             'シート数
    Private m_SelectSymbol As String                            '選択シンボル
    Private m_sNodeName As String                               'ノード名
    Private m_sMachineName As String                            '装置名
    Private m_sSymbolName As String                             'シンボル名
    ''' <summary>
    ''' Set by a double-click and consumed by the next left-button MouseUp, which commits the
    ''' selection.
    ''' </summary>
    Private m_bDblClick As Boolean
    Private m_SymbolObjectName As String                        'シンボルオブジェクト名
    Private m_SheetName As String                               'シート名

    ''' <summary>
    ''' Raised once per close: True only after a selection is committed, False for Escape or any
    ''' other way the form closes.
    ''' </summary>
    Public Event Closed_Renamed(ByVal bResult As Boolean)
    ''' <summary>
    ''' Raised instead of AppError when the error number is &amp;H80040000.
    ''' </summary>
    Public Event OnError()


    ''' <summary>
    ''' The StyleType of each style is pushed into every node info before it lists its children, and
    ''' it also decides whether ibIndex is enabled in tvSymbol_NodeClick.
    ''' </summary>
    Private m_GroupStyle As clsSymbolTreeBoxStyleType
    Private m_SymbolStyle As clsSymbolTreeBoxStyleType

    Private m_EnableGroup As Boolean                            'グループシンボル有効
    Private m_EnableGroupArraySymbol As Boolean                 '配列シンボル単位で選択可能
    Private m_SelectFirstSymbol As Boolean
    Private m_TargetSheet As String                             'ターゲットシート名
    ''' <summary>
    ''' Cleared by the error handlers in tvSymbol_AfterExpand and tvSymbol_NodeClick. While it is
    ''' False, the sheet loop in Initialize and the child loop in CreateNPXNode stop adding nodes.
    ''' It is set back to True before each new expansion or click.
    ''' </summary>
    Private m_ExpandState As Boolean
    ''' <summary>
    ''' Set by FormClose just before Close, so that frmSymbol_FormClosed does not raise
    ''' Closed_Renamed a second time.
    ''' </summary>
    Private m_FormCloseState As Boolean

    Private Text_Default_Color As System.Drawing.Color = System.Drawing.SystemColors.Window
    Private Text_Disable_Color As System.Drawing.Color = System.Drawing.SystemColors.GrayText
#End Region

#Region "プロパティ"
    ''' <summary>
    ''' The name properties hold the result of a committed selection, and SetSymbolInfoandFormClose
    ''' fills them before Closed_Renamed(True) fires.
    ''' </summary>
    Public Property NodeName() As String
        Get
            NodeName = m_sNodeName
        End Get
        Set(ByVal Value As String)
            m_sNodeName = Value
        End Set
    End Property

    Public Property MachineName() As String
        Get
            MachineName = m_sMachineName
        End Get
        Set(ByVal Value As String)
            m_sMachineName = Value
        End Set
    End Property

    Public Property SymbolName() As String
        Get
            SymbolName = m_sSymbolName
        End Get
        Set(ByVal Value As String)
            m_sSymbolName = Value
        End Set
    End Property

    Public Property SymbolObjectName() As String
        Get
            SymbolObjectName = m_SymbolObjectName
        End Get
        Set(ByVal Value As String)
            m_SymbolObjectName = Value
        End Set
    End Property

#End Region

#Region "публичные функции"
    ''' <summary>
    ''' Copies the sheet list and the owner's options, builds the tree, preselects SelectSymbol and
    ''' shows the form, modeless when the owner asks for it. A Nothing owner returns without showing
    ''' anything and without raising Closed_Renamed.
    ''' </summary>
    Public Sub ShowDialog_Renamed(ByRef owner_Renamed As SymbolTreeBox, _
            ByRef cSheetInfos() As clsSheetInformation, _
            ByRef sheetCount As Integer, _
            ByRef SelectSymbol As String, _
            ByRef cDlgModalMode As clsDlgModalMode, _
            ByRef cSymbolStyle As clsSymbolTreeBoxStyleType, _
            ByRef cGroupStyle As clsSymbolTreeBoxStyleType)
        'UPGRADE_WARNING: オブジェクト owner_Renamed の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        On Error GoTo L0

        ' Exits before any state is touched, so no tree is built and no close event follows.
        If owner_Renamed Is Nothing Then
            Exit Sub
        End If

        ' Reset so that a close in this session reports False unless FormClose runs.
        m_FormCloseState = False
        m_GroupStyle = cGroupStyle
        m_SymbolStyle = cSymbolStyle

        'UPGRADE_WARNING: オブジェクト owner_Renamed の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        m_TargetSheet = owner_Renamed.TargetSheet
        'UPGRADE_WARNING: オブジェクト owner_Renamed の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        m_EnableGroup = owner_Renamed.EnableGroup
        'UPGRADE_WARNING: オブジェクト owner_Renamed の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        m_EnableGroupArraySymbol = owner_Renamed.EnableGroupArraySymbol

        'UPGRADE_WARNING: オブジェクト owner_Renamed の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        m_SelectFirstSymbol = owner_Renamed.SelectFirstSymbol

        'シート情報を表示します。デバイスの場合は、デバイスも表示します。

        m_SheetInfos = VB6.CopyArray(cSheetInfos)

        m_SheetCount = sheetCount
        m_SelectSymbol = SelectSymbol
        ' Must be True before Initialize runs, or its sheet loop stops at the first matching
        ' sheet.
        m_ExpandState = True

        ' Initialize returns 0 on success and 1 after an error, so preselection only runs on a
        ' tree that was built.
        If Initialize() = 0 Then

            '選択シンボルが存在する場合は、選択します。
            SelectNode(SelectSymbol)

        End If

        'モードレスの場合、Point属性を設定する
        If cDlgModalMode.DlgModal = DataTypeTextBox.DlgModalType.DlgModelessMode Then
            ' BeginSubClass is paired with EndSubClass in frmSymbol_FormClosed. Show returns at
            ' once, so the result arrives only through Closed_Renamed.
            BeginSubClass(Me)
            Show()
        Else
            ' ShowDialog blocks until the form closes, and Closed_Renamed is raised during the
            ' close, before this call returns.
            ShowDialog()
        End If
        Exit Sub

L0:
        If Err.Number Then
            AppError(DF_FncName, "ShowDialog", Err.Number, Err.Description, Err.Source)
        End If
        Exit Sub

    End Sub

    ''' <summary>
    ''' Preselects the node named by a dotted path such as Grp.Arr[3].Item and sets ibIndex for each
    ''' bracketed segment after the first. It falls back to SelectFirstNode when the path is empty
    ''' or a lookup fails.
    ''' </summary>
    Private Sub SelectNode(ByRef SelectSymbol As String)

        Dim iIndex As Integer
        Dim no As System.Windows.Forms.TreeNode
        Dim sKey As String
        Dim sSymbolid As String
        Dim iPoint As Integer
        Dim i As Integer
        Dim sSymbolAry() As String

        If IsNothing(SelectSymbol) _
            OrElse SelectSymbol.ToString.Trim() = "" Then
            SelectFirstNode()
            Exit Sub
        End If

        sSymbolAry = Split(SelectSymbol, ".")
        ' The first segment contributes only its name: text from a bracket onward is cut off and
        ' its index is not used.
        iPoint = InStr(1, sSymbolAry(0), "[")
        If iPoint = 0 Then
            iPoint = Len(sSymbolAry(0))
        Else
            iPoint = iPoint - 1
        End If
        sSymbolid = Mid(sSymbolAry(0), 1, iPoint)
        sKey = sSymbolid

        ' Example for Grp.Arr[3].Item: sKey starts as Grp. Segment Arr[3] has its bracket at
        ' position 4, so iPoint becomes 3, the name is Arr and sKey becomes Grp.Arr. Segment Item
        ' has no bracket, so sKey ends as Grp.Arr.Item.
        For i = 1 To UBound(sSymbolAry)
            iPoint = InStr(1, sSymbolAry(i), "[")
            If iPoint = 0 Then
                iPoint = Len(sSymbolAry(i))
                sSymbolid = Mid(sSymbolAry(i), 1, iPoint)
                sKey = sKey & "." & sSymbolid
            Else
                iPoint = iPoint - 1
                ' Takes the text between the brackets: for Arr[3] the start is iPoint + 2 = 5 and
                ' the length is 6 - 3 - 2 = 1, which gives 3.
                iIndex = CInt(Mid(sSymbolAry(i), iPoint + 2, Len(sSymbolAry(i)) - iPoint - 2))
                sSymbolid = Mid(sSymbolAry(i), 1, iPoint)
                sKey = sKey & "." & sSymbolid

                'シンボル選択
                On Error Resume Next
                ' Find returns an empty array when the key is missing, so indexing it with (0)
                ' raises an error instead of returning Nothing. A match needs the node's Key to
                ' equal the dotted prefix built so far.
                no = tvSymbol.Nodes.Find(GetTreeViewKey(sKey), True)(0)
                If Not no Is Nothing Then
                    no.TreeView.SelectedNode = no
                    ' Calling the click handler directly fills the node's children and sets
                    ' ibIndex.Max from its DataCount before the index is written below.
                    tvSymbol_NodeClick(tvSymbol, New System.Windows.Forms.TreeNodeMouseClickEventArgs(no, Windows.Forms.MouseButtons.None, 0, 0, 0))
                End If

                If Err.Number Then
                    Err.Clear()
                    no = Nothing
                    SelectFirstNode()
                    Exit Sub
                End If

                no = Nothing

                ' Written after the click handler, so the value falls within the new Max. This
                ' fires ibIndex_ValueChanged, which stores the index in the selected node's symbol
                ' info.
                ibIndex.value = iIndex

            End If
        Next i

        '最後は全て含む
        On Error Resume Next
        ' The full path, including the segments without brackets, is looked up and selected last.
        no = tvSymbol.Nodes.Find(GetTreeViewKey(sKey), True)(0)

        If Not no Is Nothing Then
            ' Sort reorders the whole tree, not only this branch, before the final node is
            ' selected.
            no.TreeView.Sort()
            no.TreeView.SelectedNode = no
            tvSymbol_NodeClick(tvSymbol, New System.Windows.Forms.TreeNodeMouseClickEventArgs(no, Windows.Forms.MouseButtons.None, 0, 0, 0))
        End If

        If Err.Number Then
            Err.Clear()
            SelectFirstNode()
        End If

        no = Nothing

    End Sub

    ''' <summary>
    ''' Adds one root node for each sheet whose name equals m_TargetSheet, or for every sheet when
    ''' m_TargetSheet is empty, and lets expansion build the levels below. Returns 0 on success and
    ''' 1 after an error.
    ''' </summary>
    Private Function Initialize() As Integer
        'UPGRADE_WARNING: オブジェクト node の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm

        On Error GoTo L0

        Dim i As Integer
        Dim sNodeStr As String
        Dim vINPXNode As _INPXNode
        Dim iTargetSheetMatch As Integer

        Initialize = 0

        ' The index box starts disabled with the default back color, and tvSymbol_NodeClick
        ' enables it for array symbols.
        ibIndex.udIndex.Enabled = False
        'UPGRADE_ISSUE: 定数 vbWhite は、System.Drawing.SystemColors.Window に更新されました。 詳細については'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
        'UPGRADE_ISSUE: Constant vbWhite は、System.Drawing.SystemColors.Window に更新されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
        'UPGRADE_ISSUE: u"NumericUpDown1 プロパティに、既定のメンバを設定できませんでした。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
        'UPGRADE_WARNING: オブジェクト ibIndex.udIndex.NumericUpDown1 の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        ibIndex.udIndex.NumericUpDown1.BackColor = System.Drawing.ColorTranslator.FromOle(System.Drawing.ColorTranslator.ToWin32(Text_Default_Color))
        Dim curNode As System.Windows.Forms.TreeNode
        'シート情報を表示します。デバイスの場合は、デバイスも表示します。
        For i = 1 To m_SheetCount
            iTargetSheetMatch = 0

            If m_TargetSheet = "" Then
                iTargetSheetMatch = 1
            Else
                'UPGRADE_WARNING: オブジェクト m_SheetInfos() の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
                If m_TargetSheet = m_SheetInfos(i - 1).Name Then
                    iTargetSheetMatch = 1
                End If
            End If

            If iTargetSheetMatch = 1 Then

                ' An expansion error on an earlier sheet clears m_ExpandState, so no further
                ' sheets are added.
                If Not m_ExpandState Then
                    Exit For
                End If

                'UPGRADE_WARNING: オブジェクト m_SheetInfos() の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
                'UPGRADE_WARNING: オブジェクト vINPXNode をこのコンテキストに設定できません。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
                vINPXNode = m_SheetInfos(i - 1)
                'UPGRADE_WARNING: オブジェクト m_SheetInfos() の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
                If m_SheetInfos(i - 1).Kind = 0 Then
                    'UPGRADE_WARNING: オブジェクト vINPXNode.DisplayString の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
                    sNodeStr = My.Resources.Resources.str101 & ":" & vINPXNode.DisplayString

                Else
                    'UPGRADE_WARNING: オブジェクト vINPXNode.DisplayString の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
                    sNodeStr = My.Resources.Resources.str102 & ":" & vINPXNode.DisplayString
                End If

                'ツリービューにノードを追加する
                curNode = tvSymbol.Nodes.Add(GetTreeViewKey(vINPXNode.Key), sNodeStr)
                ' Sheet roots always get the not-selectable color. GettvSymbolInfo returns Nothing
                ' for them because their Tag is a clsSheetInformation, so they can never be
                ' committed.
                curNode.ForeColor = System.Drawing.ColorTranslator.FromOle(DF_NOTSELECT_NODECOLOR)

                ' CreateNPXNode reads this Tag to list the children. The Expand below then fires
                ' tvSymbol_AfterExpand, which fills and expands each child, so a whole sheet is
                ' built before the next one starts.
                curNode.Tag = m_SheetInfos(i - 1)

                '----------------------------------------------------------------------------
                '%C1%AA%C2%F2%A5%B7%A5%F3%A5%DC%A5%EB%0B%0B%0BWK:0002 Mod ST
                '1W Version Error
                '------------------------
                'UPGRADE_WARNING: オブジェクト curNode をパラメータにした CreateNPXNode の解決は、実行時まで延期されます。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
                CreateNPXNode(curNode)
                '%C1%AA%C2%F2%A5%B7%A5%F3%A5%DC%A5%EB%0B%0B%0BWK:0002 Mod end
                '----------------------------------------------------------------------------

                curNode.Expand()

                vINPXNode = Nothing
                curNode = Nothing

            End If
        Next i

        ' Sorting is switched on only after all roots are added, and from then on the tree keeps
        ' its nodes ordered by text.
        tvSymbol.Sorted = True
        Exit Function

L0:
        ' &H80040000 is raised by CreateNPXNode for a ProEasyError result and is reported through
        ' OnError instead of AppError.
        If Err.Number <> &H80040000 Then
            AppError("frmSymbol", "Initialize", Err.Number, Err.Description, Err.Source)
        Else
            RaiseEvent OnError()
        End If
        ' ShowDialog_Renamed treats any nonzero result as failure and skips preselection.
        Initialize = 1

        If Not vINPXNode Is Nothing Then
            vINPXNode = Nothing
        End If

        If Not curNode Is Nothing Then
            curNode = Nothing
        End If

    End Function

    ''' <summary>
    ''' Fallback used when no symbol can be preselected. When the tree has nodes, it calls Select on
    ''' the tree control that holds the top visible node, and it does not set SelectedNode here.
    ''' </summary>
    Private Sub SelectFirstNode()

        On Error GoTo L0

        Dim no As System.Windows.Forms.TreeNode

        If tvSymbol.Nodes.Count() > 0 Then

            no = tvSymbol.Nodes(0).TreeView.TopNode
            If Not no Is Nothing Then
                no.TreeView.Select()
            End If

            no = Nothing
        End If

        Exit Sub

L0:
        ' Errors numbered &H80040000 are ignored here without raising OnError.
        If Err.Number <> &H80040000 Then
            AppError("frmSymbol", "SelectFirstNode", Err.Number, Err.Description, Err.Source)
        End If
    End Sub


    '----------------------------------------------------------------------------
    '%C1%AA%C2%F2%A5%B7%A5%F3%A5%DC%A5%EB%0B%0B%0BWK:0003 Mod ST
    '1W Version Error
    '------------------------
    'UPGRADE_NOTE: Private が Private に更新されました。 ヘルプをクリックしてください。
    Private Sub CreateNPXNode(ByVal node As System.Windows.Forms.TreeNode)
        'UPGRADE_WARNING: オブジェクト node.Tag の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        If node.Tag Is Nothing Then Exit Sub
        ' A node that already has children is left alone, so repeated calls from
        ' tvSymbol_NodeClick and tvSymbol_AfterExpand do not add duplicates. A node without a Tag
        ' gets no children.
        If node.GetNodeCount(False) > 0 Then Exit Sub

        Dim iTableCount As Integer
        Dim i As Integer
        'UPGRADE_WARNING: オブジェクト node.Tag の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        Dim vINPXNode As _INPXNode
        Dim varINPXNode() As Object
        Dim cChildNode As System.Windows.Forms.TreeNode
        Dim cSymbolInfo As clsSymbolInformation

        vINPXNode = CType(node.Tag, _INPXNode)
        ' iTableCount stays 1 for plain symbols, which get no children. Only group symbols and
        ' sheets are set to 0 and filled.
        iTableCount = 1

        'UPGRADE_WARNING: オブジェクト node.Tag の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        If TypeOf vINPXNode Is clsSymbolInformation Then
            Dim cClsSymbolInformation As clsSymbolInformation
            'UPGRADE_WARNING: オブジェクト node.Tag の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
            cClsSymbolInformation = CType(vINPXNode, clsSymbolInformation)
            'UPGRADE_WARNING: オブジェクト vINPXNode. の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
            If cClsSymbolInformation.AppKind = DataTypeTextBox.easyAppKind.easygroup Then
                iTableCount = 0
            End If
            cClsSymbolInformation = Nothing
            'UPGRADE_WARNING: オブジェクト node.Tag の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        ElseIf TypeOf vINPXNode Is clsSheetInformation Then
            iTableCount = 0
        End If

        ' The form's style and selection options are copied into the node info before its children
        ' are requested, and into each child below, so the settings reach every level.
        If iTableCount = 0 Then

            'UPGRADE_WARNING: オブジェクト vINPXNode.GroupStyle の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
            vINPXNode.GroupStyle = m_GroupStyle.StyleType
            'UPGRADE_WARNING: オブジェクト vINPXNode.EnableGroup の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
            vINPXNode.EnableGroup = m_EnableGroup
            'UPGRADE_WARNING: オブジェクト vINPXNode.EnableGroupArraySymbol の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
            vINPXNode.EnableGroupArraySymbol = m_EnableGroupArraySymbol
            'UPGRADE_WARNING: オブジェクト vINPXNode.SymbolStyle の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
            vINPXNode.SymbolStyle = m_SymbolStyle.StyleType

            'UPGRADE_WARNING: オブジェクト vINPXNode.SelectFirstSymbol の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
            vINPXNode.SelectFirstSymbol = m_SelectFirstSymbol

            'UPGRADE_WARNING: オブジェクト vINPXNode.TargetSheet の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
            vINPXNode.TargetSheet = m_TargetSheet

            ' The returned array is read from index 1 to UBound, so element 0 is not used.
            varINPXNode = VB6.CopyArray(vINPXNode.GetChiledNodeInfo)
            If vINPXNode.GetChiledNodeInfoError = INPXNode.INPXErrorType.OK Then
                ' The loop ends early once an error elsewhere has cleared m_ExpandState.
                For i = 1 To UBound(varINPXNode)
                    If Not m_ExpandState Then
                        Exit For
                    End If

                    Dim vINPXNodeO As _INPXNode

                    vINPXNodeO = varINPXNode(i)

                    vINPXNodeO.GroupStyle = m_GroupStyle.StyleType
                    vINPXNodeO.EnableGroup = m_EnableGroup
                    vINPXNodeO.EnableGroupArraySymbol = m_EnableGroupArraySymbol
                    vINPXNodeO.SymbolStyle = m_SymbolStyle.StyleType
                    vINPXNodeO.SelectFirstSymbol = m_SelectFirstSymbol
                    vINPXNodeO.TargetSheet = m_TargetSheet


                    ' Each child is inserted at the smaller of the parent's own Index and its
                    ' current child count. It is keyed through GetTreeViewKey on the child's Key
                    ' so that SelectNode can Find it.
                    cChildNode = node.Nodes.Insert(Math.Min(node.Index, node.Nodes.Count), GetTreeViewKey(vINPXNodeO.Key), vINPXNodeO.DisplayString)


                    cSymbolInfo = CType(varINPXNode(i), clsSymbolInformation)
                    ' Only symbol children whose Selected is False get the not-selectable color,
                    ' and SetSymbolInfoandFormClose refuses to commit them.
                    If TypeOf varINPXNode(i) Is clsSymbolInformation Then
                        If cSymbolInfo.Selected = False Then
                            cChildNode.ForeColor = System.Drawing.ColorTranslator.FromOle(DF_NOTSELECT_NODECOLOR)
                        End If
                    End If
                    cSymbolInfo = Nothing


                    cChildNode.Tag = varINPXNode(i)

                    ' Expanding the child fires tvSymbol_AfterExpand, which fills the next level.
                    cChildNode.Expand()

                    cChildNode = Nothing

                    vINPXNodeO = Nothing


                Next
            Else
                ' A ProEasyError becomes error &H80040000, which the callers' handlers route to
                ' OnError. Any other failure is raised with m_ErrNumber, m_ErrSource and
                ' m_ErrMessage and ends up in AppError.
                If vINPXNode.GetChiledNodeInfoError = INPXNode.INPXErrorType.ProEasyError Then
                    vINPXNode = Nothing
                    varINPXNode = Nothing
                    Err.Raise(&H80040000)
                Else
                    vINPXNode = Nothing
                    varINPXNode = Nothing
                    Err.Raise(m_ErrNumber, m_ErrSource, m_ErrMessage)
                End If
            End If
        End If


        vINPXNode = Nothing
        varINPXNode = Nothing

    End Sub
    '----------------------------------------------------------------------------

    Private Function GettvSymbolInfo(ByVal oNode As System.Windows.Forms.TreeNode) As clsSymbolInformation

        ' Returns Nothing for a missing node and for sheet roots or any other Tag that is not a
        ' clsSymbolInformation, and callers use that to skip nodes that are not symbols.
        GettvSymbolInfo = Nothing

        If oNode Is Nothing Then
            Exit Function
        End If

        'UPGRADE_WARNING: オブジェクト oNode.Tag の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        If TypeOf oNode.Tag Is clsSymbolInformation Then
            'UPGRADE_WARNING: オブジェクト oNode.Tag の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
            GettvSymbolInfo = CType(oNode.Tag, clsSymbolInformation)
        End If

    End Function

    '----------------------------------------------------------------------------

    Private Sub frmSymbol_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize, MyBase.Load
        'UPGRADE_WARNING: オブジェクト eventArgs の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        'UPGRADE_WARNING: オブジェクト eventSender の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        On Error GoTo L0

        'UPGRADE_WARNING: オブジェクト Me.Controls() の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        ibIndex.SetBounds(2, (Me.ClientRectangle.Height - ibIndex.Height + 2), (Me.ClientRectangle.Width - 10 - 2), Me.ClientRectangle.Height - 2, BoundsSpecified.X Or BoundsSpecified.Y Or BoundsSpecified.Width)
        ' Also runs on Load. With a 300 by 200 client area and an ibIndex height of 24, the index
        ' box above is placed at y 178 with width 288, and its height is kept because Height is
        ' not in BoundsSpecified. The tree then gets y 0 and height 177.
        tvSymbol.SetBounds(0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height - ibIndex.Height + 1.0)

        Exit Sub

L0:

        If Err.Number Then
            'UPGRADE_WARNING: オブジェクト eventSender の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
            AppError(DF_FncName, "Form_Resize", Err.Number, Err.Description, Err.Source)
        End If
    End Sub

    ''' <summary>
    ''' EndSubClass undoes BeginSubClass. Closed_Renamed(False) is raised only when the close did
    ''' not come through FormClose, so the owner receives one close event either way.
    ''' </summary>
    Private Sub frmSymbol_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        On Error GoTo L0

        EndSubClass(Me)

        If Not m_FormCloseState Then
            RaiseEvent Closed_Renamed(False)
        End If

        m_SheetInfos = Nothing
        Exit Sub

L0:
        If Err.Number Then
            AppError(DF_FncName, "Form_Unload", Err.Number, Err.Description, Err.Source)
        End If
    End Sub


    ''' <summary>
    ''' Writes the box value into the selected symbol's Index and refreshes the node text from
    ''' DisplayString, and nodes without symbol info are ignored. Values set in code by SelectNode
    ''' and tvSymbol_NodeClick also run this.
    ''' </summary>
    Private Sub ibIndex_ValueChanged(ByVal Sender As Object, ByVal e As System.EventArgs) Handles ibIndex.ValueChanged
        On Error GoTo L0

        '----------------------------------------------------------------------------
        '%C1%AA%C2%F2%A5%B7%A5%F3%A5%DC%A5%EB%0B%0B%0BWK:0004 Mod ST
        '1W Version Error
        '------------------------
        Dim tvNode As System.Windows.Forms.TreeNode
        tvNode = tvSymbol.SelectedNode
        'UPGRADE_WARNING: オブジェクト GettvSymbolInfo() をパラメータにした GetNodeNumber の解決は、実行時まで延期されます。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm'をクリックしてください。
        Dim cSymbolInfo As clsSymbolInformation
        cSymbolInfo = GettvSymbolInfo(tvNode)
        If cSymbolInfo Is Nothing Then Exit Sub
        'UPGRADE_WARNING: オブジェクト cSymbolInfo.Index の既定プロパティを解決できませんでした。 詳細についてはこちらをクリックしてください:'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm
        cSymbolInfo.Index = CShort(ibIndex.value)
        Dim cNPXNode As _INPXNode
        cNPXNode = cSymbolInfo
        tvNode.Text = cNPXNode.DisplayString
        tvNode.EnsureVisible()
        cNPXNode = Nothing
        cSymbolInfo = Nothing
        tvNode = Nothing
        '----------------------------------------------------------------------------

        Exit Sub

L0:
        If Err.Number Then
            AppError(DF_FncName, "ibIndex_ValueChanged", Err.Number, Err.Description, Err.Source)
        Else
            RaiseEvent OnError()
        End If
    End Sub

    ''' <summary>
    ''' Only records the double-click. The commit happens in tvSymbol_MouseUp, on the node selected
    ''' at that point.
    ''' </summary>
    Private Sub tvSymbol_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tvSymbol.DoubleClick
        m_bDblClick = True
    End Sub

    Private Sub tvSymbol_AfterExpand(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeViewEventArgs) Handles tvSymbol.AfterExpand
        ' Fired for every Expand call, including those in Initialize and CreateNPXNode. It fills
        ' and expands each child, so expansion recurses down the tree until it reaches nodes with
        ' no children.
        Dim node As TreeNode
        Dim cNode As TreeNode

        node = eventArgs.Node

        On Error GoTo L0

        cNode = node.FirstNode

        If cNode Is Nothing Then
            Exit Sub
        End If

        'Toplevel以下のグループ配列をNot Selectable
        m_ExpandState = True

        While Not cNode Is Nothing

            CreateNPXNode(cNode)
            cNode.Expand()

            cNode = cNode.NextNode
            ' Applied to the expanded parent on each pass. The children are filled by then, so
            ' ContainsGroupArray can see array groups below it.
            SetEnableTopLevelGroup(node)
        End While
        cNode = Nothing
        Exit Sub

L0:

        If Err.Number <> &H80040000 Then
            AppError(DF_FncName, "tvSymbol_Expand", Err.Number, Err.Description, Err.Source)
        Else
            RaiseEvent OnError()
        End If

        If Not cNode Is Nothing Then
            cNode = Nothing
        End If

        ' Clearing this stops Initialize and any outer CreateNPXNode loop from adding more nodes
        ' after a failed expansion.
        m_ExpandState = False
    End Sub

    ''' <summary>
    ''' Marks a top-level group as not selectable when m_SelectFirstSymbol is on, group arrays are
    ''' not allowed, and the group or anything below it is an array group. Example: a top-level
    ''' group holding a group with DataCount 3 gets the not-selectable color and Selected False, so
    ''' Enter on it does nothing.
    ''' </summary>
    Private Sub SetEnableTopLevelGroup(ByVal node As TreeNode)

        Dim cSymbolInfo As clsSymbolInformation

        cSymbolInfo = GettvSymbolInfo(node)

        If cSymbolInfo Is Nothing Then
            Exit Sub
        End If

        If cSymbolInfo.TopLevel And cSymbolInfo.AppKind = DataTypeTextBox.easyAppKind.easygroup And m_SelectFirstSymbol Then
            If (Not m_EnableGroupArraySymbol And ContainsGroupArray(node)) Then
                node.ForeColor = System.Drawing.ColorTranslator.FromOle(DF_NOTSELECT_NODECOLOR)
                cSymbolInfo.Selected = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search that is true when this node or any node below it is a group symbol with
    ''' DataCount above 1. Sheet nodes never match themselves, but their children are searched.
    ''' </summary>
    Private Function ContainsGroupArray(ByVal node As TreeNode)

        'Disabledは、子項目がアレイの場合のグループオブジェクト
        If TypeOf node.Tag Is clsSymbolInformation Then
            Dim cSymbolInfo As clsSymbolInformation = node.Tag
            If cSymbolInfo.AppKind = DataTypeTextBox.easyAppKind.easygroup And cSymbolInfo.DataCount > 1 Then
                Return True
            End If
        End If

        Dim cNode As TreeNode = node.FirstNode
        While Not cNode Is Nothing
            If ContainsGroupArray(cNode) Then
                Return True
            End If
            cNode = cNode.NextNode
        End While
        Return False

    End Function

    Private Sub tvSymbol_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles tvSymbol.KeyDown
        Dim KeyCode As Short = CShort(eventArgs.KeyCode)
        Dim Shift As Short = CShort(eventArgs.KeyData \ &H10000)

        On Error GoTo L0

        ' Enter commits the selected node, and nothing happens if it is not a selectable symbol.
        ' Escape closes with a False result.
        If KeyCode = System.Windows.Forms.Keys.Return Then
            SetSymbolInfoandFormClose(GettvSymbolInfo(tvSymbol.SelectedNode))
        ElseIf KeyCode = System.Windows.Forms.Keys.Escape Then
            FormClose(False)
        End If

        Exit Sub
L0:
        If Err.Number Then
            AppError(DF_FncName, "tvSymbol_KeyDown", Err.Number, Err.Description, Err.Source)
        End If
    End Sub

    ''' <summary>
    ''' Commits only a symbol whose Selected flag is True. Nothing, sheet nodes and unselectable
    ''' symbols return without closing the form.
    ''' </summary>
    Private Sub SetSymbolInfoandFormClose(ByVal oSymbolInfo As clsSymbolInformation)

        If oSymbolInfo Is Nothing Then
            Exit Sub
        End If

        If Not oSymbolInfo.Selected Then
            Exit Sub
        End If

        Dim vINPNode As _INPXNode

        vINPNode = oSymbolInfo

        ' The names come through the node info's _INPXNode interface, and SymbolName takes its
        ' Text.
        NodeName = vINPNode.GetNodeName()
        MachineName = vINPNode.GetMachineName()
        SymbolName = vINPNode.Text

        vINPNode = Nothing
        oSymbolInfo = Nothing

        FormClose(True)

    End Sub

    Private Sub FormClose(ByVal bResult As Boolean)
        ' Set before Close, because Close runs frmSymbol_FormClosed, which would otherwise raise
        ' Closed_Renamed(False) after this event.
        m_FormCloseState = True
        RaiseEvent Closed_Renamed(bResult)
        Me.Close()
    End Sub

    Private Sub tvSymbol_MouseUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles tvSymbol.MouseUp
        ' MouseButtons.Left is &H100000, so the division gives 1 for a left release, and the right
        ' button gives 2.
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(Control.ModifierKeys \ &H10000)
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        On Error GoTo L0

        ' The flag is cleared only when this branch runs, so after a double-click with another
        ' button it stays set until a later left release.
        If m_bDblClick And Button = 1 Then
            m_bDblClick = False
            SetSymbolInfoandFormClose(GettvSymbolInfo(tvSymbol.SelectedNode))
        End If


        Exit Sub
L0:
        If Err.Number Then
            AppError(DF_FncName, "tvSymbol_MouseUp", Err.Number, Err.Description, Err.Source)
        End If
    End Sub

    ''' <summary>
    ''' Runs for mouse clicks and for direct calls from SelectNode. It fills the node's children,
    ''' selects the node and sets up ibIndex. The box is enabled only for array symbols (DataCount
    ''' above 1) whose matching style is not ArrayStyle; a group also needs group arrays to be
    ''' allowed, and a plain symbol must be Selected.
    ''' </summary>
    Private Sub tvSymbol_NodeClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvSymbol.NodeMouseClick
        Dim node As System.Windows.Forms.TreeNode = eventArgs.Node

        On Error GoTo L0

        Dim IndexEnable As Boolean
        IndexEnable = True

        m_ExpandState = True
        CreateNPXNode(node)
        tvSymbol.SelectedNode = node

        Dim cSymbolInfo As clsSymbolInformation

        cSymbolInfo = GettvSymbolInfo(node)
        If cSymbolInfo Is Nothing Then
            ibIndex.Enabled = False
        Else
            '全選択で制御変更
            If cSymbolInfo.DataCount > 1 Then
                If cSymbolInfo.AppKind = DataTypeTextBox.easyAppKind.easygroup Then
                    If m_GroupStyle.StyleType = SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle Then
                        IndexEnable = False
                    End If
                    If Not m_EnableGroupArraySymbol Then
                        IndexEnable = False
                    End If
                Else
                    If m_SymbolStyle.StyleType = SymbolTreeBox.SymbolTreeBoxStyleType.ArrayStyle Then
                        IndexEnable = False
                    End If

                    If cSymbolInfo.Selected = False Then
                        IndexEnable = False
                    End If
                End If
                ibIndex.Enabled = IndexEnable
                ' Max is set before value so the value stays within range. For example, a
                ' DataCount of 5 allows indexes 0 to 4. The index is read first, because a lower
                ' Max clamps the box and that change is written into the selected node.
                Dim iIndex As Short = cSymbolInfo.Index
                ibIndex.Max = cSymbolInfo.DataCount - 1
                ibIndex.value = iIndex
            Else
                ibIndex.Enabled = False
            End If
        End If
        cSymbolInfo = Nothing

        Exit Sub

L0:
        If Err.Number <> &H80040000 Then
            AppError(DF_FncName, "tvSymbol_NodeClick", Err.Number, Err.Description, Err.Source)
        Else
            RaiseEvent OnError()
        End If

        If Not cSymbolInfo Is Nothing Then
            cSymbolInfo = Nothing
        End If

        ' As in tvSymbol_AfterExpand, a failure clears m_ExpandState so that any pending node
        ' building stops.
        m_ExpandState = False
    End Sub

    ''' <summary>
    ''' Every key added to or searched in tvSymbol goes through here, so inserts and Find calls
    ''' agree on the TV_ prefix.
    ''' </summary>
    Private Function GetTreeViewKey(ByVal name_Renamed As String) As String
        GetTreeViewKey = TREEVIEW_KEY_PREFIX & name_Renamed
    End Function
#End Region

End Class
