' Provides a dialog for editing the process tag assignment table and the device cache setting. On
' load it reads tag rows from the A_ProcessTagDevice table into an MSFlexGrid, adds descriptions
' from a second tag list, and marks unmatched cells in red. It then reads the cache setting from
' A_ProcessDataSampling. The Add and Modify buttons open a frmTagAssign dialog, whose
' AdditionButtonClick event writes the entered row back into the grid. OK clears and rewrites the
' tag table from the grid, then saves the cache setting. The caller must set the connection
' properties before the form loads, because every database access and every child dialog copies
' them from this form's fields.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' A grid-based tag table editor with a VB6-style shared default instance. Its connection fields
''' are filled through the public properties and copied into the database helper before each open.
''' </summary>
Friend Class frmTagSelectTable
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Backing store for DefInstance; the constructor also assigns it the first time an instance is
    ''' built under the conditions it checks.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmTagSelectTable
    ''' <summary>
    ''' True only while the DefInstance getter is constructing a new form, so the constructor knows
    ''' to register that instance as the default.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean
	
    '定数
    
    Private ReadOnly constEnableBackColor As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window) '有効コントロールバックカラー
    ''' <summary>
    ''' Both back colours are stored as OLE colour integers and converted back with FromOle when
    ''' optDeviceCache_CheckedChanged enables or disables the sample rate box.
    ''' </summary>
    Private ReadOnly constDisableBackColor As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control) '無効コントロールバックカラー
	
    'フォームタイトル
    Private Const FORM_CAPTION As Short = 111 'フォームタイトル
    Private Const ASSIGN_TABLE_CAPTION As Short = 112 'タグ割付キャプション
    Private Const ADD_CAPTION As Short = 113 '追加キャプション
    Private Const MODIFY_CAPTION As Short = 114 '変更キャプション
    Private Const REMOVE_CAPTION As Short = 115 '削除キャプション
    Private Const OK_CAPTION As Short = 117 'OKキャプション
    Private Const CANCEL_CAPTION As Short = 118 'Cancelキャプション
    Private Const DEVICE_CACHE_CAPTION As Short = 124 'デバイスキャプション    
    Private Const USE_CAPTION As Short = 125 '使用するキャプション
    Private Const NOT_USE_CAPTION As Short = 126 '使用しないキャプション
    Private Const POOLING_CYCLE_CAPTION As Short = 127 'キャッシュポーリング周期キャプション
    Private Const MS_CAPTION As Short = 128 'キャッシュポーリング周期単位キャプション
	
    '追加キャプション
    Private Const ADDITION_CAPTION As Short = 159 '追加キャプション
    '閉じるキャプション
    Private Const CLOSE_CAPTION As Short = 160 '閉じるキャプション
	
    'フレックスグリッドキャプション
    Private Const TAG_NAME_CAPTION As Short = 119
    Private Const DEVICE_SYMBOL_CAPTION As Short = 120
    Private Const DATA_TYPE_CAPTION As Short = 121
    Private Const DATA_SIZE_CAPTION As Short = 122
    Private Const DESCRIPTION_CAPTION As Short = 123
	
    'メッセージ番号
    Private Const REMOVE_TAG_MSG As Short = 171 'タグ削除確認メッセージ
    Private Const ALL_RIGHT_MSG As Short = 172 'メッセージ
    Private Const TAG_NAME_MSG As Short = 173 'タグ名欄件名
	
    ''' <summary>
    ''' Serves as both the maximum number of data rows AdditionButtonClick allows and the argument
    ''' placed in the limit message.
    ''' </summary>
    Private Const constMAXEntry As Short = 200 '登録数上限MSG引数
    ''' <summary>
    ''' Polling cycle in milliseconds. It is shown when no cache record is available and is saved
    ''' whenever the cache is turned off.
    ''' </summary>
    Private Const constDefaultSampleRate As Short = 1000 'デフォルトサンプルレート
    ''' <summary>
    ''' Table name given to the database helper before the tag rows are read or rewritten.
    ''' </summary>
    Private Const constProcessTagTbl As String = "A_ProcessTagDevice" 'プロセスタグテーブル
    ''' <summary>
    ''' Table name given to the database helper before the cache setting is read or saved.
    ''' </summary>
    Private Const constProcessDataSampTbl As String = "A_ProcessDataSampling" 'データ収集テーブル
	
    '変数
    Private m_strSQLServerName As String 'SQLサーバー名
    ''' <summary>
    ''' Copied to the database helper and to each frmTagAssign together with the other connection
    ''' fields.
    ''' </summary>
    Private m_bAttestation As Boolean '認証モード
    Private m_strUserName As String 'ユーザー名
    Private m_strPassword As String 'パスワード
    Private m_strDatabaseName As String 'データーベース名
    Private m_lngConnectionTime As Integer '接続タイムアウト
    Private m_intRetryCount As Short 'リトライ回数
    Private m_strActionID As String 'アクションＩＤ
    Private m_strTableUnit As String 'テーブル単位
    Private m_lngSQLTimeout As Integer 'SQLタイムアウト時間
    ''' <summary>
    ''' Exposed through SheetResult; cmdOK sets it True only after all saves succeed, and cmdCancel
    ''' sets it False.
    ''' </summary>
    Private m_bSheetResult As Boolean '画面の実行結果
    'タグ割付
    Private m_strTagName As String 'タグネーム
    Private m_strTagType As String 'タグタイプ
    Private m_strTagDescription As String 'タグの説明文
    Private m_strNodeName As String 'ノード名称
    Private m_strMachineName As String 'マシン名称
    Private m_strSheetName As Object 'シート名
    Private m_strSymbolFullPath As String 'シンボルのフルパス
    Private m_strSymbolDataType As String 'シンボルのデータタイプ
    Private m_intSymbolDataSize As Short 'シンボルのデータサイズ
    ''' <summary>
    ''' Sort direction for the next header click: False means the next sort is ascending. A single
    ''' flag is shared by all columns.
    ''' </summary>
    Private m_bSortOrder As Boolean 'ソート
	
    ''' <summary>
    ''' Grid column indexes. Column 0 holds the row number, which is rewritten after every add,
    ''' remove or sort.
    ''' </summary>
    Private Enum enumColPosition 'カラム表示位置定数
        Label = 0 'ラベル対応
        Tag = 1 'タグネーム対応
        DeviceName = 2 'デバイス名称対応
        DataType = 3 'データタイプ対応
        DataSize = 4 'データサイズ対応
        Description = 5 '説明対応
    End Enum
    ''' <summary>
    ''' Column widths passed to set_ColWidth, in the grid's twip units.
    ''' </summary>
    Private Enum enumColWidth 'カラム表示幅定数
        Label = 400 'ラベル対応
        Tag = 1400 'タグネーム対応
        DeviceName = 3000 'デバイス名称対応
        DataType = 1600 'データタイプ対応
        DataSize = 1100 'データサイズ対応
        Description = 3000 '説明対応
    End Enum
	
	
    ''' <summary>
    ''' Created in FlexGridInitialize and reused for every later open, load, save and close.
    ''' SetDBAccessProperty does nothing while it is Nothing, so FlexGridInitialize must run before
    ''' CacheInfoInitialize.
    ''' </summary>
    Private m_cDBAccess As clsDBAccessDataCollection

    ''' <summary>
    ''' VB6-style constructor that may register the new form as the shared default instance.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' Only the first instance can become the default; later instances created with New stay
        ' independent.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    ' Also becomes the default when this form type declares the assembly's entry
                    ' point. Any exception, such as a missing entry point, is caught and ignored.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns the shared instance and builds a new one if none exists or the previous one was
    ''' disposed. The flag set around New tells the constructor to store it.
    ''' </summary>
    Public Shared Property DefInstance() As frmTagSelectTable
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmTagSelectTable()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmTagSelectTable)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    '-------------------------------------------------------------------------------
    '   機能        :
    '   引数        :
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private WithEvents m_cfrmTagAssign As frmTagAssign
    ''' <summary>
    ''' Opens frmTagAssign in edit mode, prefilled from the selected grid row, along with the list
    ''' of existing tag names. The dialog's AdditionButtonClick then overwrites that row.
    ''' </summary>
    Private Sub cmdModify_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdModify.Click
        On Error GoTo ErrorHandler
        Dim TagName As String
        Dim MachineName As String
        Dim iCnt As Short
        Dim buf As String
        Dim NodeName As String
        '
        m_cfrmTagAssign = New frmTagAssign
        'タグ割付編集変数初期化
        TagName = ""
        MachineName = ""
        NodeName = ""
        buf = ""
        ' Receives node, machine and device address from the DeviceName cell; it is sized to three
        ' elements so the indexes used below exist even when the grid is empty.
        Dim SymbolName As Object
        ReDim SymbolName(2)
        Dim DataType As String
        DataType = ""
        Dim DataSize As String
        DataSize = ""
        ' Element 0 is left unset here; elements 1 and up receive the tag names of the grid's data
        ' rows.
        Dim SheetTagList() As clsTagManagement
        Dim intI As Short
        Dim strTagNameList() As String
        ReDim SheetTagList(0)
        With grdTagAssignTable
            ' Nothing is read from the grid when it has only fixed rows, so the dialog opens with
            ' its own defaults.
            If .Rows > .FixedRows Then
                'タグ名称取得
                TagName = .get_TextMatrix(.Row, enumColPosition.Tag)
                'コントロール(シンボル)番号取得
                buf = .get_TextMatrix(.Row, enumColPosition.DeviceName)
                ' With a limit of 3, only the first two dots split the text, so "N.M.D.X" gives
                ' node "N", machine "M" and address "D.X". A cell with fewer than two dots gives
                ' fewer parts, and indexing them below raises an error that goes to ErrorHandler.
                SymbolName = Split(buf, ".", 3)
                'データタイプ取得
                DataType = .get_TextMatrix(.Row, enumColPosition.DataType)
                'データサイズ取得
                DataSize = .get_TextMatrix(.Row, enumColPosition.DataSize)
            End If
        End With
		
        ' Gives the child dialog the same connection settings this form received, so it can access
        ' the same database.
        With m_cfrmTagAssign
            .SQLServerName = m_strSQLServerName
            .Attestation = m_bAttestation
            .UserName = m_strUserName
            .Password = m_strPassword
            .DatabaseName = m_strDatabaseName
            .ConnectionTime = m_lngConnectionTime
            .RetryCount = m_intRetryCount
            .ActionId = m_strActionID
            .SQLTimeout = m_lngSQLTimeout
			
            If grdTagAssignTable.Rows > grdTagAssignTable.FixedRows Then
                .TagName = TagName '選択されているタグネームを表示
                .NodeName = SymbolName(0)
                .MachineName = SymbolName(1) '選択されているコントロール(シンボル)を表示        
                .SymbolDeviceName = SymbolName(2) '選択されているコントロール(シンボル)のデバイス名を表示
                ' The grid shows the data type as display text, so the text is converted back to
                ' the numeric code the dialog expects.
                .SymbolDataType = modDataTypeChange.DataTypeDispStringToNum(DataType) '選択されているコントロール(シンボル)のデータタイプを表示
                ' A DataSize cell that is not numeric makes CShort raise an error, which
                ' ErrorHandler reports.
                .SymbolDataSize = CShort(DataSize) '選択されているコントロール(シンボル)のデータサイズを表示                      
            End If        
            .OKCaption = LoadResString(OK_CAPTION)
            .CancelCaption = LoadResString(CANCEL_CAPTION)
            ' False marks edit mode; the handler receives this flag ByRef and decides whether to
            ' overwrite the current row or append a new one.
            .AdditionRequest = False
        End With
		
        ' Collects the tag names already in the grid so the dialog has the full list. For example,
        ' with one fixed row and Rows = 4, rows 1 to 3 are copied.
        With grdTagAssignTable
            If .Rows > .FixedRows Then
                ' The upper bound Rows - FixedRows equals the last row index only when exactly one
                ' fixed row exists.
                For iCnt = .FixedRows To .Rows - .FixedRows
                    ReDim Preserve SheetTagList(iCnt)
                    SheetTagList(iCnt) = New clsTagManagement
                    SheetTagList(iCnt).TagName = .get_TextMatrix(iCnt, 1)
                Next
            End If
        End With
		
        ' The dialog reference is released and focus returns to the grid only when
        ' ShowDialog_Renamed returns True.
        If m_cfrmTagAssign.ShowDialog_Renamed(SheetTagList) Then
            m_cfrmTagAssign = Nothing
            grdTagAssignTable.Focus()
        End If
		
        Exit Sub
		
