' Stands in for what SQL Server and SQLOLEDB do behind ADODB: runs the project's T-SQL on MariaDB,
' rewriting only the forms MariaDB lacks ([dbo]., bracketed type names, IDENTITY, CLUSTERED ... ON
' [PRIMARY], varbinary(max), sysobjects, sp_tables, sp_columns, sp_helpdb, sp_detach_db, CREATE
' DATABASE ... FOR ATTACH, ALTER DATABASE ... SET TRUSTWORTHY, USE master, 'True'/'False',
' GETDATE(), procedure calls). A detached database's "files" are an SQL script of its tables, rows
' and routines, kept in $ADODB_DATA_DIR (default /var/lib/adodb-data).
Friend Module Engine
    Private ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
    Private Const Ident As String = "(?:\[(?:[^\]]|\]\])+\]|""(?:[^""]|"""")+""|`[^`]+`|[\w$#@]+)"

    Private Function DataDir() As String
        Dim d = If(Environment.GetEnvironmentVariable("ADODB_DATA_DIR"), "/var/lib/adodb-data")
        IO.Directory.CreateDirectory(d)
        Return d
    End Function

    Friend Function Unquote(name As String) As String
        name = name.Trim()
        If name.StartsWith("[") AndAlso name.EndsWith("]") Then Return name.Substring(1, name.Length - 2).Replace("]]", "]")
        If name.StartsWith("""") AndAlso name.EndsWith("""") Then Return name.Substring(1, name.Length - 2).Replace("""""", """")
        If name.StartsWith("`") AndAlso name.EndsWith("`") Then Return name.Substring(1, name.Length - 2)
        Return name
    End Function

    Friend Function Bq(name As String) As String
        Return "`" & name.Replace("`", "``") & "`"
    End Function

    Friend Function Literal(v As Object) As String
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return "NULL"
        If TypeOf v Is String Then Return "'" & CStr(v).Replace("\", "\\").Replace("'", "''").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(ChrW(0), "\0") & "'"
        If TypeOf v Is Byte() Then Return "X'" & BitConverter.ToString(DirectCast(v, Byte())).Replace("-", "") & "'"
        If TypeOf v Is DateTime Then Return "'" & DirectCast(v, DateTime).ToString("yyyy-MM-dd HH:mm:ss.ffffff", Inv) & "'"
        If TypeOf v Is Boolean Then Return If(DirectCast(v, Boolean), "1", "0")
        If TypeOf v Is Double Then Return DirectCast(v, Double).ToString("R", Inv)
        If TypeOf v Is Single Then Return DirectCast(v, Single).ToString("R", Inv)
        If TypeOf v Is TimeSpan Then
            Dim t = DirectCast(v, TimeSpan)
            Return "'" & If(t < TimeSpan.Zero, "-", "") & Math.Floor(Math.Abs(t.TotalHours)).ToString(Inv) & t.ToString("\:mm\:ss\.ffffff", Inv) & "'"
        End If
        If TypeOf v Is Decimal OrElse TypeOf v Is Integer OrElse TypeOf v Is Long OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse _
           TypeOf v Is SByte OrElse TypeOf v Is UShort OrElse TypeOf v Is UInteger OrElse TypeOf v Is ULong Then Return DirectCast(v, IFormattable).ToString(Nothing, Inv)
        If TypeOf v Is IFormattable Then Return "'" & DirectCast(v, IFormattable).ToString(Nothing, Inv).Replace("'", "''") & "'"
        Return Literal(v.ToString())
    End Function

    ' Splits SQL into code and quoted-string pieces (strings start with a quote).
    Private Function Pieces(sql As String) As List(Of String)
        Dim list As New List(Of String)
        Dim start = 0, i = 0
        Do While i < sql.Length
            Dim c = sql(i)
            If c = "'"c Then
                If i > start Then list.Add(sql.Substring(start, i - start))
                Dim j = i + 1
                Do While j < sql.Length
                    If sql(j) = "\"c Then
                        j += 2
                    ElseIf sql(j) = "'"c Then
                        If j + 1 < sql.Length AndAlso sql(j + 1) = "'"c Then j += 2 Else Exit Do
                    Else
                        j += 1
                    End If
                Loop
                j = Math.Min(j, sql.Length - 1)
                list.Add(sql.Substring(i, j - i + 1))
                i = j + 1
                start = i
            ElseIf c = "["c OrElse c = """"c OrElse c = "`"c Then
                Dim close = If(c = "["c, "]"c, c)
                Dim j = sql.IndexOf(close, i + 1)
                Do While j >= 0 AndAlso j + 1 < sql.Length AndAlso sql(j + 1) = close
                    j = sql.IndexOf(close, j + 2)
                Loop
                i = If(j < 0, sql.Length, j + 1)
            Else
                i += 1
            End If
        Loop
        If start < sql.Length Then list.Add(sql.Substring(start))
        Return list
    End Function

    Friend Function CountMarkers(sql As String) As Integer
        Dim n = 0
        For Each p In Pieces(sql)
            If p.StartsWith("'") Then Continue For
            For Each c In StripQuotedNames(p)
                If c = "?"c Then n += 1
            Next
        Next
        Return n
    End Function

    Private Function StripQuotedNames(code As String) As String
        Return Regex.Replace(code, "\[(?:[^\]]|\]\])*\]|""(?:[^""]|"""")*""|`[^`]*`", "")
    End Function

    ''' <summary>
    ''' bit becomes BOOLEAN, a TINYINT(1) that stores any value from -128 to 127. SQL Server's bit
    ''' turns every nonzero value into 1.
    ''' </summary>
    Private ReadOnly TypeMap As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"int", "INT"}, {"bigint", "BIGINT"}, {"smallint", "SMALLINT"}, {"tinyint", "TINYINT UNSIGNED"},
        {"bit", "BOOLEAN"}, {"datetime", "DATETIME(3)"}, {"datetime2", "DATETIME(6)"}, {"smalldatetime", "DATETIME"},
        {"date", "DATE"}, {"time", "TIME(6)"}, {"real", "FLOAT"}, {"float", "DOUBLE"}, {"decimal", "DECIMAL"},
        {"numeric", "DECIMAL"}, {"money", "DECIMAL(19,4)"}, {"nvarchar", "NVARCHAR"}, {"varchar", "VARCHAR"},
        {"nchar", "NCHAR"}, {"char", "CHAR"}, {"ntext", "LONGTEXT"}, {"text", "LONGTEXT"}, {"image", "LONGBLOB"},
        {"varbinary", "VARBINARY"}, {"binary", "BINARY"}, {"uniqueidentifier", "CHAR(36)"}}

    ' The T-SQL rewrites, applied to code outside string literals.
    Friend Function Rewrite(sql As String) As String
        Dim isDdl = Regex.IsMatch(sql, "^\s*(CREATE|ALTER)\s+TABLE\b", RegexOptions.IgnoreCase)
        ' One ADD with several columns (ALTER TABLE t ADD a real NULL, b real NULL) -> ADD (a ..., b ...)
        sql = Regex.Replace(sql, "^(\s*ALTER\s+TABLE\s+\S+\s+ADD\s+)(?!\(|CONSTRAINT\b)(.+,.+)$", "$1($2)", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        Dim parts = Pieces(sql)
        For k = 0 To parts.Count - 1
            Dim p = parts(k)
            If p.StartsWith("'") Then
                ' 'True'/'False' compared with or assigned to a bit column
                If k > 0 AndAlso Regex.IsMatch(parts(k - 1), "(=|<>|!=)\s*N?$") Then
                    ' 'True' and 'False' become 1 and 0 only right after =, <> or !=. Elsewhere,
                    ' as in a VALUES or IN list, they stay strings, while SQL Server converts them
                    ' for a bit column wherever they appear.
                    If String.Equals(p, "'True'", StringComparison.OrdinalIgnoreCase) Then parts(k) = "1"
                    If String.Equals(p, "'False'", StringComparison.OrdinalIgnoreCase) Then parts(k) = "0"
                    If parts(k) <> p AndAlso parts(k - 1).EndsWith("N") Then parts(k - 1) = parts(k - 1).Substring(0, parts(k - 1).Length - 1)
                End If
                Continue For
            End If
            p = Regex.Replace(p, "(\[dbo\]|\bdbo)\s*\.\s*(?=[\[""`\w])", "", RegexOptions.IgnoreCase)
            p = Regex.Replace(p, "\bGETDATE\s*\(\s*\)", "NOW(3)", RegexOptions.IgnoreCase)
            ' Here sysobjects lists only the current database's tables and views as 'U' and its
            ' procedures and functions as 'P', with only name, xtype and type columns. SQL
            ' Server's sysobjects also has id and other columns, marks views 'V' and functions by
            ' their own types, and holds constraints, triggers and system objects.
            p = Regex.Replace(p, "\bsysobjects\b", "(SELECT TABLE_NAME AS name, 'U' AS xtype, 'U' AS type FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() UNION ALL SELECT ROUTINE_NAME, 'P', 'P' FROM information_schema.ROUTINES WHERE ROUTINE_SCHEMA = DATABASE()) AS sysobjects", RegexOptions.IgnoreCase)
            p = Regex.Replace(p, "^\s*USE\s+(\[master\]|master)\s*;?\s*$", "USE information_schema", RegexOptions.IgnoreCase)
            p = Regex.Replace(p, "\bvarbinary\s*\(\s*max\s*\)", "LONGBLOB", RegexOptions.IgnoreCase)
            p = Regex.Replace(p, "\bn?varchar\s*\(\s*max\s*\)", "LONGTEXT", RegexOptions.IgnoreCase)
            If isDdl Then
                ' A bracketed type name follows a column name: [Datetime] [datetime] NOT NULL
                p = Regex.Replace(p, "(?<=[\]\w""`]\s+)\[(\w+)\](\s*\(\s*max\s*\))?", _
                    Function(m)
                        Dim t = m.Groups(1).Value
                        If m.Groups(2).Success Then Return If(t.ToLowerInvariant().Contains("binary"), "LONGBLOB", "LONGTEXT")
                        Return If(TypeMap.ContainsKey(t), TypeMap(t), m.Value)
                    End Function)
                p = Regex.Replace(p, "\bIDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)", "AUTO_INCREMENT", RegexOptions.IgnoreCase)
                p = Regex.Replace(p, "\b(NON)?CLUSTERED\b", "", RegexOptions.IgnoreCase)
                p = Regex.Replace(p, "\bWITH\s*\([^()]*\)", "", RegexOptions.IgnoreCase)
                p = Regex.Replace(p, "\b(TEXTIMAGE_)?ON\s*\[PRIMARY\]", "", RegexOptions.IgnoreCase)
            End If
            parts(k) = p
        Next
        Return String.Concat(parts)
    End Function

    ' Runs a command. Returns every result set; affected gets the rows changed.
    Friend Function Run(conn As Connection, text As String, type As CommandTypeEnum, params As List(Of Parameter), _
                        timeout As Integer, ByRef affected As Integer) As List(Of ResultSet)
        If params Is Nothing Then params = New List(Of Parameter)
        affected = 0
        If type = CommandTypeEnum.adCmdStoredProc Then Return CallProc(conn, Unquote(Regex.Replace(text.Trim(), "^(\[dbo\]|dbo)\.", "", RegexOptions.IgnoreCase)), Nothing, params, timeout, affected)
        If type = CommandTypeEnum.adCmdTable Or type = CommandTypeEnum.adCmdTableDirect Then Return New List(Of ResultSet) From {Query(conn, "SELECT * FROM " & Rewrite(text), params, timeout, affected)(0)}

        Dim sql = text.Trim().TrimEnd(";"c).Trim()
        ' A procedure call: EXEC name args, a bare name, or a system procedure name with args.
        Dim m = Regex.Match(sql, "^(?:(EXEC(?:UTE)?)\s+)?(?:(?:\[dbo\]|dbo)\.)?(" & Ident & ")(?:\s+(.*))?$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If m.Success Then
            Dim name = Unquote(m.Groups(2).Value)
            If m.Groups(1).Success OrElse Not m.Groups(3).Success OrElse name.StartsWith("sp_", StringComparison.OrdinalIgnoreCase) Then
                If Not m.Groups(3).Success AndAlso Not m.Groups(1).Success AndAlso IsKeyword(name) Then
                    ' e.g. COMMIT
                Else
                    Return CallProc(conn, name, If(m.Groups(3).Success, m.Groups(3).Value, ""), params, timeout, affected)
                End If
            End If
        End If

        m = Regex.Match(sql, "^CREATE\s+DATABASE\s+(" & Ident & ")\s+ON\s+(.*)\bFOR\s+ATTACH$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If m.Success Then
            Dim files = Regex.Matches(m.Groups(2).Value, "FILENAME\s*=\s*N?'((?:[^']|'')*)'", RegexOptions.IgnoreCase)
            If files.Count = 0 Then Throw New InvalidOperationException("CREATE DATABASE ... FOR ATTACH needs a FILENAME.")
            ' Only the first FILENAME, the data file, is loaded, and any later file such as the
            ' log is neither read nor checked. SQL Server attaches every file listed.
            Attach(conn, Unquote(m.Groups(1).Value), files(0).Groups(1).Value.Replace("''", "'"), timeout)
            Return New List(Of ResultSet)
        End If
        m = Regex.Match(sql, "^ALTER\s+DATABASE\s+(" & Ident & ")\s+SET\s+TRUSTWORTHY\s+(ON|OFF)$", RegexOptions.IgnoreCase)
        If m.Success Then
            ' This only checks that the database exists; the TRUSTWORTHY setting itself is neither
            ' stored nor applied, unlike in SQL Server.
            RequireDatabase(conn, Unquote(m.Groups(1).Value))
            Return New List(Of ResultSet)
        End If
        Return Query(conn, Rewrite(sql), params, timeout, affected)
    End Function

    Private Function IsKeyword(word As String) As Boolean
        Return Array.IndexOf({"COMMIT", "ROLLBACK", "BEGIN", "START", "SHOW", "SELECT", "DO", "FLUSH", "UNLOCK"}, word.ToUpperInvariant()) >= 0
    End Function

    ' Executes SQL with the parameters bound to the "?" markers in order.
    Friend Function Query(conn As Connection, sql As String, params As IEnumerable(Of Parameter), timeout As Integer, ByRef affected As Integer) As List(Of ResultSet)
        Using cmd As New MySqlCommand(sql, conn.Native, conn.Transaction)
            cmd.CommandTimeout = Math.Max(0, timeout)
            If params IsNot Nothing Then
                For Each p In params
                    cmd.Parameters.Add(New MySqlParameter() With {.Value = p.Value})
                Next
            End If
            Dim results As New List(Of ResultSet)
            Using r = cmd.ExecuteReader()
                Do
                    Dim rs As New ResultSet()
                    For i = 0 To r.FieldCount - 1
                        rs.Names.Add(r.GetName(i))
                        rs.Types.Add(r.GetFieldType(i))
                    Next
                    Do While r.Read()
                        Dim row(r.FieldCount - 1) As Object
                        r.GetValues(row)
                        rs.Rows.Add(row)
                    Loop
                    results.Add(rs)
                Loop While r.NextResult()
                affected = Math.Max(0, r.RecordsAffected)
            End Using
            Return results
        End Using
    End Function

    Friend Function OpenTable(conn As Connection, table As String) As ResultSet
        Dim sql = "SELECT * FROM " & Rewrite(table)
        Dim n As Integer
        Dim rs = Query(conn, sql & " LIMIT 0", Nothing, conn.CommandTimeout, n)(0)
        rs.Loader = Function() Query(conn, sql, Nothing, conn.CommandTimeout, n)(0)
        Return rs
    End Function

    Friend Sub InsertRow(conn As Connection, table As String, names As List(Of String), row As Object())
        Dim cols As New List(Of String), vals As New List(Of Parameter)
        For i = 0 To names.Count - 1
            If TypeOf row(i) Is DBNull Then Continue For
            cols.Add(Bq(names(i)))
            vals.Add(New Parameter() With {.Value = row(i)})
        Next
        Dim sql = "INSERT INTO " & Rewrite(table) & " (" & String.Join(", ", cols) & ") VALUES (" & String.Join(", ", vals.Select(Function(v) "?")) & ")"
        If cols.Count = 0 Then sql = "INSERT INTO " & Rewrite(table) & " () VALUES ()"
        Dim n As Integer
        Query(conn, sql, vals, conn.CommandTimeout, n)
    End Sub

    ' Arguments of a T-SQL procedure call: positional or @name = value; "?" takes the next parameter.
    Private Function Args(argText As String, params As List(Of Parameter)) As List(Of Object)
        Dim list As New List(Of Object)
        If String.IsNullOrWhiteSpace(argText) Then Return list
        Dim next_ = 0
        Dim items As New List(Of String), cur As New Text.StringBuilder()
        For Each piece In Pieces(argText)
            If piece.StartsWith("'") Then
                cur.Append(piece)
                Continue For
            End If
            Dim bits = piece.Split(","c)
            For b = 0 To bits.Length - 1
                If b > 0 Then items.Add(cur.ToString()) : cur.Clear()
                cur.Append(bits(b))
            Next
        Next
        items.Add(cur.ToString())
        For Each it In items
            Dim a = Regex.Replace(it.Trim(), "^@\w+\s*=\s*", "")
            a = Regex.Replace(a, "\s+OUT(PUT)?$", "", RegexOptions.IgnoreCase)
            If a = "?" Then
                list.Add(params(next_).Value) : next_ += 1
            ElseIf a.StartsWith("'") OrElse a.StartsWith("N'") OrElse a.StartsWith("n'") Then
                Dim s = a.Substring(a.IndexOf("'"c) + 1)
                list.Add(s.Substring(0, s.Length - 1).Replace("''", "'"))
            ElseIf String.Equals(a, "NULL", StringComparison.OrdinalIgnoreCase) Then
                list.Add(DBNull.Value)
            ElseIf a <> "" Then
                Dim d As Double
                If Double.TryParse(a, Globalization.NumberStyles.Float, Inv, d) Then list.Add(If(a.Contains(".") OrElse a.ToLowerInvariant().Contains("e"), CObj(d), CObj(CLng(d)))) Else list.Add(a)
            End If
        Next
        Return list
    End Function

    Private Function Arg(list As List(Of Object), i As Integer) As Object
        Return If(i < list.Count, list(i), DBNull.Value)
    End Function

    Private Function CallProc(conn As Connection, name As String, argText As String, params As List(Of Parameter), timeout As Integer, ByRef affected As Integer) As List(Of ResultSet)
        Select Case name.ToLowerInvariant()
            Case "sp_tables"
                Dim a = Args(argText, params)
                Dim sql = "SELECT TABLE_SCHEMA AS TABLE_QUALIFIER, 'dbo' AS TABLE_OWNER, TABLE_NAME, " &
                    "CASE TABLE_TYPE WHEN 'VIEW' THEN 'VIEW' ELSE 'TABLE' END AS TABLE_TYPE, NULL AS REMARKS " &
                    "FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE()"
                ' Only the table name and owner arguments are read. The qualifier and table type
                ' given third and fourth are ignored, so tables and views alike still come back,
                ' where SQL Server's sp_tables filters by them.
                If Not TypeOf Arg(a, 0) Is DBNull Then sql &= " AND TABLE_NAME LIKE " & Literal(CStr(Arg(a, 0)))
                If Not TypeOf Arg(a, 1) Is DBNull Then sql &= " AND 'dbo' LIKE " & Literal(CStr(Arg(a, 1)))
                Return Query(conn, sql & " ORDER BY TABLE_NAME", Nothing, timeout, affected)
            Case "sp_columns"
                Dim a = Args(argText, params)
                Dim sql = "SELECT TABLE_SCHEMA AS TABLE_QUALIFIER, 'dbo' AS TABLE_OWNER, TABLE_NAME, COLUMN_NAME, " &
                    "CONCAT(CASE WHEN DATA_TYPE = 'float' THEN 'real' WHEN DATA_TYPE = 'double' THEN 'float' " &
                    "WHEN DATA_TYPE = 'varchar' THEN 'nvarchar' WHEN DATA_TYPE = 'char' THEN 'nchar' " &
                    "WHEN DATA_TYPE IN ('text','mediumtext','longtext') THEN 'nvarchar' WHEN DATA_TYPE IN ('blob','mediumblob','longblob') THEN 'varbinary' " &
                    "WHEN COLUMN_TYPE = 'tinyint(1)' THEN 'bit' ELSE DATA_TYPE END, " &
                    "CASE WHEN EXTRA LIKE '%auto_increment%' THEN ' identity' ELSE '' END) AS TYPE_NAME, " &
                    "COALESCE(NUMERIC_PRECISION, CHARACTER_MAXIMUM_LENGTH) AS `PRECISION`, CHARACTER_OCTET_LENGTH AS LENGTH, " &
                    "NUMERIC_SCALE AS SCALE, CASE IS_NULLABLE WHEN 'YES' THEN 1 ELSE 0 END AS NULLABLE, COLUMN_DEFAULT AS COLUMN_DEF, " &
                    "ORDINAL_POSITION, IS_NULLABLE FROM information_schema.COLUMNS WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME LIKE " & Literal(CStr(Arg(a, 0)))
                If Not TypeOf Arg(a, 1) Is DBNull Then sql &= " AND 'dbo' LIKE " & Literal(CStr(Arg(a, 1)))
                If Not TypeOf Arg(a, 3) Is DBNull Then sql &= " AND COLUMN_NAME LIKE " & Literal(CStr(Arg(a, 3)))
                Return Query(conn, sql & " ORDER BY TABLE_NAME, ORDINAL_POSITION", Nothing, timeout, affected)
            Case "sp_helpdb"
                ' With no argument, SQL Server's sp_helpdb lists every database, but here Arg
                ' gives DBNull and CStr of it throws InvalidCastException. The size, dbid and
                ' creation columns also come back NULL, where SQL Server fills them.
                Dim db = CStr(Arg(Args(argText, params), 0))
                RequireDatabase(conn, db)
                Dim dir = DataDir()
                Dim sql = "SELECT SCHEMA_NAME AS name, NULL AS db_size, CURRENT_USER() AS owner, NULL AS dbid, NULL AS created, '' AS status, NULL AS compatibility_level " &
                    "FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = " & Literal(db) & "; " &
                    "SELECT " & Literal(db) & " AS name, 1 AS fileid, " & Literal(IO.Path.Combine(dir, db & ".mdf")) & " AS filename, 'PRIMARY' AS filegroup, NULL AS size, 'Unlimited' AS maxsize, NULL AS growth, 'data only' AS `usage` " &
                    "UNION ALL SELECT " & Literal(db & "_log") & ", 2, " & Literal(IO.Path.Combine(dir, db & "_log.ldf")) & ", NULL, NULL, 'Unlimited', NULL, 'log only'"
                Return Query(conn, sql, Nothing, timeout, affected)
            Case "sp_detach_db"
                Detach(conn, CStr(Arg(Args(argText, params), 0)), timeout)
                Return New List(Of ResultSet)
        End Select
        ' A user procedure: CALL name(?, ...) by position; output parameters come back through
        ' session variables.
        Dim inputs As New List(Of Parameter), outs As New List(Of Parameter)
        Dim pre As New Text.StringBuilder(), callArgs As New List(Of String)
        If argText IsNot Nothing Then
            For Each v In Args(argText, params)
                callArgs.Add("?")
                inputs.Add(New Parameter() With {.Value = v})
            Next
        Else
            For Each p In params
                Select Case p.Direction
                    Case ParameterDirectionEnum.adParamReturnValue
                        ' A return-value parameter is left out of the call and never set, so it
                        ' keeps its earlier value. ADO fills it with the procedure's RETURN value.
                        Continue For
                    Case ParameterDirectionEnum.adParamInput
                        callArgs.Add("?")
                        inputs.Add(p)
                    Case Else
                        Dim var = "@ado_p" & outs.Count
                        If p.Direction = ParameterDirectionEnum.adParamInputOutput Then
                            pre.Append("SET " & var & " = ?; ")
                            inputs.Add(p)
                        Else
                            pre.Append("SET " & var & " = NULL; ")
                        End If
                        callArgs.Add(var)
                        outs.Add(p)
                End Select
            Next
        End If
        Dim text = pre.ToString() & "CALL " & Bq(name) & "(" & String.Join(", ", callArgs) & ")"
        If outs.Count > 0 Then text &= "; SELECT " & String.Join(", ", Enumerable.Range(0, outs.Count).Select(Function(i) "@ado_p" & i))
        Dim results = Query(conn, text, inputs, timeout, affected)
        If outs.Count > 0 Then
            Dim last = results.FindLast(Function(r) r.Names.Count = outs.Count AndAlso r.Names(0) = "@ado_p0")
            For i = 0 To outs.Count - 1
                outs(i).Value = last.Rows(0)(i)
            Next
            results.Remove(last)
        End If
        Return results
    End Function

    Private Sub RequireDatabase(conn As Connection, db As String)
        Dim n As Integer
        Dim r = Query(conn, "SELECT COUNT(*) FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = " & Literal(db), Nothing, 30, n)
        If CLng(r(0).Rows(0)(0)) = 0 Then Throw New InvalidOperationException("Database '" & db & "' does not exist. Make sure that the name is entered correctly.")
    End Sub

    Private Function Scalar(conn As Connection, sql As String) As Object
        Dim n As Integer
        Dim r = Query(conn, sql, Nothing, 0, n)
        Return r(0).Rows(0)(0)
    End Function

    Private Sub Exec(conn As Connection, sql As String, Optional timeout As Integer = 0)
        Dim n As Integer
        Query(conn, sql, Nothing, timeout, n)
    End Sub

    ' The session's sql_mode without the MSSQL flags, used for the script (backquoted names).
    Private Function PlainMode(mode As String) As String
        Dim drop = {"MSSQL", "ANSI_QUOTES", "PIPES_AS_CONCAT", "IGNORE_SPACE", "NO_KEY_OPTIONS", "NO_TABLE_OPTIONS", "NO_FIELD_OPTIONS"}
        Return String.Join(",", mode.Split(","c).Where(Function(s) s <> "" AndAlso Not drop.Contains(s.ToUpperInvariant())))
    End Function

    ' sp_detach_db: writes the database's tables, rows and routines to its data file, a note to its
    ' log file, and drops it.
    Private Sub Detach(conn As Connection, db As String, timeout As Integer)
        RequireDatabase(conn, db)
        Dim dir = DataDir()
        Dim mode = CStr(Scalar(conn, "SELECT @@SESSION.sql_mode"))
        Dim plain = PlainMode(mode)
        Dim out As New Text.StringBuilder()
        Dim go = vbLf & "GO" & vbLf
        Exec(conn, "SET SESSION sql_mode = " & Literal(plain))
        Try
            out.Append("SET SESSION sql_mode = " & Literal(plain) & go & "SET FOREIGN_KEY_CHECKS = 0" & go)
            Dim n As Integer
            Dim tables = Query(conn, "SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = " & Literal(db) & " AND TABLE_TYPE = 'BASE TABLE' ORDER BY TABLE_NAME", Nothing, 0, n)(0)
            For Each t In tables.Rows
                Dim q = Bq(db) & "." & Bq(CStr(t(0)))
                Dim ddl = Query(conn, "SHOW CREATE TABLE " & q, Nothing, 0, n)(0)
                out.Append(CStr(ddl.Rows(0)(1)) & go)
                Dim data = Query(conn, "SELECT * FROM " & q, Nothing, timeout, n)(0)
                For Each row In data.Rows
                    out.Append("INSERT INTO " & Bq(CStr(t(0))) & " VALUES (" & String.Join(", ", row.Select(Function(v) Literal(v))) & ")" & go)
                Next
            Next
            Dim routines = Query(conn, "SELECT ROUTINE_NAME, ROUTINE_TYPE FROM information_schema.ROUTINES WHERE ROUTINE_SCHEMA = " & Literal(db) & " ORDER BY ROUTINE_NAME", Nothing, 0, n)(0)
            For Each rt In routines.Rows
                Dim show = Query(conn, "SHOW CREATE " & CStr(rt(1)) & " " & Bq(db) & "." & Bq(CStr(rt(0))), Nothing, 0, n)(0)
                Dim body = Regex.Replace(CStr(show.Rows(0)(2)), "^CREATE\s+DEFINER\s*=\s*\S+\s+", "CREATE ", RegexOptions.IgnoreCase)
                out.Append("SET SESSION sql_mode = " & Literal(CStr(show.Rows(0)(1))) & go & body & go)
            Next
            IO.File.WriteAllText(IO.Path.Combine(dir, db & ".mdf"), out.ToString(), New Text.UTF8Encoding(False))
            IO.File.WriteAllText(IO.Path.Combine(dir, db & "_log.ldf"), "-- log file of database " & db & ", detached " & DateTime.Now.ToString("s") & vbLf)
            Exec(conn, "DROP DATABASE " & Bq(db))
        Finally
            Exec(conn, "SET SESSION sql_mode = " & Literal(mode))
        End Try
    End Sub

    ' CREATE DATABASE ... FOR ATTACH: creates the database and loads it from its data file.
    Private Sub Attach(conn As Connection, db As String, dataFile As String, timeout As Integer)
        If Not IO.File.Exists(dataFile) Then Throw New IO.FileNotFoundException("Unable to open the physical file """ & dataFile & """.")
        Dim script = IO.File.ReadAllText(dataFile, Text.Encoding.UTF8)
        Dim mode = CStr(Scalar(conn, "SELECT @@SESSION.sql_mode"))
        Dim current = Scalar(conn, "SELECT DATABASE()")
        Exec(conn, "CREATE DATABASE " & Bq(db))
        Try
            Exec(conn, "USE " & Bq(db))
            For Each stmt In Regex.Split(script, "\nGO\n")
                If stmt.Trim() <> "" Then Exec(conn, stmt, timeout)
            Next
        Catch
            Exec(conn, "DROP DATABASE IF EXISTS " & Bq(db))
            Throw
        Finally
            Exec(conn, "SET SESSION sql_mode = " & Literal(mode))
            If TypeOf current Is String Then Exec(conn, "USE " & Bq(CStr(current)))
        End Try
    End Sub
End Module
