' Shows a pick-one dialog of twelve data-type labels, laid out as three columns by four rows, with
' a revert label above them, and reports the choice through the OnSetDataType event.
' ShowDialog_Renamed resets the labels and stamps each one with its easyAppKind Tag. It then
' assigns the incoming clsDataType through the DataType property, which highlights the matching
' label and puts the keyboard cursor (m_keyV column, m_keyH row) on it. Arrow keys move that
' cursor, and setDataTypeLabel turns the new cell back into a type through LabelOkikae and the
' same property. Enter raises the event with the current choice and closes; Escape closes without
' raising it. A mouse click writes the clicked kind into m_DataType, raises the event and closes.
Option Strict Off
Option Explicit On
Friend Class frmDataType
	Inherits System.Windows.Forms.Form
	'UPGRADE_NOTE: DefInt A-Z statement was removed. Variables were explicitly declared as type Short. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="92AFC97C-0B53-4B52-AB61-46B8AE267528"'
	Const DF_FncName As String = "frmDataType" ' This Function Name
	
	''' <summary>
	''' Raised on Enter and on every label click, just before the form closes. The argument is the
	''' m_DataType object the dialog holds at that moment.
	''' </summary>
	Event OnSetDataType(ByRef selectDataType As clsDataType) '選択されたデータタイプを通知
	
	''' <summary>
	''' Current choice. Clicks write into it, the keyboard cursor replaces it, and it is passed
	''' with OnSetDataType.
	''' </summary>
	Private m_DataType As clsDataType '選択されたデータタイプ
	''' <summary>
	''' Holds the same object as m_DataType when the dialog opens. Keyboard moves replace m_DataType
	''' with new objects rather than writing into it, so this reference still carries the opening
	''' type when the Cancel label is clicked.
	''' </summary>
	Private m_OldDataType As clsDataType '選択されたデータタイプ(変更前)
	
	''' <summary>
	''' Keyboard cursor column, 0 to 2, moved by Left and Right. When it is -1 together with m_keyH
	''' = -1, no cell is selected yet.
	''' </summary>
	Private m_keyV As Integer
	''' <summary>
	''' Keyboard cursor row, 0 to 3, moved by Up and Down. The value -1 means the revert row above
	''' the grid.
	''' </summary>
	Private m_keyH As Integer
	
	Private m_KeyScroll1(4) As Integer
	Private m_KeyScroll2(4) As Integer
	Private m_KeyScroll3(5) As Integer
	
	' 256 色標準パレット
	ReadOnly DF_DEFAULTBGCOLOR As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control)
	''' <summary>
	''' Both colours are stored as OLE integers and turned back into Color with FromOle at each use.
	''' DF_SELECTBGCOLOR marks the one selected label; DF_DEFAULTBGCOLOR marks all the others.
	''' </summary>
	ReadOnly DF_SELECTBGCOLOR As Integer = System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.InactiveCaption)
	
	'---------------------------------------------------------------------
	' [機能]   : Form Show
	' [戻り値] :
	'                  無し
	' [機能説明] :
	'                  データタイプ選択Formを表示
	' [備 考] :
	'---------------------------------------------------------------------
	'UPGRADE_WARNING: ModelからShowDialog_Renamedへの変更のアップグレードについての警告をクリックしてください。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A08A2A98-DDA2-4650-91B3-ACFBD5E3D80A"'
	Sub ShowDialog_Renamed(ByRef owner_Renamed As Object, ByRef selectDataType As clsDataType, ByRef cDlgModal As clsDlgModalMode)
		
		' The steps must run in this order: clear highlights, stamp Tags, then set DataType, so
		' that exactly one label is painted and the cursor starts on it. A Nothing selectDataType
		' is reported by the property setter's own error handler.
		On Error GoTo ErrorHandler
		
		' 初期表示設定
		InitLabel()
		' Labelに種別を設定
		SetLabel_AppKind()
		
		'選択されたデータタイプを退避
		m_DataType = selectDataType
		'選択されたデータタイプを退避(変更前に戻す場合に使用)
		m_OldDataType = selectDataType
		' Labelを反転
		Me.DataType = m_DataType
		
		' 表示メッセージの変更
		SetCaption()
		
        ' Modeless mode shows the form subclassed and returns at once. ShowDialog is modal and
        ' returns only after the form has closed and FormClosed has run.
        If cDlgModal.DlgModal = DataTypeTextBox.DlgModalType.DlgModelessMode Then
            ' Subclassing started here is undone by EndSubClass in FormClosed.
            BeginSubClass(Me)
            Me.Show()
        Else
            Me.ShowDialog()
        End If
		
		Exit Sub
		
ErrorHandler: 
		' An error in any setup step is passed to AppError under the name "ShowDialog", and the
		' form is not shown.
		AppError(DF_FncName, "ShowDialog", Err.Number, Err.Description, Err.Source) ' 共通エラー処理
		
	End Sub
	
	
	'---------------------------------------------------------------------
	' [機能]   : SetCaption
	' [戻り値] :
	'                  無し
	' [機能説明] :
	'                  データタイプ参照ダイアログに出力するメッセージの設定
	' [備 考] :
	'---------------------------------------------------------------------
	Private Sub SetCaption()
		
		' メッセージ設定
		Me._Label1_0.text = Space(1) & My.Resources.Resources.str103 '"16Bit(Signed)"
		Me._Label1_1.text = Space(1) & My.Resources.Resources.str107 '"32Bit(Signed)"
		Me._Label1_2.text = Space(1) & My.Resources.Resources.str111 '"Bit(Decimal)"
		
		' Each group of three lines fills one visual row of the grid, so label n sits in column n
		' mod 3 and row n \ 3. This matches the cells read by LabelOkikae and set by the DataType
		' setter.
		Me._Label1_3.text = Space(1) & My.Resources.Resources.str104 '"16Bit(Unsigned)"
		Me._Label1_4.text = Space(1) & My.Resources.Resources.str108 '"32Bit(Unsigned)"
		Me._Label1_5.text = Space(1) & My.Resources.Resources.str112 '"Floating"
		
		Me._Label1_6.text = Space(1) & My.Resources.Resources.str105 '"16Bit(HEX)"
		Me._Label1_7.text = Space(1) & My.Resources.Resources.str109 '"32Bit(HEX)"
		Me._Label1_8.text = Space(1) & My.Resources.Resources.str113 '"Double"
		
		Me._Label1_9.text = Space(1) & My.Resources.Resources.str106 '"16Bit(BCD)"
		Me._Label1_10.text = Space(1) & My.Resources.Resources.str110 '"32Bit(BCD)"
		Me._Label1_11.text = Space(1) & My.Resources.Resources.str114 '"String"
		
		' Only the revert label is written without the leading space.
		Me._Label1_12.text = My.Resources.Resources.str115 '"変更前に戻す"
		
		
	End Sub
	
	
	'---------------------------------------------------------------------
	' [機能]   : InitLabel
	' [戻り値] :
	'                  無し
	' [機能説明] :
	'                  画面設定
	' [備 考] :
	'---------------------------------------------------------------------
	Private Sub InitLabel()
		
        ' Resets all 13 labels, the revert label included, to the unselected background. The
        ' DataType setter and the Cancel branch each paint just one label, so this must run before
        ' them to leave a single highlight.
        Me._Label1_0.backcolor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_1.backcolor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_2.backcolor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_3.backcolor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_4.backcolor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_5.backcolor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_6.backcolor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_7.backcolor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_8.backcolor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_9.backcolor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_10.backcolor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_11.backcolor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
        Me._Label1_12.backcolor = System.Drawing.ColorTranslator.FromOle(DF_DEFAULTBGCOLOR)
		
	End Sub
	
	
	
	'---------------------------------------------------------------------
	' [機能]   : LabelにApplicationの種別を設定する。
	' [戻り値] :
	'                  0 : 正常終了
	'                  1 : 異常終了
	' [機能説明] :
	'                  frmDataTypeのLabelにApplicationの種別を設定する。
	' [備 考] :
	'---------------------------------------------------------------------
	Private Sub SetLabel_AppKind()
		
		'UPGRADE_WARNING: OBJECT _Label1_0.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me._Label1_0.tag = DataTypeTextBox.easyAppKind.easySignedWord
		'UPGRADE_WARNING: OBJECT _Label1_1.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me._Label1_1.tag = DataTypeTextBox.easyAppKind.easySignedDWord
		'UPGRADE_WARNING: OBJECT _Label1_2.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me._Label1_2.tag = DataTypeTextBox.easyAppKind.easyBit
		
		'UPGRADE_WARNING: OBJECT _Label1_3.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me._Label1_3.tag = DataTypeTextBox.easyAppKind.easyUnsignedWord
		'UPGRADE_WARNING: OBJECT _Label1_4.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me._Label1_4.tag = DataTypeTextBox.easyAppKind.easyUnsignedDWord
		'UPGRADE_WARNING: OBJECT _Label1_5.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me._Label1_5.tag = DataTypeTextBox.easyAppKind.easyFloat
		
		'UPGRADE_WARNING: OBJECT _Label1_6.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me._Label1_6.tag = DataTypeTextBox.easyAppKind.easyHexWord
		'UPGRADE_WARNING: OBJECT _Label1_7.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me._Label1_7.tag = DataTypeTextBox.easyAppKind.easyHexDWord
		'UPGRADE_WARNING: OBJECT _Label1_8.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me._Label1_8.tag = DataTypeTextBox.easyAppKind.easyReal
		
		'UPGRADE_WARNING: OBJECT _Label1_9.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me._Label1_9.tag = DataTypeTextBox.easyAppKind.easyBCDWord
		'UPGRADE_WARNING: OBJECT _Label1_10.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me._Label1_10.tag = DataTypeTextBox.easyAppKind.easyBCDDWord
		'UPGRADE_WARNING: OBJECT _Label1_11.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me._Label1_11.tag = DataTypeTextBox.easyAppKind.easyStr
		
		'UPGRADE_WARNING: OBJECT _Label1_12.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Me._Label1_12.tag = DataTypeTextBox.easyAppKind.easySignedWord
		
	End Sub
	
	
	'---------------------------------------------------------------------
	' [機能]   : KeyDown
	' [戻り値] :
	' [機能説明] :
	' [備 考] :
	'---------------------------------------------------------------------
	'UPGRADE_WARNING: イベント frmDataType.KeyDown の UserControl に対する情報は失われる可能性があります。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub frmDataType_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Dispatch uses KeyCode alone, which excludes modifier bits, so Shift or Ctrl with an
        ' arrow behaves like the plain arrow.
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
		
		On Error GoTo ErrorHandler
		
		' Keys other than Enter, Escape and the four arrows fall through with no effect.
		Select Case KeyCode
			
			Case System.Windows.Forms.Keys.Enter 'Return 決定
				' m_DataType is Nothing after FormClosed has run, or when the dialog was opened
				' with Nothing; in that case Enter does nothing.
				If m_DataType Is Nothing Then Exit Sub
				' Sends whatever object setDataTypeLabel or the DataType property last stored.
				RaiseEvent OnSetDataType(m_DataType) 'データタイプの再設定を通知
				Me.Close()
				
			Case System.Windows.Forms.Keys.Escape 'Esc Close
				' Escape closes without raising OnSetDataType, so no choice is reported.
				Me.Close()
				
			Case System.Windows.Forms.Keys.Left '←
				' From the no-selection state (-1, -1), any arrow first lands on column 0, row 0
				' (_Label1_0) instead of moving.
				If m_keyV = -1 And m_keyH = -1 Then
					m_keyV = 0
					m_keyH = 0
				ElseIf m_keyH = -1 Then 
					Exit Sub
				Else
					' Clamped at column 0: Left at m_keyV = 0 keeps it 0 but still redraws.
					If m_keyV > 0 Then
						m_keyV = m_keyV - 1
					End If
				End If
				Call setDataTypeLabel()
			Case System.Windows.Forms.Keys.Right '→
				If m_keyV = -1 And m_keyH = -1 Then
					m_keyV = 0
					m_keyH = 0
				ElseIf m_keyH = -1 Then 
					Exit Sub
				Else
					' Clamped at column 2: Right at m_keyV = 2 keeps it 2 but still redraws.
					If m_keyV < 2 Then
						m_keyV = m_keyV + 1
					End If
				End If
				Call setDataTypeLabel()
			Case System.Windows.Forms.Keys.Up '↑
				If m_keyV = -1 And m_keyH = -1 Then
					m_keyV = 0
					m_keyH = 0
				Else
					' Up from row 0 moves to -1, the revert row, and at -1 it stays there. The
					' column is kept, so Down later returns to the same column; for example (1, 0)
					' goes Up to (1, -1), then Down back to (1, 0).
					If m_keyH >= 0 Then
						m_keyH = m_keyH - 1
					End If
				End If
				Call setDataTypeLabel()
			Case System.Windows.Forms.Keys.Down '↓
				If m_keyV = -1 And m_keyH = -1 Then
					m_keyV = 0
					m_keyH = 0
				Else
					' Down from the revert row (-1) goes to row 0. It is clamped at row 3.
					If m_keyH < 3 Then
						m_keyH = m_keyH + 1
					End If
				End If
				Call setDataTypeLabel()
		End Select
		
		
		
		
		Exit Sub
		
ErrorHandler: 
		'UPGRADE_WARNING: オブジェクト Me.Name を解決できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		AppError(DF_FncName, "Form_KeyDown", Err.Number, Err.Description, Err.Source) ' 共通エラー処理
	End Sub
	
	
	'---------------------------------------------------------------------
	' [機能]   : setDataTypeLabel
	' [戻り値] :
	'                  全てのラベルに同じ値を設定する
	' [機能説明] :
	'                  1つデータタイプを変更したら、他のラベルも合わせて変更する
	' [備 考] :
	'---------------------------------------------------------------------
	Private Sub setDataTypeLabel()
		' Clears every highlight, then repaints from the cursor. For a grid cell, the kind comes
		' from LabelOkikae and is assigned through DataType, whose setter paints that label and
		' writes the same m_keyV and m_keyH back. For example, cursor (1, 2) gives _Label1_7's Tag
		' easyHexDWord, which the setter maps back to _Label1_7 at (1, 2).
		InitLabel()
		' A new object is created on each move, so keyboard navigation never writes into the
		' object passed to ShowDialog_Renamed.
		Dim cDataType As New clsDataType
		
		' The three cases differ only in the column passed on. A column outside 0 to 2 matches no
		' case and leaves every label unhighlighted.
		Select Case m_keyV
			Case 0
				If m_keyH <> -1 Then
                    cDataType.datatype = LabelOkikae(m_keyV, m_keyH)
                    DataType = cDataType
				Else
					
					'UPGRADE_WARNING: OBJECT _Label1_12.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Me._Label1_12.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					'選択されたデータタイプを再設定
                    cDataType.datatype = _Label1_12.Tag
                    ' Moving onto Cancel swaps in a new clsDataType holding its Tag, as moving
                    ' onto a type label does through the property.
                    m_DataType = cDataType
				End If
			Case 1
				If m_keyH <> -1 Then
                    cDataType.datatype = LabelOkikae(m_keyV, m_keyH)
                    DataType = cDataType
				Else
					
					'UPGRADE_WARNING: OBJECT _Label1_12.Tag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    Me._Label1_12.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					'選択されたデータタイプを再設定
                    cDataType.datatype = _Label1_12.Tag
                    m_DataType = cDataType
				End If
			Case 2
				If m_keyH <> -1 Then
                    cDataType.datatype = LabelOkikae(m_keyV, m_keyH)
                    DataType = cDataType
				Else

                    '選択されたデータタイプを再設定
                    Me._Label1_12.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
                    cDataType.datatype = _Label1_12.Tag
                    m_DataType = cDataType
				End If
				
		End Select
		
		'オブジェクト破棄
		cDataType = Nothing
	End Sub
	
	''' <summary>
	''' Maps a cursor cell to the Tag of its label by reading down the columns: column V, row H is
	''' _Label1_(3*H + V). For example, (2, 1) gives _Label1_5 (easyFloat). Any pair outside columns
	''' 0 to 2 and rows 0 to 3, the revert row included, returns Nothing, so callers must keep the
	''' cursor in range.
	''' </summary>
	Private Function LabelOkikae(ByVal intKeyV As Integer, ByVal intKeyH As Integer) As Object
		
		Dim intTag As Object = Nothing
		If intKeyV = 0 Then
			
			If intKeyH = 0 Then
				'UPGRADE_WARNING: OBJECT intTag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				intTag = _Label1_0.Tag
				
			ElseIf intKeyH = 1 Then 
				'UPGRADE_WARNING: OBJECT intTag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				intTag = _Label1_3.Tag
				
			ElseIf intKeyH = 2 Then 
				'UPGRADE_WARNING: OBJECT intTag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				intTag = _Label1_6.Tag
				
			ElseIf intKeyH = 3 Then 
				'UPGRADE_WARNING: OBJECT intTag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				intTag = _Label1_9.Tag
			End If
			
		ElseIf intKeyV = 1 Then 
			
			If intKeyH = 0 Then
				'UPGRADE_WARNING: OBJECT intTag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				intTag = _Label1_1.Tag
				
			ElseIf intKeyH = 1 Then 
				'UPGRADE_WARNING: OBJECT intTag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				intTag = _Label1_4.Tag
				
			ElseIf intKeyH = 2 Then 
				'UPGRADE_WARNING: OBJECT intTag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				intTag = _Label1_7.Tag
				
			ElseIf intKeyH = 3 Then 
				'UPGRADE_WARNING: OBJECT intTag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				intTag = _Label1_10.Tag
			End If
			
		ElseIf intKeyV = 2 Then 
			
			If intKeyH = 0 Then
				'UPGRADE_WARNING: OBJECT intTag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				intTag = _Label1_2.Tag
				
			ElseIf intKeyH = 1 Then 
				'UPGRADE_WARNING: OBJECT intTag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				intTag = _Label1_5.Tag
				
			ElseIf intKeyH = 2 Then 
				'UPGRADE_WARNING: OBJECT intTag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				intTag = _Label1_8.Tag
				
			ElseIf intKeyH = 3 Then 
				'UPGRADE_WARNING: OBJECT intTag の既定のプロパティへの参照は、既定のプロパティが設定されるまで解決できません。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				intTag = _Label1_11.Tag
			End If
		End If
		
		LabelOkikae = intTag
	End Function
	
	'---------------------------------------------------------------------
	' [機能]   : Form_Unload
	' [戻り値] :
	' [機能説明]  :
	' [備 考] :
	'---------------------------------------------------------------------
	'UPGRADE_WARNING: イベント frmDataType.[Unload] の UserControl に対する情報は失われる可能性があります。 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub frmDataType_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Runs in both modal and modeless mode. Clearing m_DataType makes any later Enter exit at
        ' its Nothing check.
        EndSubClass(Me)
		m_DataType = Nothing
    End Sub

    ''' <summary>
    ''' One handler serves all 13 labels and dispatches on the sender's Name rather than its Tag.
    ''' Each case writes its fixed kind into the m_DataType object, which is still the caller's own
    ''' clsDataType unless keyboard moves have replaced it, and then raises OnSetDataType.
    ''' </summary>
    Private Sub Label1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _Label1_12.Click, _Label1_11.Click, _Label1_10.Click, _Label1_9.Click, _Label1_8.Click, _Label1_7.Click, _Label1_6.Click, _Label1_5.Click, _Label1_4.Click, _Label1_3.Click, _Label1_2.Click, _Label1_1.Click, _Label1_0.Click
		
		' If m_DataType is Nothing, the assignment inside the matched case fails. Control then
		' jumps to AppError, and the Close below is skipped.
		On Error GoTo ErrorHandler
		
		Select Case eventSender.Name.ToString()
			
			Case "_Label1_0" '16Bit(Signed)
				'選択されたデータタイプを再設定
				m_DataType.DataType = DataTypeTextBox.easyAppKind.easySignedWord
				'データタイプの再設定を通知
				RaiseEvent OnSetDataType(m_DataType)
				
			Case "_Label1_1" '32Bit(Signed)
				'選択されたデータタイプを再設定
				m_DataType.DataType = DataTypeTextBox.easyAppKind.easySignedDWord
				'データタイプの再設定を通知
				RaiseEvent OnSetDataType(m_DataType)
				
			Case "_Label1_2" 'Bit(Decimal)
				'選択されたデータタイプを再設定
				m_DataType.DataType = DataTypeTextBox.easyAppKind.easyBit
				'データタイプの再設定を通知
				RaiseEvent OnSetDataType(m_DataType)
				
				
			Case "_Label1_3" '16Bit(Unsigned)
				'選択されたデータタイプを再設定
				m_DataType.DataType = DataTypeTextBox.easyAppKind.easyUnsignedWord
				'データタイプの再設定を通知
				RaiseEvent OnSetDataType(m_DataType)
				
			Case "_Label1_4" '32Bit(Unsigned)
				'選択されたデータタイプを再設定
				m_DataType.DataType = DataTypeTextBox.easyAppKind.easyUnsignedDWord
				'データタイプの再設定を通知
				RaiseEvent OnSetDataType(m_DataType)
				
			Case "_Label1_5" 'Floating
				'選択されたデータタイプを再設定
				m_DataType.DataType = DataTypeTextBox.easyAppKind.easyFloat
				'データタイプの再設定を通知
				RaiseEvent OnSetDataType(m_DataType)
				
				
			Case "_Label1_6" '16Bit(HEX)
				'選択されたデータタイプを再設定
				m_DataType.DataType = DataTypeTextBox.easyAppKind.easyHexWord
				'データタイプの再設定を通知
				RaiseEvent OnSetDataType(m_DataType)
				
			Case "_Label1_7" '32Bit(HEX)
				'選択されたデータタイプを再設定
				m_DataType.DataType = DataTypeTextBox.easyAppKind.easyHexDWord
				'データタイプの再設定を通知
				RaiseEvent OnSetDataType(m_DataType)
				
			Case "_Label1_8" 'Double
				'選択されたデータタイプを再設定
				m_DataType.DataType = DataTypeTextBox.easyAppKind.easyReal
				'データタイプの再設定を通知
				RaiseEvent OnSetDataType(m_DataType)
				
				
			Case "_Label1_9" '16Bit(BCD)
				'選択されたデータタイプを再設定
				m_DataType.DataType = DataTypeTextBox.easyAppKind.easyBCDWord
				'データタイプの再設定を通知
				RaiseEvent OnSetDataType(m_DataType)
				
			Case "_Label1_10" '32Bit(BCD)
				'選択されたデータタイプを再設定
				m_DataType.DataType = DataTypeTextBox.easyAppKind.easyBCDDWord
				'データタイプの再設定を通知
				RaiseEvent OnSetDataType(m_DataType)
				
			Case "_Label1_11" 'String
				'選択されたデータタイプを再設定
				m_DataType.DataType = DataTypeTextBox.easyAppKind.easyStr
				'データタイプの再設定を通知
				RaiseEvent OnSetDataType(m_DataType)
				
			' Cancel sends the type the dialog was opened with.
			Case "_Label1_12" 'CANCEL 
				'選択されたデータタイプを再設定
				m_DataType.DataType = m_OldDataType.DataType
				
				'データタイプの再設定を通知
				RaiseEvent OnSetDataType(m_DataType)
				
		End Select
		
		' Reached after every case, and also for a sender name that matches no case.
		Me.Close()
		
		
		Exit Sub
		