' Every failure is shown as one fixed message code, with Err.Description as its only argument.
ErrorHandler: 
        ReDim strTagNameList(0)
        strTagNameList(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, strTagNameList), MsgBoxStyle.Exclamation, Me.Text)
    End Sub
	
    'UPGRADE_WARNING: イベント frmTagSelectTable.Load に Me.DefInstance に対するハンドラを追加する場合があります。 をクリックしてください。
    Private Sub frmTagSelectTable_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Holds the single argument for the error message when initialization raises an error.
        Dim strTagName() As String
        On Error GoTo ErrorHandler
		
        ' CacheInfoInitialize and FlexGridInitialize rethrow database errors, so any of them ends
        ' up here as one message box.
        Call FormInitialize()
		
        Exit Sub
		
ErrorHandler: 
        ReDim strTagName(0)
        strTagName(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, strTagName), MsgBoxStyle.Exclamation, Me.Text)
    End Sub
	
    '-------------------------------------------------------------------------------
    '   機能        : Form Resizeイベント処理
    '   引数        :  ARG1 - (I/ )
    '                  ARG2 - (I/ )
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub frmTagSelectTable_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Any error while sizing is swallowed, so a resize never shows a message.
        On Error GoTo ErrorHandler
		
        '割付グリッドリサイズ
        grdTagAssignTable.Width = Me.ClientRectangle.Width - picButtonPanel1.Width - grdTagAssignTable.Left
        ' The grid fills the client area left of picButtonPanel1 and above both picButtonPanel2
        ' and the status bar, keeping its own top-left position.
        grdTagAssignTable.Height = Me.ClientRectangle.Height - picButtonPanel2.Height - grdTagAssignTable.Top - StatusBar.Height
		
        Exit Sub
		
