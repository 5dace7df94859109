Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
<ComClass(SymbolTreeBox.ClassId, SymbolTreeBox.InterfaceId, SymbolTreeBox.EventsId)> Partial Public Class SymbolTreeBox
#Region "Member Definition"
    Inherits System.Windows.Forms.UserControl

	''' <summary>
	''' The three GUID constants feed the ComClass attribute and fix the COM class, interface and
	''' event-interface identities; COM clients bound to the current identifiers would no longer
	''' match if any of them changed.
	''' </summary>
	Public Const ClassId As String = "66B043A5-A050-4C49-A110-CD603574ACEF"
	Public Const InterfaceId As String = "14DEF0DD-B472-4654-9FDD-C598ED6867C3"
	Public Const EventsId As String = "FB9FC40F-D5B2-47AC-8CFD-EA451FDE19CF"

	''' <summary>
	''' Passed as the source name to every AppError call and assigned to Me.Name in
	''' UserControl_Show.
	''' </summary>
	Const DF_FncName As String = "SymbolTreeBox"
	''' <summary>
	''' Size of the symbol dialog when it last closed, saved in m_oSymbolDlg_Closed_Renamed and
	''' reused by cmdSymbol_Click; zero means the dialog has not been opened yet, so default sizes
	''' apply.
	''' </summary>
	Dim m_SymbolForm_Width As Integer
	Dim m_SymbolForm_Height As Integer
	''' <summary>
	''' Optional linked machine list; clicking an entry in it switches NodeName and MachineName and
	''' revalidates the current text.
	''' </summary>
	Private WithEvents m_MachineListControl As MachineListBox
	''' <summary>
	''' Filled by GetSheetInfos just before the symbol dialog opens and handed to the dialog
	''' together with m_SheetCount.
	''' </summary>
	Dim m_SheetInfos() As clsSheetInformation
	''' <summary>
	''' Set from GetCountOfSymbolSheet, so it is -1 when the count query failed and can be larger
	''' than the number of entries actually converted.
	''' </summary>
	Dim m_SheetCount As Integer
	''' <summary>
	''' Node and machine names are joined as "Node.Machine" to form the key for every symbol and
	''' device lookup.
	''' </summary>
	Dim m_sNodeName As String
	Dim m_sMachineName As String
	Dim m_SymbolName As String
	Dim m_Description As String
	''' <summary>
	''' The symbol text with its sheet prefix and the following separator removed; it is set only
	''' when a symbol is accepted.
	''' </summary>
	Dim m_SymbolFullPath As String
	Dim m_SheetName As String
	''' <summary>
	''' Device name resolved by SetDeviceInfo; cleared by InitSymbolInfo at the start of each
	''' validation, so a non-Nothing value means the last validation took the device path.
	''' </summary>
	Dim m_DevName As String
	''' <summary>
	''' A new dialog is created on each cmdSymbol_Click; its result comes back through
	''' m_oSymbolDlg_Closed_Renamed.
	''' </summary>
	Private WithEvents m_oSymbolDlg As frmSymbol
	''' <summary>
	''' Reset to non by InitSymbolInfo, then set to symbol or DevAddr by whichever lookup succeeds.
	''' </summary>
	Dim m_DevAddrType As DevType
	''' <summary>
	''' Type and count are clamped together: whenever the type changes, the count is forced into the
	''' type's GetDataTypeMinMax range.
	''' </summary>
	Dim m_DataType As DataTypeTextBox.easyAppKind
	Dim m_DataCount As Integer
	Dim m_DeviceAddress As String
	Private WithEvents m_NumericUpDownControl As NumericUpDown
	Private WithEvents m_DataTypeTextControl As DataTypeTextBox
	''' <summary>
	''' Backing field for the Friend bKeyInput property.
	''' </summary>
	Dim m_bKeyInput As Boolean
	''' <summary>
	''' Re-entrancy guards: while True, m_NumericUpDownControl_ValueChanged and
	''' m_DataTypeTextControl_OnDataTypeChanged return without revalidating. Every path that sets
	''' them True also resets them in its error trap.
	''' </summary>
	Dim m_bDataCount As Boolean
	Dim m_bDataType As Boolean
	Dim m_TargetSheet As String
	''' <summary>
	''' Handed to the symbol dialog through a clsDlgModalMode wrapper in cmdSymbol_Click.
	''' </summary>
	Dim m_DlgModal As DataTypeTextBox.DlgModalType
	''' <summary>
	''' Defaults used by UserControl_InitProperties and as the default arguments of the property bag
	''' reads and writes, so values equal to a default are not written out.
	''' </summary>
	Const m_def_NodeName As String = ""
	Const m_def_MachineName As String = ""
	Const m_def_DeviceAddress As String = ""
	Const m_def_SheetName As String = ""
	Const m_def_SymbolName As String = ""
	Const m_def_SymbolFullPath As String = ""
	Const m_def_TargetSheet As String = ""
	Const m_def_SelectFirstSymbol As Boolean = False
	Const m_def_EnableGroup As Boolean = False
	Const m_def_EnableGroupArraySymbol As Boolean = True
	Const m_int_Height As Integer = 19
	''' <summary>
	''' Change notifications raised by the property setters right after the new value is stored.
	''' </summary>
	Public Event MachineListControlChange()
	Public Event DataCountChange()
	Public Event DlgModalChange()
	Public Event NodeNameChange()
	Public Event SymbolTextEnabledChange()
	Public Event GroupStyleChange()
	Public Event SelectFirstSymbolChange()
	Public Event EnableGroupChange()
	Public Event EnableGroupArraySymbolChange()
	Public Event InputModeChange()
	Public Event DataTypeChange()
	Public Event MachineNameChange()
	Public Event NumericUpDownControlChange()
	Public Event TargetSheetChange()
	Public Event SymbolStyleChange()
	Public Event DataTypeTextControlChange()
	''' <summary>
	''' Read by InitControl_InputMode to enable the buttons, by InpCheck to reject symbols in
	''' device-only mode, and by SetDeviceInfo to reject devices in symbol-only mode.
	''' </summary>
	Enum InputModeType
		Inp_Both = 0
		Inp_Symbol = 1
		Inp_Device = 2
	End Enum

	''' <summary>
	''' Two independent settings use this type: GroupStyle governs group segments and SymbolStyle
	''' governs non-group segments in InpCheck's CheckArray calls. ArrayStyle forbids an index on an
	''' array segment, and ElementStyle requires one on a multi-element segment.
	''' </summary>
	Enum SymbolTreeBoxStyleType
		ElementStyle = 0
		ArrayStyle = 1
	End Enum

	''' <summary>
	''' Outcome of the last validation: symbol, device address, or neither.
	''' </summary>
	Enum DevType
		symbol
		DevAddr
		non
	End Enum
	''' <summary>
	''' Both events are raised with Nothing as their EventArgs, so handlers must read the control's
	''' properties rather than the argument.
	''' </summary>
	Public Event AfterSymbolSelect(Sender As Object, e As EventArgs)
	Public Event InputSymbolError(Sender As Object, e As EventArgs)
	''' <summary>
	''' Raised only for errors that were raised as vbObjectError after the lookup layer stored its
	''' details; other runtime errors go to AppError instead.
	''' </summary>
	Public Event OnError(Sender As Object, e As OnErrorEventArgs)
	''' <summary>
	''' Carries the error source, number and message of one failure to OnError handlers.
	''' </summary>
	<System.Runtime.InteropServices.ProgId("OnErrorEventArgs_NET.OnErrorEventArgs")>
	Public NotInheritable Class OnErrorEventArgs
		Inherits [EventArgs]
		Public ErrSource As String
		Public ErrNumber As Integer
		Public ErrMessage As String

		''' <summary>
		''' The parameters are ByRef, but the constructor only copies their values into the public
		''' fields.
		''' </summary>
		Public Sub New(ByRef ErrSource As String, ByRef ErrNumber As Integer, ByRef ErrMessage As String)
			Me.ErrSource = ErrSource
			Me.ErrNumber = ErrNumber
			Me.ErrMessage = ErrMessage
		End Sub
	End Class

	''' <summary>
	''' Written only through the InputMode setter, UserControl_InitProperties and the property bag
	''' read.
	''' </summary>
	Dim m_InputMode As InputModeType
	Dim m_GroupStyle As SymbolTreeBoxStyleType
	Dim m_SymbolStyle As SymbolTreeBoxStyleType
	Dim m_EnableGroup As Boolean
	Dim m_SelectFirstSymbol As Boolean
	Dim m_EnableGroupArraySymbol As Boolean
	''' <summary>
	''' True only after txtSymbolName_ValidateOK; InitSymbolInfo resets it to False.
	''' SymbolCheckResult exposes it to clients.
	''' </summary>
	Dim m_SymbolStatus As Boolean
	''' <summary>
	''' The stored enabled setting; InitControl_InputMode and txtSymbolName_ValidateNG consult it,
	''' while the SymbolTextEnabled getter reads Enabled instead.
	''' </summary>
	Dim m_SymbolTextEnabled As Boolean

#End Region

#Region "Calculator Dialog"
	''' <summary>
	''' Opens the external calculator dialog under the control with the current text as its default.
	''' The device text it returns is put into the box, and the TextChanged handler then validates
	''' it.
	''' </summary>
	Private Sub cmdCalc_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdCalc.Click

		Dim bRet As Byte
		Dim CalcState As EasyCalcDialogState
		Dim WindowRect As RECT
		Dim lResult As Integer
		' Fixed-length 257-character buffer that the dialog fills with the chosen device; RTrim
		' later strips the trailing padding.
		Dim sDevice As New VB6.FixedLengthString(257)
		Dim sDefault As String
		Dim lpNode As System.IntPtr

		On Error GoTo ErrorTrap

		CalcState.struct_size = 16
		' The -1 start positions are kept when GetWindowRect fails (returns 0); otherwise the
		' dialog opens at the control's lower-left screen corner.
		CalcState.start_position_X = -1
		CalcState.start_position_Y = -1

		lResult = GetWindowRect(Me.Handle.ToInt32(), WindowRect)
		If lResult <> 0 Then
			CalcState.start_position_X = WindowRect.left_Renamed
			CalcState.start_position_Y = WindowRect.Bottom
		End If

		' Gives the dialog an empty default when the box has no text.
		sDefault = IIf(txtSymbolName.Text = Nothing, "", txtSymbolName.Text)

		' The node name crosses the call as an ANSI pointer allocated with StringToHGlobalAnsi, so
		' it must be released with FreeHGlobal once the call returns.
		lpNode = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(NodeName)
		lResult = EasyShowCalcDialog(lpNode, MachineName, sDefault, 0, CShort(m_DataType), 0, 0, Me.Handle.ToInt32(), sDevice.Value, bRet, CalcState)
		System.Runtime.InteropServices.Marshal.FreeHGlobal(lpNode)

		' A non-zero result is stored through NPXError and then raised as vbObjectError, so
		' ErrorTrap reports the stored details through OnError.
		If lResult <> 0 Then
			NPXError(lResult)
			Err.Raise(vbObjectError)
		End If

		' Assigning the text runs the TextChanged validation at once. If that validation resolved
		' a device, m_DevName holds the resolved name, which then replaces the typed text and is
		' validated once more.
		bKeyInput = True
		txtSymbolName.Text = RTrim(sDevice.Value)
		If Not IsNothing(m_DevName) Then
			txtSymbolName.Text = m_DevName
		End If
		bKeyInput = False

		Me.Focus()

		Exit Sub

' bKeyInput is reset here because the jump may skip the normal reset further up.
ErrorTrap:
		bKeyInput = False
		If Err.Number <> vbObjectError Then
			RaiseEvent OnError(Me, New OnErrorEventArgs(Err.Source, Err.Number, Err.Description))
		Else
			RaiseEvent OnError(Me, New OnErrorEventArgs(m_ErrSource, m_ErrNumber, m_ErrMessage))
		End If

	End Sub
#End Region

#Region "Symbol Dialog"
	''' <summary>
	''' Saves the dialog's final size for the next opening. Only when the user confirmed (bResult
	''' True) does it validate the chosen name, and it validates that name as a symbol only, without
	''' the device fallback.
	''' </summary>
	Private Sub m_oSymbolDlg_Closed_Renamed(ByVal bResult As Boolean) Handles m_oSymbolDlg.Closed_Renamed

		Dim ErrNumber As Integer
		Dim strSymbolName As String
		Dim CompDataType As DataTypeTextBox.easyAppKind
		Dim CompDataCount As Integer
		Dim InitEasy As Boolean

		On Error GoTo ErrorTrap

		m_SymbolForm_Width = m_oSymbolDlg.Width
		m_SymbolForm_Height = m_oSymbolDlg.Height

		If bResult Then
			InitEasy = True
			InitSymbolInfo(InitEasy)

			bKeyInput = False
			m_bDataCount = True
			m_bDataType = True
			' Setting Text first runs the TextChanged validation; the SetSymbolInfo call below
			' then repeats the symbol check and decides which event this handler raises.
			txtSymbolName.Text = m_oSymbolDlg.SymbolName

			strSymbolName = txtSymbolName.Text
			' -1 for both comparison values tells InpCheck to skip the data type and data count
			' match.
			CompDataType = -1
			CompDataCount = -1
			ErrNumber = SetSymbolInfo(strSymbolName, CompDataType, CompDataCount)

			If ErrNumber = 1 Then
				Call txtSymbolName_ValidateNG()
				RaiseEvent InputSymbolError(Me, Nothing)
			ElseIf ErrNumber = 0 Then
				InitEasy = False
				' False disables the linked type and count controls, because an accepted symbol
				' fixes its own type and count.
				Call txtSymbolName_ValidateOK(InitEasy)
				RaiseEvent AfterSymbolSelect(Me, Nothing)
			End If

			m_bDataCount = False
			m_bDataType = False
		End If

		Exit Sub

