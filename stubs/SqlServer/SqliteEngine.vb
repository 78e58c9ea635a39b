' Stand-in for SQL Server: runs one session's statements on SQLite (Mono.Data.Sqlite), one file per
' database in the data folder. T-SQL text is rewritten by TSql.vb; what SQLite has no form for
' (IDENTITY, rowversion, OUTPUT, MERGE, DELETE ... FROM ... JOIN, ALTER TABLE, sp_rename, catalog
' views, bulk load) is carried out here.
Imports System.Globalization
Imports Mono.Data.Sqlite

''' <summary>
''' Runs T-SQL batches for one session against one SQLite file per database. Execute splits the text
''' into statements and wraps each in a savepoint, so a failing statement is undone before its error
''' is rethrown as a SqlFault carrying a SQL Server number. Run then dispatches each statement on
''' its first keyword. The statement runners rewrite tokens through TSql and build SQLite text that
''' fills identity and rowversion columns, turns OUTPUT into RETURNING, and settles every MERGE row
''' before changing any. Table layouts live in TableDef records that DDL saves and Rebuild replays,
''' and identity counters are shared across sessions in a locked dictionary keyed by file or by
''' session.
''' </summary>
Public Class SqlFault
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(number As Integer, message As String)
        MyBase.New(message)
        Me.Number = number
    End Sub
End Class

Public Class ResultSet
    Public Names As New List(Of String), Types As New List(Of String), Identity As New List(Of Boolean)
    Public Rows As New List(Of Object())
End Class

Public Class StmtResult
    Public Rows As ResultSet
    Public Count As Long = -1
End Class

