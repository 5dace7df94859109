''' <summary>
''' A dialog for editing the list of tags assigned to devices, and the device cache setting that
''' goes with them. On load it reads the saved tags and their descriptions into a FlexGrid through
''' one shared clsDBAccessDataCollection, then reads the cache settings. Add and Modify open a
''' frmTagAssign dialog, and its AdditionButtonClick event writes the chosen tag into the grid. OK
''' rebuilds the tag table from the grid rows and then writes the cache row, leaving SheetResult
''' True. The connection properties must be set before the form is shown, because Load already uses
''' them.
''' </summary>
Friend Class frmTagSelectTable
	Inherits System.Windows.Forms.Form

	'定数定義
	Const constEnableBackColor As Integer = &H80000005
	Const constDisableBackColor As Integer = &H8000000F
	
	Const FORM_CAPTION As Short = 111
	Const ASSIGN_TABLE_CAPTION As Short = 112
	Const ADD_CAPTION As Short = 113
	Const MODIFY_CAPTION As Short = 114
	Const REMOVE_CAPTION As Short = 115
	Const OK_CAPTION As Short = 117
	Const CANCEL_CAPTION As Short = 118
	Const DEVICE_CACHE_CAPTION As Short = 124
	Const USE_CAPTION As Short = 125
	Const NOT_USE_CAPTION As Short = 126
	Const POOLING_CYCLE_CAPTION As Short = 127
	Const MS_CAPTION As Short = 128
	Const ADDITION_CAPTION As Short = 159
	Const CLOSE_CAPTION As Short = 160
	
	Const TAG_NAME_CAPTION As Short = 119
	Const DEVICE_SYMBOL_CAPTION As Short = 120
	Const DATA_TYPE_CAPTION As Short = 121
	Const DATA_SIZE_CAPTION As Short = 122
	Const DESCRIPTION_CAPTION As Short = 123
	
	Const REMOVE_TAG_MSG As Short = 171
	Const ALL_RIGHT_MSG As Short = 172
	
	Const TAG_NAME_MSG As Short = 173
	
    'FlexGridの幅を黄金比で作成する(横×縦)比に修正
    Private Enum enumColPosition
        Label = 0
        Tag = 1
        DeviceName = 2
        DataType = 3
        DataSize = 4
        Description = 5
    End Enum
	
	''' <summary>
	''' Column widths in the FlexGrid's own units (twips), indexed by the matching enumColPosition
	''' value.
	''' </summary>
	Private Enum enumColWidth
		Label = 400
		Tag = 1400
		DeviceName = 3000
		DataType = 1600
		DataSize = 1100
		Description = 3000
	End Enum
	
	''' <summary>
	''' Upper limit on data rows, checked only when a row is being added through the tag assign
	''' dialog.
	''' </summary>
	Const constMAXEntry As Short = 200
	
	''' <summary>
	''' Polling cycle used when no cache settings could be loaded, and always saved when caching is
	''' turned off.
	''' </summary>
	Const constDefaultSampleRate As Short = 1000
	
	'DBTable定数定義
	Const constActualTagTbl As String = "A_ActualTagDevice"
	Const constActualDataSampTbl As String = "A_ActualDataSampling"
	
	'internal variable
	Private m_strSQLServerName As String
	Private m_bAttestation As Boolean
	Private m_strUserName As String
	Private m_strPassword As String
	Private m_strDatabaseName As String
	Private m_lngConnectionTime As Integer
	Private m_intRetryCount As Short
	Private m_strActionID As String
	''' <summary>
	''' Written into the cache parameter row on OK; nothing else in the form reads it.
	''' </summary>
	Private m_strTableUnit As String
	Private m_lngSQLTimeout As Integer
	Private m_bSheetResult As Boolean
	
	Private m_strTagName As String
	Private m_strTagType As String
	Private m_strTagDescription As String
	Private m_strNodeName As String
	Private m_strMachineName As String
	Private m_strSheetName As Object
	Private m_strSymbolFullPath As String
	Private m_strSymbolDataType As String
	Private m_intSymbolDataSize As Short
	
	''' <summary>
	''' One flag shared by all columns, so a header click sorts opposite to whichever sort came
	''' last, even on a different column.
	''' </summary>
	Private m_bSortOrder As Boolean
	''' <summary>
	''' Created in FlexGridInitialize and then reused by every later load and save, so
	''' SetDBAccessProperty does nothing before that call.
	''' </summary>
	Private m_cDBAccess As clsDBAccessDataCollection
	
	''' <summary>
	''' Declared WithEvents so that the dialog's AdditionButtonClick is handled by this form while
	''' the dialog is open.
	''' </summary>
	Private WithEvents m_cfrmTagAssign As frmTagAssign
	
	''' <summary>
	''' Opens the tag assign dialog for the selected row, with AdditionRequest False so that the
	''' event handler overwrites the current row instead of appending one.
	''' </summary>
	Private Sub cmdModify_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdModify.Click
		
		Dim m_strOldName As String
		Dim wrkSymbolName As Object
		Dim m_strOldFullPath As String
		Dim m_strOldDataType As String
		Dim m_strOldDataSize As String
		Dim intUbound As Short
		Dim udtTagManagements() As clsTagManagement
		
        On Error GoTo ErrorHandler
		
		' An empty array, so the dialog receives no tag names when the grid has no data rows.
		ReDim udtTagManagements(-1)
		
		m_cfrmTagAssign = New frmTagAssign
		
		wrkSymbolName = ""
		m_strOldName = ""
		m_strOldDataType = ""
		m_strOldDataSize = ""
		
		With grdTagAssignTable
			If .Rows > .FixedRows Then
				m_strOldName = .TextMatrix(.Row, 1)
				m_strOldFullPath = .TextMatrix(.Row, 2)
				' The limit of 3 keeps any further dots in the address part, so "N.M.D1.2" splits
				' into "N", "M" and "D1.2".
				wrkSymbolName = Split(m_strOldFullPath, ".", 3)
				m_strOldDataType = .TextMatrix(.Row, 3)
				m_strOldDataSize = .TextMatrix(.Row, 4)
			End If
		End With
		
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
			
			' On an empty grid none of the tag fields are set, and the dialog opens with its own
			' defaults.
			If grdTagAssignTable.Rows > grdTagAssignTable.FixedRows Then
				.TagName = m_strOldName
				.NodeName = wrkSymbolName(0)
				.MachineName = wrkSymbolName(1)
				.SymbolDeviceName = wrkSymbolName(2)
				.SymbolDataType = modDataTypeChange.DataTypeDispStringToNum(m_strOldDataType)
				.SymbolDataSize = CShort(m_strOldDataSize)
			End If
			
			.OKCaption = My.Resources.str117
			.CancelCaption = My.Resources.str118
			.AdditionRequest = False
		End With
		
		With grdTagAssignTable
			If .Rows > .FixedRows Then
				' Array slots are filled at the grid row indexes, so slot 0 stays Nothing when
				' FixedRows is 1; with 3 data rows the slots are 1 to 3.
				For intUbound = CShort(.FixedRows) To CShort(.Rows - .FixedRows)
					ReDim Preserve udtTagManagements(intUbound)
					udtTagManagements(intUbound) = New clsTagManagement
					udtTagManagements(intUbound).TagName = .TextMatrix(intUbound, 1)
				Next intUbound
			End If
		End With
		
		' The grid is changed only through the event handler while the dialog runs; after a True
		' result the dialog reference is dropped.
		If m_cfrmTagAssign.ShowDialog_Renamed(udtTagManagements) Then
			m_cfrmTagAssign = Nothing
			grdTagAssignTable.Focus()
		End If
		Exit Sub
		