ErrorTrap:
		' Every failure leaves the guards cleared, colours the text red and raises
		' InputSymbolError, in addition to the report through AppError or OnError.
		If Err.Number <> 0 Then
			If Err.Number <> vbObjectError Then
				Call AppError(DF_FncName, "m_oSymbolDlg_Closed", Err.Number, Err.Description, Err.Source)
			Else
				RaiseEvent OnError(Me, New OnErrorEventArgs(m_ErrSource, m_ErrNumber, m_ErrMessage))
			End If
			m_bDataCount = False
			m_bDataType = False
			Call txtSymbolName_ValidateNG()
			RaiseEvent InputSymbolError(Me, Nothing)
		End If

	End Sub

	''' <summary>
	''' The dialog signals only that an error happened; the details come from the stored error
	''' fields.
	''' </summary>
	Private Sub m_oSymbolDlg_OnError() Handles m_oSymbolDlg.OnError
		RaiseEvent OnError(Me, New OnErrorEventArgs(m_ErrSource, m_ErrNumber, m_ErrMessage))
	End Sub
#End Region

#Region "Add changes by DataTypeTextBox, NumericUpDown and MachineList"

	''' <summary>
	''' Runs when the user picks a new type in the linked DataTypeTextBox. It ignores changes made
	''' by this class (m_bDataType True), takes the new type, clamps the count to its range and
	''' revalidates the text: first as a symbol, then on code 1 as a device address.
	''' </summary>
	Private Sub m_DataTypeTextControl_OnDataTypeChanged(Sender As Object, e As EventArgs) Handles m_DataTypeTextControl.OnDataTypeChanged

		Dim ErrNumber As Integer
		Dim strSymbolName As String
		Dim CompDataType As DataTypeTextBox.easyAppKind
		Dim CompDataCount As Integer
		Dim InitEasy As Boolean

		On Error GoTo ErrorTrap

		If m_bDataType Then
			Exit Sub
		End If

		InitEasy = True
		InitSymbolInfo(InitEasy)

		bKeyInput = False

		' The type has to be copied before SetDataCount, because SetDataCount clamps against
		' m_DataType.
		m_DataType = m_DataTypeTextControl.DataType
		SetDataCount()

		m_bDataCount = True
		m_bDataType = True

		strSymbolName = txtSymbolName.Text
		CompDataType = -1
		CompDataCount = -1
		ErrNumber = SetSymbolInfo(strSymbolName, CompDataType, CompDataCount)

		' Code 1 means the text is not a known symbol, so the device lookup is tried. Code 2 means
		' it is a symbol that InpCheck rejected, and no device fallback is made.
		If ErrNumber = 1 Then
			strSymbolName = txtSymbolName.Text
			ErrNumber = SetDeviceInfo(strSymbolName)
			If ErrNumber = 1 Then
				Call txtSymbolName_ValidateNG()
				RaiseEvent InputSymbolError(Me, Nothing)
			ElseIf ErrNumber = 0 Then
				If Not IsNothing(m_DevName) Then
					' A resolved device replaces the typed text with the name GetDevName returned.
					txtSymbolName.Text = m_DevName
				End If
				InitEasy = True
				' True leaves the linked type and count controls editable, because a device
				' address takes its type and count from them.
				Call txtSymbolName_ValidateOK(InitEasy)
				RaiseEvent AfterSymbolSelect(Me, Nothing)
			End If
		ElseIf ErrNumber = 2 Then
			Call txtSymbolName_ValidateNG()
			RaiseEvent InputSymbolError(Me, Nothing)
		ElseIf ErrNumber = 0 Then
			InitEasy = False
			Call txtSymbolName_ValidateOK(InitEasy)
			RaiseEvent AfterSymbolSelect(Me, Nothing)
		End If

		m_bDataCount = False
		m_bDataType = False

		Exit Sub

ErrorTrap:
		If Err.Number <> 0 Then
			If Err.Number <> vbObjectError Then
				Call AppError(DF_FncName, "m_DataTypeTextControl_OnDataTypeChanged", Err.Number, Err.Description, Err.Source)
			Else
				RaiseEvent OnError(Me, New OnErrorEventArgs(m_ErrSource, m_ErrNumber, m_ErrMessage))
			End If
			m_bDataCount = False
			m_bDataType = False
			Call txtSymbolName_ValidateNG()
			RaiseEvent InputSymbolError(Me, Nothing)
		End If
	End Sub

	''' <summary>
	''' Clamps m_DataCount into the range of m_DataType and pushes range and value to the linked
	''' up-down control. For example, with easyBit (1 to 255) a count of 300 becomes 255. The guard
	''' stops the up-down's change event from revalidating.
	''' </summary>
	Private Sub SetDataCount()

		Dim lMin As Integer
		Dim lMax As Integer

		GetDataTypeMinMax(m_DataType, lMin, lMax)

		' The DataCount getter returns m_DataCount, so these two lines compare and set the same
		' value.
		If DataCount > lMax Then m_DataCount = lMax
		If DataCount < lMin Then m_DataCount = lMin

		' Without a linked up-down control, only the stored count is clamped.
		If NumericUpDownControl Is Nothing Then Exit Sub

		NumericUpDownControl.Min = lMin
		NumericUpDownControl.Max = lMax

		m_bDataCount = True
		NumericUpDownControl.SetValue(m_DataCount)
		m_bDataCount = False

	End Sub

	''' <summary>
	''' Switches to the clicked node and machine and then calls the TextChanged handler directly,
	''' because the setters only store the names and the current text has to be checked against the
	''' new machine.
	''' </summary>
	Private Sub m_MachineListControl_OnlstMachineClick(Sender As Object, e As MachineListBox.OnlstMachineClickEventArgs) Handles m_MachineListControl.OnlstMachineClick
		On Error GoTo ErrorTrap
		MachineName = e.sMachineName
		NodeName = e.sNodeName
		bKeyInput = True
		txtSymbolName_TextChanged(txtSymbolName, New EventArgs())
		bKeyInput = False

		Exit Sub

ErrorTrap:
		If Err.Number <> 0 Then
			Call AppError(DF_FncName, "m_MachineListControl_OnlstMachineClick", Err.Number, Err.Description, Err.Source)
		End If
	End Sub

	''' <summary>
	''' Runs when the linked up-down changes its value. It acts only when the change did not come
	''' from this class (m_bDataCount False); it then stores the new count and revalidates the text
	''' with the same symbol-then-device order as the other handlers.
	''' </summary>
	Private Sub m_NumericUpDownControl_ValueChanged(Sender As Object, e As EventArgs) Handles m_NumericUpDownControl.ValueChanged

		Dim ErrNumber As Integer
		Dim strSymbolName As String
		Dim CompDataType As DataTypeTextBox.easyAppKind
		Dim CompDataCount As Integer
		Dim InitEasy As Boolean

		On Error GoTo ErrorTrap

		If Not m_bDataCount Then

			' The count is stored before InitSymbolInfo, so a device validation afterwards sees
			' the value the user chose.
			m_DataCount = m_NumericUpDownControl.Value

			InitEasy = True
			InitSymbolInfo(InitEasy)

			bKeyInput = False

			m_bDataCount = True
			m_bDataType = True

			strSymbolName = txtSymbolName.Text
			CompDataType = -1
			CompDataCount = -1
			ErrNumber = SetSymbolInfo(strSymbolName, CompDataType, CompDataCount)

			If ErrNumber = 1 Then
				strSymbolName = txtSymbolName.Text
				ErrNumber = SetDeviceInfo(strSymbolName)
				If ErrNumber = 1 Then
					Call txtSymbolName_ValidateNG()
					RaiseEvent InputSymbolError(Me, Nothing)
				ElseIf ErrNumber = 0 Then
					If Not IsNothing(m_DevName) Then
						txtSymbolName.Text = m_DevName
					End If
					InitEasy = True
					Call txtSymbolName_ValidateOK(InitEasy)
					RaiseEvent AfterSymbolSelect(Me, Nothing)
				End If
			ElseIf ErrNumber = 2 Then
				Call txtSymbolName_ValidateNG()
				RaiseEvent InputSymbolError(Me, Nothing)
			ElseIf ErrNumber = 0 Then
				InitEasy = False
				Call txtSymbolName_ValidateOK(InitEasy)
				RaiseEvent AfterSymbolSelect(Me, Nothing)
			End If

			m_bDataCount = False
			m_bDataType = False

		End If

		Exit Sub

ErrorTrap:
		If Err.Number <> 0 Then
			If Err.Number <> vbObjectError Then
				Call AppError(DF_FncName, "m_NumericUpDownControl_ValueChanged", Err.Number, Err.Description, Err.Source)
			Else
				RaiseEvent OnError(Me, New OnErrorEventArgs(m_ErrSource, m_ErrNumber, m_ErrMessage))
			End If
			m_bDataCount = False
			m_bDataType = False
			Call txtSymbolName_ValidateNG()
			RaiseEvent InputSymbolError(Me, Nothing)
		End If
	End Sub
#End Region

