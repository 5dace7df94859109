' Builds a read-only viewer for one recipe. It shows the recipe's title, a grid of parameter names
' and values, a CSV file name and its text, and an image file with a thumbnail and pixel size. The
' constructor labels every area from resource strings and sets each area's enabled state from four
' flags. SetRecipeParameter fills all areas at once, and ClearAllRecipeParams empties them. To
' show the image, the received image data is written to a file in the temp folder, loaded into a
' detached Bitmap, and the file is then deleted.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
<System.Runtime.InteropServices.ProgId("ctrlRecipeViewer_NET.ctrlRecipeViewer")>
Partial Public Class ctrlRecipeViewer


    '===============================================================================
    '   Description : レシピマネージャー用レシピ表示コントロール
    '
    '   Return      : None
    '
    '   Relational Module for UserControl:
    '       ctrlRecipeViewer.ctl
    '===============================================================================

#Region "定数定義"

    ' 列挙対象の定義

    ' 列挙対象の定義(TITLE_CAPTION)
    Private Const TITLE_CAPTION As Short = 143 ' ? <-- 「タイトル：」

    ' 列挙対象の定義(RECIPE_CAPTION)
    Private Const RECIPE_CAPTION As Short = 145 ' ? <-- 「レシピパラメータ：」

    ' 列挙対象の定義(CSV_CAPTION)
    Private Const CSV_CAPTION As Short = 147

    ' 列挙対象の定義(CSV_FILE_CAPTION)
    Private Const CSV_FILE_CAPTION As Short = 148

    ' 列挙対象の定義(IMAGE_FILE_CAPTION)
    Private Const IMAGE_FILE_CAPTION As Short = 150 ' ? <-- 「イメージファイル名：」

    ' 列挙対象の定義(THUMBNAIL_CAPTION)
    Private Const THUMBNAIL_CAPTION As Short = 151 ' ? <-- 「サムネイル表示：」

    ' 列挙対象の定義(WIDTH_CAPTION)
    Private Const WIDTH_CAPTION As Short = 152 ' ? <-- 「幅：」

    ' 列挙対象の定義(HEIGHT_CAPTION)
    Private Const HEIGHT_CAPTION As Short = 153 ' ? <-- 「高さ：」

    ' 列挙対象の定義(CLOSE_CAPTION)
    Private Const CLOSE_CAPTION As Short = 154 ' ? <-- 「閉じる」

    ' 列挙対象の定義(PARAMETER_NAME_CAPTION)
    Private Const PARAMETER_NAME_CAPTION As Short = 155 ' ? <-- 「パラメータ名」

    ' 列挙対象の定義(PARAMETER_VALUE_CAPTION)
    Private Const PARAMETER_VALUE_CAPTION As Short = 156 ' ? <-- 「設定値」

#End Region
#Region "インターフェース定義"
    ' FlexGrid Cols
    Private Enum enumColPosition

        ''' <summary>
        ''' Column indexes: column 0 holds the row number, column 1 the parameter name and column 2
        ''' its value; row 0 carries the header captions.
        ''' </summary>
        Label = 0

        ItemName = 1

        ItemVal = 2

    End Enum

    ' FlexGrid Cols
    Private Enum enumColWidth

        ''' <summary>
        ''' Widths go straight to MSFlexGrid ColWidth, which measures in twips, so the grid starts
        ''' at 600 + 2000 + 2000 = 4600 twips wide.
        ''' </summary>
        Label = 600

        ItemName = 2000

        ItemVal = 2000
    End Enum

