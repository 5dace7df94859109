' Provides a settings dialog for a multi-recipe write action. It reads the recipe table names, the
' IDs and indexes, and the saved action parameters through clsDBAccessRecipe, and it writes them
' back on OK. On load the table list is filled, and the saved parameters are then pushed into the
' controls. Setting the table text refills the ID list, and each ID selection reloads the recipe
' viewer. Every database helper first copies the connection properties into m_cDBAccess, so the
' caller must set them before the form loads. Device targets use the text form
' "node.machine.address", which is written, parsed and checked the same way on load, on the symbol
' dialog and on save.
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Friend Class frmRecipeSetting
    Inherits System.Windows.Forms.Form
    '*********************************************************************************
    '			Module name :frmRecipeSetting
    '			Function outline:設定
    '*********************************************************************************
#Region "定数変数定義"
    '----- ユーザー作成定数定義 -----
    Private Const constDisableColor As Integer = &H8000000F
    Private Const constEnableColor As Integer = &H80000005
    '----- フォーム表示文字列定数定義 -----
    '表示文字列定数定義
    Private Const FORM_CAPTION As Short = 111
    ''' <summary>
    ''' FORM_CAPTION and these constants are string-resource IDs, and FormInitialize and
    ''' cmdDetail_Click read them with VB6.LoadResString. Changing a value here changes which
    ''' resource text appears on the matching control.
    ''' </summary>
    Private Const RECIPE_TABLE_CAPTION As Short = 112
    Private Const ID_INDEX_CAPTION As Short = 113
    Private Const INDEX_SEARCH_CAPTION As Short = 114
    Private Const SEARCH_ADDRESS_CAPTION As Short = 115
    Private Const SEARCH_DATATYPE_CAPTION As Short = 116
    Private Const SEARCH_DATASIZE_CAPTION As Short = 117
    Private Const TITLE_TRANS_CAPTION As Short = 118
    Private Const TITLE_ADDRESS_CAPTION As Short = 119
    Private Const TITLE_DATASIZE_CAPTION As Short = 121
    Private Const RECIPE_PARAMETER_CAPTION As Short = 122
    Private Const RECIPE_ADDRESS_CAPTION As Short = 123
    Private Const RECIPE_DATATYPE_CAPTION As Short = 124
    Private Const RECIPE_DATASIZE_CAPTION As Short = 125
    Private Const CSV_TRANS_CAPTION As Short = 126
    Private Const CSV_TRANS_NODE_CAPTION As Short = 127
    Private Const IMAGE_TRANS_CAPTION As Short = 128
    Private Const IMAGE_TRANS_NODE_CAPTION As Short = 129
    Private Const DETAIL_CAPTION As Short = 130
    Private Const OK_CAPTION As Short = 131
    Private Const CANCEL_CAPTION As Short = 132
    Private Const RETURN_CAPTION As Short = 133
    Private Const DETAIL_PARM_CAPTION As Short = 134


#End Region

#Region "Windows フォーム デザイナで生成されたコード "
    ''' <summary>
    ''' Backs the DefInstance property, which gives the form a single shared default instance.
    ''' m_InitializingDefInstance is True only while the DefInstance getter is running its own New,
    ''' so the constructor can tell that call apart from other creations.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As frmRecipeSetting
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' Registers this object as the default instance in two cases: when DefInstance is building it,
    ''' or when no default exists yet and this form's class is the one declaring the program's entry
    ''' point. Any other New leaves m_vb6FormDefInstance unchanged.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' For a library assembly, EntryPoint is Nothing, so reading DeclaringType throws.
                ' The empty Catch swallows that, and the form is then simply not made the default.
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Rebuilds the default form whenever none exists or the previous one has been closed and
    ''' disposed. A caller that reads DefInstance after Close therefore gets a fresh form with empty
    ''' connection properties.
    ''' </summary>
    Public Shared Property DefInstance() As frmRecipeSetting
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmRecipeSetting()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmRecipeSetting)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region
    '
    '   アクション共有値
    ' 
    Private Const constRecipeTable As String = "A_MultiRecipeWrite"              '固定レシピテーブル名
    ''' <summary>
    ''' Group codes handed to frmSymbolSetting.Group by SetDeviceAddress. The index search, the
    ''' title transfer and the recipe transfer each pass their own code.
    ''' </summary>
    Private Const constIndexSearch As Short = 1                                 'インデックスサーチ
    Private Const constTitle As Short = 2                                       'タイトル
    Private Const constRecipe As Short = 3               '転送先レシピ名
    ''' <summary>
    ''' Symbol styles. The recipe transfer target uses constArrayStyle, and the index search and
    ''' title targets use constElementStyle. This holds both when a symbol is checked on load and
    ''' when the symbol dialog is opened.
    ''' </summary>
    Private Const constElementStyle As Short = 0
    Private Const constArrayStyle As Short = 1
    ''' <summary>
    ''' Return code that DbOpen, the Load and Save calls and CheckInputData are compared against.
    ''' Any other value is treated as failure.
    ''' </summary>
    Private Const SUCCESS As Short = 0

    '
    '   SQLServer接続共有値
    '
    Private m_strSQLServerName As String                    'ＳＱＬサーバー名称
    ''' <summary>
    ''' Together with m_strSQLServerName, these hold the connection settings set through the public
    ''' properties. They do nothing until SetDBAccessProperty copies them into m_cDBAccess before a
    ''' DbOpen.
    ''' </summary>
    Private m_bAttestation As Boolean                       '認証区分
    Private m_strUserName As String                         'ユーザ名
    Private m_strPassword As String                         'パスワード
    Private m_strDatabaseName As String                     'データベース名称
    Private m_lngConnectionTime As Integer                  '接続パラメータ
    Private m_intRetryCount As Short                        'リトライ回数
    '
    '   共有データ集合体
    '
    Private m_strActionID As String                          'アクションID
    '
    '   処理結果ステータス
    '
    Private m_bSheetResult As Boolean                       '処理終了コード
    '
    '   DBＡｃｃｅｓｓ情報
    '
    Private m_lngSQLTimeout As Integer                      'タイムアウト時間
    '
    '   拡張展開フラグ & 保持変数
    '
    Private m_bFormExpansion As Boolean                     'フォーム拡張展開可否

    '
    '   Declare内部変数
    '
    Private m_cDBAccess As clsDBAccessRecipe                'データベース操作

