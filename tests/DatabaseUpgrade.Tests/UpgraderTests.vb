Imports Valtatia.DatabaseUpgrade

''' <summary>
''' Scripts generated from one schema to another, without a database.
''' </summary>
Public Class UpgraderTests
    Private Shared Function Load(strXml As String) As Database
        Return Schema.LoadSchemaFromString(strXml)
    End Function

    ''' <summary>
    ''' Fills in a new log list and default UpgradeOptions when the caller passes Nothing; tests
    ''' that inspect the log pass their own list.
    ''' </summary>
    Private Shared Function Scripts(dFrom As Database, dTo As Database, Optional uoOptions As UpgradeOptions = Nothing, Optional lstLog As List(Of String) = Nothing) As List(Of String)
        Return Schema.GenerateUpgradeScripts(dFrom, dTo, If(lstLog, New List(Of String)), If(uoOptions, New UpgradeOptions()))
    End Function

    ' An older Sales: no SaleNotes, CustomerID as smallint, no index and no foreign key.
    Private Shared ReadOnly OldSalesXml As String = SchemaTests.SalesXml.
        Replace("<Column name=""SaleNotes"" type=""nvarchar"" param1=""-1"" nullable=""1"" />", "").
        Replace("<Column name=""CustomerID"" type=""int"" nullable=""1"" />", "<Column name=""CustomerID"" type=""smallint"" nullable=""1"" />").
        Replace("<Indexes><Index Name=""IX_Sales_Customer"" Unique=""0""><Columns><Column>CustomerID</Column></Columns></Index></Indexes>", "").
        Replace("<ForeignKey name=""FK_Sales_Customer"" referenced=""Customer"" delete=""setnull"" update=""Cascade"">
        <Reference child=""CustomerID"" referenced=""CustomerID"" />
      </ForeignKey>", "")

    <Fact>
    Public Sub EmptyDatabaseGetsEveryTableIndexAndKey()
        Dim lstLog As New List(Of String)
        ' Starts from an empty Database, so every table, index and key in SalesXml has to be
        ' created.
        Dim lstScripts = Scripts(New Database(), Load(SchemaTests.SalesXml), Nothing, lstLog)

        ' Each table's CREATE is followed by its own indexes in file order. The foreign key comes
        ' after all tables, so Customer exists before Sales references it. Identity renders as
        ' IDENTITY(1,1), param1 -1 as MAX, decimal 29 and 9 as (29,9), and type names are
        ' upper-cased.
        Assert.Equal({
            "CREATE TABLE [Sales] ([SaleID] [BIGINT] NOT NULL IDENTITY(1,1), [SaleNotes] [NVARCHAR](MAX) NULL, [SaleTotal] [DECIMAL](29,9) NOT NULL DEFAULT (0), [CustomerID] [INT] NULL, PRIMARY KEY CLUSTERED ([SaleID] ASC));",
            "CREATE NONCLUSTERED INDEX [IX_Sales_Customer] ON [Sales] ([CustomerID] ASC) ON [PRIMARY];",
            "CREATE TABLE [Customer] ([CustomerID] [INT] NOT NULL IDENTITY(1,1), PRIMARY KEY CLUSTERED ([CustomerID] ASC));",
            "ALTER TABLE [Sales] ADD CONSTRAINT [FK_Sales_Customer] FOREIGN KEY ([CustomerID]) REFERENCES [Customer] ([CustomerID]) ON UPDATE CASCADE ON DELETE SET NULL;"
        }, lstScripts)
        ' The log gets one upper-cased entry for each table created.
        Assert.Equal({"SALES", "CUSTOMER"}, lstLog)
    End Sub

    <Fact>
    Public Sub OlderDatabaseGetsNewColumnWiderTypeIndexAndKey()
        Dim lstLog As New List(Of String)
        Dim lstScripts = Scripts(Load(OldSalesXml), Load(SchemaTests.SalesXml), Nothing, lstLog)

        ' The missing column is added, smallint is widened to int with ALTER COLUMN, and the new
        ' index and foreign key follow in that order.
        Assert.Equal({
            "ALTER TABLE [Sales] ADD [SaleNotes] [NVARCHAR](MAX) NULL;",
            "ALTER TABLE [Sales] ALTER COLUMN [CustomerID] [INT] NULL;",
            "CREATE NONCLUSTERED INDEX [IX_Sales_Customer] ON [Sales] ([CustomerID] ASC) ON [PRIMARY];",
            "ALTER TABLE [Sales] ADD CONSTRAINT [FK_Sales_Customer] FOREIGN KEY ([CustomerID]) REFERENCES [Customer] ([CustomerID]) ON UPDATE CASCADE ON DELETE SET NULL;"
        }, lstScripts)
        ' Only the added column is logged, as TABLE.COLUMN in upper case; the widened CustomerID
        ' leaves no log entry.
        Assert.Equal({"SALES.SALENOTES"}, lstLog)
        ' Upgraded once, the schema asks for nothing more.
        Assert.Empty(Scripts(Load(SchemaTests.SalesXml), Load(SchemaTests.SalesXml)))
    End Sub

    <Fact>
    Public Sub NarrowerRequiredTypeKeepsTheWiderLocalOne()
        Dim dRequired = Load(OldSalesXml)
        ' Reversed direction: the local side already has int and nvarchar while the required side
        ' is narrower, so no column may be altered down to smallint.
        Dim lstScripts = Scripts(Load(SchemaTests.SalesXml), dRequired)
        Assert.DoesNotContain(lstScripts, Function(s) s.Contains("ALTER COLUMN"))
        ' A local decimal(29,9) kept over a required money keeps its precision and scale.
        dRequired = Load(SchemaTests.SalesXml.Replace("type=""decimal"" param1=""29"" param2=""9""", "type=""money"""))
        ' A local decimal(29,9) facing a required money is also left alone, which keeps its
        ' precision and scale.
        Assert.DoesNotContain(Scripts(Load(SchemaTests.SalesXml), dRequired), Function(s) s.Contains("ALTER COLUMN"))
    End Sub

    <Fact>
    Public Sub ObsoleteIndexAndKeyAreDroppedOnlyWithRemoveOld()
        Dim dOld = Load(SchemaTests.SalesXml)
        ' The target matches the current Sales except that it has no index and no foreign key, so
        ' only those two parts differ.
        Dim dNew = Load(OldSalesXml.Replace("<Column name=""CustomerID"" type=""smallint""", "<Column name=""CustomerID"" type=""int"""))

        Dim uoKeep As New UpgradeOptions With {.IndexesRemoveOld = False, .ForeignKeysRemoveOld = False}
        ' With both RemoveOld options off, obsolete indexes and keys are left in place and nothing
        ' is generated.
        Assert.Empty(Scripts(dOld, dNew, uoKeep))

        Dim uoRemove As New UpgradeOptions With {.IndexesRemoveOld = True, .ForeignKeysRemoveOld = True}
        ' With both options on, exactly two drops come out, the index first and then the
        ' foreign-key constraint.
        Assert.Equal({
            "DROP INDEX [IX_Sales_Customer] ON [Sales];",
            "ALTER TABLE [Sales] DROP CONSTRAINT [FK_Sales_Customer];"
        }, Scripts(Load(SchemaTests.SalesXml), dNew, uoRemove))
    End Sub

    <Fact>
    Public Sub IdentityChangeRebuildsTheTableAndKeepsItsKeys()
        ' Customer loses its identity; Sales' key points at it and must come back afterwards.
        Dim dNew = Load(SchemaTests.SalesXml.Replace("<Column name=""CustomerID"" type=""int"" nullable=""0"" identity=""1"" />", "<Column name=""customerid"" type=""int"" nullable=""0"" identity=""0"" />"))
        ' Customer's identity is turned off and its column renamed only in case, which forces a
        ' rebuild of Customer.
        Dim lstScripts = Scripts(Load(SchemaTests.SalesXml), dNew)
        ' Sales' foreign key points at Customer, so it must be dropped before anything touches
        ' Customer.
        Assert.Equal("ALTER TABLE [Sales] DROP CONSTRAINT [FK_Sales_Customer];", lstScripts.First())
        ' Rows are copied from the old Customer into a new table with INSERT ... SELECT, naming
        ' the column as the required schema spells it.
        Assert.Contains(lstScripts, Function(s) s.StartsWith("INSERT INTO [") AndAlso s.Contains("] ([customerid])" & vbNewLine & "SELECT [customerid] FROM [Customer]"))
        Assert.Contains("DROP TABLE [Customer];", lstScripts)
        ' Each foreign key of Sales is added back exactly once after the rebuild.
        Assert.Equal(dNew.GetTable("Sales").ForeignKeys.Count, lstScripts.Where(Function(s) s.Contains("ADD CONSTRAINT [FK_Sales_Customer]")).Count())

        ' Sales' own key goes when Sales is rebuilt (its SaleID gains the identity), and comes back.
        Dim dOld = Load(SchemaTests.SalesXml.Replace("<Column name=""SaleID"" type=""BIGINT"" nullable=""0"" identity=""1"" />", "<Column name=""SaleID"" type=""bigint"" nullable=""0"" identity=""0"" />"))
        ' SaleID gains the identity, which cannot be done by ALTER COLUMN, so Sales is rebuilt
        ' instead.
        lstScripts = Scripts(dOld, Load(SchemaTests.SalesXml))
        Assert.DoesNotContain(lstScripts, Function(s) s.Contains("ALTER COLUMN"))
        Assert.Contains("DROP TABLE [Sales];", lstScripts)
        ' Sales' own foreign key is dropped with the table and re-added as the very last script.
        Assert.Equal("ALTER TABLE [Sales] ADD CONSTRAINT [FK_Sales_Customer] FOREIGN KEY ([CustomerID]) REFERENCES [Customer] ([CustomerID]) ON UPDATE CASCADE ON DELETE SET NULL;", lstScripts.Last())
    End Sub

    <Fact>
    Public Sub FieldUpgradeCheckCarriesTheLocalColumnAsSource()
        Dim uUpgrader As New Upgrader()
        Dim lstSources As New List(Of Column)
        ' The handler keeps only the event for Sales.CustomerID; the event is raised while the
        ' Upgrader instance generates scripts.
        AddHandler uUpgrader.FieldUpgradeCheck, Sub(sender, e) If e.Table = "Sales" AndAlso e.Column = "CustomerID" Then lstSources.Add(e.SourceColumn)
        uUpgrader.GenerateUpgradeScripts(Load(OldSalesXml), Load(SchemaTests.SalesXml))
        ' SourceColumn is the local column, still smallint, not the required int.
        Assert.Equal("smallint", lstSources.Single().FieldType)
    End Sub
End Class