#Region "Symbol Dialog"
	''' <summary>
	''' Lays out the strip: the calculator button is pinned at the left, the symbol button at the
	''' right, and the text box fills the space between them at full height. For example, a
	''' 200-pixel-wide container with two 20-pixel buttons gives a text box at x = 20 with a width
	''' of 160.
	''' </summary>
	Private Sub picContainer_Resize(eventSender As Object, eventArgs As EventArgs) Handles picContainer.Resize

		On Error GoTo ErrorTrap

		cmdCalc.SetBounds(0, 0, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
		cmdSymbol.SetBounds(picContainer.ClientRectangle.Width - cmdSymbol.Width, 0, 0, 0, BoundsSpecified.X Or BoundsSpecified.Y)
		txtSymbolName.SetBounds(cmdCalc.Width, picContainer.ClientRectangle.Top, picContainer.ClientRectangle.Width - (cmdCalc.Width + cmdSymbol.Width), picContainer.ClientRectangle.Height)

		Exit Sub

ErrorTrap:
		If Err.Number <> 0 Then
			Call AppError(DF_FncName, "picContainer_Resize", Err.Number, Err.Description, Err.Source)
		End If

	End Sub
#End Region

#Region "Symbol Definitionen"
	''' <summary>
	''' Marks the entry as invalid. When the control is enabled it reapplies the input-mode
	''' enabling, which re-enables the buttons and text box according to m_InputMode after a symbol
	''' had locked the linked controls.
	''' </summary>
	Private Sub txtSymbolName_ValidateNG()
		txtSymbolName.ForeColor = Color.Red
		If m_SymbolTextEnabled Then
			Call InitControl_InputMode()
		End If
	End Sub

	''' <summary>
	''' Marks the entry as valid and sets m_SymbolStatus. The linked type and count controls are
	''' enabled or disabled by bEnabel only when the control is enabled; the empty branch leaves
	''' them unchanged when it is disabled.
	''' </summary>
	Private Sub txtSymbolName_ValidateOK(ByRef bEnabel As Boolean)
		txtSymbolName.ForeColor = Color.Black
		m_SymbolStatus = True
		If Not SymbolTextEnabled Then
		Else
			If Not DataTypeTextControl Is Nothing Then
				DataTypeTextControl.Enabled = bEnabel
			End If
			If Not NumericUpDownControl Is Nothing Then
				NumericUpDownControl.Enabled = bEnabel
			End If
		End If

	End Sub

	''' <summary>
	''' Looks the name up as a symbol of "Node.Machine" and returns 0 when accepted, 1 when the
	''' lookup finds nothing (any result of 0 or less), 2 when InpCheck rejects the symbol, and 3
	''' for a Nothing name. Only code 0 writes the symbol fields, and when the control is enabled it
	''' also writes the symbol's type and count into this control and the linked controls.
	''' </summary>
	Private Function SetSymbolInfo(ByRef sSymbolName As String, ByRef CompDataType As DataTypeTextBox.easyAppKind, ByRef CompDataCount As Integer) As Integer
		Dim lResultSymbolInfo As Integer
		Dim strSheetName As String = String.Empty
		Dim nodeAndMachineName As String = String.Empty
		Dim SymbolInfo(0) As clsSymbolInformation
		Dim lMin As Integer
		Dim lMax As Integer
		Dim ErrNumber As Integer = 0

		nodeAndMachineName = NodeName & "." & MachineName

		If IsNothing(sSymbolName) Then
			ErrNumber = 3
		Else
			'===========================================================================================================
			' Aenderung sMachineName aufgrund INI-Datei
			' Modulname:  GetSymbolInfo
			'===========================================================================================================
			lResultSymbolInfo = GetSymbolInfo(nodeAndMachineName, sSymbolName, SymbolInfo, strSheetName)
			If lResultSymbolInfo > 0 Then
				If Not InpCheck(sSymbolName, strSheetName, SymbolInfo(0), CompDataType, CompDataCount) Then
					ErrNumber = 2
				Else
					' InpCheck has already ensured that the name starts with the sheet name, so
					' removing the sheet length plus one leaves the path after the separator. For
					' example, "Sheet1.Motor.Speed" with sheet "Sheet1" gives 18 - 6 - 1 = 11
					' characters: "Motor.Speed".
					m_SymbolFullPath = VB.Right(sSymbolName, Len(sSymbolName) - Len(strSheetName) - 1)
					m_DevAddrType = DevType.symbol
					m_SymbolName = SymbolInfo(0).Name
					Description = SymbolInfo(0).Description
					m_DeviceAddress = SymbolInfo(0).DeviceAddress

					m_SheetName = strSheetName

					If SymbolTextEnabled Then
						m_DataType = SymbolInfo(0).AppKind

						' A symbol with DataCount 0 counts as a single element, the same way
						' InpCheck treats it.
						If SymbolInfo(0).DataCount = 0 Then
							m_DataCount = 1
						Else
							m_DataCount = SymbolInfo(0).DataCount
						End If
						GetDataTypeMinMax(m_DataType, lMin, lMax)

						If Not NumericUpDownControl Is Nothing Then
							NumericUpDownControl.Min = lMin
							' The up-down maximum is pinned to the symbol's own count rather than
							' the type's maximum, so the user cannot go above the symbol's size.
							' Callers hold m_bDataCount True around this call, so the resulting
							' value change is ignored.
							NumericUpDownControl.Max = DataCount
							NumericUpDownControl.Value = DataCount
						End If

						If Not DataTypeTextControl Is Nothing Then
							' Callers hold m_bDataType True, so the type-changed event from the
							' linked box does not revalidate.
							DataTypeTextControl.DataType = m_DataType
						End If
					End If

				End If
			ElseIf lResultSymbolInfo = -1 Then
				ErrNumber = 1
			Else
				ErrNumber = 1
			End If
		End If

		SetSymbolInfo = ErrNumber

	End Function

	''' <summary>
	''' Tries the text as a device address for the current data type. GetDevName must return 0, and
	''' the resolved name must not itself be a symbol (SetSymbolInfo must return 1); only then, and
	''' only outside symbol-only mode, is it accepted as a device. Returns 0 on acceptance, 1 on
	''' rejection and 3 for a Nothing name.
	''' </summary>
	Private Function SetDeviceInfo(ByRef sDevName As String) As Integer

		Dim lResultDevInfo As Integer
		Dim lResultSymbolInfo As Integer
		Dim lMin As Integer
		Dim lMax As Integer
		Dim ErrNumber As Integer
		Dim TempDevice As String = String.Empty
		Dim InitEasy As Boolean

		' Schritt 1: DevName testen
		'===========================================================================================================
		' Aenderung sMachineName aufgrund INI-Datei
		' Modulname:  GetDevName()
		'===========================================================================================================
		Dim Temp As String

		Temp = NodeName & "." & MachineName

		ErrNumber = 0
		If IsNothing(sDevName) Then
			ErrNumber = 3
		Else
			lResultDevInfo = GetDevName(Temp, sDevName, TempDevice, m_DataType)
			If lResultDevInfo = 0 Then

				Dim compType As DataTypeTextBox.easyAppKind = CType(-1, DataTypeTextBox.easyAppKind)
				Dim compCount As Integer = -1
				' Runs the resolved name through the symbol check without type or count
				' comparison. A result of 0 means the name is a symbol, so the device
				' interpretation is dropped and the symbol fields that were just set are cleared
				' again.
				lResultSymbolInfo = SetSymbolInfo(TempDevice, compType, compCount)

				If lResultSymbolInfo = 1 Then
					If m_InputMode <> InputModeType.Inp_Symbol Then
						' Device results clear all symbol fields and keep the resolved name in
						' both m_DevName and m_DeviceAddress; the up-down gets back the full range
						' of the current type.
						m_SymbolFullPath = ""
						m_DevAddrType = DevType.DevAddr
						m_SymbolName = ""
						m_DevName = TempDevice
						m_DeviceAddress = TempDevice
						m_SheetName = ""
						GetDataTypeMinMax(m_DataType, lMin, lMax)

						If Not NumericUpDownControl Is Nothing Then
							NumericUpDownControl.Min = lMin
							NumericUpDownControl.Max = lMax
						End If
					Else
                        ' Symbol-only mode refuses device addresses; InitSymbolInfo discards
                        ' whatever partial state the symbol check left behind.
                        InitEasy = False
                        InitSymbolInfo(InitEasy)
                        ErrNumber = 1
                    End If
				Else
                    InitEasy = False
                    InitSymbolInfo(InitEasy)
                    ErrNumber = 1
                End If
			Else
				ErrNumber = 1
			End If
		End If

		SetDeviceInfo = ErrNumber

	End Function

	''' <summary>
	''' Main validation path for every text change, whether typed by the user or set in code. It
	''' resets the result, normalises type and count, and then checks the text as a symbol and, on
	''' code 1, as a device. Empty text is marked red without raising InputSymbolError.
	''' </summary>
	Private Sub txtSymbolName_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles txtSymbolName.TextChanged

		Dim ErrNumber As Integer
		Dim strSymbolName As String
		Dim CompDataType As DataTypeTextBox.easyAppKind
		Dim CompDataCount As Integer
		Dim InitEasy As Boolean

		On Error GoTo ErrorTrap
		InitEasy = True
		InitSymbolInfo(InitEasy)
		' Normalises type and count before any lookup: a group or unknown type falls back to
		' easySignedWord, and the count is clamped to the range.
		InitDataTypeDataCount()

		If txtSymbolName.Text = "" Then
			Call txtSymbolName_ValidateNG()
		Else

			' Held True for the whole validation, because SetSymbolInfo and SetDeviceInfo write to
			' the linked controls.
			m_bDataCount = True
			m_bDataType = True

			strSymbolName = txtSymbolName.Text
			CompDataType = -1
			CompDataCount = -1
			ErrNumber = SetSymbolInfo(strSymbolName, CompDataType, CompDataCount)
			If ErrNumber = 1 Then
				strSymbolName = txtSymbolName.Text
				ErrNumber = SetDeviceInfo(strSymbolName)
				If ErrNumber = 1 Then
					Call txtSymbolName_ValidateNG()
					RaiseEvent InputSymbolError(Me, Nothing)
				ElseIf ErrNumber = 0 Then
					InitEasy = True
					Call txtSymbolName_ValidateOK(InitEasy)
					RaiseEvent AfterSymbolSelect(Me, Nothing)
				End If
			ElseIf ErrNumber = 2 Then
				Call txtSymbolName_ValidateNG()
				RaiseEvent InputSymbolError(Me, Nothing)
			ElseIf ErrNumber = 0 Then
				InitEasy = False
				Call txtSymbolName_ValidateOK(InitEasy)
				RaiseEvent AfterSymbolSelect(Me, Nothing)
			End If

			m_bDataCount = False
			m_bDataType = False

		End If

		Exit Sub

ErrorTrap:
		If Err.Number <> 0 Then
			If Err.Number <> vbObjectError Then
				Call AppError(DF_FncName, "txtSymbolName_Change", Err.Number, Err.Description, Err.Source)
			Else
				RaiseEvent OnError(Me, New OnErrorEventArgs(m_ErrSource, m_ErrNumber, m_ErrMessage))
			End If
			m_bDataCount = False
			m_bDataType = False
			Call txtSymbolName_ValidateNG()
			RaiseEvent InputSymbolError(Me, Nothing)
		End If

	End Sub

	''' <summary>
	''' Applies the control's selection rules to a symbol the lookup found. The name must start with
	''' its sheet name and must not equal it. When the control is enabled, device-only mode rejects
	''' every symbol; non -1 comparison values must match the symbol's type and count; CheckArray
	''' enforces GroupStyle and SymbolStyle; SelectFirstSymbol limits the depth; and the EnableGroup
	''' flags decide whether groups and group arrays may be chosen. A disabled control accepts any
	''' name that passes the sheet check.
	''' </summary>
	Private Function InpCheck(ByRef sSymbolName As String, ByRef sSheetName As String, ByRef cSymbolInfo As clsSymbolInformation, ByRef CompDataType As DataTypeTextBox.easyAppKind, ByRef CompDataCount As Integer) As Boolean

		Dim lRet As Boolean
		Dim sTempBuf() As String
		Dim lStrPos As Integer

		lRet = True

		If sSheetName = sSymbolName Then
			lRet = False
		Else

			lStrPos = InStr(1, sSymbolName, sSheetName)
			If lStrPos <> 1 Then
				lRet = False
			Else
				If Not SymbolTextEnabled Then
					lRet = True
				Else
					If m_InputMode = InputModeType.Inp_Device Then
						lRet = False
					Else
						If CompDataType <> -1 Then
							If CompDataType <> cSymbolInfo.AppKind Then
								lRet = False
								GoTo ExitSub
							End If
						End If

						If CompDataCount <> -1 Then
							' A stored count of 0 matches a requested count of 1, the same
							' normalisation SetSymbolInfo applies.
							If cSymbolInfo.DataCount = 0 Then
								If CompDataCount <> 1 Then
									lRet = False
									GoTo ExitSub
								End If
							Else
								If CompDataCount <> cSymbolInfo.DataCount Then
									lRet = False
									GoTo ExitSub
								End If
							End If
						End If

						' Schritt 2: String Separieren
						' 2a: Nach Array's suchen und überprüfen
						If m_GroupStyle = SymbolTreeBoxStyleType.ArrayStyle Then
							If CheckArray(sSymbolName, ".", "[", 0, 0) = 1 Then
								lRet = False
								GoTo ExitSub
							End If
						End If

						If m_SymbolStyle = SymbolTreeBoxStyleType.ArrayStyle Then
							If CheckArray(sSymbolName, ".", "[", 1, 0) = 1 Then
								lRet = False
								GoTo ExitSub
							End If
						End If

						'2b: Nach Element  überprüfen
						If m_GroupStyle = SymbolTreeBoxStyleType.ElementStyle Then
							If CheckArray(sSymbolName, ".", "[", 0, 1) = 1 Then
								lRet = False
								GoTo ExitSub
							End If
						End If

						' String symbols are exempt from the element-style check, so a string with
						' several characters does not need an index.
						If m_SymbolStyle = SymbolTreeBoxStyleType.ElementStyle And cSymbolInfo.AppKind <> DataTypeTextBox.easyAppKind.easyStr Then
							If CheckArray(sSymbolName, ".", "[", 1, 1) = 1 Then
								lRet = False
								GoTo ExitSub
							End If
						End If

						' 2c: String erst in "Sektionen" zerlegen
						If m_SelectFirstSymbol Then
							' Allows at most two dot-separated parts. For example, "Sheet1.Motor"
							' splits to an upper bound of 1 and passes, while "Sheet1.Motor.Speed"
							' has an upper bound of 2 and is rejected.
							sTempBuf = Split(sSymbolName, ".")
							If UBound(sTempBuf) > 1 Then
								lRet = False
								GoTo ExitSub
							End If
						End If

						'--- Wenn Group wahlfrei ist darf Symbolname = Array sein
						If m_EnableGroupArraySymbol = False Then
							If CheckGroup(sSymbolName, ".", 1) = 1 Then
								lRet = False
								GoTo ExitSub
							End If
						End If

						'--- Wenn Group wahlfrei ist darf Symbolename Group sein
						If m_EnableGroup = False Then
							If CheckGroup(sSymbolName, ".", 0) = 1 Then
								lRet = False
							End If
						End If
					End If
				End If
			End If
		End If
ExitSub:
		InpCheck = lRet

	End Function

	''' <summary>
	''' Returns 1 when the name hits a forbidden group and 0 otherwise; the return value is an
	''' untyped Object that callers compare with 1. Mode 0 looks up the whole name and returns 1
	''' when it is a group. Mode 1 looks up each growing prefix with its index removed and returns 1
	''' at the first group with more than one element.
	''' </summary>
	Private Function CheckGroup(ByRef sBuf As String, ByRef Delimiter As String, ByRef lMode As Integer)

		Dim i As Integer
		Dim lPos As Integer
		Dim sSheetName As String = String.Empty
		Dim SymbolInfo(0) As clsSymbolInformation
		Dim lResult As Integer

		CheckGroup = 0

		'--- Is Symbol a Group

		Dim Temp As String

		Temp = NodeName & "." & MachineName

		Select Case lMode
			Case 0 'Is symbol a group
				lResult = GetSymbolInfo(Temp, sBuf, SymbolInfo, sSheetName)
				If lResult > 0 Then
					If SymbolInfo(0).AppKind = DataTypeTextBox.easyAppKind.easygroup Then
						CheckGroup = 1
					End If
				End If

			Case 1 ' Is symbol[number] or symbol[number,number] a group

				' For "Sheet1.Grp[2].Val" the first step builds "Sheet1.Grp[2]", cuts it before
				' "[" at position 11 and looks up "Sheet1.Grp". The next step appends ".Val" and
				' looks up "Sheet1.Grp.Val". The sheet segment alone is never looked up.
				Dim sBufs As String() = Split(sBuf, Delimiter)
				Dim s As String = sBufs(0)
				For i = 1 To UBound(sBufs)
					s = s + Delimiter + sBufs(i)
					lPos = InStr(1, s, "[")
					If lPos = 0 Then
						lPos = Len(s)
					Else
						lPos = lPos - 1
					End If
					s = Mid(s, 1, lPos)
					SymbolInfo = Nothing
					lResult = GetSymbolInfo(Temp, s, SymbolInfo, sSheetName)
					If lResult > 0 Then
						If SymbolInfo(0).AppKind = DataTypeTextBox.easyAppKind.easygroup Then
							If SymbolInfo(0).DataCount > 1 Then
								CheckGroup = 1
								Exit For
							End If
						End If
					End If
					SymbolInfo = Nothing
				Next i
				SymbolInfo = Nothing
		End Select

	End Function

	''' <summary>
	''' Walks the dotted name segment by segment, starting after the sheet. It strips any "[..."
	''' from each segment, looks up the growing prefix, and returns 1 at the first offending
	''' segment, 0 otherwise. lMode 0 checks group segments and lMode 1 checks non-group segments.
	''' lCheckMode 0 rejects a checked segment that carries an index; lCheckMode 1 rejects a checked
	''' segment with more than one element that carries none.
	''' </summary>
	Private Function CheckArray(ByRef sBuf As String, ByRef Delimiter As String, ByRef sCheck As String, ByRef lMode As Integer, ByRef lCheckMode As Integer) As Integer

		Dim ResultSymbolInfo As Integer
		Dim sTempBuf() As String
		Dim bufSymbolName As String
		Dim lPos As Integer
		Dim SymbolInfo(0) As clsSymbolInformation
		Dim sSheetName As String = String.Empty
		Dim sMachineName As String

		CheckArray = 0
		sTempBuf = Split(sBuf, Delimiter)

		sMachineName = NodeName & "." & MachineName

		bufSymbolName = sTempBuf(0)

		Dim iNumber As Integer
		Dim i_1 As Integer
		Dim Temp As String

		For i_1 = 1 To UBound(sTempBuf)
			iNumber = 0
			lPos = InStr(1, sTempBuf(i_1), sCheck)
			If lPos = 0 Then
				lPos = Len(sTempBuf(i_1))
			Else
				lPos = lPos - 1
			End If
			Temp = Mid(sTempBuf(i_1), 1, lPos)

			' The prefix grows from stripped segments, so later lookups never contain indexes. For
			' example, "Sheet1.Grp[2].Val" looks up "Sheet1.Grp" and then "Sheet1.Grp.Val".
			bufSymbolName = bufSymbolName + Delimiter + Temp

			ResultSymbolInfo = GetSymbolInfo(sMachineName, bufSymbolName, SymbolInfo, sSheetName)

			If ResultSymbolInfo > 0 Then
				If SymbolInfo(0).AppKind = DataTypeTextBox.easyAppKind.easygroup Then
					If lMode = 0 Then
						If lCheckMode = 0 Then
							iNumber = 1
						Else
							iNumber = 2
						End If
					End If
				Else
					If lMode = 1 Then
						If lCheckMode = 0 Then
							iNumber = 1
						Else
							iNumber = 2
						End If
					End If
				End If


				' Trace for "Sheet1.Grp[2].Val" with lMode 0 and lCheckMode 0, where "Grp" is a
				' group: the segment "Grp[2]" gets iNumber 1 and contains "[", so the result is 1
				' and an array-style group rejects the indexed access.
				Select Case iNumber
					Case 1
						If InStr(1, sTempBuf(i_1), sCheck) > 0 Then
							CheckArray = 1
							Exit For
						End If
					Case 2
						If SymbolInfo(0).DataCount > 1 Then
							If InStr(1, sTempBuf(i_1), sCheck) = 0 Then
								CheckArray = 1
								Exit For
							End If
						End If
				End Select

			End If

		Next

	End Function

	Private Sub txtSymbolName_KeyDown(eventSender As Object, eventArgs As KeyEventArgs) Handles txtSymbolName.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000

	End Sub

	''' <summary>
	''' Public helper that copies a pending resolved device name into the text box and then clears
	''' it. The text assignment runs the TextChanged validation, which may set m_DevName again, so
	''' the final line leaves it Nothing in either case.
	''' </summary>
	Public Sub SetTextDevName()

		On Error GoTo ErrorTrap
		If Not IsNothing(m_DevName) Then
			bKeyInput = False
			txtSymbolName.Text = m_DevName
			m_DevName = Nothing
		End If

		Exit Sub

ErrorTrap:
		If Err.Number <> 0 Then
			Call AppError(DF_FncName, "SetTextDevName", Err.Number, Err.Description, Err.Source)
		End If

	End Sub
#End Region

#Region "Init Functions"
	''' <summary>
	''' Resets everything a previous validation produced (type of match, symbol, device,
	''' description, sheet and path) so that each check starts from "nothing resolved".
	''' m_SymbolStatus stays False until txtSymbolName_ValidateOK runs.
	''' </summary>
	Private Sub InitSymbolInfo(ByRef bInitEasy As Boolean)
		Dim ErrNumber As Integer = 0
		DevAddrType = DevType.non
		SymbolName = Nothing
		DeviceAddress = Nothing
		m_SymbolStatus = False
		m_DevName = Nothing
		Description = Nothing
		m_SheetName = m_def_SheetName
		m_SymbolFullPath = m_def_SymbolFullPath

		If ErrNumber <> 0 Then
			Call NPXError(ErrNumber)
			Err.Raise(vbObjectError)
		End If

	End Sub

	''' <summary>
	''' Ensures m_DataType has a real range. A non-zero result from GetDataTypeMinMax (easygroup or
	''' an unknown type) switches to easySignedWord and tells the linked type box. The count is then
	''' clamped. For example, easygroup with a count of 5000 becomes easySignedWord with 1 to 1020,
	''' so the count becomes 1020.
	''' </summary>
	Private Sub InitDataTypeDataCount()

		Dim lMin As Integer
		Dim lMax As Integer
		Dim lTemp As Integer

		lTemp = GetDataTypeMinMax(m_DataType, lMin, lMax)

		If lTemp <> 0 Then
			m_DataType = DataTypeTextBox.easyAppKind.easySignedWord
			If Not DataTypeTextControl Is Nothing Then
				DataTypeTextControl.SetDataType(m_DataType)
			End If
			lTemp = GetDataTypeMinMax(m_DataType, lMin, lMax)
		End If

		If DataCount > lMax Then m_DataCount = lMax
		If DataCount < lMin Then m_DataCount = lMin

		If Not NumericUpDownControl Is Nothing Then
			NumericUpDownControl.Min = lMin
			NumericUpDownControl.Max = lMax

			m_bDataCount = True
			NumericUpDownControl.SetValue(m_DataCount)
			m_bDataCount = False
		End If

	End Sub
#End Region

#Region "UserControl Details"
	''' <summary>
	''' In run mode, passes the text box's window handle to EndSubClass_txtSymbolName, matching
	''' BeginSubClass_txtSymbolName in UserControl_Show; the handle is kept in the ErrNumber local.
	''' </summary>
	Private Sub UserControl_Hide()

		Dim ErrNumber As Integer

		If Not Me.DesignMode Then
			On Error GoTo ErrorTrap

			ErrNumber = txtSymbolName.Handle.ToInt32()

			'Unsubklassierung erforderlich, da dies durch Fehler im
			'System eine Absturzgefährdung des Systems darstellt
			'(Client-Server Programm im LAN-Verkehr)

			EndSubClass_txtSymbolName(ErrNumber)
		End If

		Exit Sub
ErrorTrap:
		If Err.Number <> 0 Then
			Call AppError(DF_FncName, "UserControl_Hide", Err.Number, Err.Description, Err.Source)
		End If

	End Sub

	''' <summary>
	''' Stretches the container to the whole client area on both Resize and Layout;
	''' picContainer_Resize then places the buttons and the text box.
	''' </summary>
	Private Sub SymbolTreeBox_Resize(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Resize, MyBase.Layout

		On Error GoTo ErrorTrap
		picContainer.SetBounds(0, 0, Me.ClientRectangle.Width, Me.ClientRectangle.Height)

		Exit Sub

ErrorTrap:
		If Err.Number <> 0 Then
			Call AppError(DF_FncName, "UserControl_Resize", Err.Number, Err.Description, Err.Source)
		End If

	End Sub

	''' <summary>
	''' Opens a new symbol tree dialog. It first loads the sheets of the current machine, positions
	''' the dialog under the control inside the primary screen, and passes the modal mode, both
	''' style settings and the current symbol path. The choice comes back asynchronously through
	''' m_oSymbolDlg_Closed_Renamed.
	''' </summary>
	Private Sub cmdSymbol_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdSymbol.Click

		Dim WindowRect As RECT
		Dim FormWidth As Integer
		Dim FormHeight As Integer
		Dim FormLeft As Single
		Dim FormTop As Single
		Dim SymbolPath As String

		Dim oDlgModalMode As clsDlgModalMode
		Dim oSymbolMode As clsSymbolTreeBoxStyleType
		Dim oDataMode As clsSymbolTreeBoxStyleType

		On Error GoTo ErrorTrap

		Me.Cursor = Cursors.WaitCursor

		m_SheetInfos = Nothing
		' GetSheetInfos also sets m_SheetCount, which the dialog receives together with the array.
		m_SheetInfos = VB6.CopyArray(GetSheetInfos())

		m_oSymbolDlg = New frmSymbol

		m_oSymbolDlg.NodeName = Me.NodeName
		m_oSymbolDlg.MachineName = Me.MachineName

		'--- Teste ob Symbolname vorhanden
		If Not (SymbolName Is Nothing) Then
			m_oSymbolDlg.SymbolName = SymbolName
		End If

		' Dialogfensterpositionierung ??? ==> See GetClientRect, GetWindowRect, ClientToScreen
		If GetWindowRect(Me.Handle.ToInt32(), WindowRect) Then
			FormLeft = WindowRect.left_Renamed
			FormTop = WindowRect.top + Me.Height

			' The first opening uses the text box width plus 100 and a height of 167; later
			' openings reuse the size the user left the dialog at.
			If m_SymbolForm_Width = 0 Then
				FormWidth = txtSymbolName.Width + 100
			Else
				FormWidth = m_SymbolForm_Width
			End If

			If m_SymbolForm_Height = 0 Then
				FormHeight = 167
			Else
				FormHeight = m_SymbolForm_Height
			End If
			' A dialog that would run past the right edge of the screen is right-aligned with the
			' control's right edge, and one that would run past the bottom opens above the
			' control. For example, on a 1920-pixel screen, left 1800 with width 300 gives 2100,
			' so the dialog moves to Right - 300. Negative coordinates are clamped to 0
			' afterwards.
			If FormLeft + FormWidth > Screen.PrimaryScreen.Bounds.Width Then
				FormLeft = WindowRect.Right_Renamed - FormWidth
			End If
			If FormLeft < 0 Then
				FormLeft = 0
			End If
			If FormTop + FormHeight > Screen.PrimaryScreen.Bounds.Height Then
				FormTop = WindowRect.top - FormHeight
			End If
			If FormTop < 0 Then
				FormTop = 0
			End If
			m_oSymbolDlg.SetBounds(FormLeft, FormTop, FormWidth, FormHeight)
		End If
		Me.Focus()

		oDlgModalMode = New clsDlgModalMode()
		oDlgModalMode.DlgModal = Me.DlgModal
		SymbolPath = ""

		' Only a text that resolved as a symbol is passed as "Node.Machine.text" for preselection;
		' device addresses and invalid text start the dialog with no selection.
		If Me.DevAddrType = DevType.symbol Then
			SymbolPath = Me.NodeName & "." & Me.MachineName & "." & txtSymbolName.Text
		End If

		oSymbolMode = New clsSymbolTreeBoxStyleType()
		oSymbolMode.StyleType = Me.SymbolStyle
		oDataMode = New clsSymbolTreeBoxStyleType()
		oDataMode.StyleType = Me.GroupStyle

		Call m_oSymbolDlg.ShowDialog_Renamed(Me, m_SheetInfos, m_SheetCount, SymbolPath, oDlgModalMode, oSymbolMode, oDataMode)

		oDlgModalMode = Nothing
		oSymbolMode = Nothing
		oDataMode = Nothing


		Me.Cursor = Cursors.Default

		Exit Sub

ErrorTrap:
		' Whatever went wrong, the wait cursor is restored on this path as well.
		If Err.Number <> vbObjectError Then
			Call AppError(DF_FncName, "cmdSymbol_Click", Err.Number, Err.Description, Err.Source)
		Else
			RaiseEvent OnError(Me, New OnErrorEventArgs(m_ErrSource, m_ErrNumber, m_ErrMessage))
		End If

		oDlgModalMode = Nothing
		oSymbolMode = Nothing
		oDataMode = Nothing

		Me.Cursor = Cursors.Default
	End Sub


#End Region

#Region "Funktionen zur Kopplung mit EasyAPI"

#Region "Infos aufs Symbol der Anlage"
	''' <summary>
	''' Builds the sheet list for the current node and machine. It asks for the number of sheets,
	''' allocates an unmanaged buffer of that many structures, lets NPX_GetSymbolSheetInfo fill it,
	''' and copies the entries back with PtrToStructure. Each of the first countCopy entries becomes
	''' a clsSheetInformation whose Parent is the machine. Failures are stored through NPXError and
	''' raised as vbObjectError.
	''' </summary>
	Private Function GetSheetInfos() As clsSheetInformation()

		Dim lResult As Integer
		Dim SheetInfos() As NPX_SymbolSheetInformation
		Dim tempPointer As System.IntPtr
		Dim oSheets(-1 + 1) As clsSheetInformation
		Dim oTempSheets() As clsSheetInformation
		Dim lTypeOfTargetSheet As E_eTypeOfTargetSheet
		Dim lSheetID As Integer
        Dim countSymbolSheet As Integer
        Dim countCopy As Integer

        ' When the machine is not found or has no sheets, the caller receives this single-element
        ' array whose element is Nothing.
        GetSheetInfos = New clsSheetInformation(0) {}

        lTypeOfTargetSheet = E_eTypeOfTargetSheet.E_eTypeOfTargetSheet_LocalOrGlobal

        Dim lpSymbolSheetInfos As System.IntPtr
        Dim lByteSize As Integer
        Dim NodeObject As clsNodeInformation
        Dim MachineObject As clsMachineInformation

        NodeObject = GetNodeInfo(NodeName)

        MachineObject = GetMachineInfo(NodeObject, MachineName)

        m_SheetCount = 0

        If MachineObject Is Nothing = False Then
            ' Links the machine to its node so that each sheet's Parent chain reaches the node.
            MachineObject.Parent = NodeObject

            countSymbolSheet = GetCountOfSymbolSheet(lTypeOfTargetSheet)
            m_SheetCount = countSymbolSheet
            If countSymbolSheet > 0 Then

                ' Allocate array of structures (on managed heap).
                ReDim SheetInfos(countSymbolSheet - 1)
                For lSheetID = 0 To countSymbolSheet - 1
                    SheetInfos(lSheetID) = New NPX_SymbolSheetInformation
                    SheetInfos(lSheetID).Initialize()
                Next
                ' Allocate array of structures (on unmanaged heap).
                lByteSize = System.Runtime.InteropServices.Marshal.SizeOf(SheetInfos(0)) * countSymbolSheet
                lpSymbolSheetInfos = System.Runtime.InteropServices.Marshal.AllocHGlobal(lByteSize)


                ' Usage with System.Runtime.InteropServices.Marshal class.
                '===========================================================================================================
                ' Aenderung sMachineName aufgrund INI-Datei
                ' Modulname:  NPX_GetSymbolSheetInfo()
                '===========================================================================================================
                Dim lpNode As System.IntPtr
                lpNode = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(Me.NodeName)
                lResult = NPX_GetSymbolSheetInfo(lpNode, MachineName, lTypeOfTargetSheet, 0, countSymbolSheet, lpSymbolSheetInfos, countCopy)
                System.Runtime.InteropServices.Marshal.FreeHGlobal(lpNode)

                ' Copy as much managed memory as the unmanaged marshal buffer can store.

                Dim tarray(lByteSize - 1) As Byte

                System.Runtime.InteropServices.Marshal.Copy(lpSymbolSheetInfos, tarray, 0, lByteSize)

                'Copy the unmanaged memory to the managed memory for both Bitcontainer and NameKind struct.
                For lSheetID = 0 To countSymbolSheet - 1
                    If lSheetID = 0 Then
                        SheetInfos(lSheetID) = System.Runtime.InteropServices.Marshal.PtrToStructure(lpSymbolSheetInfos, GetType(NPX_SymbolSheetInformation))
                    Else
                        If tempPointer <> CType(0, System.IntPtr) Then
                            tempPointer = CType(tempPointer.ToInt64() + System.Runtime.InteropServices.Marshal.SizeOf(SheetInfos(lSheetID)), System.IntPtr)
                            SheetInfos(lSheetID) = System.Runtime.InteropServices.Marshal.PtrToStructure(tempPointer, GetType(NPX_SymbolSheetInformation))
                        Else
                            tempPointer = CType(lpSymbolSheetInfos.ToInt64() + System.Runtime.InteropServices.Marshal.SizeOf(SheetInfos(lSheetID)), System.IntPtr)
                            SheetInfos(lSheetID) = System.Runtime.InteropServices.Marshal.PtrToStructure(tempPointer, GetType(NPX_SymbolSheetInformation))
                        End If
                    End If

                Next

                ' Only the countCopy entries reported as copied are converted, which can be fewer
                ' than the count allocated.
                If lResult = 0 Then
                    If countCopy > 0 Then
                        ReDim oSheets(countCopy - 1)
                        For lSheetID = 0 To countCopy - 1
                            oSheets(lSheetID) = New clsSheetInformation()
                            oSheets(lSheetID).Parent = MachineObject
                            oSheets(lSheetID).Name = GetStringtoBytes(SheetInfos(lSheetID).m_staSymbolSheetName)
                            oSheets(lSheetID).Kind = SheetInfos(lSheetID).m_bSheetKind
                        Next
                    End If

                    GetSheetInfos = VB6.CopyArray(oSheets)
                Else
                    ' The buffer is freed before the raise, because Err.Raise leaves the function
                    ' before the final FreeHGlobal.
                    ReDim oTempSheets(0)
                    GetSheetInfos = VB6.CopyArray(oTempSheets)
                    NPXError(lResult)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(lpSymbolSheetInfos)
                    ' Terminierung
                    Call Err.Raise(vbObjectError)
                End If
            ElseIf countSymbolSheet = -1 Then
                ReDim oTempSheets(0)
                GetSheetInfos = VB6.CopyArray(oTempSheets)
                ' Terminierung
                Call Err.Raise(vbObjectError)
            End If

        End If

        NodeObject = Nothing
        MachineObject = Nothing

        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpSymbolSheetInfos)

    End Function

    ''' <summary>
    ''' Returns the number of symbol sheets of the given target type, or -1 after storing the error
    ''' through NPXError.
    ''' </summary>
    Private Function GetCountOfSymbolSheet(ByVal eTypeOfTargetSheet As E_eTypeOfTargetSheet) As Integer

		Dim count As Integer
		Dim lErr As Integer

        '===========================================================================================================
        ' Aenderung sMachineName aufgrund INI-Datei
        ' Modulname:  NPX_GetCountOfSymbolSheet
        '===========================================================================================================

        Dim lpNode As System.IntPtr
        lpNode = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(Me.NodeName)
        lErr = NPX_GetCountOfSymbolSheet(lpNode, MachineName, eTypeOfTargetSheet, count)
        System.Runtime.InteropServices.Marshal.FreeHGlobal(lpNode)

        If lErr = 0 Then
            GetCountOfSymbolSheet = count
        Else
            GetCountOfSymbolSheet = -1
            NPXError(lErr)
        End If

    End Function

#End Region

	''' <summary>
	''' Gives the allowed data count range for a type and returns 0, or returns -1 when the type has
	''' no count test. Every known type starts at 1. Word and byte types allow 255 × 2^2 = 1020,
	''' double-word, float and time types 510, and real, string, bit and date-and-time 255. A group
	''' allows 2048 × 2 = 4096 but still returns -1, and an unknown type gives 0 to 1.
	''' </summary>
	Private Function GetDataTypeMinMax(ByRef AppKind As DataTypeTextBox.easyAppKind, ByRef lMin As Integer, ByRef lMax As Integer) As Integer
		GetDataTypeMinMax = 0

		Select Case AppKind
			Case DataTypeTextBox.easyAppKind.easyBit
				lMin = 1
				' The ^ operator yields a Double, so these products are converted back to Integer
				' on assignment; the results are exact whole numbers.
				lMax = lMin * 255
			Case DataTypeTextBox.easyAppKind.easySignedWord
				lMin = 1
				lMax = lMin * (255 * 2 ^ 2)
			Case DataTypeTextBox.easyAppKind.easyUnsignedWord
				lMin = 1
				lMax = lMin * 255 * 2 ^ 2
			Case DataTypeTextBox.easyAppKind.easyHexWord
				lMin = 1
				lMax = lMin * 255 * 2 ^ 2
			Case DataTypeTextBox.easyAppKind.easyBCDWord
				lMin = 1
				lMax = lMin * 255 * 2 ^ 2
			Case DataTypeTextBox.easyAppKind.easySignedDWord
				lMin = 1
				lMax = lMin * 255 * 2 ^ 1
			Case DataTypeTextBox.easyAppKind.easyUnsignedDWord
				lMin = 1
				lMax = lMin * 255 * 2 ^ 1
			Case DataTypeTextBox.easyAppKind.easyHexDWord
				lMin = 1
				lMax = lMin * 255 * 2 ^ 1
			Case DataTypeTextBox.easyAppKind.easyBCDDWord
				lMin = 1
				lMax = lMin * 255 * 2 ^ 1
			Case DataTypeTextBox.easyAppKind.easyFloat
				lMin = 1
				lMax = lMin * 255 * 2 ^ 1
			Case DataTypeTextBox.easyAppKind.easyReal
				lMin = 1
				lMax = lMin * 255 * 2 ^ 0
			Case DataTypeTextBox.easyAppKind.easyStr
				lMin = 1
				lMax = lMin * 255 * 2 ^ 0
			Case DataTypeTextBox.easyAppKind.easygroup
				GetDataTypeMinMax = -1 ' Kein MinMax-Test
				lMin = 1
				lMax = (1024 * 2) * 2 ^ 1
			Case DataTypeTextBox.easyAppKind.easySignedByte
				lMin = 1
				lMax = lMin * 255 * 2 ^ 2
			Case DataTypeTextBox.easyAppKind.easyUnsignedByte
				lMin = 1
				lMax = lMin * 255 * 2 ^ 2
			Case DataTypeTextBox.easyAppKind.easyHexByte
				lMin = 1
				lMax = lMin * 255 * 2 ^ 2
			Case DataTypeTextBox.easyAppKind.easyBCDByte
				lMin = 1
				lMax = lMin * 255 * 2 ^ 2
			Case DataTypeTextBox.easyAppKind.easyTIME
				lMin = 1
				lMax = lMin * 255 * 2 ^ 1
			Case DataTypeTextBox.easyAppKind.easyTIME_OF_DAY
				lMin = 1
				lMax = lMin * 255 * 2 ^ 1
			Case DataTypeTextBox.easyAppKind.easyDATE
				lMin = 1
				lMax = lMin * 255 * 2 ^ 1
			Case DataTypeTextBox.easyAppKind.easyDATE_AND_TIME
				lMin = 1
				lMax = lMin * 255 * 2 ^ 0
			Case Else
				GetDataTypeMinMax = -1
				lMin = 0
				lMax = 1
		End Select

	End Function

	''' <summary>
	''' Pushes a type to the linked type box and re-clamps m_DataCount to that type's range. It does
	''' not change m_DataType itself, so callers set the field first. The up-down update is guarded
	''' so it does not revalidate.
	''' </summary>
	Private Sub SetDataType(ByRef New_DataType As DataTypeTextBox.easyAppKind)
		Dim lMin As Integer
		Dim lMax As Integer

		If Not DataTypeTextControl Is Nothing Then
			DataTypeTextControl.SetDataType(New_DataType)
		End If

		Call GetDataTypeMinMax(New_DataType, lMin, lMax)

		' DataCount anpassen
		If m_DataCount > lMax Then m_DataCount = lMax
		If m_DataCount < lMin Then m_DataCount = lMin

		If Not NumericUpDownControl Is Nothing Then
			NumericUpDownControl.Min = lMin
			NumericUpDownControl.Max = lMax

			m_bDataCount = True
			NumericUpDownControl.SetValue(m_DataCount)
			m_bDataCount = False
		End If

	End Sub
#End Region

#Region "Add changes by Win-7 64bit"

	''' <summary>
	''' Default state of a new instance: no node, machine or symbol, signed-word type with a count
	''' of 1, both input kinds allowed, and the control enabled.
	''' </summary>
	Private Sub UserControl_InitProperties()
		m_sNodeName = m_def_NodeName
		m_sMachineName = m_def_MachineName
		m_DlgModal = DataTypeTextBox.DlgModalType.DlgModalMode
		m_SymbolName = m_def_SymbolName
		m_TargetSheet = m_def_TargetSheet
		m_SelectFirstSymbol = m_def_SelectFirstSymbol
		m_EnableGroup = m_def_EnableGroup
		m_EnableGroupArraySymbol = m_def_EnableGroupArraySymbol
		m_DataType = DataTypeTextBox.easyAppKind.easySignedWord
		m_DataCount = 1
		m_InputMode = InputModeType.Inp_Both
		m_SymbolTextEnabled = True
		m_bDataType = False
	End Sub

	''' <summary>
	''' Restores the persisted settings from a late-bound property bag, with the same defaults
	''' WriteProperties uses. SymbolTextEnabled and InputMode go through their setters, so the
	''' enabling is reapplied. The resolution state is cleared because it is never persisted.
	''' </summary>
	Private Sub UserControl_ReadProperties(ByRef PropBag As Object)
		On Error GoTo ErrorTrap

		m_NumericUpDownControl = PropBag.ReadProperty("NumericUpDownControl", Nothing)
		m_DataTypeTextControl = PropBag.ReadProperty("DataTypeTextControl", Nothing)
		m_MachineListControl = PropBag.ReadProperty("MachineListControl", Nothing)

		m_sNodeName = PropBag.ReadProperty("NodeName", m_def_NodeName)
		m_sMachineName = PropBag.ReadProperty("MachineName", m_def_MachineName)
		m_DlgModal = PropBag.ReadProperty("DlgModal", DataTypeTextBox.DlgModalType.DlgModalMode)
		m_TargetSheet = PropBag.ReadProperty("TargetSheet", m_def_TargetSheet)
		m_GroupStyle = PropBag.ReadProperty("GroupStyle", SymbolTreeBoxStyleType.ElementStyle)
		m_SymbolStyle = PropBag.ReadProperty("SymbolStyle", SymbolTreeBoxStyleType.ElementStyle)
		m_SelectFirstSymbol = PropBag.ReadProperty("SelectFirstSymbol", m_def_SelectFirstSymbol)
		m_EnableGroup = PropBag.ReadProperty("EnableGroup", m_def_EnableGroup)
		m_EnableGroupArraySymbol = PropBag.ReadProperty("EnableGroupArraySymbol", m_def_EnableGroupArraySymbol)

		m_DataCount = PropBag.ReadProperty("DataCount", 1)
		m_DataType = PropBag.ReadProperty("DataType", DataTypeTextBox.easyAppKind.easySignedWord)
		' The enabled state is restored first, because the InputMode setter's
		' InitControl_InputMode does nothing while the control is disabled.
		SymbolTextEnabled = PropBag.ReadProperty("SymbolTextEnabled", True)
		InputMode = PropBag.ReadProperty("InputMode", InputModeType.Inp_Both)

		m_DevAddrType = DevType.non
		m_SymbolName = Nothing
		m_DeviceAddress = Nothing
		m_DevName = Nothing

		Exit Sub

ErrorTrap:
		If Err.Number <> 0 Then
			Call AppError(DF_FncName, "UserControl_ReadProperties", Err.Number, Err.Description, Err.Source)
		End If

	End Sub

	''' <summary>
	''' Names the control after DF_FncName and, outside the designer, starts subclassing the text
	''' box; UserControl_Hide ends it.
	''' </summary>
	Private Sub UserControl_Show()

		Me.Name = DF_FncName
		bKeyInput = True

		If Not Me.DesignMode Then
			On Error GoTo ErrorTrap

			BeginSubClass_txtSymbolName(txtSymbolName, Me)
		End If

		Exit Sub

ErrorTrap:
		If Err.Number <> 0 Then
			Call AppError(DF_FncName, "UserControl_Show", Err.Number, Err.Description, Err.Source)
		End If

	End Sub

	''' <summary>
	''' Saves the persisted settings; a value equal to its default argument is not written, and
	''' ReadProperties falls back to the same defaults.
	''' </summary>
	Private Sub UserControl_WriteProperties(ByRef PropBag As Object)

		On Error GoTo ErrorTrap

		PropBag.WriteProperty("NumericUpDownControl", m_NumericUpDownControl, Nothing)
		PropBag.WriteProperty("DataTypeTextControl", m_DataTypeTextControl, Nothing)
		PropBag.WriteProperty("MachineListControl", m_MachineListControl, Nothing)

		PropBag.WriteProperty("NodeName", m_sNodeName, m_def_NodeName)
		PropBag.WriteProperty("MachineName", m_sMachineName, m_def_MachineName)
		PropBag.WriteProperty("DlgModal", m_DlgModal, DataTypeTextBox.DlgModalType.DlgModalMode)
		PropBag.WriteProperty("DataCount", m_DataCount, 1)
		PropBag.WriteProperty("DataType", m_DataType, DataTypeTextBox.easyAppKind.easySignedWord)
		PropBag.WriteProperty("TargetSheet", m_TargetSheet, m_def_TargetSheet)
		PropBag.WriteProperty("GroupStyle", m_GroupStyle, SymbolTreeBoxStyleType.ElementStyle)
		PropBag.WriteProperty("SymbolStyle", m_SymbolStyle, SymbolTreeBoxStyleType.ElementStyle)
		PropBag.WriteProperty("EnableGroup", m_EnableGroup, m_def_EnableGroup)
		PropBag.WriteProperty("SelectFirstSymbol", m_SelectFirstSymbol, m_def_SelectFirstSymbol)
		PropBag.WriteProperty("EnableGroupArraySymbol", m_EnableGroupArraySymbol, m_def_EnableGroupArraySymbol)
		PropBag.WriteProperty("SymbolTextEnabled", Enabled, True)
		PropBag.WriteProperty("InputMode", m_InputMode, InputModeType.Inp_Both)

		Exit Sub

ErrorTrap:
		If Err.Number <> 0 Then
			Call AppError(DF_FncName, "UserControl_WriteProperties", Err.Number, Err.Description, Err.Source)
		End If

	End Sub
#End Region

#Region "Properties of the Control for the Client"

	''' <summary>
	''' Links an external up-down control for the data count. The setter immediately gives it the
	''' range of the current type and sets its value to the minimum under the m_bDataCount guard, so
	''' the assignment does not revalidate.
	''' </summary>
	Public Property NumericUpDownControl() As NumericUpDown
		Get
			On Error GoTo ErrorTrap
			NumericUpDownControl = m_NumericUpDownControl
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "NumericUpDownControl", Err.Number, Err.Description, Err.Source)
			End If
		End Get

		Set(ByVal Value As NumericUpDown)
			Dim lMin As Integer
			Dim lMax As Integer
			On Error GoTo ErrorTrap

			m_NumericUpDownControl = Value
			RaiseEvent NumericUpDownControlChange()

			GetDataTypeMinMax(m_DataType, lMin, lMax)
			m_bDataCount = True
			' Max is set before Min, and the value only after both, so the value lands inside the
			' new range.
			m_NumericUpDownControl.Max = lMax
			m_NumericUpDownControl.Min = lMin
			m_NumericUpDownControl.SetValue(lMin)
			m_bDataCount = False

			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "NumericUpDownControl", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property

	''' <summary>
	''' Links an external type box. The setter pushes the current type into it and, if an up-down is
	''' linked, resets that control to the type's range with its value at the minimum.
	''' </summary>
	Public Property DataTypeTextControl() As DataTypeTextBox
		Get
			On Error GoTo ErrorTrap
			DataTypeTextControl = m_DataTypeTextControl
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "DataTypeTextControl", Err.Number, Err.Description, Err.Source)
			End If
		End Get

		Set(ByVal Value As DataTypeTextBox)
			Dim lMin As Integer
			Dim lMax As Integer


			On Error GoTo ErrorTrap

			m_DataTypeTextControl = Value
			RaiseEvent DataTypeTextControlChange()

			m_DataTypeTextControl.SetDataType(m_DataType)
			If NumericUpDownControl Is Nothing Then Exit Property
			GetDataTypeMinMax(m_DataType, lMin, lMax)
			m_bDataCount = True
			NumericUpDownControl.Max = lMax
			NumericUpDownControl.Min = lMin
			NumericUpDownControl.SetValue(lMin)
			m_bDataCount = False

			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "DataTypeTextControl", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property

	''' <summary>
	''' Links the machine list whose clicks switch NodeName and MachineName.
	''' </summary>
	Public Property MachineListControl() As MachineListBox
		Get
			On Error GoTo ErrorTrap
			MachineListControl = m_MachineListControl
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "MachineListControl", Err.Number, Err.Description, Err.Source)
			End If
		End Get

		Set(ByVal Value As MachineListBox)
			On Error GoTo ErrorTrap
			m_MachineListControl = Value
			RaiseEvent MachineListControlChange()
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "MachineListControl", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property

	''' <summary>
	''' Setting the node or machine name only stores it and raises the change event; the current
	''' text is not revalidated until the next validation cycle.
	''' </summary>
	Public Property NodeName() As String
		Get
			NodeName = m_sNodeName
		End Get

		Set(ByVal Value As String)
			On Error GoTo ErrorTrap
			m_sNodeName = Value
			RaiseEvent NodeNameChange()
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "NodeName", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property

	Public Property MachineName() As String
		Get
			MachineName = m_sMachineName
		End Get

		Set(ByVal Value As String)
			On Error GoTo ErrorTrap
			m_sMachineName = Value
			RaiseEvent MachineNameChange()
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "MachineName", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property

	''' <summary>
	''' Readable by clients after a validation; InitSymbolInfo resets it through this setter.
	''' </summary>
	Public Property DevAddrType() As DevType
		Get
			DevAddrType = m_DevAddrType
		End Get

		Set(ByVal Value As DevType)
			m_DevAddrType = Value
		End Set
	End Property

	''' <summary>
	''' Setting a count clamps it to the current type through SetDataType, clears the result and
	''' revalidates the text, requiring any symbol to match both the current type and the requested
	''' count. For example, a request of 5 for a symbol stored with count 0 fails InpCheck (code 2),
	''' because 0 counts as 1. Empty text only stores the count.
	''' </summary>
	Public Property DataCount() As Integer
		Get
			DataCount = m_DataCount
		End Get

		Set(ByVal Value As Integer)
			Dim ErrNumber As Integer
			Dim strSymbolName As String
			Dim InitEasy As Boolean

			On Error GoTo ErrorTrap

			m_DataCount = Value
			RaiseEvent DataCountChange()

			Call SetDataType(m_DataType)
			InitEasy = True
			InitSymbolInfo(InitEasy)

			If txtSymbolName.Text = "" Then
				Exit Property
			End If

			m_bDataCount = True
			m_bDataType = True

			strSymbolName = txtSymbolName.Text
			' Value, not m_DataCount, is the comparison count, so a request outside the type's
			' range never matches a symbol even though the stored count was clamped.
			ErrNumber = SetSymbolInfo(strSymbolName, m_DataType, Value)

			If ErrNumber = 1 Then
				strSymbolName = txtSymbolName.Text
				ErrNumber = SetDeviceInfo(strSymbolName)
				If ErrNumber = 1 Then
					Call txtSymbolName_ValidateNG()
					RaiseEvent InputSymbolError(Me, Nothing)
				ElseIf ErrNumber = 0 Then
					InitEasy = True
					Call txtSymbolName_ValidateOK(InitEasy)
					RaiseEvent AfterSymbolSelect(Me, Nothing)
				End If
			ElseIf ErrNumber = 2 Then
				Call txtSymbolName_ValidateNG()
				RaiseEvent InputSymbolError(Me, Nothing)
			ElseIf ErrNumber = 0 Then
				InitEasy = False
				Call txtSymbolName_ValidateOK(InitEasy)
				RaiseEvent AfterSymbolSelect(Me, Nothing)
			End If

			m_bDataCount = False
			m_bDataType = False

			bKeyInput = False

			' After a successful device match the box shows the name GetDevName returned instead
			' of the typed text, and that assignment validates again.
			If m_SymbolStatus Then
				If m_DevAddrType = DevType.DevAddr Then
					If Not IsNothing(m_DevName) Then
						txtSymbolName.Text = m_DevName
					End If
				End If
			End If

			Exit Property

