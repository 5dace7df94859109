' Builds and runs parameterized SQL against one table through ADODB. A caller sets DbConnection
' and TableName, collects fields with FieldClear followed by Field(name, isKey) = value
' assignments, then calls DbUpdateInsert or DbDelete. Those methods turn non-key fields into SET
' or column lists and key fields into the WHERE clause. For reading, DbActionRead opens a
' recordset by ActionID that stays in rs for ReadCount and ReadValue until DbActionClose releases
' it. Each Db method reports failure as -1, copies Err.Description into ErrMsg and passes the
' table name and SQL text to SetLastError.
Option Strict Off
Option Explicit On
Imports ADODB
Friend Class clsA_Table
	
	Public DbConnection As Connection
	
	''' <summary>
	''' Row count of the last successful DbActionRead. Because it is a Short, a read returning more
	''' than 32767 rows overflows inside DbActionRead, which then takes its error path.
	''' </summary>
	Private mRecordCount As Short
	
	''' <summary>
	''' Number of fields collected since the last FieldClear. The three arrays below are parallel
	''' and used from index 1 up to this count, with index 0 left empty.
	''' </summary>
	Private mFieldCount As Short
	Private mFieldName() As String
	Private mFieldKey() As Boolean
	Private mFieldValue() As Object
	
	Private rs As Recordset
	
	Public TableName As String
	
	''' <summary>
	''' Each assignment appends a field rather than replacing one, so assigning the same name twice
	''' puts it twice into the SQL; call FieldClear between statements. The arrays grow by one
	''' element per call through ReDim Preserve.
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
	
	''' <summary>
	''' record is a zero-based offset from the first row, so 0 is the first record. Any failure,
	''' such as an offset past the end, an unknown field or no open recordset, returns
	''' DBNull.Value instead of raising.
	''' </summary>
	Public ReadOnly Property ReadValue(ByVal record As Integer, ByVal FieldName As String) As Object
	    Get
            On Error GoTo Err_
            ' Repositions from the first row on every call, so reading row r walks r rows and
            ' callers may read rows in any order.
            rs.MoveFirst()
            rs.Move(record)
            ReadValue = rs.Fields(FieldName).Value
            Exit Property
Err_:
            ReadValue = System.DBNull.Value
        End Get
    End Property
    'データフィールドのクリア
    Public Sub FieldClear()
        ' Resets the count so the next Field assignment starts at index 1 again; the arrays shrink
        ' to two elements and the old values are dropped.
        mFieldCount = 0
        ReDim mFieldName(1)
        ReDim mFieldKey(1)
        ReDim mFieldValue(1)
    End Sub
	
	'新規、更新
	Public Function DbUpdateInsert(ByRef ErrMsg As String, ByRef SQLTimeout As Object) As Short
		
		Dim iCount As Integer
		Dim cmd As New Command
		Dim mFieldIndex As Object
		Dim sq As String
		Dim i As Short
		Dim first As Boolean
		
        On Error GoTo Err_
        ErrMsg = ""
        ' Non-key fields become the SET list. Example with keys ActionID, StationName and Block
        ' and non-key Synchronize: UPDATE T SET Synchronize=? WHERE ActionID=? AND StationName=?
        ' AND Block=?.
        sq = "UPDATE " & TableName & " SET "
        first = True
        For mFieldIndex = 1 To mFieldCount
            If Not mFieldKey(mFieldIndex) Then
                If first Then
                    first = False
                Else
                    sq = sq & ", "
                End If
                sq = sq & mFieldName(mFieldIndex) & "=?"
            End If
        Next mFieldIndex
        sq = sq & " WHERE "
        first = True
        For mFieldIndex = 1 To mFieldCount
            If mFieldKey(mFieldIndex) Then
                If first Then
                    first = False
                Else
                    sq = sq & " AND "
                End If
                sq = sq & mFieldName(mFieldIndex) & "=?"
            End If
        Next mFieldIndex
        cmd.CommandText = sq
        cmd.ActiveConnection = DbConnection
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        cmd.CommandTimeout = SQLTimeout
        ' Parameters are filled by position, so the values must follow the order of the ? markers:
        ' first all non-key fields, then all key fields, each in the order added. For the example
        ' above that is Synchronize, ActionID, StationName, Block.
        i = 0
        For mFieldIndex = 1 To mFieldCount
            If Not mFieldKey(mFieldIndex) Then
                cmd.Parameters(i).Value = mFieldValue(mFieldIndex)
                i = i + 1
            End If
        Next mFieldIndex
        For mFieldIndex = 1 To mFieldCount
            If mFieldKey(mFieldIndex) Then
                cmd.Parameters(i).Value = mFieldValue(mFieldIndex)
                i = i + 1
            End If
        Next mFieldIndex
        ' iCount receives the affected row count. Any nonzero count means an existing row was
        ' updated, and the method returns E_NOERR without inserting.
        cmd.Execute(iCount)
        If iCount Then ' 更新された
            cmd = Nothing
            Return CfAlarmErr.E_NOERR
        End If
        ' No row matched the keys, so an INSERT lists every field, keys included, in the order
        ' added: INSERT INTO T (ActionID, StationName, Block, Synchronize) VALUES (?, ?, ?, ?).
        sq = "INSERT INTO " & TableName & " ("
        first = True
        For mFieldIndex = 1 To mFieldCount
            If first Then
                first = False
            Else
                sq = sq & ", "
            End If
            sq = sq & mFieldName(mFieldIndex)
        Next mFieldIndex
        sq = sq & ") VALUES ("
        first = True
        For mFieldIndex = 1 To mFieldCount
            If first Then
                first = False
            Else
                sq = sq & ", "
            End If
            sq = sq & "?"
        Next mFieldIndex
        sq = sq & ")"
        cmd.CommandText = sq
        i = 0
        For mFieldIndex = 1 To mFieldCount
            cmd.Parameters(i).Value = mFieldValue(mFieldIndex)
            i = i + 1
        Next mFieldIndex
        cmd.Execute(iCount)
        ' A successful insert returns 1, which tells it apart from an update's E_NOERR. An insert
        ' that reports zero rows falls through into the error block below and returns -1.
        If iCount Then ' 更新された
            cmd = Nothing
            Return 1
        End If
' sq holds the last statement built, so the SQL passed to SetLastError shows whether the UPDATE or
' the INSERT was in progress.
Err_:
        cmd = Nothing
        Dim sErrInfo(1) As String
        sErrInfo(0) = TableName
        sErrInfo(1) = sq
        SetLastError(&HC0B0065E, sErrInfo)
        ErrMsg = Err.Description
        Return -1
    End Function
	
	'削除
	Public Function DbDelete(ByRef ErrMsg As String, ByRef SQLTimeout As Integer) As Short
		
		Dim iCount As Integer
		Dim cmd As New Command
		Dim sq As String
		Dim i As Short
		Dim first As Boolean
		
        Dim mFieldIndex As Object

        On Error GoTo Err_
        ErrMsg = ""
        ' Only key fields are used here; non-key fields added with Field are ignored.
        sq = "DELETE FROM " & TableName & " WHERE "
        first = True
        For mFieldIndex = 1 To mFieldCount
            If mFieldKey(mFieldIndex) Then
                If first Then
                    first = False
                Else
                    sq = sq & " AND "
                End If
                sq = sq & mFieldName(mFieldIndex) & "=?"
            End If
        Next 
        cmd.CommandText = sq
        cmd.ActiveConnection = DbConnection
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        cmd.CommandTimeout = SQLTimeout
        i = 0
        For mFieldIndex = 1 To mFieldCount
            If mFieldKey(mFieldIndex) Then
                cmd.Parameters(i).Value = mFieldValue(mFieldIndex)
                i = i + 1
            End If
        Next 
        cmd.Execute(iCount)
        ' Returns -2 when nothing matched and 0 when at least one row was deleted; a negative
        ' count takes the error path with -1. Callers that only test for -1 therefore treat
        ' nothing-to-delete as success.
        If iCount = 0 Then
            DbDelete = -2
        ElseIf iCount > 0 Then
            DbDelete = 0
        ElseIf iCount < 0 Then
            GoTo Err_
        End If
        cmd = Nothing
        Exit Function
Err_:
        cmd = Nothing
        Dim sErrInfo(1) As String
        sErrInfo(0) = TableName
        sErrInfo(1) = sq
        SetLastError(&HC0B0065F, sErrInfo)
        ErrMsg = Err.Description
        DbDelete = -1
        
    End Function
	
	'Read
	Public Function DbActionRead(ByRef ActionId As String, ByRef ErrMsg As String, ByRef SQLTimeout As Integer) As Short
        Dim sq As String
        Dim cmd As New Command
        cmd.CommandTimeout = SQLTimeout
        ErrMsg = ""
        On Error GoTo Err_
        ' Selects by the ActionID column whatever fields were added with Field; the field arrays
        ' play no part in reading.
        sq = "SELECT * FROM " & TableName & " WHERE ActionID=?"
        cmd.CommandText = sq
        cmd.ActiveConnection = DbConnection
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        ' Concatenating with "" turns a Nothing ActionId into an empty string for the parameter.
        cmd.Parameters(0).Value = ActionId & ""
        rs = New Recordset
        ' A static cursor makes RecordCount return the real row count and lets ReadValue move back
        ' to the first row at will.
        rs.Open(cmd, , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
        mRecordCount = rs.RecordCount
        ' rs is deliberately left open on success; DbActionClose must be called to release it.
        cmd = Nothing
        Return 0
Err_:
        cmd = Nothing
        Dim sErrInfo(1) As String
        sErrInfo(0) = TableName
        sErrInfo(1) = sq
        SetLastError(&HC0B00660, sErrInfo)
        ' Any partly opened recordset is closed and dropped, so a later ReadValue returns DBNull.
        If Not rs Is Nothing Then
            If rs.State Then rs.Close()
            rs = Nothing
        End If
        ErrMsg = Err.Description
        Return -1
    End Function
    'key close
    Public Sub DbActionClose()
        ' Does nothing when no recordset is held; rs.State is nonzero only while it is open.
        If Not rs Is Nothing Then
            If rs.State Then rs.Close()
            rs = Nothing
        End If
    End Sub
End Class
