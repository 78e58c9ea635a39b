Imports System.Data
Imports System.Data.SqlClient

''' <summary>Drives the SQL Server stand-in through the real SqlClient, one fresh database per test.</summary>
Public Class SqlServerTests
    ''' <summary>
    ''' Shared, so it is built once for the whole class; the GUID suffix keeps this run's data files
    ''' apart from any other run in the same temp folder.
    ''' </summary>
    Private Shared ReadOnly DataDir As String = IO.Path.Combine(IO.Path.GetTempPath(), "sqlserver-tests-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Also Shared, so the server starts once, when the class is first used; every connection
    ''' string dials the port Start returns, not the 0 passed in.
    ''' </summary>
    Private Shared ReadOnly Port As Integer = SqlServer.Program.Start(0, DataDir, New String() {}, 1434)
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so each test gets its own GUID-named
    ''' catalog and sees none of the other tests' tables.
    ''' </summary>
    Private ReadOnly m_cs As String = "Data Source=127.0.0.1," & Port & ";Initial Catalog=T" & Guid.NewGuid().ToString("N") & ";User ID=sa;Password=pw"

    ''' <summary>
    ''' Each call opens a new connection on this test's catalog; the caller owns it and disposes it
    ''' through Using.
    ''' </summary>
    Private Function Open() As SqlConnection
        Dim cn As New SqlConnection(m_cs)
        cn.Open()
        Return cn
    End Function

    ''' <summary>
    ''' Returns the rows-affected count. SqlClient rejects a command on a connection with a pending
    ''' local transaction unless that transaction is set on the command, so tx must be passed inside
    ''' BeginTransaction blocks.
    ''' </summary>
    Private Shared Function Exec(cn As SqlConnection, sql As String, Optional tx As SqlTransaction = Nothing) As Integer
        Using cmd As New SqlCommand(sql, cn, tx)
            Return cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as a boxed object, so assertions compare both
    ''' value and CLR type: Integer 1 is not Long 1.
    ''' </summary>
    Private Shared Function Scalar(cn As SqlConnection, sql As String, Optional tx As SqlTransaction = Nothing) As Object
        Using cmd As New SqlCommand(sql, cn, tx)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' One column per type whose round trip the tests check; ROWVERSION is filled by the server,
    ''' and ItemID, as BIGINT IDENTITY, comes back as Long.
    ''' </summary>
    Private Const TypesTable As String = "CREATE TABLE [Item] ([ItemID] BIGINT NOT NULL IDENTITY(1,1), [Code] VARCHAR(20) NOT NULL, [Name] NVARCHAR(MAX) NULL, " &
        "[Qty] INT NULL, [Small] SMALLINT NULL, [Active] BIT NULL, [Guid] UNIQUEIDENTIFIER NULL, [Created] DATETIME NULL, [Stamp] DATETIME2(7) NULL, " &
        "[Price] MONEY NULL, [Weight] DECIMAL(29,9) NULL, [Ratio] FLOAT NULL, [Data] VARBINARY(MAX) NULL, [Ver] ROWVERSION, PRIMARY KEY CLUSTERED ([ItemID] ASC))"

    <Fact>
    Public Sub OpensAndAnswersAQuery()
        Using cn = Open()
            Assert.Equal(1, Scalar(cn, "SELECT 1"))
            ' SqlClient takes the server version from the login reply, and the test requires major
            ' version 11.
            Assert.StartsWith("11.", cn.ServerVersion)
        End Using
    End Sub

    <Fact>
    Public Sub OpensByInstanceNameThroughTheBrowser()
        ' A second server on the same data folder, started under an instance name.
        Dim p = SqlServer.Program.Start(0, DataDir, New String() {"STANDINTEST"}, 1434)
        ' The data source names an instance but no port, so SqlClient must first ask the browser
        ' on UDP 1434, the port passed as Start's last argument, where that instance listens.
        Using cn As New SqlConnection("Data Source=(local)\STANDINTEST;Initial Catalog=Named;User ID=sa;Password=pw")
            cn.Open()
            Assert.Equal("Named", Scalar(cn, "SELECT 'Named'"))
        End Using
    End Sub

    <Fact>
    Public Sub ParameterisedCrudKeepsTypesAndNulls()
        Using cn = Open()
            Exec(cn, TypesTable)
            ' The 123 ms part ends in 3, a value that DATETIME's 1/300-second ticks hold exactly,
            ' so stamp can compare equal after the round trip through Created as well as through
            ' DATETIME2(7).
            Dim g = Guid.NewGuid(), stamp = New DateTime(2024, 5, 6, 7, 8, 9, 123), bytes = New Byte() {1, 2, 3}
            Using cmd As New SqlCommand("INSERT INTO [Item] ([Code], [Name], [Qty], [Small], [Active], [Guid], [Created], [Stamp], [Price], [Weight], [Ratio], [Data]) " &
                                        "VALUES (@Code, @Name, @Qty, @Small, @Active, @Guid, @Created, @Stamp, @Price, @Weight, @Ratio, @Data)", cn)
                cmd.Parameters.Add("@Code", SqlDbType.VarChar).Value = "A1"
                ' Non-ASCII text checks that NVARCHAR keeps Unicode characters intact.
                cmd.Parameters.Add("@Name", SqlDbType.NVarChar).Value = "Größe ü"
                cmd.Parameters.Add("@Qty", SqlDbType.Int).Value = 42
                cmd.Parameters.Add("@Small", SqlDbType.SmallInt).Value = CShort(7)
                cmd.Parameters.Add("@Active", SqlDbType.Bit).Value = True
                cmd.Parameters.Add("@Guid", SqlDbType.UniqueIdentifier).Value = g
                cmd.Parameters.Add("@Created", SqlDbType.DateTime).Value = stamp
                cmd.Parameters.Add("@Stamp", SqlDbType.DateTime2).Value = stamp
                ' 12.3456 has four decimals, the scale MONEY stores, so it comes back unrounded.
                cmd.Parameters.Add("@Price", SqlDbType.Money).Value = 12.3456D
                cmd.Parameters.Add("@Weight", SqlDbType.Decimal).Value = 1.5D
                cmd.Parameters.Add("@Ratio", SqlDbType.Float).Value = 0.25
                cmd.Parameters.Add("@Data", SqlDbType.VarBinary).Value = bytes
                Assert.Equal(1, cmd.ExecuteNonQuery())
                ' The second row reuses the command with only Code kept and every other parameter
                ' sent as NULL, so it gets identity 2 and null columns.
                cmd.Parameters("@Code").Value = "B2"
                For Each p As SqlParameter In cmd.Parameters
                    If p.ParameterName <> "@Code" Then p.Value = DBNull.Value
                Next
                cmd.ExecuteNonQuery()
            End Using
            ' @@IDENTITY is typed numeric(38,0), which SqlClient returns as Decimal, hence 2D
            ' rather than 2L.
            Assert.Equal(2D, Scalar(cn, "SELECT @@IDENTITY"))
            Using cmd As New SqlCommand("SELECT * FROM [Item] WHERE [Code] = @Code", cn)
                ' The lower-case "a1" must still find "A1", which depends on the catalog comparing
                ' text case-insensitively.
                cmd.Parameters.AddWithValue("@Code", "a1")
                Using r = cmd.ExecuteReader()
                    Assert.True(r.Read())
                    Assert.Equal(1L, r("ItemID")) : Assert.Equal("Größe ü", r("Name")) : Assert.Equal(42, r("Qty"))
                    Assert.Equal(CShort(7), r("Small")) : Assert.Equal(True, r("Active")) : Assert.Equal(g, r("Guid"))
                    Assert.Equal(stamp, r("Created")) : Assert.Equal(stamp, r("Stamp")) : Assert.Equal(12.3456D, CDec(r("Price")))
                    Assert.Equal(1.5D, CDec(r("Weight"))) : Assert.Equal(0.25, r("Ratio")) : Assert.Equal(bytes, r("Data"))
                    ' Ver was in neither insert list, yet the server filled an 8-byte ROWVERSION.
                    Assert.Equal(8, DirectCast(r("Ver"), Byte()).Length)
                    ' The reported type name is the declared base name, without precision and
                    ' scale.
                    Assert.Equal("decimal", r.GetDataTypeName(r.GetOrdinal("Weight")))
                End Using
            End Using
            Using r = New SqlCommand("SELECT [Name], [Qty], [Guid], [Created], [Price] FROM [Item] WHERE [Code] = 'B2'", cn).ExecuteReader()
                Assert.True(r.Read())
                ' Row B2 got NULL for every selected column.
                For i = 0 To r.FieldCount - 1 : Assert.True(r.IsDBNull(i)) : Next
                ' Field types come from the result metadata, so they stay Guid and Decimal even
                ' when the row's values are NULL.
                Assert.Equal(GetType(Guid), r.GetFieldType(2)) : Assert.Equal(GetType(Decimal), r.GetFieldType(4))
            End Using
            ' ISNULL turns B2's NULL Qty into 0, so A1 goes from 42 to 43 and B2 becomes 1; both
            ' rows count as affected.
            Using cmd As New SqlCommand("UPDATE [Item] SET [Qty] = ISNULL([Qty], 0) + @Add WHERE [Code] IN ('A1', 'B2')", cn)
                cmd.Parameters.AddWithValue("@Add", 1)
                Assert.Equal(2, cmd.ExecuteNonQuery())
            End Using
            ' 43 + 1 = 44; Convert.ToInt64 keeps the check independent of the integer type SUM
            ' returns.
            Assert.Equal(44L, Convert.ToInt64(Scalar(cn, "SELECT SUM([Qty]) FROM [Item]")))
            ' Only A1 carries g; B2's NULL Guid compares equal to nothing, so one row is deleted
            ' and one remains.
            Using cmd As New SqlCommand("DELETE FROM [Item] WHERE [Guid] = @Guid", cn)
                cmd.Parameters.AddWithValue("@Guid", g)
                Assert.Equal(1, cmd.ExecuteNonQuery())
            End Using
            Assert.Equal(1, Scalar(cn, "SELECT COUNT(*) FROM [Item]"))
        End Using
    End Sub

    <Fact>
    Public Sub CommitKeepsAndRollbackDiscards()
        Using cn = Open()
            ' The identity column is left out of each insert below, so every INSERT only supplies
            ' V.
            Exec(cn, "CREATE TABLE [T] ([ID] INT IDENTITY(1,1) NOT NULL, [V] INT NULL)")
            Using tx = cn.BeginTransaction()
                Exec(cn, "INSERT INTO [T] ([V]) VALUES (1)", tx)
                tx.Commit()
            End Using
            Using tx = cn.BeginTransaction()
                Exec(cn, "INSERT INTO [T] ([V]) VALUES (2)", tx)
                ' The table is created inside the transaction, so the rollback must undo DDL too,
                ' which the sysobjects check below proves.
                Exec(cn, "CREATE TABLE [Gone] ([X] INT)", tx)
                tx.Rollback()
            End Using
            ' Only the committed row with V = 1 survives.
            Assert.Equal(1, Scalar(cn, "SELECT COUNT(*) FROM [T]"))
            Assert.Equal(0, Scalar(cn, "SELECT COUNT(*) FROM [sysobjects] WHERE [name] = 'Gone'"))
        End Using
    End Sub

    <Fact>
    Public Sub DataAdapterFillsTypedColumns()
        Using cn = Open()
            Exec(cn, TypesTable)
            ' Every other nullable column stays NULL, Created included.
            Exec(cn, "INSERT INTO [Item] ([Code], [Price]) VALUES ('X', 2.5)")
            Dim ds As New DataSet()
            ' TOP (5) with ORDER BY exercises row limiting even though only one row exists.
            Using da As New SqlDataAdapter("SELECT TOP (5) [ItemID], [Code], [Price], [Created] FROM [Item] ORDER BY [ItemID]", cn)
                da.Fill(ds, "Item")
            End Using
            Dim t = ds.Tables("Item")
            Assert.Equal(1, t.Rows.Count)
            ' Fill types the DataTable columns from the reader's metadata, so BIGINT maps to Long,
            ' MONEY to Decimal and DATETIME to DateTime, even for Created, whose only value is
            ' NULL.
            Assert.Equal(GetType(Long), t.Columns("ItemID").DataType)
            Assert.Equal(GetType(Decimal), t.Columns("Price").DataType)
            Assert.Equal(GetType(DateTime), t.Columns("Created").DataType)
            Assert.Equal(2.5D, CDec(t.Rows(0)("Price")))
        End Using
    End Sub

    <Fact>
    Public Sub ExpressionColumnsGoOutAsSqlServerTypesThem()
        Using cn = Open()
            ' Product and Line supply money, decimal, smallint and int inputs, whose combinations
            ' the queries below must type by SQL Server's own rules.
            Exec(cn, "CREATE TABLE [Product] ([ProductID] INT NOT NULL, [Value] MONEY NULL, [Weight] DECIMAL(29,9) NULL, [Small] SMALLINT NULL)")
            Exec(cn, "CREATE TABLE [Line] ([LineID] INT NOT NULL, [ProductID] INT NULL, [Cost] MONEY NULL, [Qty] INT NULL)")
            ' Whole amounts, which SQLite keeps as integers.
            Exec(cn, "INSERT INTO [Product] VALUES (1, 3, 2, 4); INSERT INTO [Line] VALUES (1, 1, NULL, 2); INSERT INTO [Line] VALUES (2, 1, 5, 1)")
            ' Expected types: a plain column keeps money, ISNULL takes its first argument's money,
            ' CAST gives decimal, int times money plus 0.5 rises to decimal, the CASE mixes
            ' decimal with int 0 and yields decimal, and COALESCE keeps smallint. Row 1: Cost is
            ' NULL, ISNULL falls back to Value 3, Qty 2 casts to 2.00, 2 * 3 + 0.5 = 6.5, Qty > 1
            ' picks Weight 2, and Small is 4.
            Using r = New SqlCommand("SELECT l.[Cost], ISNULL(l.[Cost], p.[Value]) AS [Cost], CAST(l.[Qty] AS DECIMAL(10,2)) [QtyDec], l.[Qty] * p.[Value] + 0.5 AS [Ext], " &
                                     "CASE WHEN l.[Qty] > 1 THEN p.[Weight] ELSE 0 END, COALESCE(NULL, p.[Small]) FROM [Line] l LEFT JOIN [dbo].[Product] AS p ON p.[ProductID] = l.[ProductID] ORDER BY l.[LineID]", cn).ExecuteReader()
                Assert.Equal({"money", "money", "decimal", "decimal", "decimal", "smallint"}, Enumerable.Range(0, r.FieldCount).Select(Function(i) r.GetDataTypeName(i)))
                Assert.True(r.Read())
                Assert.True(r.IsDBNull(0)) : Assert.Equal(3D, r.GetDecimal(1)) : Assert.Equal(2D, r.GetDecimal(2)) : Assert.Equal(6.5D, r.GetDecimal(3)) : Assert.Equal(2D, r.GetDecimal(4)) : Assert.Equal(4S, r.GetInt16(5))
                ' Row 2 has its own Cost of 5, so ISNULL keeps it instead of the product's 3.
                Assert.True(r.Read())
                Assert.Equal(5D, r.GetDecimal(0)) : Assert.Equal(5D, r.GetDecimal(1))
            End Using
            ' SQL Server sums money as money and both int and smallint as int, MAX keeps money and
            ' COUNT gives int. Both lines join product 1: 3 + 3 = 6, 2 + 1 = 3, 4 + 4 = 8, and MAX
            ' skips the NULL Cost and returns 5.
            Using r = New SqlCommand("SELECT SUM(p.[Value]), SUM([Qty]), SUM(p.[Small]), MAX([Cost]), COUNT(*) FROM [Line] JOIN [Product] p ON p.[ProductID] = [Line].[ProductID]", cn).ExecuteReader()
                Assert.Equal({"money", "int", "int", "money", "int"}, Enumerable.Range(0, r.FieldCount).Select(Function(i) r.GetDataTypeName(i)))
                Assert.True(r.Read())
                Assert.Equal(6D, r.GetDecimal(0)) : Assert.Equal(3, r.GetInt32(1)) : Assert.Equal(8, r.GetInt32(2)) : Assert.Equal(5D, r.GetDecimal(3))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub DecimalsWhoseLowWordHasTheTopBitSetComeBack()
        Using cn = Open()
            ' DECIMAL(19,4) fixes scale 4 for the amounts below.
            Exec(cn, "CREATE TABLE [Payment] ([PaymentID] INT NOT NULL, [Amount] DECIMAL(19,4) NULL)")
            ' A sale and its refund; the sum, 214748.3648 at scale 4, is 0x80000000 in its low 32 bits.
            Exec(cn, "INSERT INTO [Payment] VALUES (1, 300000.0000); INSERT INTO [Payment] VALUES (2, -85251.6352)")
            ' 300000.0000 - 85251.6352 = 214748.3648. SqlClient carries a decimal as a sign flag
            ' plus an unsigned magnitude, so the top bit of its low word must read as magnitude,
            ' not sign.
            Assert.Equal(214748.3648D, Scalar(cn, "SELECT SUM([Amount]) FROM [Payment]"))
            ' The same magnitude, negated, checks that the sign travels separately from that bit.
            Assert.Equal(-214748.3648D, Scalar(cn, "SELECT CAST(-214748.3648 AS DECIMAL(10,4))"))
        End Using
    End Sub

    <Fact>
    Public Sub BulkCopyIntoSourceThenMergeReportsActions()
        Using cn = Open()
            ' AddonID, the primary key, is the column the MERGE below matches on.
            Exec(cn, "CREATE TABLE [Addon] ([AddonID] UNIQUEIDENTIFIER NOT NULL, [Name] NVARCHAR(50) NULL, [Qty] DECIMAL(29,9) NULL, PRIMARY KEY ([AddonID]))")
            Dim keep = Guid.NewGuid(), change = Guid.NewGuid(), drop = Guid.NewGuid(), add = Guid.NewGuid()
            ' Three target rows start as 'old'; add is not inserted here, so it only reaches Addon
            ' through the MERGE.
            For Each g In {keep, change, drop}
                Using cmd As New SqlCommand("INSERT INTO [Addon] ([AddonID], [Name]) VALUES (@ID, 'old')", cn)
                    cmd.Parameters.AddWithValue("@ID", g)
                    cmd.ExecuteNonQuery()
                End Using
            Next
            Using tx = cn.BeginTransaction()
                ' __RecordIndex__ is IDENTITY(0,1) and is not mapped by the bulk copy, so rows are
                ' numbered in the order sent: keep 0, change 1, add 2. The temp table is created
                ' under tx on this same connection.
                Exec(cn, "CREATE TABLE [#Source] ([AddonID] UNIQUEIDENTIFIER, [Name] NVARCHAR(MAX), [Qty] DECIMAL(29,9), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)", tx)
                Dim table As New DataTable()
                table.Columns.Add("AddonID", GetType(Guid)) : table.Columns.Add("Name", GetType(String))
                table.Columns.Add("Qty", GetType(Decimal)) : table.Columns.Add("__MODIFIED__", GetType(Boolean))
                table.Rows.Add(keep, "old", DBNull.Value, False)
                table.Rows.Add(change, "new", 2.125D, True)
                table.Rows.Add(add, "added", 1D, True)
                ' The bulk copy must be given tx because the connection has an open transaction.
                Using bulk As New SqlBulkCopy(cn, SqlBulkCopyOptions.Default, tx)
                    bulk.DestinationTableName = "#Source"
                    ' Mapping by name is needed because the DataTable has four columns while
                    ' #Source has five, with the identity in between; ordinal mapping would shift
                    ' __MODIFIED__ into the wrong column.
                    For Each c As DataColumn In table.Columns : bulk.ColumnMappings.Add(c.ColumnName, c.ColumnName) : Next
                    bulk.WriteToServer(table)
                End Using
                Dim actions As New List(Of String)
                ' keep matches but is unmodified, so no clause fires and it gives no output row;
                ' change matches with the flag set, giving UPDATE with index 1; add is missing
                ' from Addon, giving INSERT with index 2; drop is missing from #Source, giving
                ' DELETE with a NULL index.
                Using cmd As New SqlCommand("DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf &
                        "MERGE INTO [Addon] AS d USING [#Source] AS s ON (((d.[AddonID] IS NOT NULL AND s.[AddonID] IS NOT NULL AND d.[AddonID] = s.[AddonID]) OR (d.[AddonID] IS NULL AND s.[AddonID] IS NULL)))" & vbCrLf &
                        "WHEN NOT MATCHED BY TARGET THEN INSERT ([AddonID], [Name], [Qty]) VALUES (s.[AddonID], s.[Name], s.[Qty])" & vbCrLf &
                        "WHEN NOT MATCHED BY SOURCE THEN DELETE" & vbCrLf &
                        "WHEN MATCHED AND [__MODIFIED__] = 1 THEN UPDATE SET d.[Name] = s.[Name], d.[Qty] = s.[Qty]" & vbCrLf &
                        "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf & "SELECT * FROM @Output", cn, tx)
                    Using r = cmd.ExecuteReader()
                        ' A NULL source index, as for the deleted row, is written as "-".
                        While r.Read() : actions.Add(r.GetString(0) & ":" & If(r.IsDBNull(1), "-", r.GetInt64(1).ToString())) : End While
                    End Using
                End Using
                ' Sorted because MERGE output rows come in no fixed order.
                actions.Sort()
                Assert.Equal({"DELETE:-", "INSERT:2", "UPDATE:1"}, actions.ToArray())
                ' The unmodified keep row, left alone by the MERGE, is deleted here, so Addon ends
                ' with only the changed and added rows.
                Exec(cn, "DELETE d FROM [Addon] d INNER JOIN [#Source] s ON d.[AddonID] = s.[AddonID] WHERE s.[__MODIFIED__] = 0", tx)
                ' The temp table is dropped inside the transaction, before the commit.
                Exec(cn, "DROP TABLE [#Source]", tx)
                tx.Commit()
            End Using
            ' Ordering by name puts "added" before "new"; keep and drop are gone.
            Using r = New SqlCommand("SELECT [Name], [Qty] FROM [Addon] ORDER BY [Name]", cn).ExecuteReader()
                Assert.True(r.Read()) : Assert.Equal("added", r(0)) : Assert.Equal(1D, CDec(r(1)))
                Assert.True(r.Read()) : Assert.Equal("new", r(0)) : Assert.Equal(2.125D, CDec(r(1)))
                Assert.False(r.Read())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ErrorsComeBackAsSqlExceptionAndTheConnectionLives()
        Using cn = Open()
            ' 208 is SQL Server's error number for an invalid object name, and it must arrive as a
            ' SqlException carrying that number.
            Dim ex = Assert.Throws(Of SqlException)(Function() Scalar(cn, "SELECT * FROM [NoSuchTable]"))
            Assert.Equal(208, ex.Number)
            Exec(cn, "CREATE TABLE [K] ([ID] INT NOT NULL PRIMARY KEY)")
            Exec(cn, "INSERT INTO [K] ([ID]) VALUES (1)")
            ' 2627 is the number for a violated primary key or unique constraint.
            Assert.Equal(2627, Assert.Throws(Of SqlException)(Function() Exec(cn, "INSERT INTO [K] ([ID]) VALUES (1)")).Number)
            ' The same connection still runs queries, and the failed insert added nothing.
            Assert.Equal(1, Scalar(cn, "SELECT COUNT(*) FROM [K]"))
        End Using
    End Sub

    <Fact>
    Public Sub OutputInsertedTopAndDateFunctions()
        Using cn = Open()
            ' IDENTITY(5,5) gives 5 to the first row and 10 to the second; At defaults to the
            ' current UTC time.
            Exec(cn, "CREATE TABLE [Log] ([LogID] BIGINT IDENTITY(5,5) NOT NULL, [At] DATETIME NOT NULL DEFAULT (GETUTCDATE()), [Msg] NVARCHAR(100) NULL, [Ver] ROWVERSION)")
            ' OUTPUT ... INTO a table variable, followed by a SELECT, is how the generated values
            ' reach the reader.
            Using cmd As New SqlCommand("DECLARE @Output TABLE([LogID] BIGINT, [Ver] VARBINARY(8));" & vbCrLf &
                                        "INSERT INTO [Log] ([Msg]) OUTPUT INSERTED.[LogID], INSERTED.[Ver] INTO @Output VALUES (@Msg);" & vbCrLf & "SELECT * FROM @Output", cn)
                cmd.Parameters.AddWithValue("@Msg", "one")
                Using r = cmd.ExecuteReader()
                    Assert.True(r.Read()) : Assert.Equal(5L, r(0)) : Assert.Equal(8, DirectCast(r(1), Byte()).Length)
                End Using
            End Using
            ' OUTPUT without INTO returns the inserted value as a result set, so ExecuteScalar
            ' gets the BIGINT as Long 10.
            Dim id = New SqlCommand("INSERT INTO [Log] ([Msg]) OUTPUT INSERTED.[LogID] VALUES ('two')", cn).ExecuteScalar()
            Assert.Equal(10L, id)
            ' SCOPE_IDENTITY is numeric(38,0) like @@IDENTITY, hence Decimal 10.
            Assert.Equal(10D, Scalar(cn, "SELECT SCOPE_IDENTITY()"))
            ' The At defaults and this comparison both use GETUTCDATE, so the just-inserted rows
            ' fall inside the last minute and the highest LogID, "two", comes first.
            Assert.Equal("two", Scalar(cn, "SELECT TOP (1) [Msg] FROM [Log] WHERE [At] > DATEADD(minute, -1, GETUTCDATE()) ORDER BY [LogID] DESC"))
            ' No row is older than a minute, so nothing is deleted.
            Assert.Equal(0, Exec(cn, "DELETE FROM [Log] WHERE [At] < DATEADD(minute, -1, GETUTCDATE())"))
        End Using
    End Sub

    <Fact>
    Public Sub CatalogReadsFollowTheDdl()
        Using cn = Open()
            Exec(cn, "CREATE TABLE [Parent] ([PID] INT NOT NULL IDENTITY(1,1), PRIMARY KEY CLUSTERED ([PID] ASC));")
            ' Created under a temporary name and given one row, so the later rename and ALTERs act
            ' on a table that holds data.
            Exec(cn, "CREATE TABLE [tmp1] ([CID] INT NOT NULL, [PID] INT NULL, [Name] NVARCHAR(50) NULL);")
            Exec(cn, "INSERT INTO [tmp1] ([CID], [Name]) VALUES (1, 'a')")
            ' After the rename the catalog views must list Child and no longer tmp1.
            Exec(cn, "EXECUTE sp_rename N'tmp1', N'Child', 'OBJECT';")
            Exec(cn, "ALTER TABLE [Child] ADD PRIMARY KEY ([CID] ASC);")
            ' Adding a NOT NULL column to a table that holds a row needs the default to fill it,
            ' which is why Flag reads False below.
            Exec(cn, "ALTER TABLE [Child] ADD [Flag] [BIT] NOT NULL DEFAULT ((0));")
            ' Making Name NOT NULL succeeds because the one row holds 'a'.
            Exec(cn, "ALTER TABLE [Child] ALTER COLUMN [Name] [NVARCHAR](80) NOT NULL;")
            Exec(cn, "CREATE NONCLUSTERED INDEX [IX_Name] ON [Child] ([Name] ASC) ON [PRIMARY];")
            ' ON DELETE CASCADE is what sys.foreign_keys reports as delete_referential_action 1.
            Exec(cn, "ALTER TABLE [Child] ADD CONSTRAINT [FK_Child_Parent] FOREIGN KEY ([PID]) REFERENCES [Parent] ([PID]) ON UPDATE NO ACTION ON DELETE CASCADE;")
            Assert.Equal(False, Scalar(cn, "SELECT [Flag] FROM [Child]"))
            Dim names As New List(Of String)
            ' xtype 'U' limits the list to user tables.
            Using r = New SqlCommand("SELECT [name] FROM [sysobjects] WHERE [xtype]='U' ORDER BY [name]", cn).ExecuteReader()
                While r.Read() : names.Add(r.GetString(0)) : End While
            End Using
            Assert.Equal({"Child", "Parent"}, names.ToArray())
            ' Both tables have a primary key; ordering by table name puts Child and its CID first.
            Using r = New SqlCommand("SELECT tc.[TABLE_NAME], tc.[CONSTRAINT_NAME], ccu.[COLUMN_NAME] FROM information_schema.table_constraints tc " &
                                     "INNER JOIN information_schema.constraint_column_usage ccu ON ccu.[CONSTRAINT_NAME] = tc.[CONSTRAINT_NAME] AND ccu.[TABLE_NAME] = tc.[TABLE_NAME] AND ccu.[TABLE_SCHEMA] = tc.[TABLE_SCHEMA] " &
                                     "WHERE tc.[CONSTRAINT_TYPE] = 'PRIMARY KEY' AND tc.[TABLE_SCHEMA] = 'dbo' ORDER BY tc.[TABLE_NAME]", cn).ExecuteReader()
                Assert.True(r.Read()) : Assert.Equal("Child", r(0)) : Assert.Equal("CID", r(2))
            End Using
            ' Index type 2 is nonclustered and primary keys are excluded, so only IX_Name
            ' qualifies, and it is not unique.
            Using r = New SqlCommand("SELECT t.[name], i.[name], i.is_unique, c.[name] FROM sys.objects t INNER JOIN sys.indexes i ON i.[object_id] = t.[object_id] " &
                                     "INNER JOIN sys.index_columns ic ON ic.[object_id] = i.[object_id] AND ic.[index_id] = i.[index_id] INNER JOIN sys.columns c ON ic.[column_id] = c.[column_id] AND ic.[object_id] = c.[object_id] " &
                                     "WHERE t.[is_ms_shipped] <> 1 AND i.[index_id] > 0 AND i.[is_primary_key] = 0 AND t.[type] = 'U' AND i.[type] = 2", cn).ExecuteReader()
                Assert.True(r.Read()) : Assert.Equal("IX_Name", r(1)) : Assert.Equal(False, r(2)) : Assert.Equal("Name", r(3))
            End Using
            Using r = New SqlCommand("SELECT OBJECT_NAME(fk.parent_object_id), fk.[name], OBJECT_NAME(fk.[referenced_object_id]), fk.[delete_referential_action], " &
                                     "COL_NAME(fkc.[parent_object_id], fkc.[parent_column_id]) FROM [sys].[foreign_keys] fk LEFT JOIN [sys].[foreign_key_columns] fkc ON fkc.[constraint_object_id] = fk.[object_id] " &
                                     "WHERE fk.[type] = 'F' AND fk.[is_disabled] = 0 ORDER BY fk.[object_id]", cn).ExecuteReader()
                Assert.True(r.Read())
                Assert.Equal("Child", r(0)) : Assert.Equal("FK_Child_Parent", r(1)) : Assert.Equal("Parent", r(2)) : Assert.Equal(CByte(1), r(3)) : Assert.Equal("PID", r(4))
            End Using
            ' max_length is in bytes, so NVARCHAR(80) at two bytes a character reports 160. A
            ' column without a default joins DBNull, which renders as empty text and leaves the
            ' trailing "|"; Flag's default keeps its parenthesised text.
            Using r = New SqlCommand("SELECT c.[name], t.[name], c.[max_length], c.[is_nullable], c.[is_identity], d.[definition] FROM sys.columns c INNER JOIN sys.types t ON t.[user_type_id] = c.[user_type_id] " &
                                     "LEFT JOIN sys.default_constraints d ON d.[object_id] = c.[default_object_id] WHERE c.[object_id] = OBJECT_ID('Child') ORDER BY c.[column_id]", cn).ExecuteReader()
                Dim cols As New List(Of String)
                While r.Read() : cols.Add(String.Join("|", New Object() {r(0), r(1), r(2), r(3), r(4), r(5)})) : End While
                Assert.Equal({"CID|int|4|False|False|", "PID|int|4|True|False|", "Name|nvarchar|160|False|False|", "Flag|bit|1|False|False|((0))"}, cols.ToArray())
            End Using
            ' Exactly the two user tables appear in the dbo schema.
            Assert.Equal(2, Scalar(cn, "SELECT COUNT(*) FROM [INFORMATION_SCHEMA].[TABLES] WHERE [TABLE_SCHEMA] = 'dbo'"))
        End Using
    End Sub
    <Fact>
    Public Sub UpgradeTableCopyKeepsRowsAndIdentityAcrossRename()
        ' A GUID string with hyphens, usable as a table name only because every use wraps it in
        ' brackets.
        Dim tmp = Guid.NewGuid().ToString()
        ' All steps run in one transaction, so each Exec passes tx.
        Using cn = Open(), tx = cn.BeginTransaction()
            Exec(cn, "CREATE TABLE [P] ([Code] [VARCHAR](20) NOT NULL, [ID] [INT] NOT NULL IDENTITY(1,1), PRIMARY KEY CLUSTERED ([Code] ASC));", tx)
            Exec(cn, "INSERT INTO [P] ([Code]) VALUES ('A'); INSERT INTO [P] ([Code]) VALUES ('B')", tx)
            ' The replacement table widens Code and adds a NOT NULL Price with default 0, which
            ' the copy can leave out.
            Exec(cn, "CREATE TABLE [" & tmp & "] ([Code] [VARCHAR](30) NOT NULL, [ID] [INT] NOT NULL IDENTITY(1,1), [Price] [MONEY] NOT NULL DEFAULT ((0)));", tx)
            ' IDENTITY_INSERT ON lets the copy keep the old ID values 1 and 2 instead of drawing
            ' new ones.
            Exec(cn, "SET IDENTITY_INSERT [" & tmp & "] ON;", tx)
            ' The table hints must be accepted as part of the INSERT ... SELECT.
            Exec(cn, "INSERT INTO [" & tmp & "] ([Code], [ID])" & vbNewLine & "SELECT [Code], [ID] FROM [P]" & vbNewLine & "WITH (HOLDLOCK TABLOCKX);", tx)
            Exec(cn, "SET IDENTITY_INSERT [" & tmp & "] OFF;", tx)
            Exec(cn, "DROP TABLE [P];", tx)
            Exec(cn, "EXECUTE sp_rename N'" & tmp & "', N'P', 'OBJECT';", tx)
            ' The copy table was created without a key, so the primary key on Code is added after
            ' the rename.
            Exec(cn, "ALTER TABLE [P] ADD PRIMARY KEY ([Code] ASC);", tx)
            ' C must continue from the highest copied ID, 2, and take 3, with Price filled by its
            ' default.
            Exec(cn, "INSERT INTO [P] ([Code]) VALUES ('C')", tx)
            tx.Commit()
        End Using
        ' A fresh connection after the commit reads what was persisted.
        Using cn = Open()
            Assert.Equal(3, Scalar(cn, "SELECT [ID] FROM [P] WHERE [Code] = 'C'"))
            Assert.Equal(0D, CDec(Scalar(cn, "SELECT [Price] FROM [P] WHERE [Code] = 'C'")))
            ' Only the renamed P remains; the old P and the temporary name are gone.
            Assert.Equal(1, Scalar(cn, "SELECT COUNT(*) FROM sysobjects WHERE [xtype] = 'U'"))
        End Using
    End Sub
End Class
