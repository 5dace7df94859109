' Loads every row of the T_TagName table through a caller-supplied ADO connection and serves field
' values by row index. DbTagRead must run first, because it opens the recordset held in rs and
' stores the row count that ReadCount returns. ReadValue repositions rs on each call, and
' DbTagClose releases it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB

Friend Class clsT_TagName
    Public Con As ADODB.Connection
    Private mRecordCount As Short
    Private rs As New ADODB.Recordset
    ''' <summary>
    ''' Returns 0 on success. On failure it returns -1, puts the error description in ErrMsg, and
    ''' closes and discards rs, so later ReadValue calls yield DBNull.
    ''' </summary>
    Public Function DbTagRead(ByRef ErrMsg As String, ByRef SQLTimeout As Integer) As Short
        Dim cmd As New ADODB.Command
        Dim sSQL As String
        ErrMsg = ""
        On Error GoTo DbTagRead_Error
        sSQL = "SELECT * FROM T_TagName"
        With cmd
            .CommandText = sSQL
            .ActiveConnection = Con
            .CommandType = ADODB.CommandTypeEnum.adCmdText
            .CommandTimeout = SQLTimeout
        End With
        If rs Is Nothing Then rs = New ADODB.Recordset
        ' Closing a recordset left open by an earlier read lets this method be called again.
        If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        rs.Open(cmd, , CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
        mRecordCount = rs.RecordCount
        DbTagRead = 0
        cmd = Nothing
        Exit Function

DbTagRead_Error:
        cmd = Nothing
        If rs Is Nothing = False Then
            If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
            rs = Nothing
        End If
        SetLastError(-1062205821, New String() {Nothing})
        ErrMsg = Err.Description
        DbTagRead = -1

    End Function

    Public ReadOnly Property ReadCount() As Integer
        Get
            ReadCount = mRecordCount
        End Get
    End Property

    ''' <summary>
    ''' Record is a zero-based offset from the first row, so record 2 gives the third row. An
    ''' out-of-range record, an unknown field or a closed recordset all return DBNull.Value.
    ''' </summary>
    Default Public ReadOnly Property ReadValue(ByVal record As Integer, ByVal FieldName As String) As Object
        Get
            On Error GoTo ReadValue_Error
            rs.MoveFirst()
            rs.Move(record)
            ReadValue = rs.Fields(FieldName).Value
            Exit Property
ReadValue_Error:
            ReadValue = System.DBNull.Value
        End Get
    End Property

    Public Sub DbTagClose()
        If rs Is Nothing = False Then
            If rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
            rs = Nothing
        End If
    End Sub
End Class
