' Maps rows of the PosKitItemExclude table to objects and back, with single-row SQL commands and
' set-based bulk operations, each offered in a blocking and a Task-based form. Loading builds a
' command through CreateSelect or CreateCount, then turns each reader row into an object through a
' constructor that reads columns either by fixed position or through an Ordinals lookup. Each
' object tracks IsNew and IsDirty: Save inserts new objects, updates dirty ones and clears both
' flags afterwards. List saves, syncs and deletes create a #Source temp table on the caller's
' connection, fill it with SqlBulkCopy, run one MERGE or DELETE join against the real table, then
' drop #Source. Every command uses the caller's connection and optional transaction, so the
' connection must already be open and the transaction must belong to it.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Data.SqlClient



''' <summary>
''' Setters raise PropertyChanged only when the incoming value differs from the stored one, so
''' assigning an unchanged value neither fires an event nor marks the record dirty.
''' </summary>
Public Class DbPcsPosKitItemExclude
    Implements ComponentModel.INotifyPropertyChanged
    ''' <summary>
    ''' CommandTimeout is in seconds, so 30 allows 30 seconds per command.
    ''' SqlBulkCopy uploads do not use this value; they keep their own BulkCopyTimeout.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Name of the extra BIT column in #Source and in the bulk DataTable that carries each record's
    ''' IsDirty flag; the MERGE updates a matched row only where this column is 1.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

#Region " Class Data "
    ''' <summary>
    ''' Primary key; the parameterless constructor assigns a fresh Guid, the positional reader
    ''' constructor always reads it, and the Ordinals constructor leaves it at its default when the
    ''' reader has no key column.
    ''' </summary>
    Private m_gPosKitItemExcludeID As Guid
    ''' <summary>
    ''' For this and the other nullable fields, Nothing is written as DBNull by every parameter and
    ''' DataRow writer, and a DBNull column loads back as Nothing.
    ''' </summary>
    Private m_gPosKitItemID As Guid?
    Private m_strProductCode As String
    Private m_blnPosKitItemExcludeIsActive As Boolean?
    Private m_dPosKitItemExcludeCreated As Date?
    Private m_dPosKitItemExcludeModified As Date?

    ' New and Dirty aren't included in the Load/Save By pattern. 
    ' If you load all fields of the table and they ARE unique keys there's not
    ' really any reason to send the data to the server to update them again.
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by every property setter except the key's, read by Save to choose an UPDATE, and copied
    ''' into the __MODIFIED__ column by SetRowMerge. It is cleared only after a single save or a
    ''' bulk merge finishes without an exception.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ' Escaped SqlNames of all fields of table.
    Public Shared ReadOnly EscapedSelectFields As String() = {
        "[PosKitItemExcludeID]", _
        "[PosKitItemID]", _
        "[ProductCode]", _
        "[PosKitItemExcludeIsActive]", _
        "[PosKitItemExcludeCreated]", _
        "[PosKitItemExcludeModified]"
    }
#End Region

#Region " INotifyPropertyChanged Implementation "
    ''' <summary>
    ''' Raised from RaisePropertyChanged after the backing field and IsDirty have already changed,
    ''' so a handler reading the property sees the new value.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Changing the key raises PropertyChanged but leaves IsDirty unchanged, so an existing record
    ''' whose only change is its key is skipped by Save and by the list Save filter.
    ''' </summary>
    Public Property PosKitItemExcludeID As Guid
        Get
            Return m_gPosKitItemExcludeID
        End Get
        Set(ByVal value As Guid)
            ' Guid.Equals compares by value, so assigning the same key again raises no event.
            If Not m_gPosKitItemExcludeID.Equals(value) Then
                m_gPosKitItemExcludeID = value
                RaisePropertyChanged("PosKitItemExcludeID")
            End If
        End Set
    End Property

    Public Property PosKitItemID As Guid?
        Get
            Return m_gPosKitItemID
        End Get
        Set(ByVal value As Guid?)
            ' Nullable Equals treats two Nothing values as equal and Nothing versus a value as
            ' different, so setting Nothing twice does not mark the record dirty, while Nothing to
            ' any Guid does.
            If Not m_gPosKitItemID.Equals(value) Then
                m_gPosKitItemID = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitItemID")
            End If
        End Set
    End Property

    Public Property ProductCode As String
        Get
            Return m_strProductCode
        End Get
        Set(ByVal value As String)
            ' Two-argument String.Equals accepts Nothing on either side and compares ordinally
            ' with case, so changing "ab" to "AB" marks the record dirty, while Nothing to Nothing
            ' does not.
            If Not String.Equals(m_strProductCode, value) Then
                m_strProductCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("ProductCode")
            End If
        End Set
    End Property

    Public Property PosKitItemExcludeIsActive As Boolean?
        Get
            Return m_blnPosKitItemExcludeIsActive
        End Get
        Set(ByVal value As Boolean?)
            ' Same nullable comparison as the other setters: True to Nothing counts as a change,
            ' Nothing to Nothing does not.
            If Not m_blnPosKitItemExcludeIsActive.Equals(value) Then
                m_blnPosKitItemExcludeIsActive = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitItemExcludeIsActive")
            End If
        End Set
    End Property

    Public Property PosKitItemExcludeCreated As Date?
        Get
            Return m_dPosKitItemExcludeCreated
        End Get
        Set(ByVal value As Date?)
            ' Date equality compares ticks, so a value that differs only by a fraction of a
            ' millisecond still counts as a change and marks the record dirty.
            If Not m_dPosKitItemExcludeCreated.Equals(value) Then
                m_dPosKitItemExcludeCreated = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitItemExcludeCreated")
            End If
        End Set
    End Property

    Public Property PosKitItemExcludeModified As Date?
        Get
            Return m_dPosKitItemExcludeModified
        End Get
        Set(ByVal value As Date?)
            If Not m_dPosKitItemExcludeModified.Equals(value) Then
                m_dPosKitItemExcludeModified = value
                m_blnIsDirty = True
                RaisePropertyChanged("PosKitItemExcludeModified")
            End If
        End Set
    End Property

#End Region

