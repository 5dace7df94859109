' Builds and runs parameterised UPDATE/INSERT, DELETE and SELECT statements against the ADO table
' named by TableName over the Con connection. Callers reset the column list with FieldClear, then
' add columns through the default Field property, marking key columns that go into WHERE. The
' write methods turn that list into SQL with one ? per column and fill parameters in the same
' order. DbActionRead keeps a static recordset open in rs for ReadCount and ReadValue until
' DbActionClose releases it. Failures go to SetLastError with the table name and SQL, and come
' back as ERR_FAILURE with ErrMsg set.
Option Strict Off
Option Explicit On
Friend Class clsA_Table
	
	Public Con As ADODB.Connection
	
	Private mRecordCount As Short
	''' <summary>
	''' Number of columns added since FieldClear; the three arrays below are used from index 1 to
	''' this count, and index 0 stays unused.
	''' </summary>
	Private mFieldCount As Short
	Private mFieldName() As String
	Private mFieldKey() As Boolean
	Private mFieldValue() As Object
	Private rs As ADODB.Recordset
	Public TableName As String
	
	''' <summary>
	''' Each assignment appends a column, so setting the same name twice adds it twice. Key = True
	''' puts the column in the WHERE clause of updates and deletes.
	''' </summary>
	Default Public WriteOnly Property Field(ByVal FieldName As String, ByVal Key As Boolean) As Object
		Set(ByVal Value As Object)
			mFieldCount = mFieldCount + 1
			ReDim Preserve mFieldName(mFieldCount)
			mFieldName(mFieldCount) = FieldName
			ReDim Preserve mFieldKey(mFieldCount)
			mFieldKey(mFieldCount) = Key
			ReDim Preserve mFieldValue(mFieldCount)
			mFieldValue(mFieldCount) = Value
		End Set
	End Property
	
	Public ReadOnly Property ReadCount() As Integer
		Get
			ReadCount = mRecordCount
		End Get
	End Property
	
	Public ReadOnly Property ReadValue(ByVal record As Integer, ByVal FieldName As String) As Object
		Get
			' record is a zero-based offset from the first row, so 2 reads the third row. Any
			' error, such as an offset past the end, a missing column or no open recordset,
			' returns DBNull instead of raising.
			On Error GoTo ErrNullOK
			rs.MoveFirst()
			rs.Move((record))
			ReadValue = rs.Fields(FieldName).Value
			Exit Property
ErrNullOK: 
			ReadValue = DBNull.Value
		End Get
	End Property
	
	Public Sub FieldClear()
		mFieldCount = 0
		ReDim mFieldName(1)
		ReDim mFieldKey(1)
		ReDim mFieldValue(1)
	End Sub
	
	
	''' <summary>
	''' Updates the non-key columns matched on all key columns, and inserts all columns if no row
	''' was updated. Example: keys ActionID and StationName with non-key TableUnit give UPDATE T SET
	''' TableUnit=? WHERE ActionID=? AND StationName=?, with parameters TableUnit, ActionID,
	''' StationName. Returns ERR_SUCCESS after an update and 1 after an insert.
	''' </summary>
	Public Function DbUpdateInsert(ByRef ErrMsg As String, ByRef SQLTimeout As Object) As Short
		Dim cmm As New ADODB.Command
		Dim result As Integer
		
		Dim SQL As String
		Dim x As Short
		Dim prmNo As Short
		Dim flgFirst As Boolean
		Dim errArgs() As String
		
		On Error GoTo ErrUpd
		
		ErrMsg = ""
		SQL = "UPDATE " & TableName & " SET "
		flgFirst = True
		For x = 1 To mFieldCount
			If Not mFieldKey(x) Then
				If flgFirst Then
					flgFirst = False
				Else
					SQL = SQL & ", "
				End If
				SQL = SQL & mFieldName(x) & "=?"
			End If
		Next 
		SQL = SQL & " WHERE "
		flgFirst = True
		For x = 1 To mFieldCount
			If mFieldKey(x) Then
				If flgFirst Then
					flgFirst = False
				Else
					SQL = SQL & " AND "
				End If
				SQL = SQL & mFieldName(x) & "=?"
			End If
		Next 
		cmm.CommandText = SQL
		cmm.ActiveConnection = Con
		cmm.CommandType = ADODB.CommandTypeEnum.adCmdText
		cmm.CommandTimeout = SQLTimeout
		prmNo = 0
		' Parameters are positional, so values go in the order of the ? marks: all non-key columns
		' first, then all keys.
		For x = 1 To mFieldCount
			If Not mFieldKey(x) Then
				cmm.Parameters(prmNo).Value = mFieldValue(x)
				prmNo = prmNo + 1
			End If
		Next 
		For x = 1 To mFieldCount
			If mFieldKey(x) Then
				cmm.Parameters(prmNo).Value = mFieldValue(x)
				prmNo = prmNo + 1
			End If
		Next 
		cmm.Execute(result)
		' result holds the affected row count, and any nonzero count ends here.
		If result Then
			cmm = Nothing
			DbUpdateInsert = ERR_SUCCESS
			Exit Function
		End If
		
		SQL = "INSERT INTO " & TableName & " ("
		flgFirst = True
		For x = 1 To mFieldCount
			If flgFirst Then
				flgFirst = False
			Else
				SQL = SQL & ", "
			End If
			SQL = SQL & mFieldName(x)
		Next 
		SQL = SQL & ") VALUES ("
		flgFirst = True
		For x = 1 To mFieldCount
			If flgFirst Then
				flgFirst = False
			Else
				SQL = SQL & ", "
			End If
			SQL = SQL & "?"
		Next 
		SQL = SQL & ")"
		cmm.CommandText = SQL
		prmNo = 0
		For x = 1 To mFieldCount
			cmm.Parameters(prmNo).Value = mFieldValue(x)
			prmNo = prmNo + 1
		Next 
		cmm.Execute(result)
		' An insert that affects no row falls through into the error block below and returns
		' ERR_FAILURE.
		If result Then
			cmm = Nothing
			DbUpdateInsert = 1
			Exit Function
		End If
		
