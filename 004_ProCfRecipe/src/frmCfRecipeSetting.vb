' Lets the user assign recipes from a database recipe index to a chosen node, each with a CSV file
' number, and saves that assignment. On load it creates the DB access object, sets captions, fills
' the index list, fills the write list from saved parameters, and then removes from the index list
' every recipe already in the write list. Add and Delete move rows between the two lists, so a
' recipe appears in only one of them. Write rows whose recipe is missing from the index are drawn
' in red and are left out of saving, file-number collection and the return trip to the index. Each
' database step first copies the caller-supplied connection settings into m_cDBAccess; OK saves
' the non-red rows, sets SheetResult and closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class frmCfRecipeSetting
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Shared default instance returned by DefInstance; the constructor fills it only while
	''' DefInstance is building the form or when this form type is the entry point's declaring type.
	''' </summary>
	Private Shared m_vb6FormDefInstance As frmCfRecipeSetting
	''' <summary>
	''' True only for the duration of the constructor call inside DefInstance, telling the
	''' constructor to register itself as the default instance.
	''' </summary>
	Private Shared m_InitializingDefInstance As Boolean
	
	''' <summary>
	''' Resource string IDs read through VB6.LoadResString in FormInitialize.
	''' </summary>
	Const FORM_CAPTION As Short = 105
	Const RECIPE_LIST_CAPTION As Short = 106
	Const WRITE_RECIPE_SETTING_CAPTION As Short = 107
	Const LV_CONDITIONAL_NAME_CAPTION As Short = 108
	Const LV_RECIPE_NUMBER_CAPTION As Short = 109
	Const LV_CSVFILE_NUMBER_CAPTION As Short = 110
	Const CMD_ADD_CAPTION As Short = 111
	Const CMD_DEL_CAPTION As Short = 112
	Const CMD_RECIPE_DISP_CAPTION As Short = 113
	Const CMD_CHG_RECIPE_NUMBER_CAPTION As Short = 114
	Const CMD_BACK_CAPTION As Short = 115
	Const CMD_OK_CAPTION As Short = 116
	Const CMD_CANCEL_CAPTION As Short = 117
	Const CMB_SEND_NODE_CAPTION As Short = 118
	
	''' <summary>
	''' Resource ID of the caption shown for saved write rows whose recipe number is not in the
	''' recipe index.
	''' </summary>
	Const NODATA_STRING As Short = 191
	
	Const constCfRecipeTable As String = "R_RecipeIndex"
	''' <summary>
	''' Always assigned as DBTableName in SetDBAccessProperty.
	''' </summary>
	Const constCfRecipeParamTable As String = "A_CfRecipeDownload"
	Const constCFRecipeDataTable As String = "R_Recipe_"
	
	''' <summary>
	''' Markers CheckRecipeData expects at positions 0, 2, 4 and 6 of the loaded recipe text array.
	''' </summary>
	Const DF_RECIPEDISP_HEADER1 As String = ":DATE"
	Const DF_RECIPEDISP_HEADER2 As String = ":GROUP No."
	Const DF_RECIPEDISP_HEADER3 As String = ":GROUP NAME"
	Const DF_RECIPEDISP_HEADER4 As String = "ITEM NAME"
	
	''' <summary>
	''' Connection settings set through the public properties and copied into m_cDBAccess before
	''' each database step.
	''' </summary>
	Private m_strSQLServerName As String
	Private m_bAttestation As Boolean
	Private m_strUserName As String
	Private m_strPassword As String
	Private m_strDatabaseName As String
	Private m_lngConnectionTime As Integer
	Private m_intRetryCount As Short
	Private m_strActionID As String
	''' <summary>
	''' False after Cancel, true only after a successful save in cmdOK_Click.
	''' </summary>
	Private m_bSheetResult As Boolean
	Private m_lngSQLTimeout As Integer
	
	''' <summary>
	''' Created in the Load handler; SetDBAccessProperty dereferences it, so no database step works
	''' before Load runs.
	''' </summary>
	Private m_cDBAccess As clsDBAccessCfRecipe
	
	''' <summary>
	''' Saved node settings from LoadParameter, used from index 1; an upper bound of 0 means nothing
	''' was saved.
	''' </summary>
	Private m_CfRecipeDB() As clsNodeManagement
	''' <summary>
	''' Recipe index rows from GetRecipeIndexTable, used from index 1; LoadCfRecipeParam looks up
	''' conditional names here by recipe number.
	''' </summary>
	Private RecipeList() As modRecipeDownload.tpRecipeList
	''' <summary>
	''' List view that last received focus; ShowRecipeDisp checks its selection first and may be
	''' Nothing before either list is entered.
	''' </summary>
	Private m_lvActiveListView As AxMSComctlLib.AxListView
	
	Public Sub New()
		MyBase.New()
		' Only the first instance can become the default; later constructions leave the stored
		' instance alone.
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				' A failure while reading the entry point is swallowed so the form is still
				' constructed.
				Try
					'スタートアップ フォームについては、最初に作成されたインスタンスが既定インスタンスになります。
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
	''' Creates a fresh form when none is stored or the stored one is disposed, raising the flag so
	''' the constructor stores itself.
	''' </summary>
	Public Shared Property DefInstance() As frmCfRecipeSetting
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New frmCfRecipeSetting()
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As frmCfRecipeSetting)
			m_vb6FormDefInstance = Value
		End Set
	End Property
	
	''' <summary>
	''' Moves the selected index row into the write list after checking the recipe's content and
	''' asking for a CSV file number.
	''' </summary>
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		On Error GoTo ErrorHandler
		
		Dim lvSelectIndex As Integer
		Dim lvInsertIndex As Integer
		Dim ConditionalName(0) As String
		Dim RecipeNumber As Integer
		
		Dim lRecipeNumber As Integer
		Dim lCsvFileNumber As Integer
		Dim RecipeCount As Integer
		Dim RecipeData(0) As String
		Dim lContinue As Integer
		Dim ErrorNumber As Integer
		Dim SetErrorMessage(0) As String
		
		lvSelectIndex = GetSelectIndex_ListView(lvRecipeList)
		
		If lvSelectIndex = -1 Then
			Call MsgBox(GetProEasyMessage(-1062205925, SetErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
			Exit Sub
		End If
		
		' Column 2 of the index list holds the recipe number.
		RecipeNumber = lvRecipeList.ListItems.Item(lvSelectIndex).SubItems(1)
		' The recipe text is loaded only to validate it with CheckRecipeData before the row is
		' accepted.
		lContinue = LoadRecipeDisp(RecipeNumber, RecipeCount, RecipeData)
		
		If lContinue <> 0 Then
			Call GetLastError(ErrorNumber, SetErrorMessage)
			Call MsgBox(GetProEasyMessage(ErrorNumber, SetErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
			Exit Sub
		End If
		
		If CheckRecipeData(RecipeData, RecipeCount) = False Then
			Call GetLastError(ErrorNumber, SetErrorMessage)
			Call MsgBox(GetProEasyMessage(ErrorNumber, SetErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
			Exit Sub
		End If
		
		' -1 is passed both to SetFileNumber as "no current file number" and to SetListView as
		' "insert a new row".
		RecipeNumber = -1
		lCsvFileNumber = SetFileNumber(RecipeNumber)
		
		' -1 means the number dialog was cancelled; both lists stay unchanged.
		If lCsvFileNumber = -1 Then
			Exit Sub
		End If
		
		Call SetListView(lvCfWriteRecipe, RecipeNumber, lvRecipeList.ListItems.Item(lvSelectIndex).Text, lvRecipeList.ListItems.Item(lvSelectIndex).SubItems(1), lCsvFileNumber)
		' The index row is removed only after the write row exists, keeping the recipe in one list
		' at a time.
		Call DelListItem(lvRecipeList, lvSelectIndex)
		
		Exit Sub
		
ErrorHandler: 
		Dim ErrorMessage(0) As String
		ErrorMessage(0) = Err.Description
		Call MsgBox(GetProEasyMessage(-1062205951, ErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' delIndex is the 1-based ListItems index as returned by GetSelectIndex_ListView.
	''' </summary>
	Private Sub DelListItem(ByRef lvListView As AxMSComctlLib.AxListView, ByRef delIndex As Integer)
		
		lvListView.ListItems.Remove(delIndex)
		
	End Sub
	
	''' <summary>
	''' LvChgIndex -1 adds a new row at its sorted position with name, recipe number and optional
	''' file number; any other value updates only the colour and file number of that row, ignoring
	''' sConditionalName and lRecipeNumber. File numbers are formatted "0000#", so 12 becomes
	''' "00012"; lCsvNumber -1 leaves column 3 as it is.
	''' </summary>
	Private Sub SetListView(ByRef lvListView As AxMSComctlLib.AxListView, ByRef LvChgIndex As Integer, ByRef sConditionalName As String, ByRef lRecipeNumber As Integer, Optional ByRef lCsvNumber As Integer = - 1, Optional ByRef lvForeColor As System.Drawing.Color = Nothing)
		
		Dim cList As MSComctlLib.ListItem
		Dim lListIndex As Integer
		
		If IsNothing(lvForeColor) Then
			lvForeColor = System.Drawing.Color.Black
		End If
		
		If LvChgIndex = -1 Then
			
			' Inserting at this position keeps rows in ascending recipe-number order.
			lListIndex = CkeckInsertPosition(lvListView, lRecipeNumber)
			cList = lvListView.ListItems.Add(lListIndex, , , , )
			
			cList.ForeColor = ColorTranslator.ToOle(lvForeColor)
			
			cList.Text = sConditionalName
			cList.SubItems(1) = lRecipeNumber
			If lCsvNumber <> -1 Then
				cList.SubItems(2) = VB6.Format(lCsvNumber, "0000#")
			End If
			
			cList = Nothing
			
		Else
			
			cList = lvListView.ListItems.Item(LvChgIndex)
			
			cList.ForeColor = ColorTranslator.ToOle(lvForeColor)
			
			If lCsvNumber <> -1 Then
				cList.SubItems(2) = VB6.Format(lCsvNumber, "0000#")
			End If
			
			cList = Nothing
			
		End If
		
	End Sub
	
	''' <summary>
	''' Returns the 1-based index of the first row whose recipe number is greater than
	''' lRecipeNumber, or Count + 1 to append. With rows 3, 7, 9, inserting 5 returns 2 and
	''' inserting 10 returns 4.
	''' </summary>
	Private Function CkeckInsertPosition(ByRef lvListView As AxMSComctlLib.AxListView, ByRef lRecipeNumber As Integer) As Object
		
		Dim i As Integer
		
		CkeckInsertPosition = -1
		
		For i = 1 To lvListView.ListItems.Count
			' With Option Strict Off the subitem text is converted and compared numerically with
			' the integer.
			If lvListView.ListItems.Item(i).SubItems(1) > lRecipeNumber Then
				CkeckInsertPosition = lvListView.ListItems.Item(i).Index
				Exit For
			End If
		Next 
		
		If CkeckInsertPosition = -1 Then
			CkeckInsertPosition = lvListView.ListItems.Count + 1
		End If
		
	End Function
	
	''' <summary>
	''' Shows the modal file-number dialog seeded with the current number and the numbers already
	''' used in the write list; returns the chosen number on OK, otherwise -1.
	''' </summary>
	Private Function SetFileNumber(ByRef lFileNumber As Integer) As Integer
		
		Dim fConditionSetting As New frmFileNumberSetting
		
		SetFileNumber = -1
		
		fConditionSetting.CsvFileNumber = lFileNumber
		fConditionSetting.FileNumbers = VB6.CopyArray(GetLvFileNumbers)
		VB6.ShowForm(fConditionSetting, VB6.FormShowConstants.Modal, Me)
		If fConditionSetting.OKButtonStatus = True Then
			SetFileNumber = fConditionSetting.CsvFileNumber
		End If
		
		fConditionSetting = Nothing
		
	End Function
	
	''' <summary>
	''' Collects the file numbers of non-red write rows into an array filled from index 1, leaving
	''' element 0 at 0. Rows "00001", "00003" (red) and "00005" give {0, 1, 5}. Any error, such as
	''' an empty file-number column that cannot convert to Integer, yields a one-element array
	''' instead.
	''' </summary>
	Private Function GetLvFileNumbers() As Integer()
		
		On Error GoTo ErrorHandler
		
		Dim i As Integer
		Dim intArrayIndex As Integer
		Dim Numbers() As Integer
		Dim b As Byte
		
		Dim blfSetFlg As Boolean
		
		intArrayIndex = 0
		
		ReDim Numbers(intArrayIndex)
		
		For i = 1 To lvCfWriteRecipe.ListItems.Count
			If ColorTranslator.FromOle(Convert.ToInt32(lvCfWriteRecipe.ListItems.Item(i).ForeColor)).Equals(System.Drawing.Color.Red) = False Then
				intArrayIndex = intArrayIndex + 1
				
				ReDim Preserve Numbers(intArrayIndex)
				Numbers(intArrayIndex) = lvCfWriteRecipe.ListItems.Item(i).SubItems(2)
			End If
		Next 
		
		GetLvFileNumbers = VB6.CopyArray(Numbers)
		
		Exit Function
		
ErrorHandler: 
		
		ReDim Numbers(0)
		GetLvFileNumbers = VB6.CopyArray(Numbers)
		
	End Function
	
	''' <summary>
	''' Marks the sheet as not accepted and closes without saving.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		SheetResult = False
		Me.Close()
		
	End Sub
	
	''' <summary>
	''' Asks for a new file number for the selected write row; a non-numeric current value is passed
	''' to the dialog as -1.
	''' </summary>
	Private Sub cmdChgCSVFileNumber_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChgCSVFileNumber.Click
		
		On Error GoTo ErrorHandler
		
		Dim lvSelectIndex As Integer
		Dim CsvFileNumber As Integer
		Dim sFileNumber As String
		Dim ErrorMessage(0) As String
		
		lvSelectIndex = GetSelectIndex_ListView(lvCfWriteRecipe)
		
		If lvSelectIndex = -1 Then
			Call MsgBox(GetProEasyMessage(-1062205924, ErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
			Exit Sub
		End If
		
		sFileNumber = lvCfWriteRecipe.ListItems.Item(lvSelectIndex).SubItems(2)
		
		If IsNumeric(sFileNumber) Then
			CsvFileNumber = CInt(sFileNumber)
			CsvFileNumber = SetFileNumber(CsvFileNumber)
			
		Else
			CsvFileNumber = -1
			CsvFileNumber = SetFileNumber(CsvFileNumber)
			
		End If
		
		If CsvFileNumber = -1 Then
			Exit Sub
		End If
		
		' Updates the existing row; the colour argument is left at its default, so a red row is
		' repainted non-red and from then on counts as a normal row.
		Call SetListView(lvCfWriteRecipe, lvSelectIndex, "", 0, CsvFileNumber)
		
		Exit Sub
		
ErrorHandler: 
		Dim ErrorMessageBuffer(0) As String
		ErrorMessageBuffer(0) = Err.Description
		Call MsgBox(GetProEasyMessage(-1062205951, ErrorMessageBuffer), MsgBoxStyle.Exclamation, Me.Text)
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Returns the 1-based index of the first selected row, or -1 when nothing is selected or the
	''' list view is Nothing.
	''' </summary>
	Private Function GetSelectIndex_ListView(ByRef lvListView As AxMSComctlLib.AxListView) As Integer
		
		Dim i As Integer
		
		GetSelectIndex_ListView = -1
		If lvListView Is Nothing Then
			Exit Function
		End If
		
		' 選択されたインデックスを取得
		For i = 1 To lvListView.ListItems.Count
			If lvListView.ListItems.Item(i).Selected = True Then
				GetSelectIndex_ListView = lvListView.ListItems.Item(i).Index
				Exit For
			End If
		Next 
		
	End Function
	
	''' <summary>
	''' Removes the selected write row; a non-red row goes back into the index list at its sorted
	''' position without a file number, while a red row is simply dropped.
	''' </summary>
	Private Sub cmdDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDel.Click
		
		On Error GoTo L_ERROR_ROW_CMM
		
		Dim lvSelectIndex As Integer
		Dim ErrorMessage(0) As String
		Dim BackColor As System.Drawing.Color
		
		lvSelectIndex = GetSelectIndex_ListView(lvCfWriteRecipe)
		
		If lvSelectIndex = -1 Then
			Call MsgBox(GetProEasyMessage(-1062205923, ErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
			Exit Sub
		End If
		
		' The row's text colour; red marks a recipe missing from the index.
		BackColor = ColorTranslator.FromOle(Convert.ToInt32(lvCfWriteRecipe.ListItems.Item(lvSelectIndex).ForeColor))
		
		If BackColor.Equals(System.Drawing.Color.Red) = False Then
			Call SetListView(lvRecipeList, -1, lvCfWriteRecipe.ListItems.Item(lvSelectIndex).Text, lvCfWriteRecipe.ListItems.Item(lvSelectIndex).SubItems(1))
		End If
		
		Call DelListItem(lvCfWriteRecipe, lvSelectIndex)
		
		Exit Sub
		
		
L_ERROR_ROW_CMM: 
		
		Dim ErrorMessageBuffer2(0) As String
		ErrorMessageBuffer2(0) = Err.Description
		Call MsgBox(GetProEasyMessage(-1062205951, ErrorMessageBuffer2), MsgBoxStyle.Exclamation, Me.Text)
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Validates the node, builds the settings from the non-red write rows, saves them and closes
	''' with SheetResult true. The database is closed on success, on save failure and in the error
	''' handler; on any failure the form stays open.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		On Error GoTo ErrorHandler
		
		Dim lErrorCode As Integer
		Dim ErrorMessage(0) As String
		Dim lRecipeNumber() As Integer
		Dim m_NodeSetting() As clsNodeManagement
		
		If CheckInputData() <> 0 Then
			Exit Sub
		End If
		
		Call SetDBAccessProperty()
		
		m_NodeSetting = VB6.CopyArray(GetParameterFromForm)
		
		If m_cDBAccess.DbOpen = 0 Then
			If m_cDBAccess.SaveParameter(m_NodeSetting) <> 0 Then
				Call GetLastError(lErrorCode, ErrorMessage)
				Call MsgBox(GetProEasyMessage(lErrorCode, ErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
				m_cDBAccess.DbClose()
				Exit Sub
			Else
				m_cDBAccess.DbClose()
			End If
		Else
			Call GetLastError(lErrorCode, ErrorMessage)
			Call MsgBox(GetProEasyMessage(lErrorCode, ErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
			Exit Sub
		End If
		
		SheetResult = True
		Me.Close()
		
		Exit Sub
		
ErrorHandler: 
		Dim ErrorMessageBuffer(0) As String
		ErrorMessageBuffer(0) = Err.Description
		Call MsgBox(GetProEasyMessage(-1062205951, ErrorMessageBuffer), MsgBoxStyle.Exclamation, Me.Text)
		If Not m_cDBAccess Is Nothing Then
			m_cDBAccess.DbClose()
		End If
		Exit Sub
		
	End Sub
	
	''' <summary>
	''' Builds one clsNodeManagement per non-red write row, stored from index 1 with slot 0 left
	''' Nothing; every entry gets the node name from lblNode. An error returns a one-element array,
	''' the same shape as an empty write list.
	''' </summary>
	Private Function GetParameterFromForm() As clsNodeManagement()
		
		On Error GoTo ErrorHandler
		
		Dim i As Integer
		Dim intIndex As Integer
		Dim NodeSetting() As clsNodeManagement
		Dim BackColor As System.Drawing.Color
		
		ReDim NodeSetting(0)
		
		intIndex = 0
		
		For i = 1 To lvCfWriteRecipe.ListItems.Count
			If ColorTranslator.FromOle(Convert.ToInt32(lvCfWriteRecipe.ListItems.Item(i).ForeColor)).Equals(System.Drawing.Color.Red) = False Then
				intIndex = intIndex + 1
				ReDim Preserve NodeSetting(intIndex)
				
				NodeSetting(intIndex) = New clsNodeManagement
				NodeSetting(intIndex).NodeName = lblNode.Text
				NodeSetting(intIndex).RecipeNumber = lvCfWriteRecipe.ListItems.Item(i).SubItems(1)
				NodeSetting(intIndex).CsvFileNumber = lvCfWriteRecipe.ListItems.Item(i).SubItems(2)
				
			End If
		Next 
		
		
		GetParameterFromForm = VB6.CopyArray(NodeSetting)
		
		Exit Function
		
