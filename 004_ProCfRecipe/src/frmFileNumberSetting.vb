' Lets the user pick a CSV file number and accepts it only if it is a whole number from 0 to 65535
' that no other file already uses. The caller passes the numbers in use through FileNumbers and
' the current number through CsvFileNumber. OK, or Enter in the number box, runs InputCheck, which
' ends with CheckDuplicate; only then are the box value and the OK status stored before the form
' closes. Cancel closes without changing either value, and loading the form resets the OK status
' to False. OKButtonStatus, read after the dialog closes, therefore tells whether CsvFileNumber
' holds a confirmed choice.
Option Strict Off
Option Explicit On

Imports ProEasy.ProEasyServer
Imports Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmFileNumberSetting
    Inherits System.Windows.Forms.Form

#Region "既定インスタンス"

    Private Shared m_vb6FormDefInstance As frmFileNumberSetting
    Private Shared m_InitializingDefInstance As Boolean
    Private m_vb6FormIsUnloaded As Boolean

    Public Shared Property DefInstance() As frmFileNumberSetting
        Get
            ' A new form is created when none exists or the last one was disposed, so the property
            ' never hands back a disposed form. The initializing flag is raised only while the
            ' constructor runs.
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmFileNumberSetting()
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmFileNumberSetting)
            m_vb6FormDefInstance = Value
        End Set
    End Property

#End Region

#Region "メンバー変数"

    ''' <summary>
    ''' フォームタイトル
    ''' </summary>
    ''' <remarks></remarks>
    Const FORM_CAPTION As Short = 124

    ''' <summary>
    ''' CSV番号ラベル
    ''' </summary>
    ''' <remarks></remarks>
    Const LBL_CSV_FILE_NUMBER_CAPTION As Short = 125

    ''' <summary>
    ''' OKボタン
    ''' </summary>
    ''' <remarks></remarks>
    Const OK_CAPTION As Short = 126

    ''' <summary>
    ''' キャンセルボタン
    ''' </summary>
    ''' <remarks></remarks>
    Const CANCEL_CAPTION As Short = 127

    ''' <summary>
    ''' 　CSVファイル番号
    ''' </summary>
    ''' <remarks></remarks>
    Private m_FileNumber As Integer

    ''' <summary>
    ''' 　OKボタンの状態
    ''' </summary>
    ''' <remarks></remarks>
    Private m_bOKButtonStatus As Boolean

    ''' <summary>
    ''' CSVファイル番号
    ''' </summary>
    Private m_FileNumbers() As Integer
#End Region

#Region "各種ボタン処理"
	''' <summary>
	''' 【キャンセル】ボタンクリック時の処理
	''' </summary>
	''' <param name="eventSender"></param>
	''' <param name="eventArgs"></param>
	''' <remarks></remarks>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		'フォームを閉じる
		Me.Close()

	End Sub

    ''' <summary>
    ''' 【ＯＫ】ボタンクリック時の処理
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        '入力チェックを行う
        If InputCheck() = 0 Then

            'OKボタン押下
            m_FileNumber = CInt(nudFieldNumber.Value)
            ' Both OK and Cancel close the form, so this flag is the only thing that tells an
            ' accepted number apart from a cancel.
            m_bOKButtonStatus = True

            'フォームを閉じる
            Me.Close()
        End If

    End Sub

#End Region

#Region "CSV番号入力チェック処理"

    ''' <summary>
    ''' 　CSV番号入力チェック処理
    ''' </summary>
    ''' <returns>
    '''   処理結果
    '''     0 ：成功
    '''     -1：失敗
    ''' </returns>
    ''' <remarks></remarks>
    Private Function InputCheck() As Integer
        Dim errorMsg(0) As String
        Dim nRet As Integer
        Dim sFileNumber As String
        ' Starts as failure so that each early Return reports -1; only a value that passes every
        ' check reaches the line that sets 0.
        nRet = -1

        ''CSV番号に数字以外入力した場合、エラー
        If IsNumeric(nudFieldNumber.Value) = False Then
            'E0082: CSVファイル番号は半角数字で入力して下さい
            MsgBox(GetProEasyMessage(-1062205921, errorMsg), MsgBoxStyle.Exclamation, Me.Text)
            Return nRet
        End If

        ' The Decimal is turned into text so the next check can compare it with its integer
        ' round-trip. For example, 3.5 becomes "3.5", CInt gives 4, and "4" differs, so fractions
        ' are rejected.
        sFileNumber = nudFieldNumber.Value
        ''CSV番号は整数入力してない場合、エラー
        If sFileNumber <> CStr(CInt(sFileNumber)) Then
            'E0082: CSVファイル番号は半角数字で入力して下さい
            MsgBox(GetProEasyMessage(-1062205921, errorMsg), MsgBoxStyle.Exclamation, Me.Text)
            Return nRet
        End If

        'CSV番号に「-」を入力した場合、最小値より小さいと同じ、エラー
        If CInt(sFileNumber) < 0 Or CInt(sFileNumber) > 65535 Then
            'E0082: CSVファイル番号は半角数字で入力して下さい
            MsgBox(GetProEasyMessage(-1062205921, errorMsg), MsgBoxStyle.Exclamation, Me.Text)
            ' Negative values and values above 65535 fail with the same message as non-numeric
            ' input.
            Return nRet
        End If

        'CSV番号重複チェック
        If CheckDuplicate(CInt(sFileNumber)) = False Then
            'E0072: CSVファイル番号が重複しています。
            MsgBox(GetProEasyMessage(-1062205920, errorMsg), MsgBoxStyle.Exclamation, Me.Text)
            ' Duplicates get their own message. This check runs last, so it only ever sees an
            ' integer already known to be in range.
            Return nRet
        End If

        nRet = 0
        Return nRet

    End Function