ErrorTrap:
			If Err.Number <> vbObjectError Then
				Call AppError(DF_FncName, "DataCount", Err.Number, Err.Description, Err.Source)
			Else
				RaiseEvent OnError(Me, New OnErrorEventArgs(m_ErrSource, m_ErrNumber, m_ErrMessage))
			End If
			m_bDataCount = False
			m_bDataType = False
			Call txtSymbolName_ValidateNG()
			RaiseEvent InputSymbolError(Me, Nothing)
		End Set
	End Property

	Public Property DeviceAddress() As String
		Get
			DeviceAddress = m_DeviceAddress
		End Get

		Set(ByVal Value As String)
			m_DeviceAddress = Value
		End Set
	End Property

	''' <summary>
	''' Holds the sheet part of the last accepted symbol, and is empty after a device match.
	''' </summary>
	Public ReadOnly Property SheetName() As String
		Get
			SheetName = m_SheetName
		End Get
	End Property

	''' <summary>
	''' Setting a type stores it, updates the linked controls, and revalidates the text, requiring
	''' any symbol to have exactly this type; the count is not compared. Empty text only stores the
	''' type.
	''' </summary>
	Public Property DataType() As DataTypeTextBox.easyAppKind
		Get
			DataType = m_DataType
		End Get

		Set(ByVal Value As DataTypeTextBox.easyAppKind)
			On Error GoTo ErrorTrap
			Dim ErrNumber As Integer
			Dim strSymbolName As String

			Dim InitEasy As Boolean


			m_DataType = Value
			RaiseEvent DataTypeChange()
			Call SetDataType(Value)
			InitEasy = True
			InitSymbolInfo(InitEasy)

			If txtSymbolName.Text = "" Then
				Exit Property
			End If

			ErrNumber = 0

			m_bDataCount = True
			m_bDataType = True

			strSymbolName = txtSymbolName.Text
			' The literal -1 passed to the ByRef count parameter turns off the count comparison
			' for this check.
			ErrNumber = SetSymbolInfo(strSymbolName, Value, -1)
			If ErrNumber = 1 Then
				strSymbolName = txtSymbolName.Text
				ErrNumber = SetDeviceInfo(strSymbolName)
				If ErrNumber = 1 Then
					Call txtSymbolName_ValidateNG()
					RaiseEvent InputSymbolError(Me, Nothing)
				ElseIf ErrNumber = 0 Then
					InitEasy = True
					Call txtSymbolName_ValidateOK(InitEasy)
					RaiseEvent AfterSymbolSelect(Me, Nothing)
				End If
			ElseIf ErrNumber = 2 Then
				Call txtSymbolName_ValidateNG()
				RaiseEvent InputSymbolError(Me, Nothing)
			ElseIf ErrNumber = 0 Then
				InitEasy = False
				Call txtSymbolName_ValidateOK(InitEasy)
				RaiseEvent AfterSymbolSelect(Me, Nothing)
			End If

			m_bDataCount = False
			m_bDataType = False
			bKeyInput = False
			If m_SymbolStatus Then
				If m_DevAddrType = DevType.DevAddr Then
					If Not IsNothing(m_DevName) Then
						txtSymbolName.Text = m_DevName
					End If
				End If
			End If

			Exit Property

