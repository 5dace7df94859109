' Provides an _INPXNode implementation in which every member returns an empty result: a
' zero-length child array, empty strings for the names, display string and key, and the zero image
' index.
Option Strict Off
Option Explicit On
Friend Class INPXNode
    Implements _INPXNode

    Public Function GetChiledNodeInfo() As Object() Implements _INPXNode.GetChiledNodeInfo

        ' A zero-length array rather than Nothing, so UBound returns -1 and a loop over the
        ' children runs no iterations.
        Dim Result As Object() = New Object() {}
        Return Result

    End Function
    Public Function GetMachineName() As String Implements _INPXNode.GetMachineName
        Return ""
    End Function

    Public Function GetNodeMachineName() As String Implements _INPXNode.GetNodeMachineName
        Return ""
    End Function

    Public Function GetNodeName() As String Implements _INPXNode.GetNodeName
        Return ""

    End Function

    ''' <summary>
    ''' Members are numbered from 0 in declaration order, so None is 0 and TreeLine is 6.
    ''' </summary>
    Public Enum NodeImageIndex
        None
        ProServer
        AGP
        GP
        Machine
        Sheet
        TreeLine
    End Enum

    Public Function GetSymbolName() As String Implements _INPXNode.GetSymbolName
        Return ""
    End Function

    Public ReadOnly Property DisplayString() As String Implements _INPXNode.DisplayString
        Get

            Return ""
        End Get
    End Property

    Public ReadOnly Property ImageIndex() As NodeImageIndex Implements _INPXNode.ImageIndex
        Get
            ' Nothing converts to the enum's zero value, so this always reports None.
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property Key() As String Implements _INPXNode.Key
        Get

            Return ""
        End Get
    End Property

End Class