' Empty handler: the resize is simply abandoned.
ErrorHandler: 
		
    End Sub
	
    '-------------------------------------------------------------------------------
    '   機能        : フォーム初期化処理
    '   引数        :
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub FormInitialize()
		
        ' Every visible caption comes from the string resources, using the ID constants declared
        ' above.
        Me.Text = LoadResString(FORM_CAPTION)
        lblTagAssignTableLabel.Text = LoadResString(ASSIGN_TABLE_CAPTION)
        cmdAdd.Text = LoadResString(ADD_CAPTION)
        cmdModify.Text = LoadResString(MODIFY_CAPTION)
        cmdRemove.Text = LoadResString(REMOVE_CAPTION)
        cmdOK.Text = LoadResString(OK_CAPTION)
        cmdCancel.Text = LoadResString(CANCEL_CAPTION)
        fraDeviceCache.Text = LoadResString(DEVICE_CACHE_CAPTION)
        optDeviceCache(0).Text = LoadResString(USE_CAPTION)
        optDeviceCache(1).Text = LoadResString(NOT_USE_CAPTION)
        lblSampleRateLabel.Text = LoadResString(POOLING_CYCLE_CAPTION)
        lblMilliSecond.Text = LoadResString(MS_CAPTION)
		
        ' SymbolTreeBox is not used for picking here: CheckSymbolInformation feeds it values and
        ' reads SymbolCheckResult, so these style settings apply to that check.
        With SymbolTreeBox
            .GroupStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ElementStyle
            .SymbolStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ElementStyle
            .EnableGroup = False
            .EnableGroupArraySymbol = True
            .SelectFirstSymbol = False
            .DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModalMode
        End With
		
        '割付グリッド初期化
        Call FlexGridInitialize()
		
        'キャッシュ情報初期化
        Call CacheInfoInitialize()
		
    End Sub
	
    '-------------------------------------------------------------------------------
    '   機能        : キャッシュ情報初期化処理
    '   引数        : なし
    '   機能説明    : キャッシュ情報を読込み表示する
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub CacheInfoInitialize()
        ' Reads the cache setting and shows it in the option buttons and the sample rate box. It
        ' depends on m_cDBAccess already existing.
        Dim lngErrorNo As Integer
        Dim strSQLServerName As String
		
        ' Errors are not shown here: the handler closes the database and raises the error number
        ' again for the Load handler.
        On Error GoTo ErrorHandler
		
        ' Points the shared helper at the sampling table. This is a no-op if FlexGridInitialize
        ' has not created the helper yet.
        Call SetDBAccessProperty(constProcessDataSampTbl)
		
        ' The helper fills this object through LoadCacheParameter.
        Dim CacheInfo As clsCacheManagement
        Dim strError(0) As String
		
        'インスタンス変数生成
        CacheInfo = New clsCacheManagement
		
        ' A failed open or load only shows a message. The code still continues to the display
        ' step, which uses whatever CacheInfo then holds.
        If (m_cDBAccess.DbOpen() = 0) Then
            If m_cDBAccess.LoadCacheParameter(CacheInfo) <> 0 Then
                Call GetLastError(lngErrorNo, strError)
                MsgBox(GetProEasyMessage(lngErrorNo, strError), MsgBoxStyle.Exclamation, Me.Text)
            End If
            Call m_cDBAccess.DbClose()
        Else
            Call GetLastError(lngErrorNo, strError)
            MsgBox(GetProEasyMessage(lngErrorNo, strError), MsgBoxStyle.Exclamation, Me.Text)
        End If
		
        ' The Else branch applies the defaults: cache on and a 1000 ms cycle.
        If Not(CacheInfo Is Nothing) Then
            If CacheInfo.CacheEnable = True Then
                optDeviceCache(0).Checked = True
            Else
                optDeviceCache(1).Checked = True
            End If
            ' The polling cycle is converted to Integer and assigned to Text; Option Strict Off
            ' allows the implicit conversion to string.
            NumUdSampleRate.Text = CInt(CacheInfo.PollingCycle)
        Else
            optDeviceCache(0).Checked = True
            NumUdSampleRate.Text = constDefaultSampleRate
        End If
		
        Exit Sub
		
