Option Strict Off
Option Explicit On

''' <summary>
''' Every node type must implement all members, including the root-only ones, because an interface
''' cannot mark members optional.
''' </summary>
Interface _INPXNode
    Property Parent() As Object

    '
    ' If node is group, it's means subNodeList of this node was Get.
    ' If node is a symbol, it's always return 1, means it is a ".sym file name" array.
    '
    Function GetChiledNodeInfo() As Object()

    '
    ' Get chiled node info Errors
    '
    Property GetChiledNodeInfoError() As INPXNode.INPXErrorType

    '
    ' Get NXP file's style
    '
    Property GroupStyle() As SymbolTreeBox.SymbolTreeBoxStyleType
    ''' <summary>
    ''' Groups and symbols each get their own style of the same type.
    ''' </summary>
    Property SymbolStyle() As SymbolTreeBox.SymbolTreeBoxStyleType

    '
    ' For Root node only
    '
    Property EnableGroup() As Boolean
    Property EnableGroupArraySymbol() As Boolean
    Property SelectFirstSymbol() As Boolean
    Property TargetSheet() As String


    '
    ' ImageIndex
    '
    ReadOnly Property ImageIndex() As INPXNode.NodeImageIndex

    '
    ' String display on tree node/
    '
    ReadOnly Property DisplayString() As String

    ' Node text
    ReadOnly Property Text() As String


    '
    ' Key
    '
    ReadOnly Property Key() As String


    '
    ' Get Node name.
    '
    Function GetNodeName() As String

    '
    ' Get node's Machine Name
    '
    Function GetMachineName() As String
    Function GetNodeMachineName() As String


    '
    ' Get display Symbol name
    '
    Function GetSymbolName() As String

End Interface
