' Declares the managed side of the native library ProEasy.DLL: named numeric codes for data kinds,
' backup types, log levels, polling and time-bar states, plus Declare entries that Visual Basic
' turns into platform-invoke calls. Every entry returns an Integer. Values cross by value, through
' a ByRef first element, as Object variants, or as IntPtr buffers the caller allocates and frees.
' Many operations come in pairs: a plain entry, and an M entry that takes the Integer from
' CreateProServerHandle as its first argument, so that value must exist before any M call and is
' given back through DeleteProServerHandle. Other groups follow the same pattern with their own
' Integer values (CSV, time-bar and cache-notify values) that one entry hands out and later
' entries take back. The two structures at the end fix byte layouts for symbol and directory
' records.
Imports System.Runtime.InteropServices

''' <summary>
''' Being a Module, every constant, Declare and structure here is shared and reachable by bare name
''' across the project, so a rename touches every caller. Each Declare binds to the export of the
''' same name, or to its Alias where one is given. The DLL is only loaded on the first call, so a
''' missing DLL or export shows up at that call as an exception, not at startup.
''' </summary>
Module modProEasy

	''' <summary>
	''' Data-kind codes for the Short wAppKind parameters of the Variant read and write entries,
	''' PS_EntryCacheRecord and StrDataToVariant, and for the kind that EasyGetAppKind returns
	''' through owAppKind and SymbolInformation.m_wAppKind carries. 0 means no kind. 1 to 20 run
	''' without gaps, so a range test 1 To 20 covers exactly the plain kinds, while Group,
	''' SymbolSheet and BOOL lie outside it.
	''' </summary>
	Public Const EASY_AppKind_NULL As Short = 0
	Public Const EASY_AppKind_Bit As Short = 1 ' 1: BIT (16-bits) ON/OFF 制御を行います 
	Public Const EASY_AppKind_SignedWord As Short = 2 ' 2: SIGNED WORD (16-bits) 符号付き整数 
	Public Const EASY_AppKind_UnsignedWord As Short = 3 ' 3: UNSIGNED WORD (16-bits) 符号なし整数 
	Public Const EASY_AppKind_HexWord As Short = 4 ' 4: HEX WORD (16-bits) 16 進整数 
	''' <summary>
	''' BCD keeps one decimal digit in each 4-bit nibble, so a 16-bit BCD word spans 0 to 9999, and
	''' decimal 1234 sits in it as the bit pattern &amp;H1234 (4660), not as &amp;H04D2.
	''' </summary>
	Public Const EASY_AppKind_BCDWord As Short = 5 ' 5: BCD WORD (16-bits) ＢＣＤコード整数 
	Public Const EASY_AppKind_SignedDWord As Short = 6 ' 6: SIGNED DOUBLE WORD (32-bits) 符号付き整数 
	Public Const EASY_AppKind_UnsignedDWord As Short = 7 ' 7: UNSIGNED DOUBLE WORD (32-bits) 符号なし整数 
	Public Const EASY_AppKind_HexDWord As Short = 8 ' 8: HEX DOUBLE WORD (32-bits) 16 進整数 
	Public Const EASY_AppKind_BCDDWord As Short = 9 ' 9: BCD DOUBLE WORD (32-bits) ＢＣＤコード整数 
	''' <summary>
	''' Widths line up with the typed entries further down: the 32-bit FLOAT matches the Single of
	''' the Float entries, and the 64-bit REAL matches the Double of the Double entries.
	''' </summary>
	Public Const EASY_AppKind_Float As Short = 10 '10: FLOAT (32-bits) 実数（浮動小数点データ） 
	Public Const EASY_AppKind_Real As Short = 11 '11: REAL (64-bits) 実数（倍精度浮動小数点データ） 
	Public Const EASY_AppKind_Str As Short = 12 '12: STRING (8-bit code; 文字列（半角 ASCII 文字）
	Public Const EASY_AppKind_SignedByte As Short = 13 '13: SIGNED BYTE 符号付き整数（１バイト整数）
	Public Const EASY_AppKind_UnsignedByte As Short = 14 '14: UNSIGNED BYTE 符号なし整数（１バイト整数）
	Public Const EASY_AppKind_HexByte As Short = 15 '15: HEX BYTE 16 進整数（１バイト整数）
	Public Const EASY_AppKind_BCDByte As Short = 16 '16: BCD BYTE BCD コード整数（１バイト整数）
	Public Const EASY_AppKind_TIME As Short = 17 '17: TIME    (16-bits) (BCD) 時間 
	Public Const EASY_AppKind_TIME_OF_DAY As Short = 18 '18: TIME OF DAY    (32-bits) (BCD) 時刻 
	Public Const EASY_AppKind_DATE As Short = 19 '19: DATE    (16-bits) (BCD) 日付 
	Public Const EASY_AppKind_DATE_AND_TIME As Short = 20 '20: DATE AND TIME    (64-bits) (BCD) 日付・時刻 
	''' <summary>
	''' With the S suffix, &amp;H8000S is a Short literal whose value is -32768, the sign bit alone.
	''' Widening it to Integer gives -32768, not 32768, so test for it with And instead of comparing
	''' against a positive number.
	''' </summary>
	Public Const EASY_AppKind_Group As Short = &H8000S ' グループ指定
	''' <summary>
	''' &amp;H9000S is -28672 and contains the same &amp;H8000 bit as EASY_AppKind_Group, so (kind
	''' And EASY_AppKind_Group) &lt;&gt; 0 is true for both; only a full comparison tells Group and
	''' SymbolSheet apart.
	''' </summary>
	Public Const EASY_AppKind_SymbolSheet As Short = &H9000S ' シンボルを指定します。
	''' <summary>
	''' &amp;H201 is 513: positive, and outside both the 1–20 run and the high-bit values.
	''' </summary>
	Public Const EASY_AppKind_BOOL As Short = &H201
	''' <summary>
	''' Codes for the Integer iBackupDataType of the backup read and write entries. They are
	''' declared Short and widen implicitly when passed there.
	''' </summary>
	Public Const EASY_BackupDataType_FILING As Short = &H1
	Public Const EASY_BackupDataType_LOG As Short = &H2
	Public Const EASY_BackupDataType_TREND As Short = &H3
	Public Const EASY_BackupDataType_SAMPLING As Short = &H4
	''' <summary>
	''' ALARMHISTRY (6) and ALARMLOG (7) share their values with ALARMBLOCK2 and ALARMBLOCK3 below.
	''' A received 6 or 7 therefore cannot be mapped back to a single name, and in a Select Case
	''' listing both constants only the first matching Case runs.
	''' </summary>
	Public Const EASY_BackupDataType_ALARMHISTRY As Short = &H6
	Public Const EASY_BackupDataType_ALARMLOG As Short = &H7
	Public Const EASY_BackupDataType_ALARMBLOCK1 As Short = &H5
	Public Const EASY_BackupDataType_ALARMBLOCK2 As Short = &H6
	Public Const EASY_BackupDataType_ALARMBLOCK3 As Short = &H7
	Public Const EASY_BackupDataType_ALARMBLOCK4 As Short = &H8
	Public Const EASY_BackupDataType_ALARMBLOCK5 As Short = &H9
	Public Const EASY_BackupDataType_ALARMBLOCK6 As Short = &HA
	Public Const EASY_BackupDataType_ALARMBLOCK7 As Short = &HB
	Public Const EASY_BackupDataType_ALARMBLOCK8 As Short = &HC
	''' <summary>
	''' &amp;H8002S is -32766 as a Short. When it is passed to the Integer iBackupDataType it widens
	''' with its sign to -32766 (bit pattern &amp;HFFFF8002), not to 32770.
	''' </summary>
	Public Const EASY_BackupDataType_SAMPLING_With_Group As Short = &H8002S
	''' <summary>
	''' Rewrite (0) and Append (1) are the two values for the iSaveMode parameter of
	''' EasyBackupDataRead and its Ex and M forms.
	''' </summary>
	Public Const EASY_BackupDataType_SaveMode_Rewrite As Short = &H0
	Public Const EASY_BackupDataType_SaveMode_Append As Short = &H1
	''' <summary>
	''' Each level is one distinct bit, from &amp;H1 to &amp;H80 (128). All eight fit the Byte
	''' bLevel of EasyOutputLog, and a constant within range converts to Byte without a cast.
	''' </summary>
	Public Const EASY_LogLevel_SysMessage As Short = &H1
	Public Const EASY_LogLevel_SysError As Short = &H2
	Public Const EASY_LogLevel_AppError As Short = &H4
	Public Const EASY_LogLevel_AppStart As Short = &H8
	Public Const EASY_LogLevel_AppEnd As Short = &H10
	Public Const EASY_LogLevel_AppWarning As Short = &H20
	Public Const EASY_LogLevel_AppMessage1 As Short = &H40
	Public Const EASY_LogLevel_AppMessage2 As Short = &H80
	''' <summary>
	''' Every PDB code is a single distinct bit, so several can share one value and each is tested
	''' with And. Codes up to &amp;H4000 (16384) fit a Short. From &amp;H10000 (65536) upward they
	''' exceed Short's limit of 32767, which is why those are declared Integer.
	''' </summary>
	Public Const PDB_CODE_START_POLLING_DB As Short = &H1
	Public Const PDB_CODE_STOP_POLLING_DB As Short = &H2
	Public Const PDB_CODE_SLIDER_MOVE As Short = &H10
	Public Const PDB_CODE_START_TIMEBAR_PLAY As Short = &H20
	Public Const PDB_CODE_STOP_TIMEBAR_PLAY As Short = &H40
	Public Const PDB_CODE_CHANGED_LINK_COUNT As Short = &H80
	Public Const PDB_CODE_OPEN_DB As Short = &H100
	Public Const PDB_CODE_CLOSE_DB As Short = &H200
	Public Const PDB_CODE_CHANGE_DB As Short = &H400
	Public Const PDB_CODE_CHANGE_DB_ERROR As Short = &H800
	Public Const PDB_CODE_CHECK_EXISTENCE As Short = &H1000
	Public Const PDB_CODE_SAMPLING_TIME_OVER_RUN As Short = &H2000
	Public Const PDB_CODE_START_SAMPLING As Short = &H4000
	''' <summary>
	''' &amp;H10000 is 65536, one past the largest unsigned 16-bit value, so this and the following
	''' codes live in the upper 16 bits of an Integer and are lost if cast to Short.
	''' </summary>
	Public Const PDB_CODE_TEST_POLLING As Integer = &H10000
	Public Const PDB_CODE_ONE_TIME_POLLING As Integer = &H20000
	Public Const PDB_CODE_GET_ONE_RECORD As Integer = &H40000
	Public Const PDB_CODE_TIMEBAR_NOW_MODE As Integer = &H80000
	Public Const PDB_CODE_REBUILT_DB_FILE As Integer = &H100000
	''' <summary>
	''' Three independent bits, each paired with a zero-valued opposite: bit 0 chooses popup or
	''' child, bit 1 hides the DB button, bit 2 hides the dialog. Taking one choice from each pair
	''' and combining them with Or gives a value from 0 to 7; for example CHILD Or HIDE_DB_BUTTON Or
	''' HIDE_DIALOG = 1 Or 2 Or 4 = 7. Because the SHOW values are 0, leaving a choice out means its
	''' default.
	''' </summary>
	Public Const EASY_DS_POPUP As Short = &H0
	Public Const EASY_DS_CHILD As Short = &H1
	Public Const EASY_DS_SHOW_DB_BUTTON As Short = &H0
	Public Const EASY_DS_HIDE_DB_BUTTON As Short = &H2
	Public Const EASY_DS_SHOW_DIALOG As Short = &H0
	Public Const EASY_DS_HIDE_DIALOG As Short = &H4
	''' <summary>
	''' Polling states 0 to 4 are consecutive codes, not bits, so compare them with =. A test with
	''' And fails here, because Closed (3) And Wait (1) is nonzero.
	''' </summary>
	Public Const PDB_PollingStatus_Stop As Short = &H0
	Public Const PDB_PollingStatus_Wait As Short = &H1
	Public Const PDB_PollingStatus_NowSampling As Short = &H2
	Public Const PDB_PollingStatus_Closed As Short = &H3
	Public Const PDB_PollingStatus_Cancel As Short = &H4
	''' <summary>
	''' Time-bar position states 0 to 3 are plain consecutive codes, compared with = just like the
	''' polling states.
	''' </summary>
	Public Const EASY_TB_STATUS_NOW As Short = &H0
	Public Const EASY_TB_STATUS_PAST As Short = &H1
	Public Const EASY_TB_STATUS_INDEX As Short = &H2
	Public Const EASY_TB_STATUS_LAST_READ As Short = &H3
	''' <summary>
	''' Write-mode codes 0 to 3, again consecutive codes rather than bit flags.
	''' </summary>
	Public Const EASY_TB_WRITE_SKIP As Short = &H0
	Public Const EASY_TB_WRITE_ERROR As Short = &H1
	Public Const EASY_TB_WRITE_DATA_BASE As Short = &H2
	Public Const EASY_TB_WRITE_GP As Short = &H3

	''''Easy funtions'''
	Declare Function EasyGetSystemStatus Lib "ProEasy.DLL" () As Integer ' ソフトウェアパッケージの現在の状態を調べます。 
	''' <summary>
	''' A Declare with no Unicode or Auto modifier uses ANSI string marshaling, so node, device and
	''' file names reach the DLL as 8-bit text. Characters outside the system code page are
	''' converted on the way. ByRef string parameters let the text the DLL produces come back into
	''' the caller's variable.
	''' </summary>
	Declare Function EasyLoadErrorMessage Lib "ProEasy.DLL" (ByVal iErrorCode As Integer, ByRef osErrorMessage As String) As Integer ' エラー番号に対応するエラーメッセージを取得します。 
	Declare Function EasyInit Lib "ProEasy.DLL" () As Integer ' プロジェクトを作成します。 
	Declare Function EasyTerm Lib "ProEasy.DLL" () As Integer ' プロジェクトを削除します。 
	Declare Function EasyOutputLog Lib "ProEasy.DLL" (ByVal bLevel As Byte, ByVal sPrompt As String, ByVal sMessage As String) As Integer ' アプリケーションの実行状態に関する情報を publicned ログ表示に表示します。 
	Declare Function EasyOutputLogClear Lib "ProEasy.DLL" () As Integer ' publicned ログ表示画面のクリアを行います。 
	''' <summary>
	''' In the typed write entries, the data parameter is ByRef to a single value, so only that
	''' variable's address reaches the DLL, while wCount travels separately. Nothing on the managed
	''' side ties wCount to how many values sit at that address. Where more than one value is meant,
	''' the argument has to be the first element of an array at least wCount long, for example
	''' arr(0) of a Short array.
	''' </summary>
	Declare Function WriteDeviceBit Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）のビット型デバイスに対して書き込みを行います。 
	Declare Function WriteDevice16 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型デバイスに対して書き込みを行います。 
	Declare Function WriteDevice32 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceBCD16 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型ＢＣＤデバイスに対して書き込みを行います。 
	Declare Function WriteDeviceBCD32 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型ＢＣＤデバイスに対して書き込みを行います。 
	Declare Function WriteDeviceFloat Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pflData As Single, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の単精度実数型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceDouble Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdbData As Double, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の倍精度実数型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceStr Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef psData As String, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の文字列型デバイスに対して書き込みを行います。 
	''' <summary>
	''' Object passed ByRef marshals as a COM VARIANT in both directions, so this one entry covers
	''' every data kind. The Short wAppKind, one of the EASY_AppKind codes, is passed alongside it.
	''' </summary>
	Declare Function WriteDeviceVariant Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pvData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer ' ＰＬＣ（演算を行う CPU）のデバイスに対して書き込みを行います。 
	''' <summary>
	''' The D-suffixed entries repeat the plain signatures exactly but bind to separate exports, so
	''' switching between a plain and a D form changes only which export runs.
	''' </summary>
	Declare Function WriteDeviceBitD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）のビット型デバイスに対して書き込みを行います。 
	Declare Function WriteDevice16D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型デバイスに対して書き込みを行います。 
	Declare Function WriteDevice32D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceBCD16D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型ＢＣＤデバイスに対して書き込みを行います。 
	Declare Function WriteDeviceBCD32D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型ＢＣＤデバイスに対して書き込みを行います。 
	Declare Function WriteDeviceFloatD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pflData As Single, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の単精度実数型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceDoubleD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdbData As Double, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の倍精度実数型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceStrD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef psData As String, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の文字列型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceVariantD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pvData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer ' ＰＬＣ（演算を行う CPU）のデバイスに対して書き込みを行います。 
	''' <summary>
	''' The read entries mirror the writes: the ByRef argument receives the values in place. Because
	''' Short is signed, an unsigned 16-bit device value of 40000 arrives as -25536. CInt(value) And
	''' &amp;HFFFF recovers 40000, since -25536 widens to &amp;HFFFF9C40 and masking leaves
	''' &amp;H9C40.
	''' </summary>
	Declare Function ReadDeviceBit Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）のビット型デバイスに対して読み込みを行います。 
	Declare Function ReadDevice16 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型デバイスに対して読み込みを行います。 
	Declare Function ReadDevice32 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef odwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceBCD16 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型ＢＣＤデバイスに対して読み込みを行います。 
	Declare Function ReadDeviceBCD32 Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef odwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型ＢＣＤデバイスに対して読み込みを行います。 
	Declare Function ReadDeviceFloat Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef oflData As Single, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の単精度実数型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceDouble Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef odbData As Double, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の倍精度実数型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceStr Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef osData As String, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の文字列型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceVariant Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef ovData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer ' ＰＬＣ（演算を行う CPU）のデバイスに対して読み込みを行います。 
	Declare Function ReadDeviceBitD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）のビット型デバイスに対して読み込みを行います。 
	Declare Function ReadDevice16D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型デバイスに対して読み込みを行います。 
	Declare Function ReadDevice32D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef odwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceBCD16D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型ＢＣＤデバイスに対して読み込みを行います。 
	Declare Function ReadDeviceBCD32D Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef odwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型ＢＣＤデバイスに対して読み込みを行います。 
	Declare Function ReadDeviceFloatD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef oflData As Single, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の単精度実数型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceDoubleD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef odbData As Double, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の倍精度実数型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceStrD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef osData As String, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の文字列型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceVariantD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef ovData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer ' ＰＬＣ（演算を行う CPU）のデバイスに対して読み込みを行います。 
	''' <summary>
	''' sSaveFileName and sNodeName are passed as ANSI strings, iBackupDataType takes an
	''' EASY_BackupDataType code, and iSaveMode takes Rewrite or Append. The Ex form also passes the
	''' Integers iNumber and iStringTable by value.
	''' </summary>
	Declare Function EasyBackupDataRead Lib "ProEasy.DLL" (ByRef sSaveFileName As String, ByRef sNodeName As String, ByVal iBackupDataType As Integer, ByVal iSaveMode As Integer) As Integer ' 異常状態解析手順のためのデータ読み込みを行います。 
	Declare Function EasyBackupDataReadEx Lib "ProEasy.DLL" (ByRef sSaveFileName As String, ByRef sNodeName As String, ByVal iBackupDataType As Integer, ByVal iSaveMode As Integer, ByVal iNumber As Integer, ByVal iStringTable As Integer) As Integer ' 異常状態解析手順のためのデータ読み込みを行います。 
	Declare Function EasyBackupDataWrite Lib "ProEasy.DLL" (ByRef sSourceFileName As String, ByRef sNodeName As String, ByVal iBackupDataType As Integer) As Integer ' 異常状態解析手順のために読み込んだデータを書き込みます。 
	Declare Function EasyLoadNetworkProject Lib "ProEasy.DLL" (ByRef sDBName As String, ByVal dwSetOrAdd As Integer) As Integer ' 共用データベースのプロジェクトとリンクさせるために共用のグローバリパラメータファイルをロードします。 
	Declare Function EasyGetAppKind Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sDeviceName As String, ByRef owAppKind As Short) As Integer ' デバイスのデバイスコードを取得します。 
	Declare Function EasyGetIPAdr Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef osIPAdr As String, ByRef odwExPLCType As Integer) As Integer ' 現在のインターフェイスモジュールの IP アドレスを取得します。 
	''' <summary>
	''' EasySetWaitType and EasyGetWaitType form a setter and getter pair. The getter returns the
	''' wait type as its Integer result instead of through a ByRef parameter, and both have M twins.
	''' </summary>
	Declare Function EasySetWaitType Lib "ProEasy.DLL" (ByVal dwWaitType As Integer) As Integer ' 共用データベースとの待ち合わせ方法の設定を行います。 
	Declare Function EasyGetWaitType Lib "ProEasy.DLL" () As Integer ' 共用データベースとの待ち合わせ方法を取得します。 
	''' <summary>
	''' CreateProServerHandle returns the Integer that every M entry takes as hProServer. A caller
	''' keeps that value from creation, passes the same one to each M call, and hands it to
	''' DeleteProServerHandle when done.
	''' </summary>
	Declare Function CreateProServerHandle Lib "ProEasy.DLL" () As Integer ' ソフトウェアパッケージと通信するためのデータセットを作成します。 
	Declare Function DeleteProServerHandle Lib "ProEasy.DLL" (ByVal hProServer As Integer) As Integer ' ソフトウェアパッケージと通信するために作成したデータセットを削除します。 
	''' <summary>
	''' Each M entry repeats a plain signature with hProServer added in front, so converting a call
	''' between the two forms means adding or dropping that one leading argument.
	''' </summary>
	Declare Function WriteDeviceBitM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）のビット型デバイスに対して書き込みを行います。 
	Declare Function WriteDevice16M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型デバイスに対して書き込みを行います。 
	Declare Function WriteDevice32M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceBCD16M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型ＢＣＤデバイスに対して書き込みを行います。 
	Declare Function WriteDeviceBCD32M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型ＢＣＤデバイスに対して書き込みを行います。 
	Declare Function WriteDeviceFloatM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pflData As Single, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の単精度実数型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceDoubleM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdbData As Double, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の倍精度実数型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceStrM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef psData As String, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の文字列型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceVariantM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pvData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer ' ＰＬＣ（演算を行う CPU）のデバイスに対して書き込みを行います。 
	Declare Function WriteDeviceBitDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）のビット型デバイスに対して書き込みを行います。 
	Declare Function WriteDevice16DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型デバイスに対して書き込みを行います。 
	Declare Function WriteDevice32DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceBCD16DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型ＢＣＤデバイスに対して書き込みを行います。 
	Declare Function WriteDeviceBCD32DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型ＢＣＤデバイスに対して書き込みを行います。 
	Declare Function WriteDeviceFloatDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pflData As Single, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の単精度実数型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceDoubleDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdbData As Double, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の倍精度実数型デバイスに対して書き込みを行います。 
	Declare Function WriteDeviceStrDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef psData As String, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の文字列型デバイスに対して書き込みを行います。 
	''' <summary>
	''' Here the strings carry MarshalAs LPStr, an ANSI null-terminated string, and the Object
	''' carries MarshalAs Struct, which for an Object means a COM VARIANT, the same as Object's
	''' platform-invoke default.
	''' </summary>
	Declare Function WriteDeviceVariantDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sDeviceName As String, <MarshalAs(UnmanagedType.Struct)> ByRef pvData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer ' ＰＬＣ（演算を行う CPU）のデバイスに対して書き込みを行います。 
	Declare Function ReadDeviceBitM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）のビット型デバイスに対して読み込みを行います。 
	Declare Function ReadDevice16M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型デバイスに対して読み込みを行います。 
	Declare Function ReadDevice32M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceBCD16M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型ＢＣＤデバイスに対して読み込みを行います。 
	Declare Function ReadDeviceBCD32M Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型ＢＣＤデバイスに対して読み込みを行います。 
	Declare Function ReadDeviceFloatM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pflData As Single, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の単精度実数型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceDoubleM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdbData As Double, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の倍精度実数型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceStrM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef psData As String, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の文字列型デバイスに対して読み込みを行います。 
	''' <summary>
	''' ReadDeviceVariantM is declared twice for the same export. Visual Basic picks the overload
	''' from the fourth argument: an Object selects this form, an IntPtr selects the next one.
	''' </summary>
	Declare Function ReadDeviceVariantM Lib "ProEasy.DLL" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sDeviceName As String, <MarshalAs(UnmanagedType.Struct)> ByRef pvData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer ' ＰＬＣ（演算を行う CPU）のデバイスに対して読み込みを行います。 
	''' <summary>
	''' In the IntPtr form the caller provides memory for a native VARIANT. For example, it
	''' allocates with Marshal.AllocCoTaskMem, fills the memory with
	''' Marshal.GetNativeVariantForObject, reads the result back with
	''' Marshal.GetObjectForNativeVariant, and frees it afterwards. The marshaler performs none of
	''' those steps for an IntPtr.
	''' </summary>
	Declare Function ReadDeviceVariantM Lib "ProEasy.DLL" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sDeviceName As String, ByVal pvData As IntPtr, ByVal wCount As Short, ByVal wAppKind As Short) As Integer
	Declare Function ReadDeviceBitDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）のビット型デバイスに対して読み込みを行います。 
	Declare Function ReadDevice16DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型デバイスに対して読み込みを行います。 
	Declare Function ReadDevice32DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceBCD16DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pwData As Short, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の１６ビット型ＢＣＤデバイスに対して読み込みを行います。 
	Declare Function ReadDeviceBCD32DM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdwData As Integer, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の３２ビット型ＢＣＤデバイスに対して読み込みを行います。 
	Declare Function ReadDeviceFloatDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pflData As Single, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の単精度実数型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceDoubleDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef pdbData As Double, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の倍精度実数型デバイスに対して読み込みを行います。 
	Declare Function ReadDeviceStrDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef psData As String, ByVal wCount As Short) As Integer ' ＰＬＣ（演算を行う CPU）の文字列型デバイスに対して読み込みを行います。 
	''' <summary>
	''' Same pairing as ReadDeviceVariantM: an Object argument selects this declaration, an IntPtr
	''' argument the one below.
	''' </summary>
	Declare Function ReadDeviceVariantDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sDeviceName As String, <MarshalAs(UnmanagedType.Struct)> ByRef pvData As Object, ByVal wCount As Short, ByVal wAppKind As Short) As Integer ' ＰＬＣ（演算を行う CPU）のデバイスに対して読み込みを行います。 
	Declare Function ReadDeviceVariantDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sDeviceName As String, ByVal pvData As IntPtr, ByVal wCount As Short, ByVal wAppKind As Short) As Integer
	Declare Function EasyBackupDataReadM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sSaveFileName As String, ByRef sNodeName As String, ByVal iBackupDataType As Integer, ByVal iSaveMode As Integer) As Integer ' 異常状態解析手順のためのデータ読み込みを行います。 
	''' <summary>
	''' The two EasyBackupDataReadExM overloads differ only in how the file and node names cross.
	''' This one marshals managed strings; the next takes pointers.
	''' </summary>
	Declare Function EasyBackupDataReadExM Lib "ProEasy.DLL" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sSaveFileName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, ByVal iBackupDataType As Integer, ByVal iSaveMode As Integer, ByVal iNumber As Integer, ByVal iStringTable As Integer) As Integer ' 異常状態解析手順のためのデータ読み込みを行います。 
	''' <summary>
	''' Here both names are pointers the caller creates, for example with
	''' Marshal.StringToHGlobalAnsi, and must release with Marshal.FreeHGlobal once the call
	''' returns.
	''' </summary>
	Declare Function EasyBackupDataReadExM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal sSaveFileName As IntPtr, ByVal sNodeName As IntPtr, ByVal iBackupDataType As Integer, ByVal iSaveMode As Integer, ByVal iNumber As Integer, ByVal iStringTable As Integer) As Integer
	Declare Function EasyBackupDataWriteM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sSourceFileNamee As String, ByRef sNodeName As String, ByVal BackupDataType As Integer) As Integer ' 異常状態解析手順のために読み込んだデータを書き込みます。 
	Declare Function EasyLoadNetworkProjectM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sDBName As String, ByVal dwSetOrAdd As Integer) As Integer ' 共用データベースのプロジェクトとリンクさせるために共用のグローバリパラメータファイルをロードします。 
	Declare Function EasyGetAppKindM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sDeviceName As String, ByRef wAppKind As Short) As Integer ' デバイスのデバイスコードを取得します。 
	Declare Function EasyGetIPAdrM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef osIPAdr As String, ByRef oExPLCType As Integer) As Integer ' 現在のインターフェイスモジュールの IP アドレスを取得します。 
	Declare Function EasySetWaitTypeM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal dwWaitType As Integer) As Integer ' 共用データベースとの待ち合わせ方法の設定を行います。 
	Declare Function EasyGetWaitTypeM Lib "ProEasy.DLL" (ByVal hProServer As Integer) As Integer ' 共用データベースとの待ち合わせ方法を取得します。 
	''' <summary>
	''' Building CSV text threads one Integer through a fixed sequence. ToCSVStart returns it;
	''' ShortToCSV, LongToCSV, DoubleToCSV and StrToCSV each take it by value to add one value;
	''' ToCSVEnd takes it last and returns the finished text through pbstrData. For example, Start,
	''' then LongToCSV 12, then StrToCSV "A", then End yields text holding two fields.
	''' </summary>
	Declare Function ToCSVStart Lib "ProEasy.DLL" () As Integer ' ＣＳＶデータの任意の開始書式と任意のデータの追加を行います。 
	Declare Function ShortToCSV Lib "ProEasy.DLL" (ByVal hCsv As Integer, ByVal stData As Short) As Integer ' ＣＳＶデータの任意の開始書式と任意のデータの追加を行います。 
	Declare Function LongToCSV Lib "ProEasy.DLL" (ByVal hCsv As Integer, ByVal lData As Integer) As Integer ' ＣＳＶデータの任意の開始書式と任意のデータの追加を行います。 
	Declare Function DoubleToCSV Lib "ProEasy.DLL" (ByVal hCsv As Integer, ByVal dbData As Double) As Integer ' ＣＳＶデータの任意の開始書式と任意のデータの追加を行います。 
	Declare Function StrToCSV Lib "ProEasy.DLL" (ByVal hCsv As Integer, ByVal bstrData As String) As Integer ' ＣＳＶデータの任意の開始書式と任意のデータの追加を行います。 
	Declare Function ToCSVEnd Lib "ProEasy.DLL" (ByVal hCsv As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef pbstrData As String) As Integer ' ＣＳＶデータの任意の開始書式と任意のデータの追加を行います。 
	''' <summary>
	''' Parsing runs the other way. CSVToStart takes the text and returns an Integer, and
	''' CSVToShort, CSVToLong, CSVToDouble and CSVToStr take that Integer ByRef, so the DLL may
	''' update it from field to field. IsCSVEnd and CSVToEnd take it by value. The caller should
	''' pass the same variable to each reader so that any update carries over.
	''' </summary>
	Declare Function CSVToStart Lib "ProEasy.DLL" (ByVal sData As String) As Integer ' 1 ﾌｨｰﾙﾄ 分のデータを読み込みます。 
	Declare Function CSVToShort Lib "ProEasy.DLL" (ByRef phCsv As Integer, ByRef stData As Short) As Integer ' 1 ﾌｨｰﾙﾄ 分のデータを読み込みます。 
	Declare Function CSVToLong Lib "ProEasy.DLL" (ByRef phCsv As Integer, ByRef lData As Integer) As Integer ' 1 ﾌｨｰﾙﾄ 分のデータを読み込みます。 
	Declare Function CSVToDouble Lib "ProEasy.DLL" (ByRef phCsv As Integer, ByRef dbData As Double) As Integer ' 1 ﾌｨｰﾙﾄ 分のデータを読み込みます。 
	Declare Function CSVToStr Lib "ProEasy.DLL" (ByRef phCsv As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef obstrData As String) As Integer ' 1 ﾌｨｰﾙﾄ 分のデータを読み込みます。 
	Declare Function CSVToEnd Lib "ProEasy.DLL" (ByVal hCsv As Integer) As Integer ' 1 ﾌｨｰﾙﾄ 分のデータを読み込みます。 
	''' <summary>
	''' Converts the text sData into values of kind wAppKind. wDataCount is passed in, the results
	''' arrive in the VARIANT ovCvtData, and owCvtDataCount receives a Short count alongside them.
	''' </summary>
	Declare Function StrDataToVariant Lib "ProEasy.DLL" (ByRef sData As String, ByVal wAppKind As Short, ByVal wDataCount As Short, ByRef ovCvtData As Object, ByRef owCvtDataCount As Short) As Integer ' 文字列からデータに変換します。 
	Declare Function IsCSVEnd Lib "ProEasy.DLL" (ByVal hCsv As Integer) As Integer ' カレントフィールドが最終フィールドかを調べます。 
	Declare Function EasyIsCFCard Lib "ProEasy.DLL" (ByRef sNodeName As String) As Integer ' CF カードが接続されているかを調べます。 
	''' <summary>
	''' Both EasyIsCFCardM declarations name the same export through Alias. This one marshals the
	''' node name as an LPStr string; the next takes a caller-owned ANSI pointer.
	''' </summary>
	Declare Function EasyIsCFCardM Lib "ProEasy.DLL" Alias "EasyIsCFCardM" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String) As Integer ' CF カードが接続されているかを調べます。 
	Declare Function EasyIsCFCardM Lib "ProEasy.DLL" Alias "EasyIsCFCardM" (ByVal hProServer As Integer, ByVal sNodeName As IntPtr) As Integer ' CF カードが接続されているかを調べます。 
	Declare Function GetNodeProperty Lib "ProEasy.DLL" (ByRef sNodeName As String, ByVal dwTimeLimit As Integer, ByRef dwGPType As String, ByRef osSystemVersion As String, ByRef osComVersion As String, ByRef osECOMVersion As String) As Integer ' ノードのプロパティを取得します。 
	''' <summary>
	''' Four ByRef string outputs come back from this call, and dwTimeLimit is passed by value.
	''' dwGPType is declared As String despite its prefix, so it holds text. The overload below
	''' differs only in passing the node name as an IntPtr.
	''' </summary>
	Declare Function GetNodePropertyM Lib "ProEasy.DLL" Alias "GetNodePropertyM" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, ByVal dwTimeLimit As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef dwGPType As String, <MarshalAs(UnmanagedType.LPStr)> ByRef osSystemVersion As String, <MarshalAs(UnmanagedType.LPStr)> ByRef osComVersion As String, <MarshalAs(UnmanagedType.LPStr)> ByRef osECOMVersion As String) As Integer ' ノードのプロパティを取得します。 
	Declare Function GetNodePropertyM Lib "ProEasy.DLL" Alias "GetNodePropertyM" (ByVal hProServer As Integer, ByVal sNodeName As IntPtr, ByVal dwTimeLimit As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef dwGPType As String, <MarshalAs(UnmanagedType.LPStr)> ByRef osSystemVersion As String, <MarshalAs(UnmanagedType.LPStr)> ByRef osComVersion As String, <MarshalAs(UnmanagedType.LPStr)> ByRef osECOMVersion As String) As Integer ' ノードのプロパティを取得します。 
	''' <summary>
	''' EasyCreateTimeBar reports its new value through ohTimeBar and a separate code through
	''' odwErrorCode, both apart from the return value. Every later time-bar entry takes that value
	''' back by value as hTimeBar, up to and including EasyDestroyTimeBar.
	''' </summary>
	Declare Function EasyCreateTimeBar Lib "ProEasy.DLL" (ByRef ohTimeBar As Integer, ByRef odwErrorCode As Integer, ByRef sDataBaseFileName As String, ByVal hParentWnd As Integer, ByVal dwDlgStyle As Integer, ByVal dwWM_USER As Integer) As Integer ' データベースのタイムバーを作成します。 
	Declare Function EasyShowTimeBar Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByVal dwCmdShow As Integer) As Integer ' タイムバーを表示または非表示にします。 
	Declare Function EasyGetTimeBarWindowHandle Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer ' タイムバー（ダイアログ）のウィンドウハンドルを取得します。 
	''' <summary>
	''' Link and unlink each come as a plain form and an M form. The M forms take hProServer in
	''' addition to hTimeBar.
	''' </summary>
	Declare Function EasyLinkTimeBar Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer ' データベースとタイムバーをリンクさせます。 
	Declare Function EasyLinkTimeBarM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal hTimeBar As Integer) As Integer ' データベースとタイムバーをリンクさせます。 
	Declare Function EasyUnlinkTimeBar Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer ' タイムバーとのリンクを解除します。 
	Declare Function EasyUnlinkTimeBarM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal hTimeBar As Integer) As Integer ' タイムバーとのリンクを解除します。 
	Declare Function EasyDestroyTimeBar Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer ' 作成したタイムバーを削除します。 
	''' <summary>
	''' The four range times arrive as Integers. The Variant twin below returns the same four
	''' through Object variables that marshal as VARIANTs.
	''' </summary>
	Declare Function EasyGetTimeBarRange Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef odwStartTime As Integer, ByRef odwEndTime As Integer, ByRef odwLeftTime As Integer, ByRef odwRightTime As Integer) As Integer ' データベースの開始時間・終了時間、タイムバー 位置の左部分に設定している時間とタイムバー位置の右部分に設定している時間を取得します
	Declare Function EasyGetTimeBarRangeVariant Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef ovStartTime As Object, ByRef ovEndTime As Object, ByRef ovLeftTime As Object, ByRef ovRightTime As Object) As Integer ' データベースの開始時間・終了時間、タイムバー 位置の左部分に設定している時間とタイムバー位置の右部分に設定している時間を取得します
	Declare Function EasyBackwardConfirmation Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByVal dwAutoModeFlag As Integer, ByVal dwTime As Integer) As Integer ' タイムバーの位置設定を確定します。 
	''' <summary>
	''' EasyLockTimeBar and EasyUnlockTimeBar act on the same hTimeBar. A caller that locks should
	''' unlock on every path, for example in a Finally block.
	''' </summary>
	Declare Function EasyLockTimeBar Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer ' タイムバーをロックします。 
	Declare Function EasyUnlockTimeBar Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer ' タイムバーのロックを解除します。 
	Declare Function EasyDispDataBaseStatusDialog Lib "ProEasy.DLL" () As Integer ' データベース状態表示機能のダイアログを開きます。 
	Declare Function EasyChangeTimeBarDataBase Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef sDataBaseFileName As String) As Integer ' タイムバーで読み込みを行うデータベースを変更します。 
	Declare Function EasyTimeBarTestPolling Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer ' データベースに格納するデータの試行を行います。 
	Declare Function EasyTimeBarOneTimePolling Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer ' データベースにデータを 1 レコード格納します。 
	Declare Function EasyTimeBarPollingStart Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer ' データベースに連続格納を開始します。 
	Declare Function EasyTimeBarPollingStop Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer ' データベースに連続格納を中止します。 
	''' <summary>
	''' The status comes back through the ByRef odwDBStatus, separately from the Integer the call
	''' returns.
	''' </summary>
	Declare Function EasyGetTimeBarPollingStatus Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef odwDBStatus As Integer) As Integer ' データベースの状態を取得します。 
	Declare Function EasyGetDatabaseName Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef oDatabaseName As String) As Integer ' 指定されたタイムバーにリンクしているデータベース名を取得します。 
	Declare Function EasySetTimeBarPositionNow Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer ' タイムバーを最新時刻に移動します。 
	Declare Function EasySetTimeBarPositionTime Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByVal dwPosTime As Integer) As Integer ' タイムバーを指定された時刻に移動します。 
	''' <summary>
	''' vPosTime is an Object passed ByVal. It still marshals as a VARIANT going in, but nothing the
	''' DLL does to it comes back to the caller.
	''' </summary>
	Declare Function EasySetTimeBarPositionTimeVariant Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByVal vPosTime As Object) As Integer ' タイムバーを指定された時刻に移動します。 
	''' <summary>
	''' An index position is a file number plus an index within that file. EasyGetTimeBarMaxFileNo
	''' and EasyGetTimeBarMaxIndex report the counts those two numbers are measured against.
	''' </summary>
	Declare Function EasySetTimeBarPositionIndex Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByVal dwFileNo As Integer, ByVal dwIndex As Integer) As Integer ' タイムバーの位置を指定されたファイル番号とデータ番号の位置に移動します。 
	Declare Function EasySetTimeBarPositionLastRead Lib "ProEasy.DLL" (ByVal hTimeBar As Integer) As Integer ' タイムバーを最後に読込んだデータ位置に移動します。 
	Declare Function EasyGetTimeBarPositionStatus Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef odwStatus As Integer) As Integer ' タイムバーの位置状態を取得します。 
	Declare Function EasyGetTimeBarPositionTime Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef odwPosTime As Integer) As Integer ' タイムバーの現在時刻を取得します。 
	Declare Function EasyGetTimeBarPositionTimeVariant Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef ovPosTime As Object) As Integer ' タイムバーの現在時刻を取得します。 
	Declare Function EasyGetTimeBarPositionIndex Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef odwFileNo As Integer, ByRef odwIndex As Integer) As Integer ' タイムバーの現在の位置情報（ファイル番号とデータ番号）を取得します。 
	Declare Function EasyGetTimeBarMaxFileNo Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByRef odwMaxFileNo As Integer) As Integer ' データベースファイルに現在格納されているファイル数を取得します。 
	Declare Function EasyGetTimeBarMaxIndex Lib "ProEasy.DLL" (ByVal hTimeBar As Integer, ByVal dwFileNo As Integer, ByRef odwIndex As Integer) As Integer ' データベースの指定されたファイル番号に格納されている最大のデータの数を取得します。 
	''' <summary>
	''' The plain write-mode setter and getter take neither hTimeBar nor hProServer; their M twins
	''' take hProServer. The getter returns the mode through ByRef odwWriteMode.
	''' </summary>
	Declare Function EasySetTimeBarWriteMode Lib "ProEasy.DLL" (ByVal dwWriteMode As Integer) As Integer ' データベースへのデータの書き込み動作を設定します。 
	Declare Function EasySetTimeBarWriteModeM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal dwWriteMode As Integer) As Integer ' データベースへのデータの書き込み動作を設定します。 
	Declare Function EasyGetTimeBarWriteMode Lib "ProEasy.DLL" (ByRef odwWriteMode As Integer) As Integer ' データベースへのデータの書き込み動作を取得します。 
	Declare Function EasyGetTimeBarWriteModeM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef odwWriteMode As Integer) As Integer ' データベースへのデータの書き込み動作を取得します。 
	''' <summary>
	''' The two EasyGetListInCard overloads bind to one export. String arguments select this
	''' declaration; IntPtr arguments for the node and save-file names select the next, with those
	''' pointers allocated and freed by the caller.
	''' </summary>
	Declare Function EasyGetListInCard Lib "ProEasy.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sDirectory As String, ByRef oiCount As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sSaveFileName As String) As Integer ' フォルダー情報を取得します。 
	Declare Function EasyGetListInCard Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByRef sDirectory As String, ByRef oiCount As Integer, ByVal sSaveFileName As IntPtr) As Integer
	''' <summary>
	''' The Card file entries name a file by a type string plus a Short number. The InCfCard entries
	''' further down name it by folder and file-name strings instead.
	''' </summary>
	Declare Function EasyFileReadCard Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef pReadFileType As String, ByVal wReadFileNo As Short, ByRef sWriteFileName As String, ByRef odwFileSize As Integer) As Integer ' ファイルの読み込みを行います。 
	Declare Function EasyFileWriteCard Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef pReadFileName As String, ByRef sWriteFileType As String, ByVal wWriteFileNo As Short) As Integer ' ファイルの書き込みを行います。 
	''' <summary>
	''' The free space comes back through the ByRef oiUnallocated Integer. The M form below has an
	''' Alias overload that takes the node name as an IntPtr.
	''' </summary>
	Declare Function EasyGetCfFreeSpace Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef oiUnallocated As Integer) As Integer ' 指定ノードにインストールされている CF カードの空き容量を取得します。 
	Declare Function EasyGetCfFreeSpaceM Lib "ProEasy.DLL" Alias "EasyGetCfFreeSpaceM" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, ByRef oiUnallocated As Integer) As Integer ' 指定ノードにインストールされている CF カードの空き容量を取得します。 
	Declare Function EasyGetCfFreeSpaceM Lib "ProEasy.DLL" Alias "EasyGetCfFreeSpaceM" (ByVal hProServer As Integer, ByVal sNodeName As IntPtr, ByRef oiUnallocated As Integer) As Integer ' 指定ノードにインストールされている CF カードの空き容量を取得します。 
	''' <summary>
	''' There are four ways to read the node's time: as an Integer, as a VARIANT, as a string
	''' formatted by sFormat, or as that formatted text inside a VARIANT.
	''' </summary>
	Declare Function EasyGetGPTime Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef odwTime As Integer) As Integer ' GP の時刻を取得します。 
	Declare Function EasyGetGPTimeVariant Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef ovTime As Object) As Integer ' GP の時刻を取得します。 
	Declare Function EasyGetGPTimeString Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sFormat As String, ByRef osTime As String) As Integer ' GP の時刻を文字列で取得します。 
	Declare Function EasyGetGPTimeStringVariant Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sFormat As String, ByRef ovTime As Object) As Integer ' GP の時刻を文字列で取得します。 
	Declare Function EasyFileDeleteCard Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef pDeleteFileType As String, ByVal wDeleteFileNo As Short) As Integer ' ファイルの削除を行います。 
	Declare Function EasyGetListInCfCard Lib "ProEasy.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sDirectory As String, ByRef oiCount As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sSaveFileName As String) As Integer ' フォルダー情報を取得します。 
	Declare Function EasyGetListInCfCard Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByRef sDirectory As String, ByRef oiCount As Integer, ByVal sSaveFileName As IntPtr) As Integer
	''' <summary>
	''' Both EasyFileDeleteInCfCard declarations share one export.
	''' </summary>
	Declare Function EasyFileDeleteInCfCard Lib "ProEasy.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sFolderName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sFileName As String) As Integer ' CF カードのフォルダー内に保存されているファイル削除を行います。 
	''' <summary>
	''' In this overload, folder and file names go ByVal As String, which a Declare marshals as ANSI
	''' null-terminated text, and the node name goes as a caller-owned pointer.
	''' </summary>
	Declare Function EasyFileDeleteInCfCard Lib "ProEasy.DLL" Alias "EasyFileDeleteInCfCard" (ByVal sNodeName As IntPtr, ByVal sFolderName As String, ByVal sFileName As String) As Integer ' CF カードのフォルダー内に保存されているファイル削除を行います。 
	Declare Function EasyFileReadInCfCard Lib "ProEasy.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sFolderName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sFileName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sWriteFileName As String, ByRef odwFileSize As Integer) As Integer ' CF カード内に保存されているファイルの読み込みを行います。 
	Declare Function EasyFileReadInCfCard Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByRef sFolderName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sFileName As String, ByVal sWriteFileName As IntPtr, ByRef odwFileSize As Integer) As Integer
	''' <summary>
	''' Three EasyFileWriteInCfCard overloads share one export, and Visual Basic picks among them by
	''' argument types. All strings select this declaration; IntPtr node and IntPtr source select
	''' the next; a String node with an IntPtr source selects the last.
	''' </summary>
	Declare Function EasyFileWriteInCfCard Lib "ProEasy.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef pReadFileName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sFolderName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sFileName As String) As Integer ' カードにファイルの書き込みを行います。 
	Declare Function EasyFileWriteInCfCard Lib "ProEasy.DLL" Alias "EasyFileWriteInCfCard" (ByVal sNodeName As IntPtr, ByVal pReadFileName As IntPtr, ByVal sFolderName As String, ByVal sFileName As String) As Integer ' カードにファイルの書き込みを行います。 
	Declare Function EasyFileWriteInCfCard Lib "ProEasy.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, ByVal pReadFileName As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByRef sFolderName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sFileName As String) As Integer
	''' <summary>
	''' Every string here is ByRef without MarshalAs, so it uses the Declare default ANSI
	''' marshaling, unlike the LPStr-marked InCfCard entries above.
	''' </summary>
	Declare Function EasyFileRenameInCfCard Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sFolderName As String, ByRef sFileName As String, ByRef sFileRename As String) As Integer ' CF カード内に保存されているファイル名の変更を行います。 
	Declare Function EasyTermServer Lib "ProEasy.DLL" () As Integer ' フレームワーク上にマルチスレッド非同期 API 処理の終了を通知します。 
	''' <summary>
	''' The receiving window, message, wParam and lParam are all passed by value as Integers. The M
	''' form adds hProServer in front.
	''' </summary>
	Declare Function EasyNotifyFromServerEnd Lib "ProEasy.DLL" (ByVal hReceivedWnd As Integer, ByVal message As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer ' フレームワーク上にマルチスレッド非同期 API 処理の終了を通知します。 
	Declare Function EasyNotifyFromServerEndM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal hReceivedWnd As Integer, ByVal message As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer ' フレームワーク上にマルチスレッド非同期 API 処理の終了を通知します。 
	''' <summary>
	''' The Ex forms differ from EasyLoadErrorMessage by marking the output string LPStr. The ExM
	''' form also takes hProServer.
	''' </summary>
	Declare Function EasyLoadErrorMessageEx Lib "ProEasy.DLL" (ByVal iErrorCode As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef osErrorMessage As String) As Integer ' エラー番号に対応するエラーメッセージを取得します。 
	Declare Function EasyLoadErrorMessageExM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal iErrorCode As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef osErrorMessage As String) As Integer ' エラー番号に対応するエラーメッセージを取得します。 
	''' <summary>
	''' The queued entries form a sequence. BeginQueuingRead or BeginQueuingWrite starts a queue;
	''' the read or write calls that follow register entries; ExecuteQueuingAccess runs them all or
	''' CancelQueuingAccess drops them; IsQueuingAccessSucceeded then checks one entry by its
	''' Integer index.
	''' </summary>
	Declare Function BeginQueuingRead Lib "ProEasy.DLL" () As Integer ' 複数ノードのデータ読み込み待ち行列の作成を開始します。 
	Declare Function BeginQueuingWrite Lib "ProEasy.DLL" () As Integer ' 複数ノードのデータ書込待ち行列の作成を開始します。 
	Declare Function ExecuteQueuingAccess Lib "ProEasy.DLL" () As Integer ' 待ち行列に登録されているすべてのデータの読み込み、または書き込み動作を実行します。 
	Declare Function CancelQueuingAccess Lib "ProEasy.DLL" () As Integer ' 読み込み、書き込み動作を実行せずに待ち行列をキャンセルします。 
	Declare Function IsQueuingAccessSucceeded Lib "ProEasy.DLL" (ByVal iIndex As Integer) As Integer ' 登録したデータの読み込み、または書き込み動作に成功したかを調べます。 
	Declare Function BeginQueuingReadM Lib "ProEasy.DLL" (ByVal hProServer As Integer) As Integer ' 複数ノードのデータ読み込み待ち行列の作成を開始します。 
	Declare Function BeginQueuingWriteM Lib "ProEasy.DLL" (ByVal hProServer As Integer) As Integer ' 複数ノードのデータ書込待ち行列の作成を開始します。 
	Declare Function ExecuteQueuingAccessM Lib "ProEasy.DLL" (ByVal hProServer As Integer) As Integer ' 待ち行列に登録されているすべてのデータの読み込み、または書き込み動作を実行します。 
	Declare Function CancelQueuingAccessM Lib "ProEasy.DLL" (ByVal hProServer As Integer) As Integer ' 読み込み、書き込み動作を実行せずに待ち行列をキャンセルします。 
	Declare Function IsQueuingAccessSucceededM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal iIndex As Integer) As Integer ' 登録したデータの読み込み、または書き込み動作に成功したかを調べます。 
	''' <summary>
	''' Cache entries are keyed by the name string alone. The same sCacheName must therefore reach
	''' Create, EntryCacheRecord, Start, Stop, Destroy, the notify set-up, GetUpdateCounter and
	''' GetCacheStatus for them to refer to one cache.
	''' </summary>
	Declare Function PS_CreateCache Lib "ProEasy.DLL" (ByRef sCacheName As String, ByVal dwPollingTime As Integer) As Integer ' 連続ポーリング用のキャッシュを作成します。 
	''' <summary>
	''' Each record adds a node, a device, a wAppKind code and a Short count to the named cache.
	''' </summary>
	Declare Function PS_EntryCacheRecord Lib "ProEasy.DLL" (ByRef sCacheName As String, ByRef sNodeName As String, ByRef sDevice As String, ByVal wAppKind As Short, ByVal wCount As Short) As Integer ' 連続格納するデータを設定します。 
	Declare Function PS_StartCache Lib "ProEasy.DLL" (ByRef sCacheName As String) As Integer ' キャッシュに連続データ格納を開始します。 
	Declare Function PS_StopCache Lib "ProEasy.DLL" (ByRef sCacheName As String) As Integer ' キャッシュに連続データ格納を終了します。 
	Declare Function PS_DestroyCache Lib "ProEasy.DLL" (ByRef sCacheName As String) As Integer ' キャッシュを解放します。 
	''' <summary>
	''' PS_SetNotifyFromCache returns an Integer through ohCacheNotifyID, which
	''' PS_AcceptNextNotifyFromCache and PS_KillNotifyFromCache take back by value. hwnd, message,
	''' wParam and lParam are passed as Integers.
	''' </summary>
	Declare Function PS_SetNotifyFromCache Lib "ProEasy.DLL" (ByRef sCacheName As String, ByVal hwnd As Integer, ByVal message As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByRef ohCacheNotifyID As Integer) As Integer ' 他アプリケーションへの連続ポーリング動作の状態を通知する設定を行います。 
	Declare Function PS_AcceptNextNotifyFromCache Lib "ProEasy.DLL" (ByVal hCacheNotifyID As Integer) As Integer ' キャッシュのデータが更新されたことを通知します。 
	Declare Function PS_KillNotifyFromCache Lib "ProEasy.DLL" (ByVal hCacheNotifyID As Integer) As Integer ' 他アプリケーションへの連続データ格納の状態の通知を解除します。 
	Declare Function PS_GetUpdateCounter Lib "ProEasy.DLL" (ByRef sCacheName As String, ByRef odwCount As Integer) As Integer ' データが更新された回数を取得します。 
	''' <summary>
	''' The cache status is the Integer return itself, with no ByRef output.
	''' </summary>
	Declare Function PS_GetCacheStatus Lib "ProEasy.DLL" (ByRef sCacheName As String) As Integer ' キャッシュの状態を取得します。 
	Declare Function PS_CreateCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sCacheName As String, ByVal dwPollingTime As Integer) As Integer ' 連続ポーリング用のキャッシュを作成します。 
	Declare Function PS_EntryCacheRecordM Lib "ProEasy.DLL" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sCacheName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sDevice As String, ByVal wAppKind As Short, ByVal wCount As Short) As Integer ' 連続格納するデータを設定します。 
	Declare Function PS_StartCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sCacheName As String) As Integer ' キャッシュに連続データ格納を開始します。 
	Declare Function PS_StopCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sCacheName As String) As Integer ' キャッシュに連続データ格納を終了します。 
	Declare Function PS_DestroyCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sCacheName As String) As Integer ' キャッシュを解放します。 
	Declare Function PS_SetNotifyFromCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sCacheName As String, ByVal hwnd As Integer, ByVal message As Integer, ByVal wParam As Integer, ByVal lParam As Integer, ByRef ohCacheNotifyID As Integer) As Integer ' 他アプリケーションへの連続ポーリング動作の状態を通知する設定を行います。 
	Declare Function PS_AcceptNextNotifyFromCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal hCacheNotifyID As Integer) As Integer ' キャッシュのデータが更新されたことを通知します。 
	Declare Function PS_KillNotifyFromCacheM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByVal hCacheNotifyID As Integer) As Integer ' 他アプリケーションへの連続データ格納の状態の通知を解除します。 
	Declare Function PS_GetUpdateCounterM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sCacheName As String, ByRef odwCount As Integer) As Integer ' データが更新された回数を取得します。 
	Declare Function PS_GetCacheStatusM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sCacheName As String) As Integer ' キャッシュの状態を取得します。 
	''' <summary>
	''' SizeOfSymbol returns a byte count through oiByteSize. The symbol read and write entries take
	''' a ByRef Byte, which is the address of a byte buffer's first element, so that count is the
	''' figure to size the buffer by. No length crosses with the buffer, so nothing on the managed
	''' side checks it.
	''' </summary>
	Declare Function SizeOfSymbol Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef oiByteSize As Integer) As Integer ' 指定されたシンボルのバイト数を取得します。 
	Declare Function GetCountOfSymbolMember Lib "ProEasy.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sSymbolName As String, ByRef oiCountOfMember As Integer) As Integer ' 指定されたシンボルに含まれるメンバー数を取得します。 
	''' <summary>
	''' This overload receives a single SymbolInformation ByRef, while iMaxCountOfSymbolMember is
	''' passed beside it. The sheet name comes back through osSymbolSheetName, and the number of
	''' members received comes back through oiGotCountOfSymbolMember.
	''' </summary>
	Declare Function GetSymbolInformation Lib "ProEasy.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sSymbolName As String, ByVal iMaxCountOfSymbolMember As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef osSymbolSheetName As String, ByRef oSymbolInformation As SymbolInformation, ByRef oiGotCountOfSymbolMember As Integer) As Integer ' 指定されたシンボルに含まれる複数のデータ配列数を取得します。 
	''' <summary>
	''' The array overload marks the ByVal array with &lt;Out()&gt;, so after the call the marshaler
	''' copies element data back into the caller's array. The caller allocates that array before the
	''' call, and iMaxCountOfSymbolMember is passed alongside it.
	''' </summary>
	Declare Function GetSymbolInformation Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal sSymbolName As String, ByVal iMaxCountOfSymbolMember As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef osSymbolSheetName As String, <Out()> ByVal oSymbolInformation() As SymbolInformation, ByRef oiGotCountOfSymbolMember As Integer) As Integer
	''' <summary>
	''' Only the address of the first byte crosses. A caller passes buf(0) of a Byte array that is
	''' already allocated, and the Variant forms below exchange the data as a VARIANT instead.
	''' </summary>
	Declare Function ReadSymbol Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef oReadBufferData As Byte) As Integer ' 指定されたシンボルに登録されているデータを読み込みます。 
	Declare Function ReadSymbolD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef oReadBufferData As Byte) As Integer ' 指定されたシンボルに登録されているデータを読み込みます。 
	Declare Function ReadSymbolVariant Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer ' 指定されたシンボルに登録されているデータを読み込みます。 
	Declare Function ReadSymbolVariantD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer ' 指定されたシンボルに登録されているデータを読み込みます。 
	Declare Function ReadSymbolM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef oReadBufferData As Byte) As Integer ' 指定されたシンボルに登録されているデータを読み込みます。 
	Declare Function ReadSymbolDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef oReadBufferData As Byte) As Integer ' 指定されたシンボルに登録されているデータを読み込みます。 
	Declare Function ReadSymbolVariantM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer ' 指定されたシンボルに登録されているデータを読み込みます。 
	Declare Function ReadSymbolVariantDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer ' 指定されたシンボルに登録されているデータを読み込みます。 
	Declare Function WriteSymbol Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pWriteBufferData As Byte) As Integer ' 指定されたシンボルにデータを書き込みます。 
	Declare Function WriteSymbolD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pWriteBufferData As Byte) As Integer ' 指定されたシンボルにデータを書き込みます。 
	Declare Function WriteSymbolVariant Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer ' 指定されたシンボルにデータを書き込みます。 
	Declare Function WriteSymbolVariantD Lib "ProEasy.DLL" (ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer ' 指定されたシンボルにデータを書き込みます。 
	Declare Function WriteSymbolM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pWriteBufferData As Byte) As Integer ' 指定されたシンボルにデータを書き込みます。 
	Declare Function WriteSymbolDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pWriteBufferData As Byte) As Integer ' 指定されたシンボルにデータを書き込みます。 
	Declare Function WriteSymbolVariantM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer ' 指定されたシンボルにデータを書き込みます。 
	Declare Function WriteSymbolVariantDM Lib "ProEasy.DLL" (ByVal hProServer As Integer, ByRef sNodeName As String, ByRef sSymbolName As String, ByRef pvData As Object) As Integer ' 指定されたシンボルにデータを書き込みます。 
	''' <summary>
	''' iPassive is an Integer passed by value, and the mode applies to the file entries in general,
	''' since no node or handle is given.
	''' </summary>
	Declare Function EasyFileSetPassiveMode Lib "ProEasy.DLL" (ByVal iPassive As Integer) As Integer ' ファイル動作パッシブモードの設定を行います。 
	''' <summary>
	''' The recursive list entries use the same parameters as the flat ones. For
	''' EasyGetListRecursivelyInCfCard, an IntPtr overload below takes caller-owned node and
	''' save-file pointers.
	''' </summary>
	Declare Function EasyGetListRecursivelyInCard Lib "ProEasy.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sDirectory As String, ByRef oiCount As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sSaveFileName As String) As Integer ' フォルダー情報を取得します。 
	Declare Function EasyGetListRecursivelyInCfCard Lib "ProEasy.DLL" (<MarshalAs(UnmanagedType.LPStr)> ByRef sNodeName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sDirectory As String, ByRef oiCount As Integer, <MarshalAs(UnmanagedType.LPStr)> ByRef sSaveFileName As String) As Integer ' フォルダー情報を取得します。 
	Declare Function EasyGetListRecursivelyInCfCard Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, <MarshalAs(UnmanagedType.LPStr)> ByRef sDirectory As String, ByRef oiCount As Integer, ByVal sSaveFileName As IntPtr) As Integer

	''' <summary>
	''' Structures use sequential layout by default, so the fields reach native memory in
	''' declaration order. The total is 2+2+4 = 8 bytes of numbers, then 65+3 = 68 bytes for the
	''' name and its padding, then 257+3 = 260 bytes for the address and its padding, 336 bytes in
	''' all. Both padded blocks are multiples of 4, so the layout needs no extra alignment gaps.
	''' </summary>
	Structure SymbolInformation
		Dim m_wAppKind As Short
		Dim m_wDataCount As Short
		Dim m_dwSizeOf As Integer
		''' <summary>
		''' SizeConst sets the native length the marshaler uses (65 here). VBFixedArray(65) instead
		''' states an upper bound, which in Visual Basic means 66 elements. The name arrives as raw
		''' bytes, and a caller decodes it with an encoding of its choice.
		''' </summary>
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=65)> <VBFixedArray(65)> Dim m_sSymbolName() As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> <VBFixedArray(3)> Dim m_bDummy1() As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=257)> <VBFixedArray(257)> Dim m_sDeviceAddress() As Byte
		<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> <VBFixedArray(3)> Dim m_bDummy2() As Byte
		''' <summary>
		''' The array fields start out as Nothing in a new structure, since VBFixedArray allocates
		''' nothing. Initialize creates them. ReDim x(65) makes indices 0 through 65, 66 elements,
		''' one more than SizeConst, and likewise 4 for each dummy block and 258 for the address.
		''' </summary>
		Public Sub Initialize()
			ReDim m_sSymbolName(65)
			ReDim m_bDummy1(3)
			ReDim m_sDeviceAddress(257)
			ReDim m_bDummy2(3)
		End Sub
	End Structure

	''' <summary>
	''' None of these arrays carries MarshalAs; they only carry VBFixedArray. VBFixedArray sets the
	''' lengths that Visual Basic file I/O, such as FileGet, reads and writes, and it does not set a
	''' platform-invoke layout.
	''' </summary>
	Structure stEasyDirInfo

		''' <summary>
		''' VBFixedArray(9) is an upper bound, so the file name field is 10 bytes, the extension 5,
		''' each dummy 4, and the time stamp 10.
		''' </summary>
		<VBFixedArray(9)> Dim bFileName() As Byte
		<VBFixedArray(4)> Dim bExt() As Byte
		<VBFixedArray(3)> Dim bDummy() As Byte
		Dim dwFileSize As Integer
		<VBFixedArray(9)> Dim bFileTimeStamp() As Byte
		<VBFixedArray(3)> Dim bDummy2() As Byte
		''' <summary>
		''' The ReDim bounds match the VBFixedArray bounds one for one. Calling Initialize before
		''' the record is filled gives every array the length file I/O expects, instead of Nothing.
		''' </summary>
		Public Sub Initialize()

			ReDim bFileName(9)
			ReDim bExt(4)
			ReDim bDummy(3)
			ReDim bFileTimeStamp(9)
			ReDim bDummy2(3)

		End Sub

	End Structure

End Module