#Region " Constructors "
    ''' <summary>
    ''' Creates an unsaved record: IsNew makes the first Save run an INSERT, IsDirty starts False,
    ''' and every nullable field starts as Nothing, which is written as DBNull.
    ''' </summary>
    Public Sub New()
        ' Required by the compiler, or you can't 'New' an object of this type.

        ' Initialize Primary Keys that are Guid type (if any) to ensure
        ' that they have a non-zero value.
        m_gPosKitItemExcludeID = Guid.NewGuid
        ' This is a New row, so set IsNew to True to ensure Insert on Save
        m_blnIsNew = True

    End Sub

    ''' <summary>
    ''' Reads columns by position 0 to 5, so it only fits readers whose SELECT lists the columns in
    ''' CreateSelect's order, and column 0 must hold a non-null Guid. IsNew and IsDirty stay False,
    ''' so Save does nothing until a setter changes a value.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        m_gPosKitItemExcludeID = CType(drReader(0), Guid)
        ' Each nullable column is tested with IsDBNull first, because converting DBNull to a value
        ' type throws an InvalidCastException.
        m_gPosKitItemID = If(drReader.IsDBNull(1), Nothing, New Guid?(CType(drReader(1), Guid)))
        m_strProductCode = If(drReader.IsDBNull(2), Nothing, CType(drReader(2), String))
        m_blnPosKitItemExcludeIsActive = If(drReader.IsDBNull(3), Nothing, New Boolean?(CType(drReader(3), Boolean)))
        m_dPosKitItemExcludeCreated = If(drReader.IsDBNull(4), Nothing, New Date?(CType(drReader(4), Date)))
        m_dPosKitItemExcludeModified = If(drReader.IsDBNull(5), Nothing, New Date?(CType(drReader(5), Date)))

    End Sub

    ' For loading with Joins
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        ' Each field is read only when its ordinal is not -1, so a query that leaves a column out
        ' leaves that field at its default; nullable columns keep the same IsDBNull guards as the
        ' positional constructor. IsNew and IsDirty stay False here as well.
        With oOrdinals
            ' Key field(s) will have Ordinal>=0 if included in Select/Where
            If .FieldPosKitItemExcludeID > -1 Then
                m_gPosKitItemExcludeID = CType(drReader(.FieldPosKitItemExcludeID), Guid)
            End If
            If .FieldPosKitItemID > -1 Then
                m_gPosKitItemID = If(drReader.IsDBNull(.FieldPosKitItemID), Nothing, New Guid?(CType(drReader(.FieldPosKitItemID), Guid)))
            End If
            If .FieldProductCode > -1 Then
                m_strProductCode = If(drReader.IsDBNull(.FieldProductCode), Nothing, CType(drReader(.FieldProductCode), String))
            End If
            If .FieldPosKitItemExcludeIsActive > -1 Then
                m_blnPosKitItemExcludeIsActive = If(drReader.IsDBNull(.FieldPosKitItemExcludeIsActive), Nothing, New Boolean?(CType(drReader(.FieldPosKitItemExcludeIsActive), Boolean)))
            End If
            If .FieldPosKitItemExcludeCreated > -1 Then
                m_dPosKitItemExcludeCreated = If(drReader.IsDBNull(.FieldPosKitItemExcludeCreated), Nothing, New Date?(CType(drReader(.FieldPosKitItemExcludeCreated), Date)))
            End If
            If .FieldPosKitItemExcludeModified > -1 Then
                m_dPosKitItemExcludeModified = If(drReader.IsDBNull(.FieldPosKitItemExcludeModified), Nothing, New Date?(CType(drReader(.FieldPosKitItemExcludeModified), Date)))
            End If

        End With
    End Sub
#End Region

#Region " Public/Protected Methods "
    ''' <summary>
    ''' Always uses Me as the sender; setters call it after updating the field and IsDirty.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ' Sets the values of stored procedure parameters.
    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        ' Fills parameters by index, so it depends on CreateInsert adding them in the order key,
        ' PosKitItemID, ProductCode, IsActive, Created, Modified. Nothing is turned into
        ' DBNull.Value because a parameter whose Value is Nothing is treated as not supplied
        ' rather than as SQL NULL.
        With scCommand
            .Parameters(0).Value = m_gPosKitItemExcludeID
            ' CObj on .Value gives both branches of If the type Object, so DBNull.Value and the
            ' unwrapped Guid can share one expression.
            .Parameters(1).Value = If(m_gPosKitItemID Is Nothing, DBNull.Value, CObj(m_gPosKitItemID.Value))
            .Parameters(2).Value = If(m_strProductCode Is Nothing, DBNull.Value, CType(m_strProductCode, Object))
            .Parameters(3).Value = If(m_blnPosKitItemExcludeIsActive Is Nothing, DBNull.Value, CObj(m_blnPosKitItemExcludeIsActive.Value))
            .Parameters(4).Value = If(m_dPosKitItemExcludeCreated Is Nothing, DBNull.Value, CObj(m_dPosKitItemExcludeCreated.Value))
            .Parameters(5).Value = If(m_dPosKitItemExcludeModified Is Nothing, DBNull.Value, CObj(m_dPosKitItemExcludeModified.Value))
        End With
    End Sub

    ''' <summary>
    ''' Uses the same index order as CreateUpdate's parameter list, which starts with the key used
    ''' in the WHERE clause; the key is not nullable, so it is assigned directly.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        With scCommand
            .Parameters(0).Value = m_gPosKitItemExcludeID
            .Parameters(1).Value = If(m_gPosKitItemID Is Nothing, DBNull.Value, CObj(m_gPosKitItemID.Value))
            .Parameters(2).Value = If(m_strProductCode Is Nothing, DBNull.Value, CType(m_strProductCode, Object))
            .Parameters(3).Value = If(m_blnPosKitItemExcludeIsActive Is Nothing, DBNull.Value, CObj(m_blnPosKitItemExcludeIsActive.Value))
            .Parameters(4).Value = If(m_dPosKitItemExcludeCreated Is Nothing, DBNull.Value, CObj(m_dPosKitItemExcludeCreated.Value))
            .Parameters(5).Value = If(m_dPosKitItemExcludeModified Is Nothing, DBNull.Value, CObj(m_dPosKitItemExcludeModified.Value))
        End With
    End Sub

    ''' <summary>
    ''' CreateDelete's command has only the key parameter, at index 0.
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        With scCommand
            .Parameters(0).Value = m_gPosKitItemExcludeID
        End With
    End Sub

    ''' <summary>
    ''' Writes one #Source row in the column order of CreateBulkMergeTable. Index 6 is the
    ''' __MODIFIED__ flag, so a clean record sent by Sync is inserted if its key is missing but
    ''' never overwrites a matched row.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_gPosKitItemExcludeID
        drRow(1) = If(m_gPosKitItemID Is Nothing, DBNull.Value, CObj(m_gPosKitItemID.Value))
        drRow(2) = If(m_strProductCode Is Nothing, DBNull.Value, CType(m_strProductCode, Object))
        drRow(3) = If(m_blnPosKitItemExcludeIsActive Is Nothing, DBNull.Value, CObj(m_blnPosKitItemExcludeIsActive.Value))
        drRow(4) = If(m_dPosKitItemExcludeCreated Is Nothing, DBNull.Value, CObj(m_dPosKitItemExcludeCreated.Value))
        drRow(5) = If(m_dPosKitItemExcludeModified Is Nothing, DBNull.Value, CObj(m_dPosKitItemExcludeModified.Value))
        drRow(6) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' The delete DataTable has only the key column, matching CreateBulkDeleteTable.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_gPosKitItemExcludeID
    End Sub
#End Region

#Region " Shared Methods "
#Region " Count Methods "
    ''' <summary>
    ''' Builds an unfiltered COUNT(*) and converts the returned scalar with CInt, so the row count
    ''' must fit in an Integer.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(GalneVan.DbPcsPosKitItemExclude.LoadFromScalar(scCommand))
        End Using
    End Function

