Imports System.Runtime.InteropServices

''' <summary>
''' Declares entry points in ProEasy.DLL and the structures passed to them. Field order, field types
''' and array sizes fix the byte layout the library reads and writes, so reordering fields or
''' changing a size constant changes what the native side sees.
''' </summary>
Module modProEasyUnDoc

#Region "共有領域宣言"

    ''' <summary>
    ''' Base name length of 64. Every name buffer below is sized from it: 65 bytes for one name, and
    ''' 64 * 8 = 512 bytes for the NPX title.
    ''' </summary>
    Private Const PS_NAME_LEN As Short = 64S
    Private Const EOSZ As Short = &H2S
    ''' <summary>
    ''' 64 + 1 = 65. This is the element count used for node, machine and symbol sheet names.
    ''' </summary>
    Private Const PS_NAME_LENZ As Integer = PS_NAME_LEN + 1

    ''NPXファイル内タイトル文字列の最大文字数
    Private Const NPXInfomation_Title_MAX As Short = 510S
    ''' <summary>
    ''' These values match NPX_SymbolSheetInformation.m_bSheetKind (0 local, 1 global).
    ''' </summary>
    Public Const NPX_SheetKind_Local As Short = 0            ''ローカルシンボルシート
    Public Const NPX_SheetKind_Global As Short = 1           ''グローバルシンボルシート
    ''' <summary>
    ''' An unsuffixed hex literal above &amp;H7FFFFFFF is read as a negative Integer. Compare return
    ''' codes against this constant, not against an unsigned or Long form of the same hex value.
    ''' </summary>
    Public Const TERRCODE_PSIF_FEATURE_NOT_SUPPORTED As Integer = &HC0BF0019   'FEATURE_NOT_SUPPORTED
    ''' <summary>
    ''' This enum starts at 1, unlike the NPX_SheetKind_* constants, which start at 0. Do not pass a
    ''' sheet kind byte where this enum is expected, or convert in the other direction.
    ''' </summary>
    Public Enum E_eTypeOfTargetSheet        ''取得対象とするシンボルシートのタイプ定義
        E_eTypeOfTargetSheet_Local = 1      ''ローカルシンボルシート
        E_eTypeOfTargetSheet_Global         ''グローバルシンボルシート
        E_eTypeOfTargetSheet_LocalOrGlobal  ''ローカル or グローバルシンボルシート
    End Enum
    ''easy_ReadFileExでのWriteTypeを追加 Start
    Public Enum E_easy_WriteDataTypeEx
        ''' <summary>
        ''' Values run from 0 (ALARMBLOCK1) through 15 (ALARMLOG) in declaration order. They are
        ''' passed to the library as numbers, so inserting or reordering members shifts every later
        ''' value.
        ''' </summary>
        WRITEDATATYPE_ALARMBLOCK1 = 0   ''アラームブロック1
        WRITEDATATYPE_ALARMBLOCK2       ''アラームブロック2
        WRITEDATATYPE_ALARMBLOCK3       ''アラームブロック3
        WRITEDATATYPE_ALARMBLOCK4       ''アラームブロック4
        WRITEDATATYPE_ALARMBLOCK5       ''アラームブロック5
        WRITEDATATYPE_ALARMBLOCK6       ''アラームブロック6
        WRITEDATATYPE_ALARMBLOCK7       ''アラームブロック7
        WRITEDATATYPE_ALARMBLOCK8       ''アラームブロック8
        WRITEDATATYPE_CSV_DATA          ''CSVデータ
        WRITEDATATYPE_JPEGDATA          ''イメージデータ
        WRITEDATATYPE_SAMPLING          ''サンプリングデータ
        WRITEDATATYPE_LOGGING           ''ロギングデータ
        WRITEDATATYPE_TREND             ''トレンドデータ
        WRITEDATATYPE_ALARMACTIVE       ''アクティブアラームデータ
        WRITEDATATYPE_ALARMHISTORY      ''アラーム履歴データ
        WRITEDATATYPE_ALARMLOG          ''アラームログデータ
    End Enum
    ''easy_ReadFileExでのWriteTypeを追加 End
