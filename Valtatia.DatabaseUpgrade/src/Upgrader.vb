''' -----------------------------------------------------------------------------
''' Project	 : Database Upgrade
''' Class	 : Upgrader
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' This class can be used to create database upgrade scripts to adjust the 
''' current database to the required database
''' </summary>
''' <remarks>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class Upgrader

#Region "Declarations"

    ''' <summary>
    ''' These settings are shared by all Upgrader instances in the process, and in the code here
    ''' they affect only CompareColumn.
    ''' </summary>
    Private Shared _ConvertMoneyToDecimal As Boolean = False
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Should we convert any columns of type MONEY or SMALLMONEY to DECIMAL and 
    ''' what is the precision and scale of that converted column should be.
    ''' </summary>
    ''' <remarks>
    ''' If the upgrader is set to accept such columns then it will assume that no
    ''' conversion is needed. If the upgrader is set to not accept such columns 
    ''' then the local column will be ignored and the required column will be added
    ''' so the data will be lost.
    ''' 
    ''' ConvertMoneyToDecimalPrecision will default to a precision of 12 and the 
    ''' ConvertMoneyToDecimalScale will default to a value of 4. This results in a 
    ''' range of -99,999,999.9999 to 99,999,999.9999 This is a range which should be
    ''' sufficient for most situations. 
    ''' 
    ''' If the database contains columns with values which larger than this range do
    ''' NOT change these defaults without ensuring that the new values are sufficient
    ''' to hold the data on the system.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Property ConvertMoneyToDecimal() As Boolean
        Get
            Return _ConvertMoneyToDecimal
        End Get
        Set(value As Boolean)
            _ConvertMoneyToDecimal = value
        End Set
    End Property

    Private Shared _ConvertMoneyToDecimalPrecision As Integer = 12
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Precision to use for columns converted from MONEY/SMALLMONEY to decimal if
    ''' the ConvertMoneyToDecimal is set to True, see ConvertMoneyToDecimal for more
    ''' details.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Property ConvertMoneyToDecimalPrecision() As Integer
        Get
            Return _ConvertMoneyToDecimalPrecision
        End Get
        Set(value As Integer)
            _ConvertMoneyToDecimalPrecision = value
        End Set
    End Property

    Private Shared _ConvertMoneyToDecimalScale As Integer = 4
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Scale to use for columns converted from MONEY/SMALLMONEY to decimal if
    ''' the ConvertMoneyToDecimal is set to True, see ConvertMoneyToDecimal for more
    ''' details.
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Public Shared Property ConvertMoneyToDecimalScale() As Integer
        Get
            Return _ConvertMoneyToDecimalScale
        End Get
        Set(value As Integer)
            _ConvertMoneyToDecimalScale = value
        End Set
    End Property

#End Region

#Region "Public Events"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Event raised when a column is checked for upgrade.
    ''' </summary>
    ''' <remarls>
    ''' It is envisioned that this event will be used to enable manipulation of 
    ''' data during an upgrade, at a later stage if enough requirement is found.
    ''' For now we will just use it to build specific column change information and
    ''' pass this data to the consumer.
    ''' </remarls>
    ''' -----------------------------------------------------------------------------
    Public Event FieldUpgradeCheck As EventHandler(Of FieldUpgradeCheckEventArgs)

#End Region