ErrorHandler: 
		Dim strMsg(0) As String
		strMsg(0) = Err.Description
		MsgBox(modErrorFunction.GetProEasyMessage(-1062205951, strMsg), MsgBoxStyle.Exclamation, Me.Text)
	End Sub
	
	''' <summary>
	''' Errors re-raised by the initialisers end up here and are shown with the error description.
	''' </summary>
	Private Sub frmTagSelectTable_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
        On Error GoTo ErrorHandler
		Call FormInitialize()
		Exit Sub
		
ErrorHandler: 
		Dim strMsg(0) As String
		strMsg(0) = Err.Description
		MsgBox(modErrorFunction.GetProEasyMessage(-1062205951, strMsg), MsgBoxStyle.Exclamation, Me.Text)
	End Sub

	Private Sub frmTagSelectTable_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
		On Error GoTo ErrorHandler
		' The grid fills the client area left of the right button panel, above the bottom panel
		' and the status bar. Resize errors are ignored.
		grdTagAssignTable.Width = (Me.ClientRectangle.Width - picButtonPanel1.Width) - grdTagAssignTable.Left
		grdTagAssignTable.Height = (Me.ClientRectangle.Height - picButtonPanel2.Height) - grdTagAssignTable.Top - StatusBar.Height
		Exit Sub
ErrorHandler: 
	End Sub

	Private Sub FormInitialize()
		Me.Text = My.Resources.str111
		Me.lblTagAssignTableLabel.Text = My.Resources.str112
		Me.cmdAdd.Text = My.Resources.str113
		Me.cmdModify.Text = My.Resources.str114
		Me.cmdRemove.Text = My.Resources.str115
		Me.cmdOK.Text = My.Resources.str117
		Me.cmdCancel.Text = My.Resources.str118
		Me.fraDeviceCache.Text = My.Resources.str124
		Me.optDeviceCache(0).Text = My.Resources.str125
		Me.optDeviceCache(1).Text = My.Resources.str126
		Me.lblSampleRateLabel.Text = My.Resources.str127
		Me.lblMilliSecond.Text = My.Resources.str128
		
		With Me.SymbolTreeBox
			.GroupStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ElementStyle
			.SymbolStyle = SymbolIconLib.SymbolTreeBox.SymbolTreeBoxStyleType.ElementStyle
			.EnableGroup = False
			.EnableGroupArraySymbol = True
			.SelectFirstSymbol = False
			.DlgModal = SymbolIconLib.DataTypeTextBox.DlgModalType.DlgModalMode
		End With
		
		' Order matters: FlexGridInitialize creates m_cDBAccess, which CacheInfoInitialize needs
		' for its own database access.
		Call FlexGridInitialize()
		
		Call CacheInfoInitialize()
		
		
	End Sub
	
	''' <summary>
	''' Loads the cache switch and the polling cycle from the sampling table, and shows them in the
	''' option buttons and the sample rate box.
	''' </summary>
	Private Sub CacheInfoInitialize()
		Dim lngError As Integer
		Dim strErr() As String = {""}
        On Error GoTo ErrorHandler
		
		' Switches the shared access object to the sampling table before it is opened.
		Call SetDBAccessProperty(constActualDataSampTbl)
		
		Dim cCacheManagement As New clsCacheManagement
		
		' A failed open or load is reported, but the form goes on and shows whatever
		' cCacheManagement holds.
		If m_cDBAccess.DbOpen = 0 Then
			If m_cDBAccess.LoadCacheParameter(cCacheManagement) <> 0 Then
				Call modErrorFunction.GetLastError(lngError, strErr)
				MsgBox(modErrorFunction.GetProEasyMessage(lngError, strErr), MsgBoxStyle.Exclamation, Me.Text)
			End If
			m_cDBAccess.DbClose()
		Else
			Call modErrorFunction.GetLastError(lngError, strErr)
			MsgBox(modErrorFunction.GetProEasyMessage(lngError, strErr), MsgBoxStyle.Exclamation, Me.Text)
		End If
		
		' The default of caching on with a cycle of 1000 is used only when no cache object exists
		' after the load.
		If Not (cCacheManagement Is Nothing) Then
			If cCacheManagement.CacheEnable = True Then
				Me.optDeviceCache(0).Checked = True
			Else
				Me.optDeviceCache(1).Checked = True
			End If
			Me.NumUdSampleRate.Text = CStr(cCacheManagement.PollingCycle)
		Else
			Me.optDeviceCache(0).Checked = True
			Me.NumUdSampleRate.Text = CStr(constDefaultSampleRate)
		End If
		
		Exit Sub
		
ErrorHandler: 
		' Closes the database and raises the same error number again, so the Load handler reports
		' it.
		Dim lngErrNumber As Object = Err.Number
		If Not m_cDBAccess Is Nothing Then
			m_cDBAccess.DbClose()
		End If
		Err.Clear()
		Err.Raise(CInt(lngErrNumber))
	End Sub
	
	''' <summary>
	''' Sets up the grid columns and headers, then fills one row for each saved tag. Cells are
	''' marked red where the device symbol fails the check or where the tag has no matching
	''' description.
	''' </summary>
	Private Sub FlexGridInitialize()
		
		Dim Key, intLoop As Short
		Dim udtActualTags() As clsTagManagement
		Dim udtRemoveDupulicationTagManagements() As clsTagManagement
		Dim lngError As Integer
		Dim strErr() As String = {""}
		
        On Error GoTo ErrorHandler
		
		Dim intTagLoop As Short
		
		With grdTagAssignTable
			.Visible = False
			' Column index -1 applies the alignment to every column.
			.ColAlignment(-1) = 1
			.ColWidth(enumColPosition.Label) = enumColWidth.Label
			.ColWidth(enumColPosition.Tag) = enumColWidth.Tag
			.ColWidth(enumColPosition.DeviceName) = enumColWidth.DeviceName
			.ColWidth(enumColPosition.DataType) = enumColWidth.DataType
			.ColWidth(enumColPosition.DataSize) = enumColWidth.DataSize
			.ColWidth(enumColPosition.Description) = enumColWidth.Description
			
			.TextMatrix(0, enumColPosition.Tag) = My.Resources.str119
			.TextMatrix(0, enumColPosition.DeviceName) = My.Resources.str120
			.TextMatrix(0, enumColPosition.DataType) = My.Resources.str121
			.TextMatrix(0, enumColPosition.DataSize) = My.Resources.str122
			.TextMatrix(0, enumColPosition.Description) = My.Resources.str123
			
			' A new access object is created here, and only here, for all later calls.
			m_cDBAccess = New clsDBAccessDataCollection
			ReDim udtActualTags(0)
			udtActualTags(0) = New clsTagManagement
			ReDim udtRemoveDupulicationTagManagements(0)
			udtRemoveDupulicationTagManagements(0) = New clsTagManagement
			
			Call SetDBAccessProperty(constActualTagTbl)
			'DB Open
			If m_cDBAccess.DbOpen = 0 Then
				' Descriptions are loaded only when the tag list itself loaded without error.
				If m_cDBAccess.LoadActualTagParameter(udtActualTags) = 0 Then
					If m_cDBAccess.LoadTagParameter(udtRemoveDupulicationTagManagements) <> 0 Then
						Call modErrorFunction.GetLastError(lngError, strErr)
						MsgBox(modErrorFunction.GetProEasyMessage(lngError, strErr), MsgBoxStyle.Exclamation, Me.Text)
					End If
				Else
					Call modErrorFunction.GetLastError(lngError, strErr)
					MsgBox(modErrorFunction.GetProEasyMessage(lngError, strErr), MsgBoxStyle.Exclamation, Me.Text)
				End If
				m_cDBAccess.DbClose()
			Else
				Call modErrorFunction.GetLastError(lngError, strErr)
				MsgBox(modErrorFunction.GetProEasyMessage(lngError, strErr), MsgBoxStyle.Exclamation, Me.Text)
				' When the open fails, the grid is made visible again and left with only its
				' header row.
				.Visible = True
				Exit Sub
			End If
			
			' Key starts at FixedRows, so array entries below that index are not shown. Each pass
			' appends one grid row, and its number becomes the Label column text.
			For Key = CShort(.FixedRows) To CShort(UBound(udtActualTags))
				.Rows = .Rows + 1
				intLoop = CShort(.Rows - .FixedRows)
				.TextMatrix(intLoop, enumColPosition.Label) = intLoop
				.TextMatrix(intLoop, enumColPosition.Tag) = udtActualTags(Key).TagName
				.TextMatrix(intLoop, enumColPosition.DeviceName) = udtActualTags(Key).NodeName & "." & udtActualTags(Key).MachineName & "." & udtActualTags(Key).DeviceAddress
				.TextMatrix(intLoop, enumColPosition.DataType) = modDataTypeChange.DataTypeDBStringToDispString(udtActualTags(Key).DataType)
				.TextMatrix(intLoop, enumColPosition.DataSize) = udtActualTags(Key).DataSize
				' The device column shows node, machine and address joined by dots, and it turns
				' red when the symbol control rejects that symbol for the tag's data type.
				If Not CheckSymbolInformation(udtActualTags(Key).NodeName, udtActualTags(Key).MachineName, udtActualTags(Key).DeviceAddress, modDataTypeChange.DataTypeDBStringToNum(udtActualTags(Key).DataType)) Then
					.Row = Key
					.Col = enumColPosition.DeviceName
					.CellForeColor = System.Drawing.Color.Red
				End If
				
				' Looks for the tag's description from index 1 on. A match stops the loop before
				' the last-index test, so the tag cell turns red only when no entry matches.
				For intTagLoop = CShort(1) To CShort(UBound(udtRemoveDupulicationTagManagements))
					If Not udtRemoveDupulicationTagManagements(intTagLoop) Is Nothing Then
						If udtActualTags(Key).TagName = udtRemoveDupulicationTagManagements(intTagLoop).TagName Then
							.TextMatrix(intLoop, enumColPosition.Description) = udtRemoveDupulicationTagManagements(intTagLoop).TagDescription
							Exit For
						End If
					End If
					If intTagLoop = UBound(udtRemoveDupulicationTagManagements) Then
						.Row = Key
						.Col = enumColPosition.Tag
						.CellForeColor = System.Drawing.Color.Red
					End If
				Next intTagLoop
				
				' With no description entries beyond index 0 the loop above never runs, so the tag
				' cell is marked red here instead.
				If UBound(udtRemoveDupulicationTagManagements) = 0 Then
					.Row = Key
					.Col = enumColPosition.Tag
					.CellForeColor = System.Drawing.Color.Red
				End If
			Next Key
			
			' When any data rows exist, the current cell moves to the top-left visible cell.
			If .FixedRows <> .Rows Then
				.Col = .LeftCol
				.Row = .TopRow
			End If
			
			.Visible = True
		End With
		
		Exit Sub
		
