' Stand-in for SQL Server: the record of declared T-SQL tables kept beside the SQLite tables
' (columns with their T-SQL types, identity, defaults, key and foreign-key constraints), the SQLite
' DDL made from it, and the sys.* / INFORMATION_SCHEMA / sysobjects views built from it on demand.
Imports Mono.Data.Sqlite

Public Class ColDef
    Public Name As String, Type As TypeName, NotNull As Boolean
    Public Seed As Long?, [Step] As Long = 1
    Public DefaultSql As String, DefaultName As String

    Public ReadOnly Property IsText As Boolean
        Get
            Return {"char", "varchar", "nchar", "nvarchar", "text", "ntext", "uniqueidentifier", "sysname", "xml"}.Contains(Type.Base)
        End Get
    End Property
End Class

Public Class ConsDef
    Public Name As String, Kind As String, Cols As New List(Of String)
    Public RefTable As String, RefCols As New List(Of String), OnDelete As Integer, OnUpdate As Integer
End Class

Public Class TableDef
    Public Name As String
    Public Cols As New List(Of ColDef)
    Public Cons As New List(Of ConsDef)

    Public ReadOnly Property IsTemp As Boolean
        Get
            Return Name.StartsWith("#") OrElse Name.StartsWith("@")
        End Get
    End Property

    Public ReadOnly Property Schema As String
        Get
            Return If(IsTemp, "temp", "main")
        End Get
    End Property

    Public Function Col(name As String) As ColDef
        Return Cols.FirstOrDefault(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public ReadOnly Property Identity As ColDef
        Get
            Return Cols.FirstOrDefault(Function(c) c.Seed.HasValue)
        End Get
    End Property

    Public ReadOnly Property RowVersion As ColDef
        Get
            Return Cols.FirstOrDefault(Function(c) c.Type.Base = "rowversion")
        End Get
    End Property

    Public Function SqliteDdl(asName As String) As String
        Dim parts As New List(Of String)
        For Each c In Cols
            Dim s = QuoteName(c.Name) & " " & c.Type.ToString().Replace("(MAX)", "(-1)")
            If c.NotNull Then s &= " NOT NULL"
            If c.DefaultSql IsNot Nothing Then s &= " DEFAULT (" & TSql.Join(TSql.Rewrite(TSql.Tokenize(c.DefaultSql), Function(v) "NULL", New String() {})) & ")"
            ' COLLATE NOCASE folds only the ASCII letters A to Z, so é and É compare unequal here,
            ' whereas the case-insensitive SQL Server collation reported in sys.columns treats
            ' them as equal.
            If c.IsText Then s &= " COLLATE NOCASE"
            parts.Add(s)
        Next
        For Each k In Cons.Where(Function(x) x.Kind = "PK" OrElse x.Kind = "UQ")
            ' SQLite lets a PRIMARY KEY column of a rowid table hold NULL unless it is declared
            ' NOT NULL, and lets a UNIQUE column hold many NULLs, whereas SQL Server makes key
            ' columns NOT NULL and allows one NULL under a UNIQUE constraint; foreign keys get no
            ' clause here, while SQL Server enforces them on the table itself.
            parts.Add(If(k.Kind = "PK", "PRIMARY KEY (", "UNIQUE (") & String.Join(", ", k.Cols.Select(AddressOf QuoteName)) & ")")
        Next
        Return "CREATE " & If(IsTemp, "TEMP ", "") & "TABLE " & QuoteName(asName) & " (" & String.Join(", ", parts) & ")"
    End Function

    Public Shared Function QuoteName(name As String) As String
        Return """" & name.Replace("""", """""") & """"
    End Function

    Public Shared Function Load(conn As SqliteConnection, name As String) As TableDef
        Dim t As New TableDef With {.Name = name}
        Using cmd As New SqliteCommand("SELECT name, type, nn, seed, step, def, defname, tbl FROM " & t.Schema & ".__cols WHERE tbl = @t COLLATE NOCASE ORDER BY ord", conn)
            cmd.Parameters.AddWithValue("@t", name)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    t.Name = r.GetString(7)
                    t.Cols.Add(New ColDef With {.Name = r.GetString(0), .Type = TypeName.Parse(r.GetString(1)), .NotNull = r.GetInt64(2) <> 0,
                        .Seed = If(r.IsDBNull(3), CType(Nothing, Long?), r.GetInt64(3)), .Step = If(r.IsDBNull(4), 1, r.GetInt64(4)),
                        .DefaultSql = If(r.IsDBNull(5), Nothing, r.GetString(5)), .DefaultName = If(r.IsDBNull(6), Nothing, r.GetString(6))})
                End While
            End Using
        End Using
        If t.Cols.Count = 0 Then Return Nothing
        Using cmd As New SqliteCommand("SELECT name, kind, cols, reftbl, refcols, ondel, onupd FROM " & t.Schema & ".__cons WHERE tbl = @t COLLATE NOCASE ORDER BY rowid", conn)
            cmd.Parameters.AddWithValue("@t", name)
            Using r = cmd.ExecuteReader()
                While r.Read()
                    t.Cons.Add(New ConsDef With {.Name = r.GetString(0), .Kind = r.GetString(1), .Cols = r.GetString(2).Split(","c).ToList(),
                        .RefTable = If(r.IsDBNull(3), Nothing, r.GetString(3)), .RefCols = If(r.IsDBNull(4), "", r.GetString(4)).Split(","c).ToList(),
                        .OnDelete = CInt(r.GetInt64(5)), .OnUpdate = CInt(r.GetInt64(6))})
                End While
            End Using
        End Using
        Return t
    End Function

    Public Sub Save(conn As SqliteConnection)
        Forget(conn, Schema, Name)
        For i = 0 To Cols.Count - 1
            Dim c = Cols(i)
            Exec(conn, "INSERT INTO " & Schema & ".__cols (tbl, ord, name, type, nn, seed, step, def, defname) VALUES (@a, @b, @c, @d, @e, @f, @g, @h, @i)",
                 Name, i + 1, c.Name, c.Type.ToString(), If(c.NotNull, 1, 0), If(c.Seed.HasValue, CObj(c.Seed.Value), DBNull.Value), c.Step, If(c.DefaultSql, CObj(DBNull.Value)), If(c.DefaultName, CObj(DBNull.Value)))
        Next
        For Each k In Cons
            Exec(conn, "INSERT INTO " & Schema & ".__cons (tbl, name, kind, cols, reftbl, refcols, ondel, onupd) VALUES (@a, @b, @c, @d, @e, @f, @g, @h)",
                 Name, k.Name, k.Kind, String.Join(",", k.Cols), If(k.RefTable, CObj(DBNull.Value)), String.Join(",", k.RefCols), k.OnDelete, k.OnUpdate)
        Next
    End Sub

    Public Shared Sub Forget(conn As SqliteConnection, schema As String, name As String)
        Exec(conn, "DELETE FROM " & schema & ".__cols WHERE tbl = @a COLLATE NOCASE", name)
        Exec(conn, "DELETE FROM " & schema & ".__cons WHERE tbl = @a COLLATE NOCASE", name)
    End Sub

    Public Shared Sub Exec(conn As SqliteConnection, sql As String, ParamArray values As Object())
        Using cmd As New SqliteCommand(sql, conn)
            For i = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@" & ChrW(AscW("a"c) + i), values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Shared Sub EnsureTables(conn As SqliteConnection, schema As String)
        Exec(conn, "CREATE TABLE IF NOT EXISTS " & schema & ".__cols (tbl TEXT, ord INTEGER, name TEXT, type TEXT, nn INTEGER, seed INTEGER, step INTEGER, def TEXT, defname TEXT)")
        Exec(conn, "CREATE TABLE IF NOT EXISTS " & schema & ".__cons (tbl TEXT, name TEXT, kind TEXT, cols TEXT, reftbl TEXT, refcols TEXT, ondel INTEGER, onupd INTEGER)")
    End Sub
End Class

''' <summary>Builds the catalog views as temporary tables from the record of declared tables.</summary>
Public Module CatalogViews
    ''' <summary>
    ''' Each view holds only the columns listed here, fewer than SQL Server's view of the same name
    ''' returns, so any other column is missing.
    ''' </summary>
    Private ReadOnly Views As New Dictionary(Of String, String) From {
        {"sysobjects", "name NVARCHAR(128), id INT, xtype CHAR(2), type CHAR(2), uid SMALLINT, parent_obj INT"},
        {"sys.objects", "object_id INT, name NVARCHAR(128), schema_id INT, parent_object_id INT, type CHAR(2), type_desc NVARCHAR(60), is_ms_shipped BIT"},
        {"sys.tables", "object_id INT, name NVARCHAR(128), schema_id INT, type CHAR(2), is_ms_shipped BIT"},
        {"sys.schemas", "schema_id INT, name NVARCHAR(128)"},
        {"sys.columns", "object_id INT, name NVARCHAR(128), column_id INT, system_type_id TINYINT, user_type_id INT, max_length SMALLINT, precision TINYINT, scale TINYINT, is_nullable BIT, is_identity BIT, is_computed BIT, default_object_id INT, collation_name NVARCHAR(128)"},
        {"sys.types", "name NVARCHAR(128), system_type_id TINYINT, user_type_id INT, schema_id INT, max_length SMALLINT, precision TINYINT, scale TINYINT, is_nullable BIT, is_user_defined BIT"},
        {"sys.identity_columns", "object_id INT, name NVARCHAR(128), column_id INT, seed_value BIGINT, increment_value BIGINT"},
        {"sys.default_constraints", "object_id INT, name NVARCHAR(128), parent_object_id INT, parent_column_id INT, definition NVARCHAR(MAX), type CHAR(2), is_system_named BIT"},
        {"sys.key_constraints", "object_id INT, name NVARCHAR(128), parent_object_id INT, type CHAR(2), unique_index_id INT"},
        {"sys.indexes", "object_id INT, name NVARCHAR(128), index_id INT, type TINYINT, type_desc NVARCHAR(60), is_unique BIT, is_primary_key BIT, is_unique_constraint BIT, is_disabled BIT"},
        {"sys.index_columns", "object_id INT, index_id INT, index_column_id INT, column_id INT, key_ordinal TINYINT, is_descending_key BIT, is_included_column BIT"},
        {"sys.foreign_keys", "object_id INT, name NVARCHAR(128), parent_object_id INT, referenced_object_id INT, type CHAR(2), is_disabled BIT, delete_referential_action TINYINT, update_referential_action TINYINT"},
        {"sys.foreign_key_columns", "constraint_object_id INT, constraint_column_id INT, parent_object_id INT, parent_column_id INT, referenced_object_id INT, referenced_column_id INT"},
        {"information_schema.tables", "TABLE_CATALOG NVARCHAR(128), TABLE_SCHEMA NVARCHAR(128), TABLE_NAME NVARCHAR(128), TABLE_TYPE VARCHAR(10)"},
        {"information_schema.columns", "TABLE_CATALOG NVARCHAR(128), TABLE_SCHEMA NVARCHAR(128), TABLE_NAME NVARCHAR(128), COLUMN_NAME NVARCHAR(128), ORDINAL_POSITION INT, COLUMN_DEFAULT NVARCHAR(4000), IS_NULLABLE VARCHAR(3), DATA_TYPE NVARCHAR(128), CHARACTER_MAXIMUM_LENGTH INT, NUMERIC_PRECISION TINYINT, NUMERIC_SCALE INT"},
        {"information_schema.table_constraints", "CONSTRAINT_CATALOG NVARCHAR(128), CONSTRAINT_SCHEMA NVARCHAR(128), CONSTRAINT_NAME NVARCHAR(128), TABLE_CATALOG NVARCHAR(128), TABLE_SCHEMA NVARCHAR(128), TABLE_NAME NVARCHAR(128), CONSTRAINT_TYPE VARCHAR(11)"},
        {"information_schema.constraint_column_usage", "TABLE_CATALOG NVARCHAR(128), TABLE_SCHEMA NVARCHAR(128), TABLE_NAME NVARCHAR(128), COLUMN_NAME NVARCHAR(128), CONSTRAINT_CATALOG NVARCHAR(128), CONSTRAINT_SCHEMA NVARCHAR(128), CONSTRAINT_NAME NVARCHAR(128)"},
        {"information_schema.key_column_usage", "CONSTRAINT_CATALOG NVARCHAR(128), CONSTRAINT_SCHEMA NVARCHAR(128), CONSTRAINT_NAME NVARCHAR(128), TABLE_CATALOG NVARCHAR(128), TABLE_SCHEMA NVARCHAR(128), TABLE_NAME NVARCHAR(128), COLUMN_NAME NVARCHAR(128), ORDINAL_POSITION INT"},
        {"sysdatabases", "name NVARCHAR(128), dbid SMALLINT"}}

    ' Type name -> system_type_id, storage length, precision, scale.
    Private ReadOnly TypeIds As New Dictionary(Of String, Integer()) From {
        {"image", {34, 16, 0, 0}}, {"text", {35, 16, 0, 0}}, {"uniqueidentifier", {36, 16, 0, 0}}, {"date", {40, 3, 10, 0}}, {"time", {41, 5, 16, 7}},
        {"datetime2", {42, 8, 27, 7}}, {"datetimeoffset", {43, 10, 34, 7}}, {"tinyint", {48, 1, 3, 0}}, {"smallint", {52, 2, 5, 0}}, {"int", {56, 4, 10, 0}},
        {"smalldatetime", {58, 4, 16, 0}}, {"real", {59, 4, 24, 0}}, {"money", {60, 8, 19, 4}}, {"datetime", {61, 8, 23, 3}}, {"float", {62, 8, 53, 0}},
        {"ntext", {99, 16, 0, 0}}, {"bit", {104, 1, 1, 0}}, {"decimal", {106, 17, 18, 0}}, {"numeric", {108, 17, 18, 0}}, {"smallmoney", {122, 4, 10, 4}},
        {"bigint", {127, 8, 19, 0}}, {"varbinary", {165, 8000, 0, 0}}, {"varchar", {167, 8000, 0, 0}}, {"binary", {173, 8000, 0, 0}}, {"char", {175, 8000, 0, 0}},
        {"rowversion", {189, 8, 0, 0}}, {"nvarchar", {231, 8000, 0, 0}}, {"nchar", {239, 8000, 0, 0}}, {"xml", {241, -1, 0, 0}}, {"sysname", {231, 256, 0, 0}}}

    Public Function IsView(name As String) As Boolean
        Return Views.ContainsKey(name.ToLowerInvariant())
    End Function

    Private Function Ids(t As TypeName) As Integer()
        Dim v As Integer() = Nothing
        If Not TypeIds.TryGetValue(t.Base, v) Then v = {231, 8000, 0, 0}
        v = CType(v.Clone(), Integer())
        Select Case t.Base
            Case "varchar", "char", "varbinary", "binary" : v(1) = If(t.P1 = 0, 1, t.P1)
            Case "nvarchar", "nchar" : v(1) = If(t.P1 = -1, -1, If(t.P1 = 0, 1, t.P1) * 2)
            Case "decimal", "numeric"
                v(2) = If(t.P1 = 0, 18, t.P1) : v(3) = t.P2
                v(1) = If(v(2) <= 9, 5, If(v(2) <= 19, 9, If(v(2) <= 28, 13, 17)))
            ' Only the scale follows datetime2(n) or time(n); precision and max_length keep the
            ' seven-digit values from TypeIds, whereas SQL Server lowers both with the scale.
            Case "datetime2", "time" : If t.P1 > 0 Then v(3) = t.P1
        End Select
        Return v
    End Function

    Public Sub Build(conn As SqliteConnection, database As String, dataDir As String)
        Dim names As New List(Of String)
        Using cmd As New SqliteCommand("SELECT DISTINCT tbl FROM main.__cols ORDER BY tbl", conn)
            Using r = cmd.ExecuteReader()
                While r.Read() : names.Add(r.GetString(0)) : End While
            End Using
        End Using
        Dim tables = names.Select(Function(n) TableDef.Load(conn, n)).Where(Function(x) x IsNot Nothing).ToList()
        Dim rows As New Dictionary(Of String, List(Of Object()))
        For Each v In Views.Keys : rows(v) = New List(Of Object()) : Next
        Dim idOf As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)
        ' Ids come from the table's place in name order, 1000 for the first and 2000 for the
        ' second, so adding a table that sorts earlier renumbers every later one, whereas SQL
        ' Server keeps an object_id fixed once the object is created.
        For k = 0 To tables.Count - 1 : idOf(tables(k).Name) = (k + 1) * 1000 : Next
        ' Only dbo is listed here; SQL Server also lists guest, INFORMATION_SCHEMA, sys (id 4,
        ' which the type rows below use) and the fixed role schemas.
        rows("sys.schemas").Add({1, "dbo"})
        For Each bt In TypeIds.Where(Function(p) p.Key <> "sysname")
            ' SQL Server names the rowversion type "timestamp" in its catalog.
            rows("sys.types").Add({If(bt.Key = "rowversion", "timestamp", bt.Key), bt.Value(0), bt.Value(0), 4, bt.Value(1), bt.Value(2), bt.Value(3), 1, 0})
        Next
        rows("sys.types").Add({"sysname", 231, 256, 4, 256, 0, 0, 0, 0})
        For Each t In tables
            Dim id = idOf(t.Name), nextId = id
            rows("sysobjects").Add({t.Name, id, "U", "U", 1, 0})
            rows("sys.objects").Add({id, t.Name, 1, 0, "U", "USER_TABLE", 0})
            rows("sys.tables").Add({id, t.Name, 1, "U", 0})
            rows("information_schema.tables").Add({database, "dbo", t.Name, "BASE TABLE"})
            For c = 0 To t.Cols.Count - 1
                Dim col = t.Cols(c), ti = Ids(col.Type)
                Dim defId = 0
                If col.DefaultSql IsNot Nothing Then
                    nextId += 1 : defId = nextId
                    rows("sys.objects").Add({defId, col.DefaultName, 1, id, "D", "DEFAULT_CONSTRAINT", 0})
                    rows("sysobjects").Add({col.DefaultName, defId, "D", "D", 1, id})
                    ' is_system_named is always 1 here, where SQL Server gives 0 for a default
                    ' constraint that was named in its declaration.
                    rows("sys.default_constraints").Add({defId, col.DefaultName, id, c + 1, col.DefaultSql, "D", 1})
                End If
                rows("sys.columns").Add({id, col.Name, c + 1, ti(0), ti(0), ti(1), ti(2), ti(3), If(col.NotNull, 0, 1), If(col.Seed.HasValue, 1, 0), 0, defId, If(col.IsText AndAlso col.Type.Base <> "uniqueidentifier", "SQL_Latin1_General_CP1_CI_AS", Nothing)})
                If col.Seed.HasValue Then rows("sys.identity_columns").Add({id, col.Name, c + 1, col.Seed.Value, col.Step})
                rows("information_schema.columns").Add({database, "dbo", t.Name, col.Name, c + 1, col.DefaultSql, If(col.NotNull, "NO", "YES"), col.Type.Base,
                    If({"char", "varchar", "nchar", "nvarchar", "binary", "varbinary"}.Contains(col.Type.Base), CObj(col.Type.P1), Nothing),
                    If(ti(2) > 0 AndAlso Not {"datetime", "datetime2", "date", "time"}.Contains(col.Type.Base), CObj(ti(2)), Nothing), If(ti(2) > 0, CObj(ti(3)), Nothing)})
            Next
            Dim indexId = 1
            For Each k In t.Cons
                nextId += 1
                Dim kid = nextId
                Dim typ = If(k.Kind = "PK", "PK", If(k.Kind = "UQ", "UQ", "F"))
                rows("sys.objects").Add({kid, k.Name, 1, id, typ, If(k.Kind = "PK", "PRIMARY_KEY_CONSTRAINT", If(k.Kind = "UQ", "UNIQUE_CONSTRAINT", "FOREIGN_KEY_CONSTRAINT")), 0})
                rows("sysobjects").Add({k.Name, kid, typ, typ, 1, id})
                Dim ctyp = If(k.Kind = "PK", "PRIMARY KEY", If(k.Kind = "UQ", "UNIQUE", "FOREIGN KEY"))
                rows("information_schema.table_constraints").Add({database, "dbo", k.Name, database, "dbo", t.Name, ctyp})
                For n = 0 To k.Cols.Count - 1
                    rows("information_schema.constraint_column_usage").Add({database, "dbo", t.Name, k.Cols(n), database, "dbo", k.Name})
                    rows("information_schema.key_column_usage").Add({database, "dbo", k.Name, database, "dbo", t.Name, k.Cols(n), n + 1})
                Next
                If k.Kind = "FK" Then
                    Dim refId = If(idOf.ContainsKey(k.RefTable), idOf(k.RefTable), 0)
                    rows("sys.foreign_keys").Add({kid, k.Name, id, refId, "F", 0, k.OnDelete, k.OnUpdate})
                    Dim rt = tables.FirstOrDefault(Function(x) String.Equals(x.Name, k.RefTable, StringComparison.OrdinalIgnoreCase))
                    For n = 0 To k.Cols.Count - 1
                        rows("sys.foreign_key_columns").Add({kid, n + 1, id, ColumnId(t, k.Cols(n)), refId, If(rt Is Nothing, 0, ColumnId(rt, k.RefCols(n)))})
                    Next
                Else
                    Dim iid = If(k.Kind = "PK", 1, 0)
                    If iid = 0 Then indexId += 1 : iid = indexId
                    rows("sys.key_constraints").Add({kid, k.Name, id, typ, iid})
                    ' Rows come only from PK and UQ constraints and from SQLite indexes, so a
                    ' table without a primary key gets no index_id 0 heap row, which SQL Server
                    ' lists for every heap.
                    rows("sys.indexes").Add({id, k.Name, iid, If(k.Kind = "PK", 1, 2), If(k.Kind = "PK", "CLUSTERED", "NONCLUSTERED"), 1, If(k.Kind = "PK", 1, 0), If(k.Kind = "UQ", 1, 0), 0})
                    For n = 0 To k.Cols.Count - 1
                        rows("sys.index_columns").Add({id, iid, n + 1, ColumnId(t, k.Cols(n)), n + 1, 0, 0})
                    Next
                End If
            Next
            ' Indexes made by CREATE INDEX are kept in SQLite under "table$index".
            Dim idx As New List(Of Object())
            Using cmd As New SqliteCommand("SELECT name, sql FROM main.sqlite_master WHERE type = 'index' AND tbl_name = @t COLLATE NOCASE AND sql IS NOT NULL AND name LIKE '%$%' ORDER BY name", conn)
                cmd.Parameters.AddWithValue("@t", t.Name)
                Using r = cmd.ExecuteReader()
                    While r.Read() : idx.Add({r.GetString(0), r.GetString(1)}) : End While
                End Using
            End Using
            For Each ix In idx
                indexId += 1
                Dim full = CStr(ix(0)), unique = CStr(ix(1)).TrimStart().StartsWith("CREATE UNIQUE", StringComparison.OrdinalIgnoreCase)
                rows("sys.indexes").Add({id, full.Substring(full.IndexOf("$"c) + 1), indexId, 2, "NONCLUSTERED", If(unique, 1, 0), 0, 0, 0})
                Dim n = 0
                Using cmd As New SqliteCommand("SELECT name, desc FROM pragma_index_xinfo(@i) WHERE key = 1 ORDER BY seqno", conn)
                    cmd.Parameters.AddWithValue("@i", full)
                    Using r = cmd.ExecuteReader()
                        While r.Read()
                            n += 1
                            rows("sys.index_columns").Add({id, indexId, n, ColumnId(t, r.GetString(0)), n, r.GetInt64(1), 0})
                        End While
                    End Using
                End Using
            Next
        Next
        Dim dbid = 0
        For Each f In IO.Directory.GetFiles(dataDir, "*.sqlite").OrderBy(Function(x) x)
            ' Ids follow file-name order from 1, whereas SQL Server gives 1 to 4 to master,
            ' tempdb, model and msdb.
            dbid += 1 : rows("sysdatabases").Add({IO.Path.GetFileNameWithoutExtension(f), dbid})
        Next
        ' The views are temp tables filled once per Build, so a table created or changed
        ' afterwards shows in them only after Build runs again, whereas SQL Server's catalog views
        ' reflect the current metadata.
        For Each v In Views
            TableDef.Exec(conn, "DROP TABLE IF EXISTS temp." & TableDef.QuoteName(v.Key))
            Dim cols = v.Value.Split(","c).Select(Function(s) s.Trim().Split(" "c)(0)).ToList()
            TableDef.Exec(conn, "CREATE TEMP TABLE " & TableDef.QuoteName(v.Key) & " (" & String.Join(", ", v.Value.Replace("(MAX)", "(-1)").Split(","c).Select(Function(s) s.Trim() & If(s.Contains("CHAR"), " COLLATE NOCASE", ""))) & ")")
            Dim insert = "INSERT INTO temp." & TableDef.QuoteName(v.Key) & " VALUES (" & String.Join(", ", cols.Select(Function(c, i) "@" & ChrW(AscW("a"c) + i))) & ")"
            For Each row In rows(v.Key)
                TableDef.Exec(conn, insert, row.Select(Function(x) If(x, DBNull.Value)).ToArray())
            Next
        Next
    End Sub

    Private Function ColumnId(t As TableDef, name As String) As Integer
        Return t.Cols.FindIndex(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)) + 1
    End Function
End Module
