' Represents a machine under a network node in the node tree view and lists that machine's local
' symbol sheets as its children. The parent must be a clsNodeInformation: its name prefixes this
' machine's key and node-machine name, and both sheet queries need it because the library calls
' take the node name and machine name together. GetChiledNodeInfo first asks for the local sheet
' count, then fetches that many sheet records and wraps each in a clsSheetInformation whose parent
' is this object. The returned array is 1-based with element 0 left empty.
Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' 処理名  :clsMachineInformation
''' 機能    :ノードリストのビュー表示用クラス(マシン)
''' </summary>
Friend Class clsMachineInformation
	Implements _INPXNode
	
	'----- メンバー変数定義 -----
	''' <summary>クラス(clsNodeInformation)</summary>
	Private m_cNode As clsNodeInformation
	
	''' <summary>マシン名称(String型)</summary>
	Private m_sName		As String
	
	''' <summary>プロトコルドライバー(String型)</summary>
	Private m_sProtocolName		As String
	
	'-----------------------------------
	''' <summary>クラス(clsNodeInformation)の割り当て</summary>
	''' <remarks></remarks>
	Public Property Parent() As Object
		Get
			Parent = m_cNode
		End Get
		Set(ByVal Value As Object)
			
			' Any value that is not a clsNodeInformation, including Nothing, clears the parent;
			' Key then falls back to the bare machine name and the child list is empty.
			If TypeOf Value Is clsNodeInformation Then
				
				m_cNode = CType(Value, clsNodeInformation)
			Else
				m_cNode = Nothing
			End If
			
		End Set
	End Property
	
	'-----------------------------------
	''' <summary>プロパティー(マシン名称(String型))</summary>
	''' <remarks>マシン名称(String型)</remarks>
	Public Property Name() As String
		Get
			'   フィールド変数からプロパティ値を返す
			Name = m_sName
		End Get
		Set(ByVal Value As String)
			''フィールド変数にプロパティ値を設定
			m_sName = Value
		End Set
	End Property
	
	'-----------------------------------
	''' <summary>プロトコルドライバー(String型)</summary>
	''' <remarks></remarks>
	Public Property ProtocolName() As String
		Get
			''フィールド変数からプロパティ値を返す
			ProtocolName = m_sProtocolName
		End Get
		Set(ByVal Value As String)
			''フィールド変数にプロパティ値を設定
			m_sProtocolName = Value
		End Set
	End Property
	
	'-----------------------------------
	''' <summary>マシン名称・プロトコルドライバー名を連結したString
	''' 型を返します。</summary>
	''' <remarks></remarks>
	Private ReadOnly Property DisplayName() As String Implements _INPXNode.DisplayString
		Get
			''マシン名称・プロトコルドライバー名を連結したString型を返す
			DisplayName = m_sName & " " & m_sProtocolName
		End Get
	End Property
	
	''' <summary>
	''' Every machine shows the same machine icon regardless of its protocol.
	''' </summary>
	Private ReadOnly Property ImageIndex() As INPXNode.NodeImageIndex Implements _INPXNode.ImageIndex
		Get
			Return INPXNode.NodeImageIndex.Machine
		End Get
	End Property
	
	'-----------------------------------
	''' <summary>キー</summary>
	''' <remarks>自身のKeyを返す(ルートが必要な場合再帰的に)</remarks>
	Private ReadOnly Property Key() As String Implements _INPXNode.Key
		Get
			' Example: machine M1 under node N1 gives the key N1.M1, and without a parent the key
			' is just M1.
			If m_cNode Is Nothing Then
				'----- 親なし コントロール -----
				Key = m_sName
			Else
				'----- 再帰的 -----
				Key = CType(m_cNode, _INPXNode).Key & "." & m_sName
			End If
		End Get
	End Property
	
	'-----------------------------------
	''' <summary>
	''' 機能:シンボルシート総数取得処理
	''' </summary>
	''' <param name="eTypeOfTargetSheet"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetCountOfSymbolSheet(ByVal eTypeOfTargetSheet As modProEasyUnDoc.E_eTypeOfTargetSheet) As Integer
		' Returns 0 when there is no parent or the library call fails, so callers cannot tell an
		' error from a machine without sheets.
		Dim iResultVal As Integer                     '（関数戻り値）
		Dim iResultCode As Integer                    '（関数リターンコード）
		Dim iCountOfSymbolSheet As Integer            '（取得シンボルシート総数）
		
		'　（親が有）
		If Not (m_cNode Is Nothing) Then
			'　NPX_GetCountOfSymbolSheet() 'シンボルシート総数取得関数
			iResultCode = modProEasyUnDoc.NPX_GetCountOfSymbolSheet(m_cNode.Name, m_sName, eTypeOfTargetSheet, iCountOfSymbolSheet)
			'　（正常の場合）
			If iResultCode = 0 Then
				'　　　（取得シンボルシート総数 -> 返り値）
				iResultVal = iCountOfSymbolSheet
			End If
		End If
		
		GetCountOfSymbolSheet = iResultVal
		
	End Function
	
	Private Function GetChiledNodeInfo() As Object() Implements _INPXNode.GetChiledNodeInfo
        Dim oResult(0) As Object
        Dim iResultCode As Integer
        Dim oSymbolSheetInformation() As modProEasyUnDoc.NPX_SymbolSheetInformation
        Dim lCount As Integer
        Dim iIndex As Integer
        Dim iActual As Integer

        ' Without a parent no query is made, and the result is a single empty element.
        If (m_cNode Is Nothing) Then
            ReDim oSymbolSheetInformation(0)
        Else
            '　（シンボルシートの総数 -> lCount）
            lCount = GetCountOfSymbolSheet(modProEasyUnDoc.E_eTypeOfTargetSheet.E_eTypeOfTargetSheet_Local)

            'ローカルシートの取得
            If lCount > 0 Then
                ' The buffer is sized to the reported count and passed by its first element, so
                ' the library fills up to lCount records, and iActual returns how many it wrote.
                ReDim oSymbolSheetInformation(lCount - 1)
                iResultCode = modProEasyUnDoc.NPX_GetSymbolSheetInfo(
                            m_cNode.Name, _
                            m_sName, _
                            modProEasyUnDoc.E_eTypeOfTargetSheet.E_eTypeOfTargetSheet_Local, _
                            0, _
                            lCount, _
                            oSymbolSheetInformation(0), _
                            iActual)
            End If

            '       （取得したシンボルシート数に配列の要素数を変更）
            ReDim oResult(iActual)
            ' When the count is 0 or nothing was fetched, iActual stays 0 and only the empty
            ' element 0 is returned. Example: iActual 2 gives oResult(0 to 2), with sheet records
            ' 0 and 1 placed at indexes 1 and 2.
            If iActual >= 1 Then
                '        （シンボルシート数の設定）
                ReDim Preserve oSymbolSheetInformation(iActual - 1)

                '        　（取得シンボルシートの数*）だけ繰り返し(ループカウンタ(iIndex　1～シンボルシート総数))
                For iIndex = 1 To iActual
                    '        　（(clsSheetInformation)の作成　->　返り値(oResult())の要素に設定）
                    oResult(iIndex) = New clsSheetInformation
                    '      　（取得シンボルシートの親クラス(Me)の設定）
                    oResult(iIndex).Parent = Me
                    '     　（取得シンボルシートの名称の設定）
                    oResult(iIndex).Name = modUtility.GetStringtoBytes(oSymbolSheetInformation(iIndex - 1).m_staSymbolSheetName)
                    '      　（接続確認の設定）
                    oResult(iIndex).Kind = oSymbolSheetInformation(iIndex - 1).m_bSheetKind
                Next
            End If
        End If
        '　（返り値 -> 格納配列(oResult())

        GetChiledNodeInfo = CType(VB6.CopyArray(oResult), Object())

    End Function
	
	'-----------------------------------
	''' <summary>
	''' 機能: ノード名称を返す
	''' </summary>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Function GetNodeName() As String Implements _INPXNode.GetNodeName
		Dim sNodeName As String
		
		sNodeName = ""
		
		' With no parent the node part is empty, which GetNodeMachineName relies on to drop the
		' dot.
		If (m_cNode Is Nothing) Then
		Else
			sNodeName = CType(m_cNode, _INPXNode).GetNodeName
		End If
		
		GetNodeName = sNodeName
		
	End Function
	
	'-----------------------------------
	''' <summary>機能: マシン名称を返す</summary>
	''' <returns></returns>
	''' <remarks>m_sNameを返す</remarks>
	Private Function GetMachineName() As String Implements _INPXNode.GetMachineName
		GetMachineName = m_sName
	End Function
	
	''' <summary>
	''' Example: node N1 and machine M1 give N1.M1, and without a parent node the machine name is
	''' returned alone.
	''' </summary>
	Private Function GetNodeMachineName() As String Implements _INPXNode.GetNodeMachineName
		Dim sNode As String
		
		sNode = GetNodeName()
		
		If sNode <> vbNullString Then
			'----- ノード名付 -----
			GetNodeMachineName = sNode & "." & GetMachineName()
		Else
			GetNodeMachineName = GetMachineName()
		End If
		
	End Function
	
	''' <summary>
	''' Returns an empty string for every machine.
	''' </summary>
	Private Function GetSymbolName() As String Implements _INPXNode.GetSymbolName
		GetSymbolName = ""
	End Function
	
	
End Class
