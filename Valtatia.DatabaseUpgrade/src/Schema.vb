Option Explicit On

Imports System.Data.SqlClient
Imports System.Xml
Imports System.IO

''' <summary>
''' All members are Shared and work on Database objects: XML load and save, reading a live schema,
''' merging two schemas, and building upgrade scripts through Upgrader.
''' </summary>
Public MustInherit Class Schema

    ''' <summary>
    ''' Loads a schema from an XML document
    ''' </summary>
    Public Shared Function LoadSchema(ByVal xdSchema As XmlDocument) As Database
        Return Database.Load(xdSchema)
    End Function

    ''' <summary>
    ''' Loads a schema from an XML string
    ''' </summary>
    Public Shared Function LoadSchemaFromString(ByVal strSchemaXml As String) As Database
        Dim xdSchemaDoc As New XmlDocument()
        ' Malformed XML throws from LoadXml before Database.Load is reached.
        xdSchemaDoc.LoadXml(strSchemaXml)
        Return Database.Load(xdSchemaDoc)
    End Function

    ''' <summary>
    ''' Loads a schema from a data stream
    ''' </summary>
    Public Shared Function LoadSchema(ByVal sStream As Stream) As Database
        Dim xdSchemaDoc As New XmlDocument()
        xdSchemaDoc.Load(sStream)
        Return Database.Load(xdSchemaDoc)
    End Function

    ''' <summary>
    ''' Loads a schema from a text reader
    ''' </summary>
    Public Shared Function LoadSchema(ByVal trReader As TextReader) As Database
        Dim xdSchemaDoc As New XmlDocument()
        xdSchemaDoc.Load(trReader)
        Return Database.Load(xdSchemaDoc)
    End Function

    ''' <summary>
    ''' Loads a schema from an xml reader
    ''' </summary>
    Public Shared Function LoadSchema(ByVal xrReader As XmlReader) As Database
        Dim xdSchemaDoc As New XmlDocument()
        xdSchemaDoc.Load(xrReader)
        Return Database.Load(xdSchemaDoc)
    End Function

    ''' <summary>
    ''' Loads a schema from a file
    ''' </summary>
    Public Shared Function LoadSchemaFromFile(ByVal strFile As String) As Database
        Dim xdSchemaDoc As New XmlDocument()
        xdSchemaDoc.Load(strFile)
        Return Database.Load(xdSchemaDoc)
    End Function

    ''' <summary>
    ''' Returns an xml document containing the specified schema
    ''' </summary>
    Public Shared Function SaveSchemaXmlDocument(ByVal dDatabase As Database) As XmlDocument
        Return dDatabase.Save()
    End Function

    ''' <summary>
    ''' Returns an xml string containing the specified schema
    ''' </summary>
    Public Shared Function SaveSchemaXmlString(ByVal dDatabase As Database) As String
        Dim xdSchemaDoc As XmlDocument = dDatabase.Save()
        Dim astrSchema As Byte()
        Using mStream As New MemoryStream()
            ' Saving through a stream applies the same formatting as the stream and file
            ' overloads. The bytes are then decoded as UTF-8.
            xdSchemaDoc.Save(mStream)
            astrSchema = mStream.ToArray()
        End Using
        Return System.Text.Encoding.UTF8.GetString(astrSchema)
    End Function

    ''' <summary>
    ''' Saves a schema to a data stream
    ''' </summary>
    Public Shared Sub SaveSchema(ByVal dDatabase As Database, ByVal sStream As Stream)
        Dim xdSchemaDoc As XmlDocument = dDatabase.Save()
        xdSchemaDoc.Save(sStream)
    End Sub

    ''' <summary>
    ''' Saves a schema to a text writer
    ''' </summary>
    Public Shared Sub SaveSchema(ByVal dDatabase As Database, ByVal twWriter As TextWriter)
        Dim xdSchemaDoc As XmlDocument = dDatabase.Save()
        xdSchemaDoc.Save(twWriter)
    End Sub

    ''' <summary>
    ''' Saves a schema to an xml writer
    ''' </summary>
    Public Shared Sub SaveSchema(ByVal dDatabase As Database, ByVal xwWriter As XmlWriter)
        Dim xdSchemaDoc As XmlDocument = dDatabase.Save()
        xdSchemaDoc.Save(xwWriter)
    End Sub

    ''' <summary>
    ''' Saves a schema to a file
    ''' </summary>
    Public Shared Sub SaveSchemaToFile(ByVal dDatabase As Database, ByVal strFile As String)
        Dim xdSchemaDoc As XmlDocument = dDatabase.Save()
        xdSchemaDoc.Save(strFile)
    End Sub


    ''' <summary>
    ''' Returns a list of SQL scripts that will upgrade the specified database to match the new schema
    ''' </summary>
    Public Shared Function GenerateUpgradeScripts(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal dNewSchema As Database) As List(Of String)
        Dim uUpgrader As New Upgrader()
        Dim dCurrentSchema As Database

        'Get the current schema
        dCurrentSchema = BuildDatabase(scConnection, stTransaction)
        Return uUpgrader.GenerateUpgradeScripts(dCurrentSchema, dNewSchema)
    End Function

    ''' <summary>
    ''' Returns a list of SQL scripts that will upgrade the specified database to match the new schema
    ''' </summary>
    Public Shared Function GenerateUpgradeScripts(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal dNewSchema As Database, ByVal uoOptions As UpgradeOptions) As List(Of String)
        Dim uUpgrader As New Upgrader()
        Dim dCurrentSchema As Database

        'Get the current schema
        dCurrentSchema = BuildDatabase(scConnection, stTransaction)
        Return uUpgrader.GenerateUpgradeScripts(dCurrentSchema, dNewSchema, uoOptions)
    End Function

    ''' <summary>
    ''' Returns a list of SQL scripts that will upgrade the specified database to match the new schema
    ''' </summary>
    Public Shared Function GenerateUpgradeScripts(ByVal dCurrentSchema As Database, ByVal dNewSchema As Database) As List(Of String)
        Dim uUpgrader As New Upgrader()
        Return uUpgrader.GenerateUpgradeScripts(dCurrentSchema, dNewSchema)
    End Function

    ''' <summary>
    ''' Returns a list of SQL scripts that will upgrade the specified database to match the new schema
    ''' </summary>
    Public Shared Function GenerateUpgradeScripts(ByVal dCurrentSchema As Database, ByVal dNewSchema As Database, ByVal uoOptions As UpgradeOptions) As List(Of String)
        Dim uUpgrader As New Upgrader()
        Return uUpgrader.GenerateUpgradeScripts(dCurrentSchema, dNewSchema, uoOptions)
    End Function

    ''' <summary>
    ''' Returns a list of SQL scripts that will upgrade the specified database to match the new schema
    ''' </summary>
    Public Shared Function GenerateUpgradeScripts(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal dNewSchema As Database, ByVal lstChangeLog As List(Of String)) As List(Of String)
        Dim uUpgrader As New Upgrader()
        Dim dCurrentSchema As Database

        'Get the current schema
        dCurrentSchema = BuildDatabase(scConnection, stTransaction)
        Return uUpgrader.GenerateUpgradeScripts(dCurrentSchema, dNewSchema, lstChangeLog)
    End Function
    ''' <summary>
    ''' This is the same as the overload above, with the options passed on to the upgrader.
    ''' </summary>
    Public Shared Function GenerateUpgradeScripts(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal dNewSchema As Database, ByVal lstChangeLog As List(Of String), ByVal uoOptions As UpgradeOptions) As List(Of String)
        Dim uUpgrader As New Upgrader()
        Dim dCurrentSchema As Database

        'Get the current schema
        dCurrentSchema = BuildDatabase(scConnection, stTransaction)
        Return uUpgrader.GenerateUpgradeScripts(dCurrentSchema, dNewSchema, lstChangeLog, uoOptions)
    End Function

    ''' <summary>
    ''' Returns a list of SQL scripts that will upgrade the specified database to match the new schema
    ''' </summary>
    Public Shared Function GenerateUpgradeScripts(ByVal dCurrentSchema As Database, ByVal dNewSchema As Database, ByVal lstChangeLog As List(Of String)) As List(Of String)
        Dim uUpgrader As New Upgrader()
        Return uUpgrader.GenerateUpgradeScripts(dCurrentSchema, dNewSchema, lstChangeLog)
    End Function
    Public Shared Function GenerateUpgradeScripts(ByVal dCurrentSchema As Database, ByVal dNewSchema As Database, ByVal lstChangeLog As List(Of String), ByVal uoOptions As UpgradeOptions) As List(Of String)
        Dim uUpgrader As New Upgrader()
        Return uUpgrader.GenerateUpgradeScripts(dCurrentSchema, dNewSchema, lstChangeLog, uoOptions)
    End Function

    ''' <summary>
    ''' Returns a Database class for the current database schema
    ''' </summary>
    Public Shared Function GetDatabaseSchema(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Database

        'Grab all table names
        Dim lstTables As List(Of String) = modDatabase.GetListOfTables(scConnection, stTransaction)
        ' Every table in the database is read. Names whose column list comes back empty are
        ' dropped in the array overload.
        Return GetDatabaseSchema(scConnection, stTransaction, lstTables.ToArray)

    End Function


    ''' <summary>
    ''' Returns a Database class for the current database schema, but only containing tables that match the specified database class
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to use when querying the database</param>
    ''' <param name="stTransaction">Transaction context</param>
    ''' <param name="dMatchingDatabase">Target Database to match against</param>
    ''' <returns>New Database class</returns>
    ''' <remarks>Table name matching is case insensitive.</remarks>
    Public Shared Function GetDatabaseSchema(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal dMatchingDatabase As Database) As Database

        Dim lstTargetTables As New List(Of String)
        Dim lstDatabaseTables As List(Of String)
        Dim lstMatchingTables As New List(Of String)


        'Grab the list of tables we want to build
        For Each tTable In dMatchingDatabase.Tables
            ' Target names are lowered once so the lookup below ignores case.
            lstTargetTables.Add(tTable.TableName.ToLower())
        Next

        'Grab the list of all existing tables
        lstDatabaseTables = modDatabase.GetListOfTables(scConnection, stTransaction)

        For Each strTableName In lstDatabaseTables
            If lstTargetTables.Contains(strTableName.ToLower()) Then
                ' The database's own casing is kept, not the target's. Tables in the target but
                ' absent from the database are left out of the result.
                lstMatchingTables.Add(strTableName)
            End If
        Next

        Return GetDatabaseSchema(scConnection, stTransaction, lstMatchingTables)

    End Function

    ''' <summary>
    ''' Returns a Database class for the current database schema, but only containing the specified tables
    ''' </summary>
    Public Shared Function GetDatabaseSchema(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lstTables As List(Of String)) As Database
        Return GetDatabaseSchema(scConnection, stTransaction, lstTables.ToArray())
    End Function

    ''' <summary>
    ''' Returns a Database class for the current database schema, but only containing the specified tables
    ''' </summary>
    Public Shared Function GetDatabaseSchema(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal astrTables As String()) As Database

        ' One cache serves every table in the list, and each table's details are looked up from it
        ' by lowered name.
        Dim scCache As New SchemaCache(scConnection, stTransaction)
        Dim dDatabase As New Database()
        Dim tTable As Table

        'Get the table schemas
        For Each strTable As String In astrTables
            tTable = BuildTable(strTable, scCache)
            ' BuildTable returns Nothing for a name with no columns. Unknown or misspelled names
            ' are therefore skipped instead of failing.
            If tTable IsNot Nothing Then dDatabase.Tables.Add(tTable)
        Next

        Return dDatabase

    End Function

    ''' <summary>
    ''' Combines two schemas together, merging the tables (but not records within tables) together.
    ''' </summary>
    Public Shared Function CombineSchema(ByVal dDatabase1 As Database, ByVal dDatabase2 As Database) As Database

        Dim dResult As New Database()
        Dim blnMatched As Boolean

        'Iterate through the tables in Database1
        For Each tTable In dDatabase1.Tables

            'See if this table is in Database2
            blnMatched = False
            For Each tTable2 In dDatabase2.Tables
                If tTable2.TableName.Equals(tTable.TableName, StringComparison.OrdinalIgnoreCase) Then
                    ' Argument order matters. The Database1 table is passed second, so the merged
                    ' table's name, column order and keys come from it.
                    dResult.Tables.Add(CombineTables(tTable2, tTable))
                    blnMatched = True
                    Exit For
                End If
            Next

            'If not, add it directly
            If Not blnMatched Then
                ' The unmatched table is added as it stands, without going through CombineTables.
                dResult.Tables.Add(tTable)
            End If

        Next

        'Add the tables that are only in Database2
        For Each tOnly2 In dDatabase2.Tables
            blnMatched = False
            For Each tIn1 In dDatabase1.Tables
                If tIn1.TableName.Equals(tOnly2.TableName, StringComparison.OrdinalIgnoreCase) Then
                    blnMatched = True
                    Exit For
                End If
            Next
            If Not blnMatched Then
                dResult.Tables.Add(tOnly2)
            End If
        Next

        Return dResult

    End Function

    ''' <summary>
    ''' Combines two tables together, merging the columns of table 1 into table 2
    ''' </summary>
    Private Shared Function CombineTables(ByVal tTable1 As Table, ByVal tTable2 As Table) As Table

        ' The name, column order, primary and foreign keys all come from tTable2. Columns found
        ' only in tTable1 are dropped. Indexes and the primary key constraint name are not carried
        ' into the result.
        Dim tResult As New Table()
        tResult.TableName = tTable2.TableName
        Dim blnMatched As Boolean

        'Iterate through the columns in Table 2
        For Each cColumn In tTable2.Columns

            'See if this column is in Table 1
            blnMatched = False
            For Each cColumn2 In tTable1.Columns

                'Note that fieldnames are always compared case-insensitively
                If cColumn2.FieldName.Equals(cColumn.FieldName, StringComparison.OrdinalIgnoreCase) Then
                    ' cColumn2 (from tTable1) is passed first, so the merged column takes its
                    ' name, type and default.
                    tResult.Columns.Add(CombineColumn(cColumn2, cColumn))
                    blnMatched = True
                    Exit For
                End If

            Next

            'If not, add it directly
            If Not blnMatched Then
                tResult.Columns.Add(cColumn)
            End If

        Next

        tResult.PrimaryKeys.AddRange(tTable2.PrimaryKeys)
        tResult.ForeignKeys.AddRange(tTable2.ForeignKeys)

        Return tResult

    End Function

    ''' <summary>
    ''' Combines two columns, returning a column containing both
    ''' </summary>
    Private Shared Function CombineColumn(ByVal cColumn1 As Column, ByVal cColumn2 As Column) As Column

        ' The types must be identical, while length, precision, nullability and identity may
        ' differ and are widened. The default constraint name is not copied.
        Dim cResult As New Column()

        'Ensure both columns are of the same type
        If cColumn1.FieldType <> cColumn2.FieldType Then
            ' The exception fires for any type difference, even when one type could hold the
            ' other.
            Throw New System.Exception("Field type mismatch on column """ & cColumn1.FieldName & """")
        End If

        cResult.FieldName = cColumn1.FieldName
        cResult.FieldType = cColumn1.FieldType
        cResult.DefaultValue = cColumn1.DefaultValue

        'If either is nullable, then the combination will also be nullable
        If cColumn1.IsNullable OrElse cColumn2.IsNullable Then
            cResult.IsNullable = True
        Else
            cResult.IsNullable = False
        End If

        'If either is an identity, then the combination will also be an identity
        If cColumn1.IsIdentity OrElse cColumn2.IsIdentity Then
            cResult.IsIdentity = True
        Else
            cResult.IsIdentity = False
        End If

        'The longest field type param 1 gets longest
        If cColumn2.FieldTypeParam1.HasValue Then
            If cColumn1.FieldTypeParam1.HasValue AndAlso cColumn1.FieldTypeParam1.Value = -1 Then
                cResult.FieldTypeParam1 = cColumn1.FieldTypeParam1.Value
            ElseIf cColumn2.FieldTypeParam1.Value = -1 Then
                cResult.FieldTypeParam1 = cColumn2.FieldTypeParam1.Value
            Else
                If cColumn1.FieldTypeParam1.HasValue AndAlso cColumn1.FieldTypeParam1.Value > cColumn2.FieldTypeParam1.Value Then
                    cResult.FieldTypeParam1 = cColumn1.FieldTypeParam1.Value
                Else
                    cResult.FieldTypeParam1 = cColumn2.FieldTypeParam1.Value
                End If
            End If
        End If

        'The deepest precision gets deepest
        If cColumn2.FieldTypeParam2.HasValue Then
            If cColumn1.FieldTypeParam2.HasValue AndAlso cColumn1.FieldTypeParam2.Value > cColumn2.FieldTypeParam2.Value Then
                cResult.FieldTypeParam2 = cColumn1.FieldTypeParam2.Value
            Else
                cResult.FieldTypeParam2 = cColumn2.FieldTypeParam2.Value
            End If
        End If

        Return cResult

    End Function

    ''' <summary>
    ''' Returns the schema for the database
    ''' </summary>
    Private Shared Function BuildDatabase(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Database

        Dim scCache As New SchemaCache(scConnection, stTransaction)
        Dim dDatabase As New Database()
        Dim tTable As Table

        'Get the table schemas
        For Each strTable As String In scCache.TableNames
            tTable = BuildTable(strTable, scCache)
            If tTable IsNot Nothing Then dDatabase.Tables.Add(tTable)
        Next

        Return dDatabase

    End Function

    ''' <summary>
    ''' Returns the schema for a table
    ''' </summary>
    Private Shared Function BuildTable(ByVal strTableName As String, ByVal scCache As SchemaCache) As Table

        Dim tTable As Table
        Dim iIndex As Index
        Dim cPKConstraint As SchemaCache.PKConstraint

        'Make sure the table exists - if it has no fields, it probably doesn't
        If scCache.ColumnsByTableLower(strTableName.ToLower()).Count() = 0 Then
            Return Nothing
        End If

        tTable = New Table()
        tTable.TableName = strTableName
        tTable.Columns = scCache.ColumnsByTableLower(strTableName.ToLower()).ToList()

        'Get the primary key
        cPKConstraint = scCache.PrimaryKeyByTableLower(strTableName.ToLower()).FirstOrDefault()
        If cPKConstraint IsNot Nothing Then
            tTable.PrimaryKeys = New List(Of String)(cPKConstraint.Columns)
            tTable.PrimaryKeyConstraint = cPKConstraint.Name
        Else
            tTable.PrimaryKeys = New List(Of String)()
        End If

        'Get the indexes
        For Each iDescription In scCache.IndexesByTableLower(strTableName.ToLower())
            iIndex = New Index()
            iIndex.IndexName = iDescription.Name
            iIndex.IsUnique = iDescription.IsUnique
            iIndex.Columns = New List(Of String)(iDescription.Columns)
            tTable.Indexes.Add(iIndex)
        Next

        tTable.ForeignKeys = scCache.ForeignKeysByTableLower(strTableName.ToLower()).ToList()

        Return tTable

    End Function

    ''' <summary>
    ''' Adjust the database schema to match the specified schema.  I.e. removes tables that are not present in the required schema.
    ''' </summary>
    Public Shared Function AdjustDatabaseSchema(ByVal dLocal As Database, ByVal dRequired As Database) As Database
        Dim uUpgrader As New Upgrader()
        Return uUpgrader.AdjustDatabaseSchema(dLocal, dRequired)
    End Function

    ''' <summary>
    ''' Every table whose name matches case-insensitively is removed, and nothing happens when none
    ''' match.
    ''' </summary>
    Public Shared Sub RemoveTableIfExists(ByVal dDatabase As Database, ByVal strTableName As String)

        Dim tTableToRemove As Table
        Dim lstTables As New List(Of Table)

        'Find any existing tables
        For Each tTable In dDatabase.Tables
            If tTable.TableName.Equals(strTableName, StringComparison.OrdinalIgnoreCase) Then
                lstTables.Add(tTable)
            End If
        Next

        'Remove the tables
        For Each tTableToRemove In lstTables
            dDatabase.Tables.Remove(tTableToRemove)
        Next

    End Sub

End Class
