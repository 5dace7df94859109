Imports Xunit

' 004's modDbAccess, shared by the actions, against the running MariaDB database MESActionDB.
Public Class DbAccessTests

    ''' <summary>
    ''' Opens the named database with the fixed test server, the True flag and an empty user and
    ''' password, and fails the test unless DbOpen returns 0. The caller must DbClose the returned
    ''' object.
    ''' </summary>
    Private Function OpenDb(ByVal database As String, Optional ByVal timeout As Integer = 5) As modDbAccess
        Dim db As New modDbAccess
        Dim errMsg As String = ""
        Assert.Equal(0S, db.DbOpen("(local)\SQLEXPRESS", True, "", "", database, timeout, errMsg, 30))
        Return db
    End Function

    ''' <summary>
    ''' Returns the first field of the first row and closes the recordset, so each query passed here
    ''' is expected to yield at least one row.
    ''' </summary>
    Private Function Scalar(ByVal db As modDbAccess, ByVal sql As String) As Object
        Dim rs As ADODB.Recordset = db.Con.Execute(sql)
        rs.MoveFirst()
        Scalar = rs.Fields(0).Value
        rs.Close()
    End Function

    <Fact>
    Public Sub DbOpenFailsWithMinusOneOnAWrongDatabase()
        Dim db As New modDbAccess
        Dim errMsg As String = ""
        ' A one-second timeout keeps the wrong-name attempt short. The failure comes back as -1,
        ' and its code is recorded for GetLastError.
        Assert.Equal(-1S, db.DbOpen("(local)\SQLEXPRESS", True, "", "", "NoSuchDb", 1, errMsg, 30))
        Dim code As Integer, texts() As String = Nothing
        GetLastError(code, texts)
        Assert.Equal(&HC0B00641, code)
    End Sub

    <Fact>
    Public Sub DailyModeClaimsAndReleasesTheInProcessFlag()
        Dim db = OpenDb("MESActionDB")
        Dim errMsg As String = ""
        Try
            ' Daily mode with a free flag makes DbPreProcess return 0 and only claim the InProcess
            ' flag. DbAfterProcess then releases the flag and stamps LastDateTime.
            db.Con.Execute("UPDATE C_CommonInfo SET SaveMode = 'D'")
            db.Con.Execute("UPDATE C_MonthlyProcess SET InProcess = 'False'")
            Assert.Equal(0S, db.DbPreProcess(errMsg))
            Assert.True(CBool(Scalar(db, "SELECT InProcess FROM C_MonthlyProcess")))
            Assert.Equal(0S, db.DbAfterProcess(errMsg, 30))
            Assert.False(CBool(Scalar(db, "SELECT InProcess FROM C_MonthlyProcess")))
            Assert.False(IsDBNull(Scalar(db, "SELECT LastDateTime FROM C_MonthlyProcess")))
        Finally
            db.DbClose()
        End Try
    End Sub

    <Fact>
    Public Sub MonthlyModeCopiesTheDatabaseWhenTheMonthChanged()
        ' A LastDateTime one month back makes the month look changed. The copy is named after the
        ' database plus that month as two digits; a run in March names it MESActionDB02.
        Dim last As Date = DateAdd(DateInterval.Month, -1, Now)
        Dim copyName As String = "MESActionDB" & Format(Month(last), "00")
        Dim db = OpenDb("MESActionDB")
        Dim errMsg As String = ""
        Try
            db.Con.Execute("DROP TABLE IF EXISTS D_DbAccessTest")
            ' A throwaway table with two rows gives something to find in the copy and to see
            ' emptied in the live database.
            db.Con.Execute("CREATE TABLE [dbo].[D_DbAccessTest]([ID] [int] IDENTITY(1,1) NOT NULL, [Name] [nvarchar](32) NULL, CONSTRAINT [PK_D_DbAccessTest] PRIMARY KEY CLUSTERED ([ID] ASC)WITH (PAD_INDEX  = OFF, IGNORE_DUP_KEY = OFF) ON [PRIMARY]) ON [PRIMARY]")
            db.Con.Execute("INSERT INTO D_DbAccessTest (Name) VALUES ('first'), ('second')")
            db.Con.Execute("UPDATE C_CommonInfo SET SaveMode = 'M'")
            db.Con.Execute("UPDATE C_MonthlyProcess SET InProcess = 'False', LastDateTime = '" & Format(last, "yyyy-MM-dd HH:mm:ss") & "'")

            ' Monthly mode with a changed month makes DbPreProcess return 1 rather than 0.
            Assert.Equal(1S, db.DbPreProcess(errMsg))
            Assert.Equal(0S, db.DbAfterProcess(errMsg, 30))

            ' The copy holds the rows from before the clear; the live database goes on, its data tables emptied.
            Dim copy = OpenDb(copyName)
            Assert.Equal(2L, CLng(Scalar(copy, "SELECT COUNT(*) FROM D_DbAccessTest")))
            Assert.Equal("second", Scalar(copy, "SELECT Name FROM D_DbAccessTest WHERE ID = 2"))
            Assert.Equal("M", Scalar(copy, "SELECT SaveMode FROM C_CommonInfo"))
            copy.DbClose()
            Assert.Equal(0L, CLng(Scalar(db, "SELECT COUNT(*) FROM D_DbAccessTest")))
            db.Con.Execute("INSERT INTO D_DbAccessTest (Name) VALUES ('third')")
            Assert.Equal(1L, CLng(Scalar(db, "SELECT COUNT(*) FROM D_DbAccessTest")))
            Assert.False(CBool(Scalar(db, "SELECT InProcess FROM C_MonthlyProcess")))
            ' DbAfterProcess leaves LastDateTime in the current month.
            Assert.Equal(Month(Now), Month(Scalar(db, "SELECT LastDateTime FROM C_MonthlyProcess")))
        Finally
            ' Restores daily mode and drops the test table and the copy even when an assertion
            ' failed, so the next test starts from the same state.
            db.Con.Execute("UPDATE C_CommonInfo SET SaveMode = 'D'")
            db.Con.Execute("DROP TABLE IF EXISTS D_DbAccessTest")
            db.Con.Execute("DROP DATABASE IF EXISTS " & copyName)
            db.DbClose()
        End Try
    End Sub

    <Fact>
    Public Sub DbTagTypeCheckReadsTheTagType()
        Dim db = OpenDb("MESActionDB")
        Try
            db.Con.Execute("DELETE FROM T_TagName WHERE TagName = 'DbAccessTestTag'")
            ' The tag is stored with type D. A Bit check returns 0 and a Float check returns 1,
            ' each recording its own error code. An unknown tag returns -1 and records a different
            ' code.
            db.Con.Execute("INSERT INTO T_TagName (TagName, Description, Type) VALUES ('DbAccessTestTag', 'test', 'D')")
            Dim code As Integer, texts() As String = Nothing
            Assert.Equal(0, db.DbTagTypeCheck("DbAccessTestTag", "Bit"))
            Assert.Equal(1, db.DbTagTypeCheck("DbAccessTestTag", "Float"))
            GetLastError(code, texts)
            Assert.Equal(&HC0B00686, code)
            Assert.Equal(-1, db.DbTagTypeCheck("NoSuchTag", "Bit"))
            GetLastError(code, texts)
            Assert.Equal(&HC0B00687, code)
        Finally
            ' Removing the tag again lets the test rerun without a duplicate insert.
            db.Con.Execute("DELETE FROM T_TagName WHERE TagName = 'DbAccessTestTag'")
            db.DbClose()
        End Try
    End Sub

End Class