#Region "プロパティ"
    '*********************************************************************************
    '*　機能　 		：　SQLServer名称設定・取得
    '*********************************************************************************
    Public Property SQLServerName() As String
        Get
            ' None of the connection properties touch the database. Their values take effect only
            ' on the next helper call that runs SetDBAccessProperty.
            SQLServerName = m_strSQLServerName
        End Get
        Set(ByVal Vdata As String)
            m_strSQLServerName = Vdata
        End Set
    End Property
    '*********************************************************************************
    '*　機能　 		：　認証区分　設定・取得
    '*********************************************************************************
    Public Property Attestation() As Boolean
        Get
            Attestation = m_bAttestation
        End Get
        Set(ByVal Vdata As Boolean)
            m_bAttestation = Vdata
        End Set
    End Property
    '*********************************************************************************
    '*　機能　 		：　ユーザー名　設定・取得
    '*********************************************************************************
    Public Property UserName() As String
        Get
            UserName = m_strUserName
        End Get
        Set(ByVal Vdata As String)
            m_strUserName = Vdata
        End Set
    End Property
    '*********************************************************************************
    '*　機能　 		：　パスワード　設定・取得
    '*********************************************************************************
    Public Property Password() As String
        Get
            Password = m_strPassword
        End Get
        Set(ByVal Vdata As String)
            m_strPassword = Vdata
        End Set
    End Property
    '*********************************************************************************
    '*　機能　 		：　データベース名称　設定・取得
    '*********************************************************************************
    Public Property DatabaseName() As String
        Get
            DatabaseName = m_strDatabaseName
        End Get
        Set(ByVal Vdata As String)
            m_strDatabaseName = Vdata
        End Set
    End Property
    '*********************************************************************************
    '*　機能　 		：　接続時間　設定・取得
    '*********************************************************************************
    Public Property ConnectionTime() As Integer
        Get
            ConnectionTime = m_lngConnectionTime
        End Get
        Set(value As Integer)
            m_lngConnectionTime = value
        End Set
    End Property
    '*********************************************************************************
    '*　機能　 		：　リトライ回数　設定・取得
    '*********************************************************************************
    Public Property RetryCount() As Short
        Get
            RetryCount = m_intRetryCount
        End Get
        Set(ByVal Vdata As Short)
            m_intRetryCount = Vdata
        End Set
    End Property
    '*********************************************************************************
    '*　機能　 		：　アクションＩＤ　設定・取得
    '*********************************************************************************
    Public Property ActionId() As String
        Get
            ' Also copied into m_cDBAccess for each connection, and passed to the recipe viewer
            ' with each selected recipe.
            ActionId = m_strActionID
        End Get
        Set(ByVal Vdata As String)
            m_strActionID = Vdata
        End Set
    End Property
    '*********************************************************************************
    '*　機能　 		：　終了コード　設定・取得
    '*********************************************************************************
    Public Property SheetResult() As Boolean
        Get
            ' Set True only after SaveTransferParameter succeeds in cmdOK_Click, and set False by
            ' Cancel. Closing the window any other way leaves whatever value it already had.
            SheetResult = m_bSheetResult
        End Get
        Set(ByVal Vdata As Boolean)
            m_bSheetResult = Vdata
        End Set
    End Property
    '*********************************************************************************
    '*　機能　 		：　タイムアウト時間　設定・取得
    '*********************************************************************************
    Public Property SQLTimeout() As Integer
        Get
            ' Copied into m_cDBAccess like the connection settings, so changing it affects only
            ' later database calls.
            SQLTimeout = m_lngSQLTimeout
        End Get
        Set(ByVal Vdata As Integer)
            m_lngSQLTimeout = Vdata
        End Set
    End Property
#End Region
#Region "拡張フラグ展開"
    '*******************************************************************************
    '   プロパティ名    : Details() As Boolean
    '   実行内容        : フォームを拡張する。
    '   備考            : 設定値
    '                     　TRUE       :フォームの拡張
    '                     　FALSE      :デフォルト
    '*******************************************************************************
    Private Property Details() As Boolean
        Get
            ' Starts False, and FormInitialize sizes the form to Picture1 alone to match. The
            ' collapsed state is the default.
            Details = m_bFormExpansion
        End Get
        Set(ByVal Vdata As Boolean)
            ' Assigning the current value does nothing, so repeated toggles never add Picture2's
            ' width twice.
            If Vdata <> m_bFormExpansion Then
                Dim fWidth As Single

                ' Width is summed in twips and then converted back to pixels. For example,
                ' expanding adds Picture2's width to Picture1's, and collapsing adds 0, so the
                ' form returns to Picture1's width.
                fWidth = CSng(VB.IIf(Vdata, VB6.PixelsToTwipsX([Picture2].Width), 0))
                Me.Width = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX([Picture1].Width) + fWidth))
                ' The widened sheet is moved left as far as it would pass the screen's right edge.
                Me.Left = Math.Max(0, Math.Min(Me.Left, Screen.FromControl(Me).WorkingArea.Right - Me.Width))
                '表示状態変更
                m_bFormExpansion = Vdata
                ' Picture2 is hidden only after the form has shrunk, and it is shown in the same
                ' step that widens the form.
                Picture2.Visible = Vdata
            End If
        End Set
    End Property
#End Region


    Private Enum enumColPosition
        Label
        ItemName
        ItemVal
    End Enum

    '=========================================================================================
    '   イベントプロシージャ
    '=========================================================================================
    Private Sub cmbRecipeID_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbRecipeID.SelectedIndexChanged
        '------------------------------------------------------------
        '   コンボボックス ＩＤ/インデックス選択時
        '------------------------------------------------------------
        Dim cRecipeParam As clsR_MultiRecipe

        ' Any failure here, such as an empty or non-numeric ID part in CInt or an error raised
        ' from GetRecipeParameter, ends in the message box below. In that case the viewer keeps
        ' its previous recipe.
        On Error GoTo Err_Handle

        Dim IndexArray As Object
        ' Item text is "ID / Index", as built in cmbRecipeTable_SelectedIndexChanged. With a limit
        ' of 2, element 1 is everything after the first " / ", so an index that itself holds " / "
        ' stays whole. For "12 / A / B" the lookup key is the ID 12. The lookup uses element 0, the
        ' ID part, which is also what GetParameterFromForm saves. It is passed as a number, since
        ' LoadRecipeParameter searches a String as an index.
        IndexArray = Split(cmbRecipeID.Text, " / ", 2)
        cRecipeParam = GetRecipeParameter(cmbRecipeTable.Text, CInt(IndexArray(0)))
        ' The viewer receives a parameter object even when the load failed, because
        ' GetRecipeParameter always returns a new clsR_MultiRecipe.
        ctrlRecipeViewer.SetRecipeParameter(cRecipeParam, m_strActionID)

        '
        Exit Sub
        '-----------------------------------------
        '	エラー処理
        '-----------------------------------------
Err_Handle:
        '
        Dim strMessage(0) As String
        strMessage(0) = Err.Description
        MsgBox(GetProEasyMessage(&HC0B00601, strMessage), MsgBoxStyle.Exclamation, Text)

        ' GetRecipeParameter already closes the connection on its own errors. This extra close
        ' covers a failure after it, such as one inside the viewer.
        If Not m_cDBAccess Is Nothing Then m_cDBAccess.DbClose()
    End Sub

    ''' <summary>
    ''' The steps must run in this order. The database object has to exist before any helper runs,
    ''' the captions are set next, then the table list is filled, and only then are the saved
    ''' parameters applied. Applying them selects a table, and that needs the table list already in
    ''' the combo.
    ''' </summary>
    Private Sub frmRecipeSetting_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo Err_Handle
        ' Every Get helper skips the database entirely while m_cDBAccess is Nothing, so this must
        ' come before the first one.
        m_cDBAccess = New clsDBAccessRecipe
        FormInitialize()

        Dim strRecipeTable() As String
        ' When the connection fails, GetRecipeTableName returns its one-element placeholder.
        ' UBound is then 0, and the loop below adds no tables.
        strRecipeTable = VB6.CopyArray(GetRecipeTableName())

        ' Errors from individual Add calls are ignored so that one bad entry does not stop the
        ' rest of the list or the parameter load.
        On Error Resume Next
        ' Element 0 of the returned array is a placeholder and is never shown, so table names
        ' start at index 1.
        For i As Short = 1 To UBound(strRecipeTable)
            Call cmbRecipeTable.Items.Add(strRecipeTable(i))
        Next i
        On Error GoTo 0
        On Error GoTo Err_Handle

        Dim cParameter As clsParameterManagement
        ' A failed load still returns a new parameter object. In that case the form is filled from
        ' that object's initial values.
        cParameter = GetTransferParameter()
        If Not cParameter Is Nothing Then SetParameterToForm(cParameter)

        Exit Sub