#End Region

#Region "構造体宣言"
    ''NPX情報格納用構造体
    Structure NPX_NPXInformation
        ''' <summary>
        ''' 2 + 65 * 8 = 522 bytes, marshalled inline in the structure.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=EOSZ + PS_NAME_LENZ * 8)> Dim m_sNPXFilePath() As Byte        ''NPXファイル名称 
        ''' <summary>
        ''' 64 * 8 = 512 bytes, inline, placed directly after the file path.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=PS_NAME_LEN * 8)> Dim m_sTitle() As Byte              ''タイトル
        ''' <summary>
        ''' These three version bytes sit between the title and the Integer fields. Their order is
        ''' part of the native layout.
        ''' </summary>
        Dim m_bMajor As Byte                ''メジャーバージョン
        Dim m_bMinor As Byte                ''マイナーバージョン
        Dim m_bProvisional As Byte          ''プロビジョナルバージョン
        ''' <summary>
        ''' A 32-bit Integer. Keep the width and position unchanged so the fields after it stay
        ''' aligned with the native structure.
        ''' </summary>
        Dim m_tCompileTime As Integer       ''コンパイル時刻
        Dim m_dwNPJBuildNumber As Integer   ''NPJビルド番号

        ''' <summary>
        ''' Node count. NPX_GetNodeInfoFromIndex takes an index and a maximum count, and this value
        ''' bounds how many nodes can be read.
        ''' </summary>
        Dim m_dwNodeCount As Integer        ''ノード数
        Dim m_dwGlobalConstCount As Integer ''グローバル定数数

        Public Sub Initialize()
            Dim filePath(EOSZ + PS_NAME_LENZ * 8) As Byte
            Dim title(PS_NAME_LEN * 8) As Byte
        End Sub
    End Structure

    ''ノード情報格納用構造体
    Structure NPX_NodeInformation
        ''' <summary>
        ''' An IP address held in one 32-bit Integer. Keep the type, because the structure is filled
        ''' by the library.
        ''' </summary>
        Dim m_dwIPAdr As Integer                            ''IPアドレス
        Dim m_wLocalNumbr As Short                          ''ローカルナンバー
        ''' <summary>
        ''' The values 0, 1 and 2 match ProEasyNodeType. EasyCheckNodeType reports node types on its
        ''' own scale, so its output must not be compared with these values.
        ''' </summary>
        Dim m_bNodeType As Byte                             ''ノードタイプ(0:ProServer, 1:AGP, 2:GP)
        ''' <summary>
        ''' 65 bytes, inline, after the single-byte node type.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=PS_NAME_LENZ)> Dim m_staNodeName() As Byte       ''ノード名称
        ''' <summary>
        ''' Machine count for this node, used with NPX_GetMachineInfoFromIndex.
        ''' </summary>
        Dim m_iMachineCount As Integer                      ''機種数
        Public Sub Initialize()
            Dim nodeName(PS_NAME_LENZ) As Byte
        End Sub
    End Structure

    ''機種情報格納用構造体
    Structure NPX_MachineInformation
        ''' <summary>
        ''' Upper bound of 65, so 66 elements, which matches the ReDim in Initialize.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=PS_NAME_LENZ + 1)> <VBFixedArray(PS_NAME_LENZ)> Dim m_staMachineName() As Byte            ''機器名称
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=PS_NAME_LENZ + 1)> <VBFixedArray(PS_NAME_LENZ)> Dim m_staProtoclDriverDLLName() As Byte   ''ドライバDLL名称 
        Public Sub Initialize()
            ' Call Initialize before passing the structure. A freshly declared structure holds
            ' Nothing in both arrays, and ReDim x(65) allocates 66 elements (0 through 65).
            ReDim m_staMachineName(PS_NAME_LENZ)
            ReDim m_staProtoclDriverDLLName(PS_NAME_LENZ)
        End Sub
    End Structure

    ''シンボルシート情報格納用構造体
    Structure NPX_SymbolSheetInformation
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=PS_NAME_LENZ + 1)> <VBFixedArray(PS_NAME_LENZ)> Dim m_staSymbolSheetName() As Byte        ''シンボルシート名称 
        ''' <summary>
        ''' Compare this field with NPX_SheetKind_Local and NPX_SheetKind_Global, not with
        ''' E_eTypeOfTargetSheet.
        ''' </summary>
        Dim m_bSheetKind As Byte                ''シンボルシートの種別 (0:ローカル, 1:グローバル)
        Public Sub Initialize()
            ' Allocates 66 elements; without this call the array stays Nothing.
            ReDim m_staSymbolSheetName(PS_NAME_LENZ)
        End Sub
    End Structure

    ''プロトコルドライバ情報格納用構造体
    Structure NPX_ProtoclDriverInformation
        ''' <summary>
        ''' 510 + 3 = 513 is the upper bound, so the array holds 514 elements.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=NPXInfomation_Title_MAX + 4)> <VBFixedArray(NPXInfomation_Title_MAX + 3)> Dim m_staProtoclDriverName() As Byte     ''プロトコルドライバの実行ファイル名称(相対パス) 
        Public Sub Initialize()
            ' The 3S keeps the sum a Short, and the resulting bound matches the VBFixedArray size
            ' above.
            ReDim m_staProtoclDriverName(NPXInfomation_Title_MAX + 3S)
        End Sub
    End Structure

    ''' <summary>
    ''' Values 0 to 2, matching the list documented on NPX_NodeInformation.m_bNodeType.
    ''' </summary>
    Public Enum ProEasyNodeType
        NPX_NodeType_ProServer = 0
        NPX_NodeType_AGP
        NPX_NodeType_GP
    End Enum
    ''' <summary>
    ''' Hex values, not a sequence: undefined is 0 and YYMMDD is 16. Any value added here needs its
    ''' own explicit number.
    ''' </summary>
    Public Enum e_DATE_FORMAT
        e_DATE_FORMAT_UNDEFINED = &H0
        e_DATE_FORMAT_YYMMDD = &H10
    End Enum
