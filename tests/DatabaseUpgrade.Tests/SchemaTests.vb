Imports Valtatia.DatabaseUpgrade

''' <summary>
''' Schema files: loading, saving, and the parts of a file that the upgrade relies on.
''' </summary>
Public Class SchemaTests
    ''' <summary>
    ''' Holds two tables. Sales uses each column attribute the loader reads: identity, param1 of -1,
    ''' two params and a default. It also has an index and a foreign key to Customer whose cascade
    ''' words differ in case. UpgraderTests reuses this XML through Friend.
    ''' </summary>
    Friend Const SalesXml As String =
"<Database><Tables>
  <Table name=""Sales"">
    <Columns>
      <Column name=""SaleID"" type=""BIGINT"" nullable=""0"" identity=""1"" />
      <Column name=""SaleNotes"" type=""nvarchar"" param1=""-1"" nullable=""1"" />
      <Column name=""SaleTotal"" type=""decimal"" param1=""29"" param2=""9"" nullable=""0"" default=""0"" />
      <Column name=""CustomerID"" type=""int"" nullable=""1"" />
    </Columns>
    <PrimaryKeys><Key>SaleID</Key></PrimaryKeys>
    <Indexes><Index Name=""IX_Sales_Customer"" Unique=""0""><Columns><Column>CustomerID</Column></Columns></Index></Indexes>
    <ForeignKeys>
      <ForeignKey name=""FK_Sales_Customer"" referenced=""Customer"" delete=""setnull"" update=""Cascade"">
        <Reference child=""CustomerID"" referenced=""CustomerID"" />
      </ForeignKey>
    </ForeignKeys>
  </Table>
  <Table name=""Customer"">
    <Columns><Column name=""CustomerID"" type=""int"" nullable=""0"" identity=""1"" /></Columns>
    <PrimaryKeys><Key>CustomerID</Key></PrimaryKeys>
  </Table>
</Tables></Database>"

    <Fact>
    Public Sub LoadReadsEveryPartAndSaveWritesItBack()
        Dim dLoaded = Schema.LoadSchemaFromString(SalesXml)
        ' The table is looked up as "sales" although the file says "Sales", so GetTable ignores
        ' case.
        Dim tSales = dLoaded.GetTable("sales")

        Dim cID = tSales.Columns(0)
        ' The file says "BIGINT" and the column reads back "bigint", so the loader lowercases type
        ' names.
        Assert.Equal("bigint", cID.FieldType)
        Assert.True(cID.IsIdentity)
        Assert.False(cID.IsNullable)
        ' With no default attribute the default is Nothing, not an empty string.
        Assert.Null(cID.DefaultValue)
        Assert.Equal(-1, tSales.Columns(1).FieldTypeParam1)
        ' When only param1 is given, param2 stays Nothing rather than zero.
        Assert.Null(tSales.Columns(1).FieldTypeParam2)
        Assert.Equal(9, tSales.Columns(2).FieldTypeParam2)
        Assert.Equal("0", tSales.Columns(2).DefaultValue)
        Dim fkKey = tSales.ForeignKeys.Single()
        ' "setnull" parses to SetNull and "Cascade" to Cascade, so cascade names are matched
        ' without regard to case.
        Assert.Equal(CascadeAction.SetNull, fkKey.DeleteAction)
        Assert.Equal(CascadeAction.Cascade, fkKey.UpdateAction)
        ' A reference prints as child column, "->", then referenced column.
        Assert.Equal("CustomerID->CustomerID", fkKey.References.Single().ToString())

        ' A schema read from a database names its key constraint, and Table.Equals compares it.
        tSales.PrimaryKeyConstraint = "PK__Sales__1A2B3C4D"
        ' Saving to an XML string and loading it again must keep the constraint name set just
        ' above, or the two databases would not compare equal.
        Dim dReloaded = Schema.LoadSchemaFromString(Schema.SaveSchemaXmlString(dLoaded))
        Assert.Equal(dLoaded, dReloaded)
        ' Table.Equals leaves the foreign keys out, so they are checked on their own.
        Dim fkReloaded = dReloaded.GetTable("Sales").ForeignKeys.Single()
        Assert.Equal(fkKey.ToString(), fkReloaded.ToString())
        Assert.Equal(CascadeAction.SetNull, fkReloaded.DeleteAction)
    End Sub

    <Fact>
    Public Sub UnknownCascadeActionIsRefused()
        Dim strXml = SalesXml.Replace("delete=""setnull""", "delete=""restrict""")
        ' An unknown cascade word throws ArgumentException instead of falling back to some default
        ' action.
        Assert.Throws(Of ArgumentException)(Sub() Schema.LoadSchemaFromString(strXml))
    End Sub

    <Fact>
    Public Sub ColumnsDifferOnEveryPartOfTheirDefinition()
        Dim cBase = Schema.LoadSchemaFromString(SalesXml).GetTable("Sales").Columns(2)
        ' Each call reloads the XML, so every changed column below is a separate object and the
        ' base column is never mutated.
        Dim fnCopy = Function() Schema.LoadSchemaFromString(SalesXml).GetTable("Sales").Columns(2)
        Assert.Equal(cBase, fnCopy())

        Dim lstChanged As New List(Of Column)
        Dim c = fnCopy() : c.FieldTypeParam2 = Nothing : lstChanged.Add(c)
        c = fnCopy() : c.FieldTypeParam1 = 18 : lstChanged.Add(c)
        c = fnCopy() : c.DefaultValue = Nothing : lstChanged.Add(c)
        c = fnCopy() : c.IsNullable = True : lstChanged.Add(c)
        ' The name differs only in case, yet the column must still be unequal, so Column.Equals
        ' compares names case-sensitively even though GetTable does not.
        c = fnCopy() : c.FieldName = "saletotal" : lstChanged.Add(c)
        For Each cChanged In lstChanged
            Assert.NotEqual(cBase, cChanged)
        Next
    End Sub
End Class