' Only Err.Number is saved and raised again; the description from the original error is not
' carried forward.
ErrorHandler: 
        Dim oErr As Object
        oErr = Err.Number
        If Not m_cDBAccess Is Nothing Then m_cDBAccess.DbClose() 'DBクローズ
        Err.Clear()
        ' Sends the error up to FormInitialize, and from there to frmTagSelectTable_Load, which
        ' shows it.
        Err.Raise(oErr)
    End Sub
	
    '-------------------------------------------------------------------------------
    '   機能        : 割付グリッドコントロール初期化処理
    '   引数        :
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub FlexGridInitialize()
        ' Sets up the grid columns and headers, creates the database helper, loads the tag rows
        ' and tag descriptions, and fills one grid row per tag. Cells that fail a check are marked
        ' in red.
        Dim i As Short
        Dim j As Short
        Dim strTagName(0) As String
        Dim RowCount As Integer
        Dim lngErrorNo As Integer
        Dim oErr As Object
        Dim ProcessTagParameter() As clsTagManagement
        Dim TagGroupParameter() As clsTagManagement
		
        ' The handler makes the grid visible again, closes the database and raises the error
        ' number again for the caller.
        On Error GoTo ErrorHandler
		
        ' The grid is hidden while it is filled and shown again on every exit path, including the
        ' error handler.
        With grdTagAssignTable
            .Visible = False
			
            '文字列表示
            .set_ColAlignment(-1, 1)
			
            '項目幅設定
            .set_ColWidth(enumColPosition.Label, enumColWidth.Label)
            ' Column 0 keeps an empty header; it shows row numbers. Alignment index -1 applies
            ' left-centre alignment to every column.
            .set_ColWidth(enumColPosition.Tag, enumColWidth.Tag)
            .set_ColWidth(enumColPosition.DeviceName, enumColWidth.DeviceName)
            .set_ColWidth(enumColPosition.DataType, enumColWidth.DataType)
            .set_ColWidth(enumColPosition.DataSize, enumColWidth.DataSize)
            .set_ColWidth(enumColPosition.Description, enumColWidth.Description)
			
            '見出し作成
            .set_TextMatrix(0, enumColPosition.Tag, LoadResString(TAG_NAME_CAPTION))
            ' Row 0 is the header row; the data rows start below it.
            .set_TextMatrix(0, enumColPosition.DeviceName, LoadResString(DEVICE_SYMBOL_CAPTION))
            .set_TextMatrix(0, enumColPosition.DataType, LoadResString(DATA_TYPE_CAPTION))
            .set_TextMatrix(0, enumColPosition.DataSize, LoadResString(DATA_SIZE_CAPTION))
            .set_TextMatrix(0, enumColPosition.Description, LoadResString(DESCRIPTION_CAPTION))
			
            'クラスインスタンス生成
            m_cDBAccess = New clsDBAccessDataCollection()
            'ＤＢ読込用変数リサイズ
            ReDim ProcessTagParameter(0)
            ' Each array starts with one element, and the load calls fill it through the array
            ' parameter.
            ReDim TagGroupParameter(0)
            'インスタンス変数生成
            ProcessTagParameter(0) = New clsTagManagement
            ' TagGroupParameter supplies the descriptions and the set of known tag names that the
            ' tag rows are matched against.
            TagGroupParameter(0) = New clsTagManagement
            ' Creating the helper just above is what allows this call to copy the connection
            ' settings; otherwise SetDBAccessProperty would skip them.
            Call SetDBAccessProperty(constProcessTagTbl)
            If (m_cDBAccess.DbOpen() = 0) Then
                ' The description list is loaded only after the tag rows load without error. A
                ' failure in either load only shows a message, and filling continues.
                If m_cDBAccess.LoadProcessTagParameter(ProcessTagParameter) = 0 Then
                    If m_cDBAccess.LoadTagParameter(TagGroupParameter) <> 0 Then
                        Call GetLastError(lngErrorNo, strTagName)
                        MsgBox(GetProEasyMessage(lngErrorNo, strTagName), MsgBoxStyle.Exclamation, Me.Text)
                    End If
                Else
                    Call GetLastError(lngErrorNo, strTagName)
                    MsgBox(GetProEasyMessage(lngErrorNo, strTagName), MsgBoxStyle.Exclamation, Me.Text)
                End If
                ' The connection is closed before the grid is filled, so the later symbol checks
                ' run without an open database.
                Call m_cDBAccess.DbClose()
            Else
                ' If the database cannot be opened, the grid stays empty but visible, and the
                ' method returns without raising an error.
                Call GetLastError(lngErrorNo, strTagName)
                MsgBox(GetProEasyMessage(lngErrorNo, strTagName), MsgBoxStyle.Exclamation, Me.Text)
				
                ' Shown again here because this exit skips the normal .Visible = True below.
                .Visible = True
                Exit Sub
            End If
			
            ' Starts at index FixedRows, so element 0 of the loaded array is never shown when
            ' there is at least one fixed row.
            For i = .FixedRows To UBound(ProcessTagParameter)
                'グリッド行数加算
                .Rows = .Rows + 1
                ' Each iteration adds one row, so RowCount is the new last data row. With one
                ' fixed row, the third tag goes to row 3.
                RowCount = .Rows - .FixedRows
                '文字列表示
                .set_TextMatrix(RowCount, enumColPosition.Label, RowCount)
                .set_TextMatrix(RowCount, enumColPosition.Tag, ProcessTagParameter(i).TagName)
                ' Joins node, machine and address with dots. cmdModify_Click and cmdOK_Click split
                ' this text back on its first two dots.
                .set_TextMatrix(RowCount, enumColPosition.DeviceName, ProcessTagParameter(i).NodeName & "." & ProcessTagParameter(i).MachineName & "." & ProcessTagParameter(i).DeviceAddress)
                ' The type is stored in the database as text and converted here to display text;
                ' cmdOK_Click later saves the display text as it is.
                .set_TextMatrix(RowCount, enumColPosition.DataType, DataTypeDBStringToDispString(ProcessTagParameter(i).DataType))
                ' A numeric size placed in a text cell; Option Strict Off converts it to string.
                .set_TextMatrix(RowCount, enumColPosition.DataSize, ProcessTagParameter(i).DataSize)
				
                'シンボル情報像のチェック
                If CheckSymbolInformation(ProcessTagParameter(i).NodeName, ProcessTagParameter(i).MachineName, ProcessTagParameter(i).DeviceAddress, DataTypeDBStringToNum(ProcessTagParameter(i).DataType)) = False Then
                    ' Sets the current cell to row i in the DeviceName column so that
                    ' CellForeColor colours only that cell red.
                    .Row = i
                    .Col = enumColPosition.DeviceName
                    .CellForeColor = System.Drawing.Color.Red
                End If
				
                ' Looks for a description with the same tag name, skipping element 0 and any
                ' Nothing entries. The first match wins.
                For j = 1 To UBound(TagGroupParameter)
                    ' Empty slots are skipped, but they still count toward the j = UBound check
                    ' below.
                    If Not(TagGroupParameter(j) Is Nothing) Then
                        ' Comparison is exact and case-sensitive under the default Option Compare
                        ' Binary.
                        If ProcessTagParameter(i).TagName = TagGroupParameter(j).TagName Then
                            .set_TextMatrix(RowCount, enumColPosition.Description, TagGroupParameter(j).TagDescription)
                            Exit For
                        End If
                    End If
                    ' Reached on the last pass only without a match, because a match at the last
                    ' index takes Exit For first. For example, with UBound 3 and a match at j = 2
                    ' the tag stays black; with no match it turns red.
                    If j = UBound(TagGroupParameter) Then
                        .Row = i
                        .Col = enumColPosition.Tag
                        .CellForeColor = System.Drawing.Color.Red
                    End If
                Next 
				
                ' With no description entries the loop above does not run, so the tag cell is
                ' marked red here instead.
                If UBound(TagGroupParameter) = 0 Then
                    .Row = i
                    .Col = enumColPosition.Tag
                    .CellForeColor = System.Drawing.Color.Red
                End If
            Next 
			
            ' When any data row exists, the current cell moves to the top-left visible cell,
            ' replacing the position left by the red-marking steps.
            If .FixedRows <> .Rows Then
                .Col = .LeftCol
                .Row = .TopRow
            End If
			
            ' Reached only after a successful open; the other exits set Visible themselves.
            .Visible = True
        End With
		
        Exit Sub
		
