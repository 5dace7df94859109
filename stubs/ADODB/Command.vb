' Stands in for ADODB.Command, Parameters and Parameter: SQL text with "?" markers (parameters
' appended or derived from the markers) or a stored procedure called by position, with output
' parameters read back after the call.
Public Class Command
    Private mText As String = ""
    Private mType As CommandTypeEnum = CommandTypeEnum.adCmdUnknown
    Private mTimeout As Integer = 30
    Private mConn As Connection
    Private ReadOnly mParameters As New Parameters(Me)

    Public Property CommandText As String
        Get
            Return mText
        End Get
        Set(value As String)
            mText = If(value, "")
            mParameters.TextChanged()
        End Set
    End Property

    Public Property CommandType As CommandTypeEnum
        Get
            Return mType
        End Get
        Set(value As CommandTypeEnum)
            mType = value
        End Set
    End Property

    Public Property CommandTimeout As Integer
        Get
            Return mTimeout
        End Get
        Set(value As Integer)
            mTimeout = value
        End Set
    End Property

    Public Property ActiveConnection As Connection
        Get
            Return mConn
        End Get
        Set(value As Connection)
            mConn = value
        End Set
    End Property

    ''' <summary>
    ''' A connection string passed here fails the DirectCast with InvalidCastException in this stub,
    ''' whereas ADO's ActiveConnection also accepts a connection string and opens a connection from
    ''' it.
    ''' </summary>
    Public Sub let_ActiveConnection(value As Object)
        mConn = DirectCast(value, Connection)
    End Sub

    Public ReadOnly Property Parameters As Parameters
        Get
            Return mParameters
        End Get
    End Property

    Public Function CreateParameter(Optional Name As String = "", Optional Type As DataTypeEnum = DataTypeEnum.adEmpty, _
                                    Optional Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput, _
                                    Optional Size As Integer = 0, Optional Value As Object = Nothing) As Parameter
        Dim p As New Parameter() With {.Name = If(Name, ""), .Type = Type, .Direction = Direction, .Size = Size}
        If Value IsNot Nothing AndAlso Not TypeOf Value Is Reflection.Missing Then p.Value = Value
        Return p
    End Function

    ' Options may carry a CommandTypeEnum value (e.g. adCmdStoredProc) that overrides CommandType.
    Public Function Execute(Optional ByRef RecordsAffected As Object = Nothing, Optional ByRef Parameters As Object = Nothing, _
                            Optional Options As Integer = -1) As Recordset
        If Parameters IsNot Nothing AndAlso TypeOf Parameters Is Array Then
            Dim i = 0
            For Each v In DirectCast(Parameters, Array)
                mParameters.Item(i).Value = v
                i += 1
            Next
        End If
        Dim affected As Integer
        Dim results = Run(Options, affected)
        RecordsAffected = affected
        If Options <> -1 AndAlso (Options And ExecuteOptionEnum.adExecuteNoRecords) <> 0 Then Return Nothing
        Dim rs As New Recordset()
        rs.Attach(mConn, results, Nothing, "")
        Return rs
    End Function

    Friend Function Run(options As Integer, ByRef affected As Integer) As List(Of ResultSet)
        If mConn Is Nothing Then Throw New InvalidOperationException("The connection cannot be used to perform this operation. It is either closed or invalid in this context.")
        Dim type = mType
        If options <> -1 AndAlso (options And &HF) <> 0 Then type = CType(options And &HF, CommandTypeEnum)
        Return Engine.Run(mConn, mText, type, mParameters.List, mTimeout, affected)
    End Function
End Class

Public Class Parameters
    Private ReadOnly mCmd As Command
    Friend ReadOnly List As New List(Of Parameter)
    Private mDerived As Boolean

    Friend Sub New(cmd As Command)
        mCmd = cmd
    End Sub

    Friend Sub TextChanged()
        If mDerived Then List.Clear()
        mDerived = False
    End Sub

    Public Sub Append([Object] As Object)
        If mDerived Then List.Clear()
        mDerived = False
        List.Add(DirectCast([Object], Parameter))
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Derive()
            Return List.Count
        End Get
    End Property

    ' Like the provider, "?" markers in the text give input parameters when none were appended.
    Private Sub Derive()
        If List.Count > 0 Then Return
        Dim n = Engine.CountMarkers(mCmd.CommandText)
        For i = 1 To n
            List.Add(New Parameter() With {.Type = DataTypeEnum.adVariant, .Direction = ParameterDirectionEnum.adParamInput})
        Next
        mDerived = n > 0
    End Sub

    Default Public ReadOnly Property Item(Index As Object) As Parameter
        Get
            Derive()
            If TypeOf Index Is String Then
                For Each p In List
                    If String.Equals(p.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return p
                Next
            Else
                Dim i = CInt(Index)
                If i >= 0 AndAlso i < List.Count Then Return List(i)
            End If
            Throw New IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.")
        End Get
    End Property
End Class

Public Class Parameter
    Private mValue As Object = DBNull.Value

    Public Property Name As String = ""
    Public Property Type As DataTypeEnum
    Public Property Direction As ParameterDirectionEnum = ParameterDirectionEnum.adParamInput
    Public Property Size As Integer

    Public Property Value As Object
        Get
            Return mValue
        End Get
        Set(v As Object)
            mValue = ToType(v)
        End Set
    End Property

    ' Values take the parameter's declared type, as ADO converts them.
    Friend Function ToType(v As Object) As Object
        If v Is Nothing OrElse TypeOf v Is DBNull OrElse TypeOf v Is Reflection.Missing Then Return DBNull.Value
        Select Case Type
            Case DataTypeEnum.adInteger : Return CInt(v)
            Case DataTypeEnum.adSmallInt : Return CShort(v)
            Case DataTypeEnum.adBigInt : Return CLng(v)
            Case DataTypeEnum.adDouble : Return CDbl(v)
            Case DataTypeEnum.adSingle : Return CSng(v)
            Case DataTypeEnum.adBoolean : Return CBool(v)
            Case DataTypeEnum.adDate, DataTypeEnum.adDBTimeStamp : Return CDate(v)
            Case DataTypeEnum.adChar, DataTypeEnum.adWChar, DataTypeEnum.adVarChar, DataTypeEnum.adVarWChar, DataTypeEnum.adLongVarChar, DataTypeEnum.adLongVarWChar
                Return CStr(v)
            Case DataTypeEnum.adBinary, DataTypeEnum.adVarBinary, DataTypeEnum.adLongVarBinary
                Return CType(v, Byte())
            Case Else : Return v
        End Select
    End Function
End Class