#End Region

#Region " LoadAll/LoadByID/Save/Delete Methods "


    ''' <summary>
    ''' No WHERE and no ORDER BY, so every row is loaded and the list order is whatever the server
    ''' returns; each object starts clean.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of GalneVan.DbPcsPosKitItemExclude)
        Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return GalneVan.DbPcsPosKitItemExclude.LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has the key, since LoadFromCommand builds an object only after a
    ''' successful Read.
    ''' </summary>
    Public Shared Function LoadByID(ByVal gPosKitItemExcludeID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As GalneVan.DbPcsPosKitItemExclude
        Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateSelect( _
            New String() {"[PosKitItemExcludeID] = @PosKitItemExcludeID"}, _
            New SqlParameter() {GalneVan.DbPcsPosKitItemExclude.CreateParam("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier, gPosKitItemExcludeID)}, nothing, scConnection, stTransaction)
            Return GalneVan.DbPcsPosKitItemExclude.LoadFromCommand(scCommand)
        End Using
    End Function

 
    ''' <summary>
    ''' Chooses INSERT for a new record, UPDATE for a dirty one and no call otherwise. Both flags
    ''' are cleared only after ExecuteNonQuery returns, so a thrown exception leaves them as they
    ''' were. The affected row count is not checked, so an UPDATE that matches no row still clears
    ''' the flags.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            ' Insert
            Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateInsert(scConnection, stTransaction)
                Me.SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            ' Update
            Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateUpdate(scConnection, stTransaction)
                Me.SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Runs a DELETE by key only for a record that is not new; a never-saved record causes no
    ''' database call. The flags are left as they are after the delete.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            ' delete
            Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateDelete(scConnection, stTransaction)
                Me.SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Sends only new or dirty records to BulkMerge with insert and update enabled and delete
    ''' disabled, so table rows missing from the list are kept. Example: of five records where one
    ''' is new and two are dirty, three rows go to #Source, and the result reports one insert and
    ''' two updates when the two dirty keys still exist in the table.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of GalneVan.DbPcsPosKitItemExclude), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As GalneVan.DbPcsPosKitItemExclude.Changes
        Dim tRecord As GalneVan.DbPcsPosKitItemExclude
        Dim lstChangedRecords As New LinkedList(Of GalneVan.DbPcsPosKitItemExclude)

        For Each tRecord In lstRecords
            If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then
                lstChangedRecords.AddLast(tRecord)
            End If
        Next

        ' An empty filtered list still creates and drops #Source and runs the MERGE, which then
        ' reports zero changes.
        Return BulkMerge(lstChangedRecords.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Passes every record with delete enabled, so afterwards the table holds exactly the keys in
    ''' the list: missing keys are inserted, table rows whose key is absent from the list are
    ''' deleted, and an empty list deletes every row. Clean matched records are left untouched
    ''' because the update branch requires the __MODIFIED__ flag.
    ''' </summary>
    Public Shared Function Sync(lstRecords As List(Of GalneVan.DbPcsPosKitItemExclude), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As GalneVan.DbPcsPosKitItemExclude.Changes
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Deletes by key every listed record regardless of IsNew and returns the number of table rows
    ''' the DELETE join removed.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of GalneVan.DbPcsPosKitItemExclude), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function


    ''' <summary>
    ''' Runs in order: create #Source, bulk-copy the records, run the MERGE and count its output,
    ''' then drop #Source. CreateMergeSourceTempTable runs before the Try, so its failure propagates
    ''' at once. Later exceptions are caught so the drop can run first, then rethrown; with a caller
    ''' transaction the drop is skipped after an error, so #Source stays on the connection.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords() As GalneVan.DbPcsPosKitItemExclude, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As GalneVan.DbPcsPosKitItemExclude.Changes
        Dim exError As Exception = Nothing

        GalneVan.DbPcsPosKitItemExclude.CreateMergeSourceTempTable(scConnection, stTransaction)

        Try
            ' Upload All Records to source
            GalneVan.DbPcsPosKitItemExclude.UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            ' Merge source into dest
            Using scMerge As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                ' Assigning to the function name sets the return value while still letting the
                ' Finally block and the flag reset below run.
                BulkMerge = GalneVan.DbPcsPosKitItemExclude.ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using

        Catch ex As Exception
            exError = ex

        Finally
            ' A failure of the drop itself throws out of the Finally block in place of any
            ' exception held in exError.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                GalneVan.DbPcsPosKitItemExclude.DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If exError IsNot Nothing Then
            Throw exError

        Else
            ' Every record passed in is marked saved, including clean records that Sync sent only
            ' to keep them from being deleted.
            For Each tRecord As GalneVan.DbPcsPosKitItemExclude In atRecords
                tRecord.m_blnIsNew = False
                tRecord.m_blnIsDirty = False
            Next
        End If
    End Function

    ''' <summary>
    ''' Mirrors BulkMerge for deletes: a one-column #Source receives the records' keys and is joined
    ''' to the table in a single DELETE. The same create, catch, drop and rethrow sequence applies.
    ''' The result can be lower than the number of records when some keys are no longer in the
    ''' table, and a key listed twice still removes and counts one row.
    ''' </summary>
    Protected Shared Function BulkDelete(atRecords() As GalneVan.DbPcsPosKitItemExclude, scConnection As SqlConnection, stTransaction As SqlTransaction) As Integer
        Dim exError As Exception = Nothing
        Dim drRow As DataRow

        GalneVan.DbPcsPosKitItemExclude.CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try
            ' Upload All Records to source
            Using dtBulk As DataTable = GalneVan.DbPcsPosKitItemExclude.CreateBulkDeleteTable
                For Each tRecord As GalneVan.DbPcsPosKitItemExclude In atRecords
                    ' Prepare Insert/Update record
                    drRow = dtBulk.NewRow()
                    tRecord.SetRowDelete(drRow)
                    ' Add record to table
                    dtBulk.Rows.Add(drRow)
                Next

                ' Upload records
                Using sbcBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    ' #Source is a local temp table visible only on the connection that created
                    ' it, so the bulk copy must use the same connection and transaction as the
                    ' CREATE.
                    sbcBulkCopy.DestinationTableName = "#Source"
                    ' Mapping by name pairs each DataTable column with the #Source column of the
                    ' same name; without mappings SqlBulkCopy pairs columns by position.
                    For Each dcColumn As DataColumn In dtBulk.Columns
                        sbcBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    sbcBulkCopy.WriteToServer(dtBulk)
                End Using
            End Using

            ' Merge source into dest
            Using scMerge As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateBulkDelete(scConnection, stTransaction)
                ' ExecuteNonQuery returns the number of table rows the DELETE removed.
                BulkDelete = scMerge.ExecuteNonQuery
            End Using

        Catch ex As Exception
            exError = ex

        Finally
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                GalneVan.DbPcsPosKitItemExclude.DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If exError IsNot Nothing Then
            Throw exError
        End If
    End Function

    ''' <summary>
    ''' Executes the MERGE and counts the rows of its OUTPUT, one per affected table row, by their
    ''' action text; any other text is ignored. Example: output rows INSERT, UPDATE, UPDATE give
    ''' Changes with 1 insert, 2 updates, 0 deletes and a Total of 3.
    ''' </summary>
    Protected Shared Function ProcessMerge(atRecords() As GalneVan.DbPcsPosKitItemExclude, scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As GalneVan.DbPcsPosKitItemExclude.Changes
        Dim intInserts As Integer
        Dim intUpdates As Integer
        Dim intDeletes As Integer

        ' Run Merge
        Using drResults As SqlDataReader = scMerge.ExecuteReader
            Try
                While drResults.Read
                    ' MERGE's $action yields INSERT, UPDATE or DELETE in upper case, so
                    ' ToLowerInvariant lets the lower-case Case labels match.
                    Select Case CType(drResults(0), String).ToLowerInvariant
                        Case "insert"
                            intInserts += 1
                        Case "update"
                            intUpdates += 1
                        Case "delete"
                            intDeletes += 1
                    End Select
                End While

            Finally
                drResults.Close()
            End Try
        End Using

        ' Report on changes
        Return New GalneVan.DbPcsPosKitItemExclude.Changes(intInserts, intUpdates, intDeletes)
    End Function

    ''' <summary>
    ''' Builds an in-memory DataTable with one row per record through SetRowMerge, then bulk-copies
    ''' it into #Source inside the caller's transaction. #Source must already exist, so
    ''' CreateMergeSourceTempTable has to run first.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(atRecords() As GalneVan.DbPcsPosKitItemExclude, scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim drBulk As DataRow

        ' Prepare Table
        Using dtBulk As DataTable = GalneVan.DbPcsPosKitItemExclude.CreateBulkMergeTable
            ' Cache data
            For Each tRecord As GalneVan.DbPcsPosKitItemExclude In atRecords
                ' Prepare Insert/Update record
                drBulk = dtBulk.NewRow()
                tRecord.SetRowMerge(drBulk)
                ' Add record to table
                dtBulk.Rows.Add(drBulk)
            Next

            ' Upload records
            Using sbcBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                sbcBulkCopy.DestinationTableName = "#Source"
                ' Mapping by name matters here: the DataTable has no __RecordIndex__ column, so
                ' the server fills that identity column itself instead of receiving a value by
                ' position.
                For Each dcColumn As DataColumn In dtBulk.Columns
                    sbcBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                sbcBulkCopy.WriteToServer(dtBulk)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Creates #Source with the table's six columns, the __RecordIndex__ identity that the MERGE
    ''' returns in its OUTPUT, and the NOT NULL modified flag. ProductCode is NVARCHAR(MAX), so a
    ''' string of any length from the DataTable fits. No #Source may already exist on this
    ''' connection, or the CREATE fails.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strSQL As String

        strSQL = "" _
            & "CREATE TABLE [#Source] (" _
            & "[PosKitItemExcludeID] UNIQUEIDENTIFIER" _
            & ", [PosKitItemID] UNIQUEIDENTIFIER" _
            & ", [ProductCode] NVARCHAR(MAX)" _
            & ", [PosKitItemExcludeIsActive] BIT" _
            & ", [PosKitItemExcludeCreated] DATETIME" _
            & ", [PosKitItemExcludeModified] DATETIME" _
            & ", [__RecordIndex__] BIGINT IDENTITY(0, 1)" _
            & ", [" + BULK_MERGE_MODIFIED_FLAG_FIELD + "] BIT NOT NULL" _
            & ")"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Key-only variant used by the bulk deletes; it shares the #Source name with the merge table,
    ''' so only one of the two can exist on a connection at a time.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strSQL As String

        strSQL = "" _
            & "CREATE TABLE [#Source] (" _
            & "[PosKitItemExcludeID] UNIQUEIDENTIFIER" _
            & ")"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Drops #Source for both bulk paths and throws if the table does not exist on this connection.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strSQL As String

        strSQL = "DROP TABLE [#Source]"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column order here must match SetRowMerge's indexes 0 to 6, and names must match #Source,
    ''' since the bulk copy maps by name. DataColumns allow DBNull by default, which SetRowMerge
    ''' writes for Nothing.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtTable As New DataTable("PosKitItemExclude")
        With dtTable.Columns
            .Add("PosKitItemExcludeID", GetType(Guid))
            .Add("PosKitItemID", GetType(Guid))
            .Add("ProductCode", GetType(String))
            .Add("PosKitItemExcludeIsActive", GetType(Boolean))
            .Add("PosKitItemExcludeCreated", GetType(Date))
            .Add("PosKitItemExcludeModified", GetType(Date))
            .Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        End With
        Return dtTable
    End Function
    ''' <summary>
    ''' A single Guid column named like the #Source key column, filled by SetRowDelete.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("PosKitItemExclude")
        With dtTable.Columns
            .Add("PosKitItemExcludeID", GetType(Guid))
        End With
        Return dtTable
    End Function

    ''' <summary>
    ''' Returns the raw first column of the first row; GetCount converts it to Integer.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar
    End Function

    ''' <summary>
    ''' Reads at most one row, so any further rows from the command are ignored, and an empty result
    ''' returns Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As GalneVan.DbPcsPosKitItemExclude
        Dim tRecord As GalneVan.DbPcsPosKitItemExclude = Nothing

        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try
                If drReader.Read Then
                    tRecord = New GalneVan.DbPcsPosKitItemExclude(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using

        Return tRecord
    End Function

    ''' <summary>
    ''' Builds one object per row through the positional constructor, so the command must select
    ''' columns in CreateSelect's order; an empty result gives an empty list rather than Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of GalneVan.DbPcsPosKitItemExclude)
        Dim lstRecords As New List(Of GalneVan.DbPcsPosKitItemExclude)

        Using drReader As SqlDataReader = scCommand.ExecuteReader
            Try
                While drReader.Read
                    lstRecords.Add(New GalneVan.DbPcsPosKitItemExclude(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function

#End Region

#Region " Create Command Methods "
    ''' <summary>
    ''' Creates a typed parameter with its value already set; the load methods use it for their @
    ''' placeholders.
    ''' </summary>
    Protected Shared Function CreateParam( _
            ByVal strName As String, _
            ByVal sdtType As SqlDbType, _
            ByVal objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' Where entries are raw SQL fragments joined with AND, each in parentheses, and their @ names
    ''' must match the parameters passed. With Nothing or empty arrays the command counts every row.
    ''' </summary>
    Protected Shared Function CreateCount(astrWhere() As String, aspParams() As SqlParameter, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        ' first we build the count portion of the sql command
        Dim strSQL As String = "" _
            & "SELECT COUNT(*)" & vbCrLf _
            & "FROM [PosKitItemExclude]"

        ' Add where condition (if any)
        If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then
            ' Example: {"A = 1", "B = @B"} becomes WHERE (A = 1) AND (B = @B), with a line break
            ' before AND, so an OR inside one fragment stays grouped.
            strSQL &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        ' Finally, build the command
        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        ' Add params (if any)
        If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then
            ' AddRange attaches the given SqlParameter objects themselves, and a parameter can
            ' belong to only one collection at a time, so the same array cannot be added to a
            ' second live command.
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    ''' <summary>
    ''' Overload without a limit; passing -1 leaves out the TOP clause.
    ''' </summary>
    Overloads Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlParameter, astrSort() As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Example: intLimit 10 gives SELECT TOP (10) followed by the six columns; any negative value
    ''' leaves out TOP, and 0 returns no rows. This column order is what the positional reader
    ''' constructor depends on.
    ''' </summary>
    Protected Shared Overloads Function CreateSelect(astrWhere() As String, aspParams() As SqlParameter, astrSort() As String, intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        ' Start with "SELECT [Field1], [Field2], ..., [FieldN]
        Dim strSQL As String = If(intLimit < 0, "SELECT ", "SELECT TOP (" & intLimit & ") ") & _
            "[PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified]" & vbCrLf & _
            "FROM [PosKitItemExclude]"

        ' Add where condition (if any)
        If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then
            strSQL &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        ' Add sort (if any)
        If Not astrSort Is Nothing AndAlso astrSort.Length > 0 Then
            ' Sort entries are raw SQL, so {"[ProductCode]", "[PosKitItemExcludeCreated] DESC"}
            ' becomes ORDER BY [ProductCode], [PosKitItemExcludeCreated] DESC.
            strSQL &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If

        ' Finally, build the command
        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        ' Add params (if any)
        If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If

        Return scCommand
    End Function

    ''' <summary>
    ''' Parameters are added without values, in the index order SetParamsInsert writes to. The key
    ''' value always comes from the object rather than from the database.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "" _
            & "INSERT INTO [PosKitItemExclude] ([PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], " _
            & "[PosKitItemExcludeCreated], [PosKitItemExcludeModified])" & vbCrLf _
            & "VALUES (@PosKitItemExcludeID, @PosKitItemID, @ProductCode, @PosKitItemExcludeIsActive, " _
            & "@PosKitItemExcludeCreated, @PosKitItemExcludeModified)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        With scCommand.Parameters
            .Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier)
            .Add("@PosKitItemID", SqlDbType.UniqueIdentifier)
            .Add("@ProductCode", SqlDbType.NVarChar)
            .Add("@PosKitItemExcludeIsActive", SqlDbType.Bit)
            .Add("@PosKitItemExcludeCreated", SqlDbType.DateTime)
            .Add("@PosKitItemExcludeModified", SqlDbType.DateTime)
        End With
        Return scCommand
    End Function

    ''' <summary>
    ''' Rewrites every non-key column of the row with the given key, including the created date;
    ''' SetParamsUpdate fills parameter 0 with that key.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "" _
            & "UPDATE [PosKitItemExclude]" & vbCrLf _
            & "SET [PosKitItemID] = @PosKitItemID, " _
            & "[ProductCode] = @ProductCode, " _
            & "[PosKitItemExcludeIsActive] = @PosKitItemExcludeIsActive, " _
            & "[PosKitItemExcludeCreated] = @PosKitItemExcludeCreated, " _
            & "[PosKitItemExcludeModified] = @PosKitItemExcludeModified" & vbCrLf _
            & "WHERE ([PosKitItemExcludeID] = @PosKitItemExcludeID)"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        With scCommand.Parameters
            .Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier)
            .Add("@PosKitItemID", SqlDbType.UniqueIdentifier)
            .Add("@ProductCode", SqlDbType.NVarChar)
            .Add("@PosKitItemExcludeIsActive", SqlDbType.Bit)
            .Add("@PosKitItemExcludeCreated", SqlDbType.DateTime)
            .Add("@PosKitItemExcludeModified", SqlDbType.DateTime)
        End With
        Return scCommand
    End Function

    ''' <summary>
    ''' One key parameter, filled by SetParamsDelete.
    ''' </summary>
    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "" _
            & "DELETE FROM [PosKitItemExclude]" & vbCrLf _
            & "WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"
        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        With scCommand.Parameters
            .Add("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier)
        End With
        Return scCommand
    End Function

    ''' <summary>
    ''' Builds a MERGE from #Source into the table, matching on PosKitItemExcludeID, where two NULL
    ''' keys also count as a match. Each flag adds one clause: insert for source rows with no table
    ''' row, delete for table rows with no source row, update for matched rows whose __MODIFIED__
    ''' flag is 1. The OUTPUT rows go into a table variable and are then returned by a SELECT, which
    ''' ProcessMerge reads.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String
        Dim scMerge As SqlCommand

        strSQL = "" _
            & "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf _
            & "MERGE INTO [PosKitItemExclude] AS d" & vbCrLf _
            & "USING [#Source] AS s" & vbCrLf _
            & "ON (((d.[PosKitItemExcludeID] IS NOT NULL AND s.[PosKitItemExcludeID] IS NOT NULL AND d.[PosKitItemExcludeID] = s.[PosKitItemExcludeID]) OR (d.[PosKitItemExcludeID] IS NULL AND s.[PosKitItemExcludeID] IS NULL)))" & vbCrLf

        ' Partition fields add an equality test per field to the match. In this file BulkMerge and
        ' BulkMergeAsync pass Nothing, so the match is on the key alone.
        If Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0 Then
            strSQL &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) As String
                                                                                      ' Field names are bracketed with EscapeSqlName, so
                                                                                      ' "Code" becomes d.[Code] = s.[Code].
                                                                                      Return "d." + GalneVan.DbPcsPosKitItemExclude.EscapeSqlName(strField) + " = s." + GalneVan.DbPcsPosKitItemExclude.EscapeSqlName(strField)
                                                                                  End Function).ToArray) & ")" & vbCrLf
        End If

        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf _
                & "    THEN INSERT ([PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified])" & vbCrLf _
                & "    VALUES (s.[PosKitItemExcludeID], s.[PosKitItemID], s.[ProductCode], s.[PosKitItemExcludeIsActive], s.[PosKitItemExcludeCreated], s.[PosKitItemExcludeModified])" & vbCrLf
        End If

        ' With partition fields, deletion is limited to table rows whose fields equal @ parameters
        ' named after each field; this method adds no parameters, so a caller using partitions
        ' must add them to the returned command.
        If blnDelete Then
            If Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) As String
                                                                                                                     Return "d." + GalneVan.DbPcsPosKitItemExclude.EscapeSqlName(strField) + " = @" + strField
                                                                                                                 End Function).ToArray()) & ")" & vbCrLf
            Else
                ' Without partition fields, every table row whose key is missing from #Source is
                ' deleted, which gives Sync its replace-all effect.
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If
            strSQL &= "    THEN DELETE" & vbCrLf
        End If

        If blnUpdate Then
            ' The unqualified __MODIFIED__ column exists only in #Source, so it refers to the
            ' source row; clean records match but leave the table row unchanged and produce no
            ' OUTPUT row.
            strSQL &= "WHEN MATCHED AND " + GalneVan.DbPcsPosKitItemExclude.EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) + " = 1" & vbCrLf _
                & "    THEN UPDATE SET d.[PosKitItemID] = s.[PosKitItemID], d.[ProductCode] = s.[ProductCode], d.[PosKitItemExcludeIsActive] = s.[PosKitItemExcludeIsActive], d.[PosKitItemExcludeCreated] = s.[PosKitItemExcludeCreated], d.[PosKitItemExcludeModified] = s.[PosKitItemExcludeModified]" & vbCrLf
        End If

        ' One row is output for each inserted, updated or deleted table row; for deletes no source
        ' row exists, so the source columns, including __RecordIndex__, are NULL.
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf _
            & "SELECT * FROM @Output"

        scMerge = New SqlCommand(strSQL, scConnection, stTransaction)
        scMerge.CommandTimeout = SQLTIMEOUT

        Return scMerge
    End Function
    ''' <summary>
    ''' Deletes every table row whose key appears in #Source, using the same NULL-equals-NULL key
    ''' test as the MERGE; duplicate keys in #Source still remove each table row only once.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String

        strSQL = "" _
            & "DELETE d" & vbCrLf _
            & "FROM [PosKitItemExclude] d" & vbCrLf _
            & "INNER JOIN [#Source] s ON (((d.[PosKitItemExcludeID] IS NOT NULL AND s.[PosKitItemExcludeID] IS NOT NULL AND d.[PosKitItemExcludeID] = s.[PosKitItemExcludeID]) OR (d.[PosKitItemExcludeID] IS NULL AND s.[PosKitItemExcludeID] IS NULL)))"

        Dim scMerge As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scMerge.CommandTimeout = SQLTIMEOUT

        Return scMerge
    End Function

    ''' <summary>
    ''' Brackets a name and doubles any closing bracket inside it, so "a]b" becomes "[a]]b]" and
    ''' stays a single identifier.
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        Return "[" + strName.Replace("]", "]]") + "]"
    End Function
