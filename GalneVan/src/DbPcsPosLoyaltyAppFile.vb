' Maps rows of the PosLoyaltyAppFiles table, each a GUID key with a file name and binary content,
' to objects that track whether they are new or modified and raise change notifications. Single
' records are read through dynamically built SELECTs and written with one INSERT, UPDATE or
' DELETE, chosen from those flags. Batch save, sync and delete bulk-copy the records into a
' session temp table named #Source, run one MERGE or joined DELETE against it, and then drop the
' table. Every step of a batch must therefore share one connection and transaction. The Async
' region repeats the same flows with awaited ADO.NET calls.
Option Strict On
Option Explicit On
Option Infer On

Imports System.ComponentModel
Imports System.Data.SqlClient
''' <summary>Representation of PosLoyaltyAppFiles table.</summary>
Public Class DbPcsPosLoyaltyAppFile
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' CommandTimeout is in seconds, so every command built here may run for 30 seconds.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30

    ''' <summary>Name of the source column that marks modified records in bulk merge. Only marked records are updated.</summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    ''' <summary>
    ''' Row key. The parameterless constructor gives a new object a fresh GUID, and every per-row
    ''' UPDATE and DELETE, and every bulk match, looks rows up by this value.
    ''' </summary>
    Private m_gPosLoyaltyAppFileID As System.Guid
    Private m_strFileName As String
    Private m_abytFileData As Byte()

    ''' <summary>
    ''' True only for objects made by the parameterless constructor; both reader constructors leave
    ''' it False. Save uses it to choose INSERT or UPDATE, and Delete uses it to skip rows never
    ''' written. It is cleared after a successful insert or bulk merge.
    ''' </summary>
    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by the FileName and FileData setters; the key setter leaves it unchanged. SetRowMerge
    ''' copies it into the __MODIFIED__ column, so a bulk merge updates a matched row only when this
    ''' flag was set.
    ''' </summary>
    Private m_blnIsDirty As Boolean

    ''' <summary>
    ''' Raised by the setters with the property name as a literal string.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property PosLoyaltyAppFileID As System.Guid
        Get
            Return m_gPosLoyaltyAppFileID
        End Get
        Set(ByVal value As System.Guid)
            ' Object.Equals compares the boxed GUIDs by value, so assigning the current key raises
            ' no event.
            If Not Object.Equals(m_gPosLoyaltyAppFileID, value) Then
                m_gPosLoyaltyAppFileID = value
                RaisePropertyChanged("PosLoyaltyAppFileID")
            End If
        End Set
    End Property

    Public Property FileName As String
        Get
            Return m_strFileName
        End Get
        Set(ByVal value As String)
            ' Object.Equals also handles Nothing on either side, so assigning Nothing over Nothing
            ' does nothing, while any different string marks the record dirty.
            If Not Object.Equals(m_strFileName, value) Then
                m_strFileName = value
                m_blnIsDirty = True
                RaisePropertyChanged("FileName")
            End If
        End Set
    End Property

    Public Property FileData As Byte()
        Get
            Return m_abytFileData
        End Get
        Set(ByVal value As Byte())
            ' Arrays are not compared here, so every assignment, even of the same array instance,
            ' marks the record dirty and raises the event.
            m_abytFileData = value
            m_blnIsDirty = True
            RaisePropertyChanged("FileData")
        End Set
    End Property

    ''' <summary>
    ''' Creates an unsaved record. Save or a batch Save will INSERT it because m_blnIsNew is True.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        m_gPosLoyaltyAppFileID = System.Guid.NewGuid()
        m_blnIsNew = True
    End Sub

    ''' <summary>
    ''' Reads columns by position 0, 1 and 2, which is the column order CreateSelect writes, so it
    ''' suits only readers from that SELECT. m_blnIsNew stays False, so the object counts as already
    ''' stored and clean.
    ''' </summary>
    Protected Sub New(ByVal drReader As SqlDataReader)
        MyBase.New()

        m_gPosLoyaltyAppFileID = CType(drReader(0), System.Guid)
        m_strFileName = CType(drReader(1), String)
        m_abytFileData = CType(drReader(2), Byte())
    End Sub

    ''' <summary>
    ''' Reads only the columns that Ordinals found. A field whose ordinal is -1 keeps its default,
    ''' Guid.Empty or Nothing. The record is treated as existing and clean.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        MyBase.New()

        If oOrdinals.FieldPosLoyaltyAppFileID > -1 Then m_gPosLoyaltyAppFileID = CType(drReader.Item(oOrdinals.FieldPosLoyaltyAppFileID), System.Guid)
        If oOrdinals.FieldFileName > -1 Then m_strFileName = CType(drReader.Item(oOrdinals.FieldFileName), String)
        If oOrdinals.FieldFileData > -1 Then m_abytFileData = CType(drReader.Item(oOrdinals.FieldFileData), Byte())
    End Sub

    ''' <summary>
    ''' Property names arrive as literal strings, so renaming a property also means updating the
    ''' string passed by its setter.
    ''' </summary>
    Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

    ''' <summary>
    ''' Column names in brackets, in the same order the SELECT lists them.
    ''' </summary>
    Public Shared ReadOnly EscapedSelectFields As String() =
    {
        "[PosLoyaltyAppFileID]", "[FileName]", "[FileData]"
    }

    ''' <summary>
    ''' Fills parameters by index, in the order CreateInsert adds them: 0 key, 1 name, 2 data. The
    ''' SQL binds by name, so only these indexes must agree with that Add order.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosLoyaltyAppFileID
        scCommand.Parameters(1).Value = m_strFileName
        scCommand.Parameters(2).Value = m_abytFileData
    End Sub

    ''' <summary>
    ''' CreateUpdate adds the same three parameters in the same order. The key goes only into the
    ''' WHERE clause, so it selects the row rather than changing it.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosLoyaltyAppFileID
        scCommand.Parameters(1).Value = m_strFileName
        scCommand.Parameters(2).Value = m_abytFileData
    End Sub

    ''' <summary>
    ''' CreateDelete has a single parameter, the key.
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlCommand)
        scCommand.Parameters(0).Value = m_gPosLoyaltyAppFileID
    End Sub

    ''' <summary>
    ''' Fills the DataRow in CreateBulkMergeTable column order. Column 3 is the modified flag that
    ''' the MERGE update clause tests.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_gPosLoyaltyAppFileID
        drRow(1) = m_strFileName
        drRow(2) = m_abytFileData
        drRow(3) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Only the key is needed, because CreateBulkDelete joins on the key alone.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_gPosLoyaltyAppFileID
    End Sub