#End Region

#Region "Protocol Maker API"

    ''シンボル名からデバイス情報を取得する
    ''INPUT:	sNodeName 	   - ノード名称
    ''          sSymbolName    - シンボル名（ローカルシンボル”$ ノード名::シンボル名”）
    ''OUTPUT:  oData         - シンボルの示すデバイス文字列
    ''          wOffset        - シンボルのビットオフセット番号
    ''RETURN:	0        - 処理成功
    ''          0以外    - 処理失敗
    Declare Function ChgSymbolToDevName Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal sSymbolName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef oData As String, ByVal wOffset As Short, ByVal wAppKind As Short) As Integer

    ''デバイス番号であるか否かを確認する
    ''INPUT: 	sNodeName 	 - ノード名称
    ''		    sDevAdr 	   - デバイス文字列
    ''         wAppKind     - アプリケーション種別
    ''RETURN :
    ''     1  = 正常
    ''     ERR_PSIF_COMMON_COMMON_PARAMETER         (0xBF800001)  	- 不正なパラメータが渡された場合は
    ''     ERR_PSIF_COMMON_COMMON_APPKIND_ERROE     (0xBF800002)  	- アプリケーション種別の指定が間違っている
    Declare Function EasyIsDeviceString Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal sDevAdr As String, ByVal wAppKind As Short) As Integer

    ''easy_ReadFileEx (拡張版) ダウンロード処理要求
    ''INPUT: 	sNodeName 	   - ノード名称
    ''		    eWriteDataType - 書込み対象ファイルタイプ
    ''         sWriteFilePath - 書込み対象パス
    ''         wFileNo        - ファイルナンバー(0-3)
    ''         iNumber        - ファイル番号 or 日付選択番号
    ''RETURN:	
    ''     0           - 正常
    ''     -1          - 異常
    Declare Function easy_ReadFileEx Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal eWriteDataType As E_easy_WriteDataTypeEx, ByVal sWriteFilePath As String, ByVal wFileNo As Short, ByVal iNumber As Integer) As Integer

    ''easy_ReadFinalFileEx (拡張版) ダウンロード処理要求
    ''INPUT: 	sNodeName 	   - ノード名称
    ''		    eWriteDataType - 書込み対象ファイルタイプ
    ''         sWriteFilePath - 書込み対象パス
    ''         iNumber        - ファイル番号 or 日付選択番号
    ''RETURN:	
    ''          0           - 正常
    ''         -1           - 異常
    Declare Function easy_ReadFinalFileEx Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal eWriteDataType As E_easy_WriteDataTypeEx, ByVal sWriteFilePath As String, ByVal iNumber As Integer) As Integer

    ''easy_ReadBackupDataEx (拡張版) ダウンロード処理要求
    ''INPUT: 	sNodeName 	   - ノード名称
    ''		    eWriteDataType - 書込み対象ファイルタイプ
    ''         sWriteFilePath - 書込み対象パス
    ''         iNumber        - ファイル番号 or 日付選択番号
    ''RETURN:	
    ''          0           - 正常
    ''         -1           - 異常
    Declare Function easy_ReadBackupDataEx Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal eWriteDataType As E_easy_WriteDataTypeEx, ByVal sWriteFilePath As String, ByVal iNumber As Integer) As Integer

    ''キャプチャー画像のダウンロード
    ''INPUT: 	sNodeName 	   - ノード名称
    ''         sWriteFilePath - 書込み対象パス
    ''RETURN:	
    ''          0           - 正常
    ''         -1           - 異常
    Declare Function easy_CaptuerScreenEx Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal sWriteFilePath As String) As Integer

    ''ディレクトリ選択ダイアログ表示
    ''INPUT: 	lWnd 	        - ウィンドウハンドル
    ''         sTitle         - タイトル文字列
    ''         sFolder        - フォルダーパス
    ''RETURN:	
    ''          0           - 正常
    ''         -1           - 異常
    Declare Function easy_SelectFolder Lib "ProEasy.DLL" (ByVal lWnd As Integer, ByVal sTitle As String, ByVal sFolder As String) As Integer


    ''デバッグ実行待機中か否か
    ''PARA:	
    ''RETURN:	0: 実行待機中でない
    ''        	1:	デバッグ実行待機中 
    Declare Function PSTDLLRunReady Lib "ProEasy.DLL" () As Integer

    ''デバッグ実行対象シンボラからの測定開始指示
    ''PARA:	
    ''RETURN:	
    ''  測定中のノード番号
    Declare Function PSTDLLRunAttach Lib "ProEasy.DLL" (ByRef owPSTNo As Short) As Integer

    ''デバッグ開始可能か否か
    ''PARA:	
    ''RETURN:	0: デバッグ更新中（デバッグ開始不可能な状態）
    ''        	1:	デバッグ更新完了（デバッグ開始可能）
    Declare Function PSTDLLRunIsReadyInit Lib "ProEasy.DLL" () As Integer

    ''ロジックデバッグモード解除要求処理
    ''PARA:	
    ''RETURN:	
    Declare Sub PSTDLLRunCancel Lib "ProEasy.DLL" ()

    ''ロジックデバッガー初期化処理
    ''PARA:	
    ''RETURN:	
    Declare Function PSTDLLRunInit Lib "ProEasy.DLL" () As Integer

    ''プロトコルメーカーの初期化
    Declare Function InitProEasy Lib "ProEasy.DLL" () As Integer