#End Region

#Region " Custom Load Methods "
    ''' <summary>
    ''' Both conditions are joined with AND, so only active exclusions of the given kit item are
    ''' returned; rows whose PosKitItemExcludeIsActive is 0 or NULL are left out.
    ''' </summary>
    Public Shared Function LoadByPosKitItemIDActive(ByVal gPosKitItemID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of GalneVan.DbPcsPosKitItemExclude)
        Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateSelect( _
            New String() {"[PosKitItemExcludeIsActive] = 1", "[PosKitItemID] = @PosKitItemID"}, _
            New SqlParameter() {GalneVan.DbPcsPosKitItemExclude.CreateParam("@PosKitItemID", SqlDbType.UniqueIdentifier, gPosKitItemID)}, Nothing, scConnection, stTransaction)
            Return GalneVan.DbPcsPosKitItemExclude.LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same active filter without parameters; NULL active values are left out because NULL = 1 is
    ''' not true in SQL.
    ''' </summary>
    Public Shared Function LoadAllActive(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of GalneVan.DbPcsPosKitItemExclude)
        Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateSelect( _
            New String() {"[PosKitItemExcludeIsActive] = 1"}, Nothing, Nothing, scConnection, stTransaction)
            Return GalneVan.DbPcsPosKitItemExclude.LoadFromCommandList(scCommand)
        End Using
    End Function
