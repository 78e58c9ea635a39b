Imports System.IO
Imports Valtatia.DatabaseUpgrade

''' <summary>
''' GalneVan's own schema files, as frmDatabaseUpgrade loads them, build a fresh database.
''' </summary>
Public Class SchemaFileTests
    ''' <summary>
    ''' Runs once for each named schema file, reading it from the directory that holds the test
    ''' assembly, so both XML files must be copied beside the built tests.
    ''' </summary>
    <Theory>
    <InlineData("PCSDatabase.xml")>
    <InlineData("SMSDatabase.xml")>
    Public Sub SchemaFileBuildsAnEmptyDatabaseAndThenAsksForNothing(strFile As String)
        Dim dSchema As Database
        Using sFile As Stream = File.OpenRead(Path.Combine(Path.GetDirectoryName(GetType(SchemaFileTests).Assembly.Location), strFile))
            dSchema = Schema.LoadSchema(sFile)
        End Using
        ' The options frmDatabaseUpgrade passes.
        Dim uoOptions As New UpgradeOptions With {.ForeignKeysAddNew = False, .ForeignKeysAdjustExisting = False, .ForeignKeysRemoveOld = False}

        ' Upgrading an empty Database to the schema with every foreign-key option off must produce
        ' exactly one script per table, and each must be a CREATE TABLE.
        Dim lstScripts = Schema.GenerateUpgradeScripts(New Database(), dSchema, New List(Of String), uoOptions)
        Assert.Equal(dSchema.Tables.Count, lstScripts.Count)
        Assert.All(lstScripts, Sub(s) Assert.StartsWith("CREATE TABLE [", s))
        ' No column default may render as an empty DEFAULT (), which would fail on the server.
        Assert.DoesNotContain(lstScripts, Function(s) s.Contains("DEFAULT ()"))

        ' The [Config] table where the upgrade stamps POSDatabaseVersion.
        Dim tConfig = dSchema.GetTable("Config")
        ' The key on Config is fldConfigKey alone, and its value column is stored as varchar.
        Assert.Equal({"fldConfigKey"}, tConfig.PrimaryKeys)
        Assert.Equal("varchar", tConfig.Columns.Single(Function(c) c.FieldName = "fldConfigValue").FieldType)

        ' Generating from the schema to itself must give no scripts, so running the upgrade a
        ' second time changes nothing.
        Assert.Empty(Schema.GenerateUpgradeScripts(dSchema, dSchema, New List(Of String), uoOptions))
    End Sub
End Class
