''' <summary>
''' 001's side of the node classes linked from 006_ProMultiRecipe: the members of _INPXNode that only the symbol tree
''' uses come from INPXNode, and the symbol gets the members frmSymbol and SymbolTreeBox read.
''' </summary>
Partial Friend Class clsNodeInformation
    Inherits INPXNode
End Class

Partial Friend Class clsMachineInformation
    Inherits INPXNode
End Class

Partial Friend Class clsSheetInformation
    Inherits INPXNode

    Private ReadOnly Property INPXNode_Text() As String Implements _INPXNode.Text
        Get
            Return m_sName
        End Get
    End Property
End Class

Partial Friend Class clsSymbolInformation
    Inherits INPXNode

    Public Property Description() As String = ""
    Public Property Selected() As Boolean = True

    ''' <summary>A symbol placed directly on a sheet.</summary>
    Public ReadOnly Property TopLevel() As Boolean
        Get
            Return TypeOf m_oParent Is clsSheetInformation
        End Get
    End Property

    ''' <summary>"sheet.sym[i].member": the path with the index of each array element in the element style.</summary>
    Private ReadOnly Property INPXNode_Text() As String Implements _INPXNode.Text
        Get
            Dim sText As String = m_sSymbolName
            If m_iIndex >= 0 And If(m_iAppKind = easyAppKind.easygroup, GroupStyle, SymbolStyle) = SymbolTreeBox.SymbolTreeBoxStyleType.ElementStyle Then sText = sText & "[" & m_iIndex & "]"
            If m_oParent Is Nothing Then Return sText
            Return CType(m_oParent, _INPXNode).Text & "." & sText
        End Get
    End Property
End Class
