' Declares the constants, enumerations, fixed-layout structures and Declare entry points through
' which the program calls the native ProEasy.DLL. The calls cover device and symbol reads and
' writes, project and node queries, backup data transfer, CSV packing and unpacking, time bars,
' polling caches and memory-card files. Callers choose codes from the constants and enums, pass
' them with strings, scalars or buffers to a Declare function, and receive an Integer result. Many
' entry points come as a plain form and as an M form whose extra first argument is an Integer
' hProServer. The structures serve the IntPtr and array overloads; each Initialize sizes its byte
' arrays to the counts given in MarshalAs.
Imports System.Runtime.InteropServices

''****************************************************************************************
''****************************************************************************************

Module modProEasyAPI


#Region "ProEasy Interface DLL API宣言"

   ''' <summary>
   ''' Data-kind codes for the wAppKind and owAppKind parameters. The values 0 to 12 run in sequence
   ''' and are not bits, so test them with = rather than And. They are typed Short, so they pass to
   ''' those Short parameters without conversion.
   ''' </summary>
   Public Const EASY_AppKind_NULL As Short = 0
   Public Const EASY_AppKind_Bit As Short = 1
   Public Const EASY_AppKind_SignedWord As Short = 2
   Public Const EASY_AppKind_UnsignedWord As Short = 3
   Public Const EASY_AppKind_HexWord As Short = 4
   Public Const EASY_AppKind_BCDWord As Short = 5
   Public Const EASY_AppKind_SignedDWord As Short = 6
   Public Const EASY_AppKind_UnsignedDWord As Short = 7
   Public Const EASY_AppKind_HexDWord As Short = 8
   Public Const EASY_AppKind_BCDDWord As Short = 9
   Public Const EASY_AppKind_Float As Short = 10
   Public Const EASY_AppKind_Real As Short = 11
   Public Const EASY_AppKind_Str As Short = 12
   ''' <summary>
   ''' These three are typed Integer rather than Short. 513 still fits a Short, but 32768 and 36864
   ''' exceed Short.MaxValue (32767). CShort on either of those overflows, so they cannot reach a
   ''' wAppKind As Short parameter as they stand.
   ''' </summary>
   Public Const EASY_AppKind_BOOL As Integer = 513
   Public Const EASY_AppKind_Group As Integer = 32768
   Public Const EASY_AppKind_SymbolSheet As Integer = 36864

   ''' <summary>
   ''' Codes for the iBackupDataType argument of the EasyBackupData functions. That parameter is
   ''' Integer, so both these Short values and the Integer value 32770 below widen into it without a
   ''' cast.
   ''' </summary>
   Public Const EASY_BackupDataType_FILING As Short = 1
   Public Const EASY_BackupDataType_LOG As Short = 2
   Public Const EASY_BackupDataType_TREND As Short = 3
   Public Const EASY_BackupDataType_SAMPLING As Short = 4
   Public Const EASY_BackupDataType_ALARMHISTRY As Short = 6
   Public Const EASY_BackupDataType_ALARMLOG As Short = 7
   Public Const EASY_BackupDataType_ALARMBLOCK1 As Short = 5
   Public Const EASY_BackupDataType_ALARMBLOCK2 As Short = 6
   Public Const EASY_BackupDataType_ALARMBLOCK3 As Short = 7
   Public Const EASY_BackupDataType_SAMPLING_With_Group As Integer = 32770
   ''' <summary>
   ''' Choices for iSaveMode: 0 and 1 are alternatives, not bits, so pass exactly one of them.
   ''' </summary>
   Public Const EASY_BackupDataType_SaveMode_Rewrite As Short = 0
   Public Const EASY_BackupDataType_SaveMode_Append As Short = 1

   ''' <summary>
   ''' Each level is a distinct power of two, so levels can be combined with Or and tested with And.
   ''' For example, SysError Or AppError = 2 Or 4 = 6, and 6 And 4 &lt;&gt; 0 shows that AppError is
   ''' set. The highest value, 128, still fits the Byte bLevel of EasyOutputLog, but these are
   ''' Integer constants, so under Option Strict they need CByte at that call.
   ''' </summary>
   Public Const EASY_LogLevel_SysMessage As Integer = 1
   Public Const EASY_LogLevel_SysError As Integer = 2
   Public Const EASY_LogLevel_AppError As Integer = 4
   Public Const EASY_LogLevel_AppStart As Integer = 8
   Public Const EASY_LogLevel_AppEnd As Integer = 16
   Public Const EASY_LogLevel_AppWarning As Integer = 32
   Public Const EASY_LogLevel_AppMessage1 As Integer = 64
   Public Const EASY_LogLevel_AppMessage2 As Integer = 128

   ''' <summary>
   ''' Each code is a single bit, from 1 up to 1048576 (2^20), so several can be Or-ed into one
   ''' Integer and picked apart with And. For example, 256 Or 512 = 768, and 768 And 512 = 512 shows
   ''' that CLOSE_DB is present. 32768 is not among them: START_SAMPLING is 16384 and TEST_POLLING
   ''' jumps to 65536.
   ''' </summary>
   Public Const PDB_CODE_START_POLLING_DB As Integer = 1
   Public Const PDB_CODE_STOP_POLLING_DB As Integer = 2
   Public Const PDB_CODE_SLIDER_MOVE As Integer = 16
   Public Const PDB_CODE_START_TIMEBAR_PLAY As Integer = 32
   Public Const PDB_CODE_STOP_TIMEBAR_PLAY As Integer = 64
   Public Const PDB_CODE_CHANGED_LINK_COUNT As Integer = 128
   Public Const PDB_CODE_OPEN_DB As Integer = 256
   Public Const PDB_CODE_CLOSE_DB As Integer = 512
   Public Const PDB_CODE_CHANGE_DB As Integer = 1024
   Public Const PDB_CODE_CHANGE_DB_ERROR As Integer = 2048
   Public Const PDB_CODE_CHECK_EXISTENCE As Integer = 4096
   Public Const PDB_CODE_SAMPLING_TIME_OVER_RUN As Integer = 8192
   Public Const PDB_CODE_START_SAMPLING As Integer = 16384
   Public Const PDB_CODE_TEST_POLLING As Integer = 65536
   Public Const PDB_CODE_ONE_TIME_POLLING As Integer = 131072
   Public Const PDB_CODE_GET_ONE_RECORD As Integer = 262144
   Public Const PDB_CODE_TIMEBAR_NOW_MODE As Integer = 524288
   Public Const PDB_CODE_REBUILT_DB_FILE As Integer = 1048576

   ''' <summary>
   ''' Three independent choices, each a pair whose first member is 0: POPUP or CHILD in bit 1, the
   ''' DB button in bit 2, the dialog in bit 4. A style is built by Or-ing only the non-zero
   ''' choices. For example, CHILD Or HIDE_DB_BUTTON = 1 Or 2 = 3, which leaves the dialog shown
   ''' because SHOW_DIALOG adds 0.
   ''' </summary>
   Public Const EASY_DS_POPUP As Integer = 0
   Public Const EASY_DS_CHILD As Integer = 1
   Public Const EASY_DS_SHOW_DB_BUTTON As Integer = 0
   Public Const EASY_DS_HIDE_DB_BUTTON As Integer = 2
   Public Const EASY_DS_SHOW_DIALOG As Integer = 0
   Public Const EASY_DS_HIDE_DIALOG As Integer = 4

   ''' <summary>
   ''' Polling states numbered 0 to 4 in sequence. A reported state holds exactly one of them, so
   ''' compare with = and never with And; Cancel (4) And Wait (1) gives 0.
   ''' </summary>
   Public Const PDB_PollingStatus_Stop As Short = 0
   Public Const PDB_PollingStatus_Wait As Short = 1
   Public Const PDB_PollingStatus_NowSampling As Short = 2
   Public Const PDB_PollingStatus_Closed As Short = 3
   Public Const PDB_PollingStatus_Cancel As Short = 4

   ''' <summary>
   ''' Time-bar position states 0 to 3, again one value at a time rather than bit flags.
   ''' </summary>
   Public Const EASY_TB_STATUS_NOW As Short = 0
   Public Const EASY_TB_STATUS_PAST As Short = 1
   Public Const EASY_TB_STATUS_INDEX As Short = 2
   Public Const EASY_TB_STATUS_LAST_READ As Short = 3

   ''' <summary>
   ''' Time-bar write modes 0 to 3, passed as the dwWriteMode argument of EasySetTimeBarWriteMode.
   ''' They widen from Short to that Integer parameter.
   ''' </summary>
   Public Const EASY_TB_WRITE_SKIP As Short = 0
   Public Const EASY_TB_WRITE_ERROR As Short = 1
   Public Const EASY_TB_WRITE_DATA_BASE As Short = 2
   Public Const EASY_TB_WRITE_GP As Short = 3

   Private Const PS_NAME_LEN As Short = 64
   Private Const EOSZ As Short = 2
   Private Const PS_NAME_LENZ As Integer = 66
   Private Const NPXInfomation_Title_MAX As Short = 510

   ''' <summary>
   ''' Sheet-kind values 0 and 1, small enough for a Byte field when compared after conversion.
   ''' </summary>
   Public Const NPX_SheetKind_Local As Short = 0
   Public Const NPX_SheetKind_Global As Short = 1

   ''' <summary>
   ''' One record of symbol-member data in the DLL's fixed layout. With the default sequential
   ''' layout, the fields sit at offsets 0 (Short), 2 (Short), 4 (Integer), 8 (65-byte name), 73 (3
   ''' bytes), 76 (257-byte address) and 333 (3 bytes). That gives Marshal.SizeOf = 336, which is
   ''' the stride per element when an IntPtr buffer of these records is walked by hand.
   ''' </summary>
   Public Structure SymbolInformation
       ''' <summary>
       ''' Must run before a value is marshaled, because a New instance has Nothing in every array
       ''' field and the ByValArray fields need arrays of their SizeConst length. VB's ReDim takes
       ''' the upper bound, not the count, so each bound here is SizeConst minus 1. If a SizeConst
       ''' changes, the matching ReDim must change with it.
       ''' </summary>
       Sub Initialize()
           ' Upper bound 64 gives 65 elements (0 to 64), matching SizeConst:=65 on m_sSymbolName.
           ReDim m_sSymbolName(64)
           ReDim m_bDummy1(2)
           ReDim m_sDeviceAddress(256)
           ReDim m_bDummy2(2)
       End Sub
       ''' <summary>
       ''' Header fields of the record. The two Shorts fill bytes 0 to 3, so the Integer starts at
       ''' offset 4 on its natural alignment, with no padding inserted.
       ''' </summary>
       Dim m_wAppKind As Short '        //AppKind
       Dim m_wDataCount As Short '       //データ数
       Dim m_dwSizeOf As Integer '      //データサイズ
       ''' <summary>
       ''' シンボル名称: トータル 64 バイト固定のため、 64 バイトに満たないシンボルは NULLCODE  (0x00) を使用
       ''' </summary>
       ''' <remarks></remarks>
       <MarshalAs(UnmanagedType.ByValArray, SizeConst:=65)> Dim m_sSymbolName() As Byte '      //シンボル名称
       ''' <summary>
       ''' The 3 pad bytes bring name plus pad to 65 + 3 = 68, so the device address starts at
       ''' offset 8 + 68 = 76, a multiple of 4.
       ''' </summary>
       <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Dim m_bDummy1() As Byte  '//Dummy (Don't care)
       ''' <summary>
       ''' A 257-byte device address followed by 3 pad bytes: 257 + 3 = 260, so the record ends at
       ''' 76 + 260 = 336, a multiple of 4, and consecutive records need no extra padding.
       ''' </summary>
       <MarshalAs(UnmanagedType.ByValArray, SizeConst:=257)> Dim m_sDeviceAddress() As Byte '   //デバイスアドレス
       <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Dim m_bDummy2() As Byte  '//Dummy (Don't care)

   End Structure

   ''' <summary>
   ''' Three exclusive choices, not bits: DeviceAndSymbol is 2, not SymbolOnly Or DeviceOnly (1 Or 0
   ''' = 1). Test it with =.
   ''' </summary>
   Public Enum DeviceAddressCtrl
       DeviceOnly = 0
       SymbolOnly = 1
       DeviceAndSymbol = 2
   End Enum

   ''' <summary>
   ''' DLLに渡す変数の型の定義
   ''' </summary>
   ''' <remarks></remarks>
   Public Enum E_eTypeOfTargetSheet
       ''' <summary>
       ''' Sheet selectors passed ByVal as eTypeOfTargetSheet. An Enum without an As clause has
       ''' Integer as its underlying type, so it reaches the DLL as a plain 32-bit value.
       ''' </summary>
       E_eTypeOfTargetSheet_Local = &H1                          ' ローカルシンボルシート
       E_eTypeOfTargetSheet_Global = &H2                          ' グローバルシンボルシート
       ''' <summary>
       ''' 3 is exactly Local Or Global (1 Or 2), so the two single-sheet bits combine into this
       ''' value.
       ''' </summary>
       E_eTypeOfTargetSheet_LocalOrGlobal = &H3                          ' ローカルシンボルシートOrグローバルシンボルシート
   End Enum

   ''' <summary>
   ''' Only the first member is given a value; each later member is one more than the one before.
   ''' Inserting or reordering a member therefore renumbers everything after it, changing the number
   ''' the DLL receives through eWriteDataType.
   ''' </summary>
   Public Enum E_easy_WriteDataTypeEx
       ''' <summary>
       ''' AlarmBlock1
       ''' </summary>
       ''' <remarks></remarks>
       WRITEDATATYPE_ALARMBLOCK1 = 0   ' //Ver6R3で引数追加
       WRITEDATATYPE_ALARMBLOCK2
       WRITEDATATYPE_ALARMBLOCK3
       WRITEDATATYPE_ALARMBLOCK4
       WRITEDATATYPE_ALARMBLOCK5
       WRITEDATATYPE_ALARMBLOCK6
       WRITEDATATYPE_ALARMBLOCK7
       WRITEDATATYPE_ALARMBLOCK8
       ''' <summary>
       ''' Counting on from ALARMBLOCK1 = 0, ALARMBLOCK8 is 7, so CSV_DATA is 8, JPEGDATA 9,
       ''' SAMPLING 10, LOGGING 11 and TREND 12.
       ''' </summary>
       WRITEDATATYPE_CSV_DATA
       WRITEDATATYPE_JPEGDATA
       WRITEDATATYPE_SAMPLING
       WRITEDATATYPE_LOGGING
       WRITEDATATYPE_TREND
       WRITEDATATYPE_ALARMACTIVE
       WRITEDATATYPE_ALARMHISTORY
       ''' <summary>
       ''' This enum continues as ALARMACTIVE 13, ALARMHISTORY 14 and ALARMLOG 15. That numbering
       ''' differs from the EASY_BackupDataType constants (there LOG is 2 and ALARMLOG 7), so values
       ''' from the two sets cannot be swapped.
       ''' </summary>
       WRITEDATATYPE_ALARMLOG
   End Enum

   ''' <summary>
   ''' Project information block. The two byte arrays take offsets 0 to 1033 (522 + 512 bytes), and
   ''' the three Byte fields take 1034 to 1036. Three pad bytes then align the first Integer to
   ''' 1040, and four Integers end the block at 1056, which is Marshal.SizeOf for this structure.
   ''' </summary>
   Public Structure NPX_NPXInformation
       Sub Initialize()
           ' Bounds 521 and 511 give 522 and 512 elements, matching the two SizeConst values.
           ReDim m_sNPXFilePath(521)
           ReDim m_sTitle(511)
       End Sub
       <MarshalAs(UnmanagedType.ByValArray, SizeConst:=522)> Dim m_sNPXFilePath() As Byte '; //#define MAX_PATHとしてVisualStudioとそろえる
       <MarshalAs(UnmanagedType.ByValArray, SizeConst:=512)> Dim m_sTitle() As Byte
       ''' <summary>
       ''' Three single-byte fields back to back. The Integer that follows cannot start at 1037, so
       ''' the marshaled layout skips to 1040.
       ''' </summary>
       Dim m_bMajor As Byte
       Dim m_bMinor As Byte
       Dim m_bProvisional As Byte
       ''' <summary>
       ''' The four Integer fields sit at offsets 1040, 1044, 1048 and 1052.
       ''' </summary>
       Dim m_tCompileTime As Integer
       Dim m_dwNPJBuildNumber As Integer
       Dim m_dwNodeCount As Integer
       Dim m_dwGlobalConstCount As Integer
   End Structure

   ''' <summary>
   ''' 非同期用。
   ''' </summary>
   ''' <remarks></remarks>
   Public Enum ProEasyNodeType
       ''' <summary>
       ''' Node-type codes 0, 1 and 2, numbered in order. They are small enough to compare with a
       ''' Byte such as the oNodetype output of EasyCheckNodeType after conversion.
       ''' </summary>
       NPX_NodeType_ProServer = 0
       NPX_NodeType_AGP
       NPX_NodeType_GP
   End Enum

   ''' <summary>
   ''' Node record laid out as Integer at 0, Short at 4, Byte at 6 and a 66-byte name at 7 to 72.
   ''' Padding aligns the final Integer to offset 76, so Marshal.SizeOf is 80. A buffer for n
   ''' records spans 80 * n bytes, for example 320 for 4.
   ''' </summary>
   Public Structure NPX_NodeInformation
       Sub Initialize()
           ' Bound 65 gives the 66 elements that SizeConst:=66 requires.
           ReDim m_staNodeName(65)
       End Sub
       Dim m_dwIPAdr As Integer
       Dim m_wLocalNumbr As Short
       Dim m_bNodeType As Byte
       <MarshalAs(UnmanagedType.ByValArray, SizeConst:=66)> Dim m_staNodeName() As Byte
       Dim m_iMachineCount As Integer
   End Structure

   ''' <summary>
   ''' Two 66-byte name arrays with no other fields, so the record is 132 bytes with no padding.
   ''' Both arrays must be sized by Initialize before marshaling.
   ''' </summary>
   Public Structure NPX_MachineInformation
       Sub Initialize()
           ReDim m_staMachineName(65)
           ReDim m_staProtoclDriverDLLName(65)
       End Sub
       <MarshalAs(UnmanagedType.ByValArray, SizeConst:=66)> Dim m_staMachineName() As Byte
       <MarshalAs(UnmanagedType.ByValArray, SizeConst:=66)> Dim m_staProtoclDriverDLLName() As Byte

   End Structure

   ''' <summary>
   ''' A 66-byte name plus one Byte. Every field is byte-aligned, so Marshal.SizeOf is 67 with no
   ''' trailing padding, and a buffer of n records is 67 * n bytes.
   ''' </summary>
   Public Structure NPX_SymbolSheetInformation
       Sub Initialize()
           ReDim m_staSymbolSheetName(65)
       End Sub

       <MarshalAs(UnmanagedType.ByValArray, SizeConst:=66)> Dim m_staSymbolSheetName() As Byte
       Dim m_bSheetKind As Byte
   End Structure

   ''' <summary>
   ''' A single 514-byte array (bound 513 in Initialize), so the structure is exactly 514 bytes when
   ''' marshaled.
   ''' </summary>
   Public Structure NPX_ProtoclDriverInformation
       Sub Initialize()
           ReDim m_staProtoclDriverName(513)
       End Sub

       'ー命名規則の統一ー
       '　同一構造体の旧名: NPX_ExtPLCInformation

       <MarshalAs(UnmanagedType.ByValArray, SizeConst:=514)> Dim m_staProtoclDriverName() As Byte
   End Structure

   '//
   Public Structure EasyCalcDialogState
       ''' <summary>
       ''' Three Integers at offsets 0, 4 and 8 plus one Byte at 12. Padding to the 4-byte alignment
       ''' brings Marshal.SizeOf to 16. It is passed ByRef to EasyShowCalcDialog, so the marshaler
       ''' copies the fields in and copies any changes back.
       ''' </summary>
       Dim struct_size As Integer
       Dim start_position_X As Integer
       Dim start_position_Y As Integer
       Dim bShowTab As Byte
   End Structure

   ''' <summary>
   ''' Start-up, shutdown and status entry points. Each returns an Integer, and EasyLoadErrorMessage
   ''' turns such a code into text.
   ''' </summary>
   Public Declare Function EasyGetSystemStatus Lib "ProEasy.DLL" () As Integer
   ''' <summary>
   ''' In a Declare statement, a ByRef String without MarshalAs travels as a writable ANSI character
   ''' buffer whose contents are copied back into the managed string after the call. The characters
   ''' written back are limited by that buffer, so a caller expecting text out passes a string
   ''' already long enough to hold it.
   ''' </summary>
   Public Declare Function EasyLoadErrorMessage Lib "ProEasy.DLL" (ByVal iErrorCode As Integer, ByRef osErrorMessage As String) As Integer
   Public Declare Function EasyInit Lib "ProEasy.DLL" () As Integer
   Public Declare Function EasyTerm Lib "ProEasy.DLL" () As Integer
   ''' <summary>
   ''' bLevel is a Byte, while the EASY_LogLevel constants are Integer. A value up to 128, or an Or
   ''' of several levels up to 255, converts with CByte.
   ''' </summary>
   Public Declare Function EasyOutputLog Lib "ProEasy.DLL" (ByVal bLevel As Byte, ByRef sPrompt As String, ByRef sMessage As String) As Integer
   Public Declare Function EasyOutputLogClear Lib "ProEasy.DLL" () As Integer
   ''' <summary>
   ''' Write entry points, one per data form, all with the same shape: node name, device name, a
   ''' ByRef data value and a Short count. For blittable types such as Short, Integer, Single and
   ''' Double, passing an array element ByRef hands over that element's address. Passing arr(0) is
   ''' therefore how this signature gives the DLL access to a run of consecutive values.
   ''' </summary>
   Public Declare Function WriteDeviceBit Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function WriteDevice16 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function WriteDevice32 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceBCD16 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceBCD32 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceFloat Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pflData As Single, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceDouble Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdbData As Double, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceStr Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef psData As String, ByVal wCount As Short) As Integer
   ''' <summary>
   ''' The Object parameter is marshaled as a VARIANT, so the data and its element kind travel
   ''' together. wAppKind additionally states the kind using the EASY_AppKind codes.
   ''' </summary>
   Public Declare Function WriteDeviceVariant Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pvData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer
   ''' <summary>
   ''' A second family with signatures identical to the one above, differing only in the exported
   ''' name the DLL receives.
   ''' </summary>
   Public Declare Function WriteDeviceBitD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function WriteDevice16D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function WriteDevice32D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceBCD16D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceBCD32D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceFloatD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pflData As Single, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceDoubleD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdbData As Double, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceStrD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef psData As String, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceVariantD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pvData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer
   ''' <summary>
   ''' Read counterparts of the write family. The ByRef data argument is the destination, so the
   ''' same arr(0) convention applies when reading more than one value.
   ''' </summary>
   Public Declare Function ReadDeviceBit Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owData As Short, ByVal wCount As Short) As Integer
   Public Declare Function ReadDevice16 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owData As Short, ByVal wCount As Short) As Integer
   Public Declare Function ReadDevice32 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef odwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceBCD16 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owData As Short, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceBCD32 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef odwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceFloat Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef oflData As Single, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceDouble Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef odbData As Double, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceStr Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef osData As String, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceVariant Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef ovData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer
   Public Declare Function ReadDeviceBitD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owData As Short, ByVal wCount As Short) As Integer
   Public Declare Function ReadDevice16D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owData As Short, ByVal wCount As Short) As Integer
   Public Declare Function ReadDevice32D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef odwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceBCD16D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owData As Short, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceBCD32D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef odwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceFloatD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef oflData As Single, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceDoubleD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef odbData As Double, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceStrD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef osData As String, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceVariantD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef ovData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer
   ''' <summary>
   ''' Transfers backup data between a node and a file. iBackupDataType takes an EASY_BackupDataType
   ''' code and iSaveMode takes Rewrite (0) or Append (1).
   ''' </summary>
   Public Declare Function EasyBackupDataRead Lib "ProEasy.DLL" (ByRef sSaveFileName As String, ByRef sNodeName As String, ByVal iBackupDataType As Integer, ByVal iSaveMode As Integer) As Integer
   ''' <summary>
   ''' iNumber and iStringTable carry no ByVal or ByRef keyword. VB.NET defaults such parameters to
   ''' ByVal, so they pass as plain Integers, not addresses.
   ''' </summary>
   Public Declare Function EasyBackupDataReadEx Lib "ProEasy.DLL" (ByRef sSaveFileName As String, ByRef sNodeName As String, ByVal iBackupDataType As Integer, ByVal iSaveMode As Integer, iNumber As Integer, iStringTable As Integer) As Integer
   Public Declare Function EasyBackupDataWrite Lib "ProEasy.DLL" (ByRef sSourceFileName As String, ByRef sNodeName As String, ByVal iBackupDataType As Integer) As Integer
   Public Declare Function EasyLoadNetworkProject Lib "ProEasy.DLL" (ByRef sDBName As String, ByVal dwSetOrAdd As Integer) As Integer
   ''' <summary>
   ''' Reports the data kind of a device as a Short. Values such as BOOL (513) fit, but Group
   ''' (32768) could not be represented in this output.
   ''' </summary>
   Public Declare Function EasyGetAppKind Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owAppKind As Short) As Integer
   Public Declare Function EasyGetIPAdr Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef osIPAdr As String, ByRef odwExPLCType As Integer) As Integer
   Public Declare Function EasySetWaitType Lib "ProEasy.DLL" (ByVal dwWaitType As Integer) As Integer
   Public Declare Function EasyGetWaitType Lib "ProEasy.DLL" () As Integer
   ''' <summary>
   ''' Returns an Integer handle that goes into the hProServer parameter of the M-suffixed
   ''' functions. DeleteProServerHandle takes that same handle back.
   ''' </summary>
   Public Declare Function CreateProServerHandle Lib "ProEasy.DLL" () As Integer
   Public Declare Function DeleteProServerHandle Lib "ProEasy.DLL" (ByVal hProServer As Integer) As Integer
   ''' <summary>
   ''' Each M function repeats a plain function's parameters with hProServer added in front, so
   ''' moving a call between forms means inserting or removing only that first argument.
   ''' </summary>
   Public Declare Function WriteDeviceBitM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function WriteDevice16M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function WriteDevice32M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceBCD16M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceBCD32M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceFloatM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pflData As Single, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceDoubleM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdbData As Double, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceStrM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef psData As String, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceVariantM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pvData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer
   Public Declare Function WriteDeviceBitDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function WriteDevice16DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function WriteDevice32DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceBCD16DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceBCD32DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceFloatDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pflData As Single, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceDoubleDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdbData As Double, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceStrDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef psData As String, ByVal wCount As Short) As Integer
   Public Declare Function WriteDeviceVariantDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pvData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer
   Public Declare Function ReadDeviceBitM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function ReadDevice16M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function ReadDevice32M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceBCD16M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceBCD32M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceFloatM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pflData As Single, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceDoubleM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdbData As Double, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceStrM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef psData As String, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceVariantM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pvData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer
   Public Declare Function ReadDeviceBitDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function ReadDevice16DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function ReadDevice32DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceBCD16DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceBCD32DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceFloatDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pflData As Single, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceDoubleDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdbData As Double, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceStrDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef psData As String, ByVal wCount As Short) As Integer
   Public Declare Function ReadDeviceVariantDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pvData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer
   ''' <summary>
   ''' Handle-based forms of the backup, project, data-kind, IP and wait-type calls. iNumber and
   ''' iStringTable on the Ex form are again implicitly ByVal.
   ''' </summary>
   Public Declare Function EasyBackupDataReadM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sSaveFileName As String, ByRef sNodeName As String, ByVal iBackupDataType As Integer, ByVal iSaveMode As Integer) As Integer
   Public Declare Function EasyBackupDataReadExM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sSaveFileName As String, ByRef sNodeName As String, ByVal iBackupDataType As Integer, ByVal iSaveMode As Integer, iNumber As Integer, iStringTable As Integer) As Integer
   Public Declare Function EasyBackupDataWriteM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sSourceFileNamee As String, ByRef sNodeName As String, ByVal BackupDataType As Integer) As Integer
   Public Declare Function EasyLoadNetworkProjectM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sDBName As String, ByVal dwSetOrAdd As Integer) As Integer
   Public Declare Function EasyGetAppKindM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef wAppKind As Short) As Integer
   Public Declare Function EasyGetIPAdrM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef osIPAdr As String, ByRef oExPLCType As Integer) As Integer
   Public Declare Function EasySetWaitTypeM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal dwWaitType As Integer) As Integer
   Public Declare Function EasyGetWaitTypeM Lib "ProEasy.DLL" (ByVal hProServer As Integer) As Integer
   ''' <summary>
   ''' CSV building sequence: ToCSVStart returns an Integer handle, each xxxToCSV call passes that
   ''' handle ByVal along with one value, and ToCSVEnd takes the handle and yields the finished
   ''' text.
   ''' </summary>
   Public Declare Function ToCSVStart Lib "ProEasy.DLL" () As Integer
   Public Declare Function ShortToCSV Lib "ProEasy.DLL" (ByVal hCsv As Integer, ByVal stData As Short) As Integer
   Public Declare Function LongToCSV Lib "ProEasy.DLL" (ByVal hCsv As Integer, ByVal lData As Integer) As Integer
   Public Declare Function DoubleToCSV Lib "ProEasy.DLL" (ByVal hCsv As Integer, ByVal dbData As Double) As Integer
   Public Declare Function StrToCSV Lib "ProEasy.DLL" (ByVal hCsv As Integer, ByRef bstrData As String) As Integer
   ''' <summary>
   ''' The AnsiBStr attribute marshals the result as a BSTR holding ANSI characters rather than the
   ''' plain char buffer that other ByRef Strings in this module use.
   ''' </summary>
   Public Declare Function ToCSVEnd Lib "ProEasy.DLL" (ByVal hCsv As Integer, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef pbstrData As String) As Integer
   ''' <summary>
   ''' CSV reading sequence: CSVToStart takes the text and returns a handle. Unlike the writer, the
   ''' CSVToShort, CSVToLong, CSVToDouble and CSVToStr calls take the handle ByRef, so the DLL
   ''' receives its address, not its value. Swapping ByRef and ByVal here changes what the native
   ''' code sees.
   ''' </summary>
   Public Declare Function CSVToStart Lib "ProEasy.DLL" (ByRef sData As String) As Integer
   Public Declare Function CSVToShort Lib "ProEasy.DLL" (ByRef phCsv As Integer, ByRef stData As Short) As Integer
   Public Declare Function CSVToLong Lib "ProEasy.DLL" (ByRef phCsv As Integer, ByRef lData As Integer) As Integer
   Public Declare Function CSVToDouble Lib "ProEasy.DLL" (ByRef phCsv As Integer, ByRef dbData As Double) As Integer
   Public Declare Function CSVToStr Lib "ProEasy.DLL" (ByRef phCsv As Integer, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef obstrData As String) As Integer
   ''' <summary>
   ''' CSVToEnd and IsCSVEnd take the handle ByVal again, unlike the CSVTo readers just above.
   ''' </summary>
   Public Declare Function CSVToEnd Lib "ProEasy.DLL" (ByVal hCsv As Integer) As Integer
   ''' <summary>
   ''' Converts text into a VARIANT according to wAppKind and wDataCount. The converted value and
   ''' its element count come back through the two ByRef outputs.
   ''' </summary>
   Public Declare Function StrDataToVariant Lib "ProEasy.DLL" (ByRef sData As String, ByVal wAppKind As Short, ByVal wDataCount As Short, ByRef ovCvtData As Object, ByRef owCvtDataCount As Short) As Integer
   Public Declare Function IsCSVEnd Lib "ProEasy.DLL" (ByVal hCsv As Integer) As Integer
   ''' <summary>
   ''' Node property and memory-card queries. dwTimeLimit is the only by-value argument in
   ''' GetNodeProperty; its other arguments are string buffers.
   ''' </summary>
   Public Declare Function EasyIsCFCard Lib "ProEasy.DLL" (ByRef sNodeName As String) As Integer
   Public Declare Function EasyIsCFCardM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String) As Integer
   Public Declare Function GetNodeProperty Lib "ProEasy.DLL" (ByRef sNodeName As String, ByVal dwTimeLimit As Integer, ByRef dwGPType As String, ByRef osSystemVersion As String, ByRef osComVersion As String, ByRef osECOMVersion As String) As Integer
   Public Declare Function GetNodePropertyM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByVal dwTimeLimit As Integer, ByRef dwGPType As String, ByRef osSystemVersion As String, ByRef osComVersion As String, ByRef osECOMVersion As String) As Integer
   ''' <summary>
   ''' Creates a time bar and returns its handle through ohTimeBar and a detail code through
   ''' odwErrorCode. The window handle and message number are passed as Integers. The following
   ''' functions take that handle as hTimeBar.
   ''' </summary>
   Public Declare Function EasyCreateTimeBar Lib "ProEasy.DLL" (ByRef ohTimeBar As Integer, ByRef odwErrorCode As Integer, ByRef sDataBaseFileName As String, ByVal hParentWnd As Integer, ByVal dwDlgStyle As Integer, ByVal dwWM_USER As Integer) As Integer
   ''' <summary>
   ''' Time-bar operations keyed by hTimeBar, declared in matching pairs: Link and Unlink (each also
   ''' in an M form), Lock and Unlock, PollingStart and PollingStop, and Create and Destroy.
   ''' </summary>
   Public Declare Function EasyShowTimeBar Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByVal dwCmdShow As Integer) As Integer
   Public Declare Function EasyGetTimeBarWindowHandle Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer
   Public Declare Function EasyLinkTimeBar Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer
   Public Declare Function EasyLinkTimeBarM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal hTimeBar As Integer) As Integer
   Public Declare Function EasyUnlinkTimeBar Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer
   Public Declare Function EasyUnlinkTimeBarM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal hTimeBar As Integer) As Integer
   Public Declare Function EasyDestroyTimeBar Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer
   Public Declare Function EasyGetTimeBarRange Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef odwStartTime As Integer, ByRef odwEndTime As Integer, ByRef odwLeftTime As Integer, ByRef odwRightTime As Integer) As Integer
   ''' <summary>
   ''' Variant form of EasyGetTimeBarRange: four ByRef Objects marshaled as VARIANTs in place of
   ''' four Integers.
   ''' </summary>
   Public Declare Function EasyGetTimeBarRangeVariant Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef ovStartTime As Object, ByRef ovEndTime As Object, ByRef ovLeftTime As Object, ByRef ovRightTime As Object) As Integer
   Public Declare Function EasyBackwardConfirmation Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByVal dwAutoModeFlag As Integer, ByVal dwTime As Integer) As Integer
   Public Declare Function EasyLockTimeBar Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer
   Public Declare Function EasyUnlockTimeBar Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer
   Public Declare Function EasyDispDataBaseStatusDialog Lib "ProEasy.DLL" () As Integer
   Public Declare Function EasyChangeTimeBarDataBase Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef sDataBaseFileName As String) As Integer
   Public Declare Function EasyTimeBarTestPolling Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer
   Public Declare Function EasyTimeBarOneTimePolling Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer
   Public Declare Function EasyTimeBarPollingStart Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer
   Public Declare Function EasyTimeBarPollingStop Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer
   ''' <summary>
   ''' Polling state comes back as an Integer. The PDB_PollingStatus values are Short and widen when
   ''' compared with it.
   ''' </summary>
   Public Declare Function EasyGetTimeBarPollingStatus Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef odwDBStatus As Integer) As Integer
   Public Declare Function EasyGetDatabaseName Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef oDatabaseName As String) As Integer
   Public Declare Function EasySetTimeBarPositionNow Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer
   ''' <summary>
   ''' The same position can be set from an Integer time or, in the next declaration, from an
   ''' Object. A ByVal Object is marshaled as a VARIANT passed by value.
   ''' </summary>
   Public Declare Function EasySetTimeBarPositionTime Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByVal dwPosTime As Integer) As Integer
   Public Declare Function EasySetTimeBarPositionTimeVariant Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByVal vPosTime As Object) As Integer
   ''' <summary>
   ''' Position by file number and index. The EasyGetTimeBarMax functions report the upper values to
   ''' pass here.
   ''' </summary>
   Public Declare Function EasySetTimeBarPositionIndex Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByVal dwFileNo As Integer, ByVal dwIndex As Integer) As Integer
   Public Declare Function EasySetTimeBarPositionLastRead Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer
   Public Declare Function EasyGetTimeBarPositionStatus Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef odwStatus As Integer) As Integer
   Public Declare Function EasyGetTimeBarPositionTime Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef odwPosTime As Integer) As Integer
   Public Declare Function EasyGetTimeBarPositionTimeVariant Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef ovPosTime As Object) As Integer
   Public Declare Function EasyGetTimeBarPositionIndex Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef odwFileNo As Integer, ByRef odwIndex As Integer) As Integer
   Public Declare Function EasyGetTimeBarMaxFileNo Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef odwMaxFileNo As Integer) As Integer
   Public Declare Function EasyGetTimeBarMaxIndex Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByVal dwFileNo As Integer, ByRef odwIndex As Integer) As Integer
   ''' <summary>
   ''' Write mode is global in the plain form and per handle in the M form. The EASY_TB_WRITE values
   ''' 0 to 3 are the modes.
   ''' </summary>
   Public Declare Function EasySetTimeBarWriteMode Lib "ProEasy.DLL" (ByVal dwWriteMode As Integer) As Integer
   Public Declare Function EasySetTimeBarWriteModeM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal dwWriteMode As Integer) As Integer
   Public Declare Function EasyGetTimeBarWriteMode Lib "ProEasy.DLL" (ByRef odwWriteMode As Integer) As Integer
   Public Declare Function EasyGetTimeBarWriteModeM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef odwWriteMode As Integer) As Integer
   ''' <summary>
   ''' Card and CF-card file functions: each takes the node name first, then folder, file or number
   ''' arguments. Outputs such as counts and file sizes come back through ByRef Integers.
   ''' </summary>
   Public Declare Function EasyGetListInCard Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDirectory As String, ByRef oiCount As Integer, ByRef sSaveFileName As String) As Integer
   Public Declare Function EasyFileReadCard Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef pReadFileType As String, ByVal wReadFileNo As Short, ByRef sWriteFileName As String, ByRef odwFileSize As Integer) As Integer
   Public Declare Function EasyFileWriteCard Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef pReadFileName As String, ByRef sWriteFileType As String, ByVal wWriteFileNo As Short) As Integer
   Public Declare Function EasyGetCfFreeSpace Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef oiUnallocated As Integer) As Integer
   ''' <summary>
   ''' GP clock readers in four shapes: Integer, VARIANT, formatted String, and formatted text in a
   ''' VARIANT. sFormat applies only to the String forms.
   ''' </summary>
   Public Declare Function EasyGetGPTime Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef odwTime As Integer) As Integer
   Public Declare Function EasyGetGPTimeVariant Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef ovTime As Object) As Integer
   Public Declare Function EasyGetGPTimeString Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sFormat As String, ByRef osTime As String) As Integer
   Public Declare Function EasyGetGPTimeStringVariant Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sFormat As String, ByRef ovTime As Object) As Integer
   Public Declare Function EasyGetProFaceDir Lib "ProEasy.DLL" (ByRef osDirName As String) As Integer
   Public Declare Function EasyFileDeleteCard Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef pDeleteFileType As String, ByVal wDeleteFileNo As Short) As Integer
   Public Declare Function EasyGetListInCfCard Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDirectory As String, ByRef oiCount As Integer, ByRef sSaveFileName As String) As Integer
   Public Declare Function EasyFileDeleteInCfCard Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sFolderName As String, ByRef sFileName As String) As Integer
   Public Declare Function EasyFileReadInCfCard Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sFolderName As String, ByRef sFileName As String, ByRef sWriteFileName As String, ByRef odwFileSize As Integer) As Integer
   Public Declare Function EasyFileWriteInCfCard Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef pReadFileName As String, ByRef sFolderName As String, ByRef sFileName As String) As Integer
   Public Declare Function EasyFileRenameInCfCard Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sFolderName As String, ByRef sFileName As String, ByRef sFileRename As String) As Integer
   ''' <summary>
   ''' Server shutdown and completion notification. The notification takes a window handle, a
   ''' message number and two message parameters as Integers.
   ''' </summary>
   Public Declare Function EasyTermServer Lib "ProEasy.DLL" () As Integer
   Public Declare Function EasyNotifyFromServerEnd Lib "ProEasy.DLL" (ByVal hReceivedWnd As Integer, ByVal message As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
   Public Declare Function EasyNotifyFromServerEndM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal hReceivedWnd As Integer, ByVal message As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
   ''' <summary>
   ''' Differs from EasyLoadErrorMessage only by the LPStr marshaling attribute on the message
   ''' argument.
   ''' </summary>
   Public Declare Function EasyLoadErrorMessageEx Lib "ProEasy.DLL" (ByVal iErrorCode As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef osErrorMessage As String) As Integer
   Public Declare Function EasyLoadErrorMessageExM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal iErrorCode As Integer, ByRef osErrorMessage As String) As Integer

   'QueuingAccess
   Public Declare Function BeginQueuingRead Lib "ProEasy.DLL" () As Integer
   ''' <summary>
   ''' Queued access: a Begin call opens a read or write batch, ExecuteQueuingAccess runs it or
   ''' CancelQueuingAccess drops it, and IsQueuingAccessSucceeded reports on one entry by its index.
   ''' </summary>
   Public Declare Function BeginQueuingWrite Lib "ProEasy.DLL" () As Integer
   Public Declare Function ExecuteQueuingAccess Lib "ProEasy.DLL" () As Integer
   Public Declare Function CancelQueuingAccess Lib "ProEasy.DLL" () As Integer
   Public Declare Function IsQueuingAccessSucceeded Lib "ProEasy.DLL" (ByVal iIndex As Integer) As Integer

   'QueuingAccess(Manage)
   Public Declare Function BeginQueuingReadM Lib "ProEasy.DLL" (ByVal hProServer As Integer) As Integer
   ''' <summary>
   ''' Handle-based queued access, identical in order to the plain set but with hProServer first.
   ''' </summary>
   Public Declare Function BeginQueuingWriteM Lib "ProEasy.DLL" (ByVal hProServer As Integer) As Integer
   Public Declare Function ExecuteQueuingAccessM Lib "ProEasy.DLL" (ByVal hProServer As Integer) As Integer
   Public Declare Function CancelQueuingAccessM Lib "ProEasy.DLL" (ByVal hProServer As Integer) As Integer
   Public Declare Function IsQueuingAccessSucceededM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal iIndex As Integer) As Integer

   ''' <summary>
   ''' Polling cache, identified by name throughout: create it with a polling time, add records
   ''' (node, device, kind, count), start, stop and destroy it. PS_GetUpdateCounter and
   ''' PS_GetCacheStatus query it by the same name.
   ''' </summary>
   Public Declare Function PS_CreateCache Lib "ProEasy.DLL" (ByRef sCacheName As String, ByVal dwPollingTime As Integer) As Integer
   Public Declare Function PS_EntryCacheRecord Lib "ProEasy.DLL" (ByRef sCacheName As String, ByRef sNodeName As String, ByRef sDevice As String, ByVal wAppKind As Short, ByVal wCount As Short) As Integer
   Public Declare Function PS_StartCache Lib "ProEasy.DLL" (ByRef sCacheName As String) As Integer
   Public Declare Function PS_StopCache Lib "ProEasy.DLL" (ByRef sCacheName As String) As Integer
   Public Declare Function PS_DestroyCache Lib "ProEasy.DLL" (ByRef sCacheName As String) As Integer
   ''' <summary>
   ''' Registers a window message for cache notifications and returns an ID.
   ''' PS_AcceptNextNotifyFromCache and PS_KillNotifyFromCache take that ID, not the cache name.
   ''' </summary>
   Public Declare Function PS_SetNotifyFromCache Lib "ProEasy.DLL" (ByRef sCacheName As String, ByVal hWnd As Integer, ByVal message As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByRef ohCacheNotifyID As Integer) As Integer
   Public Declare Function PS_AcceptNextNotifyFromCache Lib "ProEasy.DLL" (ByVal hCacheNotifyID As Integer) As Integer
   Public Declare Function PS_KillNotifyFromCache Lib "ProEasy.DLL" (ByVal hCacheNotifyID As Integer) As Integer
   Public Declare Function PS_GetUpdateCounter Lib "ProEasy.DLL" (ByRef sCacheName As String, ByRef odwCount As Integer) As Integer
   Public Declare Function PS_GetCacheStatus Lib "ProEasy.DLL" (ByRef sCacheName As String) As Integer

   ''' <summary>
   ''' Handle-based cache functions with the same order and arguments as the plain set, plus
   ''' hProServer in front.
   ''' </summary>
   Public Declare Function PS_CreateCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sCacheName As String, ByVal dwPollingTime As Integer) As Integer
   Public Declare Function PS_EntryCacheRecordM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sCacheName As String, ByRef sNodeName As String, ByRef sDevice As String, ByVal wAppKind As Short, ByVal wCount As Short) As Integer
   Public Declare Function PS_StartCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sCacheName As String) As Integer
   Public Declare Function PS_StopCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sCacheName As String) As Integer
   Public Declare Function PS_DestroyCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sCacheName As String) As Integer
   Public Declare Function PS_SetNotifyFromCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sCacheName As String, ByVal hWnd As Integer, ByVal message As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByRef ohCacheNotifyID As Integer) As Integer
   Public Declare Function PS_AcceptNextNotifyFromCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal hCacheNotifyID As Integer) As Integer
   Public Declare Function PS_KillNotifyFromCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal hCacheNotifyID As Integer) As Integer
   Public Declare Function PS_GetUpdateCounterM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sCacheName As String, ByRef odwCount As Integer) As Integer
   Public Declare Function PS_GetCacheStatusM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sCacheName As String) As Integer

   ''' <summary>
   ''' Reports a symbol's size in bytes through oiByteSize. That size is how large a Byte buffer for
   ''' ReadSymbol or WriteSymbol must be.
   ''' </summary>
   Public Declare Function SizeOfSymbol Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef oiByteSize As Integer) As Integer
   ''' <summary>
   ''' Two overloads chosen by argument type: passing Strings picks this one, and passing IntPtrs
   ''' picks the next. With the IntPtr form, the caller supplies unmanaged ANSI strings, for example
   ''' from Marshal.StringToHGlobalAnsi, and frees them after the call.
   ''' </summary>
   Public Declare Function GetCountOfSymbolMember Lib "ProEasy.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sSymbolName As String, ByRef oiCountOfMember As Integer) As Integer
   Public Declare Function GetCountOfSymbolMember Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, ByVal sSymbolName As IntPtr, ByRef oiCountOfMember As Integer) As Integer
   ''' <summary>
   ''' Four overloads of one export. VB cannot overload on ByRef versus ByVal alone, so these differ
   ''' by parameter types: IntPtr or String for the two names, and IntPtr or SymbolInformation() for
   ''' the record buffer. With an IntPtr buffer the records lie 336 bytes apart.
   ''' </summary>
   Public Declare Function GetSymbolInformation Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByVal iMaxCountOfSymbolMember As Integer, ByRef osSymbolSheetName As String, ByVal oSymbolInformation As IntPtr, ByRef oiGotCountOfSymbolMember As Integer) As Integer
   Public Declare Function GetSymbolInformation Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, ByRef sSymbolName As String, ByVal iMaxCountOfSymbolMember As Integer, ByRef osSymbolSheetName As String, ByVal oSymbolInformation As IntPtr, ByRef oiGotCountOfSymbolMember As Integer) As Integer
   Public Declare Function GetSymbolInformation Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, ByVal sSymbolName As IntPtr, ByVal iMaxCountOfSymbolMember As Integer, ByRef osSymbolSheetName As String, ByVal oSymbolInformation As IntPtr, ByRef oiGotCountOfSymbolMember As Integer) As Integer
   ''' <summary>
   ''' Array form. &lt;Out()&gt; makes the marshaler copy the returned records back into the managed
   ''' array. Each element needs Initialize beforehand so its byte arrays have their SizeConst
   ''' lengths when marshaled.
   ''' </summary>
   Public Declare Function GetSymbolInformation Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal sSymbolName As String, ByVal iMaxCountOfSymbolMember As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef osSymbolSheetName As String, <Out()> ByVal oSymbolInformation() As SymbolInformation, ByRef oiGotCountOfSymbolMember As Integer) As Integer
   ''' <summary>
   ''' The symbol data goes through a ByRef Byte. Passing buf(0) of a Byte array sized from
   ''' SizeOfSymbol hands over the array's address, as with the device functions.
   ''' </summary>
   Public Declare Function ReadSymbol Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef oReadBufferData As Byte) As Integer
   Public Declare Function ReadSymbolD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef oReadBufferData As Byte) As Integer
   ''' <summary>
   ''' Variant forms read or write the whole symbol through one VARIANT instead of a byte buffer.
   ''' </summary>
   Public Declare Function ReadSymbolVariant Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer
   Public Declare Function ReadSymbolVariantD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer
   Public Declare Function ReadSymbolM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef oReadBufferData As Byte) As Integer
   Public Declare Function ReadSymbolDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef oReadBufferData As Byte) As Integer
   Public Declare Function ReadSymbolVariantM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer
   Public Declare Function ReadSymbolVariantDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer
   ''' <summary>
   ''' Write counterparts of the symbol readers, using the same buf(0) and VARIANT conventions and
   ''' the same plain, D and M name suffixes.
   ''' </summary>
   Public Declare Function WriteSymbol Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pWriteBufferData As Byte) As Integer
   Public Declare Function WriteSymbolD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pWriteBufferData As Byte) As Integer
   Public Declare Function WriteSymbolVariant Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer
   Public Declare Function WriteSymbolVariantD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer
   Public Declare Function WriteSymbolM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pWriteBufferData As Byte) As Integer
   Public Declare Function WriteSymbolDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pWriteBufferData As Byte) As Integer
   Public Declare Function WriteSymbolVariantM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer
   Public Declare Function WriteSymbolVariantDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer

   ''' <summary>
   ''' Takes an Integer flag by value. The following functions convert a symbol to a device name and
   ''' check a device string against a wAppKind.
   ''' </summary>
   Public Declare Function EasyFileSetPassiveMode Lib "ProEasy.DLL" (ByVal iPassive As Integer) As Integer
   Public Declare Function ChgSymbolToDevName Lib "ProEasy.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sSymbolName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef oData As String, ByVal wOffset As Short, ByVal wAppKind As Short) As Integer
   Public Declare Function EasyIsDeviceString Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDevAdr As String, ByVal wAppKind As Short) As Integer
   ''' <summary>
   ''' eWriteDataType is an E_easy_WriteDataTypeEx passed ByVal, so its number, for example 10 for
   ''' WRITEDATATYPE_SAMPLING, reaches the DLL as an Integer.
   ''' </summary>
   Public Declare Function easy_ReadFileEx Lib "ProEasy.DLL" (ByRef sNodeName As String, ByVal eWriteDataType As E_easy_WriteDataTypeEx, ByRef sWriteFilePath As String, ByVal wFileNo As Short, ByVal iNumber As Integer) As Integer
   Public Declare Function easy_ReadFinalFileEx Lib "ProEasy.DLL" (ByRef sNodeName As String, ByVal eWriteDataType As E_easy_WriteDataTypeEx, ByRef sWriteFilePath As String, ByVal iNumber As Integer) As Integer
   '//【20081127追加】
   Public Declare Function easy_ReadBackupDataEx Lib "ProEasy.DLL" (ByRef sNodeName As String, ByVal eWriteDataType As E_easy_WriteDataTypeEx, ByRef sWriteFilePath As String, ByVal iNumber As Integer) As Integer
   '//【20081127追加】
   Public Declare Function easy_CaptuerScreenEx Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sWriteFilePath As String) As Integer
   '//【20120106追加】
   Public Declare Function easy_SelectFolder Lib "ProEasy.DLL" (ByVal lWnd As Integer, ByRef sTitle As String, ByRef sFolder As String) As Integer

   ''' <summary>
   ''' Entry points with no arguments or only a ByRef Short output, each returning an Integer except
   ''' PSTDLLRunCancel.
   ''' </summary>
   Public Declare Function PSTDLLRunReady Lib "ProEasy.DLL" () As Integer

   Public Declare Function PSTDLLRunAttach Lib "ProEasy.DLL" (ByRef owPSTNo As Short) As Integer
   Public Declare Function PSTDLLRunIsReadyInit Lib "ProEasy.DLL" () As Integer
   ''' <summary>
   ''' Declared as Sub, so no return value is read from the DLL for this call.
   ''' </summary>
   Public Declare Sub PSTDLLRunCancel Lib "ProEasy.DLL" ()

   Public Declare Function PSTDLLRunInit Lib "ProEasy.DLL" () As Integer

   Public Declare Function InitProEasy Lib "ProEasy.DLL" () As Integer
   Public Declare Function EasyCheckNodeType Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef oNodetype As Byte) As Integer

       ''' <summary>
       ''' Takes a caller-owned unmanaged buffer. For one NPX_NPXInformation,
       ''' Marshal.AllocHGlobal(Marshal.SizeOf(GetType(NPX_NPXInformation))) gives 1056 bytes.
       ''' Marshal.PtrToStructure then reads the result back, and Marshal.FreeHGlobal releases the
       ''' buffer.
       ''' </summary>
       Public Declare Function NPX_GetNPXInfo Lib "ProEasy.DLL" (ByVal oNPX_NPXInfo As IntPtr) As Integer
       ''' <summary>
       ''' pNodeInfos points at room for iNodeMaxCount records of 80 bytes each. iGetCount returns
       ''' how many were filled, and only that many should be read back.
       ''' </summary>
       Public Declare Function NPX_GetNodeInfoFromIndex Lib "ProEasy.DLL" (ByVal dwNodeIndex As Integer, ByVal iNodeMaxCount As Integer, ByVal pNodeInfos As IntPtr, ByRef iGetCount As Integer) As Integer
       ''' <summary>
       ''' Three overloads: String or IntPtr node name with an IntPtr buffer of 132-byte records, or
       ''' the array form. In the array form, &lt;Out()&gt; copies the records back into
       ''' NPX_MachineInformation elements prepared with Initialize.
       ''' </summary>
       Public Declare Function NPX_GetMachineInfoFromIndex Lib "ProEasy.DLL" (ByRef sNodeName As String, ByVal dwIndex As Integer, ByVal iMaxCountOfMachineInfo As Integer, ByVal oMachineInfo As IntPtr, ByRef oiGotCountOfMachineInfo As Integer) As Integer
       Public Declare Function NPX_GetMachineInfoFromIndex Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, ByVal dwIndex As Integer, ByVal iMaxCountOfMachineInfo As Integer, ByVal oMachineInfo As IntPtr, ByRef oiGotCountOfMachineInfo As Integer) As Integer
       Public Declare Function NPX_GetMachineInfoFromIndex Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal dwIndex As Integer, ByVal iMaxCountOfMachineInfo As Integer, <Out()> ByVal oMachineInfo() As NPX_MachineInformation, ByRef oiGotCountOfMachineInfo As Integer) As Integer
       ''' <summary>
       ''' eTypeOfTargetSheet selects local (1), global (2) or both (3) sheets. The count comes back
       ''' through oCountOfSymbolSheet.
       ''' </summary>
       Public Declare Function NPX_GetCountOfSymbolSheet Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sMachineName As String, ByVal eTypeOfTargetSheet As E_eTypeOfTargetSheet, ByRef oCountOfSymbolSheet As Integer) As Integer
       Public Declare Function NPX_GetCountOfSymbolSheet Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByRef sMachineName As String, ByVal eTypeOfTargetSheet As E_eTypeOfTargetSheet, ByRef oCountOfSymbolSheet As Integer) As Integer
       ''' <summary>
       ''' Sheet records are 67 bytes each in the IntPtr forms. The array form copies results back
       ''' into NPX_SymbolSheetInformation elements, which need Initialize first.
       ''' </summary>
       Public Declare Function NPX_GetSymbolSheetInfo Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sMachineName As String, ByVal eTypeOfTargetSheet As E_eTypeOfTargetSheet, ByVal dwIndex As Integer, ByVal iMaxCountOfSheetInfo As Integer, ByVal oSheetInfo As IntPtr, ByRef oiGotCountOfSheetInfo As Integer) As Integer
       Public Declare Function NPX_GetSymbolSheetInfo Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByRef sMachineName As String, ByVal eTypeOfTargetSheet As E_eTypeOfTargetSheet, ByVal dwIndex As Integer, ByVal iMaxCountOfSheetInfo As Integer, ByVal oSheetInfo As IntPtr, ByRef oiGotCountOfSheetInfo As Integer) As Integer
       Public Declare Function NPX_GetSymbolSheetInfo Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal sMachineName As String, ByVal eTypeOfTargetSheet As E_eTypeOfTargetSheet, ByVal dwIndex As Integer, ByVal iMaxCountOfSheetInfo As Integer, <Out()> ByVal oSheetInfo() As NPX_SymbolSheetInformation, ByRef oiGotCountOfSheetInfo As Integer) As Integer
       ''' <summary>
       ''' The IntPtr forms need a 514-byte buffer for one NPX_ProtoclDriverInformation.
       ''' </summary>
       Public Declare Function NPX_GetProtoclDriverInfo Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sMachineName As String, ByVal oProtocolInfo As IntPtr) As Integer
       Public Declare Function NPX_GetProtoclDriverInfo Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByRef sMachineName As String, ByVal oProtocolInfo As IntPtr) As Integer
       ''' <summary>
       ''' The structure is passed ByRef, so the marshaler copies it out and back. Its 514-byte
       ''' array must already be sized by Initialize.
       ''' </summary>
       Public Declare Function NPX_GetProtoclDriverInfo Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal sMachineName As String, ByRef oProtocolInfo As NPX_ProtoclDriverInformation) As Integer
       ''' <summary>
       ''' Same argument pattern as GetSymbolInformation with one extra ByRef Integer, oPtrComments.
       ''' LPCSTRToVariantString below takes an Integer of that same type.
       ''' </summary>
       Public Declare Function NPX_GetSymbolInformationWithComment Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByVal iMaxCountOfSymbolMember As Integer, ByRef osSymbolSheetName As String, ByVal oSymbolInformation As IntPtr, ByRef oiGotCountOfSymbolMember As Integer, ByRef oPtrComments As Integer) As Integer
       Public Declare Function NPX_GetSymbolInformationWithComment Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, ByRef sSymbolName As String, ByVal iMaxCountOfSymbolMember As Integer, ByRef osSymbolSheetName As String, ByVal oSymbolInformation As IntPtr, ByRef oiGotCountOfSymbolMember As Integer, ByRef oPtrComments As Integer) As Integer
       Public Declare Function NPX_GetSymbolInformationWithComment Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, ByVal sSymbolName As IntPtr, ByVal iMaxCountOfSymbolMember As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef osSymbolSheetName As String, ByVal oSymbolInformation As IntPtr, ByRef oiGotCountOfSymbolMember As Integer, ByRef oPtrComments As Integer) As Integer
       ''' <summary>
       ''' Takes a source held in an Integer and fills an Object marshaled as a VARIANT
       ''' (UnmanagedType.Struct).
       ''' </summary>
       Public Declare Function LPCSTRToVariantString Lib "ProEasy.DLL" (ByVal sSrcString As Integer, <MarshalAs(UnmanagedType.Struct)> ByRef vtDisString As Object) As Integer

       ''' <summary>
       ''' Shows a dialog for a node given as an IntPtr to an ANSI string. The chosen device name,
       ''' the last tab shown and the EasyCalcDialogState (16 bytes) come back through the ByRef
       ''' arguments.
       ''' </summary>
       Public Declare Function EasyShowCalcDialog Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByRef sMachineName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sInitDevName As String, ByVal dwDialogMode As Integer, ByVal wAppKind As Short, ByVal bCanSelectGroup As Integer, ByVal dwSymbolMode As Integer, ByVal hWndCtl As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef osDevName As String, ByRef obLastShowTab As Byte, ByRef st As EasyCalcDialogState) As Integer

       ''' <summary>
       ''' Fills one 80-byte NPX_NodeInformation at oNodeInfo. The two overloads differ only in
       ''' whether the node name is a String or an IntPtr.
       ''' </summary>
       Public Declare Function NPX_GetNodeInfoFromNodeName Lib "ProEasy.DLL" (ByRef sNodeName As String, ByVal oNodeInfo As IntPtr) As Integer
       Public Declare Function NPX_GetNodeInfoFromNodeName Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, ByVal oNodeInfo As IntPtr) As Integer

       ''' <summary>
       ''' Fills one 132-byte NPX_MachineInformation at oMachineInfo. The overloads are chosen by
       ''' whether the node name is a String or an IntPtr.
       ''' </summary>
       Public Declare Function NPX_GetMachineInfoFromMachineName Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sMachineName As String, ByVal oMachineInfo As IntPtr) As Integer
   Public Declare Function NPX_GetMachineInfoFromMachineName Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByRef sMachineName As String, ByVal oMachineInfo As IntPtr) As Integer

#End Region

End Module