#End Region

#Region "メンバー関数"

    ''' <summary>
    ''' 　CSV番号重複チェック処理
    ''' </summary>
    ''' <param name="lFileNumber">CSV番号</param>
    ''' <returns>
    '''   処理結果
    '''     True     :成功
    '''     False    :失敗
    ''' </returns>
    ''' <remarks></remarks>
    Private Function CheckDuplicate(ByRef lFileNumber As Integer) As Boolean
        Dim loopcnt As Integer
        ' Starts as True, so an empty list or a scan with no match means the number is free. The
        ' scan begins at slot 1 because FileNumbers fills only slots 1 and up.
        CheckDuplicate = True

        With Me
            'CSV番号データの数
            '''NEWのファイル番号が重複したかどうかを確認

            For loopcnt = 1 To UBound(m_FileNumbers)
                'ファイル番号重複の場合、エラー
                If lFileNumber = m_FileNumbers(loopcnt) Then

                    'OKボタンを押してから、ファイル番号は現在と同じ場合
                    If lFileNumber <> m_FileNumber Then
                        ' A match with the number the dialog was opened with does not count as a
                        ' duplicate, so keeping the current number passes. With in-use numbers 3
                        ' and 7 and current number 3, entering 3 returns True and entering 7
                        ' returns False.
                        CheckDuplicate = False
                    End If

                    ' The first match decides the result, so later entries are never examined.
                    Exit For

                End If
            Next
        End With
    End Function

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub frmFileNumberSetting_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'フォームの初期化
        FormInitialize()
    End Sub

    ''' <summary>
    ''' フォームを初期化する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FormInitialize()
        'OKボタンの状態
        m_bOKButtonStatus = False

        'フォーム
        Me.Text = LoadResString(FORM_CAPTION)

        'CSVファイル番号
        Me.lblFileNumber.Text = LoadResString(LBL_CSV_FILE_NUMBER_CAPTION)

        'OKボタン
        Me.cmdOK.Text = LoadResString(OK_CAPTION)

        'キャンセルボタン
        Me.cmdCancel.Text = LoadResString(CANCEL_CAPTION)

    End Sub

    ''' <summary>
    ''' フォームを閉じる直前
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Form_Terminate_Renamed()
        'リソースの解放
        Erase m_FileNumbers

    End Sub

    Private Sub txtFileNumber_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles nudFieldNumber.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Enter goes through the same validation as clicking OK, so an invalid entry leaves the
        ' dialog open.
        If KeyCode = System.Windows.Forms.Keys.Enter Then
            cmdOK_Click(cmdOK, New System.EventArgs())
        End If
    End Sub

#End Region

#Region "プロパティ"

    Public Property CsvFileNumber() As Integer
        Get
            CsvFileNumber = m_FileNumber
        End Get
        Set(ByVal Value As Integer)
            On Error GoTo err_Renamed
            m_FileNumber = Value
            ' -1 is stored as the current number, but the box keeps whatever it already shows.
            If Value = -1 Then Exit Property
            nudFieldNumber.Value = CDec(CStr(Value))
            Exit Property
' If the box rejects the value, for example one outside its Minimum to Maximum range, the box
' falls back to 0 while m_FileNumber keeps the value passed in.
err_Renamed:
            nudFieldNumber.Value = CDec(CStr(0))
        End Set
    End Property

    ''' <summary>
    '''  OKボタンステータスの設定／取得
    ''' </summary>
    ''' <value> ステータス</value>
    ''' <returns> ステータス</returns>
    ''' <remarks></remarks>
    Public Property OKButtonStatus() As Boolean
        Get
            ' FormInitialize resets this to False on load, so a value set before the form is shown
            ' is overwritten.
            Return m_bOKButtonStatus
        End Get
        Set(ByVal Value As Boolean)
            m_bOKButtonStatus = Value
        End Set
    End Property

    ''' <summary>
    '''　使用中のCSVファイル番号一覧を設定する
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public WriteOnly Property FileNumbers() As Integer()
        Set(ByVal values As Integer())
            Dim loopCnt As Integer
            Dim countOfValues As Integer
            countOfValues = UBound(values)

            ' The copy has the same upper bound as the input, but slot 0 stays 0 and only slots 1
            ' upward are copied, matching the 1-based scan in CheckDuplicate. This must be set
            ' before OK is pressed, because CheckDuplicate reads this array.
            ReDim m_FileNumbers(countOfValues)
            For loopCnt = 1 To countOfValues
                m_FileNumbers(loopCnt) = values(loopCnt)
            Next
        End Set
    End Property

#End Region

End Class
