Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.Linq
Imports Valtatia.DatabaseUpgrade

''' <summary>
''' GalneVan's schema files upgrading a database on the SQL Server stand-in, the way frmDatabaseUpgrade does it:
''' the live schema read inside one transaction, the scripts generated to the file's schema with the form's
''' options, each script run on that transaction, then committed.
''' </summary>
Public Class LiveUpgradeTests
    ''' <summary>
    ''' Shared, so it is computed once for the class. The Guid keeps each run's server data in its
    ''' own temporary folder.
    ''' </summary>
    Private Shared ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "upgrade-tests-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Starts the server on a free port, because 0 is passed, with its data in DataDir. The port it
    ''' returns goes into every connection string.
    ''' </summary>
    Private Shared ReadOnly Port As Integer = SqlServer.Program.Start(0, DataDir, New String() {}, 1434)
    ''' <summary>
    ''' Instance field, so each test gets a new catalog name. Tests therefore never see each other's
    ''' tables.
    ''' </summary>
    Private ReadOnly m_strConnection As String = "Data Source=127.0.0.1," & Port & ";Initial Catalog=U" & Guid.NewGuid().ToString("N") & ";User ID=sa;Password=pw"

    ' frmDatabaseUpgrade.PerformUpgrade's options.
    Private Shared ReadOnly FormOptions As New UpgradeOptions With {.TablesAddNew = True, .ColumnsAddNew = True, .ColumnsAlterDataType = True, .ColumnsSetDefaultValue = True, .ColumnsSetNullable = True, .ColumnsSetIdentity = True, .PrimaryKeysAddNew = True, .PrimaryKeysRemoveOld = True, .ForeignKeysAddNew = False, .ForeignKeysAdjustExisting = False, .ForeignKeysRemoveOld = False, .IndexesAddNew = True, .IndexesAdjustExisting = True, .IndexesRemoveOld = False}

    Private Shared Function SchemaXml(strFile As String) As XDocument
        ' Schema files are read from the folder of the test assembly, so they must be copied next
        ' to it.
        Return XDocument.Load(Path.Combine(Path.GetDirectoryName(GetType(LiveUpgradeTests).Assembly.Location), strFile))
    End Function

    ''' <summary>
    ''' Returns an open connection; every caller disposes it through Using.
    ''' </summary>
    Private Function Open() As SqlConnection
        Dim scConnection As New SqlConnection(m_strConnection)
        scConnection.Open()
        Return scConnection
    End Function

    ''' <summary>Runs the upgrade to dTarget as the form does and returns its change log.</summary>
    Private Function Upgrade(dTarget As Database) As List(Of String)
        Dim lstChangeLog As New List(Of String)
        ' Using disposes the transaction before the connection. If any script throws, the
        ' transaction is disposed without Commit and the database is left as it was.
        Using scConnection = Open(), stTransaction = scConnection.BeginTransaction()
            ' The live schema is read on the same transaction the scripts will run on, so the
            ' comparison sees exactly the state they change.
            Dim dDatabase = Schema.GetDatabaseSchema(scConnection, stTransaction)
            ' lstChangeLog is passed in and filled while the scripts are generated. The tests read
            ' its entries afterwards.
            For Each strScript In Schema.GenerateUpgradeScripts(dDatabase, dTarget, lstChangeLog, FormOptions)
                ' Each script gets up to 300 seconds.
                Using cmdUpgrade As New SqlCommand(strScript, scConnection, stTransaction) With {.CommandTimeout = 300}
                    cmdUpgrade.ExecuteNonQuery()
                End Using
            Next
            stTransaction.Commit()
        End Using
        Return lstChangeLog
    End Function

    ''' <summary>The scripts that would still run after an upgrade, read back from the database.</summary>
    Private Function Remaining(dTarget As Database) As List(Of String)
        Using scConnection = Open()
            ' Reads the schema outside any transaction after the upgrade has committed. An empty
            ' list means the database already matches dTarget under the same options.
            Return Schema.GenerateUpgradeScripts(Schema.GetDatabaseSchema(scConnection, Nothing), dTarget, New List(Of String), FormOptions)
        End Using
    End Function

    ''' <summary>
    ''' ExecuteScalar returns the first column of the first row, or Nothing when there are no rows.
    ''' </summary>
    Private Function Exec(strSql As String) As Object
        Using scConnection = Open(), cmd As New SqlCommand(strSql, scConnection)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    <Theory>
    <InlineData("PCSDatabase.xml")>
    <InlineData("SMSDatabase.xml")>
    Public Sub EmptyDatabaseIsUpgradedToTheWholeSchema(strFile As String)
        Dim dTarget = Schema.LoadSchemaFromString(SchemaXml(strFile).ToString())
        ' On an empty database the change log has one entry per target table, so the counts must
        ' match.
        Assert.Equal(dTarget.Tables.Count, Upgrade(dTarget).Count)
        Assert.Empty(Remaining(dTarget))
    End Sub

    <Theory>
    <InlineData("PCSDatabase.xml")>
    <InlineData("SMSDatabase.xml")>
    Public Sub DatabaseAVersionBehindIsUpgradedAndKeepsItsRows(strFile As String)
        ' The older schema: [Config]'s value narrower, and where the file has them, Customer without a
        ' column and no [PosTares] table.
        Dim xdOld = SchemaXml(strFile)
        ' Finds a column element by table and column name. SingleOrDefault yields Nothing when the
        ' file lacks it and throws if the column appears twice.
        Dim fnColumn = Function(strTable As String, strColumn As String) xdOld.Descendants("Table").Where(Function(t) t.@name = strTable).Elements("Columns").Elements("Column").SingleOrDefault(Function(c) c.@name = strColumn)
        ' Set before the first upgrade, so the second upgrade has to change the column's type back
        ' to the file's.
        fnColumn("Config", "fldConfigValue").SetAttributeValue("param1", "20")
        ' The ?. skips files that have no such column.
        fnColumn("Customer", "CustomerAccountingCode")?.Remove()
        xdOld.Descendants("Table").SingleOrDefault(Function(t) t.@name = "PosTares")?.Remove()
        ' The first upgrade builds the older schema from an empty catalog.
        Upgrade(Schema.LoadSchemaFromString(xdOld.ToString()))
        Exec("INSERT INTO [Config] ([fldConfigKey], [fldConfigValue]) VALUES ('POSDatabaseVersion', '2023.7.1001.0')")
        ' Only files with fldCustomerID get a Customer row and the checks on Customer and PosTares
        ' below.
        Dim blnPcs = fnColumn("Customer", "fldCustomerID") IsNot Nothing
        If blnPcs Then Exec("INSERT INTO [Customer] ([fldCustomerCode], [fldCustomerName]) VALUES ('C1', 'First')")

        Dim dTarget = Schema.LoadSchemaFromString(SchemaXml(strFile).ToString())
        ' The second upgrade to the full file must widen the value, add the column and add the
        ' table in place.
        Dim lstChangeLog = Upgrade(dTarget)
        Assert.Empty(Remaining(dTarget))

        ' The row written into the narrower column survives the change of type unchanged.
        Assert.Equal("2023.7.1001.0", Exec("SELECT [fldConfigValue] FROM [Config] WHERE [fldConfigKey] = 'POSDatabaseVersion'"))
        If blnPcs Then
            ' Change log entries read as upper-case TABLE for a new table and TABLE.COLUMN for a
            ' new column.
            Assert.Contains("POSTARES", lstChangeLog)
            Assert.Contains("CUSTOMER.CUSTOMERACCOUNTINGCODE", lstChangeLog)
            ' The existing customer keeps identity 1, and the added column is NULL for it.
            Assert.Equal("First", Exec("SELECT [fldCustomerName] FROM [Customer] WHERE [fldCustomerID] = 1 AND [CustomerAccountingCode] IS NULL"))
            Assert.Equal(0, Exec("SELECT COUNT(*) FROM [PosTares]"))
        End If
    End Sub

    ' This project does not reference GalneVan, so its data layer's statements are copied here as they stand.
    ' DbPcsPosTare.CreateMergeSourceTempTable and CreateBulkMerge (insert, update, no delete):
    Private Const PosTareSource As String = "CREATE TABLE [#Source] ([PosTareID] UNIQUEIDENTIFIER, [PosTareName] NVARCHAR(MAX), [PosTareValue] DECIMAL(29, 9), [PosTareActive] BIT, [PosTareSortOrder] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
    Private Const PosTareMerge As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf &
        "MERGE INTO [PosTares] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (d.[PosTareID] = s.[PosTareID])" & vbCrLf &
        "WHEN NOT MATCHED BY TARGET" & vbCrLf & "    THEN INSERT ([PosTareID], [PosTareName], [PosTareValue], [PosTareActive], [PosTareSortOrder])" & vbCrLf & "    VALUES (s.[PosTareID], s.[PosTareName], s.[PosTareValue], s.[PosTareActive], s.[PosTareSortOrder])" & vbCrLf &
        "WHEN MATCHED AND [__MODIFIED__] = 1" & vbCrLf & "    THEN UPDATE SET d.[PosTareName] = s.[PosTareName], d.[PosTareValue] = s.[PosTareValue], d.[PosTareActive] = s.[PosTareActive], d.[PosTareSortOrder] = s.[PosTareSortOrder]" & vbCrLf &
        "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf & "SELECT * FROM @Output"

    ''' <summary>DbPcsPosTare.BulkMerge: #Source, SqlBulkCopy mapped by name, the merge, the drop; returns the actions.</summary>
    Private Shared Function MergeTares(scConnection As SqlConnection, stTransaction As SqlTransaction, dtRows As DataTable) As String()
        ' Creates #Source, bulk-copies the rows into it, merges, then drops it. It returns each
        ' action as lower-case text followed by its record index, such as "insert0".
        Dim lstActions As New List(Of String)
        ' The temporary table belongs to this connection and is created inside the caller's
        ' transaction.
        Using cmd As New SqlCommand(PosTareSource, scConnection, stTransaction)
            cmd.ExecuteNonQuery()
        End Using
        Using bc As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
            bc.DestinationTableName = "#Source"
            ' Mapping by name leaves __RecordIndex__ unmapped. Its IDENTITY(0, 1) then numbers the
            ' rows 0, 1, ... in the order they are written, and the merge outputs those numbers.
            For Each oColumn As DataColumn In dtRows.Columns
                bc.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
            Next
            bc.WriteToServer(dtRows)
        End Using
        Using cmd As New SqlCommand(PosTareMerge, scConnection, stTransaction), drChanges = cmd.ExecuteReader()
            ' "INSERT" and record index 0 become "insert0".
            While drChanges.Read() : lstActions.Add(CStr(drChanges(0)).ToLower() & drChanges(1).ToString()) : End While
        End Using
        ' Dropped so that a later call on the same connection can create #Source again.
        Using cmd As New SqlCommand("DROP TABLE [#Source]", scConnection, stTransaction)
            cmd.ExecuteNonQuery()
        End Using
        ' Sorted so the order in which MERGE outputs its rows doesn't affect the comparison.
        lstActions.Sort()
        Return lstActions.ToArray()
    End Function

    <Fact>
    Public Sub UpgradedDatabaseServesTheDataLayersStatements()
        Upgrade(Schema.LoadSchemaFromString(SchemaXml("PCSDatabase.xml").ToString()))
        Using scConnection = Open()
            ' DbPcsPosTare.CreateBulkMergeTable's columns.
            Dim dtTares As New DataTable("PosTares")
            dtTares.Columns.Add("PosTareID", GetType(Guid)) : dtTares.Columns.Add("PosTareName", GetType(String))
            dtTares.Columns.Add("PosTareValue", GetType(Decimal)) : dtTares.Columns.Add("PosTareActive", GetType(Boolean))
            dtTares.Columns.Add("PosTareSortOrder", GetType(Integer)) : dtTares.Columns.Add("__MODIFIED__", GetType(Boolean))
            Dim gTray = Guid.NewGuid(), gBox = Guid.NewGuid()
            ' DBNull leaves the sort order NULL, which the select below checks.
            dtTares.Rows.Add(gTray, "Tray", 0.125D, True, DBNull.Value, True)
            dtTares.Rows.Add(gBox, "Box", 1.5D, False, 2, True)
            Using stTransaction = scConnection.BeginTransaction()
                ' Both rows are new, so both are inserted, at record indexes 0 and 1.
                Assert.Equal({"insert0", "insert1"}, MergeTares(scConnection, stTransaction, dtTares))
                stTransaction.Commit()
            End Using
            ' Row 0 now matches but is flagged unmodified, so it is skipped. Row 1 is flagged
            ' modified and gets the new value, which gives only "update1".
            dtTares.Rows(0)("__MODIFIED__") = False
            dtTares.Rows(1)("PosTareValue") = 1.75D
            Using stTransaction = scConnection.BeginTransaction()
                Assert.Equal({"update1"}, MergeTares(scConnection, stTransaction, dtTares))
                stTransaction.Commit()
            End Using
            ' DbPcsPosTare.LoadAllActiveSorted's select.
            Using cmd As New SqlCommand("SELECT [PosTareID], [PosTareName], [PosTareValue], [PosTareActive], [PosTareSortOrder]" & vbCrLf & "FROM [PosTares]" & vbCrLf & "WHERE ([PosTareActive] = 1)" & vbCrLf & "ORDER BY [PosTareSortOrder] ASC, [PosTareValue] ASC", scConnection),
                  drReader = cmd.ExecuteReader()
                Assert.True(drReader.Read())
                ' Only Tray is active; Box is filtered out by the WHERE clause.
                Assert.Equal(gTray, drReader.GetGuid(0)) : Assert.Equal(0.125D, drReader.GetDecimal(2)) : Assert.True(drReader.IsDBNull(4))
                Assert.False(drReader.Read())
            End Using
            ' The update reached Box although it is inactive.
            Assert.Equal(1.75D, CDec(New SqlCommand("SELECT [PosTareValue] FROM [PosTares] WHERE [PosTareName] = 'Box'", scConnection).ExecuteScalar()))

            ' clsDbCustomer.Insert's shape: the insert, then SELECT @@Identity on the same connection.
            For Each strCode In {"A", "B"}
                Using cmd As New SqlCommand("INSERT INTO [Customer] ([fldCustomerCode], [fldCustomerName], [CustomerAccountingCode]) VALUES (@fldCustomerCode, @fldCustomerName, @CustomerAccountingCode)", scConnection)
                    cmd.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strCode
                    cmd.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = "Name " & strCode
                    cmd.Parameters.Add("@CustomerAccountingCode", SqlDbType.NVarChar).Value = "ACC-" & strCode
                    cmd.ExecuteNonQuery()
                End Using
            Next
            ' @@Identity on the same connection returns the last identity made on it, which is
            ' B's. That is 2 because the catalog is new and B is its second customer.
            Dim lngCustomerID = CLng(New SqlCommand("SELECT @@Identity", scConnection).ExecuteScalar())
            Assert.Equal(2L, lngCustomerID)
            Using cmd As New SqlCommand("SELECT [fldCustomerCode], [CustomerAccountingCode] FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID", scConnection)
                cmd.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngCustomerID
                Using drReader = cmd.ExecuteReader()
                    ' The row found by that identity is B's, with its accounting code.
                    Assert.True(drReader.Read()) : Assert.Equal("B", drReader(0)) : Assert.Equal("ACC-B", drReader(1))
                End Using
            End Using
        End Using
    End Sub
End Class