#End Region

#Region "INPX制御"

    ''ノードの型のチェック
    ''INPUT: 	sNodeName 	   - ノード名称
    ''OUTPUT :  oNodetype    - ノードタイプ
    ''          0x00:  operator station AGP 0.01
    ''          0x01:  operator station AGP 0.05
    ''          0x02:  operator station AGP 0.10
    ''          0x03:  operator station AGP 0.25
    ''          0x04:  operator station TP
    ''          0x05:  local perepheral autonomouns
    ''          0x06:  local perepheral slave
    ''          0x0f:  station slave
    ''RETURN:	
    ''     1           - 正常
    ''     ERR_PSIF_COMMON_COMMON_PARAMETER         (0xBF800001)  	- 不正なパラメータが渡された場合は
    Declare Function EasyCheckNodeType Lib "ProEasy.DLL" (ByVal sNodeName As String, ByRef oNodetype As Byte) As Integer

    ''文字列 => ビット文字列変換
    ''INPUT: 	sSi 	   - 文字列
    ''         wAppKind - アプリケーション種別
    ''         wCount   - 
    ''OUTPUT: oDi - 数値文字列
    ''         oErr - エラーコード
    ''RETURN:	
    ''     0           - パラメータ異常
    ''     その他      - 正常
    Declare Function EasyStrToBinData Lib "ProEasy.DLL" (ByVal sSi As String, ByVal wAppKind As Short, ByVal wCount As Short, ByVal oDi As String, ByRef oError As Integer) As Short

    ''NPX情報を取得する。すでに開かれているNPXを取り扱う
    ''INPUT: 	oNPX_NPXInfo 	   - NPX情報の格納先
    ''RETURN:	
    ''     1           	        - 正常
    ''     ERR_PSIF_COMMON_COMMON_PARAMETER         - 不正なパラメータが渡された場合は
    ''     ERR_PSIF_NPX_OPEN_NPX_FILE_MISMATCH      - NPXファイルの更新により、開き直しが必要である
    ''     ERR_PSIF_NPX_NOT_EXIST_NODE              - 存在しないノードを指定した場合
    Declare Function NPX_GetNPXInfo Lib "ProEasy.DLL" (ByRef oNPX_NPXInfo As NPX_NPXInformation) As Integer

    ''NPX情報を取得する。すでに開かれているNPXを取り扱う
    ''INPUT: 	oNPX_NPXInfo 	   - NPX情報の格納先
    ''RETURN:	
    ''     1           	        - 正常
    ''     ERR_PSIF_COMMON_COMMON_PARAMETER         - 不正なパラメータが渡された場合は
    ''     ERR_PSIF_NPX_OPEN_NPX_FILE_MISMATCH      - NPXファイルの更新により、開き直しが必要である
    ''     ERR_PSIF_NPX_NOT_EXIST_NODE              - 存在しないノードを指定した場合
    Declare Function NPX_GetNPXInfo Lib "ProEasy.DLL" (ByVal oNPX_NPXInfo As IntPtr) As Integer

    ''ノード情報の取得
    ''INPUT: 	dwNodeIndex 	   - インデックス番号
    ''         oNodeInfo        - 格納先のアドレス
    ''RETURN:	
    ''     1           	        - 正常
    ''     ERR_PSIF_COMMON_COMMON_PARAMETER         - 不正なパラメータが渡された場合は
    ''     ERR_PSIF_NPX_OPEN_NPX_FILE_MISMATCH      - NPXファイルの更新により、開き直しが必要である
    Declare Function NPX_GetNodeInfoFromIndex Lib "ProEasy.DLL" (ByVal dwNodeIndex As Integer, ByVal iNodeMaxCount As Integer, ByRef pNodeInfos As NPX_NodeInformation, ByRef iGetCount As Integer) As Integer

    ''ノード情報の取得
    ''INPUT: 	dwNodeIndex 	   - インデックス番号
    ''         oNodeInfo        - 格納先のアドレス
    ''RETURN:	
    ''     1           	        - 正常
    ''     ERR_PSIF_COMMON_COMMON_PARAMETER         - 不正なパラメータが渡された場合は
    ''     ERR_PSIF_NPX_OPEN_NPX_FILE_MISMATCH      - NPXファイルの更新により、開き直しが必要である
    Declare Function NPX_GetNodeInfoFromIndex Lib "ProEasy.DLL" (ByVal dwNodeIndex As Integer, ByVal iNodeMaxCount As Integer, ByVal pNodeInfos As IntPtr, ByRef iGetCount As Integer) As Integer

    ''あるノードの機種情報を取得する
    ''INPUT: 	sNodeName 	           - ノード名称
    ''         dwIndex 	           - 取得対象とするインデックス番号
    ''         iMaxCountOfMachineInfo - 格納可能な機種情報構造体の最大数
    ''         oMachineInfo           - 取得した機種情報構造体の格納先アドレス 
    ''         oiGotCountOfMachineInfo - 取得された機種情報構造体数の格納先アドレス
    ''RETURN:	
    ''     取得された機種数
    Declare Function NPX_GetMachineInfoFromIndex Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal dwIndex As Integer, ByVal iMaxCountOfMachineInfo As Integer, ByRef oMachineInfo As NPX_MachineInformation, ByRef oiGotCountOfMachineInfo As Integer) As Integer
    Declare Function NPX_GetMachineInfoFromIndex Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal dwIndex As Integer, ByVal iMaxCountOfMachineInfo As Integer, <Out()> ByVal oMachineInfo() As NPX_MachineInformation, ByRef oiGotCountOfMachineInfo As Integer) As Integer

    ''指定されたノードに含まれるシンボルシート数を取得する
    ''INPUT: 	sNodeName 	               - ノード名称
    ''         sMachineName 	           - 機器名称
    ''         eTypeOfTargetSheet         - 取得対象とするシンボルシートのタイプ（ローカルのみ、グローバルのみ、ローカルとグローバルの両方）
    ''         oCountOfSymbolSheet        - シンボルシート数の格納先アドレス
    ''RETURN:	
    ''     1           	                - 正常
    ''     ERR_PSIF_COMMON_COMMON_PARAMETER         - 不正なパラメータが渡された場合は
    Declare Function NPX_GetCountOfSymbolSheet Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal sMachineName As String, ByVal eTypeOfTargetSheet As E_eTypeOfTargetSheet, ByRef oCountOfSymbolSheet As Integer) As Integer

    ''指定されたノードに含まれるシンボルシート情報を取得する
    ''INPUT: 	sNodeName 	               - ノード名称
    ''         sMachineName 	           - 機器名称
    ''         eTypeOfTargetSheet         - 取得対象とするシンボルシートのタイプ（ローカルのみ、グローバルのみ、ローカルとグローバルの両方）
    ''         dwIndex                    - 取得対象とするインデックス番号
    ''         iMaxCountOfSheetInfo       - 
    ''         oSheetInfo                 - 取得されたシンボルシート情報構造体の格納先アドレス
    ''         oiGotCountOfSheetInfo      - 取得されたシンボルシート情報構造体数の格納先アドレス
    ''RETURN:	
    ''     1           	                - 正常
    ''     ERR_PSIF_COMMON_COMMON_PARAMETER         - 不正なパラメータが渡された場合は
    Declare Function NPX_GetSymbolSheetInfo Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal sMachineName As String, ByVal eTypeOfTargetSheet As E_eTypeOfTargetSheet, ByVal dwIndex As Integer, ByVal iMaxCountOfSheetInfo As Integer, ByRef oSheetInfo As NPX_SymbolSheetInformation, ByRef oiGotCountOfSheetInfo As Integer) As Integer
    Declare Function NPX_GetSymbolSheetInfo Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal sMachineName As String, ByVal eTypeOfTargetSheet As E_eTypeOfTargetSheet, ByVal dwIndex As Integer, ByVal iMaxCountOfSheetInfo As Integer, <Out()> ByVal oSheetInfo() As NPX_SymbolSheetInformation, ByRef oiGotCountOfSheetInfo As Integer) As Integer

    ''指定された機種のプロトコルドライバ情報を取得する
    ''INPUT: 	sNodeName 	               - ノード名称
    ''         sMachineName 	           - 機器名称
    ''         oProtocolInfo              - 取得されたプロトコルドライバ構造体の格納先アドレス
    ''RETURN:	
    ''     1           	                - 正常
    ''     ERR_PSIF_NPX_NOT_EXIST_NODE                - 指定されたノードがNPX中に存在しない
    Declare Function NPX_GetProtoclDriverInfo Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal sMachineName As String, ByRef oProtocolInfo As NPX_ProtoclDriverInformation) As Integer

