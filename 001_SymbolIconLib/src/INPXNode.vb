''' <summary>
''' Placeholder node. Every getter returns an empty string or a default value, and every setter
''' discards its input, except the two styles, which are kept.
''' </summary>
Friend Class INPXNode
    Implements _INPXNode
    ''' <summary>
    ''' Members take the values 0 through 6 in declared order, so None is 0, which is what the empty
    ''' ImageIndex getter yields.
    ''' </summary>
    Public Enum NodeImageIndex
        None
        ProServer
        AGP
        GP
        Machine
        sheet
        TreeLine
    End Enum
    ''' <summary>
    ''' OK is 0, the value that any getter of this type with no Return yields.
    ''' </summary>
    Public Enum INPXErrorType
        OK
        ProEasyError
        ApplicationError
    End Enum
    ''' <summary>
    ''' The empty getter yields INPXErrorType.OK, so callers always see no error, and assigned
    ''' values are dropped.
    ''' </summary>
    Public Property GetChiledNodeInfoError() As INPXErrorType Implements _INPXNode.GetChiledNodeInfoError
        Get

        End Get
        Set(ByVal Value As INPXErrorType)

        End Set
    End Property
    ''' <summary>
    ''' Keeps the style the tree gives; until then the default 0 of SymbolTreeBoxStyleType.
    ''' </summary>
    Public Property GroupStyle() As SymbolTreeBox.SymbolTreeBoxStyleType Implements _INPXNode.GroupStyle

    ''' <summary>
    ''' Auto-property like GroupStyle that returns the last assigned style, or the enum's 0 member
    ''' before any assignment. The two styles are stored independently of each other.
    ''' </summary>
    Public Property SymbolStyle() As SymbolTreeBox.SymbolTreeBoxStyleType Implements _INPXNode.SymbolStyle

    ''' <summary>
    ''' The getter has no Return, so it yields False. The same holds for EnableGroupArraySymbol and
    ''' SelectFirstSymbol below.
    ''' </summary>
    Public Property EnableGroup() As Boolean Implements _INPXNode.EnableGroup
        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Property EnableGroupArraySymbol() As Boolean Implements _INPXNode.EnableGroupArraySymbol
        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Property SelectFirstSymbol() As Boolean Implements _INPXNode.SelectFirstSymbol
        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Public Property TargetSheet() As String Implements _INPXNode.TargetSheet
        Get
            Return ""
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ''' <summary>
    ''' Returns a fresh zero-length array on every call rather than Nothing, so a caller's For Each
    ''' over the result runs no iterations and needs no null check.
    ''' </summary>
    Public Function GetChiledNodeInfo() As Object() Implements _INPXNode.GetChiledNodeInfo
        Return New Object() {}
    End Function

    Public Function GetNodeName() As String Implements _INPXNode.GetNodeName
        Return ""
    End Function

    Public Function GetMachineName() As String Implements _INPXNode.GetMachineName
        Return ""
    End Function

    Public Function GetNodeMachineName() As String Implements _INPXNode.GetNodeMachineName
        Return ""
    End Function

    Public Function GetSymbolName() As String Implements _INPXNode.GetSymbolName
        Return ""
    End Function

    ''' <summary>
    ''' With no Return the getter yields NodeImageIndex.None.
    ''' </summary>
    Public ReadOnly Property ImageIndex() As NodeImageIndex Implements _INPXNode.ImageIndex
        Get

        End Get

    End Property

    Public ReadOnly Property DisplayString() As String Implements _INPXNode.DisplayString
        Get
            Return ""
        End Get

    End Property

    Public ReadOnly Property Text() As String Implements _INPXNode.Text
        Get
            Return ""
        End Get

    End Property

    ''' <summary>
    ''' Gives Nothing whatever was assigned, so reading Parent after setting it still returns
    ''' Nothing.
    ''' </summary>
    Public Property Parent() As Object Implements _INPXNode.Parent
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Key, Text and DisplayString all return the same empty string, so two instances cannot be
    ''' told apart by Key.
    ''' </summary>
    Public ReadOnly Property Key() As String Implements _INPXNode.Key
        Get
            Return ""
        End Get

    End Property
End Class
