' Wraps one database table behind ADO commands, letting a caller list field name, key flag and
' value triples and then write or delete one row. The same triples drive every statement: key
' fields become the WHERE clause and the other fields become the updated columns. DbActionRead
' opens a recordset that stays on the object. ReadCount and ReadValue read from that recordset
' until DbActionClose releases it. Con and TableName must be set before any Db call, and
' FieldClear should run before a new set of fields is listed.
Option Strict Off
Option Explicit On

Imports ADODB
Friend Class clsA_Table
	
	Public Con As Connection
	''' <summary>
	''' Filled only by DbActionRead; it keeps the count from the last successful read.
	''' </summary>
	Private mRecordCount As Short 'Read Recordset RecordCount
	
	Private mFieldCount As Short
	''' <summary>
	''' These three arrays run in parallel and are 1-based up to mFieldCount; slot 0 is never used.
	''' </summary>
	Private mFieldName() As String
	Private mFieldKey() As Boolean
	Private mFieldValue() As Object
	
	Private rs As Recordset
	
	Public TableName As String
	
	''' <summary>
	''' Each assignment appends a new entry rather than replacing one by name. Setting the same
	''' field twice lists it twice in later statements. Example: obj("A", True) = 5 adds A as a key
	''' column with value 5.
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

	'************************************************************
	'                                                           *
	'  Function Name: Read                                      *
	'************************************************************
	Public ReadOnly Property ReadCount() As Integer
		Get  'Read Recordset RecordCount
			ReadCount = mRecordCount
		End Get
	End Property

	''' <summary>
	''' record is a zero-based offset from the first row, because the cursor is moved to the first
	''' row before each Move. Any failure returns DBNull instead of raising, including no open
	''' recordset, an offset past the end or an unknown field name.
	''' </summary>
	Public ReadOnly Property ReadValue(ByVal record As Integer, ByVal FieldName As String) As Object
		Get  'Read Recordset Record Value
			
	        On Error GoTo ReadValue_Error
	
			rs.MoveFirst()
			rs.Move(record)
	        ReadValue = rs.Fields(FieldName).Value
	        Exit Property
	
ReadValue_Error: 
			
				ReadValue = System.DBNull.Value
			
		End Get
	End Property
	
	''' <summary>
	''' Resets the count so the next Field assignment starts again at slot 1; the arrays are cut
	''' back to two unused slots.
	''' </summary>
	Public Sub FieldClear()
		
		mFieldCount = 0
		ReDim mFieldName(1)
		ReDim mFieldKey(1)
		ReDim mFieldValue(1)
		
	End Sub
	
	'************************************************************
	'                                                           *
	'  Function Name: DbUpdateInsert                            *
	'                                                           *
	'  Returned Value:                                          *
	'   0 = OK                                                  *
	'  -1 = Faild                                               *
	'                                                           *
	'************************************************************
	Public Function DbUpdateInsert(ByRef ErrMsg As String, ByRef SQLTimeout As Object) As Short
		
		Dim FieldCountIndex, FieldParameterIndex As Integer
		
		Dim Stmt As String
		
		Dim ReturnCode As Short
		
		Dim First As Boolean
		
		Dim cmd As Command
		cmd = New Command
		
		On Error GoTo ErrorHandler
		
		ErrMsg = ""
		
		'    UPDATE Custname SET Customer=?, Contact=? WHERE Custname.[Cust Number]=?
		Stmt = "UPDATE " & TableName & " SET "
		
		First = True
		' Non-key fields form the SET list in the order they were registered.
		For FieldCountIndex = 1 To mFieldCount
			If Not mFieldKey(FieldCountIndex) Then
				If First Then
					First = False
				Else
					Stmt = Stmt & ", "
				End If
				Stmt = Stmt & mFieldName(FieldCountIndex) & "=?"
			End If
		Next 
		
		Stmt = Stmt & " WHERE "
		
		First = True
		' Key fields are joined with AND, so a row must match every key.
		For FieldCountIndex = 1 To mFieldCount
			If mFieldKey(FieldCountIndex) Then
				If First Then
					First = False
				Else
					Stmt = Stmt & " AND "
				End If
				Stmt = Stmt & mFieldName(FieldCountIndex) & "=?"
			End If
		Next 
		
		cmd.CommandText = Stmt
		cmd.ActiveConnection = Con
		cmd.CommandType = CommandTypeEnum.adCmdText
		cmd.CommandTimeout = SQLTimeout
		
		' Parameters are addressed by position, so values must follow the placeholder order: all
		' non-key values first, then all key values.
		FieldParameterIndex = 0
		For FieldCountIndex = 1 To mFieldCount
			If Not mFieldKey(FieldCountIndex) Then
				cmd.Parameters(FieldParameterIndex).Value = mFieldValue(FieldCountIndex)
				FieldParameterIndex = FieldParameterIndex + 1
			End If
		Next 
		
		For FieldCountIndex = 1 To mFieldCount
			If mFieldKey(FieldCountIndex) Then
				cmd.Parameters(FieldParameterIndex).Value = mFieldValue(FieldCountIndex)
				FieldParameterIndex = FieldParameterIndex + 1
			End If
		Next 
		
		' ReturnCode receives the number of rows the command affected; any nonzero count counts as
		' a successful update.
		Call cmd.Execute(ReturnCode)
		
		If ReturnCode Then
			cmd = Nothing
			DbUpdateInsert = 0
			Exit Function
		End If
		
		' INSERT INTO Custname (Customer, Oferta, Contact) VALUES (?, ?, ?)
		Stmt = "INSERT INTO " & TableName & " ("
		
		First = True
		For FieldCountIndex = 1 To mFieldCount
			If First Then
				First = False
			Else
				Stmt = Stmt & ", "
			End If
			Stmt = Stmt & mFieldName(FieldCountIndex)
		Next 
		
		Stmt = Stmt & ") VALUES ("
		
		First = True
		For FieldCountIndex = 1 To mFieldCount
			If First Then
				First = False
			Else
				Stmt = Stmt & ", "
			End If
			Stmt = Stmt & "?"
		Next 
		
		Stmt = Stmt & ")"
		
		cmd.CommandText = Stmt
		
		FieldParameterIndex = 0
		For FieldCountIndex = 1 To mFieldCount
			cmd.Parameters(FieldParameterIndex).Value = mFieldValue(FieldCountIndex)
			FieldParameterIndex = FieldParameterIndex + 1
		Next 
		
		Call cmd.Execute(ReturnCode)
		
		' If the insert also affects no rows, control falls through into the error handler and the
		' result is -1.
		If ReturnCode Then
			cmd = Nothing
			DbUpdateInsert = 1
			Exit Function
		End If
		
ErrorHandler: 
		
		cmd = Nothing
		
		' Passes the table name and the statement text built so far along with the error. ErrMsg
		' then takes the current error's description.
		Call SetLastError(-1062205858, New String() {TableName, Stmt})
		ErrMsg = Err.Description
		DbUpdateInsert = -1
		Exit Function
		
	End Function
	
	'************************************************************
	'                                                           *
	'  Function Name: DbDelete                                  *
	'                                                           *
	'  Returned Value:                                          *
	'   0 = OK                                                  *
	'  -1 = Faild                                               *
	'  -2 = Record not Found                                    *
	'                                                           *
	'************************************************************
	Public Function DbDelete(ByRef ErrMsg As String, ByRef SQLTimeout As Integer) As Short
		
		Dim FieldCountIndex, FieldParameterIndex As Integer
		
		Dim Stmt As String
		
		Dim ReturnCode As Short
		
		Dim First As Boolean
		
		Dim cmd As Command
		cmd = New Command
		
		On Error GoTo ErrorHandler
		
		ErrMsg = ""
		
		'    DELETE FROM Custname WHERE Custname.[Cust Number]=?
		Stmt = "DELETE FROM " & TableName & " WHERE "
		
		First = True
		For FieldCountIndex = 1 To mFieldCount
			If mFieldKey(FieldCountIndex) Then
				If First Then
					First = False
				Else
					Stmt = Stmt & " AND "
				End If
				Stmt = Stmt & mFieldName(FieldCountIndex) & "=?"
			End If
		Next 
		
		cmd.CommandText = Stmt
		cmd.ActiveConnection = Con
		cmd.CommandType = CommandTypeEnum.adCmdText
		cmd.CommandTimeout = SQLTimeout
		
		FieldParameterIndex = 0
		For FieldCountIndex = 1 To mFieldCount
			If mFieldKey(FieldCountIndex) Then
				cmd.Parameters(FieldParameterIndex).Value = mFieldValue(FieldCountIndex)
				FieldParameterIndex = FieldParameterIndex + 1
			End If
		Next 
		
		Call cmd.Execute(ReturnCode)
		
		' A negative affected count is sent down the same error path as a raised error.
		If ReturnCode = 0 Then
			DbDelete = -2
		ElseIf ReturnCode > 0 Then 
			DbDelete = 0
		ElseIf ReturnCode < 0 Then 
			GoTo ErrorHandler
		End If
		
		cmd = Nothing
		Exit Function
		
ErrorHandler: 
		
		cmd = Nothing
		
		Call SetLastError(-1062205857, New String() {TableName, Stmt})
		ErrMsg = Err.Description
		DbDelete = -1
		Exit Function
		
	End Function

	''' <summary>
	''' Opens every row whose ActionID equals ActionId and keeps the recordset for ReadValue.
	''' Returns 0 on success or -1 on error, and on error any partly opened recordset is closed.
	''' </summary>
	Public Function DbActionRead(ByRef ActionId As String, ByRef ErrMsg As String, ByRef SQLTimeout As Integer) As Short
		
		Dim Stmt As String
		
		Dim cmd As Command
		cmd = New Command
		
		cmd.CommandTimeout = SQLTimeout
		
		ErrMsg = ""
		
		On Error GoTo ErrorHandler
		
		Stmt = "SELECT * FROM " & TableName & " WHERE ActionID=?"
		
		cmd.CommandText = Stmt
		cmd.ActiveConnection = Con
		cmd.CommandType = CommandTypeEnum.adCmdText
		' ActionId & "" turns Nothing into an empty string. The declared length is one more than
		' the text, so it is never zero.
		cmd.Parameters.Append(cmd.CreateParameter("ActionID", DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Len(ActionId) + 1, ActionId & ""))
		
		rs = New Recordset
		' A static cursor is used so that RecordCount gives a real count and ReadValue can move
		' back to the first row.
		Call rs.Open(cmd, , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
		
		mRecordCount = rs.RecordCount
		
		cmd = Nothing
		DbActionRead = 0
		Exit Function
		
ErrorHandler: 
		
		cmd = Nothing
		
		Call SetLastError(-1062205856, New String() {TableName, Stmt})
		If Not rs Is Nothing Then
			If rs.State Then Call rs.Close()
			rs = Nothing
		End If
		ErrMsg = Err.Description
		DbActionRead = -1
		Exit Function
		
	End Function
	
	''' <summary>
	''' Must be called when ReadValue is no longer needed. It closes the recordset only if State
	''' reports it open, then drops the reference.
	''' </summary>
	Public Sub DbActionClose()
		
		If Not rs Is Nothing Then
			If rs.State Then Call rs.Close()
			rs = Nothing
		End If
		
	End Sub
End Class