' Restores visibility before raising again, so an error never leaves the grid hidden.
ErrorHandler: 
        grdTagAssignTable.Visible = True
        ' Only the number is kept; Err.Clear resets the error state, and Err.Raise then starts a
        ' new error with that number.
        oErr = Err.Number
        If Not m_cDBAccess Is Nothing Then m_cDBAccess.DbClose() 'DBクローズ
        Err.Clear()
		
        Err.Raise(oErr)
    End Sub
	
    '-------------------------------------------------------------------------------
    '   機能        :
    '   引数        :
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Function CheckSymbolInformation(ByVal NodeName As String, ByVal MachineName As String, ByVal DeviceAddress As String, ByVal DataType As Short) As Boolean
		
        ' Returns False unless the symbol control reports the values as valid.
        CheckSymbolInformation = False
		
        ' Loads the values into the shared SymbolTreeBox and reads back its check result. The
        ' control keeps these values until the next call sets new ones.
        With SymbolTreeBox
            .NodeName = NodeName
            .MachineName = MachineName
            .DataType = CType(DataType, SymbolIconLib.DataTypeTextBox.easyAppKind)
            .SymbolText = DeviceAddress
			
            ' SymbolCheckResult is read after all four inputs are set, so the check covers the
            ' combination of node, machine, data type and address.
            CheckSymbolInformation = .SymbolCheckResult
        End With
		
    End Function
	
    '-------------------------------------------------------------------------------
    '   機能        : DBアクセスクラスのプロパティ設定処理
    '   引数        :  ARG1 - (I/ )
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub SetDBAccessProperty(ByVal DBTableName As String)
        ' Copies the stored connection settings and the target table into the helper before each
        ' DbOpen, because reads and writes use two different tables.
        If Not m_cDBAccess Is Nothing Then
            With m_cDBAccess
                .SQLServerName = m_strSQLServerName
                .Attestation = m_bAttestation
                .UserName = m_strUserName
                .Password = m_strPassword
                .DatabaseName = m_strDatabaseName
                .ConnectionTime = m_lngConnectionTime
                .RetryCount = m_intRetryCount
                .ActionId = m_strActionID
                .DBTableName = DBTableName
                .SQLTimeout = m_lngSQLTimeout
            End With
        End If
    End Sub
	
    '-------------------------------------------------------------------------------
    '   機能        : OKボタンクリック処理
    '   引数        : ARG1 - (I/ )
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Checks the cycle, copies the grid into an array, clears and rewrites the tag table,
        ' saves the cache setting, and then closes the form with SheetResult = True. Any failure
        ' shows a message and leaves the form open.
        Dim lngErrorNo As Integer
        Dim strSQLServerName As String
		
        Dim CacheInfo As clsCacheManagement '機種別キャッシュ管理クラス
		
        Dim strError(0) As String
        Dim ProcessTagParameter() As clsTagManagement
        Dim intRowCount As Short
        Dim i As Short
        Dim j As Short
        Dim strTagName() As String
        Dim strTag As Object
		
        ' The handler reports Err.Description and closes the database if the helper exists.
        On Error GoTo ErrorHandler
        'キャッシュ周期チェック
        If optDeviceCache(0).Checked = True Then
            ' The cycle is checked only when the cache is on. When it is off the box text is not
            ' used, and 1000 is saved instead.
            lngErrorNo = CheckCacheCycle()
            If lngErrorNo <> 0 Then
                MsgBox(GetProEasyMessage(lngErrorNo, strError), MsgBoxStyle.Exclamation, Me.Text)
                NumUdSampleRate.Focus()
                Exit Sub
            End If
        End If
		
        ' Copies the grid into the array that SaveProcessTagParameter expects.
        With grdTagAssignTable
            '処理用グリッドサイズ変更
            intRowCount = .Rows - .FixedRows
            ' Sized to the number of data rows. With one fixed row and Rows = 4, this gives
            ' elements 0 to 3; elements 1 to 3 are filled and element 0 stays Nothing.
            ReDim ProcessTagParameter(intRowCount)
			
            '処理用グリッドに格納
            For i = .FixedRows To intRowCount            
                ' The loop runs only while i <= intRowCount, so it reaches every data row only
                ' when there is exactly one fixed row.
                ProcessTagParameter(i) = New clsTagManagement
                ProcessTagParameter(i).TagName = .get_TextMatrix(i, enumColPosition.Tag)
                ' The same three-part split as in cmdModify_Click. A DeviceName cell without two
                ' dots makes the indexing below raise an error, which ErrorHandler reports.
                strTag = Split(.get_TextMatrix(i, enumColPosition.DeviceName), ".", 3)
                ProcessTagParameter(i).NodeName = strTag(0)
                ProcessTagParameter(i).MachineName = strTag(1)
                ProcessTagParameter(i).DeviceAddress = strTag(2)
                ' Saves the DataType cell's display text without converting it back to the
                ' database form.
                ProcessTagParameter(i).DataType = .get_TextMatrix(i, enumColPosition.DataType)
                ProcessTagParameter(i).DataSize = .get_TextMatrix(i, enumColPosition.DataSize)
            Next
        End With
		
        ' The With block holds the helper created in FlexGridInitialize. The shared fields are
        ' refreshed by SetDBAccessProperty inside the block.
        With m_cDBAccess
            ' The tag table is selected first for the clear and save; the sampling table is
            ' selected later for the cache save on the same open connection.
            Call SetDBAccessProperty(constProcessTagTbl)
            If (.DbOpen() = 0) Then
                ' The whole tag table is cleared and then written from the grid. A failure at
                ' either step shows a message, closes the database and keeps the form open.
                If m_cDBAccess.ClearProcessTagParameter <> 0 Then
                    Call GetLastError(lngErrorNo, strError)
                    MsgBox(GetProEasyMessage(lngErrorNo, strError), MsgBoxStyle.Exclamation, Me.Text)
                    m_cDBAccess.DbClose()
                    Exit Sub
                End If
                ' The save runs only after the clear returns 0.
                If m_cDBAccess.SaveProcessTagParameter(ProcessTagParameter) <> 0 Then
                    Call GetLastError(lngErrorNo, strError)
                    MsgBox(GetProEasyMessage(lngErrorNo, strError), MsgBoxStyle.Exclamation, Me.Text)
                    m_cDBAccess.DbClose()
                    Exit Sub
                End If
                ' Only the table name changes; the connection stays open for the cache save.
                Call SetDBAccessProperty(constProcessDataSampTbl)
                CacheInfo = New clsCacheManagement
                If optDeviceCache(0).Checked = True Then
                    CacheInfo.CacheEnable = True
                ElseIf optDeviceCache(1).Checked = True Then    
                    CacheInfo.CacheEnable = False
                End If
                ' An enabled cache saves the box value as a whole number; a disabled cache always
                ' saves constDefaultSampleRate.
                If CacheInfo.CacheEnable = True Then
                    CacheInfo.PollingCycle = CInt(NumUdSampleRate.Text)
                Else
                    CacheInfo.PollingCycle = constDefaultSampleRate
                End If
                'キャッシュの周期を追加するため
                CacheInfo.TableUnit = m_strTableUnit
                'キャッシュ情報更新処理
                If m_cDBAccess.SaveCacheParameter(CacheInfo) <> 0 Then
                    ' A failed cache save leaves the tag changes already written above and keeps
                    ' the form open.
                    Call GetLastError(lngErrorNo, strError)
                    MsgBox(GetProEasyMessage(lngErrorNo, strError), MsgBoxStyle.Exclamation, Me.Text)
                    m_cDBAccess.DbClose()
                    Exit Sub
                End If
                ' Normal close, reached only when every step has returned 0.
                Call .DbClose()
            Else
                ' If the database cannot be opened, nothing is written and the form stays open.
                Call GetLastError(lngErrorNo, strError)
                MsgBox(GetProEasyMessage(lngErrorNo, strError), MsgBoxStyle.Exclamation, Me.Text)
                Exit Sub
            End If
        End With
		
        ' SheetResult is set before Close, so the caller reads True after the form closes.
        SheetResult = True
        Me.Close()
		
        Exit Sub
