' Stands in for ADODB.Recordset, Fields and Field: a client-side cursor over the rows MariaDB
' returned (all result sets kept for NextRecordset); AddNew/Update on a table inserts the row.
Friend Class ResultSet
    Public Names As New List(Of String)
    Public Types As New List(Of Type)
    Public Rows As New List(Of Object())
    Public Loader As Func(Of ResultSet)   ' set when rows are read only once asked for (a whole table)

    Public Function IndexOf(name As String) As Integer
        For i = 0 To Names.Count - 1
            If String.Equals(Names(i), name, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    Public Sub EnsureRows()
        If Loader Is Nothing Then Return
        Dim full = Loader()
        Loader = Nothing
        Rows.InsertRange(0, full.Rows)
    End Sub
End Class

Public Class Recordset
    Private mConn As Connection
    Private mResults As List(Of ResultSet)
    Private mIndex As Integer
    Private mPos As Integer
    Private mTable As String = ""
    Private mCursor As CursorTypeEnum = CursorTypeEnum.adOpenForwardOnly
    Private mLock As LockTypeEnum = LockTypeEnum.adLockReadOnly
    Private mPending As Object()
    Private mFields As Fields

    Friend Sub Attach(conn As Connection, results As List(Of ResultSet), _
                      cursor As Object, table As String, Optional index As Integer = -1)
        mConn = conn
        mResults = results
        mTable = table
        If cursor IsNot Nothing Then mCursor = CType(cursor, CursorTypeEnum)
        mIndex = index
        If index < 0 Then mIndex = results.FindIndex(Function(r) r.Names.Count > 0)
        mPos = 0
        mPending = Nothing
        mFields = If(mIndex >= 0, New Fields(Me), Nothing)
    End Sub

    Friend ReadOnly Property Current As ResultSet
        Get
            If mIndex < 0 OrElse mResults Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Return mResults(mIndex)
        End Get
    End Property

    Private ReadOnly Property Rows As List(Of Object())
        Get
            Current.EnsureRows()
            Return Current.Rows
        End Get
    End Property

    Public ReadOnly Property State As Integer
        Get
            Return If(mResults IsNot Nothing AndAlso mIndex >= 0, ObjectStateEnum.adStateOpen, ObjectStateEnum.adStateClosed)
        End Get
    End Property

    ' Source: a Command, SQL text or (Options adCmdTable) a table name.
    Public Sub Open(Optional Source As Object = Nothing, Optional ActiveConnection As Object = Nothing, _
                    Optional CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, _
                    Optional LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional Options As Integer = -1)
        If State = ObjectStateEnum.adStateOpen Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
        Dim cursor = If(CursorType = CursorTypeEnum.adOpenUnspecified, CursorTypeEnum.adOpenForwardOnly, CursorType)
        mLock = If(LockType = LockTypeEnum.adLockUnspecified, LockTypeEnum.adLockReadOnly, LockType)
        If TypeOf Source Is Command Then
            Dim cmd = DirectCast(Source, Command)
            Dim affected As Integer
            Attach(cmd.ActiveConnection, cmd.Run(Options, affected), cursor, "")
            Return
        End If
        Dim conn = TryCast(ActiveConnection, Connection)
        ' Only a Connection object is accepted here and anything else throws; ADO's Open also
        ' takes a connection string in ActiveConnection.
        If conn Is Nothing Then Throw New ArgumentException("The connection cannot be used to perform this operation.")
        Dim text = CStr(Source)
        If Options <> -1 AndAlso (Options And &HF) = CommandTypeEnum.adCmdTable Then
            Attach(conn, New List(Of ResultSet) From {Engine.OpenTable(conn, text)}, cursor, text)
        Else
            Dim affected As Integer
            Attach(conn, Engine.Run(conn, text, If(Options = -1, CommandTypeEnum.adCmdUnknown, Options And &HF), Nothing, conn.CommandTimeout, affected), cursor, "")
        End If
    End Sub

    Public Sub Close()
        If State <> ObjectStateEnum.adStateOpen Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
        mResults = Nothing
        mIndex = -1
        ' A row begun with AddNew is dropped silently, while ADO's Close raises an error as long
        ' as an edit is in progress.
        mPending = Nothing
    End Sub

    Public ReadOnly Property EOF As Boolean
        Get
            Return mPending Is Nothing AndAlso mPos >= Rows.Count
        End Get
    End Property

    Public ReadOnly Property BOF As Boolean
        Get
            Return mPending Is Nothing AndAlso (mPos < 0 OrElse Rows.Count = 0)
        End Get
    End Property

    ' A forward-only cursor does not know its count, as in ADO.
    Public ReadOnly Property RecordCount As Integer
        Get
            If mCursor = CursorTypeEnum.adOpenForwardOnly Then Return -1
            Return Rows.Count
        End Get
    End Property

    Public Sub MoveFirst()
        If Rows.Count = 0 Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
        mPos = 0
    End Sub

    Public Sub MoveNext()
        If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
        mPos += 1
    End Sub

    Public Sub Move(NumRecords As Integer, Optional Start As Object = Nothing)
        ' Start is ignored, unlike ADO, which counts NumRecords from the bookmark given there.
        Dim p = mPos + NumRecords
        If p < 0 OrElse p > Rows.Count OrElse (Rows.Count = 0 AndAlso NumRecords <> 0) Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
        mPos = p
    End Sub

    Public Function NextRecordset(Optional ByRef RecordsAffected As Object = Nothing) As Recordset
        ' RecordsAffected is never set here, whereas ADO fills it with the count the next command
        ' affected.
        Dim results = mResults
        Dim i = mIndex + 1
        Close()
        Do While i < results.Count AndAlso results(i).Names.Count = 0
            i += 1
        Loop
        If i >= results.Count Then Return Nothing
        Dim rs As New Recordset()
        rs.Attach(mConn, results, mCursor, "", i)
        Return rs
    End Function

    Public ReadOnly Property Fields As Fields
        Get
            If State <> ObjectStateEnum.adStateOpen Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Return mFields
        End Get
    End Property

    Public ReadOnly Property EditMode As EditModeEnum
        Get
            Return If(mPending Is Nothing, EditModeEnum.adEditNone, EditModeEnum.adEditAdd)
        End Get
    End Property

    Public Sub AddNew()
        ' SQL text or a Command never allows AddNew here, whatever the lock; ADO can also add rows
        ' through an updatable query.
        If mTable = "" OrElse mLock = LockTypeEnum.adLockReadOnly Then Throw New InvalidOperationException("Current Recordset does not support updating.")
        mPending = New Object(Current.Names.Count - 1) {}
        For i = 0 To mPending.Length - 1
            mPending(i) = DBNull.Value
        Next
    End Sub

    Public Sub CancelUpdate()
        mPending = Nothing
    End Sub

    Public Sub Update()
        If mPending Is Nothing Then Return
        Dim row = mPending
        Engine.InsertRow(mConn, mTable, Current.Names, row)
        mPending = Nothing
        Rows.Add(row)
        mPos = Rows.Count - 1
    End Sub

    Friend Function GetValue(i As Integer) As Object
        If mPending IsNot Nothing Then Return mPending(i)
        If mPos < 0 OrElse mPos >= Rows.Count Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted. Requested operation requires a current record.")
        Return Rows(mPos)(i)
    End Function

    Friend Sub SetValue(i As Integer, value As Object)
        ' Only the row being added can take values; ADO also lets an updatable recordset change
        ' the fields of the current row, which throws here.
        If mPending Is Nothing Then Throw New InvalidOperationException("Current Recordset does not support updating.")
        mPending(i) = If(value, DBNull.Value)
    End Sub
End Class

Public Class Fields
    Private ReadOnly mRs As Recordset

    Friend Sub New(rs As Recordset)
        mRs = rs
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return mRs.Current.Names.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(Index As Object) As Field
        Get
            Dim i As Integer
            If TypeOf Index Is String Then
                i = mRs.Current.IndexOf(CStr(Index))
            Else
                i = CInt(Index)
            End If
            If i < 0 OrElse i >= Count Then Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
            Return New Field(mRs, i)
        End Get
    End Property
End Class

Public Class Field
    Private ReadOnly mRs As Recordset
    Private ReadOnly mIndex As Integer

    Friend Sub New(rs As Recordset, index As Integer)
        mRs = rs
        mIndex = index
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return mRs.Current.Names(mIndex)
        End Get
    End Property

    Public Property Value As Object
        Get
            Return mRs.GetValue(mIndex)
        End Get
        Set(v As Object)
            mRs.SetValue(mIndex, v)
        End Set
    End Property

    ' Appends bytes to a binary field of the row being added.
    Public Sub AppendChunk(Data As Object)
        ' Only a Byte array is accepted; ADO's AppendChunk also appends text to long character
        ' fields.
        Dim add = CType(Data, Byte())
        Dim old = TryCast(mRs.GetValue(mIndex), Byte())
        If old Is Nothing Then
            mRs.SetValue(mIndex, add.Clone())
        Else
            Dim joined(old.Length + add.Length - 1) As Byte
            old.CopyTo(joined, 0)
            add.CopyTo(joined, old.Length)
            mRs.SetValue(mIndex, joined)
        End If
    End Sub
End Class
