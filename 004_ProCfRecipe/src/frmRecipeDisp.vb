' Shows one recipe's details in a dialog: a condition-name label, a data-count label and a
' three-column grid of numbered title/value pairs. Callers fill it through the write-only
' ConditionalName, GridDataCount and GridData properties, each of which writes straight into its
' control. The Load handler only sets captions from resource strings and does not touch the grid
' contents. DefInstance keeps one shared default instance and rebuilds it after disposal, and the
' OK button closes the form.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class frmRecipeDisp
	Inherits System.Windows.Forms.Form
#Region "フォームコード"

    Public Sub New()
        MyBase.New()
        ' A new form becomes the shared default only when none is registered yet. During a
        ' DefInstance build, the flag makes it register itself; otherwise only the startup form
        ' (the entry point's declaring type) does.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' Any exception from the entry-point check, such as EntryPoint being Nothing, is
                ' swallowed, and the form is simply not registered.
                Try
                    'スタートアップ フォームの場合、最初に作成されたインスタンスがデフォルト インスタンスになります。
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

    'UPGRADE_NOTE: Me をそのクラスのデフォルト インスタンスへの参照として使う汎用的な方法に代えるために、デフォルト インスタンスの宣言が更新されました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"' をクリックしてください。
    Private Shared m_vb6FormDefInstance As frmRecipeDisp
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As frmRecipeDisp
        Get
            ' A missing or disposed instance is replaced, and the flag tells the constructor that
            ' it is being built as the default.
            If m_vb6FormDefInstance Is Nothing _
        OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New frmRecipeDisp
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As frmRecipeDisp)
            m_vb6FormDefInstance = Value
        End Set
    End Property

    ''' <summary>
    ''' Resource string IDs passed to LoadResString for the form, label and button captions and the
    ''' grid headings.
    ''' </summary>
    Private Const FORM_CAPTION As Short = 128
    Private Const LBL_CONDITION_CAPTION As Short = 129
    Private Const LBL_DATACOUNT_CAPTION As Short = 130
    Private Const CMD_CLOSE_CAPTION As Short = 131

    Private Const GRD_TITLE As Short = 132
    Private Const GRD_VALUE As Short = 133

    Dim m_GridData() As String
    Dim m_ConditionalName As String
    Dim m_GridDataCount As Integer

    'UPGRADE_WARNING: イベント frmRecipeDisp.Load は、コード内で明示的に変更されたため、コードがイベントを正しく処理しない可能性があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"' をクリックしてください。
    Private Sub frmRecipeDisp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Call FormInitialize()
        Dim ua() As String
    End Sub

    Private Sub FormInitialize()
        Me.Text = LoadResString(FORM_CAPTION)           'レシピ詳細
        lblCondition.Text = LoadResString(LBL_CONDITION_CAPTION)  '条件名
        lblDataCount.Text = LoadResString(LBL_DATACOUNT_CAPTION)  'データ数
        cmdOK.Text = LoadResString(CMD_CLOSE_CAPTION)
    End Sub

    ''' <summary>
    ''' Clears the grid, then writes the header row: a blank numbering column and the title and
    ''' value headings from resources, plus fixed widths and alignments for the three columns.
    ''' </summary>
    Private Sub SetGridHeader()
        With gdRecipeDisp
            .Clear()
            .set_TextMatrix(0, 0, vbNullString)
            .set_TextMatrix(0, 1, LoadResString(GRD_TITLE))
            .set_TextMatrix(0, 2, LoadResString(GRD_VALUE))
            .set_ColWidth(0, 830)
            .set_ColWidth(1, 2500)
            .set_ColWidth(2, 2500)
            .set_ColAlignment(1, 0)
            .set_ColAlignment(2, 7)
        End With
    End Sub

    Public WriteOnly Property GridData() As String()
        Set(ByVal Value() As String)
            ' Any runtime error, for example UBound on an unassigned array or an invalid row
            ' count, jumps to L0. The setter then returns quietly, keeping whatever was already
            ' written to the grid.
            On Error GoTo L0

            Dim lval_Cnt As Integer
            Dim lv_CntCall As Integer
            Dim lv_CntRev As Integer

            Erase m_GridData
            ReDim m_GridData(0)
            m_GridData = CopyArray(Value)

            With gdRecipeDisp
                .cols = 3
                ' Value holds alternating title and value entries, two elements per pair, and the
                ' first four pairs are not shown, so rows = pairs - 4 plus one header row.
                ' Example: 12 elements (UBound 11) make 6 pairs, giving 11 \ 2 + 2 - 4 = 3 rows:
                ' the header plus rows 1 and 2.
                .rows = (UBound(Value) \ 2) + 2 - 4
                ' The header is written after cols and rows are set, so row 0 and columns 0 to 2
                ' exist.
                Call SetGridHeader()

                ' Element i belongs to pair i \ 2. It goes to column 1 when even (title) or column
                ' 2 when odd (value).
                For lval_Cnt = 0 To UBound(Value)
                    lv_CntCall = lval_Cnt Mod 2
                    lv_CntRev = lval_Cnt \ 2

                    ' Pairs 0 to 3 are skipped. Pair n lands in row n - 3, and column 0 gets that
                    ' row number, so pair 4 fills row 1.
                    If lv_CntRev > 3 Then
                        .set_TextMatrix((lv_CntRev - 3), 0, lv_CntRev - 3)
                        .set_TextMatrix((lv_CntRev - 3), lv_CntCall + 1, Value(lval_Cnt))

                    End If
                Next
            End With
            Exit Property
L0:
        End Set
    End Property

    Public WriteOnly Property ConditionalName() As String
        Set(ByVal Value As String)
            m_ConditionalName = Value
            lblConditionalValue.Text = Value
        End Set
    End Property

    Public WriteOnly Property GridDataCount() As Integer
        Set(ByVal Value As Integer)
            m_GridDataCount = Value
            ' The count is shown as given and is not checked against the number of grid rows.
            lblDataCountValue.Text = CStr(Value)
        End Set
    End Property


    'UPGRADE_WARNING: イベント cmdOK.Click は、コード内で明示的に変更されたため、コードがイベントを正しく処理しない可能性があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"' をクリックしてください。
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Call Me.Close()
    End Sub
#End Region
End Class
