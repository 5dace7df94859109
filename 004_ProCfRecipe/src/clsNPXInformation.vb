' Queries the native library for facts about the loaded project file and its nodes, and holds the
' results as properties. GetInformation must run first: it fills the file fields and NodeCount
' from one unmanaged structure. GetNodeInfos then sizes its unmanaged buffer from that NodeCount.
' Both methods allocate unmanaged memory and let the library fill it. They copy the data into
' managed structures with Marshal.PtrToStructure and free the memory afterwards. GetInformation
' passes library error codes back to its caller, while GetNodeInfos turns them into a message box.
Imports System.Runtime.InteropServices

Friend Class clsNPXInformation

    '--------------------------------------------------------------------------------
    '    File Info
    '--------------------------------------------------------------------------------
    Private m_sNPXFilePath As String
    Private m_sTitle As String
    Private m_bMajor As Byte
    Private m_bMinor As Byte
    Private m_tCompileTime As Date
    Private m_dwNPJBuildNumber As Integer

    '--------------------------------------------------------------------------------
    '    CompileInfomation
    '--------------------------------------------------------------------------------
    Private m_dwNodeCount As Integer
    Private m_dwGlobalConstCount As Integer

    '--------------------------------------------------------------------------------
    '    Property
    '--------------------------------------------------------------------------------
    Public Property FileName() As String
        Get
            FileName = m_sNPXFilePath
        End Get
        Set(ByVal Value As String)
            m_sNPXFilePath = Value
        End Set
    End Property
    Public Property Title() As String
        Get
            Return m_sTitle
        End Get
        Set(ByVal Value As String)
            m_sTitle = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter narrows into a Byte field, so here and in MinorVersion a value outside 0 to 255
    ''' raises an OverflowException.
    ''' </summary>
    Public Property MajorVersion() As Short
        Get
            Return m_bMajor
        End Get
        Set(ByVal Value As Short)
            m_bMajor = Value
        End Set
    End Property
    Public Property MinorVersion() As Short
        Get
            Return m_bMinor
        End Get
        Set(ByVal Value As Short)
            m_bMinor = Value
        End Set
    End Property
    ''' <summary>
    ''' Holds the compile time that GetInformation converts with GetDateTime; nothing in this class
    ''' records an actual load time.
    ''' </summary>
    Public Property LoadTime() As Date
        Get
            Return m_tCompileTime
        End Get
        Set(ByVal Value As Date)
            m_tCompileTime = Value
        End Set
    End Property
    Public Property BuildNumber() As Integer
        Get
            Return m_dwNPJBuildNumber
        End Get
        Set(ByVal Value As Integer)
            m_dwNPJBuildNumber = Value
        End Set
    End Property
    ''' <summary>
    ''' GetInformation sets this value, and GetNodeInfos uses it as the number of records to
    ''' request, so it must be current before that call.
    ''' </summary>
    Public Property NodeCount() As Integer
        Get
            Return m_dwNodeCount
        End Get
        Set(ByVal Value As Integer)
            m_dwNodeCount = Value
        End Set
    End Property
    Public Property GlobalConstCount() As Integer
        Get
            Return m_dwGlobalConstCount
        End Get
        Set(ByVal Value As Integer)
            m_dwGlobalConstCount = Value
        End Set
    End Property

    '--------------------------------------------------------------------------------
    '    Class Function
    '--------------------------------------------------------------------------------
    Public Function GetNodeInfos() As clsNodeInformation()
        Dim NodeInfo(0) As clsNodeInformation
        Dim sNodeInfos() As modProEasyUnDoc.NPX_NodeInformation
        Dim cNodeInfos() As clsNodeInformation
        Dim returnCount As Integer
        Dim lNodeInfoSize As Integer
        Dim ErrorCode As Integer
        Dim i As Integer
        Dim pointer As System.IntPtr
        Dim ReadPointer As System.IntPtr

        Dim ReadByteData() As Byte

        If m_dwNodeCount < 1 Then
            GetNodeInfos = NodeInfo
        Else
            ReDim sNodeInfos(m_dwNodeCount - 1)
            For i = 0 To m_dwNodeCount - 1
                sNodeInfos(i) = New modProEasyUnDoc.NPX_NodeInformation
                sNodeInfos.Initialize()
            Next i


            ' The library writes one record of the structure size plus 4 bytes per node. For
            ' example, a 76-byte structure and 3 nodes give 240 bytes.
            lNodeInfoSize = (Marshal.SizeOf(sNodeInfos(0)) + 4) * m_dwNodeCount
            pointer = Marshal.AllocHGlobal(lNodeInfoSize)
            ' Requests nodes starting at index 0, m_dwNodeCount of them; returnCount, filled by
            ' the library, decides how many objects are built below.
            ErrorCode = modProEasyUnDoc.NPX_GetNodeInfoFromIndex(0, m_dwNodeCount, pointer, returnCount)

            ReDim ReadByteData(lNodeInfoSize - 1)
            Marshal.Copy(pointer, ReadByteData, 0, lNodeInfoSize)

            ' Records are read at a fixed stride of structure size plus 4 bytes. With the 76-byte
            ' example, record 0 is at offset 0, record 1 at 80 and record 2 at 160.
            For i = 0 To m_dwNodeCount - 1
                If i = 0 Then
                    sNodeInfos(i) = CType(Marshal.PtrToStructure(pointer, GetType(modProEasyUnDoc.NPX_NodeInformation)), modProEasyUnDoc.NPX_NodeInformation)
                Else
                    ' ReadPointer is declared without a value, so it equals Nothing (IntPtr.Zero)
                    ' on the first pass. That pass computes record 1 from the buffer start, and
                    ' each later pass adds one more stride to the previous address.
                    If ReadPointer <> Nothing Then
                        ReadPointer = CType(ReadPointer.ToInt32 + Marshal.SizeOf(sNodeInfos(i)) + 4, System.IntPtr)
                        sNodeInfos(i) = CType(Marshal.PtrToStructure(ReadPointer, GetType(modProEasyUnDoc.NPX_NodeInformation)), modProEasyUnDoc.NPX_NodeInformation)

                    Else
                        ReadPointer = CType(CType(pointer, System.IntPtr).ToInt32 + Marshal.SizeOf(sNodeInfos(i)) + 4, System.IntPtr)
                        sNodeInfos(i) = CType(Marshal.PtrToStructure(ReadPointer, GetType(modProEasyUnDoc.NPX_NodeInformation)), modProEasyUnDoc.NPX_NodeInformation)
                    End If

                End If
            Next i

            Dim Message As New Compatibility.VB6.FixedLengthString(1024)

            If ErrorCode = 0 Then
                ' Slot 0 is left empty and managed record ii fills slot ii + 1. With returnCount 3
                ' the array has 4 slots, and slots 1 to 3 come from records 0 to 2.
                ReDim cNodeInfos(returnCount)
                For i = 1 To returnCount
                    Dim ii As Integer = i - 1
                    cNodeInfos(i) = New clsNodeInformation
                    cNodeInfos(i).NodeType = sNodeInfos(ii).m_bNodeType
                    cNodeInfos(i).Name = GetStringtoBytes(sNodeInfos(ii).m_staNodeName)
                    cNodeInfos(i).MachineCount = sNodeInfos(ii).m_iMachineCount
                    cNodeInfos(i).LocalNumber = sNodeInfos(ii).m_wLocalNumbr
                    cNodeInfos(i).IPAddress = sNodeInfos(ii).m_dwIPAdr
                Next
            Else
                ' Fills the 1024-character buffer with the library's text for the error code and
                ' shows it before a one-slot array holding Nothing is returned.
                modProEasy.EasyLoadErrorMessageEx(ErrorCode, Message.Value)
                MsgBox(Message.Value)
                ReDim cNodeInfos(0)
            End If
            GetNodeInfos = cNodeInfos
            ' The node objects hold values taken from structures that PtrToStructure already
            ' copied, so the unmanaged buffer can be released here.
            Marshal.FreeHGlobal(pointer)
        End If

    End Function
    ''' <summary>
    ''' Returns the library's error code as the function value, where zero means success. On a
    ''' nonzero code every property keeps the value it held before.
    ''' </summary>
    Public Function GetInformation()
        Dim ErrorCode As Integer
        Dim Buff As New modProEasyUnDoc.NPX_NPXInformation
        Buff.Initialize()
        Dim BuffPointer As System.IntPtr
        Dim BuffSize As Integer
        Dim BuffByteData() As Byte

        ' The buffer is exactly one structure in size, and PtrToStructure copies it into Buff, so
        ' freeing BuffPointer at the end leaves Buff's fields intact.
        BuffSize = Marshal.SizeOf(Buff)
        BuffPointer = Marshal.AllocHGlobal(BuffSize)
        ErrorCode = modProEasyUnDoc.NPX_GetNPXInfo(BuffPointer)
        ReDim BuffByteData(BuffSize - 1)
        Marshal.Copy(BuffPointer, BuffByteData, 0, BuffSize)
        Buff = CType(Marshal.PtrToStructure(BuffPointer, GetType(modProEasyUnDoc.NPX_NPXInformation)), modProEasyUnDoc.NPX_NPXInformation)

        If ErrorCode = 0 Then
            ' Text fields arrive as byte arrays and are turned into strings with GetStringtoBytes.
            FileName = GetStringtoBytes(Buff.m_sNPXFilePath)
            Title = GetStringtoBytes(Buff.m_sTitle)
            NodeCount = Buff.m_dwNodeCount
            MajorVersion = Buff.m_bMajor
            MinorVersion = Buff.m_bMinor
            LoadTime = GetDateTime(Buff.m_tCompileTime)
            BuildNumber = Buff.m_dwNPJBuildNumber
            NodeCount = Buff.m_dwNodeCount
            GlobalConstCount = Buff.m_dwGlobalConstCount
        End If

        GetInformation = ErrorCode
        Marshal.FreeHGlobal(BuffPointer)

    End Function

End Class