Err_Handle:
        '
        Dim strMessage(0) As String
        strMessage(0) = Err.Description
        MsgBox(GetProEasyMessage(&HC0B00601, strMessage), MsgBoxStyle.Exclamation, Text)
    End Sub


#Region "フォーム表示初期化処理"
    '*******************************************************************************
    '   メソッドプロシージャ : FormInitialize()
    '   実行内容        : フォームのテキスト値を設定する。
    '*******************************************************************************
    Private Sub FormInitialize()
        '-------------------------------------------------------------
        '   フォーム初期化
        '-------------------------------------------------------------
        Text = VB6.LoadResString(FORM_CAPTION)
        ' Every visible caption comes from the string resources, so the on-screen text can change
        ' without changing code.
        lblRecipeTableLabel.Text = VB6.LoadResString(RECIPE_TABLE_CAPTION)
        lblRecipeIDLabel.Text = VB6.LoadResString(ID_INDEX_CAPTION)
        chkIndexSearch.Text = VB6.LoadResString(INDEX_SEARCH_CAPTION)
        lblSearchIndexLabel.Text = VB6.LoadResString(SEARCH_ADDRESS_CAPTION)
        lblSearchIndexTypeLabel.Text = VB6.LoadResString(SEARCH_DATATYPE_CAPTION)
        lblSearchIndexCountLabel.Text = VB6.LoadResString(SEARCH_DATASIZE_CAPTION)
        chkTitleTransfer.Text = VB6.LoadResString(TITLE_TRANS_CAPTION)
        lblTitleTransferLabel.Text = VB6.LoadResString(TITLE_ADDRESS_CAPTION)
        lblTitleTransferCountLabel.Text = VB6.LoadResString(TITLE_DATASIZE_CAPTION)
        chkRecipeTransfer.Text = VB6.LoadResString(RECIPE_PARAMETER_CAPTION)
        lblRecipeTransferLabel.Text = VB6.LoadResString(RECIPE_ADDRESS_CAPTION)
        lblRecipeTransferTypeLabel.Text = VB6.LoadResString(RECIPE_DATATYPE_CAPTION)
        lblRecipeTransferCountLabel.Text = VB6.LoadResString(RECIPE_DATASIZE_CAPTION)
        chkCSVFileDownload.Text = VB6.LoadResString(CSV_TRANS_CAPTION)
        lblCSVFileDownloadLabel.Text = VB6.LoadResString(CSV_TRANS_NODE_CAPTION)
        chkImageFileDownload.Text = VB6.LoadResString(IMAGE_TRANS_CAPTION)
        lblImageFileDownloadLabel.Text = VB6.LoadResString(IMAGE_TRANS_NODE_CAPTION)

        cmdDetail.Text = VB6.LoadResString(DETAIL_CAPTION)
        cmdOK.Text = VB6.LoadResString(OK_CAPTION)
        cmdCancel.Text = VB6.LoadResString(CANCEL_CAPTION)

        fraRecipeParameter.Text = VB6.LoadResString(DETAIL_PARM_CAPTION)

        ' Starts collapsed at Picture1's width, which matches Details being False.
        Me.Width = [Picture1].Width
        ' SymbolTreeBox is also reused by CheckSymbolInformation, which overwrites its node,
        ' machine, symbol, type and style for each check. Only the settings made here that the
        ' check does not touch stay fixed.
        With SymbolTreeBox
            .GroupStyle = constElementStyle
            .SymbolStyle = constElementStyle
            .EnableGroup = False
            .EnableGroupArraySymbol = True
            .SelectFirstSymbol = False
            .DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModalMode
        End With
    End Sub
#End Region
#Region "レシピテーブル名取得"
    '*****************************************************************************************
    '   メソッドプロシージャ名  : GetRecipeTableName() As String()
    '   実行内容        : レシピテーブル名称の取得処理を行う。
    '   戻り値          : レシピテーブル名一覧
    '*****************************************************************************************
    Private Function GetRecipeTableName() As String()
        ' All four loaders share one pattern. Each copies the settings, opens, reads, closes, and
        ' reports an open failure with a message while returning a default. A runtime error closes
        ' the connection and is raised again with the same number, so the caller's handler shows
        ' it.
        On Error GoTo Err_Handle    '

        Dim lngErrorCode As Integer
        Dim aStrErrParam() As String
        Dim ReturnValue As String()

        ReDim aStrErrParam(0)
        ' Placeholder kept as the result when m_cDBAccess is Nothing or the open fails. Its only
        ' element sits at index 0, which callers skip.
        ReDim ReturnValue(0)
        If Not m_cDBAccess Is Nothing Then
            With m_cDBAccess

                ' Must run before every DbOpen, because m_cDBAccess holds only the settings copied
                ' at its last call.
                SetDBAccessProperty()
                If .DbOpen = SUCCESS Then
                    ReturnValue = VB6.CopyArray(.LoadRecipeTables)
                    Call .DbClose()
                Else
                    GetLastError(lngErrorCode, aStrErrParam)
                    MsgBox(GetProEasyMessage(lngErrorCode, aStrErrParam), MsgBoxStyle.Exclamation, Text)
                End If
            End With
        End If
        GetRecipeTableName = VB6.CopyArray(ReturnValue)

        Exit Function
Err_Handle:
        ' The error number is saved before DbClose can change Err. The error is then raised again
        ' so the caller's handler still runs.
        Dim lngErrNo As Object
        lngErrNo = Err.Number
        If Not m_cDBAccess Is Nothing Then m_cDBAccess.DbClose()

        Err.Clear()
        Err.Raise(lngErrNo)
    End Function
#End Region
#Region "レシピＩＤリスト取得"
    '*****************************************************************************************
    '   メソッドプロシージャ名  : GetRecipeID()
    '   実行内容        : レシピＩＤリストの取得処理を行う。
    '   引数
    '       RecipeTable(入力)   :対象テーブル名   
    '       IDs(出力)           :引数1に該当するレシピＩＤ一覧    
    '       Indexs(出力)        :引数1に該当するインデックス一覧    
    '*****************************************************************************************
    Private Sub GetRecipeID(ByVal RecipeTable As String, ByRef IDs() As Integer, ByRef Indexs() As String)
        ' IDs and Indexs come back as two parallel arrays from separate queries, with element 0
        ' unused. If the open fails or m_cDBAccess is Nothing, the caller's arrays are left
        ' unchanged.
        On Error GoTo Err_Handle

        Dim lngErrorCode As Integer
        Dim aStrErrParam() As String

        ReDim aStrErrParam(0)
        If Not m_cDBAccess Is Nothing Then
            With m_cDBAccess
                SetDBAccessProperty()
                If .DbOpen = SUCCESS Then
                    ' Both loads run on the same open connection, and it is closed only after the
                    ' second one finishes.
                    IDs = .LoadRecipeIDs(RecipeTable)
                    Indexs = .LoadRecipeIndexs(RecipeTable)
                    Call .DbClose()
                Else
                    GetLastError(lngErrorCode, aStrErrParam)
                    MsgBox(GetProEasyMessage(lngErrorCode, aStrErrParam), MsgBoxStyle.Exclamation, Text)
                End If
            End With
        End If
        Exit Sub