ErrorHandler: 
		
		ReDim NodeSetting(0)
		GetParameterFromForm = VB6.CopyArray(NodeSetting)
		
	End Function
	
	''' <summary>
	''' Returns 0 when a node name is set; otherwise shows a message and returns -1.
	''' </summary>
	Private Function CheckInputData() As Integer
		
		' **** 初期化
		CheckInputData = -1
		
		Dim MessageBuffer(0) As String
		
		' **** 参加局の未入力チェック
		If String.IsNullOrEmpty(lblNode.Text) = True Then
			Call MsgBox(GetProEasyMessage(-1062205922, MessageBuffer), MsgBoxStyle.Exclamation, Text)
			Exit Function
		End If
		
		CheckInputData = 0
		
	End Function
	
	''' <summary>
	''' Wraps ShowRecipeDisp so any runtime error there is reported as a message box.
	''' </summary>
	Private Sub cmdRecipeDisp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRecipeDisp.Click
		
		On Error GoTo ErrorHandler
		
		' **** レシピ詳細表示
		Dim lMsgSeverity As Integer
		Dim lMsgStatus As Integer
		Dim intStringCount As Integer
		Dim strGridData() As String
		Dim lErrorcode As Integer
		Dim strErrorMessage() As String
		
		ShowRecipeDisp()
		
		Exit Sub
