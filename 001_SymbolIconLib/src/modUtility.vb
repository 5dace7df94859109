' Wraps the modProEasyAPI native calls that describe the loaded data and turns their unmanaged
' structures into the cl* information objects: top-level information, nodes, the machines of a
' node with their protocol driver, and the members of a symbol. Each wrapper follows one pattern:
' copy names into unmanaged ANSI memory, allocate a block sized with Marshal.SizeOf, call the API,
' read the strings back, unmarshal the structures, free every block, and only then check the
' result code. The queries chain together: GetInformation supplies the NodeCount that GetNodeInfos
' needs, and each node's Name and MachineCount drive GetMachineInfos and the per-machine protocol
' lookup. Failures go to modError.NPXError, and most wrappers then raise vbObjectError. Smaller
' helpers decode NUL-terminated byte buffers, turn a seconds count into local time, and convert
' between 16-bit and 32-bit codes.
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility


Module modUtility

	''' <summary>
	''' Module name that the error handlers below pass to AppError, so logged errors identify this
	''' module.
	''' </summary>
	Const DF_FncName As String = "modUtility"


	''' <summary>
	''' Fills the structure below, and its return value tells whether standard or daylight time is
	''' in effect; GetDateTime relies on both.
	''' </summary>
	<DllImport("kernel32", CharSet:=CharSet.Ansi, ExactSpelling:=True, SetLastError:=True)> _
	Private Function GetTimeZoneInformation(ByRef lpTimeZoneInformation As TIME_ZONE_INFORMATION) As Integer
	End Function
	''' <summary>
	''' Field order and sizes follow the Win32 TIME_ZONE_INFORMATION layout; the three bias fields
	''' are minutes that are added to local time to reach UTC.
	''' </summary>
	Private Structure TIME_ZONE_INFORMATION
		Dim Bias As Integer
		Dim StandardDate As SYSTEMTIME
		Dim StandardBias As Integer
		Dim DaylightDate As SYSTEMTIME
		Dim DaylightBias As Integer
		''' <summary>
		''' The zone names are fixed 32-element UTF-16 arrays declared as Short, so the ANSI
		''' character set of the declaration does not change them.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> _
		Dim StandardName() As Short
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> _
		Dim DaylightName() As Short
	End Structure
	Private Structure SYSTEMTIME
		Dim wYear As Short
		Dim wMonth As Short
		Dim wDayOfWeek As Short
		Dim wDay As Short
		Dim wHour As Short
		Dim wMinute As Short
		Dim wSecond As Short
		Dim wMilliseconds As Short
	End Structure

	Structure RECT
		Dim left_Renamed As Integer
		Dim top As Integer
		Dim Right_Renamed As Integer
		Dim Bottom As Integer
	End Structure
	''' <summary>
	''' Fills RECT with the window's screen coordinates for the given handle.
	''' </summary>
	Declare Function GetWindowRect Lib "user32" (ByVal hWnd As Integer, ByRef lpRect As RECT) As Integer
	Declare Sub OutputDebugString Lib "kernel32" Alias "OutputDebugStringA" (ByVal lpOutputString As String)

	''' <summary>
	''' Used only by IntToLong, to clear the target before the two-byte copy.
	''' </summary>
	Private Declare Sub ZeroMemory Lib "kernel32.dll" Alias "RtlZeroMemory" (<MarshalAs(UnmanagedType.Struct)> ByRef Destination As Object, ByVal Length As Integer)
	Private Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Byte, ByRef Source As Byte, ByVal Length As Integer)
	''' <summary>
	''' Second RtlMoveMemory alias, typed to copy from a Short into an Integer for IntToLong; the
	''' byte version above serves GetStringtoBytes.
	''' </summary>
	Private Declare Sub CopyMemoryInt Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As Integer, ByRef Source As Short, ByVal Length As Integer)

	Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

#Region "Utilities"
	'-----------------------------------------------------------------------------
	Public Function GetStringtoBytes(ByRef bytes() As Byte) As String
		'-----------------------------------------------------------------------------
		On Error GoTo MyError
		' Treats the array as a NUL-terminated ANSI buffer: the scan finds the first zero byte,
		' and only the bytes before it are decoded with Encoding.Default, the system ANSI code
		' page. Example: {65, 66, 0, 67} stops at i = 2 and returns "AB". If the first byte is
		' zero, the result stays Nothing. The counter is a Short, so an array longer than 32767
		' bytes with no zero overflows into the error handler, which logs and returns Nothing.
		Dim i As Short
		For i = 0 To UBound(bytes)
			If bytes(i) = 0 Then
				Exit For
			End If
		Next
		' When no zero byte is found, i ends one past the upper bound; this keeps i equal to the
		' array length, so the whole array is decoded.
		If i > UBound(bytes) Then i = UBound(bytes) + 1
		If i > 0 Then
			Dim sName(i - 1) As Byte
			CopyMemory(sName(0), bytes(0), i)
			GetStringtoBytes = System.Text.Encoding.Default.GetString(sName)
		End If
Exit_Function:
		Exit Function
MyError:
		AppError(DF_FncName, "GetStringtoBytes", Err.Number, Err.Description, Err.Source)
		GoTo Exit_Function
	End Function

	'-----------------------------------------------------------------------------
	Public Function GetDateTime(ByVal time_t As Integer) As Date
		'-----------------------------------------------------------------------------
		Dim tzInfo As TIME_ZONE_INFORMATION
		' Reads a seconds count as UTC and returns it as local time for the current zone;
		' GetInformation uses it for the compile time.
		tzInfo = New TIME_ZONE_INFORMATION
		Dim ret As Integer
		Dim ti As Integer
		tzInfo = New TIME_ZONE_INFORMATION

		ret = GetTimeZoneInformation(tzInfo)

		' &HFFFFFFFF is -1 as an Integer literal, the API's failure value; in that case no offset
		' is applied.
		If ret = &HFFFFFFFF Then
			ti = 0
		ElseIf ret = 2 Then
			' A return of 2 means daylight time is in effect, so the daylight bias is added to the
			' base bias; every other return uses the base bias alone.
			ti = tzInfo.Bias + tzInfo.DaylightBias
		Else
			ti = tzInfo.Bias
		End If
		' Subtracting the bias in seconds moves from UTC to local time. For example, Bias = -540
		' gives ti = -540, which adds 32400 seconds (nine hours). The adjusted count is then added
		' to a fixed base DateTime given as a tick count.
		GetDateTime = DateAdd(DateInterval.Second, (time_t - ti * 60), New DateTime(621355968000000000L))

	End Function
	'-----------------------------------------------------------------------------
	Public Function GetSymbolCount(ByRef sNodeName As String, ByRef sSymbolName As String) As Integer
		'-----------------------------------------------------------------------------
		Dim iRet As Integer
		' Both names are copied to unmanaged ANSI memory for the call, read back afterwards and
		' freed; because the parameters are ByRef, whatever the API leaves in those buffers
		' reaches the caller.
		Dim iCount As Integer
		Dim intptrNodeName As IntPtr
		Dim intptrSymbolName As IntPtr
		intptrNodeName = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(sNodeName)
		intptrSymbolName = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(sSymbolName)
		iRet = modProEasyAPI.GetCountOfSymbolMember(intptrNodeName, intptrSymbolName, iCount)

		sNodeName = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(intptrNodeName)
		sSymbolName = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(intptrSymbolName)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(intptrNodeName)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(intptrSymbolName)
		' On success the result is one more than the member count the API reports, so a symbol
		' with 3 members yields 4. GetSymbolInfo sizes its arrays from this value and treats entry
		' 0 as the parent. A failure returns -1 without reporting the code.
		If (iRet = 0) Then GetSymbolCount = (iCount + 1) Else GetSymbolCount = -1
	End Function
	'-----------------------------------------------------------------------------
	Public Function GetSymbolCount_SymbolTree(ByRef sNodeName As String, ByRef sSymbolName As String) As Integer
		'-----------------------------------------------------------------------------
		Dim iRet As Integer
		' Same marshalling and +1 count as GetSymbolCount; the only difference is that a failing
		' code is passed to modError.NPXError before -1 is returned.
		Dim iCount As Integer
		Dim intptrNodeName As IntPtr
		Dim intptrSymbolName As IntPtr
		intptrNodeName = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(sNodeName)
		intptrSymbolName = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(sSymbolName)
		iRet = modProEasyAPI.GetCountOfSymbolMember(intptrNodeName, intptrSymbolName, iCount)

		sNodeName = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(intptrNodeName)
		sSymbolName = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(intptrSymbolName)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(intptrNodeName)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(intptrSymbolName)
		If (iRet = 0) Then
			GetSymbolCount_SymbolTree = (iCount + 1)
		Else
			modError.NPXError(iRet)
			GetSymbolCount_SymbolTree = -1
		End If
	End Function
	'-----------------------------------------------------------------------------
	Public Function GetSymbolInfo(ByRef sNodeName As String, _
									ByRef sSymbolName As String, _
									ByRef oSymbolInfos() As clsSymbolInformation, _
									ByRef oSheetName As String) As Integer
		'-----------------------------------------------------------------------------
		Dim iRet As Integer = -1
		' Possible results: the GetSymbolCount value on success; 0 when the API reports no data;
		' -1 when the count or a kind conversion fails (with a single empty slot in the array);
		' and -1 with the array left Nothing when the information call itself fails.
		oSymbolInfos = Nothing

		Dim iCount As Integer = GetSymbolCount(sNodeName, sSymbolName)
		iRet = iCount

		' The sheet name comes back through a 64-character fixed-length string, which
		' GetObjectName later trims and cuts at its terminator.
		Dim sSheetName As New VB6.FixedLengthString(64)

		If (iCount > 0) Then
			Dim iBufSize, i, iDataCount As Integer
			Dim iApiRet As Integer
			Dim vntValue As Object = Nothing
			Dim iDataTypeCode As Integer

			' The API fills one comment index per entry; LPCSTRToVariantString later turns each
			' index into a description.
			Dim iIndexInSymbol(iCount - 1) As Integer
			Dim ssiSyms(iCount - 1) As modProEasyAPI.SymbolInformation
			For i = 0 To (iCount - 1)
				ssiSyms(i) = New modProEasyAPI.SymbolInformation
				ssiSyms(i).Initialize()
			Next
			' The API writes iCount structures back to back into one unmanaged block, so the block
			' size is the marshalled structure size times iCount.
			iBufSize = System.Runtime.InteropServices.Marshal.SizeOf(ssiSyms(0)) * iCount
			Dim ssiSymsPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iBufSize)

			Dim intptrSymbolName As IntPtr
			Dim intptrDevAddr As IntPtr
			' intptrSymbolName carries the node name and intptrDevAddr carries the symbol name, in
			' the order the API takes them.
			intptrSymbolName = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(sNodeName)
			intptrDevAddr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(sSymbolName)
			iApiRet = modProEasyAPI.NPX_GetSymbolInformationWithComment(intptrSymbolName, _
											intptrDevAddr, _
											iCount, sSheetName.Value, _
											ssiSymsPtr, _
											iDataCount, _
											iIndexInSymbol(0))

			sNodeName = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(intptrSymbolName)
			sSymbolName = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(intptrDevAddr)
			System.Runtime.InteropServices.Marshal.FreeHGlobal(intptrSymbolName)
			System.Runtime.InteropServices.Marshal.FreeHGlobal(intptrDevAddr)

			Dim buffer(iBufSize - 1) As Byte
			System.Runtime.InteropServices.Marshal.Copy(ssiSymsPtr, buffer, 0, iBufSize)
			Dim ssiItem As IntPtr = Nothing
			' Element 0 is read at the base address. ssiItem starts as IntPtr.Zero, so element 1
			' is read at base plus one structure size, and each later element one size further on.
			' Element i therefore comes from base + i * size.
			For i = 0 To (iCount - 1)
				If (i = 0) Then
					ssiSyms(i) = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ssiSymsPtr, GetType(modProEasyAPI.SymbolInformation)), modProEasyAPI.SymbolInformation)
				Else
					If (ssiItem <> IntPtr.Zero) Then
						ssiItem = CType((ssiItem.ToInt64 + System.Runtime.InteropServices.Marshal.SizeOf(ssiSyms(i))), IntPtr)
						ssiSyms(i) = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ssiItem, GetType(modProEasyAPI.SymbolInformation)), modProEasyAPI.SymbolInformation)
					Else
						ssiItem = CType((ssiSymsPtr.ToInt64 + System.Runtime.InteropServices.Marshal.SizeOf(ssiSyms(i))), IntPtr)
						ssiSyms(i) = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ssiItem, GetType(modProEasyAPI.SymbolInformation)), modProEasyAPI.SymbolInformation)
					End If
				End If
			Next
			' The block is freed after every entry has been copied into ssiSyms and before the
			' result code is checked, so it is released on every path.
			System.Runtime.InteropServices.Marshal.FreeHGlobal(ssiSymsPtr)

			If (iApiRet = 0) Then
				If (iDataCount > 0) Then

					' iDataCount turns from a count into an upper bound. The loop then reads
					' ssiSyms(0) through ssiSyms(iDataCount), which relies on the API reporting no
					' more entries than iCount.
					iDataCount -= 1

					ReDim oSymbolInfos(iDataCount)

					oSheetName = GetObjectName(sSheetName.Value)
					For i = 0 To (iDataCount)

						oSymbolInfos(i) = New clsSymbolInformation
						' Every entry after the first gets entry 0 as its Parent, so the array
						' holds the symbol followed by its members.
						If (i <> 0) Then oSymbolInfos(i).Parent = oSymbolInfos(0) ' Parent Symbol
						oSymbolInfos(i).Name = GetStringtoBytes(ssiSyms(i).m_sSymbolName)
						oSymbolInfos(i).DeviceAddress = GetStringtoBytes(ssiSyms(i).m_sDeviceAddress)

						' The 16-bit kind is widened as unsigned. If the conversion traps an
						' error, the partial result is discarded, the array is reset to one empty
						' slot, and -1 is returned.
						If (IntToLong(ssiSyms(i).m_wAppKind, iDataTypeCode) > 0) Then
							ReDim oSymbolInfos(0)
							iRet = -1
							Exit For
						End If
						oSymbolInfos(i).AppKind = iDataTypeCode
						' When bit 0 of the third byte of m_bDummy1 is set, DataCount is forced to
						' 0 instead of taking m_wDataCount.
						If ((ssiSyms(i).m_bDummy1(2) And &H1) = &H1) Then
							oSymbolInfos(i).DataCount = 0
						Else
							oSymbolInfos(i).DataCount = ssiSyms(i).m_wDataCount
						End If
						oSymbolInfos(i).SizeOf = ssiSyms(i).m_dwSizeOf
						iApiRet = modProEasyAPI.LPCSTRToVariantString(iIndexInSymbol(i), vntValue)
						' A description is stored only when this call succeeds and yields a
						' String; otherwise Description keeps its default.
						If (iApiRet = 0 And VariantType.String = VarType(vntValue)) Then
							oSymbolInfos(i).Description = vntValue
						End If

					Next

				Else
					' The API succeeded but returned no entries, so oSymbolInfos stays Nothing.
					iRet = 0 ' No data
				End If
			Else
				iRet = -1
			End If
			ssiSyms = Nothing
		ElseIf (iCount = -1) Then
			' GetSymbolCount failed, so no API call is made.
			ReDim oSymbolInfos(0)
			iRet = -1
		Else
			' Any other non-positive count returns that count with a single empty slot.
			ReDim oSymbolInfos(0)
		End If

		GetSymbolInfo = iRet
	End Function


	'-----------------------------------------------------------------------------
	Public Function GetObjectName(ByRef iUnicodeString As String) As String
		'-----------------------------------------------------------------------------
		Dim bytes() As Byte
		bytes = System.Text.Encoding.Unicode.GetBytes(iUnicodeString)
		' RTrim removes the space padding of a fixed-length buffer. The text is then encoded as
		' Shift_JIS and decoded by GetStringtoBytes, which cuts at the first NUL and so drops
		' everything after the terminator the API wrote. Decoding uses Encoding.Default, so
		' non-ASCII text comes back unchanged only where that code page is Shift_JIS.
		bytes = System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(RTrim(iUnicodeString))
		GetObjectName = GetStringtoBytes(bytes)
		bytes = Nothing
	End Function
	'-----------------------------------------------------------------------------
	Public Function GetDevName(ByRef sNodeName As String, _
										ByRef sSymbolName As String, _
										ByRef oDevName As String, _
										ByRef dt As DataTypeTextBox.easyAppKind) As Integer
		'-----------------------------------------------------------------------------
		Dim ret As Integer
		' Receives the device name from the API; 257 characters is the largest name the buffer can
		' hold.
		Dim buf As New VB6.FixedLengthString(257)
		Dim iDataTypeCode As Short

		' The kind is narrowed to 16 bits first. A nonzero result means the conversion trapped an
		' error, and -1 is returned without calling the API.
		Dim iResult As Integer = LongToInt(dt, iDataTypeCode)
		If (iResult > 0) Then
			GetDevName = -1
		Else
			' The API code is returned as is; only 0 causes the name to be decoded into oDevName.
			ret = modProEasyAPI.ChgSymbolToDevName(sNodeName, sSymbolName, buf.Value, enumSymbolType.esDevName, iDataTypeCode)
			If (ret = 0) Then
				oDevName = GetObjectName(buf.Value)
			End If
			GetDevName = ret
		End If

	End Function
	'-----------------------------------------------------------------------------
	Public Function GetMachineInfo(ByRef cNodeInfo As clsNodeInformation, _
									ByRef sMachineName As String) As clsMachineInformation
		'-----------------------------------------------------------------------------
		GetMachineInfo = Nothing

		' A missing node returns Nothing without calling the API.
		If (cNodeInfo Is Nothing) Then Exit Function

		Dim NPX_MachineInfo As New modProEasyAPI.NPX_MachineInformation
		Dim ret As Integer
		NPX_MachineInfo.Initialize()

		Dim iSize As Integer
		Dim ptrMachineInfo As IntPtr

		iSize = System.Runtime.InteropServices.Marshal.SizeOf(NPX_MachineInfo)
		ptrMachineInfo = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)

		Dim intptrNodeName As IntPtr
		intptrNodeName = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(cNodeInfo.Name)
		ret = modProEasyAPI.NPX_GetMachineInfoFromMachineName(intptrNodeName, _
										sMachineName, _
										ptrMachineInfo)

		' The ANSI copy of the name is written back into cNodeInfo.Name, so the node object holds
		' the name as the API left it.
		cNodeInfo.Name = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(intptrNodeName)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(intptrNodeName)

		Dim buffer(iSize - 1) As Byte
		System.Runtime.InteropServices.Marshal.Copy(ptrMachineInfo, buffer, 0, iSize)
		' The structure is read and the block freed before ret is checked, so the raise below
		' leaves no unmanaged memory allocated.
		NPX_MachineInfo = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptrMachineInfo, GetType(modProEasyAPI.NPX_MachineInformation)), modProEasyAPI.NPX_MachineInformation)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrMachineInfo)
		If (ret = 0) Then
			GetMachineInfo = CreateMachineInfo(cNodeInfo, NPX_MachineInfo)
		Else
			modError.NPXError(ret)
			' After NPXError reports the code, Err.Raise throws to the caller; a non-null node
			' never gets Nothing back from a failed call.
			Err.Raise(vbObjectError)
		End If

	End Function
	'-----------------------------------------------------------------------------
	Public Function GetMachineInfos(ByRef cNodeInfo As clsNodeInformation) As clsMachineInformation()
		'-----------------------------------------------------------------------------
		GetMachineInfos = Nothing
		' A missing node, or one with no machines, yields a one-element array whose only slot is
		' Nothing.
		Dim bEmpty As Boolean
		If (cNodeInfo Is Nothing) Then
			bEmpty = True
		ElseIf (cNodeInfo.MachineCount <= 0) Then
			bEmpty = True
		End If
		Dim oMachineInfos() As clsMachineInformation
		If (bEmpty) Then
			ReDim oMachineInfos(0)
			GetMachineInfos = VB6.CopyArray(oMachineInfos)
		Else
			Dim iMachineCount As Integer
			iMachineCount = cNodeInfo.MachineCount

			' The buffer is sized from the node's own MachineCount, which is also the largest
			' count the API is asked for.
			Dim NPX_MachineInfo(iMachineCount - 1) As modProEasyAPI.NPX_MachineInformation
			Dim i, iBufSize, ret As Integer
			For i = 0 To (iMachineCount - 1)
				NPX_MachineInfo(i) = New modProEasyAPI.NPX_MachineInformation
				NPX_MachineInfo(i).Initialize()
			Next
			iBufSize = System.Runtime.InteropServices.Marshal.SizeOf(NPX_MachineInfo(0)) * iMachineCount
			Dim sinfsPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iBufSize)
			Dim intptrNodeName As IntPtr
			Dim iMachineCountofSysNPX As Integer
			intptrNodeName = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(cNodeInfo.Name)

			' Reads up to iMachineCount entries starting at index 0; iMachineCountofSysNPX
			' receives how many the API actually returned.
			ret = modProEasyAPI.NPX_GetMachineInfoFromIndex(intptrNodeName, _
											0, _
											iMachineCount, _
											sinfsPtr, _
											iMachineCountofSysNPX)


			cNodeInfo.Name = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(intptrNodeName)
			System.Runtime.InteropServices.Marshal.FreeHGlobal(intptrNodeName)

			Dim buffer(iBufSize - 1) As Byte
			System.Runtime.InteropServices.Marshal.Copy(sinfsPtr, buffer, 0, iBufSize)
			Dim sinfItem As IntPtr = Nothing
			' Same base-plus-stride walk as in GetSymbolInfo: element i is read at sinfsPtr + i *
			' structure size.
			For i = 0 To (iMachineCount - 1)
				If (i = 0) Then
					NPX_MachineInfo(i) = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(sinfsPtr, GetType(modProEasyAPI.NPX_MachineInformation)), modProEasyAPI.NPX_MachineInformation)
				Else
					If (sinfItem <> IntPtr.Zero) Then
						sinfItem = CType((sinfItem.ToInt64 + System.Runtime.InteropServices.Marshal.SizeOf(NPX_MachineInfo(i))), IntPtr)
						NPX_MachineInfo(i) = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(sinfItem, GetType(modProEasyAPI.NPX_MachineInformation)), modProEasyAPI.NPX_MachineInformation)
					Else
						sinfItem = CType((sinfsPtr.ToInt64 + System.Runtime.InteropServices.Marshal.SizeOf(NPX_MachineInfo(i))), IntPtr)
						NPX_MachineInfo(i) = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(sinfItem, GetType(modProEasyAPI.NPX_MachineInformation)), modProEasyAPI.NPX_MachineInformation)
					End If
				End If
			Next

			System.Runtime.InteropServices.Marshal.FreeHGlobal(sinfsPtr)
			If (ret = 0) Then
				' The result is 1-based: slot 0 stays Nothing and entries go to slots 1 through n.
				' For example, MachineCount 3 with 2 returned fills slots 1 and 2 from structures
				' 0 and 1.
				ReDim oMachineInfos(iMachineCountofSysNPX)
				For i = 1 To iMachineCountofSysNPX
					oMachineInfos(i) = CreateMachineInfo(cNodeInfo, NPX_MachineInfo(i - 1))
				Next
				GetMachineInfos = VB6.CopyArray(oMachineInfos)
			Else
				modError.NPXError(ret)
				Err.Raise(vbObjectError)
			End If
		End If

	End Function
	'-----------------------------------------------------------------------------
	Private Function CreateMachineInfo(ByRef cNodeInfo As clsNodeInformation, _
										ByRef NPX_MachineInfo As modProEasyAPI.NPX_MachineInformation) As clsMachineInformation
		'-----------------------------------------------------------------------------
		CreateMachineInfo = New clsMachineInformation()
		' Building each machine makes a second API call through GetProtocolDriverInfo; if that
		' call raises, the error propagates out of GetMachineInfo and GetMachineInfos.
		With CreateMachineInfo
			.Parent = cNodeInfo
			.Name = GetStringtoBytes(NPX_MachineInfo.m_staMachineName)
			.ProtocolName = GetProtocolDriverInfo(cNodeInfo.Name, .Name)
		End With
	End Function
	'-----------------------------------------------------------------------------
	Private Function GetProtocolDriverInfo(ByVal sNodeName As String, ByVal sMachineName As String) As String
		'-----------------------------------------------------------------------------
		Dim NPX_ProtoclDriverInfo As New modProEasyAPI.NPX_ProtoclDriverInformation
		NPX_ProtoclDriverInfo.Initialize()
		' The "" start value is never returned on failure, because the error branch raises.
		' sNodeName is ByVal, so the write-back below changes only the local copy.
		GetProtocolDriverInfo = ""


		NPX_ProtoclDriverInfo = New modProEasyAPI.NPX_ProtoclDriverInformation()
		Dim ret As Integer

		Dim iSize As Integer
		Dim ptrProtoclDriverInfo As IntPtr

		iSize = System.Runtime.InteropServices.Marshal.SizeOf(NPX_ProtoclDriverInfo)
		ptrProtoclDriverInfo = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)

		Dim intptrNodeName As IntPtr
		intptrNodeName = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(sNodeName)
		ret = modProEasyAPI.NPX_GetProtoclDriverInfo(intptrNodeName, _
										sMachineName, _
										ptrProtoclDriverInfo)

		sNodeName = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(intptrNodeName)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(intptrNodeName)

		Dim buffer(iSize - 1) As Byte
		System.Runtime.InteropServices.Marshal.Copy(ptrProtoclDriverInfo, buffer, 0, iSize)
		NPX_ProtoclDriverInfo = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptrProtoclDriverInfo, GetType(modProEasyAPI.NPX_ProtoclDriverInformation)), modProEasyAPI.NPX_ProtoclDriverInformation)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrProtoclDriverInfo)
		If (ret = 0) Then
			GetProtocolDriverInfo = GetStringtoBytes(NPX_ProtoclDriverInfo.m_staProtoclDriverName)
		Else
			modError.NPXError(ret)
			Err.Raise(vbObjectError)
		End If
	End Function
	'-----------------------------------------------------------------------------
	Public Function GetNodeInfo(ByRef sNodeName As String) As clsNodeInformation
		'-----------------------------------------------------------------------------
		GetNodeInfo = Nothing
		' Only a Nothing name is rejected here; an empty string still goes to the API.
		If (IsNothing(sNodeName)) Then Exit Function
		Dim NPX_NodeInfo As New modProEasyAPI.NPX_NodeInformation

		NPX_NodeInfo.Initialize()
		Dim ret As Integer

		Dim iSize As Integer
		Dim ptrNodeInfo As IntPtr

		iSize = System.Runtime.InteropServices.Marshal.SizeOf(NPX_NodeInfo)
		ptrNodeInfo = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)

		Dim intptrNodeName As IntPtr
		intptrNodeName = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(sNodeName)
		ret = modProEasyAPI.NPX_GetNodeInfoFromNodeName(intptrNodeName, _
										ptrNodeInfo)

		sNodeName = System.Runtime.InteropServices.Marshal.PtrToStringAnsi(intptrNodeName)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(intptrNodeName)

		Dim buffer(iSize - 1) As Byte
		System.Runtime.InteropServices.Marshal.Copy(ptrNodeInfo, buffer, 0, iSize)
		' The structure is read and the block freed before ret is checked, so a failure raises
		' with nothing left allocated.
		NPX_NodeInfo = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptrNodeInfo, GetType(modProEasyAPI.NPX_NodeInformation)), modProEasyAPI.NPX_NodeInformation)

		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrNodeInfo)
		If (ret = 0) Then
			GetNodeInfo = CreateNodeInfo(NPX_NodeInfo)
		Else
			modError.NPXError(ret)
			Err.Raise(vbObjectError)
		End If

	End Function
	'-----------------------------------------------------------------------------
	Public Function GetNodeInfos(ByRef cNpxInfo As clsNPXInformation) As clsNodeInformation()
		'-----------------------------------------------------------------------------
		GetNodeInfos = Nothing
		' NodeCount normally comes from GetInformation. A missing or empty value gives a
		' one-element array whose only slot is Nothing.
		Dim bEmpty As Boolean
		If (cNpxInfo Is Nothing) Then
			bEmpty = True
		ElseIf (cNpxInfo.NodeCount <= 0) Then
			bEmpty = True
		End If
		Dim oInfos() As clsNodeInformation
		If (bEmpty) Then
			ReDim oInfos(0)
			GetNodeInfos = VB6.CopyArray(oInfos)
		Else
			Dim iNodeCount As Integer
			iNodeCount = cNpxInfo.NodeCount

			Dim NPX_NodeInfo(iNodeCount - 1) As modProEasyAPI.NPX_NodeInformation
			Dim i, iBufSize, ret, iNodeCountofNPX As Integer
			For i = 0 To (iNodeCount - 1)
				NPX_NodeInfo(i) = New modProEasyAPI.NPX_NodeInformation
				NPX_NodeInfo(i).Initialize()
			Next
			iBufSize = System.Runtime.InteropServices.Marshal.SizeOf(NPX_NodeInfo(0)) * iNodeCount
			Dim ntinfsPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iBufSize)

			' Asks for up to iNodeCount entries starting at index 0; iNodeCountofNPX receives the
			' number actually returned.
			ret = modProEasyAPI.NPX_GetNodeInfoFromIndex(0, _
											iNodeCount, _
											ntinfsPtr, _
											iNodeCountofNPX)
			Dim buffer(iBufSize - 1) As Byte
			System.Runtime.InteropServices.Marshal.Copy(ntinfsPtr, buffer, 0, iBufSize)
			Dim ntinfItem As IntPtr = Nothing

			For i = 0 To (iNodeCount - 1)
				If (i = 0) Then
					NPX_NodeInfo(i) = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ntinfsPtr, GetType(modProEasyAPI.NPX_NodeInformation)), modProEasyAPI.NPX_NodeInformation)
				Else
					If (ntinfItem <> IntPtr.Zero) Then
						ntinfItem = CType((ntinfItem.ToInt64 + System.Runtime.InteropServices.Marshal.SizeOf(NPX_NodeInfo(i))), IntPtr)
						NPX_NodeInfo(i) = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ntinfItem, GetType(modProEasyAPI.NPX_NodeInformation)), modProEasyAPI.NPX_NodeInformation)
					Else
						ntinfItem = CType((ntinfsPtr.ToInt64 + System.Runtime.InteropServices.Marshal.SizeOf(NPX_NodeInfo(i))), IntPtr)
						NPX_NodeInfo(i) = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ntinfItem, GetType(modProEasyAPI.NPX_NodeInformation)), modProEasyAPI.NPX_NodeInformation)
					End If
				End If

			Next

			System.Runtime.InteropServices.Marshal.FreeHGlobal(ntinfsPtr)
			If (ret = 0) Then
				' Same 1-based layout as GetMachineInfos: slot 0 stays Nothing and node i comes
				' from structure i - 1.
				ReDim oInfos(iNodeCountofNPX)
				For i = 1 To iNodeCountofNPX
					oInfos(i) = CreateNodeInfo(NPX_NodeInfo(i - 1))
				Next
				GetNodeInfos = VB6.CopyArray(oInfos)
			Else
				modError.NPXError(ret)
				Err.Raise(vbObjectError)
			End If
		End If
	End Function
	'-----------------------------------------------------------------------------
	Private Function CreateNodeInfo(ByRef NPX_NodeInfo As modProEasyAPI.NPX_NodeInformation) As clsNodeInformation
		'-----------------------------------------------------------------------------
		CreateNodeInfo = New clsNodeInformation()
		' Numeric fields are copied unchanged; only the name is decoded from its byte buffer.
		With CreateNodeInfo
			.NodeType = NPX_NodeInfo.m_bNodeType
			.Name = GetStringtoBytes(NPX_NodeInfo.m_staNodeName)
			.MachineCount = NPX_NodeInfo.m_iMachineCount
			.LocalNumber = NPX_NodeInfo.m_wLocalNumbr
			.IPAddress = NPX_NodeInfo.m_dwIPAdr
		End With
	End Function
	'-----------------------------------------------------------------------------
	Public Function GetInformation() As clsNPXInformation
		'-----------------------------------------------------------------------------
		Dim ret As Integer
		Dim NPX_Info As New modProEasyAPI.NPX_NPXInformation
		NPX_Info.Initialize()
		Dim oInfos As clsNPXInformation
		Dim iSize As Integer
		Dim ptrNPX_Info As IntPtr

		iSize = System.Runtime.InteropServices.Marshal.SizeOf(NPX_Info)
		ptrNPX_Info = System.Runtime.InteropServices.Marshal.AllocHGlobal(iSize)
		ret = modProEasyAPI.NPX_GetNPXInfo(ptrNPX_Info)
		Dim buffer(iSize - 1) As Byte
		System.Runtime.InteropServices.Marshal.Copy(ptrNPX_Info, buffer, 0, iSize)
		' The structure is unmarshalled and freed before ret is checked, so the failure branch
		' raises with nothing left allocated.
		NPX_Info = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptrNPX_Info, GetType(modProEasyAPI.NPX_NPXInformation)), modProEasyAPI.NPX_NPXInformation)

		System.Runtime.InteropServices.Marshal.FreeHGlobal(ptrNPX_Info)
		If (ret = 0) Then
			oInfos = New clsNPXInformation
			With oInfos
				.FileName = GetStringtoBytes(NPX_Info.m_sNPXFilePath)
				.Title = GetStringtoBytes(NPX_Info.m_sTitle)
				.NodeCount = NPX_Info.m_dwNodeCount
				.MajorVersion = NPX_Info.m_bMajor
				.MinorVersion = NPX_Info.m_bMinor
				' The compile time goes through GetDateTime, so LoadTime holds local time.
				.LoadTime = GetDateTime(NPX_Info.m_tCompileTime)
				.BuildNumber = NPX_Info.m_dwNPJBuildNumber
				.NodeCount = NPX_Info.m_dwNodeCount
				.GlobalConstCount = NPX_Info.m_dwGlobalConstCount
			End With
			GetInformation = oInfos
			oInfos = Nothing
		Else
			modError.NPXError(ret)
			oInfos = Nothing
			GetInformation = Nothing
			Err.Raise(vbObjectError)
		End If
	End Function

	'-----------------------------------------------------------------------------
	Public Function IntToLong(ByRef intCode As Short, _
									ByRef lngCode As Integer) As Integer
		'-----------------------------------------------------------------------------
		On Error GoTo MyError
		' Returns 0 on success and 1 when an error is trapped; GetSymbolInfo treats any value
		' above 0 as failure.
		IntToLong = 0
		ZeroMemory(lngCode, Len(lngCode))
		' Only Len(intCode) = 2 bytes are copied, into the low half of lngCode, so with the upper
		' half clear the Short is read as unsigned: -1 (&HFFFF) becomes 65535, and 5 stays 5.
		CopyMemoryInt(lngCode, intCode, Len(intCode))
		' The copied value is never negative, so Math.Abs leaves it unchanged.
		lngCode = Math.Abs(lngCode)
Exit_Function:
		Exit Function
MyError:
		AppError(DF_FncName, "IntToLong", Err.Number, Err.Description, Err.Source)
		IntToLong = 1
		GoTo Exit_Function
	End Function

	'-----------------------------------------------------------------------------
	Public Function LongToInt(ByRef lngCode As Integer, _
								ByRef intCode As Short) As Integer
		'-----------------------------------------------------------------------------
		On Error GoTo MyError
		' Returns 0 on success and 1 when an error is trapped. Values above 65535 also return 0
		' but leave intCode unchanged, so GetDevName then sends its initial code of 0.
		LongToInt = 0
		If (lngCode > 65535) Then
			Exit Function
		End If
		' Keeps the low two bytes of the little-endian representation: 65535 becomes -1, 40000
		' becomes -25536, and 5 stays 5. Negative inputs likewise keep only their low half.
		intCode = BitConverter.ToInt16(BitConverter.GetBytes(lngCode), 0)
Exit_Function:
		Exit Function
MyError:
		AppError(DF_FncName, "LongToInt", Err.Number, Err.Description, Err.Source)
		LongToInt = 1
		GoTo Exit_Function
	End Function
#End Region

End Module