' An error raised after DbOpen would otherwise leave the connection open, so the handler closes it
' here.
ErrorHandler: 
        ReDim strTagName(0)
        strTagName(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, strTagName), MsgBoxStyle.Exclamation, Me.Text)
        ' Skipped when the helper was never created, for example if grid setup failed before New.
        If Not m_cDBAccess Is Nothing Then m_cDBAccess.DbClose()
    End Sub
	
	
    '-------------------------------------------------------------------------------
    '   機能        :
    '   引数        :
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Closing with the window's close box does not run this handler, so SheetResult then keeps
        ' its previous value.
        SheetResult = False
        Me.Close()
    End Sub
	
    '-------------------------------------------------------------------------------
    '   機能        :
    '   引数        :
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        ' Opens frmTagAssign in add mode with the existing tag names. Each press of its addition
        ' button appends a grid row through AdditionButtonClick, up to constMAXEntry.
        On Error GoTo ErrorHandler
        Dim intCnt As Short
        '
        m_cfrmTagAssign = New frmTagAssign
        'フォームに渡すパラメータ設定
        Dim strTagName() As String
		
        ' Add mode uses the Addition and Close captions instead of OK and Cancel, and sets
        ' AdditionRequest to True.
        With m_cfrmTagAssign
            .SQLServerName = m_strSQLServerName
            .Attestation = m_bAttestation
            .UserName = m_strUserName
            .Password = m_strPassword
            .DatabaseName = m_strDatabaseName
            .ConnectionTime = m_lngConnectionTime
            .RetryCount = m_intRetryCount
            .ActionId = m_strActionID
            .OKCaption = LoadResString(ADDITION_CAPTION)
            .CancelCaption = LoadResString(CLOSE_CAPTION)
            .AdditionRequest = True
            .SQLTimeout = m_lngSQLTimeout
        End With
        Dim SheetTagList() As clsTagManagement
        Dim intI As Short
        ' Unlike cmdModify_Click, element 0 is filled here with an empty clsTagManagement.
        ReDim SheetTagList(0)
        SheetTagList(0) = New clsTagManagement
        With grdTagAssignTable
            ' Copies the Tag column of every data row. With one fixed row and Rows = 4, rows 1 to
            ' 3 are copied into elements 1 to 3.
            For intCnt = .FixedRows To .Rows - .FixedRows
                ReDim Preserve SheetTagList(intCnt)
                SheetTagList(intCnt) = New clsTagManagement
                SheetTagList(intCnt).TagName = .get_TextMatrix(intCnt, enumColPosition.Tag)
            Next
        End With
        ' True from the dialog releases it and returns focus to the grid; otherwise the reference
        ' is kept until the next Add or Modify.
        If m_cfrmTagAssign.ShowDialog_Renamed(SheetTagList) Then
            m_cfrmTagAssign = Nothing
            grdTagAssignTable.Focus()
        End If
		
        Exit Sub
		