#Region "Static"

    ''' <summary>Gets number of records in table.</summary>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    ''' <returns>Number of records.</returns>
    Public Shared Function GetCount(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        ' COUNT(*) comes back as an Int32 boxed in Object, which the CType unboxes. With no WHERE
        ' it counts the whole table.
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CType(LoadFromScalar(scCommand), Integer)
        End Using
    End Function

    ''' <summary>Reads all records from database.</summary>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    ''' <returns>List of records.</returns>
    Public Shared Function LoadAll(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As List(Of DbPcsPosLoyaltyAppFile)
        ' All-Nothing arguments give an unfiltered, unsorted SELECT with no TOP, so every row,
        ' with its full FileData, is read into memory.
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>Reads record by specified key values.</summary>
    ''' <param name="gPosLoyaltyAppFileID">Key value.</param>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    ''' <returns>Record if found.</returns>
    Public Shared Function LoadByID(ByVal gPosLoyaltyAppFileID As System.Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As DbPcsPosLoyaltyAppFile
        ' The key is passed as a typed UniqueIdentifier parameter, not concatenated into the SQL
        ' text.
        Using scCommand As SqlCommand = CreateSelect(
        {
           "[PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"
        },
        {
          CreateParam("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier, gPosLoyaltyAppFileID)
        },
        Nothing, scConnection, stTransaction)

            ' Returns Nothing when no row matches. When several rows match, only the first is
            ' used.
            Return LoadFromCommand(scCommand)
        End Using
    End Function

#End Region

#Region "Dynamic"

    ''' <summary>Saves current record to database. Automcatically selects insert or update according to state of record.</summary>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Public Sub Save(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        ' A new record is inserted whatever its dirty flag. An existing record sends an UPDATE
        ' only when dirty, so a clean loaded record makes no database call.
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                scCommand.ExecuteNonQuery()
                ' Flags are cleared only after ExecuteNonQuery returns. If it throws, the record
                ' stays new or dirty and can be saved again.
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        Else
            If m_blnIsDirty Then
                Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                    SetParamsUpdate(scCommand)
                    scCommand.ExecuteNonQuery()
                    m_blnIsNew = False
                    m_blnIsDirty = False
                End Using
            End If
        End If
    End Sub

    ''' <summary>Deletes current record from database. Newly created record (before Save call) cannot be deleted these way.</summary>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Public Sub Delete(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing)
        ' A record still marked new has no row yet and is skipped silently. Delete never changes
        ' the flags.
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                scCommand.ExecuteNonQuery()
            End Using
        End If
    End Sub

#End Region

#Region "Batch Save/Delete"

    ''' <summary>Saves collection of records into database.</summary>
    ''' <remarks>To save database space and increase performance, only records marked as new or dirty are processed.</remarks>
    ''' <param name="lstRecords">List of records to save.</param>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsPosLoyaltyAppFile), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        ' Collects new or dirty records in list order. Clean records are not uploaded at all, so
        ' they are neither updated nor counted.
        Dim llFiltered As New LinkedList(Of DbPcsPosLoyaltyAppFile)

        For Each oRecord As DbPcsPosLoyaltyAppFile In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
                llFiltered.AddLast(oRecord)
            End If
        Next

        ' Insert and update are on and delete is off, so table rows missing from the list are
        ' kept. An empty filtered list still creates #Source, uploads zero rows, runs the MERGE
        ' and drops the table, returning all-zero Changes.
        Return BulkMerge(llFiltered.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>Synchronize database table with provided collection of records (full outer join). All missing records are created, existing records are updated, abscent records are removed.</summary>
    ''' <param name="lstRecords">List of records to sync.</param>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsPosLoyaltyAppFile), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Changes
        ' Every record goes to the merge, with delete on and no partition, so each table row whose
        ' key is not in the list is removed; an empty list deletes the whole table. Example: 3
        ' listed records, one new, one dirty, one clean, plus 2 unlisted table rows, give Inserted
        ' 1, Updated 1, Deleted 2, Total 4.
        Return BulkMerge(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>Removes table records that are contained in provided collection.</summary>
    ''' <param name="lstRecords">List of records to delete.</param>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    ''' <returns>Number of records that were removed from database.</returns>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsPosLoyaltyAppFile), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Integer
        ' The returned count is of table rows removed. It can be lower than the list size when
        ' keys repeat or were never stored.
        Return BulkDelete(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>Result of batch operation.</summary>
    Public Structure Changes
        ''' <summary>
        ''' Total is the plain sum; New Changes(2, 1, 0) gives Total 3.
        ''' </summary>
        Public Sub New(ByVal intInserted As Integer, ByVal intUpdated As Integer, ByVal intDeleted As Integer)
            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted
        End Sub
        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer
    End Structure

    ''' <summary>Performs SQL MERGE on target table using predefined technique.</summary>
    ''' <remarks>
    ''' Current technique: upload data to temporary table using SQLBulkCopy and perform merge operation on server side.
    ''' Required temporary table is created and removed automatically. For better performance high record update operation 
    ''' is skipped if record is not marked modified (or new). This function will set all records as not new after successful
    ''' execution.
    ''' </remarks>
    ''' <param name="atRecords">Collection of records to execute merge.</param>
    ''' <param name="blnInsert">Include insert of new records.</param>
    ''' <param name="blnUpdate">Include update of changed records.</param>
    ''' <param name="blnDelete">Include removal of existing records (no partition).</param>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    ''' <returns>Number of inserted, updated and deleted records.</returns>
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsPosLoyaltyAppFile(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        ' Assigned only by ProcessMerge. If anything throws first, the exception is rethrown
        ' before oResult is returned.
        Dim oResult As Changes
        Dim exError As Exception = Nothing

        ' Called outside the Try. If CREATE TABLE fails, for example because #Source already
        ' exists on this connection, nothing is dropped and the exception passes straight up.
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            ' The upload must come before the MERGE runs, because the MERGE reads #Source. Every
            ' step uses the same connection, since a local temp table is visible only to the
            ' session that created it.
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oResult = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Drops #Source after success, or after a failure when no transaction was passed.
            ' After a failure inside a caller's transaction the drop is skipped and the table is
            ' left as it is.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        ' The error is rethrown after the Finally has run, so on failure the loop below never runs
        ' and the records keep their new and dirty flags.
        If Not exError Is Nothing Then
            Throw exError
        End If

        ' Every record passed in is marked stored and clean, including records the merge left
        ' alone, such as clean records in a Sync.
        For Each oRecord As DbPcsPosLoyaltyAppFile In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next

        Return oResult
    End Function

    ''' <summary>Processes records to bulk delete them from database.</summary>
    ''' <param name="atRecords">Array of records to be deleted.</param>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    ''' <returns>Number of deleted records.</returns>
    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsPosLoyaltyAppFile(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Integer
        Dim exError As Exception = Nothing
        ' Row count reported by the joined DELETE.
        Dim intDeletedCount As Integer

        ' As in BulkMerge, table creation sits outside the Try, so a failed CREATE skips the drop.
        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            Using dtTable As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow

                ' One row per record, holding only the key. Duplicate records produce duplicate
                ' #Source rows.
                For Each oRecord As DbPcsPosLoyaltyAppFile In atRecords
                    drRow = dtTable.NewRow()
                    oRecord.SetRowDelete(drRow)
                    dtTable.Rows.Add(drRow)
                Next

                ' Passing the transaction keeps the copy in the same transaction as the CREATE
                ' TABLE and the DELETE.
                Using blkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    blkCopy.DestinationTableName = "#Source"
                    ' Mapping by name pairs the single DataTable column with the #Source column of
                    ' the same name.
                    For Each dcColumn As DataColumn In dtTable.Columns
                        blkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    blkCopy.WriteToServer(dtTable)
                End Using
            End Using

            Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' A table row joined to several #Source rows is deleted, and counted, once.
                intDeletedCount = scMerge.ExecuteNonQuery()
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Same cleanup rule as BulkMerge: skip the drop only when a failure happened inside a
            ' caller's transaction.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If Not exError Is Nothing Then
            Throw exError
        End If

        Return intDeletedCount
    End Function

    ''' <summary>Executes merge query and counts the results.</summary>
    ''' <param name="atRecords">Array of records used to create merge query.</param>
    ''' <param name="scMerge">SqlCommand created by CreateBulkMerge() function.</param>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    ''' <returns>Result of operation.</returns>
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsPosLoyaltyAppFile(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Changes
        Dim intInsertCount As Integer
        Dim intUpdateCount As Integer
        Dim intDeleteCount As Integer

        ' The batch ends with SELECT * FROM @Output, which returns one row per affected table row:
        ' the MERGE action text in column 0 and the source record index in column 1.
        Using drResult As SqlDataReader = scMerge.ExecuteReader()
            Try
                While drResult.Read()
                    ' $action yields INSERT, UPDATE or DELETE. Lower-casing makes the match
                    ' case-independent, and any other value is ignored. Example: rows INSERT,
                    ' UPDATE, UPDATE give Changes(1, 2, 0).
                    Select Case CStr(drResult(0)).ToLowerInvariant()
                        Case "insert"
                            intInsertCount += 1
                        Case "update"
                            intUpdateCount += 1
                        Case "delete"
                            intDeleteCount += 1
                    End Select
                End While
            Finally
                drResult.Close()
            End Try
        End Using

        Return New Changes(intInsertCount, intUpdateCount, intDeleteCount)
    End Function

    ''' <summary>Uploads records to temporary table for merge.</summary>
    ''' <param name="atRecords">Array of records to upload.</param>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsPosLoyaltyAppFile(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' The whole batch, FileData included, is copied into an in-memory DataTable before
        ' anything is sent.
        Using dtTable As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            For Each oRecord As DbPcsPosLoyaltyAppFile In atRecords
                drRow = dtTable.NewRow()
                oRecord.SetRowMerge(drRow)
                dtTable.Rows.Add(drRow)
            Next

            ' Must use the same connection and transaction as the CREATE TABLE, or #Source is not
            ' visible to the copy.
            Using blkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                blkCopy.DestinationTableName = "#Source"
                ' Mapping by name is required here. In #Source the fourth column is
                ' __RecordIndex__ and the fifth is __MODIFIED__, while the DataTable has
                ' __MODIFIED__ fourth, so mapping by position would misalign them. __RecordIndex__
                ' is left unmapped and IDENTITY(0, 1) numbers the uploaded rows from 0.
                For Each dcColumn As DataColumn In dtTable.Columns
                    blkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                blkCopy.WriteToServer(dtTable)
            End Using
        End Using
    End Sub

    ''' <summary>Creates temporary table for merging new data.</summary>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Mirrors CreateBulkMergeTable, plus __RecordIndex__ for the MERGE OUTPUT. The
        ' __MODIFIED__ name must stay equal to BULK_MERGE_MODIFIED_FLAG_FIELD, and NOT NULL means
        ' every uploaded row must carry the flag. MAX types accept names and files of any length.
        Dim strSQL As String = "CREATE TABLE [#Source] ([PosLoyaltyAppFileID] UNIQUEIDENTIFIER, [FileName] NVARCHAR(MAX), [FileData] VARBINARY(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Creates temporary table for deleting records.</summary>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Keys only, which is all the join in CreateBulkDelete reads.
        Dim strSQL As String = "CREATE TABLE [#Source] ([PosLoyaltyAppFileID] UNIQUEIDENTIFIER)"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Drops data transfer temp table.</summary>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' Serves both batch paths, since the merge table and the delete table share the name
        ' #Source.
        Dim strSQL As String = "DROP TABLE [#Source]"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Creates data transfer table for merge command.</summary>
    ''' <returns>DataTable for merge command.</returns>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        ' Column names must match #Source exactly, because the bulk copy maps columns by name. The
        ' DataTable name is not the copy destination.
        Dim dtTable As New DataTable("PosLoyaltyAppFiles")
        dtTable.Columns.Add("PosLoyaltyAppFileID", GetType(System.Guid))
        dtTable.Columns.Add("FileName", GetType(String))
        dtTable.Columns.Add("FileData", GetType(Byte()))
        ' This Boolean column is copied into the BIT column __MODIFIED__ in #Source.
        dtTable.Columns.Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        Return dtTable
    End Function

    ''' <summary>Creates data transfer table for delete command.</summary>
    ''' <returns>DataTable for delete command.</returns>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("PosLoyaltyAppFiles")
        dtTable.Columns.Add("PosLoyaltyAppFileID", GetType(System.Guid))
        Return dtTable
    End Function

#End Region

#Region "Static Load"

    ''' <summary>
    ''' ExecuteScalar returns the first column of the first row, or Nothing when there are no rows.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Uses the positional constructor, so the command must select columns in CreateSelect's order.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsPosLoyaltyAppFile
        Dim oRecord As DbPcsPosLoyaltyAppFile = Nothing

        Using drResult As SqlDataReader = scCommand.ExecuteReader()
            Try
                If drResult.Read() Then
                    oRecord = New DbPcsPosLoyaltyAppFile(drResult)
                End If
            Finally
                drResult.Close()
            End Try
        End Using

        Return oRecord
    End Function

    ''' <summary>
    ''' Each row becomes a record flagged as existing and clean. An empty result gives an empty
    ''' list, not Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsPosLoyaltyAppFile)
        Dim lstRecords As List(Of DbPcsPosLoyaltyAppFile) = New List(Of DbPcsPosLoyaltyAppFile)

        Using drResult As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drResult.Read()
                    lstRecords.Add(New DbPcsPosLoyaltyAppFile(drResult))
                End While
            Finally
                drResult.Close()
            End Try
        End Using

        Return lstRecords
    End Function

#End Region

#Region "SQL"

    ''' <summary>
    ''' The value is set after construction, so the SqlDbType given here is kept rather than
    ''' inferred from the value.
    ''' </summary>
    Protected Shared Function CreateParam(ByVal strName As String, ByVal sdtType As SqlDbType, ByVal objValue As Object) As SqlParameter
        Dim spParam As SqlParameter = New SqlParameter(strName, sdtType)

        spParam.Value = objValue

        Return spParam
    End Function

    ''' <summary>
    ''' Each WHERE fragment is inserted as raw SQL text, so values must come in through aspParams,
    ''' whose names match the placeholders in the fragments.
    ''' </summary>
    Protected Shared Function CreateCount(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "SELECT COUNT(*)" & vbCrLf & "FROM [PosLoyaltyAppFiles]"

        If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then
            ' Example: {"A = @a", "B > 1"} gives WHERE (A = @a), a line break, then AND (B > 1).
            ' The parentheses keep an OR inside one fragment from spreading to the others.
            strSQL = strSQL & vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If
        Return scCommand
    End Function

    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    Protected Shared Function CreateSelect(ByVal astrWhere As String(), ByVal aspParams As SqlParameter(), ByVal astrSort As String(), ByVal intLimit As Integer, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String
        ' A negative limit means no TOP clause. A limit of 0 gives TOP (0), which returns no rows.
        ' The number is concatenated as text.
        If intLimit < 0 Then
            strSQL = "SELECT "
        Else
            strSQL = "SELECT TOP (" & intLimit & ") "
        End If

        ' The positional reader constructor depends on this column order.
        strSQL &= "[PosLoyaltyAppFileID], [FileName], [FileData]" & vbCrLf & "FROM [PosLoyaltyAppFiles]"

        If Not astrWhere Is Nothing AndAlso astrWhere.Length > 0 Then
            strSQL = strSQL & vbCrLf & "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        If Not astrSort Is Nothing AndAlso astrSort.Length > 0 Then
            ' Sort entries are inserted verbatim; {"[FileName] DESC"} gives ORDER BY [FileName]
            ' DESC.
            strSQL = strSQL & vbCrLf & "ORDER BY " & String.Join(", ", astrSort)
        End If

        Dim scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
        scCommand.CommandTimeout = SQLTIMEOUT

        If Not aspParams Is Nothing AndAlso aspParams.Length > 0 Then
            scCommand.Parameters.AddRange(aspParams)
        End If
        Return scCommand
    End Function

    ''' <summary>
    ''' Parameters are created without values or sizes. SetParamsInsert fills them by index, and the
    ''' size of the NVarChar and VarBinary values is taken from each value.
    ''' </summary>
    Protected Shared Function CreateInsert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "INSERT INTO [PosLoyaltyAppFiles] ([PosLoyaltyAppFileID], [FileName], [FileData])" & vbCrLf &
            "VALUES (@PosLoyaltyAppFileID, @FileName, @FileData)"

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With
        {
            .CommandTimeout = SQLTIMEOUT
        }
        scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@FileData", SqlDbType.VarBinary)
        Return scCommand
    End Function

    ''' <summary>
    ''' The key appears only in WHERE, so an update never changes it, and a record with no matching
    ''' row updates nothing and raises no error.
    ''' </summary>
    Protected Shared Function CreateUpdate(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "UPDATE [PosLoyaltyAppFiles]" & vbCrLf &
            "SET [FileName] = @FileName, [FileData] = @FileData" & vbCrLf &
            "WHERE ([PosLoyaltyAppFileID] = @PosLoyaltyAppFileID)"

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With
        {
            .CommandTimeout = SQLTIMEOUT
        }
        scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier)
        scCommand.Parameters.Add("@FileName", SqlDbType.NVarChar)
        scCommand.Parameters.Add("@FileData", SqlDbType.VarBinary)
        Return scCommand
    End Function

    ''' <summary>
    ''' One key parameter, filled by SetParamsDelete.
    ''' </summary>
    Protected Shared Function CreateDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DELETE FROM [PosLoyaltyAppFiles]" & vbCrLf &
            "WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

        Dim scCommand As New SqlCommand(strSQL, scConnection, stTransaction) With
        {
            .CommandTimeout = SQLTIMEOUT
        }
        scCommand.Parameters.Add("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier)
        Return scCommand
    End Function

    ''' <param name="blnInsert">Create statement for inserting into table.</param>
    ''' <param name="blnUpdate">Create statement for updating changed records.</param>
    ''' <param name="blnDelete">Create statement for deleting records that are in table but not in source.</param>
    ''' <param name="astrPartitionFields">List of fields to scope dataset deleted in.</param>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal astrPartitionFields As String(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' @Output collects the action and the #Source row index of each affected row, so the final
        ' SELECT can return them. Two keys match when both are non-null and equal, or when both
        ' are NULL. A NULL key in #Source therefore matches a table row with a NULL key, which a
        ' plain = would not.
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf &
            "MERGE INTO [PosLoyaltyAppFiles] AS d" & vbCrLf &
            "USING [#Source] AS s" & vbCrLf &
            "ON (((d.[PosLoyaltyAppFileID] IS NOT NULL AND s.[PosLoyaltyAppFileID] IS NOT NULL AND d.[PosLoyaltyAppFileID] = s.[PosLoyaltyAppFileID]) OR (d.[PosLoyaltyAppFileID] IS NULL AND s.[PosLoyaltyAppFileID] IS NULL)))" & vbCrLf

        ' Partition fields add equality tests to the match. {"X"} appends AND (d.[X] = s.[X]),
        ' with names escaped by EscapeSqlName. Both callers here pass Nothing.
        If Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0 Then
            strSQL &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray()) & ")" & vbCrLf
        End If

        ' Source rows whose key has no match become new table rows, whatever their __MODIFIED__
        ' value.
        If blnInsert Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
            strSQL &= "    THEN INSERT ([PosLoyaltyAppFileID], [FileName], [FileData])" & vbCrLf
            strSQL &= "    VALUES (s.[PosLoyaltyAppFileID], s.[FileName], s.[FileData])" & vbCrLf
        End If

        ' With partition fields, only unmatched table rows whose fields equal @-parameters of the
        ' same names are deleted. Without them, every unmatched table row is deleted.
        If blnDelete Then
            If Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0 Then
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) "d." & EscapeSqlName(strField) & " = @" & strField).ToArray()) & ")" & vbCrLf
            Else
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If
            strSQL &= "    THEN DELETE" & vbCrLf
        End If

        ' The unqualified __MODIFIED__ name resolves to #Source, the only side that has that
        ' column. A matched row whose flag is 0 gets no action and no output row.
        If blnUpdate Then
            strSQL &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
            strSQL &= "    THEN UPDATE SET d.[FileName] = s.[FileName], d.[FileData] = s.[FileData]" & vbCrLf
        End If

        ' DELETE actions have no source row, so their index is NULL. ProcessMerge reads only the
        ' action column.
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSQL &= "SELECT * FROM @Output"

        ' No parameters are added.
        Return New SqlCommand(strSQL, scConnection, stTransaction) With
        {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As SqlCommand
        ' Uses the same NULL-aware key match as the MERGE. Every table row joined to a #Source row
        ' is deleted.
        Dim strSQL As String = "DELETE d" & vbCrLf &
            "FROM [PosLoyaltyAppFiles] d" & vbCrLf &
            "INNER JOIN [#Source] s ON (((d.[PosLoyaltyAppFileID] IS NOT NULL AND s.[PosLoyaltyAppFileID] IS NOT NULL AND d.[PosLoyaltyAppFileID] = s.[PosLoyaltyAppFileID]) OR (d.[PosLoyaltyAppFileID] IS NULL AND s.[PosLoyaltyAppFileID] IS NULL)))"

        Return New SqlCommand(strSQL, scConnection, stTransaction) With
        {
            .CommandTimeout = SQLTIMEOUT
        }
    End Function

    ''' <summary>
    ''' Doubles closing brackets so a name cannot end the quoted identifier early: "a]b" becomes
    ''' "[a]]b]".
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

#End Region

    ''' <summary>
    ''' Resolves column positions by name once per reader, so the reader constructor can handle any
    ''' column order, missing columns or a name prefix.
    ''' </summary>
    Public NotInheritable Class Ordinals

        Public FieldPosLoyaltyAppFileID As Integer
        Public FieldFileName As Integer
        Public FieldFileData As Integer

        Public Sub New(ByVal drReader As SqlDataReader, Optional strFieldPrefix As String = Nothing)
            Dim lstFields As New List(Of String)

            For intField As Integer = 0 To drReader.FieldCount - 1
                ' Names are lower-cased here and in the lookups below, so matching ignores case.
                lstFields.Add(drReader.GetName(intField).ToLower())
            Next

            ' IndexOf returns -1 when a name is absent and the first position when it appears
            ' twice. With the prefix "f." it looks for "f.posloyaltyappfileid"; a Nothing prefix
            ' means the plain names.
            FieldPosLoyaltyAppFileID = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "PosLoyaltyAppFileID").ToLower())
            FieldFileName = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "FileName").ToLower())
            FieldFileData = lstFields.IndexOf((If(strFieldPrefix, String.Empty) & "FileData").ToLower())
        End Sub

    End Class

#Region "Async"

    ''' <summary>Gets number of records in table.</summary>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    ''' <returns>Number of records.</returns>
    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            ' Same as GetCount, with the scalar awaited before the command is disposed.
            Return CType(Await LoadFromScalarAsync(scCommand), Integer)
        End Using
    End Function

    ''' <summary>Reads all records from database.</summary>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    ''' <returns>List of records.</returns>
    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosLoyaltyAppFile))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            ' Awaited inside the Using, so the command stays alive until the rows are read.
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    ''' <summary>Reads record by specified key values.</summary>
    ''' <param name="gPosLoyaltyAppFileID">Key value.</param>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    ''' <returns>Record if found.</returns>
    Public Shared Async Function LoadByIDAsync(ByVal gPosLoyaltyAppFileID As System.Guid, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsPosLoyaltyAppFile)
        Using scCommand As SqlCommand = CreateSelect(
        {
           "[PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"
        },
        {
          CreateParam("@PosLoyaltyAppFileID", SqlDbType.UniqueIdentifier, gPosLoyaltyAppFileID)
        },
        Nothing, scConnection, stTransaction)

            ' Nothing when no row matches.
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>Saves current record to database. Automcatically selects insert or update according to state of record.</summary>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' Same choices as Save. Flags change only after the awaited command finishes without
        ' error.
        If m_blnIsNew Then
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        Else
            If m_blnIsDirty Then
                Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)
                    SetParamsUpdate(scCommand)
                    Await scCommand.ExecuteNonQueryAsync()
                    m_blnIsNew = False
                    m_blnIsDirty = False
                End Using
            End If
        End If
    End Function

    ''' <summary>Deletes current record from database. Newly created record (before Save call) cannot be deleted these way.</summary>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' A new record is skipped, as in Delete.
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scCommand)
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

    ''' <summary>Saves collection of records into database.</summary>
    ''' <remarks>Only records marked as new or dirty are processed.</remarks>
    ''' <param name="lstRecords">List of records to save.</param>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsPosLoyaltyAppFile), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        ' Same filtering as the batch Save: only new or dirty records reach the merge.
        Dim llFiltered As New LinkedList(Of DbPcsPosLoyaltyAppFile)

        For Each oRecord As DbPcsPosLoyaltyAppFile In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then
                llFiltered.AddLast(oRecord)
            End If
        Next

        Return Await BulkMergeAsync(llFiltered.ToArray(), True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>Synchronize database table with provided collection of records (full outer join).</summary>
    ''' <param name="lstRecords">List of records to sync.</param>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsPosLoyaltyAppFile), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        ' Delete is on and there is no partition, so an empty list removes every row in the table.
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>Removes table records that are contained in provided collection.</summary>
    ''' <param name="lstRecords">List of records to delete.</param>
    ''' <param name="scConnection">Database connection.</param>
    ''' <param name="stTransaction">Database transaction.</param>
    ''' <returns>Number of records that were removed from database.</returns>
    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsPosLoyaltyAppFile), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        ' The count is of distinct table rows removed, as in BulkDelete.
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Follows BulkMerge step for step. Create, upload, merge and drop must run in that order on
    ''' one connection.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsPosLoyaltyAppFile(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim oResult As Changes
        Dim exError As Exception = Nothing

        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                oResult = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Same cleanup rule as BulkMerge. This drop runs synchronously on the same connection
            ' and transaction.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If Not exError Is Nothing Then
            Throw exError
        End If

        ' Flags are reset only after the whole merge succeeds.
        For Each oRecord As DbPcsPosLoyaltyAppFile In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next

        Return oResult
    End Function

    ''' <summary>
    ''' Follows BulkDelete: create, copy keys, delete, then drop under the same rule.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsPosLoyaltyAppFile(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)
        Dim exError As Exception = Nothing
        Dim intDeletedCount As Integer

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Try
            Using dtTable As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow

                For Each oRecord As DbPcsPosLoyaltyAppFile In atRecords
                    drRow = dtTable.NewRow()
                    oRecord.SetRowDelete(drRow)
                    dtTable.Rows.Add(drRow)
                Next

                ' The transaction must be passed so the copy joins the temp table's transaction.
                Using blkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    blkCopy.DestinationTableName = "#Source"
                    For Each dcColumn As DataColumn In dtTable.Columns
                        blkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next
                    Await blkCopy.WriteToServerAsync(dtTable)
                End Using
            End Using

            Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' Rows removed, each table row counted once.
                intDeletedCount = Await scMerge.ExecuteNonQueryAsync()
            End Using
        Catch ex As Exception
            exError = ex
        Finally
            ' Skips the drop only when a failure happened inside a caller's transaction.
            If exError Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try

        If Not exError Is Nothing Then
            Throw exError
        End If

        Return intDeletedCount
    End Function

    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsPosLoyaltyAppFile(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)
        Dim intInsertCount As Integer
        Dim intUpdateCount As Integer
        Dim intDeleteCount As Integer

        Using drResult As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                ' Counts actions as ProcessMerge does; three output rows INSERT, DELETE, DELETE
                ' give Changes(1, 0, 2).
                While Await drResult.ReadAsync()
                    Select Case CStr(drResult(0)).ToLowerInvariant()
                        Case "insert"
                            intInsertCount += 1
                        Case "update"
                            intUpdateCount += 1
                        Case "delete"
                            intDeleteCount += 1
                    End Select
                End While
            Finally
                drResult.Close()
            End Try
        End Using

        Return New Changes(intInsertCount, intUpdateCount, intDeleteCount)
    End Function

    ''' <summary>
    ''' Same row building as UploadMergeRecordsToTemp; the whole batch sits in memory before the
    ''' awaited copy.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsPosLoyaltyAppFile(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Using dtTable As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow

            For Each oRecord As DbPcsPosLoyaltyAppFile In atRecords
                drRow = dtTable.NewRow()
                oRecord.SetRowMerge(drRow)
                dtTable.Rows.Add(drRow)
            Next

            Using blkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                blkCopy.DestinationTableName = "#Source"
                ' Must map by name, for the same column-order reason as the synchronous upload.
                For Each dcColumn As DataColumn In dtTable.Columns
                    blkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next
                Await blkCopy.WriteToServerAsync(dtTable)
            End Using
        End Using
    End Function

    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' This definition must stay identical to the one in CreateMergeSourceTempTable, including
        ' the __MODIFIED__ name.
        Dim strSQL As String = "CREATE TABLE [#Source] ([PosLoyaltyAppFileID] UNIQUEIDENTIFIER, [FileName] NVARCHAR(MAX), [FileData] VARBINARY(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Same key-only shape as CreateDeleteSourceTempTable.
        Dim strSQL As String = "CREATE TABLE [#Source] ([PosLoyaltyAppFileID] UNIQUEIDENTIFIER)"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        ' Drops whichever #Source table exists in this session.
        Dim strSQL As String = "DROP TABLE [#Source]"

        Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        ' Nothing when the command returns no rows.
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Reads with the positional constructor, so the command must list columns in CreateSelect's
    ''' order.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsPosLoyaltyAppFile)
        Dim oRecord As DbPcsPosLoyaltyAppFile = Nothing

        Using drResult As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drResult.ReadAsync() Then
                    oRecord = New DbPcsPosLoyaltyAppFile(drResult)
                End If
            Finally
                drResult.Close()
            End Try
        End Using

        Return oRecord
    End Function

    ''' <summary>
    ''' An empty result gives an empty list. Every record is marked existing and clean.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsPosLoyaltyAppFile))
        Dim lstRecords As List(Of DbPcsPosLoyaltyAppFile) = New List(Of DbPcsPosLoyaltyAppFile)

        Using drResult As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drResult.ReadAsync()
                    lstRecords.Add(New DbPcsPosLoyaltyAppFile(drResult))
                End While
            Finally
                drResult.Close()
            End Try
        End Using

        Return lstRecords
    End Function

#End Region

End Class
