' Represents a network node at the top of the node tree view and lists the machines under it as
' children. It has no parent, so its key, display text and node-machine name are all just its
' name. GetChiledNodeInfo fetches up to MachineCount machine records by node name. For each
' machine it makes one more library call to get the protocol driver name, then wraps the pair in a
' clsMachineInformation whose parent is this node. The returned array is 1-based with element 0
' left empty.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
''' <summary>
''' 処理名  :clsNodeInformation
''' 機能    :ノードリストのビュー表示用クラス
''' </summary>
Friend Class clsNodeInformation
   Implements _INPXNode

   '----- メンバー変数定義 -----
   ''' <summary>IPAddress(Integer型)</summary>
   Private m_dwIPAdr As Integer

   ''' <summary>ローカルナンバー(Short型)</summary>
   Private m_wLocalNumbr As Short

   ''' <summary>ノードタイプ(Byte型)</summary>
   Dim m_bNodeType As Byte

   ''' <summary>ノード名称(String型)</summary>
   Private m_sName As String

   ''' <summary>Node配下のマシンの数(Integer型)</summary>
   Private m_iMachineCount As Integer

   '-----------------------------------
   ''' <summary>コンストラクタ</summary>
   ''' <remarks></remarks>
   Public Sub New()
      MyBase.New()
   End Sub

   '-----------------------------------
   ''' <summary>親ノード(ノードは親を持たない)</summary>
   ''' <returns>Nothingを返します。</returns>
   Public Property Parent() As Object
      Get
         ' The getter returns Nothing and the setter discards its value, which keeps every node at
         ' the root of the keys that machines build from it.
         Return Nothing
      End Get
      Set(ByVal Value As Object)
      End Set
   End Property

    '-----------------------------------
    ''' <summary>プロパティー(int型)</summary>
    Public Property IPAddress() As Integer
        Get
            'プロパティ値を返す
            IPAddress = m_dwIPAdr
        End Get
        Set(ByVal Value As Integer)
            'プロパティ値を設定
            m_dwIPAdr = Value
        End Set
    End Property

   '-----------------------------------
   ''' <summary>プロパティー(Short型)</summary>
   Public Property LocalNumber() As Short
      Get
         'プロパティ値を返す
         LocalNumber = m_wLocalNumbr
      End Get
      Set(ByVal Value As Short)
         'プロパティ値を設定
         m_wLocalNumbr = Value
      End Set
   End Property

   '-----------------------------------
    ''' <summary>ノードタイプの設定及び取得します。</summary>
    ''' <value>タイプコードを設定します。</value>
    ''' <returns>タイプコードを返します。</returns>
    ''' <remarks></remarks>
   Public Property NodeType() As modProEasyUnDoc.ProEasyNodeType
      Get
         'プロパティ値を返す
         NodeType = CType(m_bNodeType, modProEasyUnDoc.ProEasyNodeType)
      End Get
      Set(ByVal Value As modProEasyUnDoc.ProEasyNodeType)
         'プロパティ値を設定
         m_bNodeType = CByte(Value)
      End Set
   End Property 

   '-----------------------------------
   ''' <summary>ノード名称の設定及び取得します。</summary>
   ''' <value>ノード名称を設定します。</value>
   ''' <returns>ノード名称を返します。</returns>
   ''' <remarks></remarks>
   Public Property Name() As String
      Get
         'プロパティ値を返す
         Name = m_sName
      End Get
      Set(ByVal Value As String)
         'プロパティ値を設定
         m_sName = Value
      End Set
   End Property

   '-----------------------------------
   ''' <summary>マシン数の設定及び取得します。</summary>
   ''' <value>マシン数を設定します。</value>
   ''' <returns>マシン数を返します。</returns>
   ''' <remarks></remarks>
   Public Property MachineCount() As Integer
      Get
         'プロパティ値を返す
         MachineCount = m_iMachineCount
      End Get
      Set(ByVal Value As Integer)
         'プロパティ値を設定
         m_iMachineCount = Value
      End Set
   End Property

   '-----------------------------------
   ''' <summary>ノード名称を返します。</summary>
   ''' <returns>ノード名称を返します。</returns>
   ''' <remarks></remarks>
   Private ReadOnly Property DisplayName() As String Implements _INPXNode.DisplayString
      Get
         'ノード名称を返す
         DisplayName = m_sName
      End Get
   End Property

   '-----------------------------------
   ''' <summary>ノードタイプ毎に対応した値を返します。</summary>
   ''' <returns></returns>
   ''' <remarks></remarks>
   Private ReadOnly Property ImageIndex() As INPXNode.NodeImageIndex Implements _INPXNode.ImageIndex
      Get
         '移行する場合は要注意
         Select Case NodeType
            ' Only the pro server, AGP and GP types get their own icon; every other node type
            ' falls to None below.
            Case modProEasyUnDoc.ProEasyNodeType.NPX_NodeType_ProServer
               Return INPXNode.NodeImageIndex.ProServer

            Case modProEasyUnDoc.ProEasyNodeType.NPX_NodeType_AGP
               Return INPXNode.NodeImageIndex.AGP

            Case modProEasyUnDoc.ProEasyNodeType.NPX_NodeType_GP
               Return INPXNode.NodeImageIndex.GP

            Case Else
               Return INPXNode.NodeImageIndex.None
         End Select
      End Get
   End Property

   '-----------------------------------
   ''' <summary>Keyにノード名称を返します。</summary>
   ''' <returns>ノード名称を返します。</returns>
   ''' <remarks></remarks>
   Private ReadOnly Property Key() As String Implements _INPXNode.Key
      Get
         '自身のKeyにノード名称を返す
         Return m_sName
      End Get
   End Property

   ''' <summary>
   ''' Returns the protocol driver name for one machine of a node, read from the returned structure
   ''' through modUtility.GetStringtoBytes, or an empty string when the library call fails.
   ''' </summary>
   Private Function GetProtocolDriverInfo(ByVal sNodeName As String, ByVal sMachineName As String) As String
      Dim oResult As String
      Dim oProtoclDriverInformation As modProEasyUnDoc.NPX_ProtoclDriverInformation
      Dim iResultCode As Integer

      oResult = ""

      oProtoclDriverInformation = New modProEasyUnDoc.NPX_ProtoclDriverInformation
      iResultCode = modProEasyUnDoc.NPX_GetProtoclDriverInfo(sNodeName, sMachineName, oProtoclDriverInformation)
      If iResultCode = 0 Then
         oResult = modUtility.GetStringtoBytes(oProtoclDriverInformation.m_staProtoclDriverName)
      End If
      GetProtocolDriverInfo = oResult
   End Function

   Private Function GetChiledNodeInfo() As Object() Implements _INPXNode.GetChiledNodeInfo
      ' Sized from MachineCount. With 0 the array is empty, so the query below is skipped and no
      ' machines are listed.
      Dim oMachineInformation(MachineCount - 1) As modProEasyUnDoc.NPX_MachineInformation
      Dim iResultCode As Integer
      Dim oResult() As Object
      Dim iIndex As Integer
      Dim iActual As Integer


      ' iResultCode is 0 by default, so with MachineCount 0 the success branch still runs with
      ' iActual 0 and returns only the empty element 0.
      If MachineCount > 0 Then iResultCode = modProEasyUnDoc.NPX_GetMachineInfoFromIndex(Name, 0, MachineCount, oMachineInformation(0), iActual)

      ' A failed query returns a single empty element, the same shape as a node with no machines.
      If iResultCode = 0 Then
         '　　　（取得したマシン数を要素として配列を初期設定）
         ReDim oResult(iActual)
         '   　　（マシン数*の最大値　の数だけ繰り返し(ループカウンタ：iIndex 1 ～ マシン数の最大値))
         For iIndex = 1 To iActual
            ' Record iIndex - 1 fills result slot iIndex; for example, iActual 3 maps records 0, 1
            ' and 2 to slots 1, 2 and 3.
            Dim iArrayIndex As Integer
            '　　　　（クラス(Me)を親としたマシン情報データタイプclsMachineInformationを作成し、返り値（格納配列）の要素とする）
            iArrayIndex = iIndex - 1
            oResult(iIndex) = New clsMachineInformation
            ' With this node as Parent, the machine builds keys such as N1.M1 and passes the node
            ' name to its own sheet queries.
            oResult(iIndex).Parent = Me
            oResult(iIndex).Name = modUtility.GetStringtoBytes(oMachineInformation(iArrayIndex).m_staMachineName)
            ' The protocol query uses the machine name just stored, which means one extra library
            ' call per machine.
            oResult(iIndex).ProtocolName = GetProtocolDriverInfo(Me.Name, oResult(iIndex).Name)
         Next
      Else
         ReDim oResult(0)
      End If

      GetChiledNodeInfo = CType(VB6.CopyArray(oResult), Object())

   End Function

   '-----------------------------------
   ''' <summary>ノード名称を返します。</summary>
   ''' <value></value>
   ''' <returns>ノード名称を返します。</returns>
   ''' <remarks></remarks>
   Private Function GetNodeName() As String Implements _INPXNode.GetNodeName
      GetNodeName = m_sName
   End Function

   '-----------------------------------
   ''' <summary>マシン名称を返します。</summary>
   ''' <value></value>
   ''' <returns>""を返します。</returns>
   ''' <remarks></remarks>
   Private Function GetMachineName() As String Implements _INPXNode.GetMachineName
      GetMachineName = ""
   End Function

   '-----------------------------------
   ''' <summary>ノード名称.マシン名称(マシン名称が無い場合ノード名称のみ)</summary>
   ''' <value></value>
   ''' <returns>ノード名称.マシン名称(マシン名称が無い場合ノード名称のみ)</returns>
   ''' <remarks></remarks>
   Private Function GetNodeMachineName() As String Implements _INPXNode.GetNodeMachineName
      ' A node has no machine part, so the node name is returned alone.
      Return m_sName
   End Function

   '-----------------------------------
   ''' <summary>シンボル名を返します。</summary>
   ''' <value></value>
   ''' <returns>""を返します。</returns>
   ''' <remarks></remarks>
   Private Function GetSymbolName() As String Implements _INPXNode.GetSymbolName 
      GetSymbolName = ""
   End Function

End Class