#Region "Public Scripts Building"

    ''' <summary>
    ''' The adjusted schema, not the new schema, is passed on as the required schema, so the
    ''' upgrade options decide what the script may change. The overloads without options use a
    ''' new UpgradeOptions with its default settings.
    ''' </summary>
    Public Function GenerateUpgradeScripts(dCurrentSchema As Database, dNewSchema As Database) As List(Of String)

        Dim dAdjustedSchema As Database
        dAdjustedSchema = AdjustDatabaseSchema(dCurrentSchema, dNewSchema)
        Return BuildDatabaseUpgradeScript(dCurrentSchema, dAdjustedSchema, Nothing)

    End Function

    Public Function GenerateUpgradeScripts(dCurrentSchema As Database, dNewSchema As Database, uoOptions As UpgradeOptions) As List(Of String)

        Dim dAdjustedSchema As Database
        dAdjustedSchema = AdjustDatabaseSchema(dCurrentSchema, dNewSchema, uoOptions)
        Return BuildDatabaseUpgradeScript(dCurrentSchema, dAdjustedSchema, Nothing)

    End Function

    ''' <summary>
    ''' The caller owns lstChangeLog. Entries are appended to it, and any entries it already
    ''' holds are kept.
    ''' </summary>
    Public Function GenerateUpgradeScripts(dCurrentSchema As Database, dNewSchema As Database, lstChangeLog As List(Of String)) As List(Of String)

        Dim dAdjustedSchema As Database
        dAdjustedSchema = AdjustDatabaseSchema(dCurrentSchema, dNewSchema)
        Return BuildDatabaseUpgradeScript(dCurrentSchema, dAdjustedSchema, lstChangeLog)

    End Function

    Public Function GenerateUpgradeScripts(dCurrentSchema As Database, dNewSchema As Database, lstChangeLog As List(Of String), uoOptions As UpgradeOptions) As List(Of String)

        Dim dAdjustedSchema As Database
        dAdjustedSchema = AdjustDatabaseSchema(dCurrentSchema, dNewSchema, uoOptions)
        Return BuildDatabaseUpgradeScript(dCurrentSchema, dAdjustedSchema, lstChangeLog)

    End Function

#End Region

#Region "Public Datababase Adjusters"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Called to check the local database definition and see how much needs to be 
    ''' done to get it to match the required schema
    ''' </summary>
    ''' <param name="dLocal">
    ''' A <see cref="Database" /> object which represents the local schema
    ''' </param>
    ''' <param name="dRequired">
    ''' A <see cref="Database" /> object representing the required schema.
    ''' </param>
    ''' <remarls>
    ''' Loop through all the tables and columns and match up the required with the 
    ''' local. Build a new local schema which will be identical in structure to the 
    ''' required database. Then using that database build the upgrade script for the
    ''' database.
    ''' </remarls>
    ''' -----------------------------------------------------------------------------
    Public Function AdjustDatabaseSchema(ByVal dLocal As Database, ByVal dRequired As Database) As Database

        Return AdjustDatabaseSchema(dLocal, dRequired, New UpgradeOptions())

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Called to check the local database definition and see how much needs to be 
    ''' done to get it to match the required schema
    ''' </summary>
    ''' <param name="dLocal">
    ''' A <see cref="Database" /> object which represents the local schema
    ''' </param>
    ''' <param name="dRequired">
    ''' A <see cref="Database" /> object representing the required schema.
    ''' </param>
    ''' <param name="uoOptions">
    ''' An <see cref="UpgradeOptions" /> object containing the user required upgrade
    ''' options
    ''' </param>
    ''' <remarls>
    ''' Loop through all the tables and columns and match up the required with the 
    ''' local. Build a new local schema which will be identical in structure to the 
    ''' required database. Then using that database build the upgrade script for the
    ''' database.
    ''' </remarls>
    ''' -----------------------------------------------------------------------------
    Public Function AdjustDatabaseSchema(ByVal dLocal As Database, ByVal dRequired As Database, uoOptions As UpgradeOptions) As Database

        Dim dReturn As Database

        dReturn = New Database

        ' The result holds only the required tables that were found locally, plus any new ones
        ' when TablesAddNew is on. Local-only tables are left out, and the script builder
        ' walks only this result, so no statement ever touches them.
        For Each tRequired As Table In dRequired.Tables

            Dim blnFound As Boolean

            blnFound = False
            For Each tLocal As Table In dLocal.Tables
                If tLocal.TableName.Equals(tRequired.TableName, StringComparison.OrdinalIgnoreCase) Then
                    dReturn.Tables.Add(AdjustTableSchema(tLocal, tRequired, uoOptions))
                    blnFound = True
                    Exit For
                End If
            Next

            'Now if the table was not found, add it if required.
            If blnFound = False AndAlso uoOptions.TablesAddNew Then
                ' The required Table instance itself goes into the result, so the CREATE
                ' statement later uses its full definition, including keys and indexes.
                dReturn.Tables.Add(tRequired)
            End If

        Next

        Return dReturn

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Builds a table object which is the same as the LOCAL table but which should 
    ''' be identical to the REQUIRED table.
    ''' </summary>
    ''' <param name="tLocal">
    ''' The local version of the table definition
    ''' </param>
    ''' <param name="tRequired">
    ''' The required version of the table definition
    ''' </param>
    ''' <param name="uoOptions">
    ''' An <see cref="UpgradeOptions" /> object containing the user required upgrade
    ''' options
    ''' </param>
    ''' <returns>
    ''' A new table object representing what the local table should look like after 
    ''' an upgrade.
    ''' </returns>
    ''' <remarks>
    ''' This function parses throught the required columns, primary keys and indexes
    ''' and finds the matching items in the local database. Any items not found are 
    ''' added directly from the required table, which may later be overridden if the
    ''' local database is missing a column which is also a primary key which already
    ''' contains data.
    ''' 
    ''' The current local database schema is referred to each time the checks are 
    ''' done since it may vary.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function AdjustTableSchema(ByVal tLocal As Table,
                                       ByVal tRequired As Table,
                                       uoOptions As UpgradeOptions) As Table

        Dim tReturn As Table

        tReturn = New Table
        tReturn.TableName = tRequired.TableName

        'First we check for new and existing fields.
        Dim blnFound As Boolean
        ' Columns follow the order of the required table. Columns that exist only locally are
        ' left out, and BuildTableModifyScript walks only required columns, so no DROP COLUMN
        ' is ever generated.
        For Each cRequired As Column In tRequired.Columns

            blnFound = False
            For Each cLocal As Column In tLocal.Columns
                If cLocal.FieldName.Equals(cRequired.FieldName, StringComparison.OrdinalIgnoreCase) Then
                    tReturn.Columns.Add(AdjustColumnSchema(tRequired, cLocal, cRequired, uoOptions))
                    blnFound = True
                    Exit For
                End If
            Next

            'Now if the column was not found, add it if required.
            If blnFound = False AndAlso uoOptions.ColumnsAddNew Then
                ' A missing column is added with the required definition as it stands. With
                ' ColumnsAddNew off, the column is absent from the adjusted table and no ADD
                ' is generated.
                tReturn.Columns.Add(cRequired)
            End If

        Next

        'Now we check for new or existing primary keys.
        If uoOptions.PrimaryKeysAddNew Then

            'Loop through the required primary keys and make sure that they are all correct
            For Each strKey As String In tRequired.PrimaryKeys

                ' List.Contains uses a case-sensitive comparison, so two key column names that
                ' differ only in case are both kept.
                If Not tReturn.PrimaryKeys.Contains(strKey) Then
                    tReturn.PrimaryKeys.Add(strKey)
                End If

            Next

        Else

            'Loop through the local primary keys and add the ones which exist on the
            'local table.
            For Each strKey As String In tLocal.PrimaryKeys

                If Not tReturn.PrimaryKeys.Contains(strKey) Then
                    tReturn.PrimaryKeys.Add(strKey)
                End If

            Next

        End If

        'Next check if we have to remove any old unused primary key columns.
        If uoOptions.PrimaryKeysRemoveOld Then

            'Loop through the returned table and take out any columns which do not exist 
            'on the required.
            Dim lstRemoveKeys As List(Of String)
            lstRemoveKeys = New List(Of String)

            ' Removals are collected first and applied afterwards, because removing from
            ' PrimaryKeys while enumerating it would throw.
            For Each strKey As String In tReturn.PrimaryKeys
                If Not tRequired.PrimaryKeys.Contains(strKey) Then
                    lstRemoveKeys.Add(strKey)
                End If
            Next

            'Remove all the columns which we do not require
            For Each strRemoveKey As String In lstRemoveKeys
                tReturn.PrimaryKeys.Remove(strRemoveKey)
            Next

        End If

        'Next we check for new and existing indexes.
        For Each iRequired As Index In tRequired.Indexes

            blnFound = False
            For Each iLocal As Index In tLocal.Indexes
                If iLocal.IndexName.Equals(iRequired.IndexName, StringComparison.OrdinalIgnoreCase) Then
                    tReturn.Indexes.Add(AdjustIndexSchema(iLocal, iRequired, uoOptions))
                    blnFound = True
                    Exit For
                End If
            Next

            'Now if the index was not found, add it if required.
            If blnFound = False AndAlso uoOptions.IndexesAddNew Then
                tReturn.Indexes.Add(iRequired)
            End If

        Next

        'Next we have to loop through and check if there are any old indexes which are not
        'in the new version.
        If uoOptions.IndexesRemoveOld Then

            Dim lstRemove As List(Of Index)
            lstRemove = New List(Of Index)

            For Each iLocal As Index In tLocal.Indexes
                blnFound = False
                For Each iRequired As Index In tRequired.Indexes
                    If iLocal.IndexName.Equals(iRequired.IndexName, StringComparison.OrdinalIgnoreCase) Then
                        blnFound = True
                        Exit For
                    End If
                Next

                'If we could not find the index then add it to the list of indexes to delete.
                If blnFound = False Then
                    lstRemove.Add(iLocal)
                End If

            Next

            ' The old indexes are left out of the adjusted table, and BuildTableModifyScript
            ' drops every local index that the adjusted table no longer lists.

            'Copy the original indexes into the returned table
        Else
            For Each iLocal As Index In tLocal.Indexes
                blnFound = False
                For Each iTemp As Index In tReturn.Indexes
                    If iLocal.IndexName.Equals(iTemp.IndexName, StringComparison.OrdinalIgnoreCase) Then
                        blnFound = True
                        Exit For
                    End If
                Next

                'Now if the index was not found, add it.
                If blnFound = False Then
                    ' With IndexesRemoveOld off, local-only indexes are carried into the
                    ' adjusted table so that it still lists them. Lookup is by index name
                    ' without regard to case, so an index already taken from the required
                    ' table is not added twice.
                    tReturn.Indexes.Add(iLocal)
                End If
            Next

        End If

        'Next we check for new or existing foreign keys.
        For Each fkRequired As ForeignKey In tRequired.ForeignKeys

            blnFound = False
            For Each fkLocal As ForeignKey In tLocal.ForeignKeys
                If fkLocal.Name.Equals(fkRequired.Name, StringComparison.OrdinalIgnoreCase) Then

                    ' With ForeignKeysAdjustExisting off, the local key is kept unchanged, so
                    ' CompareForeignKey later finds no difference and the key is not rebuilt.
                    If uoOptions.ForeignKeysAdjustExisting = True Then
                        tReturn.ForeignKeys.Add(AdjustForignKey(fkLocal, fkRequired, uoOptions))
                    Else
                        tReturn.ForeignKeys.Add(fkLocal)
                    End If

                    blnFound = True
                    Exit For
                End If
            Next

            'Now if the foreign key was not found, add it if required.
            If blnFound = False AndAlso uoOptions.ForeignKeysAddNew Then
                tReturn.ForeignKeys.Add(fkRequired)
            End If

        Next

        'Finally check for obsolete foreign keys
        If uoOptions.ForeignKeysRemoveOld Then

            Dim lstRemove As List(Of ForeignKey)
            lstRemove = New List(Of ForeignKey)

            For Each fkLocal As ForeignKey In tLocal.ForeignKeys
                blnFound = False
                For Each fkRequired As ForeignKey In tRequired.ForeignKeys
                    If fkLocal.Name.Equals(fkRequired.Name, StringComparison.OrdinalIgnoreCase) Then
                        blnFound = True
                        Exit For
                    End If
                Next

                'If we could not find the key then add it to the list of keys to delete.
                If blnFound = False Then
                    lstRemove.Add(fkLocal)
                End If

            Next

            ' The old keys stay in the local schema, which the key manager is built from, and
            ' are left out of the adjusted table, so GetKeysToDrop emits their drops.

        Else
            For Each fkLocal As ForeignKey In tLocal.ForeignKeys
                blnFound = False
                For Each fkTemp As ForeignKey In tReturn.ForeignKeys
                    If fkLocal.Name.Equals(fkTemp.Name, StringComparison.OrdinalIgnoreCase) Then
                        blnFound = True
                        Exit For
                    End If
                Next

                'Now if the foreign key was not found, add it.
                If blnFound = False Then
                    ' With ForeignKeysRemoveOld off, local-only keys are copied into the
                    ' adjusted table. GetKeysToDrop compares against the adjusted schema, so
                    ' keeping them here is what stops a drop statement from being generated
                    ' for them. With the option on they are left out of the result, and
                    ' GetKeysToDrop then emits their drops.
                    tReturn.ForeignKeys.Add(fkLocal)
                End If
            Next
        End If

        Return tReturn

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Checks the version of the local column against the required column and 
    ''' returns a new local column which reflects the state to which the local 
    ''' column should be adjusted to correspond to the required column.
    ''' </summary>
    ''' <param name="tRequired">
    ''' The required <see cref="Table" /> which holds the column
    ''' </param>
    ''' <param name="cLocal">
    ''' The local <see cref="Column" /> to be checked
    ''' </param>
    ''' <param name="cRequired">
    ''' The required <see cref="Column" /> to which the local column is to be compared.
    ''' </param>
    ''' <param name="uoOptions">
    ''' An <see cref="UpgradeOptions" /> object containing the user required upgrade
    ''' options
    ''' </param>
    ''' <returns>
    ''' Returns a new column which should reflect how the local column should look
    ''' after an upgrade.
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function AdjustColumnSchema(ByVal tRequired As Table,
                                        ByVal cLocal As Column,
                                        ByVal cRequired As Column,
                                        uoOptions As UpgradeOptions) As Column

        Dim cReturn As Column

        'Setup the new column
        cReturn = New Column
        cReturn.FieldName = cRequired.FieldName

        'First check if we can change the datatype.
        If uoOptions.ColumnsAlterDataType Then

            ' The data type only ever widens within the known size sequences. A type outside
            ' those sequences is replaced by the required type.
            cReturn.FieldType = CheckDataTypeUpgrade(tRequired.TableName,
                                                     cRequired.FieldName,
                                                     cLocal.FieldType,
                                                     cRequired.FieldType)

            'Check if we have a numeric without decimals which is to become a bigint
            If cLocal.FieldType = "numeric" Then

                If cLocal.FieldTypeParam1.HasValue = True AndAlso cLocal.FieldTypeParam2.HasValue = True Then
                    If cLocal.FieldTypeParam2 = 0 Then
                        If cRequired.FieldType = "bigint" Then
                            cReturn.FieldType = cRequired.FieldType
                        End If
                    End If
                End If

            End If

            'Now check the field parameters
            If cRequired.FieldTypeParam1.HasValue = True Then

                If cLocal.FieldTypeParam1.HasValue = True Then

                    ' A length of -1 on either side wins over any other length and is never
                    ' replaced by a number. Otherwise the larger length is kept. For example,
                    ' local 200 with required 100 gives 200, and local 50 with required 100
                    ' gives 100.
                    If cLocal.FieldTypeParam1 = -1 Then
                        cReturn.FieldTypeParam1 = cLocal.FieldTypeParam1
                    Else

                        If cRequired.FieldTypeParam1 = -1 Then
                            cReturn.FieldTypeParam1 = cRequired.FieldTypeParam1
                        Else

                            If cLocal.FieldTypeParam1 > cRequired.FieldTypeParam1 Then

                                cReturn.FieldTypeParam1 = cLocal.FieldTypeParam1

                            Else
                                cReturn.FieldTypeParam1 = cRequired.FieldTypeParam1
                            End If
                        End If
                    End If
                Else

                    'In this case it is from numeric or from tinyint/int etc.
                    cReturn.FieldTypeParam1 = cRequired.FieldTypeParam1
                End If

            ElseIf cReturn.FieldType <> cRequired.FieldType Then
                ' The wider local type was kept (decimal over money), so its own length or
                ' precision stays with it.
                cReturn.FieldTypeParam1 = cLocal.FieldTypeParam1
            End If

            If cRequired.FieldTypeParam2.HasValue = True Then

                If cLocal.FieldTypeParam2.HasValue = True Then

                    ' The scale follows the same rule as the length: the larger of the local
                    ' and required values is kept, so an upgrade never reduces the scale.
                    If cLocal.FieldTypeParam2 > cRequired.FieldTypeParam2 Then
                        cReturn.FieldTypeParam2 = cLocal.FieldTypeParam2
                    Else

                        cReturn.FieldTypeParam2 = cRequired.FieldTypeParam2
                    End If
                Else
                    cReturn.FieldTypeParam2 = cRequired.FieldTypeParam2
                End If

            ElseIf cReturn.FieldType <> cRequired.FieldType Then
                cReturn.FieldTypeParam2 = cLocal.FieldTypeParam2
            End If

        Else

            ' With ColumnsAlterDataType off, type, length and scale all stay local, so
            ' CompareColumn finds no type difference for this column.
            cReturn.FieldType = cLocal.FieldType
            cReturn.FieldTypeParam1 = cLocal.FieldTypeParam1
            cReturn.FieldTypeParam2 = cLocal.FieldTypeParam2

        End If

        'Next check the default value
        If uoOptions.ColumnsSetDefaultValue Then
            cReturn.DefaultValue = cRequired.DefaultValue
        Else
            cReturn.DefaultValue = cLocal.DefaultValue
        End If

        'Next determine the nullability of the column.
        If cLocal.IsNullable AndAlso Not cRequired.IsNullable AndAlso uoOptions.ColumnsSetNullable Then
            ' A column that is nullable locally stays nullable even when the required column
            ' is not, so no NOT NULL change is generated for a column that may already hold
            ' nulls. Nullability therefore only ever moves from NOT NULL to NULL.
            cReturn.IsNullable = True
        ElseIf uoOptions.ColumnsSetNullable Then
            cReturn.IsNullable = cRequired.IsNullable
        Else
            cReturn.IsNullable = cLocal.IsNullable
        End If

        'Next determine the identity...
        If uoOptions.ColumnsSetIdentity Then
            cReturn.IsIdentity = cRequired.IsIdentity
        Else
            cReturn.IsIdentity = cLocal.IsIdentity
        End If

        ' The event is raised after all adjustments, so handlers see the final values. It is
        ' raised only for columns found in both schemas; new columns do not raise it.
        RaiseEvent FieldUpgradeCheck(Me, New FieldUpgradeCheckEventArgs(tRequired.TableName, cRequired.FieldName, cReturn, cLocal))

        Return cReturn

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Adjusts or replaces the local index with the required version depending on
    ''' the upgrade options provided.
    ''' </summary>
    ''' <param name="iLocal">
    ''' The local version of the index
    ''' </param>
    ''' <param name="iRequired">
    ''' The required version of the index
    ''' </param>
    ''' <param name="uoOptions">
    ''' An <see cref="UpgradeOptions" /> object containing the user required upgrade
    ''' options
    ''' </param>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function AdjustIndexSchema(ByVal iLocal As Index,
                                       ByVal iRequired As Index,
                                       uoOptions As UpgradeOptions) As Index

        Dim iReturn As Index

        iReturn = New Index

        'Check if we should replace the existing index
        If uoOptions.IndexesAdjustExisting = True Then
            ' With IndexesAdjustExisting on, the name, uniqueness and columns all come from
            ' the required index. Otherwise the local index is copied into a new object
            ' unchanged, so CompareIndex then finds no difference.
            iReturn.IndexName = iRequired.IndexName
            iReturn.IsUnique = iRequired.IsUnique
            iReturn.Columns.AddRange(iRequired.Columns)
        Else
            iReturn.IndexName = iLocal.IndexName
            iReturn.IsUnique = iLocal.IsUnique
            iReturn.Columns.AddRange(iLocal.Columns)
        End If

        Return iReturn

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Replaces the local Foreign Key with the required version.
    ''' </summary>
    ''' <param name="fkLocal">
    ''' The local version of the foreign key
    ''' </param>
    ''' <param name="fkRequired">
    ''' The required version of the foreign key
    ''' </param>
    ''' <param name="uoOptions">
    ''' An <see cref="UpgradeOptions" /> object containing the user required upgrade
    ''' options
    ''' </param>
    ''' <returns>
    ''' A new foreign key matching the required version
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function AdjustForignKey(ByVal fkLocal As ForeignKey,
                                     ByVal fkRequired As ForeignKey,
                                     uoOptions As UpgradeOptions) As ForeignKey

        Dim fkReturn As ForeignKey

        fkReturn = New ForeignKey
        ' The result depends only on the required key. The local key and the options are not
        ' read here.
        fkReturn.Name = fkRequired.Name
        fkReturn.ReferencedTableName = fkRequired.ReferencedTableName
        fkReturn.DeleteAction = fkRequired.DeleteAction
        fkReturn.UpdateAction = fkRequired.UpdateAction
        fkReturn.References.AddRange(fkRequired.References)

        Return fkReturn

    End Function