' The same single message format as the other button handlers.
ErrorHandler: 
        ReDim strTagName(0)
        strTagName(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, strTagName), MsgBoxStyle.Exclamation, Me.Text)
    End Sub
	
    '-------------------------------------------------------------------------------
    '   機能        : 機器情報設定画面から呼ばれる
    '   引数        : ARG1 - (I/ )
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub m_cfrmTagAssign_AdditionButtonClick(ByRef AdditionRequest As Boolean) Handles m_cfrmTagAssign.AdditionButtonClick
        ' Handles the child dialog's addition event. It either appends a row or overwrites the
        ' current row with the dialog's values, and it enforces the 200-row limit in add mode.
        Dim intAddRowCnt As Short
        Dim strTagName As String
        Dim strSymbolName As String
        Dim intDataType As Short
        Dim intDataSize As Short
        Dim strDescription As String
		
        ' The values are read before the OKButtonStatus check, but they are used only when that
        ' status is True.
        With m_cfrmTagAssign
            strTagName = .TagName
            strSymbolName = .SymbolDeviceName
            intDataType = .SymbolDataType
            intDataSize = .SymbolDataSize
            strDescription = .TagDescription
        End With
        ' Nothing changes in the grid unless the dialog reports its OK status as True.
        If m_cfrmTagAssign.OKButtonStatus = True Then
            With grdTagAssignTable
                Dim strError() As String
                '新規追加
                If AdditionRequest = True Then
                    ' Rejects a new row once the data rows reach 200. For example, with one fixed
                    ' row and Rows = 201 there are 200 data rows, so the 201st is refused.
                    If .Rows - .FixedRows >= constMAXEntry Then
                        ReDim strError(0)
                        strError(0) = CStr(constMAXEntry)
                        MsgBox(GetProEasyMessage(-1062205943, strError), MsgBoxStyle.Exclamation, Me.Text)
                        ' Tells the dialog that this addition was not accepted.
                        m_cfrmTagAssign.AdditionStatus = False
                        Exit Sub
                    End If
                End If
                '新規追加
                If AdditionRequest = True Or .Rows = .FixedRows Then
                    '行数を増やす
                    .Rows = .Rows + 1
                    'カレント行修正
                    intAddRowCnt = .Rows - .FixedRows
                Else
                    '入力された行位置へ移動
                    intAddRowCnt = .Row
                End If
                ' A new row goes to the end, or into the first row when the grid is empty even in
                ' edit mode. Otherwise the current .Row is used, which is the row cmdModify_Click
                ' read.
                .Row = intAddRowCnt
                'エラーメッセージ削除
                .Col = enumColPosition.DeviceName
                ' Clears any red mark from the initial load, because the row now holds values just
                ' entered in the dialog.
                .CellForeColor = System.Drawing.Color.Black
				
                'エラーメッセージ削除
                .Col = enumColPosition.Tag
                .CellForeColor = System.Drawing.Color.Black
                '文字列表示
                .Col = enumColPosition.Tag
                ' Column 0 gets the row number, matching the numbering used in FlexGridInitialize.
                .set_TextMatrix(intAddRowCnt, enumColPosition.Label, intAddRowCnt)
                .set_TextMatrix(intAddRowCnt, enumColPosition.Tag, strTagName)
                ' The DeviceName cell takes SymbolDeviceName as it is. cmdOK_Click later splits
                ' this cell on its first two dots, so it must hold node.machine.address.
                .set_TextMatrix(intAddRowCnt, enumColPosition.DeviceName, strSymbolName)
                .set_TextMatrix(intAddRowCnt, enumColPosition.DataType, DataTypeNumToDispString(intDataType))
                ' The numeric type goes back through DataTypeNumToDispString to the display text
                ' used in this column.
                .set_TextMatrix(intAddRowCnt, enumColPosition.DataSize, intDataSize)
                .set_TextMatrix(intAddRowCnt, enumColPosition.Description, strDescription)
				
				
                ' Makes the written row current, then moves lblRowMove to that cell's top-left
                ' corner.
                .Row = intAddRowCnt
                ' The grid's pixel position is converted to twips, the cell's twip offset is
                ' added, and the sum is converted back to pixels. Only X and Y are applied, so the
                ' label keeps its size.
                lblRowMove.SetBounds(CInt(Compatibility.VB6.TwipsToPixelsX(Compatibility.VB6.PixelsToTwipsX(grdTagAssignTable.Left) + .CellLeft)), CInt(Compatibility.VB6.TwipsToPixelsY(Compatibility.VB6.PixelsToTwipsY(grdTagAssignTable.Top) + .CellTop)), 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)
				
            End With
        End If
    End Sub
	
    '-------------------------------------------------------------------------------
    '   機能        : 削除ボタンクリック処理
    '   引数        :
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        ' After confirmation, removes the selected row and renumbers column 0. Changes stay in the
        ' grid until cmdOK_Click rewrites the table.
        On Error GoTo ErrorHandler
        Dim RetCode As Short
        Dim strTagName() As String
        Dim i As Short
        Dim strMsg As String
        '
		
        With grdTagAssignTable
            ' Does nothing when the grid holds only fixed rows.
            If .FixedRows <> .Rows Then
                ' The {0:s} placeholder in the resource text is replaced with the selected tag
                ' name, and a second resource line is added on a new line.
                strMsg = Replace(LoadResString(REMOVE_TAG_MSG), "{0:s}", .get_TextMatrix(.Row, enumColPosition.Tag)) & vbCrLf & LoadResString(ALL_RIGHT_MSG)
                ' DefaultButton2 makes No the default, so pressing Enter does not delete.
                RetCode = MsgBox(strMsg, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, Me.Text)
                If RetCode = MsgBoxResult.Yes Then
                    ' The grid is hidden during the removal and renumbering so it redraws only
                    ' once.
                    .Visible = False
                    ' RemoveItem is used only while more than one data row remains; the last data
                    ' row is removed by setting Rows back to FixedRows, because MSFlexGrid does
                    ' not allow RemoveItem on the last non-fixed row.
                    If .Rows > .FixedRows + 1 Then
                        .RemoveItem(.Row)
                    Else
                        .Rows = .FixedRows
                    End If
                    ' Renumbers column 0 so the labels stay 1, 2, 3 and so on after a middle row
                    ' is removed; with no rows left the loop does not run.
                    For i = .FixedRows To .Rows - .FixedRows
                        .set_TextMatrix(i, enumColPosition.Label, i)
                    Next 
                    .Visible = True
                End If
                ' Focus returns to the grid whether or not the user confirmed.
                .Focus()
            End If
        End With
		
        Exit Sub
		
ErrorHandler: 
        ReDim strTagName(0)
        strTagName(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, strTagName), MsgBoxStyle.Exclamation, Me.Text)
    End Sub
	
    '-------------------------------------------------------------------------------
    '   機能        : フレックスグリッドクリック処理
    '   引数        :
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub grdTagAssignTable_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grdTagAssignTable.ClickEvent
        ' Sorts the grid by a header cell that is clicked, alternating the direction on each
        ' click.
        Dim j As Short
        Dim Record As Short
		
        With grdTagAssignTable
            ' Clicks on an empty grid are ignored.
            If .Rows <> .FixedRows Then
                ' Only a click on the header row in a column other than the row-number column
                ' starts a sort.
                If .MouseRow = 0 And .MouseCol <> 0 Then
                    .Visible = False
					
                    ' MSFlexGrid sorts by the current Col, so it is set to the clicked column
                    ' first.
                    .Col = .MouseCol
                    If m_bSortOrder = False Then
                        ' Value 1 is MSFlexGrid's generic ascending sort, and 2 below is generic
                        ' descending. Because the flag is shared by all columns, a click on a new
                        ' column continues the alternation.
                        .Sort = 1
                        m_bSortOrder = True
                    Else
                        .Sort = 2
                        m_bSortOrder = False
                    End If
                    ' The row numbers moved with their rows, so column 0 is renumbered in the new
                    ' order.
                    For Record = .FixedRows To .Rows - .FixedRows
                        .set_TextMatrix(Record, enumColPosition.Label, Record)
                    Next Record
						
                    .Visible = True
                    .Focus()
                End If
            End If
        End With
    End Sub
	
    '------------------------------------------------------------------------------
    'アクション:フレックスグリッドのダブルクリック処理
    '説明      :
    '引数      :なし
    '戻り値    :なし
    '------------------------------------------------------------------------------
    Private Sub grdTagAssignTable_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grdTagAssignTable.DblClick
        ' Opens the edit dialog for the current row by running the Modify handler. An empty grid
        ' does nothing.
        On Error GoTo ErrorHandler
        Dim strTagName() As String
        With grdTagAssignTable
            If .Rows <> .FixedRows Then
                ' cmdModify_Click catches its own errors, so this handler's ErrorHandler covers
                ' only errors raised before that call.
                Call cmdModify_Click(cmdModify, New System.EventArgs())
            End If
        End With
        Exit Sub
        '
