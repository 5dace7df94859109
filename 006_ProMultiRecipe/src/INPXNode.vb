''' <summary>
''' Defines a tree-node contract with image kinds for server and GP entries, machines, sheets and
''' tree lines, counting up from None = 0. Every member returns an empty value: the strings are "",
''' the child-node info is a zero-length array, and ImageIndex, whose getter assigns nothing, yields
''' the enum default None.
''' </summary>
Friend Class INPXNode

    Public Enum NodeImageIndex
        None = 0

        '局
        ProServer
        AGP '旧GP
        GP

        '機器
        Machine

        'シート
        Sheet

        'ツリー
        TreeLine
    End Enum


    '表示文字列
    Public ReadOnly Property DisplayString() As String
        Get
            DisplayString = ""
        End Get
    End Property
    'キー
    Public ReadOnly Property Key() As String
        Get
            Key = ""
        End Get
    End Property
    '表示画像
    Public ReadOnly Property ImageIndex() As NodeImageIndex
        Get

        End Get
    End Property


    Public Overloads Function GetChiledNodeInfo() As Object()
        GetChiledNodeInfo = New Object() {}
    End Function


    '局名を取得
    Public Overloads Function GetNodeName() As String
        GetNodeName = ""
    End Function
    '機器名を取得
    Public Overloads Function GetMachineName() As String
        GetMachineName = ""
    End Function
    '局名.機器名を取得
    Public Overloads Function GetNodeMachineName() As String
        GetNodeMachineName = ""
    End Function

    'シート名を取得する
    Public Overloads Function GetSymbolName() As String
        GetSymbolName = ""
    End Function


End Class