ErrorHandler: 
		ReDim strErrorMessage(0)
		strErrorMessage(0) = Err.Description
		Call MsgBox(GetProEasyMessage(-1062205951, strErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
		
	End Sub
	
	''' <summary>
	''' Finds a selection by checking the focused list view first, then the index list, then the
	''' write list, and makes the list where it is found the active one. The selected recipe is
	''' loaded, validated and shown in a modal frmRecipeDisp; without a selection a message is
	''' shown.
	''' </summary>
	Private Sub ShowRecipeDisp()
		' **** レシピの表示
		
		Dim lvSelectIndex As Integer
		Dim lRecipeNumber As Integer
		Dim lContinue As Integer
		Dim strGridData(0) As String
		Dim intStringCount As Integer
		Dim lErrorCode As Integer
		Dim strErrorMessage(0) As String
		Dim fRecipeDisp As frmRecipeDisp
		
		' 選択中リストビューのインデックスを取得
		lvSelectIndex = GetSelectIndex_ListView(m_lvActiveListView)
		If lvSelectIndex = -1 Then
			' 選択されたインデックスを取得
			lvSelectIndex = GetSelectIndex_ListView(lvRecipeList)
			If lvSelectIndex <> -1 Then
				m_lvActiveListView = lvRecipeList
			Else
				lvSelectIndex = GetSelectIndex_ListView(lvCfWriteRecipe)
				If lvSelectIndex <> -1 Then
					m_lvActiveListView = lvCfWriteRecipe
				End If
			End If
		End If
		
		If lvSelectIndex <> -1 Then
			fRecipeDisp = New frmRecipeDisp
			lRecipeNumber = m_lvActiveListView.ListItems.Item(lvSelectIndex).SubItems(1)
			lContinue = LoadRecipeDisp(lRecipeNumber, intStringCount, strGridData)
			If lContinue <> 0 Then
				Call GetLastError(lErrorCode, strErrorMessage)
				Call MsgBox(GetProEasyMessage(lErrorCode, strErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
			Else
				If CheckRecipeData(strGridData, intStringCount) = True Then
					fRecipeDisp.GridData = strGridData
					' The display receives four fewer entries than were loaded, the same number as
					' the header markers checked in CheckRecipeData; 10 loaded gives 6.
					intStringCount = intStringCount - 4
					fRecipeDisp.GridDataCount = intStringCount
					fRecipeDisp.ConditionalName = m_lvActiveListView.ListItems.Item(lvSelectIndex).Text
					VB6.ShowForm(fRecipeDisp, VB6.FormShowConstants.Modal, Me)
				Else
					Call GetLastError(lErrorCode, strErrorMessage)
					Call MsgBox(GetProEasyMessage(lErrorCode, strErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
				End If
			End If
			fRecipeDisp = Nothing
		Else
			Call MsgBox(GetProEasyMessage(-1062205919, strErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
		End If
		
	End Sub
	
	''' <summary>
	''' Returns True only when the data has more than three entries and the four header markers sit
	''' at positions 0, 2, 4 and 6; otherwise records error -1062205928 through SetError for the
	''' caller to read with GetLastError.
	''' </summary>
	Private Function CheckRecipeData(ByRef RecipeData() As String, ByRef RecipeCount As Integer) As Boolean
		
		Dim intErrorNo As Integer
		Dim strErrorMessage As String
		
		CheckRecipeData = False
		
		If RecipeCount <= 3 Then
			intErrorNo = -1062205928
			strErrorMessage = ""
			SetError(intErrorNo, strErrorMessage)
			Exit Function
		End If
		
		If (RecipeData(0) <> DF_RECIPEDISP_HEADER1) Or (RecipeData(2) <> DF_RECIPEDISP_HEADER2) Or (RecipeData(4) <> DF_RECIPEDISP_HEADER3) Or (RecipeData(6) <> DF_RECIPEDISP_HEADER4) Then
			intErrorNo = -1062205928
			strErrorMessage = ""
			SetError(intErrorNo, strErrorMessage)
		Else
			CheckRecipeData = True
		End If
		
	End Function
	
	''' <summary>
	''' Returns 0 on success. Outputs are reset first, so on any failure the caller sees a count of
	''' 0 and a one-element array.
	''' </summary>
	Private Function LoadRecipeDisp(ByRef RecipeNumber As Integer, ByRef RecipeCount As Integer, ByRef RecipeData() As String) As Integer
		
		LoadRecipeDisp = -1
		RecipeCount = 0
		ReDim RecipeData(0)
		
		Call SetDBAccessProperty()
		
		If m_cDBAccess.GetTable(RecipeNumber) = False Then
			Exit Function
		End If
		
		If GetRecipeDisp(RecipeNumber, RecipeCount, RecipeData) <> 0 Then
			ReDim RecipeData(0)
			RecipeCount = 0
			Exit Function
		End If
		
		LoadRecipeDisp = 0
		
	End Function
	
	''' <summary>
	''' Opens the database, reads the recipe text through GetRecipeTableString, and closes again. A
	''' read that returns zero entries records error -1062205929 and returns -1. An open failure
	''' returns -1 without closing. The error handler closes the connection and re-raises the same
	''' error number so the caller's handler reports it.
	''' </summary>
	Private Function GetRecipeDisp(ByRef RecipeNumber As Integer, ByRef RecipeCount As Integer, ByRef RecipeData() As String) As Integer
		
		On Error GoTo ErrorHandler
		
		GetRecipeDisp = 0
		
		RecipeCount = 0
		If m_cDBAccess.DbOpen = 0 Then
			If GetRecipeTableString(RecipeNumber, RecipeData, RecipeCount, m_lngSQLTimeout, m_cDBAccess.modDbAccess) <> 0 Then
				RecipeCount = 0
				GetRecipeDisp = -1
			Else
				If RecipeCount = 0 Then
					Call SetError(-1062205929, "")
					GetRecipeDisp = -1
				End If
			End If
			m_cDBAccess.DbClose()
		Else
			GetRecipeDisp = -1
			Exit Function
		End If
		
		Exit Function
		
ErrorHandler: 
		Dim ErrorNumber As Object
		ErrorNumber = Err.Number
		If Not m_cDBAccess Is Nothing Then
			m_cDBAccess.DbClose()
		End If
		Err.Clear()
		Err.Raise(ErrorNumber)
		
	End Function
	
	''' <summary>
	''' Lets the user pick the destination node through the node dialog.
	''' </summary>
	Private Sub cmdSelectNode_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSelectNode.Click
		
		On Error GoTo ErrorHandler
		
		Call SetNodeName(lblNode)
		
		Exit Sub
		
ErrorHandler: 
		Dim ErrorMessage(0) As String
		ErrorMessage(0) = Err.Description
		Call MsgBox(GetProEasyMessage(-1062205951, ErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
		
	End Sub
	
	''' <summary>
	''' Seeds the modal node dialog with the current label text; the label passed in changes only
	''' when the dialog ends with OK.
	''' </summary>
	Private Sub SetNodeName(ByRef lbl As System.Windows.Forms.Label)
		
		Dim fNodeSetting As New frmNodeSetting
		
		With fNodeSetting
			If Not IsNothing(lblNode.Text) Then
				.NodeName = lblNode.Text
			End If
		End With
		
		VB6.ShowForm(fNodeSetting, VB6.FormShowConstants.Modal, Me)
		If fNodeSetting.OKButtonStatus = True Then
			lbl.Text = fNodeSetting.NodeName
		End If
		fNodeSetting = Nothing
		
	End Sub
	
	''' <summary>
	''' Order matters: m_cDBAccess must exist before any loader runs, LoadRecipeIndex must fill
	''' RecipeList before LoadCfRecipeParam looks names up in it, and DelRecipeList needs both lists
	''' filled. Errors re-raised by the loaders end up in this handler.
	''' </summary>
	Private Sub frmCfRecipeSetting_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		On Error GoTo ErrorHandler
		
		m_cDBAccess = New clsDBAccessCfRecipe
		
		Call FormInitialize()
		Call LoadRecipeIndex()
		Call LoadCfRecipeParam()
		Call DelRecipeList()
		
		Exit Sub
		
ErrorHandler: 
		Dim ErrorMessage(0) As String
		ErrorMessage(0) = Err.Description
		Call MsgBox(GetProEasyMessage(-1062205951, ErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
		
	End Sub
	
	''' <summary>
	''' Sets the form, label, column header and button captions from resource strings.
	''' </summary>
	Private Sub FormInitialize()
		
		Me.Text = VB6.LoadResString(FORM_CAPTION)
		lblRecipeList.Text = VB6.LoadResString(RECIPE_LIST_CAPTION)
		lblWriteCfRecipe.Text = VB6.LoadResString(WRITE_RECIPE_SETTING_CAPTION)
		lvRecipeList.ColumnHeaders.Item(1).Text = VB6.LoadResString(LV_CONDITIONAL_NAME_CAPTION)
		lvRecipeList.ColumnHeaders.Item(2).Text = VB6.LoadResString(LV_RECIPE_NUMBER_CAPTION)
		lvCfWriteRecipe.ColumnHeaders.Item(1).Text = VB6.LoadResString(LV_CONDITIONAL_NAME_CAPTION)
		lvCfWriteRecipe.ColumnHeaders.Item(2).Text = VB6.LoadResString(LV_RECIPE_NUMBER_CAPTION)
		lvCfWriteRecipe.ColumnHeaders.Item(3).Text = VB6.LoadResString(LV_CSVFILE_NUMBER_CAPTION)
		cmdAdd.Text = VB6.LoadResString(CMD_ADD_CAPTION)
		cmdDel.Text = VB6.LoadResString(CMD_DEL_CAPTION)
		cmdRecipeDisp.Text = VB6.LoadResString(CMD_RECIPE_DISP_CAPTION)
		cmdChgCSVFileNumber.Text = VB6.LoadResString(CMD_CHG_RECIPE_NUMBER_CAPTION)
		cmdOK.Text = VB6.LoadResString(CMD_OK_CAPTION)
		cmdCancel.Text = VB6.LoadResString(CMD_CANCEL_CAPTION)
		lblSendNode.Text = VB6.LoadResString(CMB_SEND_NODE_CAPTION)
		
	End Sub
	
	''' <summary>
	''' For each non-red write row, removes the first index row with the same recipe number, so a
	''' recipe is not offered for adding twice.
	''' </summary>
	Private Sub DelRecipeList()
		
		Dim i As Integer
		Dim j As Integer
		
		For i = 1 To lvCfWriteRecipe.ListItems.Count
			If ColorTranslator.FromOle(Convert.ToInt32(lvCfWriteRecipe.ListItems.Item(i).ForeColor)).Equals(System.Drawing.Color.Red) = False Then
				For j = 1 To lvRecipeList.ListItems.Count
					If lvCfWriteRecipe.ListItems.Item(i).SubItems(1) = lvRecipeList.ListItems.Item(j).SubItems(1) Then
						lvRecipeList.ListItems.Remove(j)
						Exit For
					End If
				Next 
			End If
		Next 
		
	End Sub
	
	''' <summary>
	''' Clears and refills the write list from the saved parameters. Saved entries whose recipe
	''' number is found in RecipeList use its conditional name; the rest are shown in red with the
	''' no-data caption. The node label ends up holding the node name of the last saved entry.
	''' </summary>
	Private Sub LoadCfRecipeParam()
		
		Dim lErrorCode As Integer
		Dim i As Integer
		Dim j As Integer
		Dim b As Boolean
		Dim ErrorMessage(0) As String
		
		On Error GoTo ErrorHandler
		
		Erase m_CfRecipeDB
		
		lvCfWriteRecipe.ListItems.Clear()
		
		If m_cDBAccess Is Nothing Then
			Exit Sub
		Else
			
			Call SetDBAccessProperty()
			
			If m_cDBAccess.DbOpen = 0 Then
				If m_cDBAccess.LoadParameter(m_CfRecipeDB) <> 0 Then
					Call GetLastError(lErrorCode, ErrorMessage)
					Call MsgBox(GetProEasyMessage(lErrorCode, ErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
				End If
				m_cDBAccess.DbClose()
			Else
				Call GetLastError(lErrorCode, ErrorMessage)
				Call MsgBox(GetProEasyMessage(lErrorCode, ErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
			End If
			
			' An upper bound of 0 means no saved entries beyond the unused slot 0.
			If UBound(m_CfRecipeDB) = 0 Then
				Exit Sub
			End If
			
			For i = 1 To UBound(m_CfRecipeDB)
				b = False
				
				lblNode.Text = m_CfRecipeDB(i).NodeName
				For j = 1 To UBound(RecipeList)
					If m_CfRecipeDB(i).RecipeNumber = RecipeList(j).lRecipeNumber Then
						Call SetListView(lvCfWriteRecipe, -1, RecipeList(j).sConditionalName, m_CfRecipeDB(i).RecipeNumber, m_CfRecipeDB(i).CsvFileNumber)
						b = True
						Exit For
					End If
				Next 
				
				If b = False Then
					Call SetListView(lvCfWriteRecipe, -1, VB6.LoadResString(NODATA_STRING), m_CfRecipeDB(i).RecipeNumber, m_CfRecipeDB(i).CsvFileNumber, System.Drawing.Color.Red)
				End If
				
			Next 
		End If
		
		Exit Sub
		
' Closes the connection and re-raises the error so the Load handler reports it.
ErrorHandler: 
		Dim ErrorNumber As Object
		ErrorNumber = Err.Number
		If Not m_cDBAccess Is Nothing Then
			m_cDBAccess.DbClose()
		End If
		Err.Clear()
		Err.Raise(ErrorNumber)
		
	End Sub
	
	''' <summary>
	''' Reloads RecipeList and the index list view from the database, adding rows in the order
	''' returned. A count of zero resets RecipeList to a single unused element so its upper bound is
	''' 0. The connection is closed whether the read succeeds or fails, and the error handler closes
	''' and re-raises.
	''' </summary>
	Private Sub LoadRecipeIndex()
		
		On Error GoTo ErrorHandler
		
		Dim lErrorCode As Integer
		Dim lRecipeCount As Integer
		Dim i As Integer
		Dim li As MSComctlLib.ListItem
		Dim ErrorMessage(0) As String
		
		Erase RecipeList
		
		lvRecipeList.ListItems.Clear()
		
		Call SetDBAccessProperty()
		
		If m_cDBAccess.DbOpen = 0 Then
			If GetRecipeIndexTable(RecipeList, lRecipeCount, m_lngSQLTimeout, m_cDBAccess.modDbAccess) = 0 Then
				If lRecipeCount = 0 Then
					ReDim RecipeList(0)
				Else
					For i = 1 To lRecipeCount
						li = lvRecipeList.ListItems.Add
						li.Text = RecipeList(i).sConditionalName
						li.SubItems(1) = RecipeList(i).lRecipeNumber
						li = Nothing
					Next 
					
				End If
			Else
				Call GetLastError(lErrorCode, ErrorMessage)
				Call MsgBox(GetProEasyMessage(lErrorCode, ErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
			End If
			m_cDBAccess.DbClose()
		Else
			Call GetLastError(lErrorCode, ErrorMessage)
			Call MsgBox(GetProEasyMessage(lErrorCode, ErrorMessage), MsgBoxStyle.Exclamation, Me.Text)
		End If
		
		Exit Sub
		
ErrorHandler: 
		Dim ErrorNumber As Object
		ErrorNumber = Err.Number
		If Not m_cDBAccess Is Nothing Then
			m_cDBAccess.DbClose()
		End If
		Err.Clear()
		Err.Raise(ErrorNumber)
		
	End Sub
	
	''' <summary>
	''' Copies every connection setting into m_cDBAccess; DBTableName is always the download
	''' parameter table.
	''' </summary>
	Private Sub SetDBAccessProperty()
		With m_cDBAccess
			.SQLServerName = m_strSQLServerName
			.Attestation = m_bAttestation
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			.ActionId = m_strActionID
			.DBTableName = constCfRecipeParamTable
			.SQLTimeout = m_lngSQLTimeout
		End With
	End Sub
	
	''' <summary>
	''' Wraps the message in a one-element array and records it through SetLastError so callers can
	''' fetch it with GetLastError.
	''' </summary>
	Private Sub SetError(ByRef lErrorCode As Integer, ByRef sErrorMessage As String)
		Dim ErrorMessage(0) As String
		ErrorMessage(0) = sErrorMessage
		Call SetLastError(lErrorCode, ErrorMessage)
	End Sub
	
	''' <summary>
	''' Records the write list as the active list for ShowRecipeDisp.
	''' </summary>
	Private Sub lvCfWriteRecipe_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvCfWriteRecipe.Enter
		m_lvActiveListView = lvCfWriteRecipe
	End Sub
	
	''' <summary>
	''' Records the index list as the active list for ShowRecipeDisp.
	''' </summary>
	Private Sub lvRecipeList_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvRecipeList.Enter
		m_lvActiveListView = lvRecipeList
	End Sub
	
	''' <summary>
	''' Connection settings are set by the caller before the form loads, since Load already uses
	''' them for its database reads.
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
	''' Read by the caller after the form closes to learn whether the settings were saved.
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
	''' Besides being copied to m_cDBAccess, this timeout is passed directly to GetRecipeIndexTable
	''' and GetRecipeTableString.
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