Err_Handle:
        Dim lngErrNo As Object
        lngErrNo = Err.Number
        If Not m_cDBAccess Is Nothing Then m_cDBAccess.DbClose()

        Err.Clear()
        Err.Raise(lngErrNo)
    End Sub
#End Region
#Region "レシピパラメータ取得"
    '*****************************************************************************************
    '   メソッドプロシージャ名  : GetRecipeParameter(ByVal RecipeTable As String, ByVal RecipeID As Object) As clsR_MultiRecipe
    '   実行内容        : レシピＩＤに該当するレシピパラメータを取得する。
    '   返り値
    '       レシピパラメータクラス(clsR_MultiRecipe)
    '   引数
    '       RecipeTable(入力)   :対象テーブル名      
    '       RecipeID(入力)   :対象ＩＤ      
    '*****************************************************************************************
    Private Function GetRecipeParameter(ByVal RecipeTable As String, ByVal RecipeID As Object) As clsR_MultiRecipe
        ' RecipeID is passed on unchanged as an Object. The existing note in
        ' cmbRecipeID_SelectedIndexChanged explains why a number is passed rather than text.
        On Error GoTo Err_Handle

        Dim lngErrorCode As Integer
        Dim aStrErrParam() As String

        ' Created up front, so the function returns an object even when the open or the load
        ' fails. The failure is only reported by message box.
        Dim cParameter As New clsR_MultiRecipe

        ReDim aStrErrParam(0)
        If Not m_cDBAccess Is Nothing Then
            With m_cDBAccess
                SetDBAccessProperty()
                If .DbOpen = SUCCESS Then
                    ' A load failure is reported, but the connection is still closed afterwards on
                    ' the next line.
                    If .LoadRecipeParameter(RecipeTable, RecipeID, cParameter) <> SUCCESS Then
                        GetLastError(lngErrorCode, aStrErrParam)
                        MsgBox(GetProEasyMessage(lngErrorCode, aStrErrParam), MsgBoxStyle.Exclamation, Text)
                    End If
                    Call .DbClose()
                Else
                    GetLastError(lngErrorCode, aStrErrParam)
                    MsgBox(GetProEasyMessage(lngErrorCode, aStrErrParam), MsgBoxStyle.Exclamation, Text)
                End If
            End With
        End If
        GetRecipeParameter = cParameter

        Exit Function
Err_Handle:
        Dim lngErrNo As Object
        lngErrNo = Err.Number
        If Not m_cDBAccess Is Nothing Then m_cDBAccess.DbClose()

        Err.Clear()
        Err.Raise(lngErrNo)
    End Function
#End Region
#Region "アクション用パラメータ取得"
    '*****************************************************************************************
    '   メソッドプロシージャ名  : GetTransferParameter()
    '   実行内容        : アクション用設定値を取得する。
    '   返り値
    '       アクション用情報クラス(clsParameterManagement)
    '*****************************************************************************************
    Private Function GetTransferParameter() As clsParameterManagement
        ' Reads the action settings saved for this action. The table name in m_cDBAccess is always
        ' constRecipeTable, not the table chosen in the combo.
        On Error GoTo Err_Handle

        Dim lngErrorCode As Integer
        Dim aStrErrParam() As String

        Dim cParameter As New clsParameterManagement

        ReDim aStrErrParam(0)
        If Not m_cDBAccess Is Nothing Then
            With m_cDBAccess
                SetDBAccessProperty()
                If .DbOpen = SUCCESS Then
                    If .LoadTransferParameter(cParameter) <> SUCCESS Then
                        GetLastError(lngErrorCode, aStrErrParam)
                        MsgBox(GetProEasyMessage(lngErrorCode, aStrErrParam), MsgBoxStyle.Exclamation, Text)
                    End If
                    Call .DbClose()
                Else
                    GetLastError(lngErrorCode, aStrErrParam)
                    MsgBox(GetProEasyMessage(lngErrorCode, aStrErrParam), MsgBoxStyle.Exclamation, Text)
                End If
            End With
        End If
        ' Never Nothing on a normal return. The check in the Load handler therefore only matters
        ' if this function changes.
        GetTransferParameter = cParameter

        Exit Function
Err_Handle:
        Dim lngErrNo As Object
        lngErrNo = Err.Number
        If Not m_cDBAccess Is Nothing Then m_cDBAccess.DbClose()

        Err.Clear()
        Err.Raise(lngErrNo)
    End Function

#End Region
#Region "クラス情報ディティール設定"
    '*****************************************************************************************
    '   メソッドプロシージャ名  : SetDBAccessProperty()
    '   実行内容        : データベース接続情報を設定する。
    '*****************************************************************************************
    Private Sub SetDBAccessProperty()
        ' Copies every connection setting, plus the action ID and the fixed table name, into the
        ' shared database object. The result of the next DbOpen depends entirely on the values set
        ' here.
        With m_cDBAccess
            .SQLServerName = m_strSQLServerName
            .Attestation = m_bAttestation
            .UserName = m_strUserName
            .Password = m_strPassword
            .DatabaseName = m_strDatabaseName
            .ConnectionTime = m_lngConnectionTime
            .RetryCount = m_intRetryCount
            .ActionId = m_strActionID
            ' Always the constant table name. The recipe table the user picks travels separately
            ' as an argument to the Load calls.
            .DBTableName = constRecipeTable
            .SQLTimeout = m_lngSQLTimeout
        End With
    End Sub