ErrorTrap:
			If Err.Number <> vbObjectError Then
				Call AppError(DF_FncName, "DataType", Err.Number, Err.Description, Err.Source)
			Else
				RaiseEvent OnError(Me, New OnErrorEventArgs(m_ErrSource, m_ErrNumber, m_ErrMessage))
			End If
			m_bDataCount = False
			m_bDataType = False
			Call txtSymbolName_ValidateNG()
			RaiseEvent InputSymbolError(Me, Nothing)
		End Set
	End Property

	Public Property DlgModal() As DataTypeTextBox.DlgModalType
		Get
			DlgModal = m_DlgModal
		End Get

		Set(ByVal Value As DataTypeTextBox.DlgModalType)
			On Error GoTo ErrorTrap
			m_DlgModal = Value
			RaiseEvent DlgModalChange()
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "DlgModal", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property


	Public Property SymbolName() As String
		Get
			SymbolName = m_SymbolName
		End Get

		Set(ByVal Value As String)
			m_SymbolName = Value
		End Set
	End Property


	Public ReadOnly Property SymbolFullPath() As String
		Get
			SymbolFullPath = m_SymbolFullPath
		End Get
	End Property

	''' <summary>
	''' Stored, persisted and reported through TargetSheetChange; GetSheetInfos always asks for
	''' local or global sheets regardless of this value.
	''' </summary>
	Public Property TargetSheet() As String
		Get
			TargetSheet = m_TargetSheet
		End Get

		Set(ByVal Value As String)
			On Error GoTo ErrorTrap
			m_TargetSheet = Value
			RaiseEvent TargetSheetChange()
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "TargetSheet", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property

	''' <summary>
	''' Each style or rule setter re-runs the TextChanged validation, so the current text is judged
	''' against the new rule at once.
	''' </summary>
	Public Property GroupStyle() As SymbolTreeBoxStyleType
		Get
			GroupStyle = m_GroupStyle
		End Get

		Set(ByVal Value As SymbolTreeBoxStyleType)
			On Error GoTo ErrorTrap
			m_GroupStyle = Value
			RaiseEvent GroupStyleChange()
			bKeyInput = True
			txtSymbolName_TextChanged(txtSymbolName, New EventArgs())
			bKeyInput = False
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "GroupStyle", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property

	Public Property SymbolStyle() As SymbolTreeBoxStyleType
		Get
			SymbolStyle = m_SymbolStyle
		End Get

		Set(ByVal Value As SymbolTreeBoxStyleType)
			On Error GoTo ErrorTrap
			m_SymbolStyle = Value
			RaiseEvent SymbolStyleChange()
			bKeyInput = True
			txtSymbolName_TextChanged(txtSymbolName, New EventArgs())
			bKeyInput = False
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "SymbolStyle", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property

	Public Property EnableGroup() As Boolean
		Get
			EnableGroup = m_EnableGroup
		End Get

		Set(ByVal Value As Boolean)
			On Error GoTo ErrorTrap
			m_EnableGroup = Value
			RaiseEvent EnableGroupChange()
			bKeyInput = True
			txtSymbolName_TextChanged(txtSymbolName, New EventArgs())
			bKeyInput = False
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "EnableGroup", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property

	Public Property SelectFirstSymbol() As Boolean
		Get
			SelectFirstSymbol = m_SelectFirstSymbol
		End Get

		Set(ByVal Value As Boolean)
			On Error GoTo ErrorTrap
			m_SelectFirstSymbol = Value
			RaiseEvent SelectFirstSymbolChange()
			bKeyInput = True
			txtSymbolName_TextChanged(txtSymbolName, New EventArgs())
			bKeyInput = False
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "SelectFirstSymbol", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property

	Public Property EnableGroupArraySymbol() As Boolean
		Get
			EnableGroupArraySymbol = m_EnableGroupArraySymbol
		End Get

		Set(ByVal Value As Boolean)
			On Error GoTo ErrorTrap
			m_EnableGroupArraySymbol = Value
			RaiseEvent EnableGroupArraySymbolChange()
			bKeyInput = True
			txtSymbolName_TextChanged(txtSymbolName, New EventArgs())
			bKeyInput = False
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "EnableGroupArraySymbol", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property

	''' <summary>
	''' Sets the box text in code. The assignment runs the TextChanged validation, and the setter
	''' then repeats the symbol-then-device check on Value itself to decide which event it raises. A
	''' device match finally shows the resolved device name.
	''' </summary>
	Public Property SymbolText() As String
		Get
			SymbolText = txtSymbolName.Text
		End Get

		Set(ByVal Value As String)
			On Error GoTo ErrorTrap
			Dim ErrNumber As Integer
			Dim InitEasy As Boolean
			' The count is clamped to the current type before the text is checked.
			Call SetDataType(m_DataType)
			bKeyInput = False
			txtSymbolName.Text = Value

			InitEasy = True
			InitSymbolInfo(InitEasy)

			m_bDataCount = True
			m_bDataType = True

			ErrNumber = SetSymbolInfo(Value, -1, -1)
			If ErrNumber = 1 Then
				ErrNumber = SetDeviceInfo(Value)

				If ErrNumber = 1 Then
					Call txtSymbolName_ValidateNG()
					RaiseEvent InputSymbolError(Me, Nothing)
				ElseIf ErrNumber = 0 Then
					InitEasy = True
					Call txtSymbolName_ValidateOK(InitEasy)
					RaiseEvent AfterSymbolSelect(Me, Nothing)
				End If
			ElseIf ErrNumber = 2 Then
				Call txtSymbolName_ValidateNG()
				RaiseEvent InputSymbolError(Me, Nothing)
			ElseIf ErrNumber = 0 Then
				InitEasy = False
				Call txtSymbolName_ValidateOK(InitEasy)
				RaiseEvent AfterSymbolSelect(Me, Nothing)
			End If

			m_bDataCount = False
			m_bDataType = False
			bKeyInput = False

			If m_SymbolStatus Then
				If m_DevAddrType = DevType.DevAddr Then
					If Not IsNothing(m_DevName) Then
						txtSymbolName.Text = m_DevName
					End If
				End If
			End If

			Exit Property

ErrorTrap:
			If Err.Number <> vbObjectError Then
				Call AppError(DF_FncName, "SymbolText", Err.Number, Err.Description, Err.Source)
			Else
				RaiseEvent OnError(Me, New OnErrorEventArgs(m_ErrSource, m_ErrNumber, m_ErrMessage))
			End If
			m_bDataCount = False
			m_bDataType = False
			Call txtSymbolName_ValidateNG()
			RaiseEvent InputSymbolError(Me, Nothing)
		End Set
	End Property

	''' <summary>
	''' True once the last validation accepted the text; clients may also overwrite it, and the next
	''' validation resets it.
	''' </summary>
	Public Property SymbolCheckResult() As Boolean
		Get
			SymbolCheckResult = m_SymbolStatus
		End Get
		Set(ByVal value As Boolean)
			m_SymbolStatus = value
		End Set
	End Property


	Public Property SymbolTextEnabled() As Boolean
		Get
			' On Mono a modal dialog disables its owner form: while frmSymbol is up the entry still counts as enabled.
			SymbolTextEnabled = Enabled Or (m_oSymbolDlg IsNot Nothing AndAlso m_oSymbolDlg.Visible)
		End Get

		Set(ByVal Value As Boolean)
			' The flag and Enabled are set together. EnableControl then switches every child and
			' linked control, and enabling reapplies the input-mode rules, which can disable some
			' of them again.
			m_SymbolTextEnabled = Value
			Me.Enabled = Value
			RaiseEvent SymbolTextEnabledChange()
			On Error GoTo ErrorTrap
			EnableControl(Value)

			If Value Then
				Call InitControl_InputMode()
			End If
			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "SymbolTextEnabled", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property
#End Region

#Region "Persistent Control Properties"
	<System.Diagnostics.DebuggerNonUserCode()>
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub

	''' <summary>
	''' Setting the mode immediately re-enables or disables the buttons and linked controls through
	''' InitControl_InputMode; the current text is not revalidated.
	''' </summary>
	Public Property InputMode() As InputModeType
		Get
			InputMode = m_InputMode
		End Get

		Set(ByVal Value As InputModeType)
			On Error GoTo ErrorTrap
			m_InputMode = Value
			RaiseEvent InputModeChange()
			Call InitControl_InputMode()

			Exit Property

ErrorTrap:
			If Err.Number <> 0 Then
				Call AppError(DF_FncName, "InputMode", Err.Number, Err.Description, Err.Source)
			End If
		End Set
	End Property

	''' <summary>
	''' Filled from the matched symbol's description and cleared by InitSymbolInfo.
	''' </summary>
	Public Property Description() As String
		Get
			Description = m_Description
		End Get

		Set(ByVal Value As String)
			m_Description = Value
		End Set
	End Property


	''' <summary>
	''' Within this class it is only assigned: set True around programmatic text refreshes and False
	''' afterwards, or at the start of the validation paths.
	''' </summary>
	Friend Property bKeyInput() As Boolean
		Get
			bKeyInput = m_bKeyInput
		End Get

		Set(ByVal Value As Boolean)
			m_bKeyInput = Value
		End Set
	End Property