#End Region

#Region "Helper methods"

    Private Function CheckDataTypeUpgrade(ByVal strTable As String,
                                          ByVal strColumn As String,
                                          ByVal strExistingType As String,
                                          ByVal strNewType As String) As String

        'This is the main datatype upgrade routine.
        'When for example changing data types from INT to BIGINT we want to automatically upgrade,
        'but a change which would narrow the existing type keeps the existing type.

        Dim strResult As String

        ' Each call receives the result of the previous one, so a type that was widened in one
        ' family can be checked again in a later family. A family only changes the result when
        ' both types are in it. For example, local "int" with required "smallint" keeps "int",
        ' while local "tinyint" with required "bigint" gives "bigint".
        strResult = CheckDataTypeInSizeSequence(strExistingType, strNewType, {"tinyint", "smallint", "int", "bigint"})
        strResult = CheckDataTypeInSizeSequence(strExistingType, strResult, {"smalldatetime", "datetime", "datetime2"})
        strResult = CheckDataTypeInSizeSequence(strExistingType, strResult, {"char", "nchar"})
        strResult = CheckDataTypeInSizeSequence(strExistingType, strResult, {"varchar", "nvarchar"})
        strResult = CheckDataTypeInSizeSequence(strExistingType, strResult, {"char", "varchar"})
        strResult = CheckDataTypeInSizeSequence(strExistingType, strResult, {"nchar", "nvarchar"})
        strResult = CheckDataTypeInSizeSequence(strExistingType, strResult, {"binary", "varbinary"})
        ' Local "decimal" with required "money" keeps "decimal", because decimal is last in
        ' this sequence.
        strResult = CheckDataTypeInSizeSequence(strExistingType, strResult, {"smallmoney", "money", "decimal"})

        Return strResult

    End Function

    Private Function CheckDataTypeInSizeSequence(ByVal strExistingType As String,
                                                 ByVal strNewType As String,
                                                 ByVal astrSequence() As String) As String

        Dim lstComparison As List(Of String)
        lstComparison = New List(Of String)(astrSequence)

        Dim intExistingIndex As Integer
        Dim intNewIndex As Integer

        ' IndexOf is case-sensitive, so a type name in another case is treated as outside the
        ' sequence, and the new type is returned unchanged.
        intExistingIndex = lstComparison.IndexOf(strExistingType)
        intNewIndex = lstComparison.IndexOf(strNewType)

        If intExistingIndex = -1 OrElse intNewIndex = -1 Then
            Return strNewType
        End If

        ' The existing type is kept whenever it is at the same position as the new type or
        ' further along the sequence, so a change never moves down a sequence.
        If intExistingIndex < intNewIndex Then
            Return strNewType
        Else
            Return strExistingType
        End If

    End Function

