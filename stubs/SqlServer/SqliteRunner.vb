' Part of the stand-in for Microsoft SQL Server: runs a session's statements on SQLite, after
' rewriting the T-SQL forms the Alta queries of this project use and SQLite lacks.
Imports System.IO
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Friend Class SqliteRunner
    Implements IDisposable

    Private Const IC As RegexOptions = RegexOptions.IgnoreCase
    Private Const UtcNow = "strftime('%Y-%m-%d %H:%M:%f','now')"
    Private ReadOnly _con As SqliteConnection

    ' BEGIN TRANSACTION; IF [NOT] EXISTS(SELECT * FROM sys.default_constraints WHERE name='..' AND
    ' parent_object_id = OBJECT_ID('..')) BEGIN ALTER TABLE .. ADD CONSTRAINT .. DEFAULT .. FOR ..; | DROP CONSTRAINT ..; END COMMIT;
    Private Shared ReadOnly ConstraintBatch As New Regex("^\s*BEGIN TRANSACTION;\s*IF\s+(?<not>NOT\s+)?EXISTS\s*\(\s*SELECT \* FROM sys\.default_constraints WHERE name\s*=\s*'(?<name>[^']+)' AND parent_object_id\s*=\s*OBJECT_ID\('(?<table>[^']+)'\)\)\s*BEGIN\s+ALTER TABLE (?<alter>[^;]+);\s*END\s*COMMIT;?\s*$", IC Or RegexOptions.Singleline)
    Private Shared ReadOnly AddDefault As New Regex("^(?<table>\S+)\s+ADD CONSTRAINT\s+(?<name>\S+)\s+DEFAULT\s+(?<value>.+?)\s+FOR\s+(?<column>\S+)\s*$", IC)
    Private Shared ReadOnly DropConstraint As New Regex("^(?<table>\S+)\s+DROP CONSTRAINT\s+(?<name>\S+)\s*$", IC)

    Public Sub New(database As String)
        Dim master = database.Equals("master", StringComparison.OrdinalIgnoreCase)
        Dim file = Path.Combine(Program.DataFolder, database & ".db")
        If Not master AndAlso Not IO.File.Exists(file) Then Throw New FileNotFoundException(database)
        _con = New SqliteConnection("Data Source=" & If(master, ":memory:", file) & ";Default Timeout=15")
        _con.Open()
        ' master.sys.databases: one row per database file; the service broker GUID is derived from the name.
        Exec("CREATE TEMP TABLE sys_databases (name nvarchar(128), service_broker_guid uniqueidentifier)")
        For Each other In Directory.GetFiles(Program.DataFolder, "*.db")
            Dim name = Path.GetFileNameWithoutExtension(other)
            Dim hash = Security.Cryptography.MD5.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(name.ToLowerInvariant()))
            Exec("INSERT INTO sys_databases VALUES ('" & name.Replace("'", "''") & "', '" & New Guid(hash).ToString() & "')")
            If Not name.Equals(database, StringComparison.OrdinalIgnoreCase) Then Exec("ATTACH DATABASE '" & other.Replace("'", "''") & "' AS [" & name & "]")
        Next
    End Sub

    Private Sub Exec(sql As String)
        Using cmd As New SqliteCommand(sql, _con)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Function ParameterNames(sql As String) As IEnumerable(Of String)
        Return (From m As Match In Regex.Matches(StripLiterals(sql), "(?<!@)@(\w+)") Select m.Groups(1).Value.ToLowerInvariant()).Distinct()
    End Function

    Private Shared Function StripLiterals(sql As String) As String
        Return Regex.Replace(sql, "'[^']*'", "''")
    End Function

    Public Shared Function ErrorNumber(message As String) As Integer
        If message.Contains("no such column") Then Return 207
        If message.Contains("no such table") Then Return 208
        If message.Contains("syntax error") Then Return 102
        Return 50000
    End Function

    Public Function Run(sql As String, params As Dictionary(Of String, Object), ByRef affected As Integer) As List(Of ResultSet)
        Dim results As New List(Of ResultSet)
        affected = -1
        Dim batch = ConstraintBatch.Match(sql)
        If batch.Success Then
            RunConstraintBatch(batch)
            Return results
        End If
        Using cmd As New SqliteCommand(Rewrite(sql), _con)
            For Each p In params
                cmd.Parameters.AddWithValue("@" & p.Key, ToSqlite(p.Value))
            Next
            Using reader = cmd.ExecuteReader()
                Do
                    If reader.FieldCount > 0 Then results.Add(ReadAll(reader))
                Loop While reader.NextResult()
                affected = reader.RecordsAffected
            End Using
        End Using
        Return results
    End Function

    ' A default constraint becomes a trigger of the same name that fills the column on insert.
    Private Sub RunConstraintBatch(batch As Match)
        Dim table = Unquote(batch.Groups("table").Value)
        Dim exists As Boolean
        Using cmd As New SqliteCommand("SELECT count(*) FROM sqlite_master WHERE type = 'trigger' AND name = @n AND tbl_name = @t COLLATE NOCASE", _con)
            cmd.Parameters.AddWithValue("@n", batch.Groups("name").Value)
            cmd.Parameters.AddWithValue("@t", table)
            exists = CLng(cmd.ExecuteScalar()) > 0
        End Using
        If exists = batch.Groups("not").Success Then Return
        Dim alter = batch.Groups("alter").Value.Trim()
        Dim add = AddDefault.Match(alter)
        Dim drop = DropConstraint.Match(alter)
        If add.Success Then
            Dim t = Unquote(add.Groups("table").Value)
            Dim c = Unquote(add.Groups("column").Value)
            Exec($"CREATE TRIGGER [{Unquote(add.Groups("name").Value)}] AFTER INSERT ON [{t}] FOR EACH ROW WHEN NEW.[{c}] IS NULL BEGIN UPDATE [{t}] SET [{c}] = {Rewrite(add.Groups("value").Value)} WHERE rowid = NEW.rowid; END")
        ElseIf drop.Success Then
            Exec($"DROP TRIGGER [{Unquote(drop.Groups("name").Value)}]")
        Else
            Throw New TdsException(102, "Incorrect syntax near 'ALTER TABLE " & alter & "'.")
        End If
    End Sub

    Private Shared Function Unquote(name As String) As String
        Return Regex.Replace(name, "(\[dbo\]|\bdbo)\.", "", IC).Replace("[", "").Replace("]", "")
    End Function

    Friend Shared Function Rewrite(sql As String) As String
        sql = sql.Replace(ChrW(160), " ")
        sql = Regex.Replace(sql, "(\[dbo\]|\bdbo)\.", "", IC)
        sql = Regex.Replace(sql, "\bmaster\.sys\.databases\b", "temp.sys_databases", IC)
        sql = Regex.Replace(sql, "\bisnull\s*\(", "ifnull(", IC)
        sql = Regex.Replace(sql, "\bgetutcdate\s*\(\s*\)", UtcNow, IC)
        sql = Regex.Replace(sql, "\bgetdate\s*\(\s*\)", "strftime('%Y-%m-%d %H:%M:%f','now','localtime')", IC)
        sql = Regex.Replace(sql, "\bscope_identity\b(\s*\(\s*\))?", "last_insert_rowid()", IC)
        sql = RewriteConvert(sql)
        ' SELECT TOP n ... becomes SELECT ... LIMIT n
        Dim top = Regex.Match(sql, "^\s*select\s+(distinct\s+)?(?<top>top\s*\(?\s*(?<n>\d+)\s*\)?\s+)", IC)
        If top.Success Then
            sql = sql.Remove(top.Groups("top").Index, top.Groups("top").Length).TrimEnd().TrimEnd(";"c) & " LIMIT " & top.Groups("n").Value
        End If
        ' a query in parentheses standing as a statement of its own
        Dim trimmed = sql.Trim()
        If trimmed.StartsWith("(") AndAlso trimmed.EndsWith(")") AndAlso ClosingParen(trimmed, 1) = trimmed.Length - 1 Then
            sql = trimmed.Substring(1, trimmed.Length - 2)
        End If
        ' parameter names are matched without regard to case, as under a case-insensitive collation
        Return Regex.Replace(sql, "'[^']*'|(?<!@)@(\w+)", Function(m) If(m.Groups(1).Success, "@" & m.Groups(1).Value.ToLowerInvariant(), m.Value))
    End Function

    ' Index of the ")" closing the parenthesis opened just before start; quoted text is skipped.
    Private Shared Function ClosingParen(sql As String, start As Integer) As Integer
        Dim depth = 0
        Dim quoted = False
        For i = start To sql.Length - 1
            Dim c = sql(i)
            If c = "'"c Then
                quoted = Not quoted
            ElseIf quoted Then
            ElseIf c = "("c Then
                depth += 1
            ElseIf c = ")"c Then
                If depth = 0 Then Return i
                depth -= 1
            End If
        Next
        Return -1
    End Function

    ' CONVERT(type, expr, 127) becomes ISO 8601 text; other CONVERTs keep the expression as it is.
    Private Shared Function RewriteConvert(sql As String) As String
        Dim m = Regex.Match(sql, "\bconvert\s*\(", IC)
        While m.Success
            Dim start = m.Index + m.Length
            Dim close = ClosingParen(sql, start)
            If close < 0 Then Exit While
            Dim args As New List(Of String)
            Dim from = start
            Dim i = start
            While i < close
                If sql(i) = "("c OrElse sql(i) = "'"c Then
                    i = If(sql(i) = "("c, ClosingParen(sql, i + 1), sql.IndexOf("'"c, i + 1))
                ElseIf sql(i) = ","c Then
                    args.Add(sql.Substring(from, i - from))
                    from = i + 1
                End If
                i += 1
            End While
            args.Add(sql.Substring(from, close - from))
            If args.Count < 2 Then Exit While
            Dim replacement = If(args.Count > 2 AndAlso args(2).Trim() = "127", "strftime('%Y-%m-%dT%H:%M:%f'," & args(1) & ")", "(" & args(1) & ")")
            sql = sql.Substring(0, m.Index) & replacement & sql.Substring(close + 1)
            m = Regex.Match(sql, "\bconvert\s*\(", IC)
        End While
        Return sql
    End Function

    Private Shared Function ToSqlite(value As Object) As Object
        If TypeOf value Is Date Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff")
        If TypeOf value Is Guid Then Return value.ToString()
        If TypeOf value Is Boolean Then Return If(CBool(value), 1L, 0L)
        If TypeOf value Is Decimal Then Return CDbl(value)
        Return value
    End Function

    Private Shared Function ReadAll(reader As SqliteDataReader) As ResultSet
        Dim result As New ResultSet
        Dim declared As New List(Of String)
        For i = 0 To reader.FieldCount - 1
            result.Names.Add(reader.GetName(i))
            declared.Add(If(reader.GetDataTypeName(i), "").ToLowerInvariant())
        Next
        While reader.Read()
            Dim row(reader.FieldCount - 1) As Object
            For i = 0 To row.Length - 1
                Try
                    row(i) = reader.GetValue(i)
                Catch ex As Exception
                    row(i) = DBNull.Value
                End Try
            Next
            result.Rows.Add(row)
        End While
        For i = 0 To declared.Count - 1
            Dim column = i
            Dim sample = result.Rows.Select(Function(r) r(column)).FirstOrDefault(Function(v) v IsNot Nothing AndAlso Not TypeOf v Is DBNull)
            Dim kind = KindOf(declared(i), sample)
            For Each row In result.Rows
                If Not Fits(row(i), kind) Then kind = ColumnKind.NVarChar
            Next
            result.Kinds.Add(kind)
            For Each row In result.Rows
                If kind = ColumnKind.NVarChar AndAlso row(i) IsNot Nothing AndAlso Not TypeOf row(i) Is DBNull AndAlso Not TypeOf row(i) Is String Then
                    row(i) = If(TypeOf row(i) Is Date, CDate(row(i)).ToString("yyyy-MM-dd HH:mm:ss.fff"), Convert.ToString(row(i), Globalization.CultureInfo.InvariantCulture))
                End If
            Next
        Next
        Return result
    End Function

    Private Shared Function KindOf(declared As String, sample As Object) As ColumnKind
        If declared.Contains("uniqueidentifier") Then Return ColumnKind.Guid
        If declared.Contains("date") Then Return ColumnKind.DateTime
        If declared = "bit" Then Return ColumnKind.Bit
        If declared.Contains("bigint") Then Return ColumnKind.BigInt
        If declared.Contains("int") Then Return ColumnKind.Int
        If declared.Contains("float") OrElse declared.Contains("real") OrElse declared.Contains("decimal") OrElse declared.Contains("numeric") OrElse declared.Contains("money") Then Return ColumnKind.Float
        If declared.Contains("binary") OrElse declared.Contains("image") OrElse declared.Contains("blob") Then Return ColumnKind.VarBinary
        If declared.Contains("char") OrElse declared.Contains("text") OrElse declared.Contains("xml") Then Return ColumnKind.NVarChar
        If TypeOf sample Is Long OrElse TypeOf sample Is Integer Then Return ColumnKind.BigInt
        If TypeOf sample Is Double Then Return ColumnKind.Float
        If TypeOf sample Is Byte() Then Return ColumnKind.VarBinary
        If TypeOf sample Is Date Then Return ColumnKind.DateTime
        If TypeOf sample Is Boolean Then Return ColumnKind.Bit
        If TypeOf sample Is Guid Then Return ColumnKind.Guid
        Return ColumnKind.NVarChar
    End Function

    Private Shared Function Fits(v As Object, kind As ColumnKind) As Boolean
        If v Is Nothing OrElse TypeOf v Is DBNull Then Return True
        Select Case kind
            Case ColumnKind.Int, ColumnKind.BigInt, ColumnKind.Float, ColumnKind.Bit
                Return TypeOf v Is Long OrElse TypeOf v Is Integer OrElse TypeOf v Is Short OrElse TypeOf v Is Byte OrElse TypeOf v Is Double OrElse TypeOf v Is Decimal OrElse TypeOf v Is Boolean
            Case ColumnKind.DateTime : Return TypeOf v Is Date
            Case ColumnKind.Guid : Return TypeOf v Is Guid
            Case ColumnKind.VarBinary : Return TypeOf v Is Byte()
            Case Else : Return True
        End Select
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _con.Dispose()
    End Sub
End Class
