' Stand-in for the VB6 control arrays of Microsoft.VisualBasic.Compatibility.VB6
' (RadioButtonArray, LabelArray) as the parts' designer files declare and use them.
Imports System.ComponentModel

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public MustInherit Class ControlArrayBase(Of T As Control)
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly m_Items As New Dictionary(Of Short, T)

        Protected Sub New(ByVal Container As IContainer)
            If Container IsNot Nothing Then Container.Add(Me)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As T
            Get
                Return m_Items(Index)
            End Get
        End Property

        Public Sub SetIndex(ByVal o As T, ByVal Index As Short)
            m_Items(Index) = o
            HookUp(o)
        End Sub

        Public Function GetIndex(ByVal o As T) As Short
            For Each kv As KeyValuePair(Of Short, T) In m_Items
                If kv.Value Is o Then Return kv.Key
            Next
            Throw New ArgumentException("Control is not in the array.")
        End Function

        Protected Overridable Sub HookUp(ByVal o As T)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadioButtonArray
        Inherits ControlArrayBase(Of RadioButton)

        Public Event CheckedChanged As EventHandler
        Public Event KeyUp As KeyEventHandler

        Public Sub New()
            MyBase.New(Nothing)
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        ''' <summary>
        ''' Only CheckedChanged and KeyUp are passed on, with the button as sender; the library's
        ''' RadioButtonArray also offers the button's other events, such as Click.
        ''' </summary>
        Protected Overrides Sub HookUp(ByVal o As RadioButton)
            AddHandler o.CheckedChanged, Sub(s, e) RaiseEvent CheckedChanged(s, e)
            AddHandler o.KeyUp, Sub(s, e) RaiseEvent KeyUp(s, e)
        End Sub
    End Class

    Public Class LabelArray
        Inherits ControlArrayBase(Of Label)

        Public Sub New()
            MyBase.New(Nothing)
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

End Namespace
