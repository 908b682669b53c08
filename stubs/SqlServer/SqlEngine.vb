' Part of the SQL Server stand-in: runs T-SQL batches on SQLite. It rewrites only what SQLite
' lacks and the suite's SQL uses: dbo and three-part names (other databases are attached), TOP,
' INSERT without INTO, 0x literals, some T-SQL functions, IDENTITY, IF [NOT] EXISTS ... ELSE, DELETEs one after the other without semicolons, BACKUP/RESTORE (FILELISTONLY, WITH MOVE)/CREATE/DROP DATABASE, sp_detach_db,
' and the catalog views sys.databases / sysdatabases and INFORMATION_SCHEMA.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Class SqlEngine

    Public Enum Kind
        NVarChar
        Int
        BigInt
        Float
        Bit
        DateTime
        Binary
    End Enum

    Public Class Column
        Public Name As String
        Public Kind As Kind
        ''' <summary>Set in browse mode (NO_BROWSETABLE ON) for columns of the one table queried.</summary>
        Public BaseTable As String
        Public IsKey As Boolean
    End Class

    Public Class StatementResult
        Public Columns As List(Of Column)
        Public Rows As New List(Of Object())
        Public RowCount As Integer = -1
        Public ErrorNumber As Integer
        Public ErrorMessage As String
    End Class

    Public Class SqlError
        Inherits Exception
        Public ReadOnly Number As Integer
        Public Sub New(ByVal number As Integer, ByVal message As String)
            MyBase.New(message)
            Me.Number = number
        End Sub
    End Class

    Private Const Options As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
    Private ReadOnly _folder As String
    Private _connection As SqliteConnection
    Private _parameters As Dictionary(Of String, Object)
    ''' <summary>Where RESTORE ... WITH MOVE put the files of a database: "name.mdf"/"name.ldf" to a path.</summary>
    Private Shared ReadOnly _moves As New Dictionary(Of String, String)
    Private _formatOnly, _browse As Boolean

    Public Property CurrentDatabase As String = "master"

    Public Sub New(ByVal folder As String)
        _folder = folder
    End Sub

    Private Function DatabaseFile(ByVal name As String) As String
        Dim match As String = Directory.GetFiles(_folder, "*.db").FirstOrDefault(Function(f) Path.GetFileNameWithoutExtension(f).Equals(name, StringComparison.OrdinalIgnoreCase))
        Return If(match, Path.Combine(_folder, name & ".db"))
    End Function

    Private Function DatabaseExists(ByVal name As String) As Boolean
        Return name.Equals("master", StringComparison.OrdinalIgnoreCase) OrElse File.Exists(DatabaseFile(name))
    End Function

    Public Sub UseDatabase(ByVal name As String)
        If Not DatabaseExists(name) Then Throw New SqlError(911, String.Format("Database '{0}' does not exist. Make sure that the name is entered correctly.", name))
        CurrentDatabase = If(name.Equals("master", StringComparison.OrdinalIgnoreCase), "master", Path.GetFileNameWithoutExtension(DatabaseFile(name)))
    End Sub

    ''' <summary>
    ''' Runs the statements of a batch one after the other; the first error ends the batch.
    ''' </summary>
    Public Function ExecuteBatch(ByVal text As String, ByVal parameters As Dictionary(Of String, Object)) As List(Of StatementResult)
        _parameters = If(parameters, New Dictionary(Of String, Object))
        If Environment.GetEnvironmentVariable("SQLSTANDIN_TRACE") IsNot Nothing Then Console.Error.WriteLine("BATCH: " & text)
        Dim results As New List(Of StatementResult)
        Try
            Open()
            For Each statement In SplitStatements(text)
                Execute(statement, results)
            Next
        Catch ex As SqlError
            results.Add(New StatementResult With {.ErrorNumber = ex.Number, .ErrorMessage = ex.Message})
        Catch ex As SqliteException
            results.Add(ToError(ex))
        Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException
            results.Add(New StatementResult With {.ErrorNumber = 50000, .ErrorMessage = ex.Message})
        Finally
            Close()
        End Try
        Return results
    End Function

    Private Shared Function ToError(ByVal ex As SqliteException) As StatementResult
        Dim message As String = ex.Message.Split({ControlChars.Lf, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries).Last().Trim()
        Dim missing As Match = Regex.Match(message, "no such (table|column): (\S+)")
        If missing.Success Then
            Dim isTable As Boolean = missing.Groups(1).Value = "table"
            Return New StatementResult With {.ErrorNumber = If(isTable, 208, 207), .ErrorMessage = String.Format(If(isTable, "Invalid object name '{0}'.", "Invalid column name '{0}'."), missing.Groups(2).Value)}
        End If
        Return New StatementResult With {.ErrorNumber = If(message.Contains("syntax error"), 102, If(message.Contains("constraint"), 2627, 50000)), .ErrorMessage = message}
    End Function

    Private Sub Open()
        Dim file As String = If(CurrentDatabase = "master", ":memory:", DatabaseFile(CurrentDatabase))
        _connection = New SqliteConnection("Data Source=" & file)
        _connection.Open()
        Run("PRAGMA busy_timeout = 5000")
        Run("CREATE TEMP TABLE sys_databases (name TEXT, database_id INTEGER)")
        Dim names = {"master"}.Concat(Directory.GetFiles(_folder, "*.db").Select(Function(f) Path.GetFileNameWithoutExtension(f))).ToList()
        For i As Integer = 0 To names.Count - 1
            Run(String.Format("INSERT INTO sys_databases VALUES ('{0}', {1})", names(i).Replace("'", "''"), i + 1))
        Next
        Run("CREATE TEMP VIEW information_schema_tables AS SELECT '" & CurrentDatabase & "' AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, CASE type WHEN 'view' THEN 'VIEW' ELSE 'BASE TABLE' END AS TABLE_TYPE FROM main.sqlite_master WHERE type IN ('table', 'view') AND name NOT LIKE 'sqlite_%'")
        Run("CREATE TEMP VIEW information_schema_views AS SELECT 'dbo' AS TABLE_SCHEMA, name AS TABLE_NAME, sql AS VIEW_DEFINITION FROM main.sqlite_master WHERE type = 'view'")
        ' As in SQL Server, a default stands in parentheses, and decimal and numeric columns have a precision and a
        ' scale instead of a length.
        Run("CREATE TEMP VIEW information_schema_columns AS SELECT 'dbo' AS TABLE_SCHEMA, t AS TABLE_NAME, name AS COLUMN_NAME, cid + 1 AS ORDINAL_POSITION, " &
            "CASE WHEN dflt_value LIKE '(%)' THEN dflt_value ELSE '(' || dflt_value || ')' END AS COLUMN_DEFAULT, CASE WHEN ""notnull"" OR pk THEN 'NO' ELSE 'YES' END AS IS_NULLABLE, dt AS DATA_TYPE, " &
            "CASE WHEN dt NOT IN ('decimal', 'numeric') THEN CAST(args AS INTEGER) END AS CHARACTER_MAXIMUM_LENGTH, CASE WHEN dt IN ('decimal', 'numeric') THEN CAST(args AS INTEGER) END AS NUMERIC_PRECISION, " &
            "CASE WHEN dt IN ('decimal', 'numeric') THEN CAST(IFNULL(NULLIF(substr(args, instr(args, ',') + 1), args), 0) AS INTEGER) END AS NUMERIC_SCALE " &
            "FROM (SELECT m.name AS t, p.*, lower(trim(CASE WHEN instr(p.type, '(') > 0 THEN substr(p.type, 1, instr(p.type, '(') - 1) ELSE p.type END)) AS dt, " &
            "CASE WHEN instr(p.type, '(') > 0 THEN substr(p.type, instr(p.type, '(') + 1) END AS args FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type = 'table' AND m.name NOT LIKE 'sqlite_%')")
        Run("CREATE TEMP VIEW information_schema_routines AS SELECT NULL AS ROUTINE_NAME, NULL AS ROUTINE_TYPE, NULL AS ROUTINE_DEFINITION WHERE 0")
        Run("CREATE TEMP VIEW information_schema_key_column_usage AS SELECT 'PK_' || m.name AS CONSTRAINT_NAME, 'dbo' AS TABLE_SCHEMA, m.name AS TABLE_NAME, p.name AS COLUMN_NAME, p.pk AS ORDINAL_POSITION FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type = 'table' AND p.pk > 0")
    End Sub

    Private Sub Close()
        If _connection IsNot Nothing Then _connection.Dispose()
        _connection = Nothing
    End Sub

    Private Sub Run(ByVal sql As String)
        Using command As New SqliteCommand(sql, _connection)
            command.ExecuteNonQuery()
        End Using
    End Sub

#Region "Statements"

    ''' <summary>
    ''' Splits at semicolons and GO lines outside of strings, names and comments.
    ''' </summary>
    Private Shared Function SplitStatements(ByVal text As String) As List(Of String)
        Dim statements As New List(Of String)
        Dim current As New StringBuilder
        text = Regex.Replace(text, "^\s*GO\s*$", ";", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
        ' SqlClient sends "SELECT ... SET FMTONLY OFF" without a semicolon between.
        text = Regex.Replace(text, "\bSET\s+(FMTONLY|NO_BROWSETABLE)\s+(ON|OFF)\b", ";$0;", RegexOptions.IgnoreCase)
        Dim depth As Integer = 0
        For Each part In Tokens(text)
            If part = ";" Then
                statements.Add(current.ToString())
                current.Clear()
            ElseIf depth = 0 AndAlso Not {"'", "N'", "[", """", "--", "/*"}.Any(Function(p) part.StartsWith(p)) Then
                ' T-SQL runs statements written one after the other: a DELETE at the top level
                ' starts a new one, unless it is the branch of an IF.
                Dim pieces As String() = Regex.Split(part, "(?=\bDELETE\s+FROM\b)", RegexOptions.IgnoreCase)
                For i As Integer = 0 To pieces.Length - 1
                    If i > 0 AndAlso current.ToString().Trim() <> "" AndAlso Not Regex.IsMatch(current.ToString(), "^\s*IF\b", RegexOptions.IgnoreCase) Then
                        statements.Add(current.ToString())
                        current.Clear()
                    End If
                    current.Append(pieces(i))
                Next
                If part = "(" Then depth += 1
            Else
                If part = "(" Then depth += 1
                If part = ")" Then depth -= 1
                current.Append(part)
            End If
        Next
        statements.Add(current.ToString())
        Return statements.Where(Function(s) s.Trim() <> "").ToList()
    End Function

    ''' <summary>
    ''' Cuts SQL into string literals, quoted names, comments, semicolons and the code between.
    ''' </summary>
    Private Shared Function Tokens(ByVal text As String) As IEnumerable(Of String)
        Return Regex.Matches(text, "N?'(?:[^']|'')*'|\[[^\]]*\]|""[^""]*""|--[^\n]*|/\*.*?\*/|(?:[^'\["";/()N-]|N(?!'))+|.", RegexOptions.Singleline).Cast(Of Match)().Select(Function(m) m.Value)
    End Function

    Private Sub Execute(ByVal statement As String, ByVal results As List(Of StatementResult))
        Dim m As Match = Regex.Match(statement, "^\s*IF\s+(NOT\s+)?EXISTS\s*\(", Options)
        If m.Success Then
            Dim close As Integer = MatchingParenthesis(statement, m.Length - 1)
            Dim condition As String = statement.Substring(m.Length, close - m.Length)
            Dim found As Boolean = Convert.ToInt64(Query("SELECT EXISTS (" & Translate(condition) & ")").Rows(0)(0)) <> 0
            Dim rest As String = statement.Substring(close + 1)
            Dim branches As String() = SplitElse(rest)
            Dim chosen As String = If(found Xor m.Groups(1).Success, branches(0), If(branches.Length > 1, branches(1), ""))
            If chosen.Trim() <> "" Then Execute(chosen, results)
            Return
        End If
        m = Regex.Match(statement, "^\s*RESTORE\s+FILELISTONLY\s+FROM\s+DISK\s*=\s*(N?'[^']*'|@\w+)", Options)
        If m.Success Then
            ' A backup holds one data file and one log file, named after the backup.
            Dim name As String = Path.GetFileNameWithoutExtension(Value(m.Groups(1).Value))
            results.Add(New StatementResult With {
                .Columns = {"LogicalName", "PhysicalName", "Type"}.Select(Function(c) New Column With {.Name = c, .Kind = Kind.NVarChar}).ToList(),
                .Rows = New List(Of Object()) From {New Object() {name, name & ".mdf", "D"}, New Object() {name & "_log", name & "_log.ldf", "L"}}})
            Return
        End If
        m = Regex.Match(statement, "^\s*(BACKUP|RESTORE)\s+DATABASE\s+\[?(\w+)\]?\s+(?:TO|FROM)\s+DISK\s*=\s*(N?'[^']*'|@\w+)", Options)
        If m.Success Then
            Dim isBackup As Boolean = m.Groups(1).Value.ToUpper() = "BACKUP"
            ' RESTORE makes the database it names; its data file goes where WITH MOVE puts it
            ' when the database is detached.
            If Not isBackup AndAlso Not DatabaseExists(m.Groups(2).Value) Then CreateOrDrop(True, m.Groups(2).Value)
            For Each move As Match In Regex.Matches(statement, "\bMOVE\s+(N?'[^']*'|@\w+)\s+TO\s+(N?'[^']*'|@\w+)", Options)
                _moves(m.Groups(2).Value.ToLower() & If(Value(move.Groups(1).Value).EndsWith("_log"), ".ldf", ".mdf")) = LocalPath(Value(move.Groups(2).Value))
            Next
            Backup(isBackup, m.Groups(2).Value, Value(m.Groups(3).Value))
            results.Add(New StatementResult)
            Return
        End If
        m = Regex.Match(statement, "^\s*EXEC(?:UTE)?\s+sp_detach_db\s+(N?'[^']*'|@\w+|\[?\w+\]?)", Options)
        If m.Success Then
            Detach(Value(m.Groups(1).Value).Trim("["c, "]"c))
            results.Add(New StatementResult)
            Return
        End If
        m = Regex.Match(statement, "^\s*(CREATE|DROP)\s+DATABASE\s+\[?(\w+)\]?\s*$", Options)
        If m.Success Then
            CreateOrDrop(m.Groups(1).Value.ToUpper() = "CREATE", m.Groups(2).Value)
            results.Add(New StatementResult)
            Return
        End If
        m = Regex.Match(statement, "^\s*USE\s+\[?(\w+)\]?\s*$", Options)
        If m.Success Then
            UseDatabase(m.Groups(1).Value)
            Close()
            Open()
            results.Add(New StatementResult)
            Return
        End If
        m = Regex.Match(statement, "^\s*SET\s+(FMTONLY|NO_BROWSETABLE)\s+(ON|OFF)\s*$", Options)
        If m.Success Then
            Dim isOn As Boolean = m.Groups(2).Value.ToUpper() = "ON"
            If m.Groups(1).Value.ToUpper() = "FMTONLY" Then _formatOnly = isOn Else _browse = isOn
            Return
        End If
        ' Other session options (SET NOCOUNT ON, ...) and PRINT change nothing here.
        If Regex.IsMatch(statement, "^\s*(SET\s+\w+|PRINT\b|BEGIN\s+TRAN|COMMIT|ROLLBACK)", Options) Then Return
        Dim translated As String = Translate(statement)
        If _formatOnly AndAlso Not Regex.IsMatch(translated, "^\s*SELECT\b", Options) Then Return
        Dim result As StatementResult = Query(translated)
        If _formatOnly Then result.Rows.Clear()
        If _browse AndAlso result.Columns IsNot Nothing Then MarkBaseTable(translated, result.Columns)
        results.Add(result)
    End Sub

    ''' <summary>
    ''' For a SELECT from one table, the columns of that table with their key flags.
    ''' </summary>
    Private Sub MarkBaseTable(ByVal sql As String, ByVal columns As List(Of Column))
        Dim m As Match = Regex.Match(sql, "^\s*SELECT\b.*?\bFROM\s+\[?(\w+)\]?\s*(?:WHERE\b|ORDER\b|GROUP\b|LIMIT\b|$)", Options)
        If Not m.Success Then Return
        Dim table As StatementResult = Query("SELECT name, pk FROM pragma_table_info('" & m.Groups(1).Value & "')")
        For Each column In columns
            Dim info = table.Rows.FirstOrDefault(Function(r) CStr(r(0)).Equals(column.Name, StringComparison.OrdinalIgnoreCase))
            If info Is Nothing Then Continue For
            column.BaseTable = m.Groups(1).Value
            column.IsKey = Convert.ToInt64(info(1)) > 0
        Next
    End Sub

    Private Shared Function MatchingParenthesis(ByVal text As String, ByVal open As Integer) As Integer
        Dim depth As Integer = 0
        Dim at As Integer = 0
        For Each part In Tokens(text)
            If at >= open AndAlso part = "(" Then depth += 1
            If at >= open AndAlso part = ")" Then
                depth -= 1
                If depth = 0 Then Return at
            End If
            at += part.Length
        Next
        Throw New SqlError(102, "Incorrect syntax near '('.")
    End Function

    ''' <summary>
    ''' The statement before a top-level ELSE and the one after it.
    ''' </summary>
    Private Shared Function SplitElse(ByVal text As String) As String()
        Dim depth As Integer = 0
        Dim at As Integer = 0
        For Each part In Tokens(text)
            If part = "(" Then depth += 1
            If part = ")" Then depth -= 1
            If depth = 0 AndAlso Not part.StartsWith("'") Then
                Dim elseWord As Match = Regex.Match(part, "\bELSE\b", RegexOptions.IgnoreCase)
                If elseWord.Success Then Return {text.Substring(0, at + elseWord.Index), text.Substring(at + elseWord.Index + 4)}
            End If
            at += part.Length
        Next
        Return {text}
    End Function

    Private Sub Backup(ByVal isBackup As Boolean, ByVal database As String, ByVal file As String)
        If Not DatabaseExists(database) OrElse database.Equals("master", StringComparison.OrdinalIgnoreCase) Then Throw New SqlError(911, String.Format("Database '{0}' does not exist.", database))
        file = LocalPath(file)
        If isBackup Then
            IO.File.Delete(file)
            Using connection As New SqliteConnection("Data Source=" & DatabaseFile(database))
                connection.Open()
                Using command As New SqliteCommand("VACUUM INTO @file", connection)
                    command.Parameters.AddWithValue("@file", file)
                    command.ExecuteNonQuery()
                End Using
            End Using
        Else
            If Not IO.File.Exists(file) Then Throw New SqlError(3201, String.Format("Cannot open backup device '{0}'. Operating system error 2(The system cannot find the file specified.).", file))
            Dim header(15) As Byte
            Using stream = IO.File.OpenRead(file)
                stream.Read(header, 0, 16)
            End Using
            If Encoding.ASCII.GetString(header) <> "SQLite format 3" & ChrW(0) Then Throw New SqlError(3241, String.Format("The media family on device '{0}' is incorrectly formed.", file))
            Dim reopen As Boolean = database.Equals(CurrentDatabase, StringComparison.OrdinalIgnoreCase)
            If reopen Then Close()
            IO.File.Copy(file, DatabaseFile(database), True)
            If reopen Then Open()
        End If
    End Sub

    ''' <summary>A path of the client, with Windows separators, as a path of this machine.</summary>
    Private Shared Function LocalPath(ByVal file As String) As String
        Return If(Path.DirectorySeparatorChar = "/"c, file.Replace("\"c, "/"c), file)
    End Function

    ''' <summary>The text of a literal ('...' or N'...') or the value of a parameter.</summary>
    Private Function Value(ByVal token As String) As String
        If token.StartsWith("@") Then Return CStr(_parameters(token))
        Return token.Substring(token.IndexOf("'"c) + 1).TrimEnd("'"c).Replace("''", "'")
    End Function

    ''' <summary>
    ''' Detaching leaves the database's file where RESTORE ... WITH MOVE put its data file (with an
    ''' empty log file beside it) and removes the database from the server.
    ''' </summary>
    Private Sub Detach(ByVal database As String)
        If Not DatabaseExists(database) OrElse database.Equals("master", StringComparison.OrdinalIgnoreCase) Then Throw New SqlError(3701, String.Format("Cannot detach the database '{0}' because it does not exist.", database))
        Dim file As String = DatabaseFile(database)
        Dim target As String = Nothing
        If _moves.TryGetValue(database.ToLower() & ".mdf", target) Then
            IO.File.Copy(file, target, True)
            Dim log As String = Nothing
            If _moves.TryGetValue(database.ToLower() & ".ldf", log) Then IO.File.WriteAllBytes(log, {})
        End If
        IO.File.Delete(file)
    End Sub

    Private Sub CreateOrDrop(ByVal create As Boolean, ByVal database As String)
        If create = DatabaseExists(database) Then Throw New SqlError(If(create, 1801, 3701), String.Format(If(create, "Database '{0}' already exists.", "Cannot drop the database '{0}', because it does not exist."), database))
        If create Then
            Using connection As New SqliteConnection("Data Source=" & DatabaseFile(database))
                connection.Open()
                Using command As New SqliteCommand("PRAGMA user_version = 1", connection)
                    command.ExecuteNonQuery()
                End Using
            End Using
        Else
            IO.File.Delete(DatabaseFile(database))
        End If
    End Sub

#End Region

#Region "Translation"

    ''' <summary>
    ''' Rewrites the code between literals; other databases named in it are attached.
    ''' </summary>
    Private Function Translate(ByVal statement As String) As String
        ' Literals are set aside while the code around them is rewritten; comments are dropped.
        Dim literals As New List(Of String)
        Dim masked As New StringBuilder
        Dim limit As String = Nothing
        For Each part In Tokens(statement)
            If part.StartsWith("'") OrElse part.StartsWith("N'") Then
                literals.Add(If(part.StartsWith("N"), part.Substring(1), part))
                masked.Append(ChrW(1) & (literals.Count - 1) & ChrW(1))
            ElseIf Not (part.StartsWith("--") OrElse part.StartsWith("/*")) Then
                masked.Append(part)
            End If
        Next
        Dim sql As String = masked.ToString()
        ' Catalog views.
        sql = Regex.Replace(sql, "(\[?master\]?\.)?(\[?dbo\]?\.|\[?sys\]?\.)?\[?sysdatabases\]?|(\[?master\]?\.)?\[?sys\]?\.\[?databases\]?", "temp.sys_databases", Options)
        sql = Regex.Replace(sql, "\[?INFORMATION_SCHEMA\]?\.\[?(TABLES|VIEWS|COLUMNS|KEY_COLUMN_USAGE|ROUTINES)\]?", "temp.information_schema_$1", Options)
        ' Names: db.dbo.table and db..table, then dbo.table.
        sql = Regex.Replace(sql, "(?<![\w\]\.])\[?(\w+)\]?\.(?:\[?dbo\]?)?\.", Function(n) Attach(n.Groups(1).Value) & ".", Options)
        sql = Regex.Replace(sql, "(?<![\w\]\.])\[?dbo\]?\.", "", Options)
        ' LIMIT is a keyword of SQLite only: as a T-SQL name it is quoted.
        sql = Regex.Replace(sql, "(?<![\[\w@])LIMIT(?![\]\w])", "[LIMIT]", Options)
        ' TOP n becomes LIMIT n.
        Dim top As Match = Regex.Match(sql, "^(\s*SELECT\s+(?:DISTINCT\s+)?)TOP\s*\(?\s*(\d+)\s*\)?", Options)
        If top.Success Then
            sql = top.Groups(1).Value & sql.Substring(top.Length)
            limit = top.Groups(2).Value
        End If
        ' T-SQL forms: INSERT without INTO, binary literals, functions and types.
        sql = Regex.Replace(sql, "^(\s*INSERT)\s+(?!INTO\b)", "$1 INTO ", Options)
        sql = Regex.Replace(sql, "\b0x([0-9A-F]*)\b", "X'$1'", Options)
        sql = Regex.Replace(sql, "\bGETDATE\s*\(\s*\)", "strftime('%Y-%m-%d %H:%M:%f', 'now', 'localtime')", Options)
        sql = Regex.Replace(sql, "\bGETUTCDATE\s*\(\s*\)", "strftime('%Y-%m-%d %H:%M:%f', 'now')", Options)
        sql = Regex.Replace(sql, "\bISNULL\s*\(", "IFNULL(", Options)
        sql = Regex.Replace(sql, "\bLEN\s*\(", "LENGTH(", Options)
        sql = Regex.Replace(sql, "\bNEWID\s*\(\s*\)", "lower(hex(randomblob(16)))", Options)
        sql = Regex.Replace(sql, "\bSCOPE_IDENTITY\s*\(\s*\)|@@IDENTITY", "last_insert_rowid()", Options)
        sql = Regex.Replace(sql, "\bSERVERPROPERTY\s*\([^)]*\)", "'Standard Edition'", Options)
        sql = Regex.Replace(sql, "\bHAS_DBACCESS\s*\([^)]*\)", "1", Options)
        sql = Regex.Replace(sql, "\bDB_NAME\s*\(\s*\)", "'" & CurrentDatabase & "'", Options)
        sql = Regex.Replace(sql, "@@VERSION\b", "'Microsoft SQL Server (stand-in)'", Options)
        sql = Regex.Replace(sql, "\b\[?INT\]?\s+IDENTITY\s*\(\s*\d+\s*,\s*\d+\s*\)(\s+NOT\s+NULL)?(\s+PRIMARY\s+KEY)?", "INTEGER PRIMARY KEY AUTOINCREMENT", Options)
        sql = Regex.Replace(sql, "\s+(NON)?CLUSTERED\b|\s+ON\s+\[?PRIMARY\]?", "", Options)
        If limit IsNot Nothing Then sql = sql.TrimEnd() & " LIMIT " & limit
        Return Regex.Replace(sql, ChrW(1) & "(\d+)" & ChrW(1), Function(n) literals(CInt(n.Groups(1).Value)))
    End Function

    ''' <summary>
    ''' Attaches the database of that name under its own name, once per batch.
    ''' </summary>
    Private Function Attach(ByVal name As String) As String
        If name.Equals("temp", StringComparison.OrdinalIgnoreCase) OrElse name.Equals("main", StringComparison.OrdinalIgnoreCase) Then Return name
        If name.Equals(CurrentDatabase, StringComparison.OrdinalIgnoreCase) Then Return "main"
        If Not DatabaseExists(name) OrElse name.Equals("master", StringComparison.OrdinalIgnoreCase) Then Throw New SqlError(208, String.Format("Invalid object name '{0}'.", name))
        Dim attached As Boolean = Query("SELECT COUNT(*) FROM pragma_database_list WHERE name = '" & name.Replace("'", "''") & "'").Rows(0)(0) > 0
        If Not attached Then
            Using command As New SqliteCommand("ATTACH DATABASE @file AS [" & name & "]", _connection)
                command.Parameters.AddWithValue("@file", DatabaseFile(name))
                command.ExecuteNonQuery()
            End Using
        End If
        Return "[" & name & "]"
    End Function

#End Region

#Region "Values"

    Private Function Query(ByVal sql As String) As StatementResult
        Using command As New SqliteCommand(sql, _connection)
            For Each parameter In _parameters
                If Regex.IsMatch(sql, Regex.Escape(parameter.Key) & "\b", RegexOptions.IgnoreCase) Then
                    command.Parameters.AddWithValue(parameter.Key, ToSqlite(parameter.Value))
                End If
            Next
            Using reader As SqliteDataReader = command.ExecuteReader()
                If reader.FieldCount = 0 Then Return New StatementResult With {.RowCount = reader.RecordsAffected}
                Dim result As New StatementResult With {.Columns = New List(Of Column)}
                While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    For i As Integer = 0 To reader.FieldCount - 1
                        ' A date column may hold a date written as text in another format ('02.12.2015'):
                        ' Sqlite reads only its own, so that text is passed on for ToDate.
                        Try
                            row(i) = If(reader.IsDBNull(i), DBNull.Value, reader.GetValue(i))
                        Catch ex As FormatException
                            row(i) = reader.GetString(i)
                        End Try
                    Next
                    result.Rows.Add(row)
                End While
                For i As Integer = 0 To reader.FieldCount - 1
                    Dim index As Integer = i
                    result.Columns.Add(New Column With {.Name = reader.GetName(i), .Kind = KindOf(reader.GetDataTypeName(i), result.Rows.Select(Function(r) r(index)))})
                Next
                Return result
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The column's kind from its declared type, or else from the values it holds.
    ''' </summary>
    Private Shared Function KindOf(ByVal declared As String, ByVal values As IEnumerable(Of Object)) As Kind
        declared = If(declared, "").ToUpperInvariant()
        If declared.Contains("BIGINT") Then Return Kind.BigInt
        If declared.Contains("BIT") OrElse declared.Contains("BOOL") Then Return Kind.Bit
        If declared.Contains("INT") Then Return Kind.Int
        If {"FLOAT", "REAL", "DOUBLE", "DECIMAL", "NUMERIC", "MONEY"}.Any(Function(t) declared.Contains(t)) Then Return Kind.Float
        If declared.Contains("DATE") OrElse declared.Contains("TIME") Then Return Kind.DateTime
        If declared.Contains("BINARY") OrElse declared.Contains("BLOB") OrElse declared.Contains("IMAGE") Then Return Kind.Binary
        If declared <> "" Then Return Kind.NVarChar
        Dim known = values.Where(Function(v) Not TypeOf v Is DBNull).ToList()
        If known.Count = 0 Then Return Kind.NVarChar
        If known.All(Function(v) TypeOf v Is Long OrElse TypeOf v Is Integer) Then
            Return If(known.All(Function(v) Convert.ToInt64(v) >= Integer.MinValue AndAlso Convert.ToInt64(v) <= Integer.MaxValue), Kind.Int, Kind.BigInt)
        End If
        If known.All(Function(v) TypeOf v Is Double OrElse TypeOf v Is Long OrElse TypeOf v Is Integer) Then Return Kind.Float
        If known.All(Function(v) TypeOf v Is Byte()) Then Return Kind.Binary
        If known.All(Function(v) TypeOf v Is Date) Then Return Kind.DateTime
        Return Kind.NVarChar
    End Function

    ''' <summary>
    ''' Dates are stored as sortable text, truth values as 0 and 1.
    ''' </summary>
    Private Shared Function ToSqlite(ByVal value As Object) As Object
        If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff")
        If TypeOf value Is Boolean Then Return If(CBool(value), 1, 0)
        If TypeOf value Is Decimal OrElse TypeOf value Is Single Then Return Convert.ToDouble(value)
        Return value
    End Function

    Public Shared Function ToDate(ByVal value As Object) As Date
        If TypeOf value Is Date Then Return CDate(value)
        Return Date.Parse(Convert.ToString(value, Globalization.CultureInfo.InvariantCulture), Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Shared Function ToBoolean(ByVal value As Object) As Boolean
        If TypeOf value Is String Then Return CStr(value) = "1" OrElse CStr(value).Equals("true", StringComparison.OrdinalIgnoreCase)
        Return Convert.ToBoolean(value)
    End Function

    Public Shared Function ToText(ByVal value As Object) As String
        If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff")
        Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
    End Function

#End Region

End Class
