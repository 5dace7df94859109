' Reads recipe data over the ADODB connection held by the passed modDbAccess object. Each function
' opens a forward-only, read-only recordset and counts its rows in one pass. It then moves back to
' the first row and fills a caller-supplied array in a second pass. Success returns 0. Any error
' closes the recordset if it is open, records an error code through SetLastError and returns -1;
' the recipe number goes with the code in every function except the index read. Per-recipe tables
' are named R_Recipe_ plus the number padded to five digits, so recipe 12 reads R_Recipe_00012.
Imports Microsoft.VisualBasic.Compatibility

Module modRecipeDownload
	
	''' <summary>
	''' One row of R_RecipeIndex: the recipe number and its ConditionName column.
	''' </summary>
	Public Structure tpRecipeList
		Dim lRecipeNumber As Integer
		Dim sConditionalName As String
	End Structure
	
	''' <summary>
	''' One row of a recipe table: Line, Item and Value, with a database null Value held as Nothing.
	''' </summary>
	Public Structure tpRecipeDisp
		Dim lLine As Integer
		Dim sItem As String
		Dim sValue As String
	End Structure
	
	Public Function RecipeTableExist(ByRef RecipeNumber As Integer, ByRef exist As Boolean, ByRef SQLTimeout As Integer, ByRef modDbAccess As ProCfRecipe.modDbAccess) As Short
		Dim Cmd As New ADODB.Command
		Dim Rs As New ADODB.Recordset
		On Error GoTo RecipeTableExist_err
		
		Cmd.CommandTimeout = SQLTimeout
		Cmd.let_ActiveConnection(modDbAccess.Con)
		Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
		' sp_tables returns one row per matching table owned by dbo, so any row at all means the
		' table exists.
		Cmd.CommandText = "sp_tables 'R_Recipe_" & VB6.Format(RecipeNumber, "00000") & "' ,'dbo'"
		Rs.Open(Cmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
		If Not Rs.EOF Then
			exist = True
		Else
			exist = False
		End If
		Cmd = Nothing
		Rs.Close()
		Rs = Nothing
		'==============================================================================
		'正常終了
		'==============================================================================
		RecipeTableExist = 0
		Exit Function
		
RecipeTableExist_err: 
		'==============================================================================
		'   VB   のエラー処理
		'==============================================================================
		Cmd = Nothing
		If Not Rs Is Nothing Then
			If Rs.State <> 0 Then
				Rs.Close()
			End If
			Rs = Nothing
		End If
		Dim strErrMessages(0) As String
		strErrMessages(0) = VB6.Format(RecipeNumber)
		' Passing the one-element array fills the ParamArray directly, so the recipe number
		' becomes message parameter 0, and the mutex stays held until the caller reads the error.
		Call SetLastError(-1062205862, strErrMessages)
		'戻り値セット
		RecipeTableExist = -1
	End Function
	
	Public Function GetRecipeTable(ByRef RecipeNumber As Integer, ByRef RecipeTable() As tpRecipeDisp, ByRef RowCount As Integer, ByRef SQLTimeout As Integer, ByRef modDbAccess As ProCfRecipe.modDbAccess) As Short
		Dim Cmd As New ADODB.Command
		Dim Rs As New ADODB.Recordset
		On Error GoTo GetRecipeTableErr
		
		Cmd.CommandTimeout = SQLTimeout
		Cmd.let_ActiveConnection(modDbAccess.Con)
		Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
		Cmd.CommandText = "SELECT Line,Item,Value FROM R_Recipe_" & VB6.Format(RecipeNumber, "00000") & " ORDER BY Line"
		Rs.Open(Cmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
		RowCount = 0
		Do Until Rs.EOF
			RowCount = RowCount + 1
			Rs.MoveNext()
		Loop 
		If RowCount > 0 Then Rs.MoveFirst()
		If RowCount >= 1 Then
			' The array is 1-based. Three rows give ReDim RecipeTable(3), the rows go to indices 1
			' to 3 and index 0 stays empty. With no rows the caller's array is left as it was
			' passed in.
			ReDim RecipeTable(RowCount)
		Else
			RowCount = 0
		End If
		Dim i As Integer
		i = 1
		Do Until Rs.EOF
			RecipeTable(i).lLine = Rs.Fields(0).Value
			RecipeTable(i).sItem = Rs.Fields(1).Value
			RecipeTable(i).sValue = IIf(IsDBNull(Rs.Fields(2).Value), Nothing, Rs.Fields(2).Value)
			Rs.MoveNext()
			i = i + 1
		Loop 
		Cmd = Nothing
		Rs.Close()
		Rs = Nothing
		'==============================================================================
		'正常終了
		'==============================================================================
		GetRecipeTable = 0
		Exit Function
		
GetRecipeTableErr: 
		Cmd = Nothing
		If Not Rs Is Nothing Then
			If Rs.State <> 0 Then
				Rs.Close()
			End If
			Rs = Nothing
		End If
		Dim strErrMessages(0) As String
		strErrMessages(0) = VB6.Format(RecipeNumber)
		' GetRecipeTableString reports its failures with this same code.
		Call SetLastError(-1062205861, strErrMessages)
		GetRecipeTable = -1
	End Function
	
	Public Function GetRecipeTableString(ByRef RecipeNumber As Integer, ByRef RecipeTable() As String, ByRef RowCount As Integer, ByRef SQLTimeout As Integer, ByRef modDbAccess As ProCfRecipe.modDbAccess) As Short
		'RecipeTable(x*2-2)=項目名称,RecipeTable(x*2-1)=項目内容　　x=行番号
		Dim Cmd As New ADODB.Command
		Dim Rs As New ADODB.Recordset
		On Error GoTo GetRecipeTableStringErr
		
		Cmd.CommandTimeout = SQLTimeout
		Cmd.let_ActiveConnection(modDbAccess.Con)
		Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
		Cmd.CommandText = "SELECT Item,Value FROM R_Recipe_" & VB6.Format(RecipeNumber, "00000") & " ORDER BY Line"
		Rs.Open(Cmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
		RowCount = 0
		Do Until Rs.EOF
			RowCount = RowCount + 1
			Rs.MoveNext()
		Loop 
		If RowCount > 0 Then Rs.MoveFirst()
		If RowCount >= 1 Then
			' Unlike GetRecipeTable, the layout is 0-based pairs. Three rows give indices 0 to 5,
			' with row 1 at 0 and 1 and row 3 at 4 and 5.
			ReDim RecipeTable((RowCount * 2) - 1)
		Else
			RowCount = 0
		End If
		Dim i As Integer
		i = 1
		Do Until Rs.EOF
			RecipeTable((i * 2) - 2) = Rs.Fields(0).Value
			RecipeTable((i * 2) - 1) = IIf(IsDBNull(Rs.Fields(1).Value), Nothing, Rs.Fields(1).Value)
			Rs.MoveNext()
			i = i + 1
		Loop 
		Cmd = Nothing
		Rs.Close()
		Rs = Nothing
		'==============================================================================
		'正常終了
		'==============================================================================
		GetRecipeTableString = 0
		Exit Function
		
GetRecipeTableStringErr: 
		Cmd = Nothing
		If Not Rs Is Nothing Then
			If Rs.State <> 0 Then
				Rs.Close()
			End If
			Rs = Nothing
		End If
		Dim strErrMessages(0) As String
		strErrMessages(0) = VB6.Format(RecipeNumber)
		Call SetLastError(-1062205861, strErrMessages)
		GetRecipeTableString = -1
	End Function
	
	Public Function GetRecipeIndexTable(ByRef RecipeIndexTable() As tpRecipeList, ByRef RowCount As Integer, ByRef SQLTimeout As Integer, ByRef modDbAccess As ProCfRecipe.modDbAccess) As Short
		Dim Cmd As New ADODB.Command
		Dim Rs As New ADODB.Recordset
		On Error GoTo GetRecipeIndexTable_err
		
		Cmd.CommandTimeout = SQLTimeout
		Cmd.let_ActiveConnection(modDbAccess.Con)
		Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
		Cmd.CommandText = "SELECT RecipeNumber,ConditionName FROM R_RecipeIndex ORDER BY RecipeNumber"
		Rs.Open(Cmd, , ADODB.CursorTypeEnum.adOpenForwardOnly, ADODB.LockTypeEnum.adLockReadOnly)
		RowCount = 0
		Do Until Rs.EOF
			RowCount = RowCount + 1
			Rs.MoveNext()
		Loop 
		If RowCount > 0 Then Rs.MoveFirst()
		If RowCount >= 1 Then
			ReDim RecipeIndexTable(RowCount)
		Else
			RowCount = 0
		End If
		Dim i As Integer
		i = 1
		Do Until Rs.EOF
			On Error GoTo GetRecipeIndexTable_err
			RecipeIndexTable(i).lRecipeNumber = Rs.Fields(0).Value
			RecipeIndexTable(i).sConditionalName = Rs.Fields(1).Value
			Rs.MoveNext()
			i = i + 1
		Loop 
		Cmd = Nothing
		Rs.Close()
		Rs = Nothing
		'==============================================================================
		'正常終了
		'==============================================================================
		GetRecipeIndexTable = 0
		Exit Function
		
GetRecipeIndexTable_err: 
		Cmd = Nothing
		If Not Rs Is Nothing Then
			If Rs.State <> 0 Then
				Rs.Close()
			End If
			Rs = Nothing
		End If
		Dim strErrMessages(0) As String
		' With Nothing as the first message, SetLastError stores the code only. Its message array
		' stays as the single empty element left by ErrorClear.
		strErrMessages(0) = Nothing
		Call SetLastError(-1062205859, strErrMessages)
		GetRecipeIndexTable = -1
	End Function
End Module
