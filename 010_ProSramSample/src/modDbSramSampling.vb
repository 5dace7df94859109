' Reads a CSV file into a byte array, derives a command timeout from its row count, and sends the
' bytes with the identifying values to the stored procedure ProcSramSamplingSave over the ADO
' connection in the modDbAccess argument. File errors and empty files go to one handler, which
' returns -1. Database errors go to a second handler, which returns -2. Success returns 0. Both
' handlers record the failure through SetLastError and copy Err.Description into ErrMsg.
Option Strict Off
Option Explicit On
Module modDbSramSampling
    '********************************************************************************
    ' Procedure Name: DbSramSamplingSave
    ' Function:       Save Sample to DB Procedure
    ' Inputs:         ActionId              - Action ID
    '                 StationName           - StationName (CE number)
    '                 Group                 - Hole group number
    '                 CsvPath               - csv file path
    '                 SQLTimeout            - SQL Timeout
    '                 insertAsString        - var representation or not
    ' Outputs:        ErrMsg                - error message
    '                 Function value        - None-zero indicates failure condition
    '********************************************************************************
    Public Function DbSramSamplingSave( _
        ByRef ActionId As String, _
        ByRef StationName As String, _
        ByRef Group As Short, _
        ByRef CsvPath As String, _
        ByRef ErrMsg As String, _
        ByRef SQLTimeout As Integer, _
        ByRef insertAsString As Boolean, _
        ByRef modDbAccess As modDbAccess _
        )

        Dim strErrParams(0) As String
        Dim strFieldParams(3) As String
        Dim strProcName As String
        Dim lngNumber As Integer
        Dim lngLength As Integer
        Dim i As Integer
        Dim intCr As Integer
        Dim intTimeout As Integer
        Dim bytCsv() As Byte
        Dim blnFileOpen As Boolean
        Dim cmdTmp As ADODB.Command

        ErrMsg = ""
        blnFileOpen = False
        On Error GoTo Failure1
        lngNumber = FreeFile
        FileOpen(lngNumber, CsvPath, OpenMode.Binary, OpenAccess.Read)
        blnFileOpen = True
        lngLength = LOF(lngNumber)
        ' An empty file is closed and sent to Failure1, so it is reported like a file-open failure
        ' and returns -1.
        If lngLength <= 0 Then
            On Error GoTo Failure1
            FileClose(lngNumber)
            blnFileOpen = False
            GoTo Failure1
        End If
        ' The array is sized to the file length, so FileGet reads the whole file in one call.
        ReDim bytCsv(0 To lngLength - 1)
        FileGet(lngNumber, bytCsv)
        FileClose(lngNumber)
        blnFileOpen = False

        'Count number of rows with CR
        i = 1
        intCr = 0
        intTimeout = 0
        ' Scans bytes 1 to lngLength-1, so byte 0 is never checked. Each CR after the first (the
        ' header row) adds SQLTimeout. For example, with a header and two data rows each ending in
        ' CR and SQLTimeout 30, there are 3 CRs and the timeout is 60.
        While i <> lngLength
            If bytCsv(i) = 13 Then    'Carriage return
                intCr += 1
                ' Caps the total at 32767 before an addition would pass it. For example, if
                ' intTimeout is 32750 and SQLTimeout is 30, then 17 < 30, so the timeout becomes
                ' 32767 and scanning stops.
                If 32767 - intTimeout < SQLTimeout Then
                    intTimeout = 32767
                    Exit While
                ElseIf intCr > 1 Then   'First row is always column name
                    intTimeout += SQLTimeout
                End If
            End If
            i += 1
        End While
        ' With at most one CR, no row time was added, so the plain SQLTimeout is used.
        If intTimeout = 0 Then
            intTimeout = SQLTimeout
        End If

        'save to DB
        On Error GoTo Failure2
        ' From here on, errors go to Failure2, which separates database failures from file
        ' failures.
        strProcName = "ProcSramSamplingSave"
        cmdTmp = New ADODB.Command
        cmdTmp.ActiveConnection = modDbAccess.Con
        cmdTmp.CommandText = strProcName
        cmdTmp.CommandTimeout = intTimeout

        cmdTmp.Parameters.Append(cmdTmp.CreateParameter("@ActionID", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 8000))
        cmdTmp.Parameters("@ActionID").Value = ActionId
        cmdTmp.Parameters.Append(cmdTmp.CreateParameter("@StationName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 8000))
        cmdTmp.Parameters("@StationName").Value = StationName
        cmdTmp.Parameters.Append(cmdTmp.CreateParameter("@Group", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput))
        cmdTmp.Parameters("@Group").Value = Group
        cmdTmp.Parameters.Append(cmdTmp.CreateParameter("@csv", ADODB.DataTypeEnum.adLongVarBinary, ADODB.ParameterDirectionEnum.adParamInput, UBound(bytCsv) - LBound(bytCsv) + 1))
        cmdTmp.Parameters("@csv").Value = bytCsv
        cmdTmp.Parameters.Append(cmdTmp.CreateParameter("@SQLTimeout", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput))
        ' The unscaled SQLTimeout is also passed to the procedure, apart from the derived command
        ' timeout.
        cmdTmp.Parameters("@SQLTimeout").Value = SQLTimeout
        cmdTmp.Parameters.Append(cmdTmp.CreateParameter("@insertAsString", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput))
        cmdTmp.Parameters("@insertAsString").Value = insertAsString
        ' Adding adCmdStoredProc makes CommandText a procedure name, and adExecuteNoRecords means
        ' no recordset is built.
        cmdTmp.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords + ADODB.CommandTypeEnum.adCmdStoredProc)
        cmdTmp = Nothing
        DbSramSamplingSave = 0
        Exit Function

Failure1:
        ' Closes the file only if it is still open, because the empty-file path has already closed
        ' it.
        If blnFileOpen = True Then
            FileClose(lngNumber)
        End If

        ReDim strErrParams(0)
        strErrParams(0) = CsvPath
        SetLastError(ProSramErrCode.ErrFileOpen, strErrParams)
        ErrMsg = Err.Description
        DbSramSamplingSave = -1
        Exit Function

Failure2:
        cmdTmp = Nothing
        ReDim strFieldParams(3)
        strFieldParams(0) = ActionId
        strFieldParams(1) = StationName
        ' Group is formatted as text so all four values fit the string array given to
        ' SetLastError.
        strFieldParams(2) = Microsoft.VisualBasic.Compatibility.VB6.Format(Group)
        strFieldParams(3) = CsvPath
        SetLastError(ProSramErrCode.ErrExcuteStProc, strFieldParams)
        ErrMsg = Err.Description
        DbSramSamplingSave = -2
        Exit Function

    End Function

End Module

Module modDebugFunction
    ''' <summary>
    ''' The body is empty, so calling it has no effect.
    ''' </summary>
    Public Sub OutputExceptionMessage(ByVal strFunctionName As String)

    End Sub
End Module
