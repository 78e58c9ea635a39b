' Stand-in for SQL Server: the T-SQL side. Splits a batch into statements and rewrites the T-SQL
' forms the suite sends (TOP, GETDATE, ISNULL, DATEADD, CAST, hints, #temp and @table names,
' catalog names, OBJECT_NAME/COL_NAME/TYPE_NAME/OBJECT_DEFINITION) into SQLite text, and types a
' SELECT's expression columns as SQL Server does (SQLite declares none for them). Statement
' kinds that SQLite lacks (MERGE, OUTPUT, DDL, sp_rename) are carried out by SqliteEngine.vb on top
' of these helpers.
Imports System.Text

Public Enum TokKind
    Word
    Name
    Str
    Num
    Var
    Op
End Enum

Public Class Tok
    Public Kind As TokKind
    Public Text As String

    Public Sub New(kind As TokKind, text As String)
        Me.Kind = kind : Me.Text = text
    End Sub

    Public Function [Is](ParamArray words As String()) As Boolean
        If Kind <> TokKind.Word AndAlso Kind <> TokKind.Op Then Return False
        For Each w In words
            If String.Equals(Text, w, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

    Public ReadOnly Property IsIdent As Boolean
        Get
            Return Kind = TokKind.Name OrElse Kind = TokKind.Word
        End Get
    End Property

    ''' <summary>The SQLite text of this token. A name goes in backticks: SQLite reads an unknown "name" as a string, where SQL Server refuses it.</summary>
    Public Function Emit() As String
        If Kind = TokKind.Name Then Return "`" & Text.Replace("`", "``") & "`"
        Return Text
    End Function
End Class

''' <summary>A declared T-SQL type: base name in lower case, P1 (length or precision, -1 for MAX,
''' 0 when absent) and P2 (scale).</summary>
Public Class TypeName
    Public Base As String = "", P1 As Integer, P2 As Integer

    Public Shared Function Parse(decl As String) As TypeName
        Dim t As New TypeName()
        If String.IsNullOrEmpty(decl) Then Return t
        Dim m = RegularExpressions.Regex.Match(decl.ToLowerInvariant(), "^\s*([a-z0-9_ ]+?)\s*(?:\(\s*(max|-1|\d+)\s*(?:,\s*(\d+))?\s*\))?\s*$")
        If Not m.Success Then t.Base = decl.ToLowerInvariant() : Return t
        t.Base = m.Groups(1).Value
        If m.Groups(2).Success Then t.P1 = If(m.Groups(2).Value = "max" OrElse m.Groups(2).Value = "-1", -1, CInt(m.Groups(2).Value))
        If m.Groups(3).Success Then t.P2 = CInt(m.Groups(3).Value)
        Return t
    End Function

    Public Overrides Function ToString() As String
        If P1 = 0 AndAlso P2 = 0 Then Return Base.ToUpperInvariant()
        Return Base.ToUpperInvariant() & "(" & If(P1 = -1, "MAX", P1.ToString()) & If(P2 <> 0 OrElse Base = "decimal" OrElse Base = "numeric", "," & P2, "") & ")"
    End Function
End Class

Public Module TSql
    Private ReadOnly Starters As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "SELECT", "INSERT", "UPDATE", "DELETE", "MERGE", "DECLARE", "SET", "EXEC", "EXECUTE", "CREATE", "DROP", "ALTER", "TRUNCATE", "USE", "BEGIN", "COMMIT", "ROLLBACK"}
    Private ReadOnly Hints As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
        "NOLOCK", "HOLDLOCK", "TABLOCK", "TABLOCKX", "UPDLOCK", "ROWLOCK", "READPAST", "XLOCK", "PAGLOCK", "NOWAIT", "READUNCOMMITTED", "READCOMMITTED", "REPEATABLEREAD", "SERIALIZABLE", ","}

    Public Function Tokenize(sql As String) As List(Of Tok)
        Dim list As New List(Of Tok)
        Dim i = 0, n = sql.Length
        While i < n
            Dim c = sql(i)
            If Char.IsWhiteSpace(c) Then
                i += 1
            ElseIf c = "-"c AndAlso i + 1 < n AndAlso sql(i + 1) = "-"c Then
                While i < n AndAlso sql(i) <> vbLf : i += 1 : End While
            ElseIf c = "/"c AndAlso i + 1 < n AndAlso sql(i + 1) = "*"c Then
                Dim e = sql.IndexOf("*/", i + 2)
                i = If(e < 0, n, e + 2)
            ElseIf c = "'"c OrElse ((c = "N"c OrElse c = "n"c) AndAlso i + 1 < n AndAlso sql(i + 1) = "'"c) Then
                If c <> "'"c Then i += 1
                Dim sb As New StringBuilder("'")
                i += 1
                While i < n
                    If sql(i) = "'"c Then
                        If i + 1 < n AndAlso sql(i + 1) = "'"c Then sb.Append("''") : i += 2 : Continue While
                        Exit While
                    End If
                    sb.Append(sql(i)) : i += 1
                End While
                i += 1
                list.Add(New Tok(TokKind.Str, sb.Append("'").ToString()))
            ElseIf c = "["c OrElse c = """"c OrElse c = "`"c Then
                Dim close = If(c = "["c, "]"c, c)
                Dim sb As New StringBuilder()
                i += 1
                While i < n
                    If sql(i) = close Then
                        If i + 1 < n AndAlso sql(i + 1) = close Then sb.Append(close) : i += 2 : Continue While
                        Exit While
                    End If
                    sb.Append(sql(i)) : i += 1
                End While
                i += 1
                list.Add(New Tok(TokKind.Name, sb.ToString()))
            ElseIf c = "0"c AndAlso i + 1 < n AndAlso (sql(i + 1) = "x"c OrElse sql(i + 1) = "X"c) Then
                Dim s = i + 2
                i = s
                While i < n AndAlso Uri.IsHexDigit(sql(i)) : i += 1 : End While
                ' For an odd number of hex digits SQL Server pads on the left, so 0x123 reads as
                ' 0x0123. This stub appends the zero on the right, so 0x123 becomes X'1230'.
                list.Add(New Tok(TokKind.Str, "X'" & sql.Substring(s, i - s) & If((i - s) Mod 2 = 1, "0", "") & "'"))
            ElseIf Char.IsDigit(c) OrElse (c = "."c AndAlso i + 1 < n AndAlso Char.IsDigit(sql(i + 1))) Then
                Dim s = i
                While i < n AndAlso (Char.IsDigit(sql(i)) OrElse sql(i) = "."c OrElse ((sql(i) = "e"c OrElse sql(i) = "E"c) AndAlso i + 1 < n AndAlso (Char.IsDigit(sql(i + 1)) OrElse sql(i + 1) = "-"c))) : i += 1 : End While
                list.Add(New Tok(TokKind.Num, sql.Substring(s, i - s)))
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "@"c OrElse c = "$"c Then
                Dim s = i
                i += 1
                While i < n AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "_"c OrElse sql(i) = "#"c OrElse sql(i) = "@"c OrElse sql(i) = "$"c) : i += 1 : End While
                Dim w = sql.Substring(s, i - s)
                If c = "@"c Then
                    list.Add(New Tok(TokKind.Var, w.ToLowerInvariant()))
                ElseIf c = "#"c Then
                    list.Add(New Tok(TokKind.Name, w))
                Else
                    list.Add(New Tok(TokKind.Word, w))
                End If
            Else
                Dim two = If(i + 1 < n, sql.Substring(i, 2), "")
                If two = "<>" OrElse two = "!=" OrElse two = "<=" OrElse two = ">=" OrElse two = "||" Then
                    list.Add(New Tok(TokKind.Op, two)) : i += 2
                Else
                    list.Add(New Tok(TokKind.Op, c.ToString())) : i += 1
                End If
            End If
        End While
        Return list
    End Function

    ''' <summary>Splits a batch at semicolons, and where a new statement plainly begins without one
    ''' (SET FMTONLY ON select ..., DECLARE @t TABLE(...) INSERT ...).</summary>
    Public Function Split(tokens As List(Of Tok)) As List(Of List(Of Tok))
        Dim result As New List(Of List(Of Tok))
        Dim cur As New List(Of Tok)
        Dim depth = 0, sawValues = False
        For i = 0 To tokens.Count - 1
            Dim t = tokens(i)
            If depth = 0 AndAlso t.Is(";") Then
                If cur.Count > 0 Then result.Add(cur)
                cur = New List(Of Tok) : sawValues = False
                Continue For
            End If
            If depth = 0 AndAlso cur.Count > 0 AndAlso t.Kind = TokKind.Word AndAlso Starters.Contains(t.Text) AndAlso StartsNew(cur, t, sawValues) Then
                result.Add(cur)
                cur = New List(Of Tok) : sawValues = False
            End If
            If t.Is("(") Then depth += 1
            If t.Is(")") Then depth -= 1
            If depth = 0 AndAlso t.Is("VALUES") Then sawValues = True
            cur.Add(t)
        Next
        If cur.Count > 0 Then result.Add(cur)
        Return result
    End Function

    Private Function StartsNew(cur As List(Of Tok), t As Tok, sawValues As Boolean) As Boolean
        Dim first = cur(0).Text.ToUpperInvariant()
        Dim prev = cur(cur.Count - 1)
        If first = "SET" Then Return cur.Count >= 3 AndAlso prev.Is("ON", "OFF")
        If prev.Is("THEN", "UNION", "ALL", "EXCEPT", "INTERSECT", "EXISTS", "(", "ON") Then Return False
        Select Case first
            Case "WITH"
                Return Not (prev.Is(")") AndAlso t.Is("SELECT", "INSERT", "UPDATE", "DELETE", "MERGE"))
            Case "DECLARE"
                Return prev.Is(")") OrElse Not cur.Any(Function(x) x.Is("TABLE"))
            Case "SELECT"
                Return True
            Case "INSERT"
                Return Not t.Is("SELECT") OrElse sawValues
            Case "UPDATE"
                Return Not t.Is("SET")
            Case "MERGE"
                Return t.Is("SELECT", "DECLARE", "MERGE", "EXEC", "EXECUTE", "CREATE", "DROP", "ALTER") OrElse (t.Is("SET") AndAlso Not prev.Is("UPDATE"))
            Case "ALTER"
                Return Not t.Is("SET", "ALTER", "DROP")
            Case "BEGIN", "COMMIT", "ROLLBACK"
                Return True
            Case Else
                Return True
        End Select
    End Function

    Public Function Join(tokens As IEnumerable(Of Tok)) As String
        Dim sb As New StringBuilder()
        Dim prev As Tok = Nothing
        For Each t In tokens
            If prev IsNot Nothing AndAlso Not prev.Is(".") AndAlso Not t.Is(".") Then sb.Append(" "c)
            sb.Append(t.Emit())
            prev = t
        Next
        Return sb.ToString()
    End Function

    ''' <summary>Index of the token that closes the parenthesis opened at index open.</summary>
    Public Function CloseOf(t As List(Of Tok), open As Integer) As Integer
        Dim depth = 0
        For i = open To t.Count - 1
            If t(i).Is("(") Then depth += 1
            If t(i).Is(")") Then depth -= 1 : If depth = 0 Then Return i
        Next
        Return t.Count - 1
    End Function

    ''' <summary>First index at or after start, at parenthesis depth 0, of one of the words.</summary>
    Public Function FindTop(t As List(Of Tok), start As Integer, ParamArray words As String()) As Integer
        Dim depth = 0
        For i = start To t.Count - 1
            If t(i).Is("(") Then depth += 1
            If t(i).Is(")") Then depth -= 1
            If depth = 0 AndAlso t(i).Is(words) Then Return i
            If depth < 0 Then Return -1
        Next
        Return -1
    End Function

    ''' <summary>Splits a token range at the commas of depth 0.</summary>
    Public Function SplitCommas(t As List(Of Tok)) As List(Of List(Of Tok))
        Dim result As New List(Of List(Of Tok)) From {New List(Of Tok)}
        Dim depth = 0
        For Each x In t
            If x.Is("(") Then depth += 1
            If x.Is(")") Then depth -= 1
            If depth = 0 AndAlso x.Is(",") Then result.Add(New List(Of Tok)) : Continue For
            result(result.Count - 1).Add(x)
        Next
        Return result
    End Function

    ''' <summary>Reads a possibly qualified object name at index i ([db].[dbo].[T], dbo.T, #T, @t);
    ''' returns the last part and moves i past it.</summary>
    Public Function ReadObjectName(t As List(Of Tok), ByRef i As Integer) As String
        Dim name = t(i).Text
        i += 1
        While i < t.Count AndAlso t(i).Is(".")
            i += 1
            If i < t.Count AndAlso t(i).Is(".") Then Continue While
            name = t(i).Text : i += 1
        End While
        Return name
    End Function

    ''' <summary>Rewrites T-SQL expressions and names into SQLite text, in place. vars resolves
    ''' @@IDENTITY and the like; tableVars lists the batch's DECLAREd table variables.</summary>
    Public Function Rewrite(src As List(Of Tok), vars As Func(Of String, String), tableVars As ICollection(Of String)) As List(Of Tok)
        Dim t As New List(Of Tok)(src)
        Dim limits As New List(Of List(Of Tok))
        Dim i = 0
        While i < t.Count
            Dim x = t(i)
            Dim nextOpen = i + 1 < t.Count AndAlso t(i + 1).Is("(")
            ' Qualified names: [sys].[objects], information_schema.tables, master..sysdatabases, dbo.T.
            If x.IsIdent AndAlso i + 2 < t.Count AndAlso t(i + 1).Is(".") AndAlso (i = 0 OrElse Not t(i - 1).Is(".")) Then
                Dim p = x.Text.ToLowerInvariant()
                If p = "sys" OrElse p = "information_schema" Then
                    t(i) = New Tok(TokKind.Name, p & "." & t(i + 2).Text.ToLowerInvariant()) : t.RemoveRange(i + 1, 2) : Continue While
                End If
                If p = "dbo" Then t.RemoveRange(i, 2) : Continue While
                If t(i + 2).Is(".") Then t.RemoveRange(i, 3) : Continue While
                If i + 3 < t.Count AndAlso t(i + 2).Text.ToLowerInvariant() = "dbo" AndAlso t(i + 3).Is(".") Then t.RemoveRange(i, 2) : Continue While
            End If
            If x.Kind = TokKind.Word AndAlso (x.Is("sysobjects", "sysdatabases", "syscolumns")) Then t(i) = New Tok(TokKind.Name, x.Text.ToLowerInvariant())
            If x.Kind = TokKind.Var Then
                If x.Text.StartsWith("@@") Then
                    t(i) = New Tok(TokKind.Num, vars(x.Text.ToUpperInvariant()))
                ElseIf tableVars.Contains(x.Text) Then
                    t(i) = New Tok(TokKind.Name, x.Text)
                End If
            End If
            If x.Kind = TokKind.Word AndAlso nextOpen Then
                Dim close = CloseOf(t, i + 1)
                Select Case x.Text.ToUpperInvariant()
                    Case "GETDATE", "SYSDATETIME", "CURRENT_TIMESTAMP" : t(i) = New Tok(TokKind.Word, "tsql_getdate")
                    Case "GETUTCDATE", "SYSUTCDATETIME" : t(i) = New Tok(TokKind.Word, "tsql_getutcdate")
                    Case "NEWID" : t(i) = New Tok(TokKind.Word, "tsql_newid")
                    ' SQL Server's ISNULL gives the type of its first argument and cuts a longer
                    ' replacement to fit it. SQLite's IFNULL returns the replacement unchanged.
                    Case "ISNULL" : t(i) = New Tok(TokKind.Word, "IFNULL")
                    ' SQL Server's LEN leaves out trailing spaces and LENGTH counts them: LEN('ab
                    ' ') is 2 there and 4 here.
                    Case "LEN" : t(i) = New Tok(TokKind.Word, "LENGTH")
                    Case "CHARINDEX", "LEFT", "RIGHT" : t(i) = New Tok(TokKind.Word, "tsql_" & x.Text.ToLowerInvariant())
                    Case "DATEADD", "DATEDIFF", "DATEPART"
                        t(i) = New Tok(TokKind.Word, "tsql_" & x.Text.ToLowerInvariant())
                        t(i + 2) = New Tok(TokKind.Str, "'" & t(i + 2).Text.ToLowerInvariant() & "'")
                    Case "YEAR", "MONTH", "DAY"
                        t.InsertRange(i + 2, {New Tok(TokKind.Str, "'" & x.Text.ToLowerInvariant() & "'"), New Tok(TokKind.Op, ",")})
                        t(i) = New Tok(TokKind.Word, "tsql_datepart")
                    ' Any argument is dropped and both give the connection's @@IDENTITY. In SQL
                    ' Server, SCOPE_IDENTITY stays within the current scope, and IDENT_CURRENT
                    ' returns the named table's last identity from any session.
                    Case "SCOPE_IDENTITY", "IDENT_CURRENT"
                        t(i) = New Tok(TokKind.Num, vars("@@IDENTITY")) : t.RemoveRange(i + 1, close - i)
                    Case "CAST", "CONVERT"
                        Dim inner = t.GetRange(i + 2, close - i - 2)
                        Dim expr As List(Of Tok), typ As List(Of Tok)
                        If x.Is("CAST") Then
                            Dim a = FindTop(inner, 0, "AS")
                            expr = inner.GetRange(0, a) : typ = inner.GetRange(a + 1, inner.Count - a - 1)
                        Else
                            Dim parts = SplitCommas(inner)
                            ' A third CONVERT argument, the style, is left out of the rewrite. So
                            ' date and number formats that SQL Server picks by style do not change
                            ' the result here.
                            typ = parts(0) : expr = parts(1)
                        End If
                        Dim repl As New List(Of Tok) From {New Tok(TokKind.Word, "tsql_cast"), New Tok(TokKind.Op, "(")}
                        repl.AddRange(expr)
                        repl.Add(New Tok(TokKind.Op, ","))
                        repl.Add(New Tok(TokKind.Str, "'" & String.Join("", typ.Select(Function(y) y.Text)).ToLowerInvariant() & "'"))
                        repl.Add(New Tok(TokKind.Op, ")"))
                        t.RemoveRange(i, close - i + 1) : t.InsertRange(i, repl)
                        Continue While
                    Case "OBJECT_NAME", "COL_NAME", "OBJECT_ID", "TYPE_NAME", "OBJECT_DEFINITION"
                        Dim args = SplitCommas(t.GetRange(i + 2, close - i - 2))
                        Dim sql As String
                        If x.Is("OBJECT_NAME") Then
                            sql = "(SELECT ""name"" FROM ""sys.objects"" WHERE ""object_id"" = (" & Join(args(0)) & "))"
                        ElseIf x.Is("TYPE_NAME") Then
                            sql = "(SELECT ""name"" FROM ""sys.types"" WHERE ""user_type_id"" = (" & Join(args(0)) & "))"
                        ElseIf x.Is("OBJECT_DEFINITION") Then
                            sql = "(SELECT ""definition"" FROM ""sys.default_constraints"" WHERE ""object_id"" = (" & Join(args(0)) & "))"
                        ElseIf x.Is("COL_NAME") Then
                            sql = "(SELECT ""name"" FROM ""sys.columns"" WHERE ""object_id"" = (" & Join(args(0)) & ") AND ""column_id"" = (" & Join(args(1)) & "))"
                        Else
                            sql = "(SELECT ""object_id"" FROM ""sys.objects"" WHERE ""name"" = tsql_objname(" & Join(args(0)) & "))"
                        End If
                        t.RemoveRange(i, close - i + 1)
                        t.InsertRange(i, Rewrite(Tokenize(sql), vars, tableVars))
                        Continue While
                End Select
            End If
            ' The collation name is dropped, so the comparison follows the engine's default
            ' behaviour rather than the named collation as in SQL Server.
            If x.Is("COLLATE") AndAlso i + 1 < t.Count Then t.RemoveRange(i, 2) : Continue While
            If x.Is("WITH") AndAlso nextOpen Then
                Dim close = CloseOf(t, i + 1)
                If close > i + 2 AndAlso t.Skip(i + 2).Take(close - i - 2).All(Function(h) Hints.Contains(h.Text)) Then t.RemoveRange(i, close - i + 1) : Continue While
            End If
            If x.Is("TOP") AndAlso i > 0 AndAlso t(i - 1).Is("SELECT", "DISTINCT") Then
                Dim lim As List(Of Tok)
                If nextOpen Then
                    Dim close = CloseOf(t, i + 1)
                    lim = t.GetRange(i + 1, close - i)
                    t.RemoveRange(i, close - i + 1)
                Else
                    lim = t.GetRange(i + 1, 1)
                    t.RemoveRange(i, 2)
                End If
                ' PERCENT is removed but its number stays. So TOP 10 PERCENT limits the result to
                ' 10 rows here, where SQL Server returns ten percent of the rows.
                If i < t.Count AndAlso t(i).Is("PERCENT") Then t.RemoveAt(i)
                lim = Rewrite(lim, vars, tableVars)
                ' The limit goes at the end of this SELECT: before the parenthesis that closes
                ' its scope, or at the end of the statement.
                Dim depth = 0, at = t.Count
                For j = i To t.Count - 1
                    If t(j).Is("(") Then depth += 1
                    If t(j).Is(")") Then depth -= 1 : If depth < 0 Then at = j : Exit For
                Next
                limits.Add(lim)
                t.Insert(at, New Tok(TokKind.Word, "/*LIMIT" & (limits.Count - 1) & "*/"))
                Continue While
            End If
            i += 1
        End While
        ' Place the LIMIT clauses at their markers.
        For k = t.Count - 1 To 0 Step -1
            If t(k).Text.StartsWith("/*LIMIT") Then
                Dim lim = limits(CInt(t(k).Text.Substring(7, t(k).Text.Length - 9)))
                t.RemoveAt(k)
                t.InsertRange(k, {New Tok(TokKind.Word, "LIMIT")}.Concat(lim))
            End If
        Next
        Return t
    End Function

    ' ---- the T-SQL types of a SELECT's columns ----

    Private ReadOnly Precedence As String() = {"datetimeoffset", "datetime2", "datetime", "smalldatetime", "date", "time", "float", "real", "decimal", "numeric", "money", "smallmoney",
        "bigint", "int", "smallint", "tinyint", "bit", "ntext", "text", "image", "uniqueidentifier", "nvarchar", "nchar", "varchar", "char", "varbinary", "binary"}
    Private ReadOnly SourceEnd As String() = {"ON", "JOIN", "INNER", "LEFT", "RIGHT", "FULL", "CROSS", "OUTER", "WITH", "WHERE", "GROUP", "ORDER", "PIVOT", "UNPIVOT"}

    ''' <summary>The T-SQL type of each column of the statement's outer SELECT list, as SQL Server
    ''' types an expression: from the declared columns of the FROM clause's tables (found by def),
    ''' CAST/CONVERT, literals, functions and arithmetic; Nothing where it can't be told. Empty when
    ''' the list holds a *.</summary>
    Public Function SelectTypes(t As List(Of Tok), def As Func(Of String, TableDef)) As List(Of TypeName)
        Dim result As New List(Of TypeName)
        Dim i = FindTop(t, 0, "SELECT") + 1
        If i = 0 OrElse i >= t.Count Then Return result
        If t(i).Is("DISTINCT", "ALL") Then i += 1
        If t(i).Is("TOP") Then i = If(t(i + 1).Is("("), CloseOf(t, i + 1) + 1, i + 2)
        If t(i).Is("PERCENT") Then i += 1
        If t(i).Is("WITH") AndAlso t(i + 1).Is("TIES") Then i += 2
        Dim listEnd = FindTop(t, i, "FROM", "INTO", "WHERE", "GROUP", "HAVING", "ORDER", "UNION", "EXCEPT", "INTERSECT", "OPTION")
        Dim scope = FromScope(t, FindTop(t, i, "FROM"), def)
        For Each item In SplitCommas(t.GetRange(i, If(listEnd < 0, t.Count, listEnd) - i))
            If item.Count = 0 OrElse item.Last().Is("*") AndAlso (item.Count = 1 OrElse item(item.Count - 2).Is(".")) Then Return New List(Of TypeName)
            ' Drop the column's name: expr AS [Name], expr [Name].
            If item.Count > 2 AndAlso item(item.Count - 2).Is("AS") Then
                item = item.Take(item.Count - 2).ToList()
            ElseIf item.Count > 1 AndAlso item.Last().IsIdent AndAlso Not item.Last().Is("END") AndAlso Not item(item.Count - 2).Is(".") AndAlso (item(item.Count - 2).Kind <> TokKind.Op OrElse item(item.Count - 2).Is(")")) Then
                item = item.Take(item.Count - 1).ToList()
            End If
            result.Add(ExprType(item, scope))
        Next
        Return result
    End Function

    ''' <summary>The tables of a FROM clause by name and alias (Nothing for a derived table or CTE).</summary>
    Private Function FromScope(t As List(Of Tok), from As Integer, def As Func(Of String, TableDef)) As Dictionary(Of String, TableDef)
        Dim scope As New Dictionary(Of String, TableDef)(StringComparer.OrdinalIgnoreCase)
        If from < 0 Then Return scope
        Dim last = FindTop(t, from + 1, "WHERE", "GROUP", "HAVING", "ORDER", "UNION", "EXCEPT", "INTERSECT", "OPTION")
        If last < 0 Then last = t.Count
        Dim i = from + 1
        While i < last
            Dim td As TableDef = Nothing
            If t(i).Is("(") Then
                i = CloseOf(t, i) + 1
            Else
                Dim name = ReadObjectName(t, i)
                td = def(name) : scope(name) = td
            End If
            If i < last AndAlso t(i).Is("AS") Then i += 1
            If i < last AndAlso t(i).IsIdent AndAlso Not t(i).Is(SourceEnd) Then scope(t(i).Text) = td : i += 1
            ' On to the next table: after a JOIN, APPLY or comma of this level.
            Dim depth = 0
            While i < last
                If t(i).Is("(") Then depth += 1
                If t(i).Is(")") Then depth -= 1
                i += 1
                If depth = 0 AndAlso t(i - 1).Is("JOIN", "APPLY", ",") Then Exit While
            End While
        End While
        Return scope
    End Function

    Private Function ExprType(e As List(Of Tok), scope As Dictionary(Of String, TableDef)) As TypeName
        If e.Count = 0 Then Return Nothing
        ' Arithmetic: the operand type of highest precedence; decimal precision and scale as SQL Server works them out.
        Dim parts As New List(Of List(Of Tok)) From {New List(Of Tok)}, ops As New List(Of String), depth = 0
        For Each x In e
            If depth = 0 AndAlso x.Kind = TokKind.Op AndAlso x.Is("+", "-", "*", "/", "%") AndAlso parts.Last().Count > 0 Then
                ops.Add(x.Text) : parts.Add(New List(Of Tok)) : Continue For
            End If
            If x.Is("(", "CASE") Then depth += 1
            If x.Is(")", "END") Then depth -= 1
            parts.Last().Add(x)
        Next
        If parts.Count > 1 Then
            Dim acc = ExprType(parts(0), scope)
            For k = 1 To parts.Count - 1 : acc = Combine(acc, ops(k - 1), ExprType(parts(k), scope)) : Next
            Return acc
        End If
        Dim first = e(0), n = e.Count
        If first.Is("-", "+") Then Return ExprType(e.Skip(1).ToList(), scope)
        If first.Is("(") AndAlso CloseOf(e, 0) = n - 1 Then Return If(n > 1 AndAlso e(1).Is("SELECT"), Nothing, ExprType(e.GetRange(1, n - 2), scope))
        If n = 1 AndAlso first.Kind = TokKind.Num Then
            If first.Text.IndexOfAny({"e"c, "E"c}) >= 0 Then Return TypeName.Parse("float")
            Dim dot = first.Text.IndexOf("."c)
            ' SQL Server types an integer constant above the int range as decimal, not bigint:
            ' 3000000000 is numeric(10,0) there and bigint here.
            If dot < 0 Then Return TypeName.Parse(If(Decimal.Parse(first.Text, Globalization.CultureInfo.InvariantCulture) > Integer.MaxValue, "bigint", "int"))
            Return New TypeName With {.Base = "decimal", .P1 = Math.Max(first.Text.Length - 1, 1), .P2 = first.Text.Length - dot - 1}
        End If
        ' SQL Server types 'abc' as varchar and only N'abc' as nvarchar. Tokenize drops the N, so
        ' both come out as nvarchar here, with no length.
        If n = 1 AndAlso first.Kind = TokKind.Str Then Return TypeName.Parse(If(first.Text.StartsWith("X'"), "varbinary", "nvarchar"))
        If first.Is("CASE") AndAlso e(n - 1).Is("END") Then
            ' The first typed result, after THEN or ELSE at this CASE's own level.
            Dim results As New List(Of List(Of Tok)), cur As List(Of Tok) = Nothing
            For k = 1 To n - 1
                Dim x = e(k)
                If depth = 0 AndAlso x.Is("WHEN", "THEN", "ELSE", "END") Then
                    cur = If(x.Is("THEN", "ELSE"), New List(Of Tok), Nothing)
                    If cur IsNot Nothing Then results.Add(cur)
                    Continue For
                End If
                If x.Is("(", "CASE") Then depth += 1
                If x.Is(")", "END") Then depth -= 1
                If cur IsNot Nothing Then cur.Add(x)
            Next
            Return FirstTyped(results, scope)
        End If
        If first.Kind = TokKind.Word AndAlso n > 2 AndAlso e(1).Is("(") AndAlso CloseOf(e, 1) = n - 1 Then
            Dim inner = e.GetRange(2, n - 3)
            Dim args = SplitCommas(inner)
            If args(0).Count > 1 AndAlso args(0)(0).Is("DISTINCT", "ALL") Then args(0).RemoveAt(0)
            Select Case first.Text.ToUpperInvariant()
                Case "ISNULL", "COALESCE" : Return FirstTyped(args, scope)
                Case "IIF" : Return FirstTyped(args.Skip(1).ToList(), scope)
                Case "NULLIF", "MIN", "MAX", "ABS", "ROUND", "FLOOR", "CEILING", "UPPER", "LOWER", "LTRIM", "RTRIM", "LEFT", "RIGHT", "SUBSTRING", "REPLACE" : Return ExprType(args(0), scope)
                Case "SUM", "AVG"
                    Dim a = ExprType(args(0), scope)
                    If a IsNot Nothing AndAlso (a.Base = "tinyint" OrElse a.Base = "smallint" OrElse a.Base = "bit") Then Return TypeName.Parse("int")
                    ' AVG keeps the argument's scale here, the same as SUM. SQL Server's AVG of
                    ' decimal(p,s) gives decimal(38, max(s,6)), so AVG of a decimal(10,2) column
                    ' is decimal(38,6) there and decimal(38,2) here.
                    If a IsNot Nothing AndAlso (a.Base = "decimal" OrElse a.Base = "numeric") Then Return New TypeName With {.Base = "decimal", .P1 = 38, .P2 = a.P2}
                    Return a
                Case "CAST"
                    Dim at = FindTop(inner, 0, "AS")
                    If at > 0 Then Return TypeName.Parse(String.Join("", inner.Skip(at + 1).Select(Function(y) y.Text)))
                Case "CONVERT" : Return TypeName.Parse(String.Join("", args(0).Select(Function(y) y.Text)))
                Case "COUNT", "LEN", "CHARINDEX", "DATEDIFF", "DATEPART", "YEAR", "MONTH", "DAY" : Return TypeName.Parse("int")
                Case "COUNT_BIG" : Return TypeName.Parse("bigint")
                Case "GETDATE", "GETUTCDATE" : Return TypeName.Parse("datetime")
                Case "DATEADD" : Return If(args.Count > 2, ExprType(args(2), scope), Nothing)
            End Select
            Return Nothing
        End If
        ' [table.]column: its declared type, from its table by name or alias.
        If Not e(n - 1).IsIdent OrElse first.Is("NULL") Then Return Nothing
        Dim tables As IEnumerable(Of TableDef) = scope.Values
        If n >= 3 AndAlso e(n - 2).Is(".") Then
            Dim td As TableDef = Nothing
            If Not scope.TryGetValue(e(n - 3).Text, td) Then Return Nothing
            tables = {td}
        ElseIf n > 1 Then
            Return Nothing
        End If
        Dim c = tables.Where(Function(x) x IsNot Nothing).Select(Function(x) x.Col(e(n - 1).Text)).FirstOrDefault(Function(x) x IsNot Nothing)
        Return If(c Is Nothing, Nothing, c.Type)
    End Function

    Private Function FirstTyped(exprs As List(Of List(Of Tok)), scope As Dictionary(Of String, TableDef)) As TypeName
        Return exprs.Select(Function(x) ExprType(x, scope)).FirstOrDefault(Function(x) x IsNot Nothing)
    End Function

    Private Function Rank(t As TypeName) As Integer
        Dim r = Array.IndexOf(Precedence, t.Base)
        Return If(r < 0, Precedence.Length, r)
    End Function

    ''' <summary>Precision and scale of a number type.</summary>
    Private Function PrecScale(t As TypeName) As Integer()
        Select Case t.Base
            Case "decimal", "numeric" : Return {If(t.P1 = 0, 18, t.P1), t.P2}
            Case "money" : Return {19, 4}
            Case "smallmoney" : Return {10, 4}
            Case "bigint" : Return {19, 0}
            Case "smallint" : Return {5, 0}
            Case "tinyint" : Return {3, 0}
            Case "bit" : Return {1, 0}
            Case Else : Return {10, 0}
        End Select
    End Function

    Private Function Combine(a As TypeName, op As String, b As TypeName) As TypeName
        If a Is Nothing OrElse b Is Nothing Then Return If(a, b)
        Dim hi = If(Rank(b) < Rank(a), b, a)
        ' For + on two strings SQL Server adds the lengths, so varchar(10) + varchar(5) is
        ' varchar(15). Here the type of one operand is returned unchanged.
        If hi.Base <> "decimal" AndAlso hi.Base <> "numeric" Then Return hi
        Dim x = PrecScale(a), y = PrecScale(b), p, s As Integer
        Select Case op
            Case "*" : p = x(0) + y(0) + 1 : s = x(1) + y(1)
            Case "/" : s = Math.Max(6, x(1) + y(0) + 1) : p = x(0) - x(1) + y(1) + s
            ' The % operator falls into the addition rule here. SQL Server gives it precision
            ' min(p1-s1, p2-s2) + max(s1, s2). So decimal(10,2) % decimal(4,0) is decimal(11,2)
            ' here and decimal(6,2) in SQL Server.
            Case Else : s = Math.Max(x(1), y(1)) : p = Math.Max(x(0) - x(1), y(0) - y(1)) + s + 1
        End Select
        If p > 38 Then s = Math.Max(38 - (p - s), Math.Min(s, 6)) : p = 38
        Return New TypeName With {.Base = "decimal", .P1 = p, .P2 = s}
    End Function
End Module

''' <summary>The T-SQL functions SQLite lacks, registered on every connection.</summary>
Public Class SqlFunctions
    Private Shared ReadOnly Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    Private Shared Function ToDate(v As Object) As DateTime
        If TypeOf v Is DateTime Then Return CDate(v)
        Return DateTime.Parse(Convert.ToString(v, Inv), Inv)
    End Function

    Private Shared Function FormatDate(v As DateTime) As String
        Return v.ToString(Engine.DateFormat, Inv)
    End Function

    Private Shared Function Null(args As Object()) As Boolean
        Return args.Any(Function(a) a Is Nothing OrElse TypeOf a Is DBNull)
    End Function

    ''' <summary>T-SQL's LIKE in place of SQLite's: case-insensitive, with [abc], [a-z] and [^abc] classes, so that [%] and [_] match the character itself.</summary>
    <Mono.Data.Sqlite.SqliteFunction(Name:="like", Arguments:=2, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Public Class [Like] : Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args As Object()) As Object
            If Null(args) Then Return DBNull.Value
            Dim pattern = Convert.ToString(args(0), Inv), rx As New Text.StringBuilder("^")
            Dim i = 0
            While i < pattern.Length
                Dim c = pattern(i)
                Dim close = If(c = "["c, pattern.IndexOf("]"c, i + 2), -1)
                If c = "%"c Then
                    rx.Append(".*")
                ElseIf c = "_"c Then
                    rx.Append(".")
                ElseIf close > 0 Then
                    Dim body = pattern.Substring(i + 1, close - i - 1)
                    Dim negate = body.StartsWith("^") AndAlso body.Length > 1
                    If negate Then body = body.Substring(1)
                    rx.Append(If(negate, "[^", "[")).Append(Text.RegularExpressions.Regex.Escape(body).Replace("]", "\]")).Append("]")
                    i = close
                Else
                    rx.Append(Text.RegularExpressions.Regex.Escape(c.ToString()))
                End If
                i += 1
            End While
            Return If(Text.RegularExpressions.Regex.IsMatch(Convert.ToString(args(1), Inv), rx.Append("$").ToString(), Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline), 1, 0)
        End Function
    End Class

    <Mono.Data.Sqlite.SqliteFunction(Name:="tsql_getdate", Arguments:=0, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Public Class GetDate : Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args As Object()) As Object
            Return FormatDate(DateTime.Now)
        End Function
    End Class

    <Mono.Data.Sqlite.SqliteFunction(Name:="tsql_getutcdate", Arguments:=0, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Public Class GetUtcDate : Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args As Object()) As Object
            Return FormatDate(DateTime.UtcNow)
        End Function
    End Class

    <Mono.Data.Sqlite.SqliteFunction(Name:="tsql_newid", Arguments:=0, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Public Class NewId : Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args As Object()) As Object
            Return Guid.NewGuid().ToString("D").ToUpperInvariant()
        End Function
    End Class

    <Mono.Data.Sqlite.SqliteFunction(Name:="tsql_dateadd", Arguments:=3, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Public Class DateAdd : Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args As Object()) As Object
            If Null(args) Then Return DBNull.Value
            ' SQL Server truncates a fractional number first, so DATEADD(day, 1.7, d) adds one day
            ' there. Here days and smaller units keep the fraction, and CInt rounds it for years
            ' and months.
            Dim n = Convert.ToDouble(args(1), Inv), d0 = ToDate(args(2))
            Select Case CStr(args(0))
                Case "year", "yy", "yyyy" : Return FormatDate(d0.AddYears(CInt(n)))
                Case "month", "mm", "m" : Return FormatDate(d0.AddMonths(CInt(n)))
                Case "week", "wk", "ww" : Return FormatDate(d0.AddDays(7 * n))
                Case "day", "dd", "d", "dayofyear", "dy", "y", "weekday", "dw" : Return FormatDate(d0.AddDays(n))
                Case "hour", "hh" : Return FormatDate(d0.AddHours(n))
                Case "minute", "mi", "n" : Return FormatDate(d0.AddMinutes(n))
                Case "second", "ss", "s" : Return FormatDate(d0.AddSeconds(n))
                ' Any other unit, quarter included, is taken as milliseconds here, where SQL
                ' Server adds three months per quarter.
                Case Else : Return FormatDate(d0.AddMilliseconds(n))
            End Select
        End Function
    End Class

    <Mono.Data.Sqlite.SqliteFunction(Name:="tsql_datediff", Arguments:=3, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Public Class DateDiff : Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args As Object()) As Object
            If Null(args) Then Return DBNull.Value
            Dim a = ToDate(args(1)), b = ToDate(args(2))
            Select Case CStr(args(0))
                Case "year", "yy", "yyyy" : Return CLng(b.Year - a.Year)
                Case "month", "mm", "m" : Return CLng((b.Year - a.Year) * 12 + b.Month - a.Month)
                Case "day", "dd", "d" : Return CLng((b.Date - a.Date).TotalDays)
                ' SQL Server's DATEDIFF counts unit boundaries crossed, so 10:59 to 11:00 is 1
                ' hour there. Hours, minutes and seconds here are whole elapsed units, giving 0 in
                ' that case. Week and quarter fall through to milliseconds here.
                Case "hour", "hh" : Return CLng(Math.Floor((b - a).TotalHours))
                Case "minute", "mi", "n" : Return CLng(Math.Floor((b - a).TotalMinutes))
                Case "second", "ss", "s" : Return CLng(Math.Floor((b - a).TotalSeconds))
                Case Else : Return CLng((b - a).TotalMilliseconds)
            End Select
        End Function
    End Class

    <Mono.Data.Sqlite.SqliteFunction(Name:="tsql_datepart", Arguments:=2, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Public Class DatePart : Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args As Object()) As Object
            If Null(args) Then Return DBNull.Value
            Dim d0 = ToDate(args(1))
            Select Case CStr(args(0))
                Case "year", "yy", "yyyy" : Return CLng(d0.Year)
                Case "month", "mm", "m" : Return CLng(d0.Month)
                Case "hour", "hh" : Return CLng(d0.Hour)
                Case "minute", "mi", "n" : Return CLng(d0.Minute)
                Case "second", "ss", "s" : Return CLng(d0.Second)
                ' Sunday is always 1 here, whereas in SQL Server the number follows SET DATEFIRST.
                Case "weekday", "dw" : Return CLng(d0.DayOfWeek) + 1
                Case "dayofyear", "dy" : Return CLng(d0.DayOfYear)
                ' Any other unit gives the day of the month here, so quarter, week and millisecond
                ' all return the day, unlike SQL Server.
                Case Else : Return CLng(d0.Day)
            End Select
        End Function
    End Class

    <Mono.Data.Sqlite.SqliteFunction(Name:="tsql_charindex", Arguments:=-1, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Public Class CharIndex : Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args As Object()) As Object
            If Null(args) Then Return DBNull.Value
            Dim start = If(args.Length > 2, Math.Max(0, Convert.ToInt32(args(2)) - 1), 0)
            Dim hay = Convert.ToString(args(1), Inv)
            If start > hay.Length Then Return 0L
            ' An empty search string gives start + 1 here, which is 1 when searching from the
            ' beginning. SQL Server's CHARINDEX gives 0 for it.
            Return CLng(hay.IndexOf(Convert.ToString(args(0), Inv), start, StringComparison.OrdinalIgnoreCase) + 1)
        End Function
    End Class

    <Mono.Data.Sqlite.SqliteFunction(Name:="tsql_left", Arguments:=2, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Public Class Left : Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args As Object()) As Object
            If Null(args) Then Return DBNull.Value
            Dim s0 = Convert.ToString(args(0), Inv)
            ' A negative length gives an empty string here, for RIGHT below as well. SQL Server's
            ' LEFT and RIGHT raise an error for it.
            Return s0.Substring(0, Math.Min(s0.Length, Math.Max(0, Convert.ToInt32(args(1)))))
        End Function
    End Class

    <Mono.Data.Sqlite.SqliteFunction(Name:="tsql_right", Arguments:=2, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Public Class Right : Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args As Object()) As Object
            If Null(args) Then Return DBNull.Value
            Dim s0 = Convert.ToString(args(0), Inv)
            Dim n = Math.Min(s0.Length, Math.Max(0, Convert.ToInt32(args(1))))
            Return s0.Substring(s0.Length - n)
        End Function
    End Class

    <Mono.Data.Sqlite.SqliteFunction(Name:="tsql_objname", Arguments:=1, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Public Class ObjName : Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args As Object()) As Object
            If Null(args) Then Return DBNull.Value
            Return Tokenize(Convert.ToString(args(0), Inv)).Last().Text
        End Function
    End Class

    ''' <summary>CAST/CONVERT: values stay in the forms the engine stores (text dates, text
    ''' GUIDs, 0/1 bits).</summary>
    <Mono.Data.Sqlite.SqliteFunction(Name:="tsql_cast", Arguments:=2, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Public Class Cast : Inherits Mono.Data.Sqlite.SqliteFunction
        Public Overrides Function Invoke(args As Object()) As Object
            If Null(args) Then Return DBNull.Value
            Dim v = args(0)
            Dim t = TypeName.Parse(CStr(args(1)))
            Select Case t.Base
                Case "date" : Return FormatDate(ToDate(v).Date)
                Case "datetime", "datetime2", "smalldatetime" : Return FormatDate(ToDate(v))
                ' A text value such as '1.5' is truncated to 1 here, where SQL Server refuses to
                ' convert it to int.
                Case "int", "bigint", "smallint", "tinyint" : Return CLng(Math.Truncate(Convert.ToDouble(v, Inv)))
                Case "bit" : Return If(Convert.ToDouble(v, Inv) <> 0, 1L, 0L)
                ' Math.Round rounds halves to even, so CAST(2.5 AS decimal(2,0)) gives 2 here and
                ' 3 in SQL Server. The target precision is not checked here either.
                Case "decimal", "numeric", "money", "smallmoney" : Return CDbl(Math.Round(Convert.ToDecimal(v, Inv), If(t.Base.EndsWith("money"), 4, t.P2)))
                Case "float", "real" : Return Convert.ToDouble(v, Inv)
                Case "uniqueidentifier" : Return Convert.ToString(v, Inv).ToUpperInvariant()
                Case "varbinary", "binary" : Return If(TypeOf v Is Byte(), v, Text.Encoding.UTF8.GetBytes(Convert.ToString(v, Inv)))
                ' Declared lengths are ignored here: CAST('abcdef' AS varchar(3)) gives 'abcdef'
                ' here and 'abc' in SQL Server.
                Case Else
                    If TypeOf v Is Double Then Return CDbl(v).ToString("0.############", Inv)
                    Return Convert.ToString(v, Inv)
            End Select
        End Function
    End Class
End Class