#End Region
#End Region

#Region " Public/Protected Classes "
    'this Ordinals class is different from all other classes.  Since Exclude tables are left joined, the standard methods create an error because the field is null, even though it can't be a PK.
    Public NotInheritable Class Ordinals
        ''' <summary>
        ''' Each field holds the reader column index for one table column, or -1 when the reader has
        ''' no column of that name.
        ''' </summary>
        Public FieldPosKitItemExcludeID As Integer
        Public FieldPosKitItemID As Integer
        Public FieldProductCode As Integer
        Public FieldPosKitItemExcludeIsActive As Integer
        Public FieldPosKitItemExcludeCreated As Integer
        Public FieldPosKitItemExcludeModified As Integer

        ''' <summary>
        ''' Lowercases every column name once, then looks up each field with the optional prefix in
        ''' front. Example: prefix "E_" finds a column named "e_productcode" or "E_PRODUCTCODE";
        ''' when two columns share a name, IndexOf returns the first.
        ''' </summary>
        Public Sub New(ByVal drReader As SqlDataReader, Optional ByVal strFieldPrefix As String = Nothing)
            Dim lst As New List(Of String)
            For i As Integer = 0 To drReader.FieldCount - 1
                lst.Add(drReader.GetName(i).ToLower())
            Next

            FieldPosKitItemExcludeID = lst.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitItemExcludeID").ToLower())
            FieldPosKitItemID = lst.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitItemID").ToLower())
            FieldProductCode = lst.IndexOf((If(strFieldPrefix, String.Empty) + "ProductCode").ToLower())
            FieldPosKitItemExcludeIsActive = lst.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitItemExcludeIsActive").ToLower())
            FieldPosKitItemExcludeCreated = lst.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitItemExcludeCreated").ToLower())
            FieldPosKitItemExcludeModified = lst.IndexOf((If(strFieldPrefix, String.Empty) + "PosKitItemExcludeModified").ToLower())

        End Sub

    End Class

#End Region

#Region " Public/Protected Structures "
    ''' <summary>
    ''' Result of a bulk merge, counting OUTPUT rows by action; Total is fixed at construction.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer
        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            ' Example: 2 inserts, 1 update and 0 deletes give a Total of 3.
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub
    End Structure

#End Region

#Region " Async Methods "

#Region " Count Methods "
    ''' <summary>
    ''' Task-based form of GetCount; the Using keeps the command alive until the awaited scalar has
    ''' returned.
    ''' </summary>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(Await GalneVan.DbPcsPosKitItemExclude.LoadFromScalarAsync(scCommand))
        End Using
    End Function

#End Region

#Region " LoadAll/LoadByID/Save/Delete Methods "
    ''' <summary>
    ''' Task-based form of LoadAll, with the same unfiltered, unordered SELECT.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of GalneVan.DbPcsPosKitItemExclude))
        Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await GalneVan.DbPcsPosKitItemExclude.LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Completes with Nothing when no row has the key.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(ByVal gPosKitItemExcludeID As Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of GalneVan.DbPcsPosKitItemExclude)
        Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateSelect( _
            New String() {"[PosKitItemExcludeID] = @PosKitItemExcludeID"}, _
            New SqlParameter() {GalneVan.DbPcsPosKitItemExclude.CreateParam("@PosKitItemExcludeID", SqlDbType.UniqueIdentifier, gPosKitItemExcludeID)}, nothing, scConnection, stTransaction)
            Return Await GalneVan.DbPcsPosKitItemExclude.LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same INSERT or UPDATE choice as Save; the flags change only after the awaited command
    ''' completes without an exception.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            ' Insert
            Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateInsert(scConnection, stTransaction)
                Me.SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            ' Update
            Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateUpdate(scConnection, stTransaction)
                Me.SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    ''' <summary>
    ''' Like Delete, issues no command for a record that was never saved.
    ''' </summary>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            ' delete
            Using scCommand As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateDelete(scConnection, stTransaction)
                Me.SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync
            End Using
        End If
    End Function

    ''' <summary>
    ''' Same new-or-dirty filter as the blocking list Save, handing the changed records to
    ''' BulkMergeAsync with delete disabled.
    ''' </summary>
    Public Shared Async Function SaveAsync(lstRecords As List(Of GalneVan.DbPcsPosKitItemExclude), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of GalneVan.DbPcsPosKitItemExclude.Changes)
        Dim tRecord As GalneVan.DbPcsPosKitItemExclude
        Dim lstChangedRecords As New LinkedList(Of GalneVan.DbPcsPosKitItemExclude)

        For Each tRecord In lstRecords
            If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then
                lstChangedRecords.AddLast(tRecord)
            End If
        Next

        Return Await BulkMergeAsync(lstChangedRecords.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Same replace-all behaviour as Sync: table rows whose key is absent from the list are
    ''' deleted.
    ''' </summary>
    Public Shared Async Function SyncAsync(lstRecords As List(Of GalneVan.DbPcsPosKitItemExclude), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of GalneVan.DbPcsPosKitItemExclude.Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(lstRecords As List(Of GalneVan.DbPcsPosKitItemExclude), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function


    ''' <summary>
    ''' Follows BulkMerge step for step with awaited temp-table creation, upload and merge. The drop
    ''' in Finally calls the blocking DropSourceTempTable, and the same rule skips it after an error
    ''' inside a caller transaction.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords() As GalneVan.DbPcsPosKitItemExclude, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of GalneVan.DbPcsPosKitItemExclude.Changes)
        Dim exError As Exception = Nothing
        ' Declared outside the Try so the merge result survives to the final Return; that Return
        ' is reached only when no exception was rethrown.
        Dim tChanges As GalneVan.DbPcsPosKitItemExclude.Changes

        Await GalneVan.DbPcsPosKitItemExclude.CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try
            ' Upload All Records to source
            Await GalneVan.DbPcsPosKitItemExclude.UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            ' Merge source into dest
            Using scMerge As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                tChanges = Await GalneVan.DbPcsPosKitItemExclude.ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using

        Catch ex As Exception
            exError = ex

        Finally
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                GalneVan.DbPcsPosKitItemExclude.DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If exError IsNot Nothing Then
            Throw exError

        Else
            For Each tRecord As GalneVan.DbPcsPosKitItemExclude In atRecords
                tRecord.m_blnIsNew = False
                tRecord.m_blnIsDirty = False
            Next
        End If

        Return tChanges
    End Function

    ''' <summary>
    ''' Task-based form of BulkDelete, holding the removed-row count in intDeleted for the final
    ''' Return.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords() As GalneVan.DbPcsPosKitItemExclude, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)
        Dim exError As Exception = Nothing
        Dim drRow As DataRow
        Dim intDeleted As Integer

        ' Runs before the Try, so a failed CREATE propagates without a drop being attempted.
        Await GalneVan.DbPcsPosKitItemExclude.CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            ' Upload All Records to source
            Using dtBulk As DataTable = GalneVan.DbPcsPosKitItemExclude.CreateBulkDeleteTable
                For Each tRecord As GalneVan.DbPcsPosKitItemExclude In atRecords
                    ' Prepare Insert/Update record
                    drRow = dtBulk.NewRow()
                    tRecord.SetRowDelete(drRow)
                    ' Add record to table
                    dtBulk.Rows.Add(drRow)
                Next

                ' Upload records
                Using sbcBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    sbcBulkCopy.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtBulk.Columns
                        sbcBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    Await sbcBulkCopy.WriteToServerAsync(dtBulk)
                End Using
            End Using

            ' Merge source into dest
            Using scMerge As SqlCommand = GalneVan.DbPcsPosKitItemExclude.CreateBulkDelete(scConnection, stTransaction)
                intDeleted = Await scMerge.ExecuteNonQueryAsync
            End Using

        Catch ex As Exception
            exError = ex

        Finally
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                GalneVan.DbPcsPosKitItemExclude.DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If exError IsNot Nothing Then
            Throw exError
        End If

        Return intDeleted
    End Function

    ''' <summary>
    ''' Task-based form of ProcessMerge, counting OUTPUT rows by lower-cased action text.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(atRecords() As GalneVan.DbPcsPosKitItemExclude, scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of GalneVan.DbPcsPosKitItemExclude.Changes)
        Dim intInserts As Integer
        Dim intUpdates As Integer
        Dim intDeletes As Integer

        ' Run Merge
        Using drResults As SqlDataReader = Await scMerge.ExecuteReaderAsync
            Try
                While Await drResults.ReadAsync
                    Select Case CType(drResults(0), String).ToLowerInvariant
                        Case "insert"
                            intInserts += 1
                        Case "update"
                            intUpdates += 1
                        Case "delete"
                            intDeletes += 1
                    End Select
                End While

            Finally
                drResults.Close()
            End Try
        End Using

        ' Report on changes
        Return New GalneVan.DbPcsPosKitItemExclude.Changes(intInserts, intUpdates, intDeletes)
    End Function

    ''' <summary>
    ''' Task-based form of UploadMergeRecordsToTemp; #Source must already exist on the connection
    ''' before the copy.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords() As GalneVan.DbPcsPosKitItemExclude, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim drBulk As DataRow

        ' Prepare Table
        Using dtBulk As DataTable = GalneVan.DbPcsPosKitItemExclude.CreateBulkMergeTable
            ' Cache data
            For Each tRecord As GalneVan.DbPcsPosKitItemExclude In atRecords
                ' Prepare Insert/Update record
                drBulk = dtBulk.NewRow()
                tRecord.SetRowMerge(drBulk)
                ' Add record to table
                dtBulk.Rows.Add(drBulk)
            Next

            ' Upload records
            Using sbcBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                sbcBulkCopy.DestinationTableName = "#Source"
                For Each dcColumn As DataColumn In dtBulk.Columns
                    sbcBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                Await sbcBulkCopy.WriteToServerAsync(dtBulk)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Awaitable CREATE of the same merge #Source layout used by the blocking version.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSQL As String

        strSQL = "" _
            & "CREATE TABLE [#Source] (" _
            & "[PosKitItemExcludeID] UNIQUEIDENTIFIER" _
            & ", [PosKitItemID] UNIQUEIDENTIFIER" _
            & ", [ProductCode] NVARCHAR(MAX)" _
            & ", [PosKitItemExcludeIsActive] BIT" _
            & ", [PosKitItemExcludeCreated] DATETIME" _
            & ", [PosKitItemExcludeModified] DATETIME" _
            & ", [__RecordIndex__] BIGINT IDENTITY(0, 1)" _
            & ", [" + BULK_MERGE_MODIFIED_FLAG_FIELD + "] BIT NOT NULL" _
            & ")"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Awaitable CREATE of the key-only #Source used for bulk deletes.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSQL As String

        strSQL = "" _
            & "CREATE TABLE [#Source] (" _
            & "[PosKitItemExcludeID] UNIQUEIDENTIFIER" _
            & ")"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Awaitable drop of #Source; it throws if the table is absent.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strSQL As String

        strSQL = "DROP TABLE [#Source]"
        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

#Region "Protected Shared LoadFrom___ Methods "
    ''' <summary>
    ''' Completes with the raw first column of the first row, which GetCountAsync converts with
    ''' CInt.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync
    End Function
    ''' <summary>
    ''' Reads at most one row and completes with Nothing for an empty result.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of GalneVan.DbPcsPosKitItemExclude)
        Dim tRecord As GalneVan.DbPcsPosKitItemExclude = Nothing

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                If Await drReader.ReadAsync Then
                    tRecord = New GalneVan.DbPcsPosKitItemExclude(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using

        Return tRecord
    End Function

    ''' <summary>
    ''' Builds one object per row through the positional constructor; an empty result gives an empty
    ''' list.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of GalneVan.DbPcsPosKitItemExclude))
        Dim lstRecords As New List(Of GalneVan.DbPcsPosKitItemExclude)

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                While Await drReader.ReadAsync
                    lstRecords.Add(New GalneVan.DbPcsPosKitItemExclude(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using

        Return lstRecords
    End Function

#End Region
#End Region

#End Region

End Class