ErrorHandler: 
        ReDim strTagName(0)
        strTagName(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, strTagName), MsgBoxStyle.Exclamation, Me.Text)
    End Sub
	
    'UPGRADE_WARNING: イベント grdTagAssignTable.KeyPressEvent にはキーの押下を取り消す機能が含まれています。詳細は、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="334EF4E8-2765-46E0-A0B5-3E7B3CAD2B7E}"' をクリックしてください。
    Private Sub grdTagAssignTable_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxMSFlexGridLib.DMSFlexGridEvents_KeyPressEvent) Handles grdTagAssignTable.KeyPressEvent
        ' The Enter key follows the same path as a double-click.
        On Error GoTo ErrorHandler
        Dim strEndType() As String
        With grdTagAssignTable
            ' Keys.Return is 13, the same value as the Enter key's keyAscii.
            If eventArgs.keyAscii = System.Windows.Forms.Keys.Return Then
                'Enterキー押下
                Call grdTagAssignTable_DblClick(grdTagAssignTable, New System.EventArgs())
            End If
        End With
		
        Exit Sub
ErrorHandler: 
        ReDim strEndType(0)
        strEndType(0) = Err.Description
        MsgBox(GetProEasyMessage(-1062205951, strEndType), MsgBoxStyle.Exclamation, Me.Text)
    End Sub
	
	
    '-------------------------------------------------------------------------------
    '   機能        : デバイスキャッシュ使用オプションボタンチェック処理
    '   引数        :
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Sub optDeviceCache_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optDeviceCache.CheckedChanged
        ' CheckedChanged also fires for the button being unchecked, so only the newly checked one
        ' is handled.
        If eventSender.Checked Then
            '使用する
            Select Case optDeviceCache.GetIndex(eventSender)
                ' Index 0 means the cache is on, so the polling cycle box becomes editable with
                ' the normal window background.
                Case 0
                    'ポーリング周期テキストボックスを有効化、背景色設定
                    NumUdSampleRate.Enabled = True
                    NumUdSampleRate.BackColor = System.Drawing.ColorTranslator.FromOle(constEnableBackColor)
					
                    '使用しない
                Case 1
                    'ポーリング周期テキストボックスを無効化、背景色設定
                    NumUdSampleRate.Enabled = False
                    ' Index 1 means the cache is off, so the box is disabled and greyed.
                    ' cmdOK_Click then skips the cycle check and saves 1000.
                    NumUdSampleRate.BackColor = System.Drawing.ColorTranslator.FromOle(constDisableBackColor)
            End Select
        End If
    End Sub
	
    '-------------------------------------------------------------------------------
    '   機能        : キャッシュ周期チェック処理
    '   引数        : なし
    '   戻り値      : エラーコード（エラー無しの場合:0000）
    '   機能説明    :
    '   備考        :
    '-------------------------------------------------------------------------------
    Private Function CheckCacheCycle() As Integer
        ' Checks the polling cycle text and returns 0 when it is valid or a message code
        ' otherwise. It rejects empty text, text containing a dot, and anything that is not made
        ' only of the digits 0 to 9.
        Dim i_count As Short
        Dim l_str As String
        Dim l_ret As Integer
		
        ' Stays 0 unless one of the checks below fails.
        CheckCacheCycle = 0
		
        '文字列'ﾁｪｯｸ
        If NumUdSampleRate.Text = vbNullString Then
            ' Empty text gets its own code before any numeric test.
            CheckCacheCycle = -1062205939
        ElseIf InStr(NumUdSampleRate.Text, ".") Then
            CheckCacheCycle = -1062205937
        Else
            '数値ﾁｪｯｸ
            If Not IsNumeric(NumUdSampleRate.Text) Then
                ' Text such as "abc" fails IsNumeric and returns this code.
                CheckCacheCycle = -1062205938 'エラーコード返却
            Else
                '0～9ﾁｪｯｸ
                For i_count = 1 To CShort(Len(NumUdSampleRate.Text))
                    ' Each character must be a digit, so "-100", "+100" and " 100" pass IsNumeric
                    ' but fail here with the same code as non-numeric text. Very large digit
                    ' strings are not limited here.
                    l_ret = Asc(Mid(NumUdSampleRate.Text, i_count, 1))
                    If l_ret < Asc("0") Or l_ret > Asc("9") Then
                        CheckCacheCycle = -1062205938 'エラーコード返却
                        Exit Function
                    End If
                Next 
            End If
        End If
		
    End Function
    ''' <summary>
    ''' The connection properties below are written by the caller before the form loads, because
    ''' FlexGridInitialize reads them during Load.
    ''' </summary>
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
    Public Property ActionId() As String
        Get
            ActionId = m_strActionID
        End Get
        Set(ByVal Value As String)
            m_strActionID = Value
        End Set
    End Property
    ''' <summary>
    ''' True only after cmdOK_Click has saved everything; cmdCancel_Click sets False.
    ''' </summary>
    Public Property SheetResult() As Boolean
        Get
            SheetResult = m_bSheetResult
        End Get
        Set(ByVal Value As Boolean)
            m_bSheetResult = Value
        End Set
    End Property
	
    ''' <summary>
    ''' Used only to fill CacheInfo.TableUnit when cmdOK_Click saves the cache setting.
    ''' </summary>
    Public Property TableUnit() As String
        Get
            TableUnit = m_strTableUnit
        End Get
        Set(ByVal Value As String)
            m_strTableUnit = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied to the database helper and to each frmTagAssign together with the other connection
    ''' settings.
    ''' </summary>
    Public Property SQLTimeout() As Integer
        Get
            SQLTimeout = m_lngSQLTimeout
        End Get
        Set(ByVal Value As Integer)
            m_lngSQLTimeout = Value
        End Set
    End Property
	
End Class