#End Region

    '*****************************************************************************************
    '   メソッドプロシージャ名  : SetParameterToForm()
    '   実行内容        : アクション設定値をフォームへ反映する処理。
    '   引数
    '       cParameter(入力)   :パラメータ
    '*****************************************************************************************
    Private Sub SetParameterToForm(ByRef cParameter As clsParameterManagement)
        ' Exits quietly on Nothing, leaving every control at its designer value.
        If cParameter Is Nothing Then Exit Sub  '機能追加時ＰＧミス用

        Dim iLCount As Short
        Dim bCheckResult As Boolean

        With cParameter
            '-----------------------------------------------
            '   テーブル名称設定
            '-----------------------------------------------
            On Error Resume Next
            '   テーブル名称異常に備えた処理
            cmbRecipeTable.Text = .RecipeTableName
            ' Assigning Text selects the matching table item, which fires
            ' cmbRecipeTable_SelectedIndexChanged and refills cmbRecipeID. The search below relies
            ' on that refilled list. A name not in the list is ignored, and no error is raised.
            On Error GoTo 0
            ' Compares the saved ID with the ID part of each "ID / Index" item. For example, with
            ' items "3 / A" and "7 / B" and a saved ID of "7", the loop stops at 1.
            For iLCount = 0 To cmbRecipeID.Items.Count - 1
                If .RecipeID = Split(VB6.GetItemString(cmbRecipeID, iLCount), " / ")(0) Then Exit For
            Next
            ' When there is no match, the loop ends with iLCount equal to Count. The selection
            ' then stays where the table change put it, at the first item.
            If iLCount < cmbRecipeID.Items.Count Then cmbRecipeID.SelectedIndex = iLCount
            '-----------------------------------------------
            '   サーチ行設定
            '-----------------------------------------------
            '   デフォルト設定 False,""
            chkIndexSearch.CheckState = IIf(.IndexChecked, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
            ' GetParameterFromForm stores DBNull for every field of an unchecked section, so such
            ' a section shows no text. Its tick state still comes from IndexChecked.
            If Not IsDBNull(.IndexNodeName) Then
                txtSearchIndex.Text = .IndexNodeName & "." & .IndexMachineName & "." & .IndexDeviceAddress
                txtSearchIndexType.Text = DataTypeDBStringToDispString(.IndexDataType)
                txtSearchIndexCount.Text = .IndexDataSize
                ' A saved symbol that no longer checks out is painted red. The red stays until a
                ' new address is chosen in SetDeviceAddress, which resets it to black.
                bCheckResult = CheckSymbolInformation(.IndexNodeName, .IndexMachineName, .IndexDeviceAddress, DataTypeDBStringToNum(.IndexDataType), constElementStyle)
                If Not bCheckResult Then txtSearchIndex.ForeColor = System.Drawing.Color.Red
            End If
            '-----------------------------------------------
            '   タイトル転送設定
            '-----------------------------------------------
            '   デフォルト設定 "False",""
            chkTitleTransfer.CheckState = IIf(.TitleChecked, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
            If Not IsDBNull(.TitleNodeName) Then
                txtTitleTransfer.Text = .TitleNodeName & "." & .TitleMachineName & "." & .TitleDeviceAddress
                txtTitleTransferCount.Text = .TitleDataSize
                ' The title has no type box, so its check always uses the type that
                ' DataTypeDBStringToNum gives for "String".
                bCheckResult = CheckSymbolInformation(.TitleNodeName, .TitleMachineName, .TitleDeviceAddress, DataTypeDBStringToNum("String"), constElementStyle)
                If Not bCheckResult Then txtTitleTransfer.ForeColor = System.Drawing.Color.Red
            End If
            '-----------------------------------------------
            '   レシピデータ転送設定
            '-----------------------------------------------
            '   デフォルト設定 "False",""
            chkRecipeTransfer.CheckState = IIf(.RecipeChecked, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
            If Not IsDBNull(.RecipeNodeName) Then
                txtRecipeTransfer.Text = .RecipeNodeName & "." & .RecipeMachineName & "." & .RecipeDeviceAddress
                txtRecipeTransferType.Text = DataTypeDBStringToDispString(.RecipeDataType)
                txtRecipeTransferCount.Text = .RecipeDataSize
                ' The recipe target is checked with the array style, while the index and title
                ' targets use the element style.
                bCheckResult = CheckSymbolInformation(.RecipeNodeName, .RecipeMachineName, .RecipeDeviceAddress, DataTypeDBStringToNum(.RecipeDataType), constArrayStyle)
                If Not bCheckResult Then txtRecipeTransfer.ForeColor = System.Drawing.Color.Red
            End If
            '-----------------------------------------------
            '   CSVファイル転送設定
            '-----------------------------------------------
            '   デフォルト設定 "False",""
            chkCSVFileDownload.CheckState = IIf(.CsvFileChecked, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
            If Not IsDBNull(.CsvFileNodeName) Then
                txtCSVFileDownload.Text = .CsvFileNodeName
                ' CSV and image targets are plain node names, checked only for existence in the
                ' node list, not as symbols.
                bCheckResult = CheckGPNodeInformation(.CsvFileNodeName)
                If Not bCheckResult Then txtCSVFileDownload.ForeColor = System.Drawing.Color.Red
            End If
            '-----------------------------------------------
            '   イメージファイル転送設定
            '-----------------------------------------------
            '   デフォルト設定 "False",""
            chkImageFileDownload.CheckState = IIf(.ImageFileChecked, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
            If Not IsDBNull(.ImageFileNodeName) Then
                txtImageFileDownload.Text = .ImageFileNodeName
                bCheckResult = CheckGPNodeInformation(.ImageFileNodeName)
                If Not bCheckResult Then txtImageFileDownload.ForeColor = System.Drawing.Color.Red
            End If
        End With
    End Sub

    '------------------------------------------------------------------------------
    '   インデックス検索対象選択変更通知処理
    '------------------------------------------------------------------------------
    Private Sub cmbRecipeTable_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbRecipeTable.SelectedIndexChanged
        ' The old IDs are cleared first, so a failed load leaves the list empty rather than
        ' holding IDs from the previous table.
        cmbRecipeID.Items.Clear()

        Dim iLCount As Integer
        Dim IDlling(0) As Integer
        Dim Indexlling(0) As String

        On Error GoTo Err_Handle    '
        GetRecipeID(cmbRecipeTable.Text, IDlling, Indexlling)

        ' Entry i of the combo pairs IDs(i) with Indexs(i), so the index array must be at least as
        ' long as the ID array. With IDs 3 and 7 and indexes A and B, the items are "3 / A" and "7
        ' / B".
        For iLCount = LBound(IDlling) + 1 To UBound(IDlling)
            Call cmbRecipeID.Items.Add(IDlling(iLCount) & " / " & Indexlling(iLCount))
        Next iLCount

        ' Selecting the first item fires cmbRecipeID_SelectedIndexChanged, which loads that recipe
        ' into the viewer. If the table has no IDs, or the load failed and left only the
        ' placeholder, the list is empty. This assignment then raises, and the handler below runs.
        cmbRecipeID.SelectedIndex = 0

        Exit Sub
' Reached on any error from GetRecipeID or from selecting into an empty list. The viewer is
' cleared so it does not keep showing a recipe from the previous table.
Err_Handle:
        '   存在しないテーブル名が指定された場合
        Me.ctrlRecipeViewer.ClearAllRecipeParams()

        Dim strMessage(0) As String
        strMessage(0) = "[" & cmbRecipeTable.Text & "]"
        MsgBox(GetProEasyMessage(&HC0B0062F, strMessage), MsgBoxStyle.Exclamation, Text)
    End Sub
    '------------------------------------------------------------------------------
    '   ノード存在チェック
    '------------------------------------------------------------------------------
    Private Function CheckGPNodeInformation(ByVal NodeName As String) As Boolean
        Dim bCheckResult As Boolean

        bCheckResult = False
        ' Builds a fresh node list on each call. A failure to read it makes the function return
        ' False, and the target is then shown in red.
        Dim objNpxInfo As New clsNPXInformation
        '
        If objNpxInfo.GetInformation <> SUCCESS Then
            Exit Function
        End If
        Dim objNodeInfos As clsNodeInformation()
        ' The node array follows the same convention as the database arrays: element 0 is skipped,
        ' and the search runs from 1 to UBound.
        objNodeInfos = VB6.CopyArray(objNpxInfo.GetNodeInfos)

        Dim objNode As _INPXNode
        Dim iCnt As Integer
        For iCnt = 1 To UBound(objNodeInfos)
            objNode = objNodeInfos(iCnt)
            ' Stops at the first entry whose Name equals NodeName. When nothing matches, the
            ' function returns False.
            If objNodeInfos(iCnt).Name = NodeName Then
                bCheckResult = True
                Exit For
            End If
        Next

        CheckGPNodeInformation = bCheckResult
    End Function
    '------------------------------------------------------------------------------
    '   シンボル情報チェック
    '------------------------------------------------------------------------------
    Private Function CheckSymbolInformation(ByVal NodeName As String, ByVal MachineName As String, ByVal DeviceAddress As String, ByVal DataType As Short, ByVal SymbolStyle As Short) As Boolean
        '
        Dim bCheckResult As Boolean

        bCheckResult = False
        ' The check is done by the shared SymbolTreeBox control. All of its inputs are set first,
        ' and the result is read only after these assignments.
        With Me.SymbolTreeBox
            .NodeName = NodeName
            .MachineName = MachineName
            .SymbolText = DeviceAddress
            .DataType = DataType
            .SymbolStyle = SymbolStyle
        End With
        ' The value reflects the node, machine, symbol, type and style just assigned, not any
        ' earlier state of the control.
        bCheckResult = SymbolTreeBox.SymbolCheckResult

        CheckSymbolInformation = bCheckResult
    End Function

    '------------------------------------------------------------------------------
    '   パラメータの取得
    '------------------------------------------------------------------------------
    Private Function GetParameterFromForm() As clsParameterManagement
        ' Builds the parameter object purely from the controls, with no database access.
        ' cmdOK_Click calls it only after CheckInputData has passed.
        On Error GoTo Err_Handle    '
        '----------------------------------------------------------------------
        '   引数処理
        '----------------------------------------------------------------------
        Dim IndexArray As Object
        Dim TitleArray As Object
        Dim RecipeArray As Object
        Dim GetParameter As New clsParameterManagement
        '----------------------------------------------------------------------
        '   コントロールからの情報取得
        '----------------------------------------------------------------------
        With GetParameter
            '-----------------------------------------------
            '   レシピテーブル名設定
            '-----------------------------------------------
            .RecipeTableName = cmbRecipeTable.Text
            '-----------------------------------------------
            '   インデックス検索ＩＤ設定
            '-----------------------------------------------
            .RecipeID = Split(cmbRecipeID.Text, " / ", 2)(0)

            '-----------------------------------------------
            '   検索用インデックス設定
            '-----------------------------------------------
            .IndexChecked = chkIndexSearch.CheckState
            If chkIndexSearch.CheckState Then
                ' With a limit of 3, only the first two dots split the text. "N1.M1.D.100" gives
                ' node N1, machine M1 and address "D.100".
                IndexArray = Split(txtSearchIndex.Text, ".", 3)
                .IndexNodeName = IndexArray(0)
                .IndexMachineName = IndexArray(1)
                .IndexDeviceAddress = IndexArray(2)
                .IndexDataType = DataTypeDispStringToDBString(txtSearchIndexType.Text)
                ' The count must convert to a Short, and any other text raises. CheckInputData
                ' tests only that the address box is non-empty.
                .IndexDataSize = CShort(txtSearchIndexCount.Text)
            Else
                ' An unticked section saves DBNull in every field. SetParameterToForm relies on
                ' that to leave the boxes empty on the next open.
                .IndexNodeName = DBNull.Value
                .IndexMachineName = DBNull.Value
                .IndexDeviceAddress = DBNull.Value
                .IndexDataType = DBNull.Value
                .IndexDataSize = DBNull.Value
            End If

            '-----------------------------------------------
            '   タイトル転送設定
            '-----------------------------------------------
            .TitleChecked = chkTitleTransfer.CheckState
            If chkTitleTransfer.CheckState Then
                TitleArray = Split(txtTitleTransfer.Text, ".", 3)
                .TitleNodeName = TitleArray(0)
                .TitleMachineName = TitleArray(1)
                .TitleDeviceAddress = TitleArray(2)
                .TitleDataSize = CShort(txtTitleTransferCount.Text)
            Else
                .TitleNodeName = DBNull.Value
                .TitleMachineName = DBNull.Value
                .TitleDeviceAddress = DBNull.Value
                .TitleDataSize = DBNull.Value
            End If

            '-----------------------------------------------
            '   レシピ転送設定
            '-----------------------------------------------
            .RecipeChecked = chkRecipeTransfer.CheckState
            If chkRecipeTransfer.CheckState Then
                RecipeArray = Split(txtRecipeTransfer.Text, ".", 3)
                .RecipeNodeName = RecipeArray(0)
                .RecipeMachineName = RecipeArray(1)
                .RecipeDeviceAddress = RecipeArray(2)
                .RecipeDataType = DataTypeDispStringToDBString(txtRecipeTransferType.Text)
                .RecipeDataSize = CShort(txtRecipeTransferCount.Text)
            Else
                .RecipeNodeName = DBNull.Value
                .RecipeMachineName = DBNull.Value
                .RecipeDeviceAddress = DBNull.Value
                .RecipeDataType = DBNull.Value
                .RecipeDataSize = DBNull.Value
            End If

            '-----------------------------------------------
            '   CSVファイル出力設定
            '-----------------------------------------------
            .CsvFileChecked = chkCSVFileDownload.CheckState
            If chkCSVFileDownload.CheckState Then
                ' A ticked CSV target is saved as the raw text box value. Its existence in the
                ' node list is checked only when the form next loads.
                .CsvFileNodeName = txtCSVFileDownload.Text
            Else
                .CsvFileNodeName = DBNull.Value
            End If

            '-----------------------------------------------
            '   イメージファイル出力設定
            '-----------------------------------------------
            .ImageFileChecked = chkImageFileDownload.CheckState
            If chkImageFileDownload.CheckState Then
                .ImageFileNodeName = txtImageFileDownload.Text
            Else
                .ImageFileNodeName = DBNull.Value
            End If

        End With
        GetParameterFromForm = GetParameter

        '
        Exit Function
' On any failure, such as a non-numeric count in CShort or an address without two dots, the
' error is raised again to the caller and the partly filled object is dropped.
Err_Handle:
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Function
    '------------------------------------------------------------------------------
    '   インデックスサーチチェックイベント
    '------------------------------------------------------------------------------
    Private Sub chkIndexSearch_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkIndexSearch.CheckStateChanged
        ' Any non-Unchecked state, including Indeterminate, counts as true here. The same rule
        ' applies to every CheckState test in this form.
        If chkIndexSearch.CheckState Then
            SetSearchIndexEnable(True)
        Else
            SetSearchIndexEnable(False)
        End If
    End Sub
    '------------------------------------------------------------------------------
    '   インデックスサーチインプット有効無効条件設定処理
    '------------------------------------------------------------------------------
    Private Sub SetSearchIndexEnable(ByVal SetVal As Boolean)
        lblSearchIndexLabel.Enabled = SetVal
        lblSearchIndexTypeLabel.Enabled = SetVal
        lblSearchIndexCountLabel.Enabled = SetVal
        txtSearchIndex.Enabled = SetVal
        txtSearchIndexType.Enabled = SetVal
        txtSearchIndexCount.Enabled = SetVal
        cmdSearchIndex.Enabled = SetVal
    End Sub
    '------------------------------------------------------------------------------
    '   デバイスアドレス設定イベントインデックス検索
    '------------------------------------------------------------------------------
    Private Sub cmdSearchIndex_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSearchIndex.Click
        ' Opens the symbol dialog for the index search target, with its own type and size boxes,
        ' in the element style.
        SetDeviceAddress(txtSearchIndex, txtSearchIndexType, txtSearchIndexCount, constIndexSearch, constElementStyle)
    End Sub
    '------------------------------------------------------------------------------
    '   タイトル転送有効コントロール変更
    '------------------------------------------------------------------------------
    Private Sub chkTitleTransfer_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkTitleTransfer.CheckStateChanged
        If chkTitleTransfer.CheckState Then
            SetTitleTransferEnable(True)
            ' The viewer is told of every change to the title tick, including the change made
            ' while SetParameterToForm loads saved settings.
            ctrlRecipeViewer.SetTitleTransferEnable(True)
        Else
            SetTitleTransferEnable(False)
            ctrlRecipeViewer.SetTitleTransferEnable(False)
        End If
    End Sub
    '------------------------------------------------------------------------------
    '   タイトル転送情報有効無効設定処理
    '------------------------------------------------------------------------------
    Private Sub SetTitleTransferEnable(ByVal SetVal As Boolean)
        lblTitleTransferLabel.Enabled = SetVal
        lblTitleTransferCountLabel.Enabled = SetVal
        txtTitleTransfer.Enabled = SetVal
        txtTitleTransferCount.Enabled = SetVal
        cmdTitleTransfer.Enabled = SetVal
    End Sub
    '------------------------------------------------------------------------------
    '   デバイスアドレス設定イベントタイトル転送
    '------------------------------------------------------------------------------
    Private Sub cmdTitleTransfer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdTitleTransfer.Click
        ' Passes Nothing for the type box. SetDeviceAddress then supplies a fixed type code and
        ' skips writing a type back.
        SetDeviceAddress(txtTitleTransfer, Nothing, txtTitleTransferCount, constTitle, constElementStyle)
    End Sub
    '------------------------------------------------------------------------------
    '   レシピ転送有効コントロール変更
    '------------------------------------------------------------------------------
    Private Sub chkRecipeTransfer_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkRecipeTransfer.CheckStateChanged
        If chkRecipeTransfer.CheckState Then
            SetRecipeTransferEnable(True)
            ctrlRecipeViewer.SetRecipeTransferEnable(True)
        Else
            SetRecipeTransferEnable(False)
            ctrlRecipeViewer.SetRecipeTransferEnable(False)
        End If
    End Sub
    '------------------------------------------------------------------------------
    '   レシピ転送有効情報有効情報設定処理
    '------------------------------------------------------------------------------
    Private Sub SetRecipeTransferEnable(ByVal SetVal As Boolean)
        lblRecipeTransferLabel.Enabled = SetVal
        lblRecipeTransferTypeLabel.Enabled = SetVal
        lblRecipeTransferCountLabel.Enabled = SetVal
        txtRecipeTransfer.Enabled = SetVal
        txtRecipeTransferType.Enabled = SetVal
        txtRecipeTransferCount.Enabled = SetVal
        cmdRecipeTransfer.Enabled = SetVal
    End Sub
    '------------------------------------------------------------------------------
    '   デバイスアドレス設定イベントレシピ転送
    '------------------------------------------------------------------------------
    Private Sub cmdRecipeTransfer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRecipeTransfer.Click
        ' The recipe target is the only one edited with the array style.
        SetDeviceAddress(txtRecipeTransfer, txtRecipeTransferType, txtRecipeTransferCount, constRecipe, constArrayStyle)
    End Sub

    '------------------------------------------------------------------------------
    '   CSVファイル転送有効コントロール変更
    '------------------------------------------------------------------------------
    Private Sub chkCSVFileDownload_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCSVFileDownload.CheckStateChanged
        If chkCSVFileDownload.CheckState Then
            SetCSVFileDownloadEnable(True)
            ctrlRecipeViewer.SetCSVFileDownloadEnable(True)

        Else
            SetCSVFileDownloadEnable(False)
            ctrlRecipeViewer.SetCSVFileDownloadEnable(False)
        End If
    End Sub
    '------------------------------------------------------------------------------
    '   CSVファイル転送有効情報有効情報設定処理
    '------------------------------------------------------------------------------
    Private Sub SetCSVFileDownloadEnable(ByVal SetVal As Boolean)
        lblCSVFileDownloadLabel.Enabled = SetVal
        txtCSVFileDownload.Enabled = SetVal
        cmdCSVFileDownload.Enabled = SetVal
    End Sub
    '------------------------------------------------------------------------------
    '   デバイスアドレス設定イベントCSVファイル転送
    '------------------------------------------------------------------------------
    Private Sub cmdCSVFileDownload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCSVFileDownload.Click
        ' CSV and image targets use the node dialog, not the symbol dialog, because they store
        ' only a node name.
        SetNodeName(txtCSVFileDownload)
    End Sub

    '------------------------------------------------------------------------------
    '   イメージファイル転送有効コントロール変更
    '------------------------------------------------------------------------------
    Private Sub chkImageFileDownload_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkImageFileDownload.CheckStateChanged
        If chkImageFileDownload.CheckState Then
            SetImageFileDownloadEnable(True)
            ctrlRecipeViewer.SetImageFileDownloadEnable(True)
        Else
            SetImageFileDownloadEnable(False)
            ctrlRecipeViewer.SetImageFileDownloadEnable(False)
        End If
    End Sub
    '------------------------------------------------------------------------------
    '   イメージファイル転送有効情報有効情報設定処理
    '------------------------------------------------------------------------------
    Private Sub SetImageFileDownloadEnable(ByVal SetVal As Boolean)
        lblImageFileDownloadLabel.Enabled = SetVal
        txtImageFileDownload.Enabled = SetVal
        cmdImageFileDownload.Enabled = SetVal
    End Sub
    '------------------------------------------------------------------------------
    '   デバイスアドレス設定イベントイメージファイル転送
    '------------------------------------------------------------------------------
    Private Sub cmdImageFileDownload_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdImageFileDownload.Click
        SetNodeName(txtImageFileDownload)
    End Sub
    '------------------------------------------------------------------------------
    '   ノード設定処理(CSVファイル転送/イメージファイル転送)
    '------------------------------------------------------------------------------
    Private Sub SetNodeName(ByRef lblNode As TextBox)
        ' Starts the dialog from the current text. The text box changes only if the user confirms
        ' with OK.
        Dim frmSetting As New frmNodeSetting
        With frmSetting
            .NodeName = lblNode.Text
        End With
        VB6.ShowForm(frmSetting, VB6.FormShowConstants.Modal, Me)
        If frmSetting.OKButtonStatus Then
            lblNode.Text = frmSetting.NodeName
            ' Resets the red marking that SetParameterToForm may have applied, since the node has
            ' now been chosen through the dialog.
            lblNode.ForeColor = System.Drawing.Color.Black
        End If
    End Sub
    '------------------------------------------------------------------------------
    '   デバイスアドレス設定処理
    '------------------------------------------------------------------------------
    Private Sub SetDeviceAddress(ByRef Address As TextBox, ByRef DataType As TextBox, ByRef DataSize As TextBox, ByRef Group As Short, ByRef SymbolStyle As Short)
        Dim ArrayData As Object
        ' Takes the current address apart with the same three-way split used on save. Text with
        ' fewer than two dots gives fewer than three parts, and the dialog then opens without
        ' defaults.
        ArrayData = Split(Address.Text, ".", 3)
        Dim frmSetting As New frmSymbolSetting
        '-------------------------------------------------------------------------------------------------
        '   デフォルト設定
        '-------------------------------------------------------------------------------------------------
        If UBound(ArrayData) < 2 Then
            'Do Nothing
        Else
            ' Preloads the dialog with the current node, machine, address, type and size, so
            ' reopening shows the existing choice.
            With frmSetting
                .NodeName = ArrayData(0)
                .MachineName = ArrayData(1)
                .SymbolDeviceName = ArrayData(2)
                If Not DataType Is Nothing Then
                    .SymbolDataType = DataTypeDispStringToNum(DataType.Text)
                Else
                    ' The title has no type box, so a fixed type code is given here.
                    .SymbolDataType = 12
                End If
                ' A blank or non-numeric size box is ignored, and the dialog keeps its own default
                ' size.
                On Error Resume Next
                .SymbolDataSize = CShort(DataSize.Text)
                On Error GoTo 0
            End With
        End If
        ' Group and style are set whether or not the address could be parsed, so the dialog always
        ' knows which target it is editing.
        frmSetting.Group = Group
        frmSetting.SymbolTreeStyle = SymbolStyle
        '-------------------------------------------------------------------------------------------------
        '   表示及び設定データ取得
        '-------------------------------------------------------------------------------------------------
        VB6.ShowForm(frmSetting, VB6.FormShowConstants.Modal, Me)
        ' Nothing is written back on Cancel. On OK, the three parts are joined with dots again, so
        ' GetParameterFromForm can split them the same way.
        If frmSetting.OKButtonStatus Then
            With frmSetting
                Address.Text = .NodeName & "." & .MachineName & "." & .SymbolDeviceName
                If Not DataType Is Nothing Then DataType.Text = DataTypeNumToDispString(.SymbolDataType)
                DataSize.Text = .SymbolDataSize
                ' Clears any red marking from the load-time check, since the symbol was just
                ' chosen in the dialog.
                Address.ForeColor = System.Drawing.Color.Black
            End With
        End If

    End Sub

    ''' <summary>
    ''' Validates the input, builds the parameter object from the controls, saves it and closes. If
    ''' anything fails, the form stays open, SheetResult is left unchanged, and the connection is
    ''' closed.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        On Error GoTo Err_Handle    '

        Dim lngErrNo As Integer
        Dim aStrErrParam(0) As String
        Dim cParameter As clsParameterManagement

        ' On validation failure, CheckInputData has already shown its message. The click then ends
        ' with nothing saved.
        If CheckInputData() = SUCCESS Then
            '-------------------------------------------
            '   インデックス用パラメータの取得
            '-------------------------------------------
            cParameter = GetParameterFromForm()
            '
            With m_cDBAccess
                ' Opens with the settings left in m_cDBAccess by the last SetDBAccessProperty
                ' call, which ran during load or selection. This step does not copy them again.
                If .DbOpen = SUCCESS Then
                    ' A save failure reports the error and keeps the dialog open, so the user can
                    ' retry or cancel.
                    If .SaveTransferParameter(cParameter) <> SUCCESS Then
                        GetLastError(lngErrNo, aStrErrParam)
                        MsgBox(GetProEasyMessage(lngErrNo, aStrErrParam), MsgBoxStyle.Exclamation, Text)
                        m_cDBAccess.DbClose()
                        Exit Sub
                    Else
                        m_cDBAccess.DbClose()
                    End If
                Else
                    GetLastError(lngErrNo, aStrErrParam)
                    MsgBox(GetProEasyMessage(lngErrNo, aStrErrParam), MsgBoxStyle.Exclamation, Text)
                    Exit Sub
                End If
            End With
            '-------------------------------------------
            SheetResult = True
            ' Reached only after a successful save, so SheetResult is True exactly when the
            ' settings were stored.
            Me.Close()
        End If
        Exit Sub
Err_Handle:
        '
        Dim strMessage(0) As String
        strMessage(0) = Err.Description
        MsgBox(GetProEasyMessage(&HC0B00601, strMessage), MsgBoxStyle.Exclamation, Text)

        If Not m_cDBAccess Is Nothing Then m_cDBAccess.DbClose()
    End Sub
    '------------------------------------------------------------------------------
    '   入力チェック
    '------------------------------------------------------------------------------
    Private Function CheckInputData() As Short
        ' Assumes failure. Every early Exit Function therefore returns -1, and only reaching the
        ' end returns SUCCESS.
        CheckInputData = -1

        '
        Dim strMessage(0) As String
        '
        If cmbRecipeTable.Text = vbNullString Then
            '------------------------------------------------------------------------------
            '   レシピテーブル名未入力チェック
            '------------------------------------------------------------------------------
            MsgBox(GetProEasyMessage(&HC0B00628, strMessage), MsgBoxStyle.Exclamation, Text)
            ' The checks run in a fixed order, and only the first failure is reported. For
            ' example, with no table chosen, no other input is checked.
            Exit Function

        ElseIf cmbRecipeID.Text = vbNullString And Not (chkIndexSearch.CheckState = System.Windows.Forms.CheckState.Checked) Then
            '------------------------------------------------------------------------------
            '   レシピＩＤ未入力チェック
            '------------------------------------------------------------------------------
            MsgBox(GetProEasyMessage(&HC0B0062B, strMessage), MsgBoxStyle.Exclamation, Text)
            ' The ID may be blank only when the index search is ticked. Even then, the next check
            ' requires the ID list to be non-empty.
            Exit Function

        ElseIf cmbRecipeID.Items.Count = 0 And chkIndexSearch.CheckState = System.Windows.Forms.CheckState.Checked Then
            '------------------------------------------------------------------------------
            '   インデックス検索時は選択されるレシピＩＤコントロール内容が存在しなければならない。
            '------------------------------------------------------------------------------
            MsgBox(GetProEasyMessage(&HC0B0062C, strMessage), MsgBoxStyle.Exclamation, Text)
            Exit Function
        Else
            '------------------------------------------------------------------------------
            '   各入力必須コントロール未入力チェック
            '------------------------------------------------------------------------------
            If chkIndexSearch.CheckState Then
                ' Each ticked section must have a non-empty target box. The format of the text and
                ' the numeric counts are not checked here.
                If txtSearchIndex.Text = vbNullString Then
                    MsgBox(GetProEasyMessage(&HC0B00623, strMessage), MsgBoxStyle.Exclamation, Text)
                    Exit Function
                End If
            End If
            If chkTitleTransfer.CheckState Then
                If txtTitleTransfer.Text = vbNullString Then
                    MsgBox(GetProEasyMessage(&HC0B00624, strMessage), MsgBoxStyle.Exclamation, Text)
                    Exit Function
                End If
            End If
            If chkRecipeTransfer.CheckState Then
                If txtRecipeTransfer.Text = vbNullString Then
                    MsgBox(GetProEasyMessage(&HC0B00625, strMessage), MsgBoxStyle.Exclamation, Text)
                    Exit Function
                End If
            End If
            If chkCSVFileDownload.CheckState Then
                If txtCSVFileDownload.Text = vbNullString Then
                    MsgBox(GetProEasyMessage(&HC0B00626, strMessage), MsgBoxStyle.Exclamation, Text)
                    Exit Function
                End If
            End If
            If chkImageFileDownload.CheckState Then
                If txtImageFileDownload.Text = vbNullString Then
                    MsgBox(GetProEasyMessage(&HC0B00627, strMessage), MsgBoxStyle.Exclamation, Text)
                    Exit Function
                End If
            End If
        End If
        ' Reached only when every check has passed.
        CheckInputData = SUCCESS
    End Function

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        ' Marks the dialog as cancelled, so the caller sees False and nothing is saved.
        SheetResult = False     '終了コード格納

        Me.Close()
    End Sub

    Private Sub cmdDetail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDetail.Click
        ' Toggling through the Details property resizes the form and shows or hides Picture2 in
        ' one step.
        Details = Not Details
        ' The button caption follows the new state. It shows the return text while expanded and
        ' the details text while collapsed.
        cmdDetail.Text = VB.IIf(Details, VB6.LoadResString(RETURN_CAPTION), VB6.LoadResString(DETAIL_CAPTION))
    End Sub

End Class