ErrorHandler: 
		grdTagAssignTable.Visible = True
		Dim lngErrNumber As Object = Err.Number
		If Not m_cDBAccess Is Nothing Then
			m_cDBAccess.DbClose()
		End If
		Err.Clear()
		Err.Raise(CInt(lngErrNumber))
	End Sub
	
	''' <summary>
	''' The result comes entirely from the symbol tree control: it is loaded with the node, the
	''' machine, the data type and the address text, and its SymbolCheckResult is returned.
	''' </summary>
	Private Function CheckSymbolInformation(ByVal NodeName As String, ByVal MachineName As String, ByVal DeviceAddress As String, ByVal DataType As Short) As Boolean
		
		Dim blnRet As Boolean
		blnRet = False
		
		Me.SymbolTreeBox.NodeName = NodeName
		Me.SymbolTreeBox.MachineName = MachineName
		Me.SymbolTreeBox.DataType = CType(DataType, SymbolIconLib.DataTypeTextBox.easyAppKind)
		Me.SymbolTreeBox.SymbolText = DeviceAddress
		blnRet = Me.SymbolTreeBox.SymbolCheckResult
		
		CheckSymbolInformation = blnRet
	End Function
	
	''' <summary>
	''' Copies the connection settings and the target table name into the shared access object.
	''' Callers must call it again before each open against a different table.
	''' </summary>
	Private Sub SetDBAccessProperty(ByVal DBTableName As String)
		
		' Does nothing until FlexGridInitialize has created the access object.
		If m_cDBAccess Is Nothing Then Exit Sub
		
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
		
	End Sub
	
	''' <summary>
	''' Validates the cycle, rebuilds the tag table from the grid, then writes the cache row. Any
	''' failure closes the database and keeps the form open with SheetResult unchanged.
	''' </summary>
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		Dim udtTagManagements() As clsTagManagement
		Dim lngError As Integer
		Dim strErr() As String = {""}
		Dim Key As Short
		Dim intLoop As Short
		Dim wrkSymbolName As Object
		
        On Error GoTo ErrorHandler
		
		'キャッシュ有りの場合、周期の入力値規定内か判断
		If optDeviceCache(0).Checked Then
			' The cycle is checked only when caching is on; when caching is off, the box content
			' is ignored and the default is saved.
			lngError = CheckCacheCycle
			If lngError <> 0 Then
				MsgBox(modErrorFunction.GetProEasyMessage(lngError, strErr), MsgBoxStyle.Exclamation, Me.Text)
				Me.NumUdSampleRate.Focus()
				Exit Sub
			End If
		End If
		
		With Me.grdTagAssignTable
			' With FixedRows 1 and three data rows, intLoop is 3, the array holds slots 0 to 3,
			' and rows 1 to 3 fill slots 1 to 3.
			intLoop = .Rows - .FixedRows
			ReDim udtTagManagements(intLoop)
			
			For Key = CShort(.FixedRows) To CShort(intLoop)
				udtTagManagements(Key) = New clsTagManagement
				udtTagManagements(Key).TagName = .TextMatrix(Key, 1)
				' The device column is split back into node, machine and address, with the address
				' keeping any further dots.
				wrkSymbolName = Split(.TextMatrix(Key, 2), ".", 3)
				udtTagManagements(Key).NodeName = wrkSymbolName(0)
				udtTagManagements(Key).MachineName = wrkSymbolName(1)
				udtTagManagements(Key).DeviceAddress = wrkSymbolName(2)
				' The data type is stored as the grid's display text, not converted back to the
				' database form.
				udtTagManagements(Key).DataType = .TextMatrix(Key, 3)
				udtTagManagements(Key).DataSize = .TextMatrix(Key, 4)
			Next Key
		End With
		
		With m_cDBAccess
			' The tag table is cleared first and then written again in full from the array.
			Call SetDBAccessProperty(constActualTagTbl)
			If .DbOpen = 0 Then
				If m_cDBAccess.ClearActualTagParameter <> 0 Then
					Call modErrorFunction.GetLastError(lngError, strErr)
					MsgBox(modErrorFunction.GetProEasyMessage(lngError, strErr), MsgBoxStyle.Exclamation, Me.Text)
					m_cDBAccess.DbClose()
					Exit Sub
				End If
				
				If m_cDBAccess.SaveActualTagParameter(udtTagManagements) <> 0 Then
					Call modErrorFunction.GetLastError(lngError, strErr)
					MsgBox(modErrorFunction.GetProEasyMessage(lngError, strErr), MsgBoxStyle.Exclamation, Me.Text)
					m_cDBAccess.DbClose()
					Exit Sub
				End If
				
				' 16ADD 03/08/20 PV20 SDC対応. START
				'データキャッシュテーブルの書込み
				Call SetDBAccessProperty(constActualDataSampTbl)
				
				' Built fresh from the option buttons rather than from the values loaded at
				' start-up.
				Dim cCacheManagement As New clsCacheManagement
				
				If optDeviceCache(0).Checked = True Then
					cCacheManagement.CacheEnable = True
				Else
					If optDeviceCache(1).Checked = True Then
						cCacheManagement.CacheEnable = False
					End If
				End If
				
				'キャッシュ無しの場合はデフォルト値を書込む。
				If cCacheManagement.CacheEnable Then
					' Here the text has already passed CheckCacheCycle, so it holds only digits.
					cCacheManagement.PollingCycle = CInt(Me.NumUdSampleRate.Text)
				Else
					cCacheManagement.PollingCycle = constDefaultSampleRate
				End If
				cCacheManagement.TableUnit = m_strTableUnit
				
				
				If m_cDBAccess.SaveCacheParameter(cCacheManagement) <> 0 Then
					Call modErrorFunction.GetLastError(lngError, strErr)
					MsgBox(modErrorFunction.GetProEasyMessage(lngError, strErr), MsgBoxStyle.Exclamation, Me.Text)
					m_cDBAccess.DbClose()
					Exit Sub
				End If
				' 16ADD 03/08/20 PV20 SDC対応. END
				.DbClose()
			Else
				Call modErrorFunction.GetLastError(lngError, strErr)
				MsgBox(modErrorFunction.GetProEasyMessage(lngError, strErr), MsgBoxStyle.Exclamation, Me.Text)
				Exit Sub
			End If
		End With
		
		' SheetResult becomes True only on this path, after every save has succeeded.
		SheetResult = True
		Me.Close()
		Exit Sub
