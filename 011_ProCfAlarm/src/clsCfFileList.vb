' Holds per-file state as plain properties with no logic: a file name, a FILETIME timestamp, block
' and record numbers, an update flag and two tp_CfFileList values. FileListData and
' OldFileListData are stored separately, and nothing here copies one into the other, so any
' comparison between them is up to the caller.
Option Strict Off
Option Explicit On
Friend Class clsCfFileList
	''' <summary>
	''' Only stored; setting it triggers nothing in this class.
	''' </summary>
	Private m_UpdateStatus As Boolean
	Private m_FileName As String
	Private m_TimeStamp As FILETIME
	Private m_FileListData As tp_CfFileList
	Private m_BlockNo As Integer
	Private m_RecordNo As Integer
	Private m_OldFileListData As tp_CfFileList
	Friend Property FileName() As String
		Get
			FileName = m_FileName
		End Get
		Set(ByVal Value As String)
			m_FileName = Value
		End Set
	End Property
	Friend Property TimeStamp() As FILETIME
		Get
			TimeStamp = m_TimeStamp
		End Get
		Set(ByVal Value As FILETIME)
			m_TimeStamp = Value
		End Set
	End Property
	Friend Property BlockNo() As Integer
		Get
			BlockNo = m_BlockNo
		End Get
		Set(ByVal Value As Integer)
			m_BlockNo = Value
		End Set
	End Property
	Friend Property FileListData() As tp_CfFileList
		Get
			FileListData = m_FileListData
		End Get
		Set(ByVal Value As tp_CfFileList)
			m_FileListData = Value
		End Set
	End Property
	Friend Property UpdateStatus() As Boolean
		Get
			UpdateStatus = m_UpdateStatus
		End Get
		Set(ByVal Value As Boolean)
			m_UpdateStatus = Value
		End Set
	End Property
	Friend Property RecordNo() As Integer
		Get
			RecordNo = m_RecordNo
		End Get
		Set(ByVal Value As Integer)
			m_RecordNo = Value
		End Set
	End Property
	Friend Property OldFileListData() As tp_CfFileList
		Get
			OldFileListData = m_OldFileListData
		End Get
		Set(ByVal Value As tp_CfFileList)
			m_OldFileListData = Value
		End Set
	End Property
End Class