ErrUpd: 
		cmm = Nothing
		ReDim errArgs(1)
		errArgs(0) = TableName
		errArgs(1) = SQL
		SetLastError(-1062205858, errArgs)
		ErrMsg = Err.Description
		DbUpdateInsert = ERR_FAILURE
	End Function
	
	''' <summary>
	''' Deletes every row matching all key columns and ignores non-key columns. Returns ERR_SUCCESS
	''' when rows were deleted, -2 when none matched, and ERR_FAILURE on an error or a negative
	''' count.
	''' </summary>
	Public Function DbDelete(ByRef ErrMsg As String, ByRef SQLTimeout As Integer) As Short
		Dim cmm As New ADODB.Command
		Dim result As Integer
		
		Dim SQL As String
		Dim x As Short
		Dim prmNo As Short
		Dim flgFirst As Boolean
		Dim errArgs() As String
		
		On Error GoTo ErrDelete
		
		ErrMsg = ""
		SQL = "DELETE FROM " & TableName & " WHERE "
		flgFirst = True
		For x = 1 To mFieldCount
			If mFieldKey(x) Then
				If flgFirst Then
					flgFirst = False
				Else
					SQL = SQL & " AND "
				End If
				SQL = SQL & mFieldName(x) & "=?"
			End If
		Next 
		cmm.CommandText = SQL
		cmm.ActiveConnection = Con
		cmm.CommandType = ADODB.CommandTypeEnum.adCmdText
		cmm.CommandTimeout = SQLTimeout
		prmNo = 0
		For x = 1 To mFieldCount
			If mFieldKey(x) Then
				cmm.Parameters(prmNo).Value = mFieldValue(x)
				prmNo = prmNo + 1
			End If
		Next 
		cmm.Execute(result)
		Select Case result
			Case 0
				DbDelete = -2
			Case Is > 0
				DbDelete = ERR_SUCCESS
			Case Is < 0
				GoTo ErrDelete
		End Select
		cmm = Nothing
		Exit Function
		
ErrDelete: 
		cmm = Nothing
		ReDim errArgs(1)
		errArgs(0) = TableName
		errArgs(1) = SQL
		SetLastError(-1062205857, errArgs)
		ErrMsg = Err.Description
		DbDelete = ERR_FAILURE
	End Function
	
	''' <summary>
	''' A static cursor is used so RecordCount gives the real row count; the caller must call
	''' DbActionClose after reading.
	''' </summary>
	Public Function DbActionRead(ByRef ActionId As String, ByRef ErrMsg As String, ByRef SQLTimeout As Integer) As Short
		Dim cmm As New ADODB.Command
		Dim SQL As String
		Dim errArgs() As String
		cmm.CommandTimeout = SQLTimeout
		
		ErrMsg = ""
		On Error GoTo ErrSQL
		SQL = "SELECT * FROM " & TableName & " WHERE ActionID=?"
		cmm.CommandText = SQL
		cmm.ActiveConnection = Con
		cmm.CommandType = ADODB.CommandTypeEnum.adCmdText
		cmm.Parameters(0).Value = ActionId
		rs = New ADODB.Recordset
		rs.Open(cmm, , ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
		mRecordCount = rs.RecordCount
		cmm = Nothing
		DbActionRead = ERR_SUCCESS
		Exit Function
		
ErrSQL: 
		cmm = Nothing
		ReDim errArgs(1)
		errArgs(0) = TableName
		errArgs(1) = SQL
		SetLastError(-1062205856, errArgs)
		' rs is released here on failure, so callers need DbActionClose only after a success.
		If Not rs Is Nothing Then
			If rs.State Then rs.Close()
			rs = Nothing
		End If
		ErrMsg = Err.Description
		DbActionRead = ERR_FAILURE
	End Function
	
	''' <summary>
	''' Does nothing when no recordset is held, so repeated calls have no effect.
	''' </summary>
	Public Sub DbActionClose()
		If Not rs Is Nothing Then
			If rs.State Then rs.Close()
			rs = Nothing
		End If
	End Sub
End Class