#End Region

#Region "EventHandles Handles und WithEvents Funktionen"
	''' <summary>
	''' Sets the same enabled state on the control's direct children and on both linked controls.
	''' </summary>
	Private Sub EnableControl(ByRef value As Boolean)
		For Each oControl As Control In Me.Controls
			oControl.Enabled = value
		Next oControl

		If Not DataTypeTextControl Is Nothing Then
			DataTypeTextControl.Enabled = value
		End If
		If Not NumericUpDownControl Is Nothing Then
			NumericUpDownControl.Enabled = value
		End If
	End Sub

	''' <summary>
	''' Applies m_InputMode while the control is enabled. Symbol-only mode turns off the calculator
	''' and both linked controls. Device-only mode turns off the symbol button and leaves the linked
	''' controls as they are. Any other value turns on the text box and both buttons. When the
	''' control is disabled, nothing is changed.
	''' </summary>
	Private Sub InitControl_InputMode()

		If Not m_SymbolTextEnabled Then
		Else
			Me.Enabled = True
			Select Case m_InputMode
				Case InputModeType.Inp_Symbol
					txtSymbolName.Enabled = True
					cmdSymbol.Enabled = True
					cmdCalc.Enabled = False
					If Not DataTypeTextControl Is Nothing Then
						DataTypeTextControl.Enabled = False
					End If

					If Not NumericUpDownControl Is Nothing Then
						NumericUpDownControl.Enabled = False
					End If

				Case InputModeType.Inp_Device
					txtSymbolName.Enabled = True
					cmdSymbol.Enabled = False
					cmdCalc.Enabled = True

				Case Else
					txtSymbolName.Enabled = True
					cmdSymbol.Enabled = True
					cmdCalc.Enabled = True

			End Select
		End If

	End Sub
#End Region

End Class
