' Keeps the database connection settings and one action's identity (ActionId, ActionName,
' DBTableName) and uses them to load, save and gather per-station settings. DbOpen hands the
' settings to the modDbAccess instance created in the constructor. The properties must therefore
' be set before DbOpen, and DbOpen must succeed before SaveParameter or LoadParameter use that
' connection. SaveParameter and LoadParameter move station and block selections between a
' clsNodeManagement array and the table through clsA_Table. CfAlarmReadAction walks the same kind
' of array, querying each station's properties and passing this object and the shared modDbAccess
' to GetCfNodeInfo.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class clsDBAccessAlarmHistory
	
	Private m_strSQLServerName As String
	Private m_bAttestation As Boolean
	Private m_strUserName As String
	Private m_strPassword As String
	Private m_strDatabaseName As String
	Private m_lngConnectionTime As Integer
	Private m_intRetryCount As Short
	Private m_lngSQLTimeout As Integer
	Private m_strActionID As String
	Private m_strDBTableName As String
	'作業フォルダ＝作業ファイルの保管場所
	Private m_strTempFolderName As String
	Private m_strActionName As String
	
	'ProServer/ProEasy制御API名
	Private m_ApiName As String
	
	
	'ProServerのハンドル
	Private m_hProServerHandle As Integer
	
	''' <summary>
	''' Column names used by SaveParameter and LoadParameter. ActionID, StationName and Block form
	''' the key, and Synchronize is the only non-key column.
	''' </summary>
	Private Const constActionLabel As String = "ActionID"
	Private Const constNodeLabel As String = "StationName"
	Private Const constBlockLabel As String = "Block"
	Private Const constTBFldSync As String = "Synchronize"
	
	Private Enum enumAlarmType
		Priority = 0
		Active
		History
		Log
	End Enum
	
	'データブロック
	Private Const constStartBlock As Short = 1
	''' <summary>
	''' Inclusive range of block numbers that SaveParameter checks per station.
	''' </summary>
	Private Const constEndBlock As Short = 8
	
	Private Enum enumBlockNo
		Block1 = 5
		Block2 = 6
		Block3 = 7
		Block4 = 8
		Block5 = 9
		Block6 = 10
		Block7 = 11
		Block8 = 12
	End Enum
	
	Private Enum enumSaveMode
		'新規作成
		NewCreation = 0
		'追加
		Addition = 1
	End Enum
	
	Private modDbAccess As modDbAccess
	
	Public Sub New()
		MyBase.New()
		modDbAccess = New modDbAccess
	End Sub
	
	Public Function DbOpen() As Short
		Dim sMsg As String = ""
		Dim iRet As Short
		
		' Stays -1 unless modDbAccess.DbOpen reports E_NOERR. The existing connection is closed
		' first, so calling DbOpen again reconnects with the current property values.
		DbOpen = -1
		Call DbClose()
		iRet = modDbAccess.DbOpen(m_strSQLServerName, m_bAttestation, m_strUserName, m_strPassword, m_strDatabaseName, m_lngConnectionTime, sMsg, m_lngSQLTimeout)
		If iRet <> CfAlarmErr.E_NOERR Then
		Else
			DbOpen = CfAlarmErr.E_NOERR
		End If
		
	End Function
	
	Public Sub DbClose()
		Call modDbAccess.DbClose()
	End Sub
	
	''' <summary>
	''' Stores the handle and API name, creates the working folder for ActionId, then processes
	''' stations from index 1 of cNode; index 0 is not read. Every station is processed even after a
	''' failure.
	''' </summary>
	Public Function CfAlarmReadAction(ByRef hProServerHandle As Integer, ByRef sApiName As String, ByRef cNode() As clsNodeManagement) As Integer
		
		Dim i As Integer
		Dim sActionName As String
		Dim iRet As Integer
		
		Dim pNodeName As IntPtr
		Dim sNodeName As FixedLengthString
		Dim sMachineName As FixedLengthString
		Dim sChannelName As FixedLengthString
		Dim sProtocolName As FixedLengthString
		
		' These are passed to GetNodePropertyM as 64-character buffers; this method only checks
		' that call's return code.
		sNodeName = New FixedLengthString(64)
		sMachineName = New FixedLengthString(64)
		sChannelName = New FixedLengthString(64)
		sProtocolName = New FixedLengthString(64)
		
		' 戻り値初期化
		CfAlarmReadAction = 0
		
		' ハンドル保存
		m_hProServerHandle = hProServerHandle
		
		' APIファンクション名保存
		m_ApiName = sApiName
		
		sActionName = ActionName
		
		'ＣＦ内部作業フォルダの作成
		Call MakeCfFileListFolder(ActionId)
		
		'１局情報分載設定値取得
		For i = 1 To UBound(cNode)
			' ノード設定値
			pNodeName = Marshal.StringToHGlobalAnsi(cNode(i).NodeName)
			' The node name goes through unmanaged ANSI memory that is allocated just before the
			' call and freed right after, whatever the result.
			iRet = GetNodePropertyM(hProServerHandle, pNodeName, 3000, sNodeName.Value, sMachineName.Value, sChannelName.Value, sProtocolName.Value)
			Marshal.FreeHGlobal(pNodeName)
			If iRet = CfAlarmErr.E_NOERR Then
				'情報分載設定取得
				iRet = GetCfNodeInfo(cNode(i), ActionId, sActionName, Me, modDbAccess)
				If iRet <> CfAlarmErr.E_NOERR Then
					' Only the first failure is kept. For example, stations returning 0, 5 and 7
					' leave the result at 5.
					If CfAlarmReadAction = CfAlarmErr.E_NOERR Then CfAlarmReadAction = iRet
				End If
			Else
				'ＲＡＳトレース
				Call OutPutLog(hProServerHandle, iRet, "", sApiName, sActionName)
				' A failed property query is logged through OutPutLog, and GetCfNodeInfo is
				' skipped for that station.
				If CfAlarmReadAction = CfAlarmErr.E_NOERR Then CfAlarmReadAction = iRet
			End If
		Next 
		
	End Function
	
	''' <summary>
	''' Replaces the action's rows in DBTableName by one row per selected block of each station
	''' (ActionID, StationName, Block, Synchronize). Returns E_NOERR, or -1 with the error set.
	''' </summary>
	Public Function SaveParameter(ByRef cNode() As clsNodeManagement) As Short
		Dim cTable As New clsA_Table
		Dim sMsg As String = ""
		Dim i As Integer
		Dim b As Short
		cTable.DbConnection = modDbAccess.Con
		cTable.TableName = m_strDBTableName
		cTable.FieldClear()
		cTable.Field(constActionLabel, True) = m_strActionID
		' Removes every row of the action first. DbDelete returns -2 when there were none, which
		' is not -1, so saving continues.
		If cTable.DbDelete(sMsg, m_lngSQLTimeout) = -1 Then Return -1
		For i = 1 To UBound(cNode)
			For b = constStartBlock To constEndBlock
				' Example: a checked station "S1" with Item(2) and Item(5) true yields rows
				' (ActionID, S1, 2, CheckSync) and (ActionID, S1, 5, CheckSync). Unchecked
				' stations write nothing, and both And operands are evaluated.
				If cNode(i).Checked And cNode(i).Item(b) Then
					cTable.FieldClear()
					cTable.Field(constActionLabel, True) = m_strActionID
					cTable.Field(constNodeLabel, True) = cNode(i).NodeName
					cTable.Field(constBlockLabel, True) = b
					cTable.Field(constTBFldSync, False) = cNode(i).CheckSync
					' After the delete these keys no longer exist, so DbUpdateInsert normally
					' takes its INSERT path and returns 1. Only -1 stops the loop, and rows
					' already written stay in place.
					If cTable.DbUpdateInsert(sMsg, m_lngSQLTimeout) = -1 Then Return -1
				End If
			Next
		Next
		Return CfAlarmErr.E_NOERR
	End Function

	''' <summary>
	''' Reads the action's rows back into cNode (from index 1, one entry per station, checked),
	''' taking each station's type from the NPX project. Returns E_NOERR, or -1 with the error set.
	''' </summary>
	Public Function LoadParameter(ByRef cNode() As clsNodeManagement) As Short
		Dim cTable As New clsA_Table
		Dim cNPX As New clsNPXInformation
		Dim cInfos() As clsNodeInformation = {Nothing}
		Dim sMsg As String = ""
		Dim sName As String
		Dim r, i, n As Integer
		' cNode is emptied to its unused element 0, so on an early -1 return the caller gets no
		' stations.
		ReDim cNode(0)
		' If GetInformation fails, cInfos stays {Nothing} with UBound 0, so the type lookup below
		' is skipped and new stations keep their default NodeType.
		If cNPX.GetInformation() = 0 Then cInfos = cNPX.GetNodeInfos()
		cTable.DbConnection = modDbAccess.Con
		cTable.TableName = m_strDBTableName
		If cTable.DbActionRead(m_strActionID, sMsg, m_lngSQLTimeout) <> 0 Then Return -1
		For r = 0 To cTable.ReadCount - 1
			sName = cTable.ReadValue(r, constNodeLabel)
			n = 0
			' Finds the entry already created for this station. Rows (S1,2), (S2,1), (S1,5) give
			' cNode(1)=S1 with blocks 2 and 5, and cNode(2)=S2 with block 1.
			For i = 1 To UBound(cNode)
				If cNode(i).NodeName = sName Then n = i
			Next
			If n = 0 Then
				n = UBound(cNode) + 1
				ReDim Preserve cNode(n)
				cNode(n) = New clsNodeManagement
				cNode(n).NodeName = sName
				cNode(n).Checked = True
				For i = 1 To UBound(cInfos)
					If cInfos(i).Name = sName Then cNode(n).NodeType = cInfos(i).NodeType
				Next
			End If
			cNode(n).Item(cTable.ReadValue(r, constBlockLabel)) = True
			' Set from every row, so a station's CheckSync ends up as the value in the last of its
			' rows read.
			cNode(n).CheckSync = cTable.ReadValue(r, constTBFldSync)
		Next
		' Releases the recordset that DbActionRead left open.
		cTable.DbActionClose()
		Return CfAlarmErr.E_NOERR
	End Function

	Public Property SQLServerName() As String
		Get
			
			SQLServerName = m_strSQLServerName
			
		End Get
		Set(ByVal Value As String)
			
			m_strSQLServerName = Value
			
		End Set
	End Property
	
	
	Public Property Attestation() As Boolean
		Get
			
			Attestation = m_bAttestation
			
		End Get
		Set(ByVal Value As Boolean)
			
			m_bAttestation = Value
			
		End Set
	End Property
	
	
	Public Property UserName() As String
		Get
			
			UserName = m_strUserName
			
		End Get
		Set(ByVal Value As String)
			
			m_strUserName = Value
			
		End Set
	End Property
	
	
	Public Property Password() As String
		Get
			
			Password = m_strPassword
			
		End Get
		Set(ByVal Value As String)
			
			m_strPassword = Value
			
		End Set
	End Property
	
	
	Public Property DatabaseName() As String
		Get
			
			DatabaseName = m_strDatabaseName
			
		End Get
		Set(ByVal Value As String)
			
			m_strDatabaseName = Value
			
		End Set
	End Property
	
	
	Public Property ConnectionTime() As Integer
		Get
			
			ConnectionTime = m_lngConnectionTime
			
		End Get
		Set(ByVal Value As Integer)
			
			m_lngConnectionTime = Value
			
		End Set
	End Property
	
	
	Public Property RetryCount() As Short
		Get
			
			RetryCount = m_intRetryCount
			
		End Get
		Set(ByVal Value As Short)
			
			m_intRetryCount = Value
			
		End Set
	End Property
	
	
	''' <summary>
	''' Passed as the command timeout to each statement issued through clsA_Table in this class.
	''' </summary>
	Public Property SQLTimeout() As Integer
        Get
            SQLTimeout = m_lngSQLTimeout
        End Get
        Set(ByVal Value As Integer)
            m_lngSQLTimeout = Value
        End Set
	End Property
	
	
	Public Property ActionId() As String
		Get
			
			ActionId = m_strActionID
			
		End Get
		Set(ByVal Value As String)
			
			m_strActionID = Value
			
		End Set
	End Property
	
	Public Property DBTableName() As String
		Get
			
			DBTableName = m_strDBTableName
			
		End Get
		Set(ByVal Value As String)
			
			m_strDBTableName = Value
			
		End Set
	End Property
	
	Friend Property TempFolderName() As String
		Get
            TempFolderName = m_strTempFolderName
		End Get
		Set(ByVal Value As String)
            m_strTempFolderName = Value
		End Set
	End Property
	
	Public Property ActionName() As String
		Get
			ActionName = m_strActionName
		End Get
		Set(ByVal Value As String)
			
			m_strActionName = Value
			
		End Set
	End Property
	
	''' <summary>
	''' Also overwritten by CfAlarmReadAction with the handle it receives.
	''' </summary>
	Public Property ProServerHandle() As Integer
		Get
			ProServerHandle = m_hProServerHandle
		End Get
		Set(ByVal Value As Integer)
			m_hProServerHandle = Value
		End Set
	End Property
	
	Public Property ApiName() As String
		Get
			ApiName = m_ApiName
		End Get
		Set(ByVal Value As String)
			m_ApiName = Value
		End Set
	End Property
End Class
