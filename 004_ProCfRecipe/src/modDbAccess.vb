' Manages one ADO connection to a SQL Server database and takes a monthly copy of that database
' around a processing run. DbOpen builds the connection string, opens the connection with retries
' and keeps the settings. DbPreProcess then claims the InProcess flag in C_MonthlyProcess inside a
' transaction and checks whether the month has changed since LastDateTime. When it has, the
' database is detached, its files are copied under a name suffixed with the old month, and both
' databases are attached. DbAfterProcess clears the flag, stamps LastDateTime and commits the
' transaction that DbPreProcess left open, and DbClose ends everything.
Imports ADODB
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class modDbAccess

    '時限超え等で使用不能となる可能性がある
    Public Con As ADODB.Connection

    ''' <summary>
    ''' These hold the settings of the last successful DbOpen; mDatabase is reused by the USE,
    ''' sp_helpdb, detach and attach statements below.
    ''' </summary>
    Private mServer As String
    Private mTrusted As Boolean
    Private mUid As String
    Private mPwd As String
    Private mDatabase As String
    Private mTimeout As Integer
    ''' <summary>
    ''' Set when DbPreProcess starts, used both for the month comparison and as the new LastDateTime
    ''' in DbAfterProcess.
    ''' </summary>
    Private mPreProcessStartDate As Date

    '接続がオープンかどうか
    Private isConOpen As Boolean

    ''' <summary>
    ''' Blocks the calling thread for the given milliseconds; used for the one-second waits between
    ''' retries.
    ''' </summary>
    Public Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)


    ''' <summary>
    ''' Returns 0 when open, -2 if a connection is already open (Con is left untouched), -1 after
    ''' retries fail with ErrMsg set; timeout is both the provider's Connect Timeout and the length
    ''' of the retry window.
    ''' </summary>
    Function DbOpen(ByRef server As String, ByRef trusted As Boolean, ByRef uid As String, ByRef pwd As String, ByRef database As String, ByRef timeout As Integer, ByRef ErrMsg As String, ByRef SQLTimeout As Integer) As Short

        Dim cmd As String

        ErrMsg = ""

        If isConOpen = True Then
            SetLastError(&HC0B00642, vbNullString)

            DbOpen = -2
            Exit Function
        End If


        Con = New ADODB.Connection

        '===2015.02.20===ADD_START
        '↓クエリのタイムアウト設定を追加
        Con.CommandTimeout = SQLTimeout
        '===2015.02.20===ADD_END

        cmd = "Provider=SQLOLEDB"   'OLE DB Provider version

        cmd = cmd & ";Server=" & server

        ' Trusted uses Windows authentication; otherwise the login name and password go into the
        ' string.
        If trusted = True Then
            cmd = cmd & ";Trusted_Connection=Yes"
        Else
            cmd = cmd & ";UID=" & uid
            cmd = cmd & ";PWD=" & pwd
        End If

        ' With an empty name no Database keyword is sent, so the login's default database is used.
        If database <> "" Then
            cmd = cmd & ";Database=" & database
        End If

        cmd = cmd & ";Connect Timeout=" & timeout

        Con.ConnectionString = cmd

        ' Start of the retry window measured at L0.
        Dim dtCon As Date = Now

        On Error GoTo L0

        Con.Open()
        isConOpen = True

        DbOpen = 0

        '===2013.04.26===ADD_START
        mServer = server
        ' Settings are stored only after Open succeeds, so a failed call keeps the earlier values.
        mTrusted = trusted
        mUid = uid
        mPwd = pwd
        mDatabase = database
        mTimeout = timeout
        '===2013.04.26===ADD_END

        Exit Function


L0:

        ' Whole seconds since the first attempt; while below timeout, wait one second and Resume
        ' reruns Con.Open. With timeout 15, a failure at 3 seconds retries, one at 15 gives up.
        Dim second As Integer = DateDiff(DateInterval.Second, dtCon, Now)

        If second < timeout And second >= 0 Then
            Sleep(1000)
            Resume
        End If

        ' The password is masked in the connection string before it is reported.
        SetLastError(&HC0B00641, Replace(Con.ConnectionString, pwd, "****"))

        ErrMsg = Err.Description

        DbOpen = -1

    End Function

    ''' <summary>
    ''' Does nothing when not open; errors are ignored so a rollback with no transaction pending
    ''' does not stop the close, and uncommitted work from DbPreProcess is discarded.
    ''' </summary>
    Sub DbClose()

        If isConOpen = False Then
            Exit Sub
        End If

        On Error Resume Next

        Con.RollbackTrans()

        Con.Close()
        isConOpen = False
        Con = Nothing

    End Sub

    ''' <summary>
    ''' Returns the month (1 to 12) of LastDateTime when the month has rolled over, 0 when no copy
    ''' is due, -1 on error; only SaveMode "M" is checked, always from the lowest-ID row.
    ''' </summary>
    Private Function DbMonthChangeCheck(ByRef NowDateTime As Date, ByRef ErrMsg As String)

        Dim rs As ADODB.Recordset
        Dim cmd As String
        Dim SaveMode As String
        Dim LastDateTime As Date

        ErrMsg = ""

        On Error GoTo L0


        cmd = "SELECT SaveMode FROM C_CommonInfo WHERE ID = (SELECT MIN(ID) FROM C_CommonInfo)"
        rs = Con.Execute(cmd)
        rs.MoveFirst()
        SaveMode = rs.Fields("SaveMode").Value
        rs.Close()

        If SaveMode <> "M" Then
            DbMonthChangeCheck = 0
            Exit Function
        End If


        cmd = "SELECT LastDateTime FROM C_MonthlyProcess WHERE ID = (SELECT MIN(ID) FROM C_MonthlyProcess)"
        rs = Con.Execute(cmd)
        rs.MoveFirst()

        ' A null LastDateTime means no run has been recorded, so no copy is taken.
        If IsDBNull(rs.Fields("LastDateTime").Value) Then
            '処理実行履歴が無い場合
            rs.Close()
            rs = Nothing
            DbMonthChangeCheck = 0
            Exit Function
        End If

        LastDateTime = rs.Fields("LastDateTime").Value

        rs.Close()
        rs = Nothing

        ' Last run on the 31st of month 3 and now the 1st of month 4 gives 3; the year test also
        ' catches the same month a year later, and a LastDateTime ahead of now gives 0.
        If LastDateTime < NowDateTime And (Year(LastDateTime) <> Year(NowDateTime) Or Month(LastDateTime) <> Month(NowDateTime)) Then
            DbMonthChangeCheck = Month(LastDateTime)
        Else
            DbMonthChangeCheck = 0
        End If

        Exit Function

L0:

        If rs IsNot Nothing Then
            If rs.State <> 0 Then
                rs.Close()
            End If
            rs = Nothing
        End If

        ErrMsg = Err.Description

        DbMonthChangeCheck = -1

    End Function

    ''' <summary>
    ''' Claims the flag with a conditional UPDATE; one updated row means this caller won it. Retries
    ''' each second for WaitingTime seconds and returns 0 on success, -1 on timeout or error; a
    ''' transaction must already be open.
    ''' </summary>
    Private Function DbOnProcessFlagSet() As Short

        Dim cmd As String
        Dim rs As ADODB.Recordset
        Dim WaitingTime As Integer
        Dim NumUpdated As Integer
        Dim DtNow As Date
        Dim sec As Integer

        On Error GoTo L3

        cmd = "SELECT WaitingTime FROM C_MonthlyProcess WHERE ID = (SELECT MIN(ID) FROM C_MonthlyProcess)"
        rs = Con.Execute(cmd)
        rs.MoveFirst()
        WaitingTime = rs.Fields("WaitingTime").Value
        rs.Close()
        rs = Nothing

        NumUpdated = 0
        DtNow = Now

        Do

            ' A failed UPDATE leaves NumUpdated at 0, so it counts as not claimed and the loop
            ' waits.
            On Error Resume Next
            cmd = "UPDATE C_MonthlyProcess SET InProcess = 'True' WHERE InProcess = 'False' AND ID = (SELECT MIN(ID) FROM C_MonthlyProcess)"
            Con.Execute(cmd, NumUpdated)
            On Error GoTo L3

            If NumUpdated = 1 Then
                DbOnProcessFlagSet = 0
                Exit Function
            End If

            sec = DateDiff(DateInterval.Second, DtNow, Now)

            If sec >= WaitingTime Then
                DbOnProcessFlagSet = -1
                Exit Function
            End If

            ' The attempt's transaction is rolled back and a fresh ReadCommitted one begun after
            ' the wait, so the next UPDATE sees any flag another process has committed.
            Con.RollbackTrans()
            cmd = "USE master"
            Con.Execute(cmd)

            Sleep(1000)

            '変更前のDB名に戻す
            On Error Resume Next
            cmd = "USE " & mDatabase
            Con.Execute(cmd)

            Con.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadCommitted
            Con.BeginTrans()

        Loop

        Exit Function


