' Holds the same per-file state as clsCfFileList, but for tp_CfFileListAGP data, and adds a
' FolderName so a file can be addressed inside a folder. Every member is a plain stored property
' except FilePath, which joins the folder and file name each time it is read.
Option Strict Off
Option Explicit On
Friend Class clsCfFileListAGP
	Private m_UpdateStatus As Boolean
	Private m_FileName As String
	Private m_TimeStamp As FILETIME
	Private m_FileListData As tp_CfFileListAGP
	Private m_BlockNo As Integer
	Private m_RecordNo As Integer
	Private m_OldFileListData As tp_CfFileListAGP
	Private m_FolderName As String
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
	Friend Property FileListData() As tp_CfFileListAGP
		Get
			FileListData = m_FileListData
		End Get
		Set(ByVal Value As tp_CfFileListAGP)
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
	Friend Property OldFileListData() As tp_CfFileListAGP
		Get
			OldFileListData = m_OldFileListData
		End Get
		Set(ByVal Value As tp_CfFileListAGP)
			m_OldFileListData = Value
		End Set
	End Property
	Friend Property FolderName() As String
		Get
			FolderName = m_FolderName
		End Get
		Set(ByVal Value As String)
			m_FolderName = Value
		End Set
	End Property
	Friend ReadOnly Property FilePath() As String
		Get
			' An empty or Nothing folder yields the bare file name; otherwise a backslash joins
			' the two, so FolderName "A" and FileName "b.dat" give "A\b.dat". A folder already
			' ending in a backslash still gets another one.
			If Len(m_FolderName) = 0 Then
				FilePath = m_FileName
			Else
				FilePath = m_FolderName & "\" & m_FileName
			End If
		End Get
	End Property
End Class
