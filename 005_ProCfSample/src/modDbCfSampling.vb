Option Strict Off
Option Explicit On
''' <summary>
''' Sends one converted sampling CSV file to the database in a single call to the stored procedure
''' ProcCfSamplingSave. The whole file is read into a byte array, and a command timeout is derived
''' from its count of carriage returns. The bytes then go up as one long binary parameter together
''' with the action, station and group keys. File errors and database errors take separate labels,
''' so the caller can tell them apart by the return value.
''' </summary>
Module modDbCfSampling
    '********************************************************************************
    ' Procedure Name: DbCfSamplingSave
    ' Function:       Saves one sampling CSV converted from a CF card file to the DB through
    '                 the stored procedure ProcCfSamplingSave
    ' Inputs:         ActionId, StationName, Group (0 for GP's LOG folder), CsvPath, SQLTimeout,
    '                 insertAsString
    ' Outputs:        ErrMsg; returns 0, -1 file error, -2 DB error
    '********************************************************************************
    Public Function DbCfSamplingSave( _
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
        ' Until the file has been read, any error, including an empty file, goes to Failure1 and
        ' returns -1. blnFileOpen tells that label whether the file still needs closing.
        On Error GoTo Failure1
        lngNumber = FreeFile()
        FileOpen(lngNumber, CsvPath, OpenMode.Binary, OpenAccess.Read)
        blnFileOpen = True
        lngLength = LOF(lngNumber)
        If lngLength <= 0 Then
            FileClose(lngNumber)
            blnFileOpen = False
            GoTo Failure1
        End If
        ' FileGet fills the whole array from the start of the file, so sizing the array to the
        ' file length reads every byte.
        ReDim bytCsv(0 To lngLength - 1)
        FileGet(lngNumber, bytCsv)
        FileClose(lngNumber)
        blnFileOpen = False

        ' As DbSramSamplingSave: SQLTimeout seconds per data row (CR after the header row).
        i = 1
        ' The scan covers every byte except the first. The first CR closes the header row and adds
        ' nothing, and each later CR adds SQLTimeout. Example: with SQLTimeout 30, a header and
        ' three rows each ending in CR give four CRs and a timeout of 90 seconds.
        intCr = 0
        intTimeout = 0
        While i <> lngLength
            If bytCsv(i) = 13 Then
                intCr += 1
                ' Once another step would pass 32767, the timeout is pinned at 32767 and the scan
                ' stops, which keeps the value in 16-bit range.
                If 32767 - intTimeout < SQLTimeout Then
                    intTimeout = 32767
                    Exit While
                ElseIf intCr > 1 Then
                    intTimeout += SQLTimeout
                End If
            End If
            i += 1
        End While
        ' A file with only a header row, or with no CR at all, still gets one SQLTimeout.
        If intTimeout = 0 Then
            intTimeout = SQLTimeout
        End If

        ' From here on, errors go to Failure2 and return -2.
        On Error GoTo Failure2
        cmdTmp = New ADODB.Command
        cmdTmp.ActiveConnection = modDbAccess.Con
        cmdTmp.CommandText = "ProcCfSamplingSave"
        cmdTmp.CommandTimeout = intTimeout
        cmdTmp.Parameters.Append(cmdTmp.CreateParameter("@ActionID", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 8000))
        cmdTmp.Parameters("@ActionID").Value = ActionId
        cmdTmp.Parameters.Append(cmdTmp.CreateParameter("@StationName", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 8000))
        cmdTmp.Parameters("@StationName").Value = StationName
        cmdTmp.Parameters.Append(cmdTmp.CreateParameter("@Group", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput))
        cmdTmp.Parameters("@Group").Value = Group
        ' The binary parameter is sized to the exact byte count of the file.
        cmdTmp.Parameters.Append(cmdTmp.CreateParameter("@csv", ADODB.DataTypeEnum.adLongVarBinary, ADODB.ParameterDirectionEnum.adParamInput, UBound(bytCsv) - LBound(bytCsv) + 1))
        cmdTmp.Parameters("@csv").Value = bytCsv
        cmdTmp.Parameters.Append(cmdTmp.CreateParameter("@SQLTimeout", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput))
        cmdTmp.Parameters("@SQLTimeout").Value = SQLTimeout
        cmdTmp.Parameters.Append(cmdTmp.CreateParameter("@insertAsString", ADODB.DataTypeEnum.adBoolean, ADODB.ParameterDirectionEnum.adParamInput))
        cmdTmp.Parameters("@insertAsString").Value = insertAsString
        ' The options combine "no records returned" with "command is a stored procedure", so
        ' CommandText is taken as a procedure name.
        cmdTmp.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords + ADODB.CommandTypeEnum.adCmdStoredProc)
        cmdTmp = Nothing
        DbCfSamplingSave = 0
        Exit Function

Failure1:
        If blnFileOpen = True Then
            FileClose(lngNumber)
        End If
        strErrParams(0) = CsvPath
        SetLastError(&HC0B00650, strErrParams)
        ErrMsg = Err.Description
        DbCfSamplingSave = -1
        Exit Function

' Group is turned into text so that all four message arguments are strings.
Failure2:
        cmdTmp = Nothing
        strFieldParams(0) = ActionId
        strFieldParams(1) = StationName
        strFieldParams(2) = Microsoft.VisualBasic.Compatibility.VB6.Format(Group)
        strFieldParams(3) = CsvPath
        SetLastError(&HC0B00651, strFieldParams)
        ErrMsg = Err.Description
        DbCfSamplingSave = -2
        Exit Function

    End Function

End Module