L3:

        If rs IsNot Nothing Then
            If rs.State <> 0 Then
                rs.Close()
            End If
            rs = Nothing
        End If

        DbOnProcessFlagSet = -1

    End Function

    Private Sub DbFilePathGet(ByRef DbPath As String, ByRef LogPath As String)

        Dim rs As ADODB.Recordset
        Dim cmd As String

        On Error GoTo L0


        ' The second result set of sp_helpdb lists the files. The first row is taken as the data
        ' file and the second as the log. On error the paths are left as the caller set them and
        ' the error is passed on to the caller.
        cmd = "exec sp_helpdb '" & mDatabase & "'"
        rs = Con.Execute(cmd)
        rs = rs.NextRecordset()
        rs.MoveFirst()

        DbPath = rs.Fields("filename").Value

        rs.MoveNext()

        LogPath = rs.Fields("filename").Value

        rs.Close()
        rs = Nothing

        Exit Sub


L0:

        ' Saved first so the cleanup cannot overwrite them before Err.Raise hands them to
        ' DbPreProcess.
        Dim PathErrNum As Integer = Err.Number
        Dim PathErrDesc As String = Err.Description

        If rs IsNot Nothing Then
            If rs.State <> 0 Then
                rs.Close()
            End If
            rs = Nothing
        End If

        Err.Raise(PathErrNum, , PathErrDesc)

    End Sub

    ''' <summary>
    ''' Returns 1 after a copy (flag held in a new open transaction), 0 when no copy is due (first
    ''' transaction still open), -1 if the flag was not obtained, -2 if the month check failed, -3
    ''' if copying failed.
    ''' </summary>
    Function DbPreProcess(ByRef ErrMsg As String) As Short

        Dim RetShort As Short
        Dim DBName As String
        Dim SrcDbPath As String
        Dim SrcLogPath As String
        Dim DstDbPath As String
        Dim DstLogPath As String
        Dim DetachCmd As String
        Dim AttachCmd As String
        Dim ErrCode As Integer
        Dim cmd As String

        ErrMsg = ""

        mPreProcessStartDate = Now

        Con.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadCommitted
        Con.BeginTrans()

        RetShort = DbOnProcessFlagSet()

        If RetShort = -1 Then
            Con.RollbackTrans()
            SetLastError(&HC0B00643, vbNullString)
            DbPreProcess = -1
            Exit Function
        End If


        RetShort = DbMonthChangeCheck(mPreProcessStartDate, ErrMsg)

        If RetShort = -1 Then
            SetLastError(&HC0B00644, VB6.Format(mPreProcessStartDate))
            DbPreProcess = -2
            Exit Function
        End If

        If RetShort = 0 Then
            DbPreProcess = 0
            Exit Function
        End If

        On Error GoTo L0

        ' Commits the claimed flag; CREATE DATABASE cannot run inside a user transaction.
        Con.CommitTrans()


        ' ErrCode is advanced before each step so the handler reports the failing step and knows
        ' whether the source is detached.
        ErrCode = &HC0B00645

        ' A database named DB with old month 3 gives DB03.
        DBName = mDatabase & VB6.Format(RetShort, "00")


        ' A database cannot be detached while this connection is using it.
        Con.Execute("USE master")

        ErrCode = &HC0B00646

        SrcDbPath = ""
        SrcLogPath = ""
        ' File paths are read before detaching, while the database is still listed.
        DbFilePathGet(SrcDbPath, SrcLogPath)


        ErrCode = &HC0B00647

        DetachCmd = "EXEC sp_detach_db @dbname = '" & mDatabase & "'"
        Con.Execute(DetachCmd)


        ' Drops a copy left with the same month suffix, for example from a year earlier; a missing
        ' one is ignored.
        On Error Resume Next
        Con.Execute("DROP DATABASE " & DBName)
        On Error GoTo L0


        ErrCode = &HC0B00648

        ' Only the file name part matching the database name is changed, ignoring case, so DB.mdf
        ' becomes DB03.mdf in the same folder.
        DstDbPath = Replace(SrcDbPath, mDatabase & ".mdf", DBName & ".mdf", 1, -1, CompareMethod.Text)
        DstLogPath = Replace(SrcLogPath, mDatabase & "_log.ldf", DBName & "_log.ldf", 1, -1, CompareMethod.Text)
        FileCopy(SrcDbPath, DstDbPath)
        FileCopy(SrcLogPath, DstLogPath)


        ErrCode = &HC0B00649

        ' Attaching turns TRUSTWORTHY off, so it is set again for the original and then for the
        ' copy.
        AttachCmd = "CREATE DATABASE " & mDatabase & " ON (FILENAME = '" & SrcDbPath & "'),(FILENAME = '" & SrcLogPath & "') FOR ATTACH"
        Con.Execute(AttachCmd)


        ErrCode = &HC0B0064A

        AttachCmd = "ALTER DATABASE " & mDatabase & " SET TRUSTWORTHY ON"
        Con.Execute(AttachCmd)


        ErrCode = &HC0B0064B

        AttachCmd = "CREATE DATABASE " & DBName & " ON (FILENAME = '" & DstDbPath & "'),(FILENAME = '" & DstLogPath & "') FOR ATTACH"
        Con.Execute(AttachCmd)


        ErrCode = &HC0B0064C

        AttachCmd = "ALTER DATABASE " & DBName & " SET TRUSTWORTHY ON"
        Con.Execute(AttachCmd)

        ErrCode = &HC0B0064D

        AttachCmd = "USE " & mDatabase
        Con.Execute(AttachCmd)

        ErrCode = &HC0B0064E

        ' Runs the ProcDataTableClear procedure in the original database.
        cmd = "ProcDataTableClear"
        Con.Execute(cmd)

        Con.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadCommitted
        ' Flag set again in a new transaction so DbAfterProcess finds the same state as after the
        ' no-change path.
        Con.BeginTrans()

        cmd = "UPDATE C_MonthlyProcess SET InProcess = 'True' WHERE ID = (SELECT MIN(ID) FROM C_MonthlyProcess)"
        Con.Execute(cmd)

        DbPreProcess = 1 '処理を進める

        Exit Function

L0:

        On Error Resume Next

        ' Only a failure while copying files leaves the source detached, so only then is it
        ' reattached here.
        If ErrCode = &HC0B00648 Then
            AttachCmd = "CREATE DATABASE " & mDatabase & " ON (FILENAME = '" & SrcDbPath & "'),(FILENAME = '" & SrcLogPath & "') FOR ATTACH"
            Con.Execute(AttachCmd)

            AttachCmd = "ALTER DATABASE " & mDatabase & " SET TRUSTWORTHY ON"
            Con.Execute(AttachCmd)
        End If

        ' Errors are ignored from here on; the database, transaction and flag are restored as on
        ' success so DbAfterProcess can still clear the flag.
        Con.Execute("USE " & mDatabase)
        Con.IsolationLevel = ADODB.IsolationLevelEnum.adXactReadCommitted
        Con.BeginTrans()
        cmd = "UPDATE C_MonthlyProcess SET InProcess = 'True' WHERE ID = (SELECT MIN(ID) FROM C_MonthlyProcess)"
        Con.Execute(cmd)

        SetLastError(ErrCode, vbNullString)

        ErrMsg = Err.Description

        DbPreProcess = -3

    End Function

    ''' <summary>
    ''' Clears the flag, sets LastDateTime to the start time only if that moves it forward or fills
    ''' a null, then commits DbPreProcess's transaction; returns 0, or -1 with ErrMsg set.
    ''' </summary>
    Function DbAfterProcess(ByRef ErrMsg As String, ByRef SQLTimeout As Integer) As Short

        Dim cmd As New ADODB.Command
        Dim cmd2 As New ADODB.Command

        '===2015.02.20===ADD_START
        '↓クエリのタイムアウト設定を追加
        cmd.CommandTimeout = SQLTimeout
        cmd2.CommandTimeout = SQLTimeout
        '===2015.02.20===ADD_END

        On Error GoTo L0

        cmd.ActiveConnection = Con
        cmd.CommandText = "UPDATE C_MonthlyProcess SET InProcess = 'False' WHERE ID = (SELECT MIN(ID) FROM C_MonthlyProcess)"
        cmd.Execute()

        cmd2.ActiveConnection = Con
        cmd2.CommandText = "UPDATE C_MonthlyProcess SET LastDateTime = ? WHERE (LastDateTime < ? OR LastDateTime IS NULL) AND ID = (SELECT MIN(ID) FROM C_MonthlyProcess)"
        ' Both ? markers take the same start time.
        cmd2.Parameters(0).Value = mPreProcessStartDate
        cmd2.Parameters(1).Value = mPreProcessStartDate
        cmd2.Execute()

        Con.CommitTrans()

        cmd = Nothing
        cmd2 = Nothing

        DbAfterProcess = 0

        Exit Function

L0:

        cmd = Nothing
        cmd2 = Nothing

        SetLastError(&HC0B0064F, vbNullString)

        ErrMsg = Err.Description

        DbAfterProcess = -1

    End Function

    ''' <summary>
    ''' Returns 0 when DataType suits the tag's stored Type, 1 when it does not, -1 when the lookup
    ''' fails, for example an unknown tag. Type A takes numeric and time types, D only Bit, S only
    ''' String, any other Type nothing; type D with Float gives 1.
    ''' </summary>
    Public Function DbTagTypeCheck(ByRef TagName As String, ByRef DataType As String)

        Dim rs As ADODB.Recordset
        Dim cmd As String
        Dim TagType As String
        Dim tagCmd As New ADODB.Command

        On Error GoTo L24

        cmd = "SELECT [Type] FROM [T_TagName] WHERE [TagName] = ?"
        tagCmd.ActiveConnection = Con
        ' The new Command gets the connection's query timeout.
        tagCmd.CommandTimeout = Con.CommandTimeout
        tagCmd.CommandText = cmd
        tagCmd.Parameters(0).Value = TagName
        rs = tagCmd.Execute()
        rs.MoveFirst()
        TagType = rs.Fields("Type").Value
        rs.Close()
        rs = Nothing

        Select Case TagType
            Case "A"

                Select Case DataType
                    Case "16Bit(Signed)", "16Bit(UnSigned)", "16Bit(BCD)", "16Bit(HEX)" _
                    , "32Bit(Signed)", "32Bit(UnSigned)", "32Bit(BCD)", "32Bit(HEX)" _
                    , "Float" _
                    , "Double" _
                    , "8Bit(Signed)", "8Bit(UnSigned)", "8Bit(HEX)", "8Bit(BCD)"
                        DbTagTypeCheck = 0
                    Case "TIME", "TIME_OF_DAY", "DATE", "DATE_AND_TIME"
                        DbTagTypeCheck = 0
                    Case Else
                        DbTagTypeCheck = 1
                End Select
            Case "D"
                If DataType = "Bit" Then
                    DbTagTypeCheck = 0
                Else
                    DbTagTypeCheck = 1
                End If

            Case "S"
                If DataType = "String" Then
                    DbTagTypeCheck = 0
                Else
                    DbTagTypeCheck = 1
                End If

            Case Else
                DbTagTypeCheck = 1

        End Select

        ' Only a mismatch is reported here; lookup errors are reported in L24.
        If DbTagTypeCheck = 1 Then
            SetLastError(&HC0B00686, TagName, TagType, DataType)
        End If


        Exit Function

L24:

        If rs IsNot Nothing Then
            If rs.State <> 0 Then
                rs.Close()
            End If
            rs = Nothing
        End If

        SetLastError(&HC0B00687, TagName)

        DbTagTypeCheck = -1

    End Function

End Class