ErrorHandler: 
		'UPGRADE_WARNING: オブジェクト Me.Name を解決できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
		AppError(DF_FncName, "Label1_Click", Err.Number, Err.Description, Err.Source) ' 共通エラー処理
	End Sub
	
	'---------------------------------------------------------------------
	' [機能]   : DataType - Property
	' [戻り値] :
	'                  データタイプ
	' [機能説明] :
	'                  設定されたデータタイプをダイアログのラベルで反転する
	' [備 考] :
	'---------------------------------------------------------------------
	Public Property DataType() As clsDataType
		Get
			' Returns the current object, which is Nothing once the form has closed.
			DataType = m_DataType
		End Get
		Set(ByVal Value As clsDataType)
			
			
			' Only paints the matching label and moves the cursor. It does not clear other
			' highlights, so callers run InitLabel first. A Nothing Value is stored before reading
			' its datatype fails into AppError.
			On Error GoTo ErrorHandler
			
			m_DataType = Value
			' Each kind maps to the label and cell that LabelOkikae reads back. For example,
			' easyFloat paints _Label1_5 and sets column 2, row 1, and cell (2, 1) returns
			' _Label1_5's Tag.
			Select Case Value.datatype
				Case DataTypeTextBox.easyAppKind.easyBit
                    Me._Label1_2.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					m_keyV = 2
					m_keyH = 0
				Case DataTypeTextBox.easyAppKind.easySignedWord
                    Me._Label1_0.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					m_keyV = 0
					m_keyH = 0
				Case DataTypeTextBox.easyAppKind.easyUnsignedWord
                    Me._Label1_3.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					m_keyV = 0
					m_keyH = 1
				Case DataTypeTextBox.easyAppKind.easyHexWord
                    Me._Label1_6.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					m_keyV = 0
					m_keyH = 2
				Case DataTypeTextBox.easyAppKind.easyBCDWord
                    Me._Label1_9.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					m_keyV = 0
					m_keyH = 3
				Case DataTypeTextBox.easyAppKind.easySignedDWord
                    Me._Label1_1.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					m_keyV = 1
					m_keyH = 0
				Case DataTypeTextBox.easyAppKind.easyUnsignedDWord
                    Me._Label1_4.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					m_keyV = 1
					m_keyH = 1
				Case DataTypeTextBox.easyAppKind.easyHexDWord
                    Me._Label1_7.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					m_keyV = 1
					m_keyH = 2
				Case DataTypeTextBox.easyAppKind.easyBCDDWord
                    Me._Label1_10.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					m_keyV = 1
					m_keyH = 3
				Case DataTypeTextBox.easyAppKind.easyFloat
                    Me._Label1_5.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					m_keyV = 2
					m_keyH = 1
				Case DataTypeTextBox.easyAppKind.easyReal
                    Me._Label1_8.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					m_keyV = 2
					m_keyH = 2
				Case DataTypeTextBox.easyAppKind.easyStr
                    Me._Label1_11.backcolor = System.Drawing.ColorTranslator.FromOle(DF_SELECTBGCOLOR)
					m_keyV = 2
					m_keyH = 3
				Case Else
					' An unknown kind clears every highlight and sets the cursor to (-1, -1), the
					' state KeyDown treats as nothing selected.
					Call InitLabel()
					m_keyV = - 1
					m_keyH = - 1
			End Select
			
			Exit Property
			
ErrorHandler: 
            'UPGRADE_WARNING: オブジェクト Me.Name を解決できません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
            AppError(DF_FncName, "DataType", Err.Number, Err.Description, Err.Source) ' 共通エラー処理
		End Set
	End Property
	
End Class