#End Region

    ' RecipeTitleの転送有無
    '--------------------------------------------------------------------------------
    Private m_bTitleTransfer As Boolean

    ' RecipeParameterの転送有無
    '--------------------------------------------------------------------------------
    Private m_bRecipeTransfer As Boolean

    ' CSVファイルの転送有無
    '--------------------------------------------------------------------------------
    Private m_bCSVFileTransfer As Boolean

    ' JPEGファイルの転送有無
    '--------------------------------------------------------------------------------
    Private m_bImageFileTransfer As Boolean

    ' TEMPフォルダパス
    '--------------------------------------------------------------------------------
    Private m_strTempFolderPath As String


    ''' <summary>
    ''' InitializeComponent must run first, because UserControl_Initialize writes to the
    ''' designer-created labels and grid.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナに必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        UserControl_Initialize()
    End Sub

    '===============================================================================
    '   Description : ユーザーコントロール初期化
    '
    '   Parameters  : None
    '
    '   Return      : None
    '===============================================================================
    Private Sub UserControl_Initialize()
        ' Any failure in setup is caught here and shown as a message box, so construction itself
        ' does not throw.
        On Error GoTo PRC_ERR

        ' フォームの初期化
        Call FormInitialize()

        ' TEMPフォルダ取得
        Call GetTempFolderPath()

        ' The control is placed at the parent's origin.
        Me.Location = New System.Drawing.Point(0, 0)
        Me.Name = "ctrlRecipeViewer"

        Exit Sub
PRC_ERR:
        ' The error description is passed as the only insertion string of the looked-up message.
        MsgBox(GetProEasyMessage(-1062205951, New String() {Err.Description}), MsgBoxStyle.Exclamation)
    End Sub

    '===============================================================================
    '   Description : フォーム初期化
    '
    '   Parameters  : None
    '
    '   Return      : None
    '===============================================================================
    Private Sub FormInitialize()
        ' [ L/S名 ]
        lblTitleLabel.Text = VB6.LoadResString(TITLE_CAPTION)

        ' [ Block名 ]
        lblRecipeLabel.Text = VB6.LoadResString(RECIPE_CAPTION)

        ' [ CSVファイル名 ] 
        lblCSVFileNameLabel.Text = VB6.LoadResString(CSV_CAPTION)

        ' [ CSVファイル内容 ] 
        lblCSVContents.Text = VB6.LoadResString(CSV_FILE_CAPTION)

        ' [ JPEGファイル名 ] 
        lblImageFileNameLabel.Text = VB6.LoadResString(IMAGE_FILE_CAPTION)

        ' [ サムネイル表示 ]
        lblImageThumbnailLabel.Text = VB6.LoadResString(THUMBNAIL_CAPTION)

        ' [ 幅 ]
        lblImageWidthLabel.Text = VB6.LoadResString(WIDTH_CAPTION)

        ' [ 高さ ] 
        lblImageHeightLabel.Text = VB6.LoadResString(HEIGHT_CAPTION)

        ' RecipeTitleのENABLE設定
        Call SetTitleTransferEnable(m_bTitleTransfer)

        ' RecipeParameterのENABLE設定
        Call SetRecipeTransferEnable(m_bRecipeTransfer)

        ' CSVファイルのENABLE設定
        Call SetCSVFileDownloadEnable(m_bCSVFileTransfer)

        ' イメージファイルのENABLE設定
        Call SetImageFileDownloadEnable(m_bImageFileTransfer)

        ' FlexGridの初期化
        Call FlexGridInitialize()

    End Sub

    '===============================================================================
    '   Description : レシピパラメータFlexGrid初期化
    '
    '   Parameters  : None
    '
    '   Return      : None
    '===============================================================================
    Private Sub FlexGridInitialize()

        ' The grid is hidden while its layout changes and shown again at the end, so the user
        ' never sees it half built.
        With grdRecipe

            .Visible = False

            ' Column index -1 applies the left-center alignment to every column at once.
            .set_ColAlignment(-1, MSFlexGridLib.AlignmentSettings.flexAlignLeftCenter)

            .set_ColWidth(enumColPosition.Label, enumColWidth.Label)
            .set_ColWidth(enumColPosition.ItemName, enumColWidth.ItemName)
            .set_ColWidth(enumColPosition.ItemVal, enumColWidth.ItemVal)


            ' Only the name and value headers are set; the row-number header cell in column 0
            ' stays empty.
            .set_TextMatrix(0, enumColPosition.ItemName, VB6.LoadResString(PARAMETER_NAME_CAPTION))
            .set_TextMatrix(0, enumColPosition.ItemVal, VB6.LoadResString(PARAMETER_VALUE_CAPTION))

            .Visible = True

        End With

    End Sub

    '===============================================================================
    '   Description : Title転送用? <-- このエリアのコントロールをUser操作で
    '   　　　　　　　　　　　　　　　　　使用可能とするか設定する
    '
    '   Parameters  : SetVal ... True --> 使用可能
    '                            False --> 使用不能
    '
    '   Return      : None
    '===============================================================================
    Public Sub SetTitleTransferEnable(ByVal SetVal As Boolean)

        ' The caption and the text box are switched together so the whole title area looks enabled
        ' or disabled as one.
        lblTitleLabel.Enabled = SetVal

        txtTitle.Enabled = SetVal

    End Sub

    '===============================================================================
    '   Description : Recipe転送用? <-- このエリアのコントロールをUser操作で
    '   　　　　　　　　　　　　　　　 　 使用可能とするか設定する
    '
    '   Parameters  : SetVal ... True --> 使用可能
    '                            False --> 使用不能
    '
    '   Return      : None
    '===============================================================================
    Public Sub SetRecipeTransferEnable(ByVal SetVal As Boolean)

        ' Disabling the grid blocks user interaction with it, but SetRecipeParameter can still
        ' fill it in code.
        grdRecipe.Enabled = SetVal
        lblRecipeLabel.Enabled = SetVal

    End Sub

    '===============================================================================
    '   Description : CSVファイル送受信用? <-- このエリアのコントロールをUser操作で
    '　　　　　　　　　　　　　　　　　　　　　使用可能とするか設定する
    '
    '   Parameters  : SetVal ... True --> 使用可能
    '                            False --> 使用不能
    '
    '   Return      : None
    '===============================================================================
    Public Sub SetCSVFileDownloadEnable(ByVal SetVal As Boolean)

        ' All four CSV controls follow one flag, because the file name and its contents belong to
        ' the same transfer.
        lblCSVFileNameLabel.Enabled = SetVal
        txtCSVFileName.Enabled = SetVal
        lblCSVContents.Enabled = SetVal
        rtfCSVContents.Enabled = SetVal

    End Sub

    '===============================================================================
    '   Description : JPEGファイル送受信用?<-- このエリアのコントロールをUser操作で
    '   　　　　　　　　　　　　　　　　　　　　　 使用可能とするか設定する
    '
    '   Parameters  : SetVal ... True --> 使用可能
    '                            False --> 使用不能
    '
    '   Return      : None
    '===============================================================================
    Public Sub SetImageFileDownloadEnable(ByVal SetVal As Boolean)

        ' The image area has eight controls, and all of them are switched together.
        lblImageFileNameLabel.Enabled = SetVal
        txtImageFileName.Enabled = SetVal
        lblImageThumbnailLabel.Enabled = SetVal
        imgImageThumbnail.Enabled = SetVal
        lblImageWidthLabel.Enabled = SetVal
        lblImageWidth.Enabled = SetVal
        lblImageHeightLabel.Enabled = SetVal
        lblImageHeight.Enabled = SetVal

    End Sub

    '===============================================================================
    '   Description : レシピパラメータ設定
    '
    '   Parameters  : cRecipeParms　... レシピ
    '　　　　　　　　　　　　　　　　ActionId ... 実行元スクリーンのフォーム名
    '
    '   Return      : True/False
    '===============================================================================
    Public Function SetRecipeParameter(ByRef cRecipeParms As clsR_MultiRecipe, ByVal ActionId As String) As Boolean

        ' ローカル変数宣言
        '-------------------------------------------------------------------------------
        Dim intFileNumber As Integer
        ' objFileStream stays Nothing until the stream opens, and the error handler relies on that
        ' to decide whether to close it.
        Dim strFileName As String
        Dim objFileStream As System.IO.FileStream

        ' 引数で受け取ったレシピパラメータがNULL以外の場合
        If Not cRecipeParms Is Nothing Then

            '-------------------------------------------------------------------------------
            '   Parameters 設定
            '-------------------------------------------------------------------------------
            ' タイトル転送
            txtTitle.Text = cRecipeParms.Title

            'レシピデータ転送
            Call SetRecipeParameterToFlexGrid(cRecipeParms)

            ' CSVファイル名転送
            txtCSVFileName.Text = cRecipeParms.toTextFile

            ' CSVファイル内容転送
            rtfCSVContents.Text = cRecipeParms.fromTextFile

            ' イメージファイル名転送
            txtImageFileName.Text = cRecipeParms.toImageFile


            ' 受信データ(fromImageFile)をRecipeクラスから
            '  イメージファイル(toImageFile)として一旦出力
            '-------------------------------------------------------------------------------
            ' Tempフォルダ直下に「ActionId_toImageFile」で出力
            intFileNumber = FreeFile()
            ' Only the file name part of toImageFile is kept and ActionId is put in front of it.
            ' For example, ActionId "frmA" with toImageFile "dir\pic.jpg" gives
            ' "<temp>\frmA_pic.jpg", so screens with different ActionIds write different files.
            strFileName = m_strTempFolderPath & ActionId & "_" & System.IO.Path.GetFileName(cRecipeParms.toImageFile)
            ' No error handler is active yet at this point, so a failure to open or write the temp
            ' file goes back to the caller as an exception.
            FileOpen(intFileNumber, strFileName, OpenMode.Binary, OpenAccess.Write)
            FilePut(intFileNumber, cRecipeParms.fromImageFile)
            FileClose(intFileNumber)

            ' 出力したイメージファイル(toImageFile)をイメージコントロールへ転送
            '-------------------------------------------------------------------------------
            ' FileStreamをOpen
            On Error GoTo Err_Exit
            ' From here on, any failure in loading, closing or deleting jumps to Err_Exit, and the
            ' function then returns False.
            objFileStream = New System.IO.FileStream(strFileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
            ' イメージコントロールへ転送
            ' The image is copied, because one read from a stream needs that stream while it lives.
            imgImageThumbnail.Image = New System.Drawing.Bitmap(System.Drawing.Image.FromStream(objFileStream))
            ' FileStreamをClose
            If Not objFileStream Is Nothing Then
                ' The stream can be closed at once, because the thumbnail holds its own Bitmap
                ' copy.
                objFileStream.Close()
                objFileStream.Dispose()
            End If


            ' Tempフォルダに出力したイメージファイル(toImageFile)を削除する
            '-------------------------------------------------------------------------------
            If Not IsNothing(Dir(strFileName)) Then
                ' The temp file is needed only while the Bitmap is built, so it is removed right
                ' after.
                Kill(strFileName)
            End If

            ' イメージファイル(toImageFile)の幅、高さ転送
            '-------------------------------------------------------------------------------
            ' イメージ幅転送
            lblImageWidth.Text = imgImageThumbnail.Image.Width

            ' イメージ高さ転送
            lblImageHeight.Text = imgImageThumbnail.Image.Height

            ' True is returned only on this path, once every area is filled and the image is
            ' loaded; every other path falls through with the default False.
            SetRecipeParameter = True
            Exit Function

' This handler clears only the image area. The title, grid and CSV fields already filled for this
' recipe stay on screen.
Err_Exit:
            ' The temp file is let go here too, so the next recipe can write it again.
            If Not objFileStream Is Nothing Then objFileStream.Close()
            ' イメージコントロールのクリア
            imgImageThumbnail.Image = Nothing

            ' イメージ幅のクリア
            lblImageWidth.Text = Nothing

            ' イメージ高さのクリア
            lblImageHeight.Text = Nothing
            ' The handler is switched off before the function ends with False.
            On Error GoTo 0
        Else
            ' A Nothing recipe empties every area and returns False.
            Call ClearAllRecipeParams()
        End If

    End Function

    '===============================================================================
    '   Description : 全レシピパラメータクリア & 画面表示クリア
    '
    '   Parameters  : None
    '
    '   Return      : None
    '===============================================================================
    Public Sub ClearAllRecipeParams()


        ' タイトルのクリア
        txtTitle.Text = Nothing

        ' レシピデータのクリア
        With grdRecipe
            ' Setting Rows to FixedRows removes all data rows but keeps the header captions from
            ' FlexGridInitialize.
            .Visible = False
            .Rows = .FixedRows
            .Visible = True
        End With

        ' CSVファイル名のクリア
        txtCSVFileName.Text = Nothing

        ' CSVファイル内容のクリア
        rtfCSVContents.Text = Nothing

        ' イメージファイル名のクリア
        txtImageFileName.Text = Nothing

        ' イメージコントロールのクリア
        imgImageThumbnail.Image = Nothing

        ' イメージ幅のクリア
        lblImageWidth.Text = Nothing

        ' イメージ高さのクリア
        lblImageHeight.Text = Nothing

    End Sub
    '===============================================================================
    '   Description : レシピパラメータ設定
    '
    '   Parameters  : cRecipeParms　... レシピ
    '
    '   Return      : None
    '===============================================================================
    Private Sub SetRecipeParameterToFlexGrid(ByRef cRecipeParms As clsR_MultiRecipe)

        ' ローカル変数宣言
        '-------------------------------------------------------------------------------
        Dim intIndex As Short
        ' intNewRow is Short, so a recipe with more than 32767 items overflows it and jumps to
        ' PRC_ERR.
        Dim intNewRow As Short

        ' Errors here do not reach SetRecipeParameter. The handler below only makes the grid
        ' visible again and keeps the rows added so far.
        On Error GoTo PRC_ERR
        ' 引数で受け取ったレシピパラメータがNULL以外の場合
        If Not cRecipeParms Is Nothing Then

            ' Old rows are dropped first, so the grid always shows exactly the items of the recipe
            ' passed in.
            With grdRecipe
                .Visible = False

                ' GRIDのクリア
                .Rows = .FixedRows

                ' GRIDへの表示
                For intIndex = 1 To cRecipeParms.RecipeItemCount Step 1

                    ' The grid grows one row per item. Items run from 1 to RecipeItemCount, and a
                    ' count of zero leaves only the header rows.
                    .Rows = .Rows + 1
                    ' With one fixed header row this is the new last row: Rows goes from 1 to 2
                    ' and the first item lands in row 1, then row 2, and so on. The same number is
                    ' written into column 0 as a 1-based row label.
                    intNewRow = .Rows - .FixedRows
                    .set_TextMatrix(intNewRow, enumColPosition.Label, intNewRow)
                    ' The name comes from the recipe's default indexed member at the same 1-based
                    ' index as the value.
                    .set_TextMatrix(intNewRow, enumColPosition.ItemName, cRecipeParms(intIndex))
                    ' A database null value is shown as an empty cell, because a DBNull cannot be
                    ' written to the grid cell as text.
                    If IsDBNull(cRecipeParms.RecipeItemValue(intIndex)) Then
                        .set_TextMatrix(intNewRow, enumColPosition.ItemVal, "")
                    Else
                        .set_TextMatrix(intNewRow, enumColPosition.ItemVal, cRecipeParms.RecipeItemValue(intIndex))
                    End If
                Next

                ' The grid is shown again only after every row is filled.
                .Visible = True
            End With

        End If

        Exit Sub
PRC_ERR:
        ' The grid is shown again even after a failure, so a later call does not find it hidden.
        grdRecipe.Visible = True
    End Sub

    '===============================================================================
    '   Description : Tempフォルダパス保持
    '
    '   Parameters  : None
    '
    '   Return      : None
    '===============================================================================
    Private Sub GetTempFolderPath()
        ' FileSystemObjectオブジェクト変数宣言
        Dim objFso As New Scripting.FileSystemObject
        ' The path comes from the Scripting runtime's FileSystemObject, a COM object.
        Dim strTempPath As String

        ' TemporaryFolder is the user's system temp folder as the Scripting runtime reports it.
        strTempPath = objFso.GetSpecialFolder(Scripting.SpecialFolderConst.TemporaryFolder).Path

        ' 取得できない場合はデフォルトパス指定
        If strTempPath = Nothing Then
            ' In VB an empty string equals Nothing, so an empty result falls back to the drive
            ' root.
            strTempPath = "c:"
        End If

        ' The trailing backslash lets SetRecipeParameter join a file name directly onto this path.
        m_strTempFolderPath = strTempPath & "\"
    End Sub

    ''' <summary>
    ''' The setter only stores the flag and does not touch any control. FormInitialize reads the
    ''' flag once during construction, when it is still False, so SetTitleTransferEnable must be
    ''' called to change what the user sees.
    ''' </summary>
    Public WriteOnly Property TitleTransferEnable() As Boolean
        Set(ByVal Value As Boolean)
            m_bTitleTransfer = Value

        End Set
    End Property
    ''' <summary>
    ''' Like TitleTransferEnable, this stores a flag that the controls read only during
    ''' construction; SetRecipeTransferEnable applies a change later.
    ''' </summary>
    Public WriteOnly Property RecipeTransferEnable() As Boolean
        Set(ByVal Value As Boolean)
            m_bRecipeTransfer = Value


        End Set
    End Property
    ''' <summary>
    ''' The stored flag affects the CSV controls only through FormInitialize; after construction,
    ''' SetCSVFileDownloadEnable must be called.
    ''' </summary>
    Public WriteOnly Property CSVFileTransferEnable() As Boolean
        Set(ByVal Value As Boolean)
            m_bCSVFileTransfer = Value


        End Set
    End Property
    ''' <summary>
    ''' The stored flag affects the image controls only through FormInitialize; after construction,
    ''' SetImageFileDownloadEnable must be called.
    ''' </summary>
    Public WriteOnly Property ImageFileTransferEnable() As Boolean
        Set(ByVal Value As Boolean)
            m_bImageFileTransfer = Value


        End Set
    End Property
End Class
