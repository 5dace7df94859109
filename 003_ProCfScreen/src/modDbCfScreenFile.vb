' Saves one screen-file record into a per-action SQL Server table and returns 0 on success, -1 if
' reading the file fails and -2 if any database step fails. When SaveMethod is "D", the file at
' FilePath is first read whole into a byte array. The code then counts sysobjects rows for the
' table name built from ActionId and creates the table when none exist. A single row is added
' through an ADO recordset on that table's shared connection. Each error handler passes details to
' SetLastError, copies Err.Description into ErrMsg and closes whatever its flags mark as still
' open.
Option Strict Off
Option Explicit On

Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Module modDbCfScreenFile

    Public Function DbCfScreenFileSave(ByRef ActionId As String, _
                                       ByRef DateTime As Date, _
                                       ByRef StationName As String, _
                                       ByRef FileName As String, _
                                       ByRef FilePath As String, _
                                       ByRef SaveMethod As String, _
                                       ByRef ErrMsg As String, _
                                       ByRef SQLTimeout As Integer, _
                                       ByRef modDbAccess As modDbAccess) As Object

        ErrMsg = ""

        Dim strFunctionName As String
        Dim strErrDetail(0) As String
        Dim intRc As Integer
        Dim intFileNo As Integer
        Dim ilngFileSize As Integer
        Dim abytImageData() As Byte

        Dim blnCloseFile As Boolean
        Dim blnCloseRs As Boolean
        'Status - Successful()
        intRc = 0

        blnCloseFile = False
        blnCloseRs = False

        ' If the file is empty, this single zero byte is what gets stored in Image.
        ReDim abytImageData(0)

        ' Errors raised while reading the file go to the -1 handler.
        On Error GoTo DbCfScreenFileSave_Err_OpenEdFile

        If SaveMethod = "D" Then

            strFunctionName = "Open File: " & FilePath

            intFileNo = FreeFile
            FileOpen(intFileNo, FilePath, OpenMode.Binary, OpenAccess.Read, OpenShare.Default)
            ' Tells the -1 handler whether the file number still needs closing.
            blnCloseFile = True

            ilngFileSize = LOF(intFileNo)

            If ilngFileSize > 0 Then

                ' An upper bound of size minus one makes the length equal the file size, so 1024
                ' bytes gives indices 0 to 1023 and FileGet fills the array exactly.
                ReDim abytImageData(ilngFileSize - 1)

                FileGet(intFileNo, abytImageData)

            End If

            FileClose(intFileNo)
            blnCloseFile = False
        End If

        ' From here on, any failure goes to the -2 handler.
        On Error GoTo DbCfScreenFileSave_Err_InsertRs

        Dim strTableName As String
        Dim myCmd As New Command
        Dim myRs As New Recordset
        Dim lngRowCount As Integer

        strFunctionName = "Insert CfScreenFile Record: ActionId: " & ActionId & " FileName: " & FileName
            ' Each ActionId gets its own table, so ActionId "A1" gives D_CfScreenFile_A1.
            strTableName = "D_CfScreenFile_" & ActionId

            'Create simple help file table there is not
            myCmd.CommandText = "SELECT count(*) FROM sysobjects WHERE name = '" & Replace(strTableName, "'", "''") & "'"
            myCmd.ActiveConnection = modDbAccess.Con
            myCmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        myCmd.CommandTimeout = SQLTimeout

        myRs.Open(myCmd)
        blnCloseRs = True

        ' count(*) always returns exactly one row, so MoveFirst lands on the count.
        myRs.MoveFirst()
            lngRowCount = myRs.Fields(0).Value
            myRs.Close()
            blnCloseRs = False

            ' A count of zero means the table is missing. FilePath and Image are nullable because
            ' each row fills only one of them.
            If lngRowCount < 1 Then
                'Create table on demand - 25/09/2012 _ IS 03.13.06
                myCmd.CommandText = "CREATE TABLE [dbo].[" & Replace(strTableName, "]", "]]") & "](" _
            & "[ID] [int] IDENTITY(1,1) NOT NULL," _
            & "[Datetime] [datetime] NOT NULL," _
            & "[StationName] [nvarchar](32) NOT NULL," _
            & "[FileName] [nvarchar](256) NOT NULL," _
            & "[FilePath] [nvarchar](260) NULL," _
            & "[Image] [varbinary](max) NULL, " _
            & "CONSTRAINT [PK_" & Replace(strTableName, "]", "]]") & "] PRIMARY KEY CLUSTERED " _
            & "([ID] ASC)WITH (PAD_INDEX  = OFF, IGNORE_DUP_KEY = OFF) ON [PRIMARY]) ON [PRIMARY]"
                myCmd.Execute(, , ADODB.ExecuteOptionEnum.adExecuteNoRecords)

            End If


        'Get, update, save table record - ADO Recordset
        myRs.Open("[" & Replace(strTableName, "]", "]]") & "]", modDbAccess.Con, 1, 3, 2)
        ' Lets the -2 handler cancel a pending AddNew and close the recordset.
        blnCloseRs = True

        myRs.AddNew()

        myRs.Fields("Datetime").Value = DateTime
        myRs.Fields("StationName").Value = StationName
            myRs.Fields("FileName").Value = FileName

            ' Method "D" stores the bytes and leaves FilePath null. Any other method stores only
            ' the path.
            If SaveMethod = "D" Then
                myRs.Fields("Image").AppendChunk(abytImageData)
            Else
                myRs.Fields("FilePath").Value = FilePath
            End If

            myRs.Update()

        myCmd = Nothing
        myRs.Close()
        blnCloseRs = False

        myRs = Nothing

        DbCfScreenFileSave = 0 'Status = Successful

        Exit Function

DbCfScreenFileSave_Err_OpenEdFile:
        ' The file is closed only if it was opened before the failure.
        If blnCloseFile Then FileClose(intFileNo)

        ReDim strErrDetail(0)
        strErrDetail(0) = FilePath

        SetLastError(-1062205868, strErrDetail)
        ErrMsg = Err.Description
        DbCfScreenFileSave = -1    'Status = Failed - OpenFile

        Exit Function

DbCfScreenFileSave_Err_InsertRs:
        myCmd = Nothing
        If blnCloseRs Then
            ' A row left pending by AddNew is cancelled before closing.
            If myRs.EditMode = EditModeEnum.adEditAdd Then myRs.CancelUpdate()
            myRs.Close()
        End If

        myRs = Nothing

        ' Six detail slots, indices 0 to 5, in parameter order.
        ReDim strErrDetail(5)
        strErrDetail(0) = ActionId
        strErrDetail(1) = VB6.Format(DateTime)
        strErrDetail(2) = StationName
        strErrDetail(3) = FileName
        strErrDetail(4) = FilePath
        strErrDetail(5) = SaveMethod

        SetLastError(-1062205867, strErrDetail)
        ErrMsg = Err.Description
        DbCfScreenFileSave = -2    'Status = Failed - InsertRs

    End Function

End Module