#End Region

#Region "時刻文字列"

    ''dwordデータをHH:MM:SS.dddd形式の文字列変換
    ''INPUT:	dwData - byte配列データポインタ  osTime - 内部データ 変換文字列格納先
    ''RETURN:	
    ''      0 - 異常終了            - 正常終了
    Declare Function EasyTIMEToString Lib "ProEasy.DLL" (ByVal dwData As Integer, ByVal osTime As String) As Integer

    ''dwordデータをDDDD／HH:MM:SS.dddd形式の文字列変換
    ''INPUT:	dwData - byte配列データポインタ  osTod - 内部データ 変換文字列格納先
    ''RETURN:	
    ''      0 - 異常終了            - 正常終了
    Declare Function EasyTIME_OF_DAYToString Lib "ProEasy.DLL" (ByVal dwData As Integer, ByVal osTod As String) As Integer

    ''dwordデータをYY/MM/DD形式の文字列変換
    ''INPUT:	dwData - byte配列データポインタ  osTime - 内部データ 変換文字列格納先
    ''RETURN:	
    ''      0 - 異常終了            - 正常終了
    Declare Function EasyDATEToString Lib "ProEasy.DLL" (ByVal dwData As Integer, ByVal osDate As String) As Integer

    ''HH:MM:SS.dddd形式の文字列をdword形式の時間データに変換する
    ''PARA:	sTime - 変換対象の文字列ポインタ
    ''	pdwData - dword形式の時間変換データポインタ
    ''RETURN:	1=success, else=failure
    Declare Function EasyStringToTIME Lib "ProEasy.DLL" (ByVal sTime As String, ByRef pdwData As Integer) As Integer

    ''DDDD／HH:MM:SS.dddd形式の文字列をDWORD形式の時間データに変換する
    ''PARA:	sTime - 変換対象の文字列ポインタ
    ''	pdwData - DWORD形式の時間変換データポインタ
    ''RETURN:	1=success, else=failure
    Declare Function EasyStringToTIME_OF_DAY Lib "ProEasy.DLL" (ByVal sTod As String, ByRef pdwData As Integer) As Integer

    ''YY/MM/DD形式の文字列をDWORD形式の時間データに変換する
    ''PARA:	sTime - 変換対象の文字列ポインタ
    ''	pdwData - DWORD形式の時間変換データポインタ
    ''RETURN:	1=success, else=failure
    Declare Function EasyStringToDATE Lib "ProEasy.DLL" (ByVal sDate As String, ByRef pdwData As Integer) As Integer

    ''' <summary>
    ''' With Declare and no charset keyword, both strings are marshalled as ANSI. The format comes
    ''' back as a Short in owDateFormat.
    ''' </summary>
    Declare Function EasyGetCsvDateFormatA Lib "ProEasy.DLL" (ByVal sNodeName As String, ByVal sReadFileType As String, ByRef owDateFormat As Short) As Integer
    Declare Function EasyGetCsvDateFormatA Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, ByVal sReadFileType As String, ByRef owDateFormat As Short) As Integer

    ''分割CFファイルのディレクトリ数を格納する
    Declare Function EasyGetCfDivFileCount Lib "ProEasy.DLL" (ByVal sNodeName As String, ByRef owCount As Short) As Integer
    Declare Function EasyGetCfDivFileCount Lib "ProEasy.DLL" (ByVal sNodeName As IntPtr, ByRef owCount As Short) As Integer

    ''分割CFファイルの内部ファイルに割り当てるリネーム後の名前を返す
    Declare Function EasyGetCfDivFolderName Lib "ProEasy.DLL" (ByVal wFileNo As Short, ByVal wDivFileCount As Short, ByVal osSubFolderName As String) As Integer
#End Region

End Module