ErrorHandler: 
		ReDim strErr(0)
		strErr(0) = Err.Description
		MsgBox(modErrorFunction.GetProEasyMessage(-1062205951, strErr), MsgBoxStyle.Exclamation, Me.Text)
		If Not m_cDBAccess Is Nothing Then
			m_cDBAccess.DbClose()
		End If
	End Sub
	
	''' <summary>
	''' Marks the dialog as cancelled; nothing is written to the database.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		SheetResult = False
		Me.Close()
	End Sub
	
	''' <summary>
	''' Opens the tag assign dialog in addition mode, passing it the tag names already in the grid.
	''' </summary>
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		
		Dim wrkAddresses() As clsTagManagement
		Dim Key As Short
		
        On Error GoTo ErrorHandler
		
		m_cfrmTagAssign = New frmTagAssign
		
		With m_cfrmTagAssign
			.SQLServerName = m_strSQLServerName
			.Attestation = m_bAttestation
			.UserName = m_strUserName
			.Password = m_strPassword
			.DatabaseName = m_strDatabaseName
			.ConnectionTime = m_lngConnectionTime
			.RetryCount = m_intRetryCount
			.ActionId = m_strActionID
			.OKCaption = My.Resources.str159
			.CancelCaption = My.Resources.str160
			.AdditionRequest = True
			.SQLTimeout = m_lngSQLTimeout
		End With
		
		' 16ADD 03/09/03 PV20 SDC対応. START
		ReDim wrkAddresses(0)
		' Unlike Modify, slot 0 holds an empty object; the grid's tag names go into slots 1
		' upward.
		wrkAddresses(0) = New clsTagManagement
        '16ADD 03/12/25 ポエムタグに追加してもタグ割付画面に表示しないバグの修正.
        For Key = CShort(Me.grdTagAssignTable.FixedRows) To CShort(Me.grdTagAssignTable.Rows - Me.grdTagAssignTable.FixedRows)
            ReDim Preserve wrkAddresses(Key)
			wrkAddresses(Key) = New clsTagManagement
			wrkAddresses(Key).TagName = Me.grdTagAssignTable.TextMatrix(Key, enumColPosition.Tag)
		Next Key
		
		' New rows reach the grid through the AdditionButtonClick handler while the dialog is
		' open.
		If m_cfrmTagAssign.ShowDialog_Renamed(wrkAddresses) Then
			m_cfrmTagAssign = Nothing
			grdTagAssignTable.Focus()
		End If
		
		Exit Sub
ErrorHandler: 
		Dim strMsg(0) As String
		strMsg(0) = Err.Description
		MsgBox(modErrorFunction.GetProEasyMessage(-1062205951, strMsg), MsgBoxStyle.Exclamation, Me.Text)
		' 16ADD 03/09/03 PV20 SDC対応. END
	End Sub
	
	
	''' <summary>
	''' Applies the dialog's current tag, device, type, size and description to the grid, but only
	''' when the dialog reports its OK button status.
	''' </summary>
	Private Sub m_cfrmTagAssign_AdditionButtonClick(ByRef AdditionRequest As Boolean) Handles m_cfrmTagAssign.AdditionButtonClick
		'デバイス選択画面で追加ボタンクリック
		
		Dim intRow As Short
		Dim strTagName As String
		Dim strDeviceName As String
		Dim intDataType As Short
		Dim intDataSize As Short
		Dim strDescription As String
		
		'タグ割付画面の各情報を取得
		With m_cfrmTagAssign
			strTagName = .TagName
			strDeviceName = .SymbolDeviceName
			intDataType = .SymbolDataType
			intDataSize = .SymbolDataSize
			strDescription = .TagDescription
		End With
		
		If m_cfrmTagAssign.OKButtonStatus Then
			
			With grdTagAssignTable
				If AdditionRequest Then
					' With 200 data rows an addition is refused, and the dialog's AdditionStatus
					' is set False so it knows the row was not taken.
					If .Rows - .FixedRows >= constMAXEntry Then
                        Dim strMsg(0) As String
                        strMsg(0) = CStr(constMAXEntry)
                        MsgBox(modErrorFunction.GetProEasyMessage(-1062205943, strMsg), MsgBoxStyle.Exclamation, Me.Text)
						m_cfrmTagAssign.AdditionStatus = False
						Exit Sub
					End If
				End If
				
				' A row is appended when adding, or when the grid is empty even in modify mode;
				' otherwise the current row is overwritten.
				If AdditionRequest Or .Rows = .FixedRows Then
					.Rows = .Rows + 1
					intRow = CShort(.Rows - .FixedRows)
				Else
					intRow = CShort(.Row)
				End If
				
				.Row = intRow
				.Col = enumColPosition.DeviceName
				' Resets the red marks left by the load-time checks, because the row now holds
				' values chosen in the dialog.
				.CellForeColor = System.Drawing.Color.Black
				.Col = enumColPosition.Tag
				.CellForeColor = System.Drawing.Color.Black
				.Col = enumColPosition.Tag
				.TextMatrix(intRow, enumColPosition.Label) = intRow
				.TextMatrix(intRow, enumColPosition.Tag) = strTagName
				.TextMatrix(intRow, enumColPosition.DeviceName) = strDeviceName
				.TextMatrix(intRow, enumColPosition.DataType) = modDataTypeChange.DataTypeNumToDispString(intDataType)
				.TextMatrix(intRow, enumColPosition.DataSize) = CStr(intDataSize)
				.TextMatrix(intRow, enumColPosition.Description) = strDescription
				.Row = intRow
				' Converts the grid position to twips, adds the current cell's offset, then
				' converts back to pixels, moving lblRowMove to the cell's top-left corner without
				' resizing it.
				Me.lblRowMove.SetBounds(CInt(Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsX(Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsX(.Left) + .CellLeft)), CInt(Microsoft.VisualBasic.Compatibility.VB6.TwipsToPixelsY(Microsoft.VisualBasic.Compatibility.VB6.PixelsToTwipsY(.Top) + .CellTop)), 0, 0, System.Windows.Forms.BoundsSpecified.Location)
			End With
			
		End If
		
	End Sub
	
	''' <summary>
	''' Removes the selected row after a Yes/No prompt whose default button is No, then renumbers
	''' the Label column.
	''' </summary>
	Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
		
        Dim Key As Short
		Dim strMsg As String
		Dim iReturn As Short
		
        On Error GoTo ErrorHandler
		
		With grdTagAssignTable
			If .FixedRows <> .Rows Then
                ' The selected row's tag name is put in place of the {0:s} marker in the message
                ' text.
                strMsg = Replace(My.Resources.str171, "{0:s}", .TextMatrix(.Row, 1)) & vbCrLf & My.Resources.str172
				iReturn = CShort(MsgBox(strMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, Me.Text))
				If iReturn = MsgBoxResult.Yes Then
					.Visible = False
					
					' When only one data row is left, the grid is cut back to its fixed rows
					' instead of calling RemoveItem.
					If .Rows <= .FixedRows + 1 Then
						.Rows = .FixedRows
					Else
						.RemoveItem(.Row)
					End If
					
					' Renumbers from 1, so the Label column stays in sequence after the removal.
					For Key = CShort(.FixedRows) To CShort(.Rows - .FixedRows)
						.TextMatrix(Key, enumColPosition.Label) = CStr(Key)
					Next Key
					
					.Visible = True
				End If
				
				.Focus()
			End If
		End With
		Exit Sub
		
ErrorHandler: 
		Dim strErr(0) As String
		strErr(0) = Err.Description
		MsgBox(modErrorFunction.GetProEasyMessage(-1062205951, strErr), MsgBoxStyle.Exclamation, Me.Text)
	End Sub
	
	''' <summary>
	''' A click on a header cell, other than the Label column, sorts all rows by that column and
	''' then renumbers them.
	''' </summary>
	Private Sub grdTagAssignTable_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grdTagAssignTable.ClickEvent
		
		Dim Key As Short
		
		With grdTagAssignTable
			If .Rows <> .FixedRows Then
                ' Row 0 is the header row; column 0 is excluded because it holds only the row
                ' numbers.
                If .MouseRow = 0 And .MouseCol <> 0 Then
                    .Visible = False
                    .Col = .MouseCol
                    If m_bSortOrder = False Then
                        .Sort = MSFlexGridLib.FlexGridSortConstants.flexSortGenericAscending
                        m_bSortOrder = True
                    Else
                        .Sort = MSFlexGridLib.FlexGridSortConstants.flexSortGenericDescending
                        m_bSortOrder = False
                    End If
                    For Key = CShort(.FixedRows) To CShort(.Rows - .FixedRows)
                        .TextMatrix(Key, enumColPosition.Label) = CStr(Key)
                    Next Key
                    .Visible = True
                    .Focus()
                End If
			End If
		End With
	End Sub
	
    ''' <summary>
    ''' Double-clicking any data row opens the same Modify dialog as the Modify button.
    ''' </summary>
    Private Sub grdTagAssignTable_DblClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grdTagAssignTable.DblClick
        On Error GoTo ErrorHandler
        With grdTagAssignTable
            If .Rows <> .FixedRows Then
                Me.cmdModify_Click(cmdModify, New System.EventArgs)
            End If
        End With
		Exit Sub
		
