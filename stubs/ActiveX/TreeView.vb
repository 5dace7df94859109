' Stand-in for the ActiveX TreeView control (AxMSComctlLib.AxTreeView) and its MSComctlLib Node
' and Nodes objects: a WinForms TreeView with the members and the NodeCheck event the forms use.
Imports System.ComponentModel

Namespace MSComctlLib

    Public Enum TreeRelationshipConstants
        tvwFirst = 0
        tvwLast = 1
        tvwNext = 2
        tvwPrevious = 3
        tvwChild = 4
    End Enum

    Public Enum TreeLineStyleConstants
        tvwTreeLines = 0
        tvwRootLines = 1
    End Enum

    ''' <summary>
    ''' Index is not shadowed, so it stays TreeNode's 0-based place among the node's siblings, and
    ''' Nodes.Add uses that place for tvwPrevious and tvwNext; the ActiveX Node's Index is instead
    ''' its 1-based place in the Nodes collection.
    ''' </summary>
    Public Class Node
        Inherits TreeNode

        Public Shadows ReadOnly Property Parent As Node
            Get
                Return CType(MyBase.Parent, Node)
            End Get
        End Property

        Public ReadOnly Property Child As Node
            Get
                Return CType(FirstNode, Node)
            End Get
        End Property

        Public ReadOnly Property FirstSibling As Node
            Get
                Return CType(Siblings(0), Node)
            End Get
        End Property

        Public ReadOnly Property [Next] As Node
            Get
                Return CType(NextNode, Node)
            End Get
        End Property

        ' An OLE colour, as the ActiveX Node holds it.
        Public Shadows Property ForeColor As UInteger
            Get
                Return CUInt(ColorTranslator.ToOle(MyBase.ForeColor))
            End Get
            Set(ByVal value As UInteger)
                MyBase.ForeColor = ColorTranslator.FromOle(CInt(value))
            End Set
        End Property

        Public Property _ObjectDefault As String
            Get
                Return Text
            End Get
            Set(ByVal value As String)
                Text = value
            End Set
        End Property

        Friend ReadOnly Property Siblings As TreeNodeCollection
            Get
                If MyBase.Parent Is Nothing Then Return TreeView.Nodes
                Return MyBase.Parent.Nodes
            End Get
        End Property
    End Class

    ' All nodes of the tree in the order added (1-based), found by index or by key; keys are
    ' unique across the whole tree.
    Public Class Nodes
        Private ReadOnly m_Tree As TreeView
        Private ReadOnly m_List As New List(Of Node)
        Private ReadOnly m_Keys As New Dictionary(Of String, Node)

        Friend Sub New(ByVal tree As TreeView)
            m_Tree = tree
        End Sub

        Public Function Add(Optional ByVal Relative As Object = Nothing, Optional ByVal Relationship As Object = Nothing, Optional ByVal Key As Object = Nothing, Optional ByVal Text As Object = Nothing) As Node
            Dim n As New Node
            Dim sKey As String = If(Key Is Nothing, "", CStr(Key))
            If sKey <> "" AndAlso m_Keys.ContainsKey(sKey) Then Err.Raise(35602, , "Key is not unique in collection")
            If Text IsNot Nothing Then n.Text = CStr(Text)
            n.Name = sKey
            If Relative Is Nothing Then
                m_Tree.Nodes.Add(n)
            Else
                Dim r As Node = Item(Relative)
                Select Case If(Relationship Is Nothing, TreeRelationshipConstants.tvwNext, CType(Relationship, TreeRelationshipConstants))
                    Case TreeRelationshipConstants.tvwChild
                        r.Nodes.Add(n)
                    Case TreeRelationshipConstants.tvwFirst
                        r.Siblings.Insert(0, n)
                    Case TreeRelationshipConstants.tvwLast
                        r.Siblings.Add(n)
                    Case TreeRelationshipConstants.tvwPrevious
                        r.Siblings.Insert(r.Index, n)
                    Case Else
                        r.Siblings.Insert(r.Index + 1, n)
                End Select
            End If
            If sKey <> "" Then m_Keys.Add(sKey, n)
            m_List.Add(n)
            Return n
        End Function

        ' A String is a key, a number a 1-based index.
        Default Public ReadOnly Property Item(ByVal Index As Object) As Node
            Get
                Dim n As Node = Nothing
                If TypeOf Index Is Node Then
                    n = Index
                ElseIf TypeOf Index Is String Then
                    m_Keys.TryGetValue(Index, n)
                ElseIf IsNumeric(Index) AndAlso CInt(Index) >= 1 AndAlso CInt(Index) <= m_List.Count Then
                    n = m_List(CInt(Index) - 1)
                End If
                If n Is Nothing Then Err.Raise(35601, , "Element not found")
                Return n
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_List.Count
            End Get
        End Property

        Public Sub Clear()
            m_Tree.Nodes.Clear()
            m_List.Clear()
            m_Keys.Clear()
        End Sub
    End Class

End Namespace

Namespace AxMSComctlLib

    Public Class ITreeViewEvents_NodeCheckEvent
        Public node As MSComctlLib.Node

        Public Sub New(ByVal node As MSComctlLib.Node)
            Me.node = node
        End Sub
    End Class

    Public Class AxTreeView
        Inherits TreeView
        Implements ISupportInitialize

        Private ReadOnly m_Nodes As MSComctlLib.Nodes

        ' Raised when the user checks or unchecks a node; not when code sets Checked.
        Public Event NodeCheck(ByVal sender As Object, ByVal e As ITreeViewEvents_NodeCheckEvent)

        Public Sub New()
            m_Nodes = New MSComctlLib.Nodes(Me)
        End Sub

        Public Shadows ReadOnly Property Nodes As MSComctlLib.Nodes
            Get
                Return m_Nodes
            End Get
        End Property

        Public Property LineStyle As MSComctlLib.TreeLineStyleConstants
            Get
                Return If(ShowRootLines, MSComctlLib.TreeLineStyleConstants.tvwRootLines, MSComctlLib.TreeLineStyleConstants.tvwTreeLines)
            End Get
            Set(ByVal value As MSComctlLib.TreeLineStyleConstants)
                ShowRootLines = (value = MSComctlLib.TreeLineStyleConstants.tvwRootLines)
            End Set
        End Property

        ' The saved ActiveX state is accepted and not used.
        Public Property OcxState As AxHost.State

        Protected Overrides Sub OnAfterCheck(ByVal e As TreeViewEventArgs)
            MyBase.OnAfterCheck(e)
            If e.Action <> TreeViewAction.Unknown Then RaiseEvent NodeCheck(Me, New ITreeViewEvents_NodeCheckEvent(CType(e.Node, MSComctlLib.Node)))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
