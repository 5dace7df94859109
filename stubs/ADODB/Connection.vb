' Stands in for ADODB.Connection (ADO over SQLOLEDB): the members the project calls, handing on to
' MariaDB through MySqlConnector with sql_mode MSSQL (brackets and double quotes quote names).
Public Class Connection
    Private mConnectionString As String = ""
    Private mNative As MySqlConnection
    Private mTransaction As MySqlTransaction
    Private mCommandTimeout As Integer = 30
    Private mConnectionTimeout As Integer = 15
    Private mIsolationLevel As IsolationLevelEnum = IsolationLevelEnum.adXactReadCommitted
    Private mUserName As String = ""
    Private mPassword As String = ""

    Public Property ConnectionString As String
        Get
            Return mConnectionString
        End Get
        Set(value As String)
            mConnectionString = If(value, "")
        End Set
    End Property

    Public Property CommandTimeout As Integer
        Get
            Return mCommandTimeout
        End Get
        Set(value As Integer)
            mCommandTimeout = value
        End Set
    End Property

    Public Property ConnectionTimeout As Integer
        Get
            Return mConnectionTimeout
        End Get
        Set(value As Integer)
            mConnectionTimeout = value
        End Set
    End Property

    Public Property IsolationLevel As IsolationLevelEnum
        Get
            Return mIsolationLevel
        End Get
        Set(value As IsolationLevelEnum)
            mIsolationLevel = value
        End Set
    End Property

    Public ReadOnly Property State As Integer
        Get
            If mNative IsNot Nothing AndAlso mNative.State = ConnectionState.Open Then Return ObjectStateEnum.adStateOpen
            Return ObjectStateEnum.adStateClosed
        End Get
    End Property

    Friend ReadOnly Property Native As MySqlConnection
        Get
            If State <> ObjectStateEnum.adStateOpen Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
            Return mNative
        End Get
    End Property

    Friend ReadOnly Property Transaction As MySqlTransaction
        Get
            Return mTransaction
        End Get
    End Property

    Friend ReadOnly Property UserName As String
        Get
            Return mUserName
        End Get
    End Property

    Friend ReadOnly Property Password As String
        Get
            Return mPassword
        End Get
    End Property

    Public Sub Open(Optional ConnectionString As String = "", Optional UserID As String = "", Optional Password As String = "", Optional Options As Integer = -1)
        If State = ObjectStateEnum.adStateOpen Then Throw New InvalidOperationException("Operation is not allowed when the object is open.")
        If ConnectionString <> "" Then mConnectionString = ConnectionString
        Dim b = BuildNative(mConnectionString, UserID, Password)
        Dim c As New MySqlConnection(b.ConnectionString)
        ' Options is never read, so adAsyncConnect still opens synchronously here, while ADO
        ' returns at once and finishes connecting asynchronously.
        c.Open()
        Try
            Using cmd As New MySqlCommand("SET SESSION sql_mode = CONCAT(@@SESSION.sql_mode, ',MSSQL')", c)
                cmd.ExecuteNonQuery()
            End Using
        Catch
            c.Dispose()
            Throw
        End Try
        mNative = c
        mUserName = b.UserID
        mPassword = b.Password
    End Sub

    ' Maps the OLE DB keywords onto MySqlConnector's: a local server with Windows authentication is
    ' the OS user over the Unix socket, SQL authentication is user/password over TCP 127.0.0.1.
    Private Function BuildNative(cs As String, userId As String, password As String) As MySqlConnectionStringBuilder
        ' The UserID and Password arguments are only defaults here, because a uid or pwd in the
        ' connection string replaces them. ADO's Open does the opposite and lets the arguments
        ' override the connection string.
        Dim server = "(local)", uid = userId, pwd = password, database = "", trusted = False
        Dim timeout = mConnectionTimeout
        For Each part In cs.Split(";"c)
            Dim i = part.IndexOf("="c)
            If i < 0 Then Continue For
            Dim key = part.Substring(0, i).Trim().ToLowerInvariant()
            Dim value = part.Substring(i + 1).Trim()
            Select Case key
                Case "server", "data source", "address", "addr"
                    server = value
                Case "uid", "user id", "user"
                    uid = value
                Case "pwd", "password"
                    pwd = value
                Case "database", "initial catalog"
                    database = value
                Case "trusted_connection", "integrated security"
                    trusted = (value.ToLowerInvariant() = "yes" OrElse value.ToLowerInvariant() = "true" OrElse value.ToLowerInvariant() = "sspi")
                Case "connect timeout", "connection timeout", "timeout"
                    Integer.TryParse(value, timeout)
            End Select
        Next
        Dim host = server
        Dim port As UInteger = 3306
        If host.Contains(",") Then
            UInteger.TryParse(host.Substring(host.IndexOf(","c) + 1), port)
            host = host.Substring(0, host.IndexOf(","c))
        End If
        If host.Contains("\") Then host = host.Substring(0, host.IndexOf("\"c))
        Dim local = {"(local)", "localhost", ".", "127.0.0.1", "", Environment.MachineName.ToLowerInvariant()}.Contains(host.ToLowerInvariant())
        Dim b As New MySqlConnectionStringBuilder()
        If trusted Then
            b.UserID = Environment.UserName
            If local Then
                b.Server = If(Environment.GetEnvironmentVariable("ADODB_SOCKET"), "/run/mysqld/mysqld.sock")
                b.ConnectionProtocol = MySqlConnectionProtocol.UnixSocket
            Else
                b.Server = host
                b.Port = port
            End If
        Else
            b.Server = If(local, "127.0.0.1", host)
            b.Port = port
            b.UserID = uid
            b.Password = pwd
        End If
        If database <> "" Then b.Database = database
        If timeout > 0 Then b.ConnectionTimeout = CUInt(timeout)
        b.DefaultCommandTimeout = CUInt(Math.Max(0, mCommandTimeout))
        b.Pooling = False
        b.AllowUserVariables = True
        b.IgnoreCommandTransaction = True
        b.AllowZeroDateTime = False
        b.CharacterSet = "utf8mb4"
        Return b
    End Function

    Public Sub Close()
        If mNative Is Nothing Then Throw New InvalidOperationException("Operation is not allowed when the object is closed.")
        Try
            ' A pending transaction is rolled back silently here, and any rollback error is
            ' swallowed. ADO raises an error when Close is called while a transaction is in
            ' progress.
            If mTransaction IsNot Nothing Then mTransaction.Rollback()
        Catch
        End Try
        mTransaction = Nothing
        mNative.Dispose()
        mNative = Nothing
    End Sub

    ' Runs CommandText (SQL, a table name or a stored procedure); a query gives an open Recordset,
    ' anything else a closed one with RecordsAffected set.
    Public Function Execute(CommandText As String, Optional ByRef RecordsAffected As Object = Nothing, Optional Options As Integer = -1) As Recordset
        Dim affected As Integer
        Dim results = Engine.Run(Me, CommandText, If(Options = -1 OrElse (Options And &HF) = 0, CommandTypeEnum.adCmdUnknown, CType(Options And &HF, CommandTypeEnum)), Nothing, mCommandTimeout, affected)
        RecordsAffected = affected
        Dim rs As New Recordset()
        If Options = -1 OrElse (Options And ExecuteOptionEnum.adExecuteNoRecords) = 0 Then rs.Attach(Me, results, Nothing, "")
        Return rs
    End Function

    Public Function BeginTrans() As Integer
        Dim level As Data.IsolationLevel
        Select Case mIsolationLevel
            Case IsolationLevelEnum.adXactReadUncommitted : level = Data.IsolationLevel.ReadUncommitted
            Case IsolationLevelEnum.adXactRepeatableRead : level = Data.IsolationLevel.RepeatableRead
            Case IsolationLevelEnum.adXactSerializable : level = Data.IsolationLevel.Serializable
            Case Else : level = Data.IsolationLevel.ReadCommitted
        End Select
        If mTransaction IsNot Nothing Then Throw New InvalidOperationException("A transaction is already active on this connection.")
        mTransaction = Native.BeginTransaction(level)
        Return 1
    End Function

    Public Sub CommitTrans()
        If mTransaction Is Nothing Then Throw New InvalidOperationException("No transaction is active.")
        Dim t = mTransaction
        mTransaction = Nothing
        t.Commit()
    End Sub

    Public Sub RollbackTrans()
        If mTransaction Is Nothing Then Throw New InvalidOperationException("No transaction is active.")
        Dim t = mTransaction
        mTransaction = Nothing
        t.Rollback()
    End Sub
End Class