Public Class Engine
    Implements IDisposable

    Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss.fff"
    ''' <summary>
    ''' Identity counters live only in memory and start from the column's current MAX (MIN for a
    ''' negative step) when first needed. After a restart or a removed key, values of deleted top
    ''' rows are therefore handed out again, whereas SQL Server keeps the last value and does not
    ''' reuse them.
    ''' </summary>
    Private Shared ReadOnly Counters As New Dictionary(Of String, Long)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Rowversion values come from one counter shared by every database in the process, seeded from
    ''' the current UTC ticks, whereas SQL Server keeps a separate counter per database.
    ''' </summary>
    Private Shared s_rowVersion As Long = DateTime.UtcNow.Ticks
    Private Shared s_sessions As Integer = 50

    Public ReadOnly SessionId As Integer = Threading.Interlocked.Increment(s_sessions)
    Private ReadOnly m_dataDir As String
    Private m_conn As SqliteConnection
    Private m_file As String
    Private m_tranDepth As Integer
    Private m_identity As Object = DBNull.Value
    Private m_rowCount As Long
    Private m_fmtOnly As Boolean
    Private ReadOnly m_tableVars As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    Private m_params As Dictionary(Of String, Object)
    Public Property Database As String

    Shared Sub New()
        For Each f In GetType(SqlFunctions).GetNestedTypes()
            SqliteFunction.RegisterFunction(f)
        Next
    End Sub

    Public Sub New(dataDir As String, database As String)
        m_dataDir = dataDir
        Open(database)
    End Sub

    Private Sub Open(database As String)
        Dim file = FileOf(database)
        Dim conn As New SqliteConnection("Data Source=" & file & ";Version=3;Default Timeout=30;Journal Mode=WAL")
        conn.Open()
        TableDef.Exec(conn, "PRAGMA journal_mode=WAL")
        TableDef.EnsureTables(conn, "main")
        TableDef.EnsureTables(conn, "temp")
        If m_conn IsNot Nothing Then m_conn.Dispose()
        m_conn = conn : m_file = file : Me.Database = database
    End Sub

    ''' <summary>A database's file: an existing one whatever its case, else one named as given.</summary>
    Private Function FileOf(database As String) As String
        Dim found = IO.Directory.GetFiles(m_dataDir, "*.sqlite").FirstOrDefault(Function(f) String.Equals(IO.Path.GetFileNameWithoutExtension(f), database, StringComparison.OrdinalIgnoreCase))
        Return If(found, IO.Path.Combine(m_dataDir, database & ".sqlite"))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_conn IsNot Nothing Then m_conn.Dispose()
        m_conn = Nothing
    End Sub

    ' ---- transactions ----

    Public Sub Begin()
        If m_tranDepth = 0 Then Raw("BEGIN IMMEDIATE")
        m_tranDepth += 1
    End Sub

    Public Sub Commit()
        If m_tranDepth = 0 Then Throw New SqlFault(3902, "The COMMIT TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        m_tranDepth -= 1
        If m_tranDepth = 0 Then Raw("COMMIT")
    End Sub

    Public Sub Rollback()
        If m_tranDepth = 0 Then Throw New SqlFault(3903, "The ROLLBACK TRANSACTION request has no corresponding BEGIN TRANSACTION.")
        m_tranDepth = 0
        Raw("ROLLBACK")
    End Sub

    ''' <summary>A pooled connection's reset: open work is rolled back and #temp tables go.</summary>
    Public Sub Reset()
        If m_tranDepth > 0 Then Rollback()
        Dim temps As New List(Of String)
        Using cmd As New SqliteCommand("SELECT name FROM sqlite_temp_master WHERE type = 'table' AND (name LIKE '#%' OR name LIKE '@%')", m_conn)
            Using r = cmd.ExecuteReader()
                While r.Read() : temps.Add(r.GetString(0)) : End While
            End Using
        End Using
        For Each t In temps : DropTable(t) : Next
    End Sub

    Private Sub Raw(sql As String)
        TableDef.Exec(m_conn, sql)
    End Sub

    ' ---- batches ----

    Public Sub Execute(sql As String, params As Dictionary(Of String, Object), emit As Action(Of StmtResult))
        m_params = params
        Try
            For Each stmt In TSql.Split(TSql.Tokenize(sql))
                Dim first = stmt(0)
                If first.Is("BEGIN", "COMMIT", "ROLLBACK") Then
                    If first.Is("BEGIN") Then Begin() Else If first.Is("COMMIT") Then Commit() Else Rollback()
                    Continue For
                End If
                Dim sp = "s" & SessionId
                Raw("SAVEPOINT " & sp)
                Try
                    For Each res In Run(stmt)
                        emit(res)
                    Next
                    Raw("RELEASE " & sp)
                Catch ex As SqliteException
                    Raw("ROLLBACK TO " & sp) : Raw("RELEASE " & sp)
                    Throw Translate(ex)
                Catch
                    Raw("ROLLBACK TO " & sp) : Raw("RELEASE " & sp)
                    Throw
                End Try
            Next
        Finally
            For Each v In m_tableVars.ToList() : DropTable(v) : Next
            m_tableVars.Clear()
        End Try
    End Sub

    Private Shared Function Translate(ex As SqliteException) As SqlFault
        Dim m = ex.Message
        Dim map = {New KeyValuePair(Of String, Integer)("no such table", 208), New KeyValuePair(Of String, Integer)("no such column", 207),
                   New KeyValuePair(Of String, Integer)("UNIQUE constraint", 2627), New KeyValuePair(Of String, Integer)("NOT NULL constraint", 515),
                   New KeyValuePair(Of String, Integer)("already exists", 2714), New KeyValuePair(Of String, Integer)("syntax error", 102)}
        For Each p In map
            If m.IndexOf(p.Key, StringComparison.OrdinalIgnoreCase) >= 0 Then Return New SqlFault(p.Value, m.Replace(vbCr, "").Replace(vbLf, " "))
        Next
        ' SQLite errors that match none of the texts above all carry 50000, the number SQL Server
        ' uses for user-raised messages, rather than the number SQL Server would give.
        Return New SqlFault(50000, m)
    End Function

    Private Function Vars(name As String) As String
        Select Case name
            Case "@@IDENTITY" : Return If(TypeOf m_identity Is DBNull, "NULL", CStr(m_identity))
            Case "@@ROWCOUNT" : Return m_rowCount.ToString()
            Case "@@TRANCOUNT" : Return m_tranDepth.ToString()
            Case "@@SPID" : Return SessionId.ToString()
            ' This is fixed text, where SQL Server returns its full build and platform
            ' description.
            Case "@@VERSION" : Return "'Microsoft SQL Server 2012 (stand-in)'"
            ' Every other @@ variable, @@ERROR and @@SERVERNAME among them, reads as NULL here.
            Case Else : Return "NULL"
        End Select
    End Function

    Private Function Rewrite(t As List(Of Tok)) As List(Of Tok)
        Return TSql.Rewrite(t, AddressOf Vars, m_tableVars)
    End Function

    Private Function Run(t As List(Of Tok)) As IEnumerable(Of StmtResult)
        Dim kw = t(0).Text.ToUpperInvariant()
        Dim kw2 = If(t.Count > 1, t(1).Text.ToUpperInvariant(), "")
        Select Case kw
            Case "SELECT", "WITH" : Return {RunSelect(t)}
            Case "INSERT" : Return {RunInsert(Rewrite(t))}
            Case "UPDATE" : Return {RunUpdate(Rewrite(t))}
            Case "DELETE" : Return {RunDelete(Rewrite(t))}
            Case "MERGE" : Return {RunMerge(Rewrite(t))}
            Case "TRUNCATE"
                Dim i = 2
                Dim name = TSql.ReadObjectName(t, i)
                Raw("DELETE FROM " & TableDef.QuoteName(name))
                SyncLock Counters : Counters.Remove(CounterKey(name)) : End SyncLock
            Case "CREATE"
                If kw2 = "TABLE" Then
                    Dim i = 2
                    CreateTable(ParseTable(TSql.ReadObjectName(t, i), t, i))
                ElseIf kw2 = "DATABASE" Then
                    ' An existing file is opened without complaint, where SQL Server fails for a
                    ' database that already exists.
                    Using c As New SqliteConnection("Data Source=" & FileOf(t(2).Text) & ";Version=3")
                        c.Open()
                    End Using
                Else
                    CreateIndex(t)
                End If
            Case "ALTER" : AlterTable(t)
            Case "DROP"
                Dim i = 2
                If kw2 = "INDEX" Then
                    Dim idx = TSql.ReadObjectName(t, i), tbl As String
                    If i < t.Count AndAlso t(i).Is("ON") Then
                        i += 1 : tbl = TSql.ReadObjectName(t, i)
                    Else
                        tbl = t(2).Text
                    End If
                    Raw("DROP INDEX " & TableDef.QuoteName(tbl & "$" & idx))
                Else
                    Dim ifExists = t(i).Is("IF")
                    If ifExists Then i += 2
                    Do
                        Dim name = TSql.ReadObjectName(t, i)
                        If Not ifExists OrElse Exists(name) Then DropTable(name)
                        If i < t.Count AndAlso t(i).Is(",") Then i += 1 Else Exit Do
                    Loop
                End If
            Case "DECLARE"
                ' A DECLARE of a scalar variable is passed over silently; its name then fails in
                ' Command unless the client sent it as a parameter.
                If t.Count > 2 AndAlso t(2).Is("TABLE") Then
                    Dim i = 3
                    Dim name = t(1).Text
                    If Exists(name) Then DropTable(name)
                    CreateTable(ParseTable(name, t, i))
                    m_tableVars.Add(name)
                End If
            ' SET options other than FMTONLY and IDENTITY_INSERT, NOCOUNT among them, are accepted
            ' and change nothing here.
            Case "SET"
                ' FMTONLY only empties SELECT results in RunSelect; INSERT, UPDATE and DELETE
                ' still change rows while it is ON, which SQL Server does not do.
                If kw2 = "FMTONLY" Then m_fmtOnly = t(2).Is("ON")
                ' The ON or OFF after the name is ignored, and an INSERT that names the identity
                ' column is accepted at any time, whereas SQL Server refuses it (error 544) unless
                ' IDENTITY_INSERT is ON.
                If kw2 = "IDENTITY_INSERT" Then
                    Dim i = 2
                    Dim name = TSql.ReadObjectName(t, i)
                    SyncLock Counters : Counters.Remove(CounterKey(name)) : End SyncLock
                End If
            Case "EXEC", "EXECUTE" : Return RunExec(t)
            Case "USE"
                If m_tranDepth > 0 Then Throw New SqlFault(574, "USE is not allowed inside a transaction.")
                ' A database with no file gets a new empty one when opened here, whereas SQL
                ' Server rejects USE of a database that does not exist.
                Open(t(1).Text)
            Case Else
                ' Statements such as IF, WHILE, PRINT or RAISERROR, which SQL Server runs, end
                ' here with error 102.
                Throw New SqlFault(102, "Incorrect syntax near '" & t(0).Text & "'.")
        End Select
        Return {}
    End Function

    ' ---- running SQLite text ----

    Private Shared ReadOnly Trace As Boolean = Environment.GetEnvironmentVariable("SQLSERVER_STANDIN_TRACE") = "1"

    Private Function Command(sql As String) As SqliteCommand
        If Trace Then Console.Error.WriteLine("[" & SessionId & "] " & sql)
        Dim cmd As New SqliteCommand(sql, m_conn)
        For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(sql, "(?<![\w@""`])@\w+")
            Dim name = m.Value
            If cmd.Parameters.Contains(name) Then Continue For
            Dim v As Object = Nothing
            If m_params Is Nothing OrElse Not m_params.TryGetValue(name, v) Then
                If sql.Contains("'") AndAlso InsideString(sql, m.Index) Then Continue For
                Throw New SqlFault(137, "Must declare the scalar variable """ & name & """.")
            End If
            cmd.Parameters.AddWithValue(name, ToSqlite(v))
        Next
        Return cmd
    End Function

    Private Shared Function InsideString(sql As String, at As Integer) As Boolean
        Return sql.Substring(0, at).Count(Function(c) c = "'"c) Mod 2 = 1
    End Function

    Public Shared Function ToSqlite(v As Object) As Object
        If v Is Nothing Then Return DBNull.Value
        ' Guids are stored as uppercase text, so they sort as strings, unlike SQL Server, which
        ' orders uniqueidentifier by its last byte group first.
        If TypeOf v Is Guid Then Return DirectCast(v, Guid).ToString("D").ToUpperInvariant()
        ' Times past the millisecond are cut off, so datetime2 values lose digits that SQL Server
        ' would keep.
        If TypeOf v Is DateTime Then Return CDate(v).ToString(DateFormat, CultureInfo.InvariantCulture)
        ' Decimals become doubles, so values with more than about 15 significant digits lose
        ' precision, unlike SQL Server's exact decimal and money types.
        If TypeOf v Is Decimal Then Return CDbl(CDec(v))
        If TypeOf v Is Boolean Then Return If(CBool(v), 1L, 0L)
        Return v
    End Function

    Private Function NonQuery(sql As String) As Integer
        Using cmd = Command(sql)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    Private Function Query(sql As String) As ResultSet
        Dim rs As New ResultSet()
        Using cmd = Command(sql)
            Using r = cmd.ExecuteReader()
                For i = 0 To r.FieldCount - 1
                    Dim decl = r.GetDataTypeName(i)
                    Dim name = r.GetName(i)
                    If decl = "" AndAlso (name.Contains("(") OrElse name.Contains(" ") OrElse name.Contains("'")) Then name = ""
                    rs.Names.Add(name) : rs.Types.Add(decl) : rs.Identity.Add(False)
                Next
                While r.Read()
                    Dim row(r.FieldCount - 1) As Object
                    For i = 0 To row.Length - 1
                        Try
                            row(i) = r.GetValue(i)
                        Catch ex As Exception
                            row(i) = r.GetString(i)
                        End Try
                    Next
                    rs.Rows.Add(row)
                End While
            End Using
        End Using
        Return rs
    End Function

    Private Function Scalar(sql As String) As Object
        Using cmd = Command(sql)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Function Exists(name As String) As Boolean
        Dim master = If(name.StartsWith("#") OrElse name.StartsWith("@"), "sqlite_temp_master", "main.sqlite_master")
        Return CLng(Scalar("SELECT COUNT(*) FROM " & master & " WHERE type = 'table' AND name = '" & name.Replace("'", "''") & "' COLLATE NOCASE")) > 0
    End Function

    Private Function Def(name As String) As TableDef
        Return TableDef.Load(m_conn, name)
    End Function

    ' ---- SELECT ----

    Private Function RunSelect(src As List(Of Tok)) As StmtResult
        ' SELECT @@IDENTITY / SCOPE_IDENTITY() comes back as numeric(38,0), as SQL Server sends it.
        If src.Count <= 5 AndAlso src.Count >= 2 AndAlso (src(1).Text.ToUpperInvariant() = "@@IDENTITY" OrElse src(1).Is("SCOPE_IDENTITY")) Then
            Dim rs As New ResultSet()
            rs.Names.Add(If(src(src.Count - 2).Is("AS"), src(src.Count - 1).Text, "")) : rs.Types.Add("numeric(38,0)") : rs.Identity.Add(False)
            rs.Rows.Add({m_identity})
            Return New StmtResult With {.Rows = rs}
        End If
        Dim t = Rewrite(src)
        If t.Any(Function(x) x.Kind = TokKind.Name AndAlso CatalogViews.IsView(x.Text)) Then CatalogViews.Build(m_conn, Database, m_dataDir)
        Dim result = Query(TSql.Join(t))
        ' SQLite declares no type for an expression column: it gets the one SQL Server gives it,
        ' else the one its values show (Tds.vb).
        If result.Types.Contains("") Then
            Dim typed = TSql.SelectTypes(src, AddressOf Def)
            For i = 0 To If(typed.Count = result.Types.Count, typed.Count, 0) - 1
                If result.Types(i) = "" AndAlso typed(i) IsNot Nothing Then result.Types(i) = typed(i).ToString()
            Next
        End If
        If m_fmtOnly Then result.Rows.Clear()
        m_rowCount = result.Rows.Count
        Return New StmtResult With {.Rows = result}
    End Function

    ' ---- INSERT ----

    Private Function CounterKey(table As String) As String
        Return If(table.StartsWith("#") OrElse table.StartsWith("@"), SessionId & "|", m_file & "|") & table
    End Function

    ''' <summary>Reserves n identity values for the table and returns the first.</summary>
    Private Function NextIdentity(td As TableDef, n As Long) As Long
        Dim c = td.Identity
        Dim key = CounterKey(td.Name)
        SyncLock Counters
            Dim last As Long
            If Not Counters.TryGetValue(key, last) Then
                Dim max = Scalar("SELECT " & If(c.Step > 0, "MAX(", "MIN(") & TableDef.QuoteName(c.Name) & ") FROM " & TableDef.QuoteName(td.Name))
                last = If(max Is Nothing OrElse TypeOf max Is DBNull, c.Seed.Value - c.Step, CLng(max))
            End If
            Counters(key) = last + c.Step * n
            Return last + c.Step
        End SyncLock
    End Function

    Private Shared Function NextRowVersion() As String
        Dim v = Threading.Interlocked.Increment(s_rowVersion)
        Return "X'" & v.ToString("X16") & "'"
    End Function

    Private Function RunInsert(t As List(Of Tok)) As StmtResult
        Dim i = 1
        If t(i).Is("INTO") Then i += 1
        Dim table = TSql.ReadObjectName(t, i)
        Dim cols As New List(Of String)
        If t(i).Is("(") Then
            Dim close = TSql.CloseOf(t, i)
            cols = TSql.SplitCommas(t.GetRange(i + 1, close - i - 1)).Select(Function(p) p(p.Count - 1).Text).ToList()
            i = close + 1
        End If
        Dim output As List(Of Tok) = Nothing
        If t(i).Is("OUTPUT") Then
            Dim e = TSql.FindTop(t, i, "VALUES", "SELECT", "DEFAULT", "WITH")
            output = t.GetRange(i + 1, e - i - 1)
            i = e
        End If
        Dim source = t.GetRange(i, t.Count - i)
        Dim td = Def(table)
        Dim ident = If(td Is Nothing, Nothing, td.Identity), rv = If(td Is Nothing, Nothing, td.RowVersion)
        If cols.Count = 0 AndAlso td IsNot Nothing Then cols = td.Cols.Where(Function(c) c IsNot ident AndAlso c IsNot rv).Select(Function(c) c.Name).ToList()
        Dim addIdent = ident IsNot Nothing AndAlso Not cols.Contains(ident.Name, StringComparer.OrdinalIgnoreCase)
        Dim addRv = rv IsNot Nothing AndAlso Not cols.Contains(rv.Name, StringComparer.OrdinalIgnoreCase)
        Dim extraCols As New List(Of String), extra As New List(Of String)
        Dim first As Long = 0
        If addIdent Then
            ' Count the rows first, so the identity values can be reserved in one step.
            Dim n As Long
            If source(0).Is("DEFAULT") Then
                n = 1
            Else
                n = CLng(Scalar("SELECT COUNT(*) FROM (" & TSql.Join(source) & ")"))
            End If
            first = NextIdentity(td, Math.Max(n, 1))
            extraCols.Add(ident.Name) : extra.Add(first & " + " & ident.Step & " * (ROW_NUMBER() OVER () - 1)")
        End If
        If addRv Then extraCols.Add(rv.Name) : extra.Add(NextRowVersion())
        Dim sql = "INSERT INTO " & TableDef.QuoteName(table)
        If source(0).Is("DEFAULT") Then
            sql &= If(extra.Count = 0, " DEFAULT VALUES", " (" & String.Join(", ", extraCols.Select(AddressOf TableDef.QuoteName)) & ") VALUES (" & String.Join(", ", extra.Select(Function(x) x.Replace(" * (ROW_NUMBER() OVER () - 1)", ""))) & ")")
        ElseIf extra.Count = 0 Then
            sql &= " (" & String.Join(", ", cols.Select(AddressOf TableDef.QuoteName)) & ") " & TSql.Join(source)
        Else
            sql &= " (" & String.Join(", ", cols.Concat(extraCols).Select(AddressOf TableDef.QuoteName)) & ") SELECT *, " & String.Join(", ", extra) & " FROM (" & TSql.Join(source) & ")"
        End If
        Dim res = WithOutput(sql, output, "INSERT")
        If addIdent AndAlso res.Count > 0 Then m_identity = first + ident.Step * (res.Count - 1)
        If ident IsNot Nothing AndAlso Not addIdent Then SyncLock Counters : Counters.Remove(CounterKey(table)) : End SyncLock
        Return res
    End Function

    ''' <summary>Runs an INSERT/UPDATE/DELETE, with an OUTPUT clause turned into RETURNING: its
    ''' rows go to the client, or into the table variable named after INTO.</summary>
    Private Function WithOutput(sql As String, output As List(Of Tok), action As String) As StmtResult
        If output Is Nothing Then
            Dim n = NonQuery(sql)
            m_rowCount = n
            Return New StmtResult With {.Count = n}
        End If
        Dim into = TSql.FindTop(output, 0, "INTO")
        Dim items = If(into < 0, output, output.GetRange(0, into))
        Dim rs = Query(sql & " RETURNING " & TSql.Join(OutputItems(items, action, Nothing)))
        m_rowCount = rs.Rows.Count
        If into < 0 Then Return New StmtResult With {.Rows = rs, .Count = rs.Rows.Count}
        IntoTable(output, into, rs)
        Return New StmtResult With {.Count = rs.Rows.Count}
    End Function

    Private Sub IntoTable(output As List(Of Tok), into As Integer, rs As ResultSet)
        Dim j = into + 1
        Dim target = TSql.ReadObjectName(output, j)
        Dim cols = ""
        If j < output.Count AndAlso output(j).Is("(") Then cols = " " & TSql.Join(output.GetRange(j, TSql.CloseOf(output, j) - j + 1))
        For Each row In rs.Rows
            Using cmd As New SqliteCommand("INSERT INTO " & TableDef.QuoteName(target) & cols & " VALUES (" & String.Join(", ", row.Select(Function(x, k) "@p" & k)) & ")", m_conn)
                For k = 0 To row.Length - 1 : cmd.Parameters.AddWithValue("@p" & k, ToSqlite(row(k))) : Next
                cmd.ExecuteNonQuery()
            End Using
        Next
    End Sub

    ''' <summary>OUTPUT items as SQLite expressions: INSERTED./DELETED. name the target row
    ''' (through alias when given), $action becomes the action's name.</summary>
    Private Shared Function OutputItems(items As List(Of Tok), action As String, aliasName As String) As List(Of Tok)
        Dim r As New List(Of Tok)
        For k = 0 To items.Count - 1
            Dim x = items(k)
            ' INSERTED and DELETED may stand bracketed, as [INSERTED].[col].
            Dim strRow = If(x.IsIdent, x.Text.ToUpperInvariant(), "")
            If (strRow = "INSERTED" OrElse strRow = "DELETED") AndAlso k + 1 < items.Count AndAlso items(k + 1).Is(".") Then
                If (strRow = "INSERTED" AndAlso action = "DELETE") OrElse (strRow = "DELETED" AndAlso action = "INSERT") Then
                    r.Add(New Tok(TokKind.Word, "NULL")) : k += 2 : Continue For
                End If
                If aliasName Is Nothing Then k += 1 : Continue For
                r.Add(New Tok(TokKind.Name, aliasName)) : Continue For
            End If
            If x.Text.Equals("$action", StringComparison.OrdinalIgnoreCase) Then r.Add(New Tok(TokKind.Str, "'" & action & "'")) : Continue For
            r.Add(x)
        Next
        Return r
    End Function

    ' ---- UPDATE / DELETE ----

    Private Function RunUpdate(t As List(Of Tok)) As StmtResult
        Dim i = 1
        Dim table = TSql.ReadObjectName(t, i)
        Dim output As List(Of Tok) = Nothing
        Dim o = TSql.FindTop(t, i, "OUTPUT")
        If o >= 0 Then
            Dim e = TSql.FindTop(t, o, "FROM", "WHERE")
            If e < 0 Then e = t.Count
            output = t.GetRange(o + 1, e - o - 1)
            t.RemoveRange(o, e - o)
        End If
        Dim setEnd = TSql.FindTop(t, i, "FROM", "WHERE")
        If setEnd < 0 Then setEnd = t.Count
        Dim assigns = TSql.SplitCommas(t.GetRange(i + 1, setEnd - i - 1))
        For Each a In assigns
            If a.Count > 2 AndAlso a(1).Is(".") Then a.RemoveRange(0, 2)
        Next
        Dim td = Def(table)
        Dim rv = If(td Is Nothing, Nothing, td.RowVersion)
        Dim sql = "UPDATE " & TableDef.QuoteName(table) & " SET " & String.Join(", ", assigns.Select(AddressOf TSql.Join))
        If rv IsNot Nothing Then sql &= ", " & TableDef.QuoteName(rv.Name) & " = " & NextRowVersion()
        sql &= " " & TSql.Join(t.Skip(setEnd))
        Return WithOutput(sql, output, "UPDATE")
    End Function

    Private Function RunDelete(t As List(Of Tok)) As StmtResult
        Dim output As List(Of Tok) = Nothing
        Dim o = TSql.FindTop(t, 1, "OUTPUT")
        If o >= 0 Then
            Dim e = TSql.FindTop(t, o, "FROM", "WHERE")
            If e < 0 Then e = t.Count
            output = t.GetRange(o + 1, e - o - 1)
            t.RemoveRange(o, e - o)
        End If
        Dim i = 1
        If t(i).Is("FROM") Then
            i += 1
            Dim tbl = TSql.ReadObjectName(t, i)
            Return WithOutput("DELETE FROM " & TableDef.QuoteName(tbl) & " " & TSql.Join(t.Skip(i)), output, "DELETE")
        End If
        Dim target = TSql.ReadObjectName(t, i)
        If i >= t.Count OrElse Not t(i).Is("FROM") Then
            Return WithOutput("DELETE FROM " & TableDef.QuoteName(target) & " " & TSql.Join(t.Skip(i)), output, "DELETE")
        End If
        ' DELETE alias FROM T alias JOIN ...: delete the rows of T that the join finds.
        Dim from = t.Skip(i).ToList()
        Dim table = target
        For k = 1 To from.Count - 1
            Dim a = k + If(from(k).Is("AS"), 1, 0)
            If from(k - 1).IsIdent AndAlso a < from.Count AndAlso from(a).IsIdent AndAlso String.Equals(from(a).Text, target, StringComparison.OrdinalIgnoreCase) AndAlso (a <> k OrElse Not from(k - 1).Is("FROM", "JOIN")) Then
                table = from(k - 1).Text : Exit For
            End If
        Next
        Return WithOutput("DELETE FROM " & TableDef.QuoteName(table) & " WHERE rowid IN (SELECT " & TableDef.QuoteName(target) & ".rowid " & TSql.Join(from) & ")", output, "DELETE")
    End Function

    ' ---- MERGE ----

    Private Class WhenClause
        Public Kind As String, Cond As String, Action As String, Body As List(Of Tok)
    End Class

    Private Function RunMerge(t As List(Of Tok)) As StmtResult
        Dim i = 1
        If t(i).Is("INTO") Then i += 1
        Dim target = TSql.ReadObjectName(t, i)
        Dim ta = target
        If t(i).Is("AS") Then i += 1
        If Not t(i).Is("USING") Then ta = t(i).Text : i += 1
        i += 1
        Dim source = TSql.ReadObjectName(t, i)
        Dim sa = source
        If t(i).Is("AS") Then i += 1
        If Not t(i).Is("ON") Then sa = t(i).Text : i += 1
        Dim w = TSql.FindTop(t, i, "WHEN")
        Dim outAt = TSql.FindTop(t, i, "OUTPUT")
        Dim onCond = TSql.Join(t.GetRange(i + 1, w - i - 1))
        Dim clauses As New List(Of WhenClause)
        Dim endAll = If(outAt < 0, t.Count, outAt)
        While w >= 0 AndAlso w < endAll
            Dim nextW = TSql.FindTop(t, w + 1, "WHEN")
            If nextW < 0 OrElse nextW > endAll Then nextW = endAll
            Dim c = t.GetRange(w, nextW - w)
            Dim thenAt = TSql.FindTop(c, 0, "THEN")
            Dim kind = If(c(1).Is("MATCHED"), "M", If(c.Take(thenAt).Any(Function(x) x.Is("SOURCE")), "S", "T"))
            Dim andAt = TSql.FindTop(c, 0, "AND")
            Dim cond = If(andAt >= 0 AndAlso andAt < thenAt, TSql.Join(c.GetRange(andAt + 1, thenAt - andAt - 1)), "1")
            clauses.Add(New WhenClause With {.Kind = kind, .Cond = cond, .Action = c(thenAt + 1).Text.ToUpperInvariant(), .Body = c.Skip(thenAt + 2).ToList()})
            w = If(nextW >= endAll, -1, nextW)
        End While
        Dim qT = TableDef.QuoteName(target), qS = TableDef.QuoteName(source), qTa = TableDef.QuoteName(ta), qSa = TableDef.QuoteName(sa)
        ' Every row's fate is settled before anything changes, as in one MERGE statement.
        Dim work As New List(Of Tuple(Of WhenClause, Object, Object))
        Dim taken As New HashSet(Of String)
        For Each c In clauses
            Dim sql As String
            Select Case c.Kind
                Case "M" : sql = "SELECT " & qTa & ".rowid, " & qSa & ".rowid FROM " & qT & " AS " & qTa & " JOIN " & qS & " AS " & qSa & " ON " & onCond & " WHERE " & c.Cond
                Case "T" : sql = "SELECT NULL, " & qSa & ".rowid FROM " & qS & " AS " & qSa & " WHERE NOT EXISTS (SELECT 1 FROM " & qT & " AS " & qTa & " WHERE " & onCond & ") AND " & c.Cond
                Case Else : sql = "SELECT " & qTa & ".rowid, NULL FROM " & qT & " AS " & qTa & " WHERE NOT EXISTS (SELECT 1 FROM " & qS & " AS " & qSa & " WHERE " & onCond & ") AND " & c.Cond
            End Select
            For Each row In Query(sql).Rows
                Dim key = c.Kind & "|" & If(c.Kind = "T", row(1), row(0)).ToString()
                ' A target row met by several source rows is acted on only once, for the first
                ' such pair, with no error; SQL Server fails such a MERGE with error 8672.
                If taken.Add(key) Then work.Add(Tuple.Create(c, row(0), row(1)))
            Next
        Next
        Dim outItems As List(Of Tok) = Nothing, into = -1
        Dim output As List(Of Tok) = Nothing
        If outAt >= 0 Then
            output = t.Skip(outAt + 1).ToList()
            into = TSql.FindTop(output, 0, "INTO")
            outItems = If(into < 0, output, output.GetRange(0, into))
        End If
        Dim outRows As ResultSet = Nothing
        Dim td = Def(target)
        Dim rv = If(td Is Nothing, Nothing, td.RowVersion)
        For Each wk In work
            Dim c = wk.Item1, dRow = wk.Item2, sRow = wk.Item3
            m_params("@__d") = dRow : m_params("@__s") = sRow
            If c.Action = "DELETE" Then
                CollectOutput(outRows, outItems, "DELETE", qT, qS, qTa, qSa)
                NonQuery("DELETE FROM " & qT & " WHERE rowid = @__d")
            ElseIf c.Action = "UPDATE" Then
                Dim assigns = TSql.SplitCommas(c.Body.Skip(1).ToList())
                For Each a In assigns
                    If a.Count > 2 AndAlso a(1).Is(".") Then a.RemoveRange(0, 2)
                Next
                Dim sets = String.Join(", ", assigns.Select(AddressOf TSql.Join))
                If rv IsNot Nothing Then sets &= ", " & TableDef.QuoteName(rv.Name) & " = " & NextRowVersion()
                NonQuery("UPDATE " & qT & " AS " & qTa & " SET " & sets & " FROM " & qS & " AS " & qSa & " WHERE " & qTa & ".rowid = @__d AND " & qSa & ".rowid = @__s")
                CollectOutput(outRows, outItems, "UPDATE", qT, qS, qTa, qSa)
            Else
                Dim vAt = TSql.FindTop(c.Body, 0, "VALUES")
                Dim ins As New List(Of Tok) From {New Tok(TokKind.Word, "INSERT"), New Tok(TokKind.Word, "INTO"), New Tok(TokKind.Name, target)}
                ins.AddRange(c.Body.Take(vAt))
                ins.AddRange(TSql.Tokenize("SELECT " & TSql.Join(c.Body.GetRange(vAt + 2, TSql.CloseOf(c.Body, vAt + 1) - vAt - 2)) & " FROM " & qS & " AS " & qSa & " WHERE " & qSa & ".rowid = @__s"))
                RunInsert(ins)
                m_params("@__d") = Scalar("SELECT last_insert_rowid()")
                CollectOutput(outRows, outItems, "INSERT", qT, qS, qTa, qSa)
            End If
        Next
        m_rowCount = work.Count
        If outRows Is Nothing Then Return New StmtResult With {.Count = work.Count}
        If into < 0 Then Return New StmtResult With {.Rows = outRows, .Count = work.Count}
        IntoTable(output, into, outRows)
        Return New StmtResult With {.Count = work.Count}
    End Function

    Private Sub CollectOutput(ByRef rows As ResultSet, items As List(Of Tok), action As String, qT As String, qS As String, qTa As String, qSa As String)
        If items Is Nothing Then Return
        Dim rs = Query("SELECT " & TSql.Join(OutputItems(items, action, qTa.Trim(""""c))) & " FROM " & qT & " AS " & qTa & " LEFT JOIN " & qS & " AS " & qSa & " ON " & qSa & ".rowid = @__s WHERE " & qTa & ".rowid = @__d")
        If rows Is Nothing Then rows = New ResultSet With {.Names = rs.Names, .Types = rs.Types, .Identity = rs.Identity}
        rows.Rows.AddRange(rs.Rows)
    End Sub

    ' ---- EXEC ----

    Private Function RunExec(t As List(Of Tok)) As IEnumerable(Of StmtResult)
        Dim i = 1
        Dim proc = TSql.ReadObjectName(t, i).ToLowerInvariant()
        Dim args = TSql.SplitCommas(t.Skip(i).ToList()).Where(Function(a) a.Count > 0).Select(Function(a) a(0).Text.Trim("'"c)).ToList()
        Select Case proc
            Case "sp_tablecollations_100"
                ' SqlBulkCopy reads one row per column; a NULL collation_name adds no COLLATE clause.
                Dim name = TSql.Tokenize(args(0)).Last().Text
                Dim rs As New ResultSet()
                For Each c In {"colid INT", "name NVARCHAR(128)", "tds_collation VARBINARY(5)", "collation_name NVARCHAR(128)"}
                    rs.Names.Add(c.Split(" "c)(0)) : rs.Types.Add(c.Split(" "c)(1)) : rs.Identity.Add(False)
                Next
                Dim td = Def(name)
                If td IsNot Nothing Then
                    For k = 0 To td.Cols.Count - 1 : rs.Rows.Add({k + 1, td.Cols(k).Name, DBNull.Value, DBNull.Value}) : Next
                End If
                Return {New StmtResult With {.Rows = rs}}
            Case "sp_rename"
                Dim kind = If(args.Count > 2, args(2).ToUpperInvariant(), "OBJECT")
                If kind = "COLUMN" Then
                    Dim dot = args(0).LastIndexOf("."c)
                    Dim tbl = Unquote(args(0).Substring(0, dot)), col = Unquote(args(0).Substring(dot + 1))
                    Dim td = Def(tbl)
                    td.Col(col).Name = args(1)
                    For Each k In td.Cons : k.Cols = k.Cols.Select(Function(x) If(String.Equals(x, col, StringComparison.OrdinalIgnoreCase), args(1), x)).ToList() : Next
                    Raw("ALTER TABLE " & TableDef.QuoteName(tbl) & " RENAME COLUMN " & TableDef.QuoteName(col) & " TO " & TableDef.QuoteName(args(1)))
                    td.Save(m_conn)
                Else
                    RenameTable(Unquote(args(0)), Unquote(args(1)))
                End If
                Return {}
            Case Else
                ' sp_executesql and every other procedure apart from the two above fail here with
                ' error 2812, though SQL Server provides them.
                Throw New SqlFault(2812, "Could not find stored procedure '" & proc & "'.")
        End Select
    End Function

    ''' <summary>The last part of a name given as text: [dbo].[T], dbo.T or T.</summary>
    Private Shared Function Unquote(name As String) As String
        If name.Contains("[") OrElse name.Contains("""") Then Return TSql.Tokenize(name).Last().Text
        Return name.Substring(name.LastIndexOf("."c) + 1)
    End Function

    ' ---- DDL ----

    Private Function ParseTable(name As String, t As List(Of Tok), open As Integer) As TableDef
        Dim td As New TableDef With {.Name = name}
        Dim close = TSql.CloseOf(t, open)
        For Each part In TSql.SplitCommas(t.GetRange(open + 1, close - open - 1))
            If part.Count = 0 Then Continue For
            ' CHECK and inline INDEX entries make ParseConstraint return Nothing, so they are
            ' dropped and CHECK conditions are never enforced, unlike in SQL Server.
            If part(0).Is("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "INDEX") AndAlso part(0).Kind = TokKind.Word Then
                Dim k = ParseConstraint(td, part)
                If k IsNot Nothing Then td.Cons.Add(k)
            Else
                ParseColumn(td, part, Nothing)
            End If
        Next
        Return td
    End Function

    ''' <summary>Reads "name TYPE[(n[,m])] [NULL|NOT NULL] [DEFAULT x] [IDENTITY(s,i)] [PRIMARY KEY] ...".</summary>
    Private Function ParseColumn(td As TableDef, p As List(Of Tok), existing As ColDef) As ColDef
        Dim c As New ColDef With {.Name = p(0).Text}
        Dim i = 2
        Dim typ = p(1).Text.ToLowerInvariant()
        If i < p.Count AndAlso p(i).Is("(") Then
            Dim close = TSql.CloseOf(p, i)
            typ &= "(" & String.Join("", p.GetRange(i + 1, close - i - 1).Select(Function(x) x.Text)) & ")"
            i = close + 1
        End If
        If typ = "timestamp" Then typ = "rowversion"
        c.Type = TypeName.Parse(typ)
        If c.Type.Base = "rowversion" Then c.NotNull = True
        If existing IsNot Nothing Then c.DefaultSql = existing.DefaultSql : c.DefaultName = existing.DefaultName
        Dim consName As String = Nothing
        While i < p.Count
            Dim x = p(i)
            If x.Is("NOT") Then
                c.NotNull = True : i += 2
            ElseIf x.Is("NULL") Then
                c.NotNull = False : i += 1
            ElseIf x.Is("CONSTRAINT") Then
                consName = p(i + 1).Text : i += 2
            ElseIf x.Is("DEFAULT") Then
                Dim e = i + 1
                If p(e).Is("(") Then
                    e = TSql.CloseOf(p, e)
                ElseIf p(e).Is("-", "+") Then
                    e += 1
                End If
                c.DefaultSql = DefaultText(p.GetRange(i + 1, e - i))
                c.DefaultName = If(consName, "DF__" & td.Name & "__" & c.Name & "__" & Guid.NewGuid().ToString("N").Substring(0, 8).ToUpperInvariant())
                consName = Nothing
                i = e + 1
            ElseIf x.Is("IDENTITY") Then
                c.Seed = 1 : c.Step = 1 : c.NotNull = True
                If i + 1 < p.Count AndAlso p(i + 1).Is("(") Then
                    Dim close = TSql.CloseOf(p, i + 1)
                    Dim args = TSql.SplitCommas(p.GetRange(i + 2, close - i - 2))
                    c.Seed = CLng(String.Join("", args(0).Select(Function(y) y.Text)))
                    If args.Count > 1 Then c.Step = CLng(String.Join("", args(1).Select(Function(y) y.Text)))
                    i = close + 1
                Else
                    i += 1
                End If
            ElseIf x.Is("PRIMARY", "UNIQUE") Then
                td.Cons.Add(New ConsDef With {.Name = If(consName, AutoName(If(x.Is("PRIMARY"), "PK", "UQ"), td.Name)), .Kind = If(x.Is("PRIMARY"), "PK", "UQ"), .Cols = New List(Of String) From {c.Name}})
                If x.Is("PRIMARY") Then c.NotNull = True
                consName = Nothing : i += 1
            ElseIf x.Is("REFERENCES") Then
                Dim k = ParseConstraint(td, TSql.Tokenize("FOREIGN KEY (" & TableDef.QuoteName(c.Name) & ")").Concat(p.Skip(i)).ToList())
                k.Name = If(consName, k.Name)
                td.Cons.Add(k) : i = p.Count
            Else
                i += 1
            End If
        End While
        Dim at = td.Cols.FindIndex(Function(y) String.Equals(y.Name, c.Name, StringComparison.OrdinalIgnoreCase))
        If at >= 0 Then td.Cols(at) = c Else td.Cols.Add(c)
        Return c
    End Function

    ''' <summary>The default as SQL Server keeps it: wrapped in parentheses, numbers twice.</summary>
    Private Shared Function DefaultText(e As List(Of Tok)) As String
        Dim inner = e
        If inner.Count > 2 AndAlso inner(0).Is("(") AndAlso TSql.CloseOf(inner, 0) = inner.Count - 1 Then inner = inner.GetRange(1, inner.Count - 2)
        Dim s = String.Join("", inner.Select(Function(x) If(x.Kind = TokKind.Word AndAlso inner.IndexOf(x) + 1 < inner.Count AndAlso inner(inner.IndexOf(x) + 1).Is("("), x.Text.ToLowerInvariant(), If(x.Kind = TokKind.Name, "[" & x.Text & "]", x.Text))))
        If inner.All(Function(x) x.Kind = TokKind.Num OrElse x.Is("-", "+")) Then s = "(" & s & ")"
        Return "(" & s & ")"
    End Function

    Private Shared Function AutoName(kind As String, table As String) As String
        Return kind & "__" & table & "__" & Guid.NewGuid().ToString("N").Substring(0, 16).ToUpperInvariant()
    End Function

    Private Shared Function Action(t As List(Of Tok), at As Integer) As Integer
        If at + 2 >= t.Count Then Return 0
        If t(at + 2).Is("CASCADE") Then Return 1
        If t(at + 2).Is("SET") Then Return If(t(at + 3).Is("NULL"), 2, 3)
        Return 0
    End Function

    Private Function ParseConstraint(td As TableDef, p As List(Of Tok)) As ConsDef
        Dim i = 0
        Dim name As String = Nothing
        If p(0).Is("CONSTRAINT") Then name = p(1).Text : i = 2
        Dim k As New ConsDef()
        If p(i).Is("PRIMARY") Then
            k.Kind = "PK"
        ElseIf p(i).Is("UNIQUE") Then
            k.Kind = "UQ"
        ElseIf p(i).Is("FOREIGN") Then
            k.Kind = "FK"
        Else
            Return Nothing
        End If
        Dim open = p.FindIndex(i, Function(x) x.Is("("))
        Dim close = TSql.CloseOf(p, open)
        k.Cols = TSql.SplitCommas(p.GetRange(open + 1, close - open - 1)).Select(Function(c) c(0).Text).ToList()
        If k.Kind = "FK" Then
            Dim r = TSql.FindTop(p, close + 1, "REFERENCES") + 1
            k.RefTable = TSql.ReadObjectName(p, r)
            If r < p.Count AndAlso p(r).Is("(") Then
                Dim rc = TSql.CloseOf(p, r)
                k.RefCols = TSql.SplitCommas(p.GetRange(r + 1, rc - r - 1)).Select(Function(c) c(0).Text).ToList()
            End If
            For j = r To p.Count - 2
                If p(j).Is("ON") AndAlso p(j + 1).Is("DELETE") Then k.OnDelete = Action(p, j)
                If p(j).Is("ON") AndAlso p(j + 1).Is("UPDATE") Then k.OnUpdate = Action(p, j)
            Next
        End If
        k.Name = If(name, AutoName(k.Kind, td.Name))
        If k.Kind = "PK" Then
            For Each c In k.Cols
                If td.Col(c) IsNot Nothing Then td.Col(c).NotNull = True
            Next
        End If
        Return k
    End Function

    Private Sub CreateTable(td As TableDef)
        If Exists(td.Name) Then Throw New SqlFault(2714, "There is already an object named '" & td.Name & "' in the database.")
        Raw(td.SqliteDdl(td.Name))
        td.Save(m_conn)
        SyncLock Counters : Counters.Remove(CounterKey(td.Name)) : End SyncLock
    End Sub

    Private Sub DropTable(name As String)
        If Not Exists(name) Then Throw New SqlFault(3701, "Cannot drop the table '" & name & "', because it does not exist or you do not have permission.")
        Raw("DROP TABLE " & TableDef.QuoteName(name))
        TableDef.Forget(m_conn, If(name.StartsWith("#") OrElse name.StartsWith("@"), "temp", "main"), name)
        SyncLock Counters : Counters.Remove(CounterKey(name)) : End SyncLock
    End Sub

    Private Sub CreateIndex(t As List(Of Tok))
        Dim unique = t.Take(4).Any(Function(x) x.Is("UNIQUE"))
        Dim i = t.FindIndex(Function(x) x.Is("INDEX")) + 1
        Dim name = t(i).Text
        i += 2
        Dim table = TSql.ReadObjectName(t, i)
        Dim close = TSql.CloseOf(t, i)
        Dim cols = TSql.SplitCommas(t.GetRange(i + 1, close - i - 1)).Select(Function(c) TableDef.QuoteName(c(0).Text) & If(c.Count > 1 AndAlso c(1).Is("DESC"), " DESC", "")).ToList()
        ' INCLUDE columns and a WHERE filter after the column list are ignored, so a filtered
        ' unique index here covers every row.
        Raw("CREATE " & If(unique, "UNIQUE ", "") & "INDEX " & TableDef.QuoteName(table & "$" & name) & " ON " & TableDef.QuoteName(table) & " (" & String.Join(", ", cols) & ")")
    End Sub

    Private Sub AlterTable(t As List(Of Tok))
        Dim i = 2
        Dim table = TSql.ReadObjectName(t, i)
        Dim td = Def(table)
        If td Is Nothing Then Throw New SqlFault(4902, "Cannot find the object """ & table & """ because it does not exist or you do not have permissions.")
        If t(i).Is("WITH") Then i += 2
        Dim verb = t(i).Text.ToUpperInvariant()
        Dim rest = t.Skip(i + 1).ToList()
        Select Case verb
            Case "ADD"
                For Each part In TSql.SplitCommas(rest)
                    If part(0).Is("CONSTRAINT", "PRIMARY", "UNIQUE", "FOREIGN", "CHECK", "DEFAULT") AndAlso part(0).Kind = TokKind.Word Then
                        Dim d = TSql.FindTop(part, 0, "DEFAULT")
                        If d >= 0 Then
                            Dim f = TSql.FindTop(part, d, "FOR")
                            Dim col = td.Col(part(f + 1).Text)
                            col.DefaultSql = DefaultText(part.GetRange(d + 1, f - d - 1))
                            col.DefaultName = If(part(0).Is("CONSTRAINT"), part(1).Text, "DF__" & table & "__" & col.Name & "__" & Guid.NewGuid().ToString("N").Substring(0, 8).ToUpperInvariant())
                        Else
                            Dim k = ParseConstraint(td, part)
                            If k IsNot Nothing Then td.Cons.Add(k)
                        End If
                    Else
                        ParseColumn(td, part, Nothing)
                    End If
                Next
            Case "ALTER"
                Dim old = td.Col(rest(1).Text)
                Dim c = ParseColumn(td, rest.Skip(1).ToList(), old)
                If old IsNot Nothing AndAlso old.Seed.HasValue AndAlso Not c.Seed.HasValue Then c.Seed = old.Seed : c.Step = old.Step
            Case "DROP"
                Dim isColumn = rest(0).Is("COLUMN")
                If rest(0).Is("COLUMN", "CONSTRAINT") Then rest.RemoveAt(0)
                For Each part In TSql.SplitCommas(rest)
                    Dim name = part(part.Count - 1).Text
                    If isColumn Then
                        ' A column is removed even when a key constraint still names it; SQL
                        ' Server refuses such a drop until the dependent object is gone.
                        td.Cols.RemoveAll(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
                        Continue For
                    End If
                    Dim found = td.Cons.RemoveAll(Function(k) String.Equals(k.Name, name, StringComparison.OrdinalIgnoreCase)) > 0
                    For Each c In td.Cols.Where(Function(x) String.Equals(x.DefaultName, name, StringComparison.OrdinalIgnoreCase))
                        c.DefaultSql = Nothing : c.DefaultName = Nothing : found = True
                    Next
                    If Not found Then Throw New SqlFault(3728, "'" & name & "' is not a constraint.")
                Next
            Case Else
                Return ' SET (LOCK_ESCALATION = ...), NOCHECK / CHECK CONSTRAINT: nothing to keep.
        End Select
        Rebuild(td)
    End Sub

    ''' <summary>SQLite alters little, so the table is made again from its record and the rows copied.</summary>
    Private Sub Rebuild(td As TableDef)
        Dim old = TableDef.QuoteName(td.Name), tmp = If(td.IsTemp, "#", "") & "__rebuild"
        Dim have As New List(Of String)
        Using cmd As New SqliteCommand("SELECT name FROM pragma_table_info(@t)", m_conn)
            cmd.Parameters.AddWithValue("@t", td.Name)
            Using r = cmd.ExecuteReader()
                While r.Read() : have.Add(r.GetString(0)) : End While
            End Using
        End Using
        Dim indexes As New List(Of String)
        Using cmd As New SqliteCommand("SELECT sql FROM " & td.Schema & ".sqlite_master WHERE type = 'index' AND tbl_name = @t AND sql IS NOT NULL", m_conn)
            cmd.Parameters.AddWithValue("@t", td.Name)
            Using r = cmd.ExecuteReader()
                While r.Read() : indexes.Add(r.GetString(0)) : End While
            End Using
        End Using
        Raw(td.SqliteDdl(tmp))
        Dim common = td.Cols.Where(Function(c) have.Contains(c.Name, StringComparer.OrdinalIgnoreCase)).Select(Function(c) TableDef.QuoteName(c.Name)).ToList()
        If common.Count > 0 Then Raw("INSERT INTO " & TableDef.QuoteName(tmp) & " (" & String.Join(", ", common) & ") SELECT " & String.Join(", ", common) & " FROM " & old)
        Raw("DROP TABLE " & old)
        Raw("ALTER TABLE " & TableDef.QuoteName(tmp) & " RENAME TO " & old)
        For Each ix In indexes
            Try
                Raw(ix)
            Catch ex As SqliteException
                ' An index on a dropped column goes with it.
            End Try
        Next
        td.Save(m_conn)
    End Sub

    Private Sub RenameTable(oldName As String, newName As String)
        Dim td = Def(oldName)
        If td Is Nothing Then Throw New SqlFault(15248, "Either the parameter @objname is ambiguous or the claimed @objtype (OBJECT) is wrong.")
        Dim indexes As New List(Of String())
        Using cmd As New SqliteCommand("SELECT name, sql FROM main.sqlite_master WHERE type = 'index' AND tbl_name = @t AND sql IS NOT NULL", m_conn)
            cmd.Parameters.AddWithValue("@t", td.Name)
            Using r = cmd.ExecuteReader()
                While r.Read() : indexes.Add({r.GetString(0), r.GetString(1)}) : End While
            End Using
        End Using
        TableDef.Forget(m_conn, td.Schema, td.Name)
        Raw("ALTER TABLE " & TableDef.QuoteName(td.Name) & " RENAME TO " & TableDef.QuoteName(newName))
        For Each ix In indexes
            Raw("DROP INDEX " & TableDef.QuoteName(ix(0)))
            Dim idx = ix(0).Substring(ix(0).IndexOf("$"c) + 1)
            Dim cols = ix(1).Substring(ix(1).IndexOf("("c))
            Raw("CREATE " & If(ix(1).StartsWith("CREATE UNIQUE", StringComparison.OrdinalIgnoreCase), "UNIQUE ", "") & "INDEX " & TableDef.QuoteName(newName & "$" & idx) & " ON " & TableDef.QuoteName(newName) & " " & cols)
        Next
        td.Name = newName
        td.Save(m_conn)
        SyncLock Counters : Counters.Remove(CounterKey(oldName)) : Counters.Remove(CounterKey(newName)) : End SyncLock
    End Sub

    ' ---- bulk load ----

    Public Function BulkInsert(table As String, names As List(Of String), rows As List(Of Object())) As Integer
        Dim name = TSql.Tokenize(table).Last().Text
        Dim td = Def(name)
        ' Only the identity column is filled in here; a rowversion column gets no value, whereas
        ' SQL Server stamps one on every bulk-loaded row.
        Dim ident = If(td Is Nothing, Nothing, td.Identity)
        Dim cols = names.Select(AddressOf TableDef.QuoteName).ToList()
        Dim addIdent = ident IsNot Nothing AndAlso Not names.Contains(ident.Name, StringComparer.OrdinalIgnoreCase)
        If addIdent Then cols.Add(TableDef.QuoteName(ident.Name))
        Dim first = If(addIdent, NextIdentity(td, rows.Count), 0L)
        Using cmd As New SqliteCommand("INSERT INTO " & TableDef.QuoteName(name) & " (" & String.Join(", ", cols) & ") VALUES (" & String.Join(", ", cols.Select(Function(c, k) "@p" & k)) & ")", m_conn)
            For r = 0 To rows.Count - 1
                cmd.Parameters.Clear()
                For k = 0 To names.Count - 1 : cmd.Parameters.AddWithValue("@p" & k, ToSqlite(rows(r)(k))) : Next
                If addIdent Then cmd.Parameters.AddWithValue("@p" & names.Count, first + r * ident.Step)
                cmd.ExecuteNonQuery()
            Next
        End Using
        Return rows.Count
    End Function
End Class
