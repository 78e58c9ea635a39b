' Builds SQL Server statement text (bracketed names, IDENTITY, table hints) from Table, Column,
' Index and ForeignKey objects; nothing here runs against a database. Each public function returns
' one statement ending in a semicolon for the caller to collect or execute. Table names go through
' EscapeTableName, while column, index and constraint names are wrapped in brackets as they stand.
' The add-column, alter-column and create-table builders share one pattern for type parameters, so
' a change to type syntax must be made in all three.
Option Explicit On

Imports System.Data.SqlClient

Public MustInherit Class Sql

    ''' <summary>
    ''' With a private constructor on a MustInherit class, only the shared members can be used.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Source and destination columns are paired by name, ignoring case as the rest of the
    ''' upgrade does. A duplicate field name in either table makes Dictionary.Add throw. Source-only columns are not copied.
    ''' </summary>
    Public Shared Function GenerateTableDataCopy(ByVal tSource As Table, ByVal tDest As Table, ByVal blnUseTableLock As Boolean, Optional strSourceTableOverride As String = Nothing, Optional strDestTableOverride As String = Nothing) As String
        Dim strSql As String
        Dim dictSource As Dictionary(Of String, Column)
        Dim dictDest As Dictionary(Of String, Column)
        dictSource = New Dictionary(Of String, Column)(StringComparer.OrdinalIgnoreCase)
        dictDest = New Dictionary(Of String, Column)(StringComparer.OrdinalIgnoreCase)

        For Each cColumn As Column In tSource.Columns
            dictSource.Add(cColumn.FieldName, cColumn)
        Next
        For Each cColumn As Column In tDest.Columns
            dictDest.Add(cColumn.FieldName, cColumn)
        Next


        ' These two lists stay parallel: entry i of the SELECT list feeds entry i of the INSERT
        ' column list, so each branch below adds to both lists or to neither.
        Dim lstFieldsToMigrate As New List(Of String)
        Dim lstFieldsDestination As New List(Of String)

        'We need to insert default values or NULL in any columns that exist in the destination but do not
        'exist in the source.  This ensures that NOT NULL columns without default values still migrate correctly.
        For Each cColumn As Column In tDest.Columns

            If dictSource.ContainsKey(cColumn.FieldName) Then
                ' The destination's spelling of the name is used on both sides, since the
                ' case-insensitive lookup has already paired it with the source column.
                lstFieldsToMigrate.Add("[" & EscapeTableName(cColumn.FieldName) & "]")
                lstFieldsDestination.Add("[" & EscapeTableName(cColumn.FieldName) & "]")
            Else

                ' A destination-only column with a default is added to neither list, so the INSERT
                ' omits it and the server fills in the default. For example, with destination Id,
                ' Name and Created (default set) and source Id, Name, the result is INSERT INTO
                ' [T] ([Id], [Name]) SELECT [Id], [Name] FROM [S].
                If String.IsNullOrEmpty(cColumn.DefaultValue) Then
                    If cColumn.IsNullable Then
                        lstFieldsToMigrate.Add("NULL")
                        lstFieldsDestination.Add("[" & EscapeTableName(cColumn.FieldName) & "]")
                    Else
                        ' Thrown before any text is returned, so a caller gets either a complete
                        ' copy statement or none.
                        Throw New Exception("Failed to generate database table copy: Destination column " & cColumn.FieldName & " has no source, is not nullable and has no default value.")
                    End If

                End If

            End If

        Next

        ' Each override replaces the table's own name whenever it is not Nothing, so the same
        ' column pairing can copy between differently named tables.
        strSql = "INSERT INTO [" & EscapeTableName(If(strDestTableOverride, tDest.TableName)) & "] ("

        strSql &= String.Join(", ", lstFieldsDestination)

        strSql &= ")" & vbNewLine & "SELECT "

        strSql &= String.Join(", ", lstFieldsToMigrate)

        strSql &= " FROM [" & EscapeTableName(If(strSourceTableOverride, tSource.TableName)) & "]"

        ' The hint follows the FROM clause, so it applies to the source table: TABLOCKX takes an
        ' exclusive table lock and HOLDLOCK keeps it until the transaction ends.
        If blnUseTableLock Then
            strSql &= vbNewLine & "WITH (HOLDLOCK TABLOCKX)"
        End If

        strSql &= ";"

        Return strSql

    End Function

    Public Shared Function GenerateAddColumn(ByVal tTable As Table, ByVal cColumn As Column)
        Dim strSql As String
        strSql = "ALTER TABLE [" & EscapeTableName(tTable.TableName) & "] ADD [" & cColumn.FieldName & "] [" & cColumn.FieldType.ToUpper() & "]"
        ' Two parameters give precision and scale, e.g. 18 and 2 give [DECIMAL](18,2); a lone -1
        ' gives (MAX), e.g. [NVARCHAR](MAX). When only the second parameter has a value, nothing
        ' is appended.
        If cColumn.FieldTypeParam1.HasValue And cColumn.FieldTypeParam2.HasValue Then
            strSql &= "(" & cColumn.FieldTypeParam1.Value & "," & cColumn.FieldTypeParam2.Value & ")"
        ElseIf cColumn.FieldTypeParam1.HasValue And Not cColumn.FieldTypeParam2.HasValue Then
            If cColumn.FieldTypeParam1.Value = -1 Then
                strSql &= "(MAX)"
            Else
                strSql &= "(" & cColumn.FieldTypeParam1.Value & ")"
            End If
        End If

        'Null spec
        If cColumn.IsNullable Then
            strSql &= " NULL"
        Else
            ' Adding a column to a table that already has rows needs a value for every row, so NOT
            ' NULL is emitted only when a default or an identity can supply it; otherwise the
            ' column is added as NULL even though the schema asks for NOT NULL.
            If (Not cColumn.DefaultValue Is Nothing) OrElse cColumn.IsIdentity Then
                strSql &= " NOT NULL"
            Else
                'If we are not adding a default value or identity column, it must be nullable
                strSql &= " NULL"
            End If
        End If

        If Not (cColumn.DefaultValue Is Nothing) Then
            strSql &= " DEFAULT (" & cColumn.DefaultValue & ")"
        End If

        If cColumn.IsIdentity Then
            ' Seed 1 and increment 1, the same values GenerateAddTable uses.
            strSql &= " IDENTITY(1,1)"
        End If

        strSql &= ";"

        Return strSql

    End Function

    ''' <summary>
    ''' Unlike GenerateAddColumn, this emits no DEFAULT clause; default constraints are produced
    ''' separately by GenerateAddDefaultConstraint and GenerateDropDefaultConstraint.
    ''' </summary>
    Public Shared Function GenerateAlterColumn(ByVal tTable As Table, ByVal cColumn As Column) As String
        Dim strSql As String
        strSql = "ALTER TABLE [" & EscapeTableName(tTable.TableName) & "] ALTER COLUMN [" & cColumn.FieldName & "] [" & cColumn.FieldType.ToUpper() & "]"
        If cColumn.FieldTypeParam1.HasValue And cColumn.FieldTypeParam2.HasValue Then
            strSql &= "(" & cColumn.FieldTypeParam1.Value & "," & cColumn.FieldTypeParam2.Value & ")"
        ElseIf cColumn.FieldTypeParam1.HasValue And Not cColumn.FieldTypeParam2.HasValue Then
            If cColumn.FieldTypeParam1.Value = -1 Then
                strSql &= "(MAX)"
            Else
                strSql &= "(" & cColumn.FieldTypeParam1.Value & ")"
            End If
        End If

        'Null spec
        If cColumn.IsNullable AndAlso Not cColumn.IsIdentity Then
            strSql &= " NULL"
        Else
            strSql &= " NOT NULL"
        End If

        ' IDENTITY cannot be set by ALTER COLUMN; a change of identity rebuilds the table instead.
        strSql &= ";"

        Return strSql

    End Function

    Public Shared Function GenerateDropColumn(ByVal tTable As Table, ByVal cColumn As Column) As String
        Return "ALTER TABLE [" & EscapeTableName(tTable.TableName) & "] DROP COLUMN [" & cColumn.FieldName & "];"
    End Function

    ''' <summary>
    ''' Every index column is ascending and the index goes on the PRIMARY filegroup. For example, a
    ''' unique index IX on A and B gives CREATE UNIQUE INDEX [IX] ON [T] ([A] ASC, [B] ASC) ON
    ''' [PRIMARY]; the unique form omits NONCLUSTERED, which is the server's default for CREATE
    ''' INDEX.
    ''' </summary>
    Public Shared Function GenerateAddIndex(ByVal tTable As Table, ByVal iIndex As Index) As String
        Dim strSql As String
        Dim lstColumns As New List(Of String)

        For Each strColumnName As String In iIndex.Columns
            lstColumns.Add("[" & strColumnName & "] ASC")
        Next

        If iIndex.IsUnique Then
            strSql = "CREATE UNIQUE INDEX [" & iIndex.IndexName & "] ON [" & EscapeTableName(tTable.TableName) & "] (" & String.Join(", ", lstColumns.ToArray()) & ") ON [PRIMARY];"
        Else
            strSql = "CREATE NONCLUSTERED INDEX [" & iIndex.IndexName & "] ON [" & EscapeTableName(tTable.TableName) & "] (" & String.Join(", ", lstColumns.ToArray()) & ") ON [PRIMARY];"
        End If

        Return strSql
    End Function

    Public Shared Function GenerateDropIndex(ByVal tTable As Table, ByVal iIndex As Index) As String
        Return "DROP INDEX [" & iIndex.IndexName & "] ON [" & EscapeTableName(tTable.TableName) & "];"
    End Function

    ''' <summary>
    ''' Passing False for blnIncludePrimaryKeys leaves the key out, so it can be added later with
    ''' GenerateAddPrimaryKeyConstraint. The override renames only the created table, not its
    ''' columns.
    ''' </summary>
    Public Shared Function GenerateAddTable(ByVal tTable As Table, Optional blnIncludePrimaryKeys As Boolean = True, Optional strTableNameOverride As String = Nothing) As String
        Dim strSql As String
        Dim lstFields As List(Of String)
        Dim cColumn As Column
        Dim lstKeys As List(Of String)
        Dim strKey As String

        lstFields = New List(Of String)

        'Columns
        For Each cColumn In tTable.Columns
            strSql = "[" & cColumn.FieldName & "] [" & cColumn.FieldType.ToUpper() & "]"
            If cColumn.FieldTypeParam1.HasValue And cColumn.FieldTypeParam2.HasValue Then
                strSql &= "(" & cColumn.FieldTypeParam1.Value & "," & cColumn.FieldTypeParam2.Value & ")"
            ElseIf cColumn.FieldTypeParam1.HasValue And Not cColumn.FieldTypeParam2.HasValue Then
                If cColumn.FieldTypeParam1.Value = -1 Then
                    strSql &= "(MAX)"
                Else
                    strSql &= "(" & cColumn.FieldTypeParam1.Value & ")"
                End If
            End If

            'Null spec
            If cColumn.IsNullable AndAlso Not cColumn.IsIdentity Then
                strSql &= " NULL"
            Else
                strSql &= " NOT NULL"
            End If

            'Default Constraint
            If Not (cColumn.DefaultValue Is Nothing) Then
                strSql &= " DEFAULT (" & cColumn.DefaultValue & ")"
            End If

            'IDENTITY
            If cColumn.IsIdentity Then
                strSql &= " IDENTITY(1,1)"
            End If

            'Add column to list
            lstFields.Add(strSql)

        Next

        'Add primary key
        If blnIncludePrimaryKeys Then
            ' The key is written inline and unnamed, so the server chooses the constraint name.
            ' Key order follows PrimaryKeys, e.g. Id then Line gives PRIMARY KEY CLUSTERED ([Id]
            ' ASC, [Line] ASC).
            lstKeys = New List(Of String)
            For Each strKey In tTable.PrimaryKeys
                lstKeys.Add("[" & strKey & "] ASC")
            Next
            ' A table without key columns gets no PRIMARY KEY clause rather than an empty one.
            If lstKeys.Count > 0 Then
                lstFields.Add("PRIMARY KEY CLUSTERED (" & String.Join(", ", lstKeys.ToArray()) & ")")
            End If
        End If

        strSql = "CREATE TABLE [" & EscapeTableName(If(strTableNameOverride, tTable.TableName)) & "] (" & String.Join(", ", lstFields.ToArray()) & ");"

        Return strSql

    End Function

    Public Shared Function GenerateDropTable(ByVal tTable As Table) As String
        Return "DROP TABLE [" & EscapeTableName(tTable.TableName) & "];"
    End Function

    Public Shared Function GenerateAddPrimaryKeyConstraint(ByVal tTable As Table) As String
        Dim lstKeys As New List(Of String)
        For Each strKey In tTable.PrimaryKeys
            lstKeys.Add("[" & strKey & "] ASC")
        Next
        ' The constraint is unnamed here as well, so a later drop through
        ' GenerateDropPrimareKeyConstraint depends on PrimaryKeyConstraint being read back from
        ' the database.
        Return "ALTER TABLE [" & EscapeTableName(tTable.TableName) & "] ADD PRIMARY KEY (" & String.Join(", ", lstKeys.ToArray()) & ");"
    End Function

    ''' <summary>
    ''' This relies on PrimaryKeyConstraint, which BuildTable reads from a live database and which a
    ''' schema file carries only when it was saved from one.
    ''' </summary>
    Public Shared Function GenerateDropPrimareKeyConstraint(ByVal tTable As Table) As String
        Return "ALTER TABLE [" & EscapeTableName(tTable.TableName) & "] DROP CONSTRAINT [" & tTable.PrimaryKeyConstraint & "];"
    End Function

    Public Shared Function GenerateAddDefaultConstraint(ByVal tTable As Table, ByVal cColumn As Column) As String
        Return "ALTER TABLE [" & EscapeTableName(tTable.TableName) & "] ADD DEFAULT (" & cColumn.DefaultValue & ") FOR [" & cColumn.FieldName & "];"
    End Function

    Public Shared Function GenerateDropDefaultConstraint(ByVal tTable As Table, ByVal cColumn As Column) As String
        ' The default is dropped by its constraint name, not by column, so
        ' DefaultValueConstraintName must hold the name the database actually uses.
        Return "ALTER TABLE [" & EscapeTableName(tTable.TableName) & "] DROP CONSTRAINT [" & cColumn.DefaultValueConstraintName & "];"
    End Function

    Public Shared Function GenerateDropForeignKey(ByVal tTable As Table, ByVal fkKey As ForeignKey) As String
        Return "ALTER TABLE [" & EscapeTableName(tTable.TableName) & "] DROP CONSTRAINT [" & fkKey.Name & "];"
    End Function

    Public Shared Function GenerateAddForeignKey(ByVal tTable As Table, ByVal fkKey As ForeignKey) As String
        Dim lstChildColumns As New List(Of String)
        Dim lstReferencedColumns As New List(Of String)
        ' References are paired by position: child column i refers to referenced column i. For
        ' example, OrderId to Id gives FOREIGN KEY ([OrderId]) REFERENCES [Orders] ([Id]).
        For Each reference As ForeignKeyReference In fkKey.References
            lstChildColumns.Add(reference.ChildColumn)
            lstReferencedColumns.Add(reference.ReferencedColumn)
        Next
        ' The join separator "], [" together with the outer brackets wraps each column name, but
        ' only the referenced table name goes through EscapeTableName.
        Return "ALTER TABLE [" & EscapeTableName(tTable.TableName) & "] ADD CONSTRAINT [" & fkKey.Name & "] FOREIGN KEY ([" & String.Join("], [", lstChildColumns) & "]) REFERENCES [" & EscapeTableName(fkKey.ReferencedTableName) & "] ([" & String.Join("], [", lstReferencedColumns) & "]) ON UPDATE " & CascadeActionString(fkKey.UpdateAction) & " ON DELETE " & CascadeActionString(fkKey.DeleteAction) & ";"
    End Function

    ''' <summary>
    ''' Values outside the four listed actions map to NO ACTION, the same text as
    ''' CascadeAction.NoAction.
    ''' </summary>
    Private Shared Function CascadeActionString(ByVal caAction As CascadeAction) As String
        Select Case caAction
            Case CascadeAction.NoAction
                Return "NO ACTION"
            Case CascadeAction.Cascade
                Return "CASCADE"
            Case CascadeAction.SetNull
                Return "SET NULL"
            Case CascadeAction.SetDefault
                Return "SET DEFAULT"
            Case Else
                Return "NO ACTION"
        End Select
    End Function

End Class
