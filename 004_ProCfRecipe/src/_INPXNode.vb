''' <summary>
''' Implemented by the tree items. ImageIndex and DisplayString determine how each item is shown.
''' </summary>
Friend Interface _INPXNode
    Property Parent() As Object


    ''' <summary>
    ''' ツリー表示用アイコンINDEX プロパティ
    ''' </summary>
    ReadOnly Property ImageIndex() As INPXNode.NodeImageIndex

    ''' <summary>
    ''' 表示用文字列取得プロパティ
    ''' </summary>
    ReadOnly Property DisplayString() As String

    ''' <summary>
    ''' 配下のオブジェクト情報の取得
    ''' </summary>
    Function GetChiledNodeInfo() As Object()

    ''' <summary>
    ''' 識別子を取得する
    ''' </summary>
    ReadOnly Property Key() As String

    ''' <summary>
    ''' ノード名を取得する
    ''' </summary>
    Function GetNodeName() As String
    ''' <summary>
    ''' Machine name only. GetNodeMachineName returns it joined to the node name as node::machine.
    ''' </summary>
    Function GetMachineName() As String

    ''' <summary>
    ''' ノード名::機器名
    ''' </summary>
    ''' <returns></returns>
    Function GetNodeMachineName() As String

    ''' <summary>
    ''' ノード名::シンボル名を返す(ノードとあれば)
    ''' </summary>
    Function GetSymbolName() As String
End Interface