#End Region

#Region " Script Building "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Compares the local database to the required database and builds a series of
    ''' SQL statements which will alter the database from the local version to the
    ''' required version.
    ''' </summary>
    ''' <param name="dLocal">
    ''' The local database schema
    ''' </param>
    ''' <param name="dRequired">
    ''' The required database schema
    ''' </param>
    ''' <returns>
    ''' The list of SQL statements
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function BuildDatabaseUpgradeScript(ByVal dLocal As Database, ByVal dRequired As Database, ByVal lstChangeLog As List(Of String)) As List(Of String)

        Dim lstReturn As List(Of String)
        lstReturn = New List(Of String)

        'Here we are using a special ForeignKeyManager object which deals with complex
        'ForeignKey creation and dropping which may arise due to the fact that we may
        'add and drop primary keys, indexes etc. However it appears that we cannot just merely
        'allow the changes to happen automatically. SQL watches for the Foreign key
        'on the primary key so we pretty much have to completely rebuild the table anyway
        'if a datatype needs to change anyway.

        'We currently have to drop all the outgoing foreign keys if we need to add/remove columns
        'to/from the parent table.
        Dim fkmManager As ForeignKeyManager
        ' The manager is built from the local schema, so its known keys are the ones present
        ' before any statement runs. It is shared by every table script below and is updated
        ' as they drop keys, which makes the order of the tables in the adjusted schema part
        ' of what each script sees.
        fkmManager = New ForeignKeyManager(dLocal)

        'First loop through all the tables in the required database.
        'Remember that the dLocal database should already be identical to the 
        'required database in all the tables and columns which existed before.
        'It is just a question of finding the tables and columns which need to be added
        Dim blnFound As Boolean

        For Each tRequired As Table In dRequired.Tables

            'Flag to determine whether we found the table we need.
            blnFound = False

            'Find the equivalent table in the local database
            For Each tLocal As Table In dLocal.Tables

                If tLocal.TableName.Equals(tRequired.TableName, StringComparison.OrdinalIgnoreCase) Then

                    'Ok we have found the equivalent table so we can just dump the table data if required.
                    lstReturn.AddRange(BuildTableUpgradeScript(tLocal, tRequired, fkmManager, lstChangeLog))
                    blnFound = True
                    Exit For
                End If

            Next

            'If we have not found a table in the local database to match the required database
            'add the table cross from the reqired script so it will match what we need in future.
            'Must include the foreign keys and primary keys in this add though...
            If blnFound = False Then

                If lstChangeLog IsNot Nothing Then
                    ' A table created from scratch is logged as its upper-case name. A
                    ' recreated table is logged the same way. An added column is logged as
                    ' TABLE.COLUMN. Altered columns are not logged.
                    lstChangeLog.Add(tRequired.TableName.ToUpper)
                End If

                ' A new table gets its indexes straight away. Its foreign keys come from the
                ' final GetKeysToAdd pass, because the new table's keys are not in the
                ' manager's known list.
                lstReturn.Add(Sql.GenerateAddTable(tRequired, True, Nothing))

                For Each iRequired As Index In tRequired.Indexes
                    lstReturn.Add(Sql.GenerateAddIndex(tRequired, iRequired))
                Next

            End If

        Next

        'Write out any statements to drop the remaining required keys
        For Each tkpDrop As TableKeyPair In fkmManager.GetKeysToDrop(dRequired)
            ' GetKeysToDrop reads the manager after all table scripts have recorded their
            ' drops, so a key already dropped there is not dropped again. Only keys on tables
            ' that are still in the adjusted schema are considered.
            lstReturn.Add(Sql.GenerateDropForeignKey(tkpDrop.Table, tkpDrop.Key))
        Next

        'Write out any new keys
        For Each tkpAdd As TableKeyPair In fkmManager.GetKeysToAdd(dRequired)
            ' GetKeysToAdd returns every key of the adjusted schema that is no longer in the
            ' known list. That covers both brand-new keys and keys that the table scripts
            ' dropped and recorded. These adds run last, after every table, column, primary
            ' key and index statement, so the referenced tables and columns already exist when
            ' each key is created.
            lstReturn.Add(Sql.GenerateAddForeignKey(tkpAdd.Table, tkpAdd.Key))
        Next

        Return lstReturn

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Compares the local table and the required table and returns the SQL 
    ''' statements required to change local table to the version in the required table
    ''' </summary>
    ''' <param name="tLocal">
    ''' The local version of the table
    ''' </param>
    ''' <param name="tRequired">
    ''' The required version of the table
    ''' </param>
    ''' <returns>
    ''' The list of SQL statements
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function BuildTableUpgradeScript(ByVal tLocal As Table,
                                             ByVal tRequired As Table,
                                             ByVal fkmForeignKeys As ForeignKeyManager,
                                             ByVal lstChangeLog As List(Of String)) As List(Of String)

        Dim blnRecreate As Boolean

        'Identity columns require that the table be completely dropped and recreated
        'to allow the identity property to be removed from a column.
        For Each cRequired As Column In tRequired.Columns
            For Each cLocal As Column In tLocal.Columns
                If cLocal.FieldName.Equals(cRequired.FieldName, StringComparison.OrdinalIgnoreCase) Then
                    ' A column that loses or gains its identity property forces a full table
                    ' rebuild, because SQL Server cannot change IDENTITY on an existing column
                    ' with ALTER COLUMN. blnRecreate starts as False, so every other difference
                    ' goes through BuildTableModifyScript.
                    If cLocal.IsIdentity <> cRequired.IsIdentity Then
                        blnRecreate = True
                    End If
                End If
            Next
        Next

        'It appears that if they change the type of a column which is used in foreign keys this needs
        'to be resolved before we can do any other changes. This is due to the fact that
        'we cannot change data types if there are Foreign key constraints on the column.

        'In these cases we can't just create a copy table and migrate the data, so we have no easy recourse
        'but to drop all the foreign keys and reapply them at the conclusion.

        If blnRecreate = True Then
            'If it is a recreate required then just drop and recreate the table
            BuildTableUpgradeScript = BuildTableRecreateScript(tLocal, tRequired, fkmForeignKeys)
            ' A recreated table is logged under its upper-case name, in the same way as a new
            ' table.
            If lstChangeLog IsNot Nothing Then
                lstChangeLog.Add(tRequired.TableName.ToUpper)
            End If
        Else
            'Ok we can actually modify the table in this case..
            BuildTableUpgradeScript = BuildTableModifyScript(tLocal, tRequired, fkmForeignKeys, lstChangeLog)
        End If

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the SQL statements which drop the local table and recreate it as the
    ''' version in the required table, copying the existing data across.
    ''' </summary>
    ''' <param name="tLocal">
    ''' The local version of the table
    ''' </param>
    ''' <param name="tRequired">
    ''' The required version of the table
    ''' </param>
    ''' <returns>
    ''' The list of SQL statements
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function BuildTableRecreateScript(ByVal tLocal As Table,
                                              ByVal tRequired As Table,
                                              ByVal fkmForeignKeys As ForeignKeyManager) As List(Of String)

        'It is not possible to drop an identity column in SQL server. Hence in this situation
        'we have to completely drop and create the table.

        'However once we start modifying the table structure for primary keys then SQL
        'ties the key creation and dropping to Foreign key existence. Hence in these
        'cases we have to drop all the outgoing foreign keys first.

        'Drop and recreate the table.
        Dim lstReturn As List(Of String)
        lstReturn = New List(Of String)

        'Firstly we need to drop all the outgoing foreign key references
        For Each fkLocal As ForeignKey In tLocal.ForeignKeys
            ' The outgoing keys are dropped first because the old table is dropped further
            ' down and cannot be dropped while it still holds its keys. Recording each drop
            ' makes the final GetKeysToAdd pass add the adjusted table's keys back.
            lstReturn.Add(Sql.GenerateDropForeignKey(tLocal, fkLocal))
            fkmForeignKeys.RecordKeyDropped(tLocal, fkLocal)
        Next

        'Also get the update manager to drop all incoming foreign keys and alter references as required.
        For Each tkpTable As TableKeyPair In fkmForeignKeys.GetKeysReferencingTable(tLocal)
            ' Every key that points at this table is dropped, whatever columns it uses,
            ' because the table itself is dropped and renamed. Recording each drop makes the
            ' final GetKeysToAdd pass re-create those keys against the renamed table.
            lstReturn.Add(Sql.GenerateDropForeignKey(tkpTable.Table, tkpTable.Key))
            fkmForeignKeys.RecordKeyDropped(tkpTable.Table, tkpTable.Key)
        Next

        'Now that we have removed all the foreign key references to and from this table
        'we can drop and re-create the table.
        Dim strTempTableName As String
        Dim guidTemp As Guid
        ' A new GUID as the temporary table name keeps the copy from clashing with any
        ' existing table. The temporary table is renamed to the required name once the old
        ' table has been dropped.
        guidTemp = Guid.NewGuid
        strTempTableName = guidTemp.ToString

        'Now we can just go ahead and drop and recreate the table. 
        'Add the new table as a temporary table name and go across and copy all the data from the old table
        lstReturn.Add(Sql.GenerateAddTable(tRequired, False, strTempTableName))
        lstReturn.Add("ALTER TABLE [" & EscapeTableName(strTempTableName) & "] SET (LOCK_ESCALATION = TABLE);")

        'Now check if we want to enable explicit inserts for any identity column...
        If tRequired.Columns.Any(Function(c) c.IsIdentity = True) Then
            ' IDENTITY_INSERT must be ON so the copy can write the existing identity values
            ' into the new table. Without it, rows would get new identity numbers and any
            ' references to the old values would break.
            lstReturn.Add("SET IDENTITY_INSERT [" & EscapeTableName(strTempTableName) & "] ON;")
        End If

        'Now add the script to get the data across into the new table.
        lstReturn.Add(Sql.GenerateTableDataCopy(tLocal, tRequired, True, Nothing, strTempTableName))

        'Disable the identity insert
        If tRequired.Columns.Any(Function(c) c.IsIdentity = True) Then
            ' SQL Server allows IDENTITY_INSERT ON for only one table per session, so it is
            ' switched off before any later statement needs it for another table.
            lstReturn.Add("SET IDENTITY_INSERT [" & EscapeTableName(strTempTableName) & "] OFF;")
        End If

        'Drop the old table
        lstReturn.Add("DROP TABLE [" & EscapeTableName(tLocal.TableName) & "];")

        'Rename the new table
        lstReturn.Add("EXECUTE sp_rename N'" & EscapeTableNameForQuotedString(strTempTableName) & "', N'" & EscapeTableNameForQuotedString(tRequired.TableName) & "', 'OBJECT';")

        'Add any primary key/indexes
        If tRequired.PrimaryKeys.Count > 0 Then
            ' The primary key and the indexes are created after the rename so they are built
            ' against the final table name.
            lstReturn.Add(Sql.GenerateAddPrimaryKeyConstraint(tRequired))
        End If

        For Each iRequired As Index In tRequired.Indexes
            lstReturn.Add(Sql.GenerateAddIndex(tRequired, iRequired))
        Next

        'Return the sqls
        Return lstReturn

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Compares the local table and the required table and returns the SQL 
    ''' statements required to change local table to the version in the required table
    ''' </summary>
    ''' <param name="tLocal">
    ''' The local version of the table
    ''' </param>
    ''' <param name="tRequired">
    ''' The required version of the table
    ''' </param>
    ''' <returns>
    ''' The list of SQL statements
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function BuildTableModifyScript(ByVal tLocal As Table,
                                            ByVal tRequired As Table,
                                            ByVal fkmForeignKeys As ForeignKeyManager,
                                            ByVal lstChangeLog As List(Of String)) As List(Of String)

        Dim lstReturn As List(Of String)
        lstReturn = New List(Of String)

        'Flag to determine whether we found the matching column
        Dim blnFound As Boolean
        ' blnKeyOK is reused for the primary key, index and foreign key checks, and each check
        ' sets it before reading it.
        Dim blnKeyOK As Boolean

        'First we generate the add columns and the alter the data type of the columns.
        Dim lstChangedColumns As List(Of Column)
        lstChangedColumns = New List(Of Column)

        'Find the equivalent column in the local table and generate an alter statement
        'if the columns differ, or an add statement if the column is not present.
        For Each cRequired As Column In tRequired.Columns

            'Flag to determine whether we found the column we need.
            blnFound = False

            'Try to find the equivalent column in the local table
            For Each cLocal As Column In tLocal.Columns

                If cLocal.FieldName.Equals(cRequired.FieldName, StringComparison.OrdinalIgnoreCase) Then

                    'Now compare the two columns to see if they are the equivalent.
                    If CompareColumn(cLocal, cRequired) = False Then

                        lstReturn.Add(Sql.GenerateAlterColumn(tRequired, cRequired))

                        ' A changed column is kept so that foreign keys and indexes that use
                        ' it can be dropped before the alter and rebuilt afterwards.
                        lstChangedColumns.Add(cRequired)
                    End If

                    blnFound = True
                    Exit For
                End If

            Next

            'If we have not found a column in the local database to match the required database
            'add a new column
            If blnFound = False Then

                'Only add this error item to the list if we are actually adding it here because it is not present.
                If lstChangeLog IsNot Nothing Then
                    ' Only columns that are missing locally are logged. Columns that are
                    ' altered in place are not.
                    lstChangeLog.Add(tRequired.TableName.ToUpper & "." & cRequired.FieldName.ToUpper)
                End If

                lstReturn.Add(CStr(Sql.GenerateAddColumn(tRequired, cRequired)))

                'Need to pass this changed column to the fk manager so that it can handle any complex changes to the
                'foreign keys required.
                lstChangedColumns.Add(cRequired)
            End If

        Next

        'Now we have to loop through all the changed columns and check if they involve any foreign keys.
        'If so then we have to drop the foreign keys before those other constraints can be set up.
        For Each cChanged As Column In lstChangedColumns

            'Also get the update manager to drop all incoming foreign keys and alter references as required.
            For Each tkpTable As TableKeyPair In fkmForeignKeys.GetKeysReferencingColumn(tLocal, cChanged)
                ' Inserting at position 0 puts the drop ahead of every ALTER COLUMN and ADD
                ' COLUMN already in the list. SQL Server will not alter a column that a
                ' foreign key references while that key exists. The dropped key is recorded so
                ' that GetKeysToAdd re-creates it after all tables are done.
                lstReturn.Insert(0, Sql.GenerateDropForeignKey(tkpTable.Table, tkpTable.Key))
                fkmForeignKeys.RecordKeyDropped(tkpTable.Table, tkpTable.Key)
            Next

        Next

        'Now we have to check if the primary key has actually changed.
        blnKeyOK = True

        'Loop through the required primary keys and make sure that all the columns exist in the local db.
        For Each strColumn As String In tRequired.PrimaryKeys
            ' The two loops check containment in both directions, so a key counts as unchanged
            ' when both sides hold the same column names in any order and in any case.
            blnFound = False
            For Each strLocalColumn As String In tLocal.PrimaryKeys
                If strLocalColumn.Equals(strColumn, StringComparison.OrdinalIgnoreCase) Then
                    blnFound = True
                    Exit For
                End If
            Next

            'Now if we have not been able to find a column then we need to alter the primary key.
            If blnFound = False Then
                blnKeyOK = False
                Exit For
            End If
        Next

        'Loop through the local primary keys and make sure that all the columns exist in the required db.
        If blnKeyOK = True Then

            For Each strColumn As String In tLocal.PrimaryKeys
                blnFound = False
                For Each strRequiredColumn As String In tRequired.PrimaryKeys
                    If strRequiredColumn.Equals(strColumn, StringComparison.OrdinalIgnoreCase) Then
                        blnFound = True
                        Exit For
                    End If
                Next

                'Now if we have not been able to find a column then we need to alter the primary key.
                If blnFound = False Then
                    blnKeyOK = False
                    Exit For
                End If
            Next
        End If

        'Now if the keys were found to be not identical then we drop and recreate the keys.
        If blnKeyOK = False Then
            'Drop and recreate the primary key.
            If tLocal.PrimaryKeys IsNot Nothing AndAlso tLocal.PrimaryKeys.Count > 0 Then
                ' The local key is dropped before the required key is added, because a table
                ' can have only one primary key constraint.
                lstReturn.Add(Sql.GenerateDropPrimareKeyConstraint(tLocal))
            End If

            If tRequired.PrimaryKeys IsNot Nothing AndAlso tRequired.PrimaryKeys.Count > 0 Then
                lstReturn.Add(Sql.GenerateAddPrimaryKeyConstraint(tRequired))
            End If
        End If

        'Local indexes that the adjusted table no longer lists are obsolete (IndexesRemoveOld).
        For Each iLocal As Index In tLocal.Indexes
            If Not tRequired.Indexes.Any(Function(i) i.IndexName.Equals(iLocal.IndexName, StringComparison.OrdinalIgnoreCase)) Then
                lstReturn.Insert(0, Sql.GenerateDropIndex(tLocal, iLocal))
            End If
        Next

        'Secondly we loop through and drop or create the new indexes.
        For Each iRequired As Index In tRequired.Indexes

            blnFound = False
            For Each iLocal As Index In tLocal.Indexes
                ' Indexes are matched by name without regard to case. Local indexes with no
                ' required counterpart are not dropped here.
                If iLocal.IndexName.Equals(iRequired.IndexName, StringComparison.OrdinalIgnoreCase) Then
                    'If we have found the matching index, check for comparability

                    'Unless we have deleted a column we use the index it is the same as the required index.
                    blnKeyOK = CompareIndex(iLocal, iRequired)

                    'We have to drop and add the index if there is a problem primarily because when we drop this column we will
                    'destroy it, so it will not exist for the index to fail on, in that case we have to drop the index before 
                    'droppping the column.
                    If blnKeyOK = True Then
                        'If the index uses any of the changed columns it has to be dropped and recreated.
                        For Each cChanged As Column In lstChangedColumns
                            If iLocal.HasColumn(cChanged.FieldName) Then
                                blnKeyOK = False
                                Exit For
                            End If
                        Next
                    End If

                    If blnKeyOK = False Then
                        ' The drop goes to the front of the list so it runs before the column
                        ' is altered, and the add goes to the end so it runs after. An index
                        ' is rebuilt when its definition differs or when it covers any column
                        ' that this table script adds or alters.
                        lstReturn.Insert(0, Sql.GenerateDropIndex(tRequired, iLocal))
                        lstReturn.Add(Sql.GenerateAddIndex(tRequired, iRequired))
                    End If

                    blnFound = True
                    Exit For
                End If
            Next

            'Now if the index was not found, add it.
            If blnFound = False Then
                lstReturn.Add(Sql.GenerateAddIndex(tRequired, iRequired))
            End If

        Next

        'Lastly we generate the Add and Drop Foreign Keys. 
        'First we need to check if we have to drop any keys on the local version of the table
        For Each fkRequired As ForeignKey In tRequired.ForeignKeys

            For Each fkLocal As ForeignKey In tLocal.ForeignKeys
                If fkLocal.Name.Equals(fkRequired.Name, StringComparison.OrdinalIgnoreCase) Then

                    'If we hav found the matching Foreign key, check for comparability
                    blnKeyOK = CompareForeignKey(fkLocal, fkRequired)

                    'If the required and local key do not match and the local key has not already been dropped
                    'from the current local version of this table then we have to drop the key.
                    If blnKeyOK = True OrElse fkmForeignKeys.DoesKeyStillExist(tLocal, fkLocal) = False Then
                        ''...continue all good...'
                    Else
                        'Drop and recreate the Foreign Key and register the table name from which we dropped the key.
                        lstReturn.Insert(0, Sql.GenerateDropForeignKey(tLocal, fkLocal))
                        ' Recording the drop takes the key out of the known list. The final
                        ' GetKeysToAdd pass then adds the required version back, and a later
                        ' table script will not drop it again.
                        fkmForeignKeys.RecordKeyDropped(tLocal, fkLocal)
                    End If
                    Exit For
                End If
            Next
        Next

        'Return the sqls
        Return lstReturn

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Compares the two columns to see if they have the same definitions
    ''' </summary>
    ''' <param name="cLocal">
    ''' The local version of the column
    ''' </param>
    ''' <param name="cRequired">
    ''' The required version of the column
    ''' </param>
    ''' <returns>
    ''' Returns True if the columns are identical OTHERWISE returns false
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function CompareColumn(ByVal cLocal As Column, ByVal cRequired As Column) As Boolean

        'OK we don't need to compare names since what we are doing here is comparing the properties of matching columns.
        Dim strType1 As String
        Dim intTypeLen1 As System.Nullable(Of Integer)
        Dim intTypeScale1 As System.Nullable(Of Integer)
        Dim strType2 As String
        Dim intTypeLen2 As System.Nullable(Of Integer)
        Dim intTypeScale2 As System.Nullable(Of Integer)

        strType1 = cLocal.FieldType
        intTypeLen1 = cLocal.FieldTypeParam1
        intTypeScale1 = cLocal.FieldTypeParam2
        strType2 = cRequired.FieldType
        intTypeLen2 = cRequired.FieldTypeParam1
        intTypeScale2 = cRequired.FieldTypeParam2

        'If we have convert money to decimal set to true then all columns of type
        'money/smallmoney are compared as DECIMAL with the configured precision and scale.
        If ConvertMoneyToDecimal = True Then
            ' Both sides are mapped, so a money column on one side and a smallmoney column on
            ' the other compare equal once both become decimal with the same precision and
            ' scale.
            If strType1.Equals("money", StringComparison.OrdinalIgnoreCase) _
            OrElse strType1.Equals("smallmoney", StringComparison.OrdinalIgnoreCase) Then
                strType1 = "decimal"
                intTypeLen1 = ConvertMoneyToDecimalPrecision
                intTypeScale1 = ConvertMoneyToDecimalScale
            End If
            If strType2.Equals("money", StringComparison.OrdinalIgnoreCase) _
            OrElse strType2.Equals("smallmoney", StringComparison.OrdinalIgnoreCase) Then
                strType2 = "decimal"
                intTypeLen2 = ConvertMoneyToDecimalPrecision
                intTypeScale2 = ConvertMoneyToDecimalScale
            End If
        End If

        'Next we check the datatype
        If Not strType1 = strType2 Then
            ' Types are compared only after any money types have been mapped to decimal. For
            ' example, with ConvertMoneyToDecimal on and the defaults of 12 and 4, a local
            ' money column and a required decimal(12,4) column compare equal, and no ALTER is
            ' generated.
            Return False
        End If

        'Check identity propertion
        If cLocal.IsIdentity <> cRequired.IsIdentity Then
            Return False
        End If

        'Check nullability
        If cLocal.IsNullable <> cRequired.IsNullable Then
            Return False
        End If

        'Now we compare the length and scale of the types.
        If Not Equals(intTypeLen1, intTypeLen2) Then
            ' Shared Object.Equals on the nullable values treats two empty values as equal and
            ' an empty value against a set one as different. A column with no length therefore
            ' matches only another column with no length.
            Return False
        End If

        ' Default values are not compared, so a change that affects only the default never
        ' produces an ALTER COLUMN.
        If Not Equals(intTypeScale1, intTypeScale2) Then
            Return False
        End If

        ''The column definitions fit.
        Return True

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Compares two indexes to check if they are identical
    ''' </summary>
    ''' <param name="iLocal">
    ''' The local version of the index
    ''' </param>
    ''' <param name="iRequired">
    ''' The required version of the index
    ''' </param>
    ''' <returns>
    ''' Returns True if the indexes are identical OTHERWISE returns false
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function CompareIndex(ByVal iLocal As Index, ByVal iRequired As Index) As Boolean

        If Not iLocal.IsUnique = iRequired.IsUnique Then
            Return False
        End If

        'Now check the count of the columns.
        If Not iLocal.Columns.Count = iRequired.Columns.Count Then
            ' The count check makes the containment test below one-to-one for lists without
            ' repeated names.
            Return False
        End If

        'Now loop through the columns of the required key and check the local has them too.
        For Each strColumn As String In iRequired.Columns
            ' Column order is ignored, so an index on (A, B) matches one on (B, A). The check
            ' uses List.Contains, which is case-sensitive.
            If Not iLocal.Columns.Contains(strColumn) Then
                Return False
            End If
        Next

        'If we made it this far then they must match
        Return True

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Compares to foreign keys to check if they are identical
    ''' </summary>
    ''' <param name="fkLocal">
    ''' The local version of the foreign key
    ''' </param>
    ''' <param name="fkRequired">
    ''' The required version of the foreign key
    ''' </param>
    ''' <returns>
    ''' Returns True if the foreign keys are identical OTHERWISE returns false
    ''' </returns>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Private Function CompareForeignKey(ByVal fkLocal As ForeignKey, ByVal fkRequired As ForeignKey) As Boolean

        'Note that the foreign key names are comparable already since that is what we
        'have used to find the required foreign key

        If Not fkLocal.ReferencedTableName.Equals(fkRequired.ReferencedTableName, StringComparison.OrdinalIgnoreCase) Then
            Return False
        End If

        If Not fkLocal.DeleteAction = fkRequired.DeleteAction Then
            Return False
        End If

        If Not fkLocal.UpdateAction = fkRequired.UpdateAction Then
            Return False
        End If

        'First check that the number of references in each is identical.
        If Not fkLocal.References.Count = fkRequired.References.Count Then
            Return False
        End If

        'Now step through the references and see that the exist in both
        Dim blnFound As Boolean
        ' References are checked in both directions, matching child and referenced column
        ' without regard to case. The key names are not compared here; callers match keys by
        ' name before calling.
        For Each frLocal As ForeignKeyReference In fkLocal.References
            blnFound = False
            For Each frRequired As ForeignKeyReference In fkRequired.References
                If frLocal.ChildColumn.Equals(frRequired.ChildColumn, StringComparison.OrdinalIgnoreCase) AndAlso _
                frLocal.ReferencedColumn.Equals(frRequired.ReferencedColumn, StringComparison.OrdinalIgnoreCase) Then
                    blnFound = True
                    Exit For
                End If
            Next
            If blnFound = False Then
                Return False
            End If
        Next

        'Now step through the required references and see that the exist in both
        For Each frRequired As ForeignKeyReference In fkRequired.References
            blnFound = False
            For Each frLocal As ForeignKeyReference In fkLocal.References
                If frLocal.ChildColumn.Equals(frRequired.ChildColumn, StringComparison.OrdinalIgnoreCase) AndAlso _
                frLocal.ReferencedColumn.Equals(frRequired.ReferencedColumn, StringComparison.OrdinalIgnoreCase) Then
                    blnFound = True
                    Exit For
                End If
            Next
            If blnFound = False Then
                Return False
            End If
        Next

        'If we made it this far then they must match
        Return True

    End Function


#End Region

#Region "ForeignKeyManager Class"

    ''' <summary>
    ''' Tracks which foreign keys exist in the database at each point of the generated script.
    ''' It starts with every key of the local schema. Each key the script drops is taken out
    ''' through RecordKeyDropped, so GetKeysToAdd re-creates it at the end and GetKeysToDrop
    ''' does not drop it a second time. Keys are identified by table name plus key name,
    ''' compared without regard to case.
    ''' </summary>
    Private Class ForeignKeyManager

        Private m_lstKnownKeys As List(Of TableKeyPair)

        Public Sub New(ByVal dDatabase As Database)

            'Setup the known keys
            m_lstKnownKeys = New List(Of TableKeyPair)
            For Each tLoop As Table In dDatabase.Tables
                For Each fkLoop As ForeignKey In tLoop.ForeignKeys
                    m_lstKnownKeys.Add(New TableKeyPair(tLoop, fkLoop))
                Next
            Next

        End Sub

        Public Sub RecordKeyDropped(ByVal tTable As Table, ByVal fkKey As ForeignKey)

            'Loops through and removes the specicifc key
            For Each tkpLoop As TableKeyPair In m_lstKnownKeys
                If tkpLoop.Table.TableName.Equals(tTable.TableName, StringComparison.OrdinalIgnoreCase) Then
                    If tkpLoop.Key.Name.Equals(fkKey.Name, StringComparison.OrdinalIgnoreCase) Then
                        ' Removing an item from m_lstKnownKeys inside a For Each over that
                        ' same list invalidates the enumerator. The Exit For straight after
                        ' the Remove is therefore required, because without it the next
                        ' iteration would throw. Only the first pair that matches on both
                        ' table name and key name is removed.
                        m_lstKnownKeys.Remove(tkpLoop)
                        Exit For
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' The check uses the manager's current list, so it returns False once the key has been
        ''' recorded as dropped.
        ''' </summary>
        Public Function DoesKeyStillExist(ByVal tTable As Table, ByVal fkKey As ForeignKey) As Boolean

            'Checks if the key still exists
            For Each tkpLoop As TableKeyPair In m_lstKnownKeys
                If tkpLoop.Table.TableName.Equals(tTable.TableName, StringComparison.OrdinalIgnoreCase) Then
                    If tkpLoop.Key.Name.Equals(fkKey.Name, StringComparison.OrdinalIgnoreCase) Then
                        Return True
                    End If
                End If
            Next

            Return False

        End Function

        Public Function GetCurrentKeysOnTable(ByVal tTable As Table) As List(Of ForeignKey)

            'This function returns all the FK which we know for this table.
            GetCurrentKeysOnTable = New List(Of ForeignKey)
            For Each tkpLoop As TableKeyPair In m_lstKnownKeys
                If tkpLoop.Table.TableName.Equals(tTable.TableName, StringComparison.OrdinalIgnoreCase) Then
                    GetCurrentKeysOnTable.Add(tkpLoop.Key)
                End If
            Next

        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Returns the list of TableKeyPairs where the key points at the specified
        ''' table as a whole.
        ''' </summary>
        ''' <returns>
        ''' The list of TableKeyPairs
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Function GetKeysReferencingTable(ByVal tTable As Table) As List(Of TableKeyPair)

            ''This function returns the list of TableKeyPairs where the key table points
            ''at the specified TABLE as a whole.
            Dim lstReturn As New List(Of TableKeyPair)

            ' Every known key whose referenced table matches is returned once, whichever of
            ' its columns it uses. The inner loop runs at most once, so a key with no
            ' references is never returned.
            For Each tkpLoop As TableKeyPair In m_lstKnownKeys
                If tkpLoop.Key.ReferencedTableName.Equals(tTable.TableName, StringComparison.OrdinalIgnoreCase) Then

                    For Each frLoop As ForeignKeyReference In tkpLoop.Key.References

                        ' TableKeyPair does not override Equals, so Contains here compares
                        ' instances. The pairs come from the manager's own list, so the same
                        ' key always appears as the same instance.
                        If lstReturn.Contains(tkpLoop) Then
                            'No point adding the same key multiple times just because multiple columns
                            'from the underlying table are used to reference.
                            Exit For
                        End If

                        'Currently we drop all keys, so just have to record that we dropped it.
                        lstReturn.Add(tkpLoop)
                        Exit For
                    Next
                End If
            Next

            Return lstReturn

        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' Returns the list of TableKeyPairs where the key table points at that column
        ''' in the specified table.
        ''' </summary>
        ''' <returns>
        ''' The list of TableKeyPairs
        ''' </returns>
        ''' <remarks>
        ''' </remarks>
        ''' -----------------------------------------------------------------------------
        Public Function GetKeysReferencingColumn(ByVal tTable As Table, ByVal cColumn As Column) As List(Of TableKeyPair)

            'This function returns the list of TableKeyPairs where the key table points
            'at that column in the specified table.
            Dim lstReturn As New List(Of TableKeyPair)

            For Each tkpLoop As TableKeyPair In m_lstKnownKeys
                If tkpLoop.Key.ReferencedTableName.Equals(tTable.TableName, StringComparison.OrdinalIgnoreCase) Then

                    For Each frLoop As ForeignKeyReference In tkpLoop.Key.References

                        ' Only the referenced column is matched. A key whose child column has
                        ' the same name but that points elsewhere is not returned.
                        If frLoop.ReferencedColumn.Equals(cColumn.FieldName, StringComparison.OrdinalIgnoreCase) Then

                            If lstReturn.Contains(tkpLoop) Then
                                'No point adding the same key multiple times just because multiple columns
                                'in the same key are used to reference the column.
                                Exit For
                            End If

                            'Currently we drop all keys, so just have to record that we dropped it.
                            lstReturn.Add(tkpLoop)
                            Exit For
                        End If
                    Next
                End If
            Next

            Return lstReturn

        End Function

        Public Function GetKnownTables() As List(Of String)

            'This function returns all the table names as lower case for which we know there is a table.
            GetKnownTables = New List(Of String)
            For Each tkpLoop As TableKeyPair In m_lstKnownKeys
                ' Names are lower-cased so tables that differ only in case count once. A table
                ' appears only if it holds at least one known foreign key.
                If Not GetKnownTables.Contains(tkpLoop.Table.TableName.ToLower) Then
                    GetKnownTables.Add(tkpLoop.Table.TableName.ToLower)
                End If
            Next

        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' This function returns a list of Keys which we know about in the current 
        ''' database but which need to be dropped since the references do not exist in the 
        ''' required version of the database.
        ''' </summary>
        ''' <param name="dRequired">The required database</param>
        ''' -----------------------------------------------------------------------------
        Public Function GetKeysToDrop(dRequired As Database) As List(Of TableKeyPair)

            'Builds a list of all the tables which are referenced in the required version of the database
            Dim lstTables As New List(Of String)
            For Each tRequired As Table In dRequired.Tables
                lstTables.Add(tRequired.TableName.ToLower)
            Next

            'Builds a list of all the fk's in the required version of the database
            Dim lstRequiredKeys As New List(Of TableKeyPair)
            For Each tRequired As Table In dRequired.Tables
                For Each fkRequired As ForeignKey In tRequired.ForeignKeys
                    lstRequiredKeys.Add(New TableKeyPair(tRequired, fkRequired))
                Next
            Next

            'Now loop through the current list and find the ones which do not exist in the required list.
            Dim blnFound As Boolean

            Dim lstToDrop As New List(Of TableKeyPair)

            For Each tkpLocal As TableKeyPair In m_lstKnownKeys

                'Only check the key if its table is still in the required version of the database.
                If lstTables.Contains(tkpLocal.Table.TableName.ToLower) Then
                    ' Keys on tables that are absent from the required schema are skipped, so
                    ' no drop statement is generated for them.
                    blnFound = False
                    For Each tkpRequired As TableKeyPair In lstRequiredKeys
                        If tkpLocal.Table.TableName.Equals(tkpRequired.Table.TableName, StringComparison.OrdinalIgnoreCase) Then
                            If tkpLocal.Key.Name.Equals(tkpRequired.Key.Name, StringComparison.OrdinalIgnoreCase) Then
                                blnFound = True
                                Exit For
                            End If
                        End If
                    Next
                    If Not blnFound Then
                        lstToDrop.Add(tkpLocal)
                    End If
                End If
            Next

            Return lstToDrop

        End Function

        ''' -----------------------------------------------------------------------------
        ''' <summary>
        ''' This function returns a list of Keys which we know about in the required 
        ''' database but which need to be added and do not exist in the local version
        ''' of the database.
        ''' </summary>
        ''' <param name="dRequired">The required database</param>
        ''' -----------------------------------------------------------------------------
        Public Function GetKeysToAdd(dRequired As Database) As List(Of TableKeyPair)

            'Builds a list of all the fk's in the required version of the database
            Dim lstRequiredKeys As New List(Of TableKeyPair)
            For Each tRequired As Table In dRequired.Tables
                For Each fkRequired As ForeignKey In tRequired.ForeignKeys
                    lstRequiredKeys.Add(New TableKeyPair(tRequired, fkRequired))
                Next
            Next

            'Now loop through the required list and find the ones which do not exist in the current list.
            Dim blnFound As Boolean

            Dim lstToAdd As New List(Of TableKeyPair)

            ' Matching uses table name plus key name only. A required key whose definition
            ' differs from a local key of the same name is not added here unless a table
            ' script dropped and recorded it first.
            For Each tkpRequired As TableKeyPair In lstRequiredKeys
                blnFound = False
                For Each tkpLocal As TableKeyPair In Me.m_lstKnownKeys
                    If tkpLocal.Table.TableName.Equals(tkpRequired.Table.TableName, StringComparison.OrdinalIgnoreCase) Then
                        If tkpLocal.Key.Name.Equals(tkpRequired.Key.Name, StringComparison.OrdinalIgnoreCase) Then
                            blnFound = True
                            Exit For
                        End If
                    End If
                Next
                If Not blnFound Then
                    lstToAdd.Add(tkpRequired)
                End If
            Next

            Return lstToAdd

        End Function

    End Class

#End Region

#Region "TableKeyPair Class"

    ''' <summary>
    ''' Pairs a table with one of its foreign keys. Equality is by instance, because Equals is
    ''' not overridden.
    ''' </summary>
    Private Class TableKeyPair

        Public Table As Table
        Public Key As ForeignKey

        Public Sub New(ByVal tTable As Table, ByVal fkKey As ForeignKey)
            Me.Table = tTable
            Me.Key = fkKey
        End Sub

    End Class

#End Region

End Class
