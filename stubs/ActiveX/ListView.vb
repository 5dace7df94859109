' Stand-in for the ActiveX ListView control (AxMSComctlLib.AxListView) and its MSComctlLib
' ListItems/ListItem/ColumnHeaders objects: a WinForms ListView with the members the forms use.
' Columns and view mode (held by the OcxState) are set on the ListView itself in the designer.
Imports System.ComponentModel

Namespace MSComctlLib

    Public Class ListItem
        Inherits ListViewItem

        ' SubItems(0) is the item's own text; higher indexes are the report columns.
        Public Shadows Property SubItems(ByVal Index As Integer) As String
            Get
                If Index < MyBase.SubItems.Count Then Return MyBase.SubItems(Index).Text
                Return ""
            End Get
            Set(ByVal value As String)
                Do While MyBase.SubItems.Count <= Index
                    MyBase.SubItems.Add("")
                Loop
                MyBase.SubItems(Index).Text = value
            End Set
        End Property

        ' An OLE colour, as the ActiveX ListItem holds it.
        Public Shadows Property ForeColor As UInteger
            Get
                Return CUInt(ColorTranslator.ToOle(MyBase.ForeColor))
            End Get
            Set(ByVal value As UInteger)
                MyBase.ForeColor = ColorTranslator.FromOle(CInt(value))
            End Set
        End Property

        ' 1-based position in the list.
        Public Shadows ReadOnly Property Index As Integer
            Get
                Return MyBase.Index + 1
            End Get
        End Property
    End Class

    ' The list's items, 1-based.
    Public Class ListItems
        Private ReadOnly m_List As ListView

        Friend Sub New(ByVal list As ListView)
            m_List = list
        End Sub

        ' Icon and SmallIcon are accepted and not shown: the list has no image lists.
        Public Function Add(Optional ByVal Index As Object = Nothing, Optional ByVal Key As Object = Nothing, Optional ByVal Text As Object = Nothing, Optional ByVal Icon As Object = Nothing, Optional ByVal SmallIcon As Object = Nothing) As ListItem
            Dim li As New ListItem
            If Key IsNot Nothing Then li.Name = CStr(Key)
            If Text IsNot Nothing Then li.Text = CStr(Text)
            If Index Is Nothing Then
                m_List.Items.Add(li)
            Else
                m_List.Items.Insert(CInt(Index) - 1, li)
            End If
            Return li
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As ListItem
            Get
                Return CType(m_List.Items(CInt(Index) - 1), ListItem)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return m_List.Items.Count
            End Get
        End Property

        Public Sub Remove(ByVal Index As Object)
            m_List.Items.RemoveAt(CInt(Index) - 1)
        End Sub

        Public Sub Clear()
            m_List.Items.Clear()
        End Sub
    End Class

    ' The list's columns, 1-based.
    Public Class ColumnHeaders
        Private ReadOnly m_List As ListView

        Friend Sub New(ByVal list As ListView)
            m_List = list
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As ColumnHeader
            Get
                Return m_List.Columns(CInt(Index) - 1)
            End Get
        End Property
    End Class

End Namespace

Namespace AxMSComctlLib

    Public Class AxListView
        Inherits ListView
        Implements ISupportInitialize

        Private ReadOnly m_Items As MSComctlLib.ListItems
        Private ReadOnly m_Columns As MSComctlLib.ColumnHeaders

        Public Sub New()
            m_Items = New MSComctlLib.ListItems(Me)
            m_Columns = New MSComctlLib.ColumnHeaders(Me)
        End Sub

        Public ReadOnly Property ListItems As MSComctlLib.ListItems
            Get
                Return m_Items
            End Get
        End Property

        Public ReadOnly Property ColumnHeaders As MSComctlLib.ColumnHeaders
            Get
                Return m_Columns
            End Get
        End Property

        ' The saved ActiveX state is accepted and not used.
        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
