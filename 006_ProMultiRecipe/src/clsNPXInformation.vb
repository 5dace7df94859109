' Reads project-level information and the node list through the modProEasyUnDoc interface,
' marshaling each result through an unmanaged buffer into managed structures. GetInformation fills
' the properties, including NodeCount. GetNodeInfos uses NodeCount to size its request, so
' GetInformation must succeed first or GetNodeInfos returns only an empty slot. GetNodeInfos turns
' each node record into a clsNodeInformation.
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6


Friend Class clsNPXInformation

	Private m_sNPXFilePath As String
	Private m_sTitle As String
	Private m_bMajor As Byte
	Private m_bMinor As Byte
	Private m_tCompileTime As DateTime
	Private m_dwNPJBuildNumber As Integer
	Private m_dwNodeCount As Integer
	Private m_dwGlobalConstCount As Integer

	Public Property FileName() As String
		Get
			Return m_sNPXFilePath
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
    ''' The backing field is a Byte, so only 0 to 255 fits when a Short is assigned.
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
	''' Holds the compile time reported by the interface, converted through GetDateTime.
	''' </summary>
	Public Property LoadTime() As DateTime
		Get
			Return m_tCompileTime
		End Get
		Set(ByVal Value As DateTime)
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

    Public Function GetNodeInfos() As clsNodeInformation()
        Dim aNodeInfos() As clsNodeInformation
        Dim aInfos() As modProEasyUnDoc.NPX_NodeInformation
        Dim lngRetc, i As Integer, lwGot As Integer
        Dim sNpotherStr As FixedLengthString
        Dim lwIndex As Integer
        Dim iOneSize As Integer
        Dim pDataIN As IntPtr
        ' With NodeCount below 1, as before GetInformation has set it, a single empty slot is
        ' returned and no interface call is made.
        If m_dwNodeCount < 1 Then
            Return New clsNodeInformation(0) {}
        End If
        ReDim aInfos(m_dwNodeCount - 1)
        For i = 0 To m_dwNodeCount - 1
            aInfos(i) = New modProEasyUnDoc.NPX_NodeInformation
            aInfos.Initialize()
        Next

        Dim pTemp As IntPtr
        ' Unmanaged buffer size is the record stride (struct size + 4, as the records are read
        ' below) times the node count.
        iOneSize = (Marshal.SizeOf(aInfos(0)) + 4) * m_dwNodeCount
        pDataIN = Marshal.AllocHGlobal(iOneSize)
        ' Requests NodeCount records starting at index 0; lwGot receives how many were written.
        lngRetc = modProEasyUnDoc.NPX_GetNodeInfoFromIndex(0, m_dwNodeCount, pDataIN, lwGot)
        Dim bDataIn(iOneSize - 1) As Byte
        Marshal.Copy(pDataIN, bDataIn, 0, iOneSize)
        ' Record i is read at pDataIN plus i strides. i = 0 reads the start, i = 1 sets pTemp one
        ' stride in, and each later pass advances pTemp another stride. For example, with a
        ' 40-byte structure, record 2 sits at offset 88.
        For i = 0 To m_dwNodeCount - 1
            If i = 0 Then
                aInfos(i) = Marshal.PtrToStructure(pDataIN, GetType(modProEasyUnDoc.NPX_NodeInformation))
            Else
                If pTemp <> IntPtr.Zero Then
                    pTemp = New IntPtr(pTemp.ToInt64 + Marshal.SizeOf(aInfos(i)) + 4)
                    aInfos(i) = Marshal.PtrToStructure(pTemp, GetType(modProEasyUnDoc.NPX_NodeInformation))
                Else
                    pTemp = New IntPtr(pDataIN.ToInt64 + Marshal.SizeOf(aInfos(i)) + 4)
                    aInfos(i) = Marshal.PtrToStructure(pTemp, GetType(modProEasyUnDoc.NPX_NodeInformation))
                End If
            End If
        Next
        sNpotherStr = New FixedLengthString(1024)

        ' On success the result is 1-based with slot 0 left Nothing, e.g. lwGot = 3 gives a
        ' 4-element array filled at 1 to 3.
        If lngRetc = 0 Then
            ReDim aNodeInfos(lwGot)
            For i = 1 To lwGot
                lwIndex = i - 1
                aNodeInfos(i) = New clsNodeInformation
                aNodeInfos(i).NodeType = aInfos(lwIndex).m_bNodeType
                aNodeInfos(i).Name = GetStringtoBytes(aInfos(lwIndex).m_staNodeName)
                aNodeInfos(i).MachineCount = aInfos(lwIndex).m_iMachineCount
                aNodeInfos(i).LocalNumber = aInfos(lwIndex).m_wLocalNumbr
                aNodeInfos(i).IPAddress = aInfos(lwIndex).m_dwIPAdr
            Next
        Else
            ' On failure the text for the code is loaded into the 1024-character buffer and shown
            ' in a message box, and only the empty slot is returned.
            modProEasy.EasyLoadErrorMessageEx(lngRetc, sNpotherStr.Value)

            MsgBox(sNpotherStr.Value)
            ReDim aNodeInfos(0)
        End If
        GetNodeInfos = aNodeInfos
        ' The buffer is released only after every record has been copied into managed structures.
        Marshal.FreeHGlobal(pDataIN)
    End Function

    ''' <summary>
    ''' Returns the interface's result code, with 0 meaning success. The properties change only on
    ''' success; otherwise they keep their previous values.
    ''' </summary>
    Public Function GetInformation()
        Dim lngRetc As Integer
        Dim NPI As modProEasyUnDoc.NPX_NPXInformation
        Dim bData() As Byte
        NPI = New modProEasyUnDoc.NPX_NPXInformation
        NPI.Initialize()
        Dim pDataIN As IntPtr
        Dim iOneSize As Integer
        iOneSize = Marshal.SizeOf(NPI)
        pDataIN = Marshal.AllocHGlobal(iOneSize)
        lngRetc = modProEasyUnDoc.NPX_GetNPXInfo(pDataIN)
        ReDim bData(iOneSize - 1)
        Marshal.Copy(pDataIN, bData, 0, iOneSize)

        ' The structure is read from the buffer whatever the result, but its fields are used only
        ' when the code is 0.
        NPI = Marshal.PtrToStructure(pDataIN, GetType(modProEasyUnDoc.NPX_NPXInformation))

        If lngRetc = 0 Then
            FileName = GetStringtoBytes(NPI.m_sNPXFilePath)
            Title = GetStringtoBytes(NPI.m_sTitle)
            NodeCount = NPI.m_dwNodeCount
            MajorVersion = NPI.m_bMajor
            MinorVersion = NPI.m_bMinor
            LoadTime = GetDateTime(NPI.m_tCompileTime)
            BuildNumber = NPI.m_dwNPJBuildNumber
            NodeCount = NPI.m_dwNodeCount
            GlobalConstCount = NPI.m_dwGlobalConstCount
        End If
        GetInformation = lngRetc
        Marshal.FreeHGlobal(pDataIN)
    End Function
End Class
