' Maps rows of the xPrivilege table to objects that track whether they are new or changed, and
' writes them back one row at a time or in bulk. Reads build objects from a SqlDataReader, either
' by column position or by name through Ordinals. Single-row saves choose INSERT or UPDATE from
' the m_blnIsNew and m_blnIsDirty flags. Bulk saves and deletes copy the records into a session
' temp table #Source with SqlBulkCopy, run one MERGE or joined DELETE against it, then drop it, so
' only one bulk call can hold #Source on a connection at a time. Each load, save and delete method
' has an Async twin that follows the same steps and flag handling.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class DbPcsxPrivilege
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' SqlCommand.CommandTimeout is in seconds, so this is 30 s. The SqlBulkCopy
    ''' uploads do not use it and keep their own timeout.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Name of the extra column, in both the upload DataTable and #Source, that carries each
    ''' record's dirty flag. The MERGE updates a matched row only when this column is 1.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Primary key. New objects get a fresh Guid, and every single-row write and every bulk join
    ''' matches on this value.
    ''' </summary>
    Private m_gPrivilegeID As Guid
    ''' <summary>
    ''' Nullable fields mirror nullable columns. Nothing becomes DBNull on every write path, and
    ''' DBNull becomes an empty Nullable on read.
    ''' </summary>
    Private m_decAccessID As Decimal?
    Private m_strAccessDescription As String
    Private m_blnAccessInsert As Boolean?
    Private m_blnAccessUpdate As Boolean?
    Private m_blnAccessDelete As Boolean?
    Private m_blnAccessView As Boolean?
    Private m_blnAccessIsActive As Boolean?

    ''' <summary>
    ''' m_blnIsNew makes Save insert instead of update and makes Delete do nothing. m_blnIsDirty is
    ''' set by every field setter except PrivilegeID. Both flags are cleared after a successful Save
    ''' or bulk merge.
    ''' </summary>
    Private m_blnIsNew As Boolean
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Row counts returned by the bulk merge methods, tallied from the actions the MERGE reports in
    ''' its OUTPUT.
    ''' </summary>
    Public Structure Changes
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        ''' <summary>
        ''' Total is fixed here as the sum of the three counts, so 2 inserted, 3 updated and 1
        ''' deleted gives Total 6. Assigning a field afterwards does not recompute it.
        ''' </summary>
        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub

    End Structure

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' A new object gets a fresh Guid key and counts as new, so its first Save inserts it. Its
    ''' other fields start as Nothing and the dirty flag stays False.
    ''' </summary>
    Public Sub New()
        m_gPrivilegeID = Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads by position, so the reader's columns must come in the order CreateSelect emits: key,
    ''' AccessID, description, then the five flags. Both flags stay False, so the object counts as
    ''' an existing, unchanged row.
    ''' </summary>
    Protected Sub New(drReader As SqlDataReader)
        ' The key column has no DBNull check. A NULL key therefore raises an InvalidCastException
        ' instead of producing an object.
        m_gPrivilegeID = CType(drReader(0), Guid)
        ' IsDBNull is checked first because CDec and CBool cannot convert DBNull. A null column
        ' becomes an empty Nullable instead of failing.
        m_decAccessID = If(Not drReader.IsDBNull(1), New Decimal?(CDec(drReader(1))), Nothing)
        m_strAccessDescription = CStr(If(drReader.IsDBNull(2), Nothing, drReader(2)))
        m_blnAccessInsert = If(Not drReader.IsDBNull(3), New Boolean?(CBool(drReader(3))), Nothing)
        m_blnAccessUpdate = If(Not drReader.IsDBNull(4), New Boolean?(CBool(drReader(4))), Nothing)
        m_blnAccessDelete = If(Not drReader.IsDBNull(5), New Boolean?(CBool(drReader(5))), Nothing)
        m_blnAccessView = If(Not drReader.IsDBNull(6), New Boolean?(CBool(drReader(6))), Nothing)
        m_blnAccessIsActive = If(Not drReader.IsDBNull(7), New Boolean?(CBool(drReader(7))), Nothing)
    End Sub

    ''' <summary>
    ''' Reads by name through precomputed ordinals, for result sets whose column order differs from
    ''' CreateSelect or that hold extra or fewer columns. A field whose ordinal is -1 keeps its
    ''' default, so a missing key column leaves PrivilegeID as Guid.Empty. As with the positional
    ''' constructor, the object counts as an existing, unchanged row.
    ''' </summary>
    Public Sub New(drReader As SqlDataReader, oOrdinals As Ordinals)
        If oOrdinals.FieldPrivilegeID > -1 Then m_gPrivilegeID = CType(drReader(oOrdinals.FieldPrivilegeID), Guid)
        If oOrdinals.FieldAccessID > -1 Then m_decAccessID = If(Not drReader.IsDBNull(oOrdinals.FieldAccessID), New Decimal?(CDec(drReader(oOrdinals.FieldAccessID))), Nothing)
        If oOrdinals.FieldAccessDescription > -1 Then m_strAccessDescription = CStr(If(drReader.IsDBNull(oOrdinals.FieldAccessDescription), Nothing, drReader(oOrdinals.FieldAccessDescription)))
        If oOrdinals.FieldAccessInsert > -1 Then m_blnAccessInsert = If(Not drReader.IsDBNull(oOrdinals.FieldAccessInsert), New Boolean?(CBool(drReader(oOrdinals.FieldAccessInsert))), Nothing)
        If oOrdinals.FieldAccessUpdate > -1 Then m_blnAccessUpdate = If(Not drReader.IsDBNull(oOrdinals.FieldAccessUpdate), New Boolean?(CBool(drReader(oOrdinals.FieldAccessUpdate))), Nothing)
        If oOrdinals.FieldAccessDelete > -1 Then m_blnAccessDelete = If(Not drReader.IsDBNull(oOrdinals.FieldAccessDelete), New Boolean?(CBool(drReader(oOrdinals.FieldAccessDelete))), Nothing)
        If oOrdinals.FieldAccessView > -1 Then m_blnAccessView = If(Not drReader.IsDBNull(oOrdinals.FieldAccessView), New Boolean?(CBool(drReader(oOrdinals.FieldAccessView))), Nothing)
        If oOrdinals.FieldAccessIsActive > -1 Then m_blnAccessIsActive = If(Not drReader.IsDBNull(oOrdinals.FieldAccessIsActive), New Boolean?(CBool(drReader(oOrdinals.FieldAccessIsActive))), Nothing)
    End Sub

    ''' <summary>
    ''' Every property setter routes through here, and only after its backing field has actually
    ''' changed.
    ''' </summary>
    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Changing the key raises PropertyChanged but does not set the dirty flag. Save on an existing
    ''' record therefore issues no UPDATE for a key change alone.
    ''' </summary>
    Public Property PrivilegeID As Guid
        Get
            Return m_gPrivilegeID
        End Get
        Set(value As Guid)
            If Not Object.Equals(m_gPrivilegeID, value) Then
                m_gPrivilegeID = value
                RaisePropertyChanged("PrivilegeID")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable.Equals treats two empty values as equal and an empty value as unequal to any
    ''' number. Setting Nothing over Nothing neither dirties the record nor raises the event, while
    ''' Nothing over 5 does both.
    ''' </summary>
    Public Property AccessID As Decimal?
        Get
            Return m_decAccessID
        End Get
        Set(value As Decimal?)
            If Not m_decAccessID.Equals(value) Then
                m_decAccessID = value
                m_blnIsDirty = True
                RaisePropertyChanged("AccessID")
            End If
        End Set
    End Property

    Public Property AccessDescription As String
        Get
            Return m_strAccessDescription
        End Get
        Set(value As String)
            ' Object.Equals accepts Nothing on either side and compares string contents, so
            ' assigning an equal string changes nothing.
            If Not Object.Equals(m_strAccessDescription, value) Then
                m_strAccessDescription = value
                m_blnIsDirty = True
                RaisePropertyChanged("AccessDescription")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The five flag setters follow the AccessID pattern. Only a real change to the Nullable value
    ''' marks the record dirty and notifies listeners.
    ''' </summary>
    Public Property AccessInsert As Boolean?
        Get
            Return m_blnAccessInsert
        End Get
        Set(value As Boolean?)
            If Not m_blnAccessInsert.Equals(value) Then
                m_blnAccessInsert = value
                m_blnIsDirty = True
                RaisePropertyChanged("AccessInsert")
            End If
        End Set
    End Property

    Public Property AccessUpdate As Boolean?
        Get
            Return m_blnAccessUpdate
        End Get
        Set(value As Boolean?)
            If Not m_blnAccessUpdate.Equals(value) Then
                m_blnAccessUpdate = value
                m_blnIsDirty = True
                RaisePropertyChanged("AccessUpdate")
            End If
        End Set
    End Property

    Public Property AccessDelete As Boolean?
        Get
            Return m_blnAccessDelete
        End Get
        Set(value As Boolean?)
            If Not m_blnAccessDelete.Equals(value) Then
                m_blnAccessDelete = value
                m_blnIsDirty = True
                RaisePropertyChanged("AccessDelete")
            End If
        End Set
    End Property

    Public Property AccessView As Boolean?
        Get
            Return m_blnAccessView
        End Get
        Set(value As Boolean?)
            If Not m_blnAccessView.Equals(value) Then
                m_blnAccessView = value
                m_blnIsDirty = True
                RaisePropertyChanged("AccessView")
            End If
        End Set
    End Property

    Public Property AccessIsActive As Boolean?
        Get
            Return m_blnAccessIsActive
        End Get
        Set(value As Boolean?)
            If Not m_blnAccessIsActive.Equals(value) Then
                m_blnAccessIsActive = value
                m_blnIsDirty = True
                RaisePropertyChanged("AccessIsActive")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fills parameters by index, so the index order here must match the Add order in CreateInsert.
    ''' Boxing an empty Nullable yields Nothing, which If replaces with DBNull.Value. For example,
    ''' an AccessID of Nothing is sent as SQL NULL, while 5 is sent as 5.
    ''' </summary>
    Protected Sub SetParamsInsert(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = CType(m_gPrivilegeID, Object)
        scCommand.Parameters(1).Value = If(CType(m_decAccessID, Object), DBNull.Value)
        scCommand.Parameters(2).Value = If(CType(m_strAccessDescription, Object), DBNull.Value)
        scCommand.Parameters(3).Value = If(CType(m_blnAccessInsert, Object), DBNull.Value)
        scCommand.Parameters(4).Value = If(CType(m_blnAccessUpdate, Object), DBNull.Value)
        scCommand.Parameters(5).Value = If(CType(m_blnAccessDelete, Object), DBNull.Value)
        scCommand.Parameters(6).Value = If(CType(m_blnAccessView, Object), DBNull.Value)
        scCommand.Parameters(7).Value = If(CType(m_blnAccessIsActive, Object), DBNull.Value)
    End Sub

    ''' <summary>
    ''' Uses the same index order as CreateUpdate. Index 0 feeds the WHERE clause, and SqlClient
    ''' binds parameters by name, so where it appears in the SQL text does not matter.
    ''' </summary>
    Protected Sub SetParamsUpdate(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = CType(m_gPrivilegeID, Object)
        scCommand.Parameters(1).Value = If(CType(m_decAccessID, Object), DBNull.Value)
        scCommand.Parameters(2).Value = If(CType(m_strAccessDescription, Object), DBNull.Value)
        scCommand.Parameters(3).Value = If(CType(m_blnAccessInsert, Object), DBNull.Value)
        scCommand.Parameters(4).Value = If(CType(m_blnAccessUpdate, Object), DBNull.Value)
        scCommand.Parameters(5).Value = If(CType(m_blnAccessDelete, Object), DBNull.Value)
        scCommand.Parameters(6).Value = If(CType(m_blnAccessView, Object), DBNull.Value)
        scCommand.Parameters(7).Value = If(CType(m_blnAccessIsActive, Object), DBNull.Value)
    End Sub

    ''' <summary>
    ''' Only the key is needed for the DELETE that CreateDelete builds.
    ''' </summary>
    Protected Sub SetParamsDelete(scCommand As SqlCommand)
        scCommand.Parameters(0).Value = CType(m_gPrivilegeID, Object)
    End Sub

    ''' <summary>
    ''' Writes into a CreateBulkMergeTable row by column index: 0 to 7 are the table fields and 8 is
    ''' the modified flag. Both methods must keep that column order. A new record that no setter has
    ''' touched carries False in column 8.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)
        drRow(0) = CType(m_gPrivilegeID, Object)
        drRow(1) = If(CType(m_decAccessID, Object), DBNull.Value)
        drRow(2) = If(CType(m_strAccessDescription, Object), DBNull.Value)
        drRow(3) = If(CType(m_blnAccessInsert, Object), DBNull.Value)
        drRow(4) = If(CType(m_blnAccessUpdate, Object), DBNull.Value)
        drRow(5) = If(CType(m_blnAccessDelete, Object), DBNull.Value)
        drRow(6) = If(CType(m_blnAccessView, Object), DBNull.Value)
        drRow(7) = If(CType(m_blnAccessIsActive, Object), DBNull.Value)
        ' This flag decides whether a matched row is updated during the MERGE. A clean record in
        ' the list leaves its table row as it is.
        drRow(8) = CType(m_blnIsDirty, Object)
    End Sub

    ''' <summary>
    ''' Fills the single key column of a CreateBulkDeleteTable row.
    ''' </summary>
    Protected Sub SetRowDelete(drRow As DataRow)
        drRow(0) = CType(m_gPrivilegeID, Object)
    End Sub

    ''' <summary>
    ''' No WHERE clause is passed, so this counts every row. COUNT(*) returns an int, which is
    ''' unboxed here.
    ''' </summary>
    Public Shared Function GetCount(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CType(LoadFromScalar(scCommand), Integer)
        End Using
    End Function

    ''' <summary>
    ''' No filter or sort is passed, so the rows come back in whatever order the server returns
    ''' them.
    ''' </summary>
    Public Shared Function LoadAll(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsxPrivilege)
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' The key goes in through a typed parameter, not through the WHERE text. Returns Nothing when
    ''' no row has that key.
    ''' </summary>
    Public Shared Function LoadByID(gPrivilegeID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As DbPcsxPrivilege
        Using scCommand As SqlCommand = CreateSelect(New String() {"[PrivilegeID] = @PrivilegeID"}, New SqlParameter() {CreateParam("@PrivilegeID", SqlDbType.UniqueIdentifier, gPrivilegeID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' New records are inserted, and existing ones are updated only when dirty. A clean existing
    ''' record causes no round trip. The flags are cleared only after ExecuteNonQuery returns, so a
    ''' failed write leaves the record scheduled for the next Save. An UPDATE that matches no row
    ''' still clears them.
    ''' </summary>
    Public Sub Save(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                scCommand.ExecuteNonQuery()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A record that was never saved causes no database call. A saved record is deleted by its key,
    ''' and the affected-row count is discarded.
    ''' </summary>
    Public Sub Delete(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing)
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Sends only new or dirty records to the merge, with inserts and updates on and deletes off.
    ''' An empty or fully clean list still creates, fills and drops #Source, and returns a Changes
    ''' of all zeros. A new record whose key already exists in the table matches instead of
    ''' inserting, and is updated only if it is also dirty.
    ''' </summary>
    Public Shared Function Save(lstRecords As List(Of DbPcsxPrivilege), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Dim llNewRecords As New LinkedList(Of DbPcsxPrivilege)
        Dim atNewRecords As DbPcsxPrivilege()

        For Each tRecord As DbPcsxPrivilege In lstRecords
            If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then llNewRecords.AddLast(tRecord)
        Next
        atNewRecords = llNewRecords.ToArray()

        Return BulkMerge(atNewRecords, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Sends every record, clean or not, with deletes on and no partition fields. Any table row
    ''' whose key is not in the list is deleted, so an empty list empties the whole xPrivilege
    ''' table. Clean records still match and keep their rows unchanged.
    ''' </summary>
    Public Shared Function Sync(lstRecords As List(Of DbPcsxPrivilege), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Returns the number of table rows removed. This can be lower than the list length when some
    ''' keys are not in the table.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of DbPcsxPrivilege), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' The temp table is created before the Try, so a failed CREATE propagates directly with
    ''' nothing to drop. The upload, merge and count run inside the Try. Any exception there is
    ''' captured and rethrown after the Finally. Flags on the records are cleared only once the
    ''' whole merge has succeeded.
    ''' </summary>
    Protected Shared Function BulkMerge(atRecords As DbPcsxPrivilege(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim exException As Exception = Nothing

        CreateMergeSourceTempTable(scConnection, stTransaction)

        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            Using scBulkMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                ' Assigning to the function name sets its return value. That value stands when
                ' control falls through past the flag-clearing loop below.
                BulkMerge = ProcessMerge(atRecords, scBulkMerge, scConnection, stTransaction)
            End Using

        Catch ex As Exception
            exException = ex

        Finally
            ' Without a caller transaction, the table is dropped whether or not the merge failed.
            ' Inside a transaction, a failure leaves #Source in place for the caller's transaction
            ' handling. While it exists, another bulk call on this connection fails at CREATE
            ' TABLE.
            If exException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If Not exException Is Nothing Then Throw exException

        ' Every record passed in ends as existing and clean, including the unchanged ones that
        ' Sync sends.
        For Each tRecord As DbPcsxPrivilege In atRecords
            tRecord.m_blnIsNew = False
            tRecord.m_blnIsDirty = False
        Next
    End Function

    ''' <summary>
    ''' Mirrors BulkMerge with the one-column delete table: keys are bulk-copied into #Source, then
    ''' a joined DELETE removes matching rows. The Return inside the Try still runs the Finally, so
    ''' the table is dropped before the count reaches the caller.
    ''' </summary>
    Protected Shared Function BulkDelete(atRecords As DbPcsxPrivilege(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Integer
        Dim exException As Exception = Nothing

        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            Using dtBulkDelete As DataTable = CreateBulkDeleteTable()
                For Each tRecord As DbPcsxPrivilege In atRecords
                    Dim drRow As DataRow = dtBulkDelete.NewRow()
                    tRecord.SetRowDelete(drRow)
                    dtBulkDelete.Rows.Add(drRow)
                Next
                Using sbcBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    sbcBulkCopy.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtBulkDelete.Columns
                        ' Mapping by name keeps the copy independent of where columns sit in
                        ' #Source.
                        sbcBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    sbcBulkCopy.WriteToServer(dtBulkDelete)
                End Using
            End Using
            Using scBulkDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                Return scBulkDelete.ExecuteNonQuery()
            End Using

        Catch ex As Exception
            exException = ex

        Finally
            If exException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If Not exException Is Nothing Then Throw exException
    End Function

    Protected Shared Function ProcessMerge(atRecords As DbPcsxPrivilege(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Changes
        Dim intInsertedRecords As Integer
        Dim intUpdatedRecords As Integer
        Dim intDeletedRecords As Integer

        Using drReader As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drReader.Read()
                    Select Case CType(drReader(0), String).ToLowerInvariant()
                        Case "insert"
                            intInsertedRecords += 1
                        Case "update"
                            intUpdatedRecords += 1
                        Case "delete"
                            intDeletedRecords += 1
                    End Select
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return New Changes(intInsertedRecords, intUpdatedRecords, intDeletedRecords)
    End Function

    ''' <summary>
    ''' Builds one DataTable row per record, in array order, and bulk-copies them into #Source.
    ''' __RecordIndex__ is an identity column that is absent from the DataTable, so the server fills
    ''' it itself.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(atRecords As DbPcsxPrivilege(), scConnection As SqlConnection, stTransaction As SqlTransaction)
        Using dtBulkMerge As DataTable = CreateBulkMergeTable()
            For Each tRecord As DbPcsxPrivilege In atRecords
                Dim drRow As DataRow = dtBulkMerge.NewRow()
                tRecord.SetRowMerge(drRow)
                dtBulkMerge.Rows.Add(drRow)
            Next
            Using sbcBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                sbcBulkCopy.DestinationTableName = "#Source"
                For Each dcColumn As DataColumn In dtBulkMerge.Columns
                    ' Name mapping is required here. #Source has __RecordIndex__ at position 8, so
                    ' mapping by position would send the modified flag into the identity column.
                    sbcBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                sbcBulkCopy.WriteToServer(dtBulkMerge)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Column types follow the parameter types used by CreateInsert and CreateUpdate. The modified
    ''' flag is NOT NULL, so every uploaded row must set it, which SetRowMerge does. #Source is
    ''' session-scoped, so it must be created, filled, merged and dropped on the same open
    ''' connection.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strCreate As String = "CREATE TABLE [#Source] ([PrivilegeID] UNIQUEIDENTIFIER, [AccessID] DECIMAL(29,9), [AccessDescription] NVARCHAR(MAX), [AccessInsert] BIT, [AccessUpdate] BIT, [AccessDelete] BIT, [AccessView] BIT, [AccessIsActive] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] BIT NOT NULL)"

        Using scCreate As New SqlCommand(strCreate, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            scCreate.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same temp table name as the merge path but holds only keys. The two paths cannot
    ''' both be active on one connection.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strCreate As String = "CREATE TABLE [#Source] ([PrivilegeID] UNIQUEIDENTIFIER)"

        Using scCreate As New SqlCommand(strCreate, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            scCreate.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Fails if #Source does not exist. Callers reach it only after their CREATE has succeeded,
    ''' because the create runs before each Try.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(scConnection As SqlConnection, stTransaction As SqlTransaction)
        Dim strDrop As String = "DROP TABLE [#Source]"

        Using scDrop As New SqlCommand(strDrop, scConnection, stTransaction)
            scDrop.CommandTimeout = SQLTIMEOUT
            scDrop.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Column names must equal the #Source column names, because the bulk copy maps by name. The
    ''' column order is the one SetRowMerge writes by index.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtTable As New DataTable("xPrivilege")

        dtTable.Columns.Add("PrivilegeID", GetType(Guid))
        dtTable.Columns.Add("AccessID", GetType(Decimal))
        dtTable.Columns.Add("AccessDescription", GetType(String))
        dtTable.Columns.Add("AccessInsert", GetType(Boolean))
        dtTable.Columns.Add("AccessUpdate", GetType(Boolean))
        dtTable.Columns.Add("AccessDelete", GetType(Boolean))
        dtTable.Columns.Add("AccessView", GetType(Boolean))
        dtTable.Columns.Add("AccessIsActive", GetType(Boolean))
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtTable
    End Function

    ''' <summary>
    ''' Holds one key column, matching CreateDeleteSourceTempTable and SetRowDelete.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("xPrivilege")

        dtTable.Columns.Add("PrivilegeID", GetType(Guid))
        Return dtTable
    End Function

    ''' <summary>
    ''' ExecuteScalar returns the first column of the first row, or Nothing when the result has no
    ''' rows.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Reads at most one row. Extra rows are ignored, and an empty result gives Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsxPrivilege
        Dim tRecord As DbPcsxPrivilege = Nothing

        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drReader.Read() Then
                    tRecord = New DbPcsxPrivilege(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return tRecord
    End Function

    ''' <summary>
    ''' An empty result gives an empty list, not Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsxPrivilege)
        Dim lstRecords As New List(Of DbPcsxPrivilege)

        Using drReader As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drReader.Read()
                    lstRecords.Add(New DbPcsxPrivilege(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

    ''' <summary>
    ''' The SQL type is set explicitly, so SqlClient does not infer it from the value.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' Uses the same WHERE handling as CreateSelect. The returned command is owned and disposed by
    ''' the caller.
    ''' </summary>
    Protected Shared Function CreateCount(astrWhere As String(), aspParams As SqlParameter(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSelect As String = "SELECT COUNT(*)" & vbCrLf & "FROM [xPrivilege]"
        Dim scCommand As SqlCommand

        ' Add the WHERE conditions.
        If (Not astrWhere Is Nothing) AndAlso (astrWhere.Length > 0) Then
            ' Each condition is wrapped in parentheses and ANDed, so a single condition gives
            ' WHERE (cond) and an empty or Nothing array gives no WHERE clause.
            strSelect &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If
        scCommand = New SqlCommand(strSelect, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        ' Add the parameters
        If (Not aspParams Is Nothing) AndAlso (aspParams.Length > 0) Then scCommand.Parameters.AddRange(aspParams)

        Return scCommand
    End Function

    ''' <summary>
    ''' A limit of -1 means no TOP clause.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' A negative limit omits TOP, while zero or more adds TOP (n): 5 gives SELECT TOP (5), and 0
    ''' returns no rows. The field list order is the one the positional constructor relies on.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere As String(), aspParams As SqlParameter(), astrSort As String(), intLimit As Integer, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSelect As String

        If intLimit < 0 Then
            strSelect = "SELECT "
        Else
            strSelect = "SELECT TOP (" & intLimit & ") "
        End If
        strSelect &= "[PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive]" & vbCrLf & "FROM [xPrivilege]"

        ' Add the WHERE conditions.
        If (Not astrWhere Is Nothing) AndAlso (astrWhere.Length > 0) Then
            ' For example, {"[AccessIsActive] = 1", "[AccessID] > @Min"} becomes WHERE
            ' ([AccessIsActive] = 1) AND ([AccessID] > @Min) across two lines. Fragments are
            ' pasted in as text, so values belong in aspParams, whose names must match the @-names
            ' used here.
            strSelect &= vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        ' Add the sort order.
        If (Not astrSort Is Nothing) AndAlso (astrSort.Length > 0) Then strSelect &= vbCrLf & "ORDER BY " & String.Join(", ", astrSort)

        ' Sort strings, when given, are joined with commas and used exactly as written, so callers
        ' add their own brackets and ASC or DESC.
        Dim scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        ' Add the parameters
        If (Not aspParams Is Nothing) AndAlso (aspParams.Length > 0) Then scCommand.Parameters.AddRange(aspParams)

        Return scCommand
    End Function

    ''' <summary>
    ''' Parameters are added without values, and SetParamsInsert fills them by index. The Add order
    ''' here is therefore part of the contract with that method.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strInsert As String = "INSERT INTO [xPrivilege] ([PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive])" & vbCrLf & "VALUES (@PrivilegeID, @AccessID, @AccessDescription, @AccessInsert, @AccessUpdate, @AccessDelete, @AccessView, @AccessIsActive)"
        Dim scCommand As New SqlCommand(strInsert, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@AccessID", SqlDbType.Decimal)
        scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit)
        scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit)
        scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit)
        scCommand.Parameters.Add("@AccessView", SqlDbType.Bit)
        scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit)
        Return scCommand
    End Function

    ''' <summary>
    ''' Writes every non-key column from the record, so all fields are rewritten even when only one
    ''' of them changed.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strUpdate As String = "UPDATE [xPrivilege]" & vbCrLf & "SET [AccessID] = @AccessID, [AccessDescription] = @AccessDescription, [AccessInsert] = @AccessInsert, [AccessUpdate] = @AccessUpdate, [AccessDelete] = @AccessDelete, [AccessView] = @AccessView, [AccessIsActive] = @AccessIsActive" & vbCrLf & "WHERE ([PrivilegeID] = @PrivilegeID)"
        Dim scCommand As New SqlCommand(strUpdate, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@AccessID", SqlDbType.Decimal)
        scCommand.Parameters.Add("@AccessDescription", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@AccessInsert", SqlDbType.Bit)
        scCommand.Parameters.Add("@AccessUpdate", SqlDbType.Bit)
        scCommand.Parameters.Add("@AccessDelete", SqlDbType.Bit)
        scCommand.Parameters.Add("@AccessView", SqlDbType.Bit)
        scCommand.Parameters.Add("@AccessIsActive", SqlDbType.Bit)
        Return scCommand
    End Function

    ''' <summary>
    ''' Single-key delete used by Delete and DeleteAsync.
    ''' </summary>
    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strDelete As String = "DELETE FROM [xPrivilege]" & vbCrLf & "WHERE [PrivilegeID] = @PrivilegeID"
        Dim scCommand As New SqlCommand(strDelete, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        scCommand.Parameters.Add("@PrivilegeID", SqlDbType.UniqueIdentifier)
        Return scCommand
    End Function

    ''' <summary>
    ''' Builds a batch that merges #Source into xPrivilege and returns one row per affected target
    ''' row through a table variable. The key match treats two NULL keys as equal, so a NULL-key
    ''' source row matches a NULL-key target row. Optional partition fields narrow both the match
    ''' and the delete to rows whose listed columns agree. Both callers in this class pass Nothing.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields As String(), scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf & "MERGE INTO [xPrivilege] AS d" & vbCrLf & "USING [#Source] AS s" & vbCrLf & "ON (((d.[PrivilegeID] IS NOT NULL AND s.[PrivilegeID] IS NOT NULL AND d.[PrivilegeID] = s.[PrivilegeID]) OR (d.[PrivilegeID] IS NULL AND s.[PrivilegeID] IS NULL)))" & vbCrLf

        ' Partition the changes using the partitioning fields.
        If (Not astrPartitionFields Is Nothing) AndAlso (astrPartitionFields.Length > 0) Then strSQL &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbCrLf

        ' Add the INSERT action.
        If blnInsert Then
            ' Source rows whose key is missing from the table are inserted with all eight fields.
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
            strSQL &= "    THEN INSERT ([PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive])" & vbCrLf
            strSQL &= "    VALUES (s.[PrivilegeID], s.[AccessID], s.[AccessDescription], s.[AccessInsert], s.[AccessUpdate], s.[AccessDelete], s.[AccessView], s.[AccessIsActive])" & vbCrLf
        End If
        ' Add the DELETE action.
        If blnDelete Then
            ' With partition fields, only target rows whose partition columns equal the
            ' @-parameters of the same names are deleted. This method adds no such parameters, so
            ' a caller using partitions must add them to the command before running it.
            If (Not astrPartitionFields Is Nothing) AndAlso (astrPartitionFields.Length > 0) Then
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbCrLf
            Else
                ' Without partitions, every target row with no matching source key is deleted.
                ' This is what makes Sync remove rows that are absent from its list.
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If
            strSQL &= "    THEN DELETE" & vbCrLf
        End If
        ' Add the UPDATE action.
        If blnUpdate Then
            ' Only source rows flagged as modified overwrite their matched target. Clean matches
            ' produce no action and no output row.
            strSQL &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
            strSQL &= "    THEN UPDATE SET d.[AccessID] = s.[AccessID], d.[AccessDescription] = s.[AccessDescription], d.[AccessInsert] = s.[AccessInsert], d.[AccessUpdate] = s.[AccessUpdate], d.[AccessDelete] = s.[AccessDelete], d.[AccessView] = s.[AccessView], d.[AccessIsActive] = s.[AccessIsActive]" & vbCrLf
        End If
        ' Finish off the SQL statement.
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        ' The OUTPUT clause above ends the MERGE with the semicolon MERGE requires. This SELECT
        ' then streams the captured actions to ProcessMerge.
        strSQL &= "SELECT * FROM @Output"

        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Deletes every target row whose key appears in #Source, using the same null-aware key match
    ''' as the merge.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DELETE d" & vbCrLf & "FROM [xPrivilege] d" & vbCrLf & "INNER JOIN [#Source] s ON (((d.[PrivilegeID] IS NOT NULL AND s.[PrivilegeID] IS NOT NULL AND d.[PrivilegeID] = s.[PrivilegeID]) OR (d.[PrivilegeID] IS NULL AND s.[PrivilegeID] IS NULL)))"

        Return New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
    End Function

    ''' <summary>
    ''' Doubles any closing bracket before wrapping the name, so a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Filters on AccessIsActive = 1, so rows holding 0 or NULL there are left out.
    ''' </summary>
    Public Shared Function LoadAllActive(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsxPrivilege)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[AccessIsActive] = 1"}, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Bracketed field names in the same order as CreateSelect's list and the positional
    ''' constructor.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() = New String() {"[PrivilegeID]", "[AccessID]", "[AccessDescription]", "[AccessInsert]", "[AccessUpdate]", "[AccessDelete]", "[AccessView]", "[AccessIsActive]"}

    ''' <summary>
    ''' Resolves each field's column position once per reader, so the name-based constructor can run
    ''' per row without looking names up again.
    ''' </summary>
    Public NotInheritable Class Ordinals
        Public FieldPrivilegeID As Integer
        Public FieldAccessID As Integer
        Public FieldAccessDescription As Integer
        Public FieldAccessInsert As Integer
        Public FieldAccessUpdate As Integer
        Public FieldAccessDelete As Integer
        Public FieldAccessView As Integer
        Public FieldAccessIsActive As Integer

        ''' <summary>
        ''' Names are compared in lowercase, so matching ignores case. IndexOf gives -1 for an
        ''' absent column and the first position when a name repeats. An optional prefix is
        ''' prepended before lookup, so with "p_" the key is looked up as p_privilegeid.
        ''' </summary>
        Public Sub New(drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFieldNames As New List(Of String)

            For i As Integer = 0 To drReader.FieldCount - 1
                lstFieldNames.Add(drReader.GetName(i).ToLower())
            Next

            FieldPrivilegeID = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "PrivilegeID").ToLower())
            FieldAccessID = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "AccessID").ToLower())
            FieldAccessDescription = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "AccessDescription").ToLower())
            FieldAccessInsert = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "AccessInsert").ToLower())
            FieldAccessUpdate = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "AccessUpdate").ToLower())
            FieldAccessDelete = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "AccessDelete").ToLower())
            FieldAccessView = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "AccessView").ToLower())
            FieldAccessIsActive = lstFieldNames.IndexOf((If(strFieldPrefix, String.Empty) & "AccessIsActive").ToLower())
        End Sub

    End Class

    ''' <summary>
    ''' Async twin of LoadAllActive. The command is disposed only after the awaited load has
    ''' finished.
    ''' </summary>
    Public Shared Async Function LoadAllActiveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsxPrivilege))
        Using scCommand As SqlCommand = CreateSelect(New String() {"[AccessIsActive] = 1"}, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Async twin of GetCount, unboxing the awaited COUNT(*) result to Integer.
    ''' </summary>
    Public Shared Async Function GetCountAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CType(Await LoadFromScalarAsync(scCommand), Integer)
        End Using
    End Function

    ''' <summary>
    ''' Async twin of LoadAll, with no filter or sort.
    ''' </summary>
    Public Shared Async Function LoadAllAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsxPrivilege))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Async twin of LoadByID. The result is Nothing when no row has the key.
    ''' </summary>
    Public Shared Async Function LoadByIDAsync(gPrivilegeID As Guid, scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsxPrivilege)
        Using scCommand As SqlCommand = CreateSelect(New String() {"[PrivilegeID] = @PrivilegeID"}, New SqlParameter() {CreateParam("@PrivilegeID", SqlDbType.UniqueIdentifier, gPrivilegeID)}, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Makes the same insert-or-update choice as Save. The flags are cleared only after the awaited
    ''' write completes without an exception.
    ''' </summary>
    Public Async Function SaveAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Function

    ''' <summary>
    ''' Async twin of Delete, which skips records that were never saved.
    ''' </summary>
    Public Async Function DeleteAsync(scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>
    ''' Picks the same new or dirty records as the synchronous Save, then merges them without
    ''' deletes.
    ''' </summary>
    Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsxPrivilege), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim llNewRecords As New LinkedList(Of DbPcsxPrivilege)

        For Each tRecord As DbPcsxPrivilege In lstRecords
            If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then llNewRecords.AddLast(tRecord)
        Next
        Return Await BulkMergeAsync(llNewRecords.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Like Sync, this deletes every table row that is not in the list, so an empty list clears the
    ''' table.
    ''' </summary>
    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsxPrivilege), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsxPrivilege), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Follows BulkMerge step for step. The Finally calls the synchronous DropSourceTempTable,
    ''' because Visual Basic does not allow Await inside a Finally block.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsxPrivilege(), blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim exException As Exception = Nothing
        Dim cChanges As Changes

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)
            Using scBulkMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                cChanges = Await ProcessMergeAsync(atRecords, scBulkMerge, scConnection, stTransaction)
            End Using

        Catch ex As Exception
            exException = ex

        Finally
            If exException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If Not exException Is Nothing Then Throw exException

        For Each tRecord As DbPcsxPrivilege In atRecords
            tRecord.m_blnIsNew = False
            tRecord.m_blnIsDirty = False
        Next
        ' cChanges is returned only when the merge succeeded, since any failure has already been
        ' rethrown above.
        Return cChanges
    End Function

    ''' <summary>
    ''' Async twin of BulkDelete. Its cleanup also uses the synchronous drop inside Finally.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsxPrivilege(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Integer)
        Dim exException As Exception = Nothing

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try
            Using dtBulkDelete As DataTable = CreateBulkDeleteTable()
                For Each tRecord As DbPcsxPrivilege In atRecords
                    Dim drRow As DataRow = dtBulkDelete.NewRow()
                    tRecord.SetRowDelete(drRow)
                    dtBulkDelete.Rows.Add(drRow)
                Next
                Using sbcBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    sbcBulkCopy.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtBulkDelete.Columns
                        sbcBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    Await sbcBulkCopy.WriteToServerAsync(dtBulkDelete)
                End Using
            End Using
            Using scBulkDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                Return Await scBulkDelete.ExecuteNonQueryAsync()
            End Using

        Catch ex As Exception
            exException = ex

        Finally
            If exException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If Not exException Is Nothing Then Throw exException
    End Function

    ''' <summary>
    ''' Async twin of ProcessMerge, with the same case-insensitive tally of INSERT, UPDATE and
    ''' DELETE actions.
    ''' </summary>
    Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsxPrivilege(), scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInsertedRecords As Integer
        Dim intUpdatedRecords As Integer
        Dim intDeletedRecords As Integer

        Using drReader As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    Select Case CType(drReader(0), String).ToLowerInvariant()
                        Case "insert"
                            intInsertedRecords += 1
                        Case "update"
                            intUpdatedRecords += 1
                        Case "delete"
                            intDeletedRecords += 1
                    End Select
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return New Changes(intInsertedRecords, intUpdatedRecords, intDeletedRecords)
    End Function

    ''' <summary>
    ''' Async twin of UploadMergeRecordsToTemp. Name mapping is needed here for the same reason, the
    ''' identity column's position in #Source.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords As DbPcsxPrivilege(), scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Using dtBulkMerge As DataTable = CreateBulkMergeTable()
            For Each tRecord As DbPcsxPrivilege In atRecords
                Dim drRow As DataRow = dtBulkMerge.NewRow()
                tRecord.SetRowMerge(drRow)
                dtBulkMerge.Rows.Add(drRow)
            Next
            Using sbcBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                sbcBulkCopy.DestinationTableName = "#Source"
                For Each dcColumn As DataColumn In dtBulkMerge.Columns
                    sbcBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                Await sbcBulkCopy.WriteToServerAsync(dtBulkMerge)
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Creates the same #Source layout as CreateMergeSourceTempTable, and must run on the
    ''' connection that later uploads and merges.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strCreate As String = "CREATE TABLE [#Source] ([PrivilegeID] UNIQUEIDENTIFIER, [AccessID] DECIMAL(29,9), [AccessDescription] NVARCHAR(MAX), [AccessInsert] BIT, [AccessUpdate] BIT, [AccessDelete] BIT, [AccessView] BIT, [AccessIsActive] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [" & BULK_MERGE_MODIFIED_FLAG_FIELD & "] BIT NOT NULL)"

        Using scCreate As New SqlCommand(strCreate, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            Await scCreate.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Creates the key-only #Source used by BulkDeleteAsync.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strCreate As String = "CREATE TABLE [#Source] ([PrivilegeID] UNIQUEIDENTIFIER)"

        Using scCreate As New SqlCommand(strCreate, scConnection, stTransaction)
            scCreate.CommandTimeout = SQLTIMEOUT
            Await scCreate.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlConnection, stTransaction As SqlTransaction) As Task
        Dim strDrop As String = "DROP TABLE [#Source]"

        Using scDrop As New SqlCommand(strDrop, scConnection, stTransaction)
            scDrop.CommandTimeout = SQLTIMEOUT
            Await scDrop.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Awaits ExecuteScalarAsync, which yields Nothing when the result has no rows.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Reads at most one row, and gives Nothing when the result is empty.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlCommand) As Task(Of DbPcsxPrivilege)
        Dim tRecord As DbPcsxPrivilege = Nothing

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drReader.ReadAsync() Then
                    tRecord = New DbPcsxPrivilege(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return tRecord
    End Function

    ''' <summary>
    ''' Builds one object per row through the positional constructor. An empty result gives an empty
    ''' list.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlCommand) As Task(Of List(Of DbPcsxPrivilege))
        Dim lstRecords As New List(Of DbPcsxPrivilege)

        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    lstRecords.Add(New DbPcsxPrivilege(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return lstRecords
    End Function

End Class