ErrorHandler: 
		Dim strMsg(0) As String
		strMsg(0) = Err.Description
		MsgBox(modErrorFunction.GetProEasyMessage(-1062205951, strMsg), MsgBoxStyle.Exclamation, Me.Text)
	End Sub
	
	Private Sub grdTagAssignTable_KeyPressEvent(ByVal eventSender As System.Object, ByVal eventArgs As AxMSFlexGridLib.DMSFlexGridEvents_KeyPressEvent) Handles grdTagAssignTable.KeyPressEvent
		
		On Error GoTo ErrorHandler
		' Key code 13 is Enter, which goes through the double-click path and so opens Modify.
		If eventArgs.keyAscii = 13 Then
			grdTagAssignTable_DblClick(grdTagAssignTable, New System.EventArgs)
		End If
		Exit Sub
		
ErrorHandler: 
		Dim strMsg(0) As String
		strMsg(0) = Err.Description
		MsgBox(modErrorFunction.GetProEasyMessage(-1062205951, strMsg), MsgBoxStyle.Exclamation, Me.Text)
	End Sub
	
	Private Sub optDeviceCache_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles optDeviceCache.CheckedChanged
        If CBool(eventSender.Checked) Then
            ' Option 0 means caching on and enables the cycle box; option 1 greys it out, and its
            ' value is not saved.
            Select Case optDeviceCache.GetIndex(CType(eventSender, System.Windows.Forms.RadioButton))
                Case 0
                    ' 16ADD 03/08/20 PV20 SDC対応. START
                    Me.NumUdSampleRate.Enabled = True
                    Me.NumUdSampleRate.BackColor = System.Drawing.SystemColors.Window
                    ' 16ADD 03/08/20 PV20 SDC対応. END
                Case 1
                    ' 16ADD 03/08/20 PV20 SDC対応. START
                    Me.NumUdSampleRate.Enabled = False
                    Me.NumUdSampleRate.BackColor = System.Drawing.SystemColors.Control
                    ' 16ADD 03/08/20 PV20 SDC対応. END
            End Select
        End If
	End Sub
	' 16ADD 03/08/20 PV20 SDC対応. START
	'追加
    Private Function CheckCacheCycle() As Integer
        ' Returns 0 when the text is a usable cycle, or one of three error codes for the caller to
        ' turn into a message.
        CheckCacheCycle = 0

        '未入力ならば
        If Me.NumUdSampleRate.Text = vbNullString Then
            ' Empty text is the first case checked.
            CheckCacheCycle = -1062205939
        Else
            '','.'の入力は許可しない。
            If InStr(Me.NumUdSampleRate.Text, ".") <> 0 Then
                ' Any decimal point is rejected before the numeric test, so "1.0" gets this code
                ' even though it is numeric.
                CheckCacheCycle = -1062205937
            Else
                ' Text that is not numeric gets the same code as the digit loop below.
                If Not IsNumeric(Me.NumUdSampleRate.Text) Then
                    CheckCacheCycle = -1062205938
                Else
                    Dim i As Short
                    Dim intAsc As Short

                    ' Every character must be a digit from '0' (48) to '9' (57), so "-5" and "1e3"
                    ' pass IsNumeric but are rejected here. No range is checked.
                    For i = 1 To Len(Me.NumUdSampleRate.Text)
                        intAsc = CShort(Asc(Mid(Me.NumUdSampleRate.Text, i, 1)))
                        If intAsc < 48 Or intAsc > 57 Then
                            CheckCacheCycle = -1062205938
                            Exit For
                        End If
                    Next i
                End If
            End If
        End If
    End Function
	' 16ADD 03/08/20 PV20 SDC対応. END

	Public Property SQLServerName() As String
		Get
			' This property and those below are set by the caller before the form is shown. They
			' are copied into the access object and into each tag assign dialog.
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
	''' Read by the caller after the form closes: True after a successful OK, False after Cancel.
	''' </summary>
	Public Property SheetResult() As Boolean
		Get
			SheetResult = m_bSheetResult
		End Get
		Set(ByVal Value As Boolean)
			m_bSheetResult = Value
		End Set
	End Property
	
    '20/11/11 コミュニケーション・プログラム 運用記録 ---------->
	Public Property TableUnit() As String
		Get
			' Stored only so that it can be written into the cache parameter on OK.
			TableUnit = m_strTableUnit
		End Get
		Set(ByVal Value As String)
			m_strTableUnit = Value
		End Set
	End Property
    '<------------------------------------------

    Public Property SQLTimeout() As Integer
        Get
            SQLTimeout = m_lngSQLTimeout
        End Get
        Set(ByVal Value As Integer)
            m_lngSQLTimeout = Value
        End Set
    End Property
	
End Class
