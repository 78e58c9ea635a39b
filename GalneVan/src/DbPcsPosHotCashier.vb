Imports System.ComponentModel

Public Class DbPcsPosHotCashier
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' CommandTimeout is counted in seconds, so these commands may run for 30 s.
    ''' SqlBulkCopy uploads do not use this value; they keep the copier's own BulkCopyTimeout.
    ''' </summary>
    Public Const SQLTIMEOUT As Integer = 30
    ''' <summary>
    ''' Name of the per-row flag column in #Source. A matched row is updated by the merge only when
    ''' this is 1.
    ''' </summary>
    Protected Const BULK_MERGE_MODIFIED_FLAG_FIELD As String = "__MODIFIED__"

    Private m_lngHotCashierID As Long
    Private m_shtOperatorCode As Short
    Private m_intHotCashierSortOrder As Integer

    Private m_blnIsNew As Boolean
    ''' <summary>
    ''' Set by changes to OperatorCode or HotCashierSortOrder only. The ID setter leaves it alone
    ''' because an update never writes the ID.
    ''' </summary>
    Private m_blnIsDirty As Boolean 'Updatable fields only

    Public Shared ReadOnly EscapedSelectFields As String() = {"[HotCashierID]", "[OperatorCode]", "[HotCashierSortOrder]"}

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property HotCashierID As Long
        Get
            Return m_lngHotCashierID
        End Get
        Set(value As Long)
            ' Only a real change raises PropertyChanged, so writing back an identical ID after a
            ' merge update is silent.
            If Not Object.Equals(m_lngHotCashierID, value) Then
                m_lngHotCashierID = value
                'Not Updatable
                RaisePropertyChanged("HotCashierID")
            End If
        End Set
    End Property

    Public Property OperatorCode As Short
        Get
            Return m_shtOperatorCode
        End Get
        Set(value As Short)
            If Not Object.Equals(m_shtOperatorCode, value) Then
                m_shtOperatorCode = value
                m_blnIsDirty = True
                RaisePropertyChanged("OperatorCode")
            End If
        End Set
    End Property

    Public Property HotCashierSortOrder As Integer
        Get
            Return m_intHotCashierSortOrder
        End Get
        Set(value As Integer)
            If Not Object.Equals(m_intHotCashierSortOrder, value) Then
                m_intHotCashierSortOrder = value
                m_blnIsDirty = True
                RaisePropertyChanged("HotCashierSortOrder")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A new object is inserted on the next Save whatever its dirty state. Dirty starts False.
    ''' </summary>
    Public Sub New()

        ' Defaults meaning no need ro reset
        m_blnIsNew = True

    End Sub

    ''' <summary>
    ''' Reads columns 0, 1 and 2 by position, so it depends on CreateSelect listing HotCashierID,
    ''' OperatorCode and HotCashierSortOrder in that order. m_blnIsNew stays False, so Save updates
    ''' and Delete removes the loaded row.
    ''' </summary>
    Protected Sub New(drReader As SqlClient.SqlDataReader)

        ' Load all properties in column order
        m_lngHotCashierID = CLng(drReader(0))
        m_shtOperatorCode = CShort(drReader(1))
        m_intHotCashierSortOrder = CInt(drReader(2))

    End Sub

    ''' <summary>
    ''' An ordinal of -1 means the column was not found, and that field keeps its default of 0. The
    ''' object counts as already existing.
    ''' </summary>
    Public Sub New(drReader As SqlClient.SqlDataReader, oOrdinals As DbPcsPosHotCashier.Ordinals)

        If oOrdinals.FieldHotCashierID > -1 Then m_lngHotCashierID = CLng(drReader(oOrdinals.FieldHotCashierID))
        If oOrdinals.FieldOperatorCode > -1 Then m_shtOperatorCode = CShort(drReader(oOrdinals.FieldOperatorCode))
        If oOrdinals.FieldHotCashierSortOrder > -1 Then m_intHotCashierSortOrder = CInt(drReader(oOrdinals.FieldHotCashierSortOrder))

    End Sub

    Protected Sub RaisePropertyChanged(strPropertyName As String)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))

    End Sub

#Region "Methods"

    ''' <summary>
    ''' Positions must follow the Parameters.Add order in CreateInsert. The same holds for
    ''' SetParamsUpdate with CreateUpdate and SetParamsDelete with CreateDelete.
    ''' </summary>
    Protected Sub SetParamsInsert(scCommand As SqlClient.SqlCommand)

        ' Set each parameter in order
        scCommand.Parameters(0).Value = m_shtOperatorCode
        scCommand.Parameters(1).Value = m_intHotCashierSortOrder

    End Sub

    Protected Sub SetParamsUpdate(scCommand As SqlClient.SqlCommand)

        ' Set each parameter in order
        scCommand.Parameters(0).Value = m_lngHotCashierID
        scCommand.Parameters(1).Value = m_shtOperatorCode
        scCommand.Parameters(2).Value = m_intHotCashierSortOrder

    End Sub

    Protected Sub SetParamsDelete(scCommand As SqlClient.SqlCommand)

        ' Set each parameter in order
        scCommand.Parameters(0).Value = m_lngHotCashierID

    End Sub

    ''' <summary>
    ''' Positions 0 to 3 must follow the column order in CreateBulkMergeTable. The dirty flag
    ''' becomes __MODIFIED__, which decides whether a matched row is updated; new records are
    ''' inserted regardless of it.
    ''' </summary>
    Protected Sub SetRowMerge(drRow As DataRow)

        ' Set each value - using ordinals defined in bulk merge table
        drRow(0) = m_lngHotCashierID
        drRow(1) = m_shtOperatorCode
        drRow(2) = m_intHotCashierSortOrder
        drRow(3) = m_blnIsDirty

    End Sub

    Protected Sub SetRowDelete(drRow As DataRow)

        ' Set each value - using ordinals defined in bulk delete table
        drRow(0) = m_lngHotCashierID

    End Sub


    ' GETCOUNT
    Public Shared Function GetCount(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Integer

        ' Create the command
        Using scCount As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)

            ' Return result
            Return CInt(LoadFromScalar(scCount))

        End Using

    End Function

    ' READING
    Public Shared Function LoadAll(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsPosHotCashier)
        'Load all
        Using scSelect As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)

            ' Load the object
            Return LoadFromCommandList(scSelect)

        End Using

    End Function

    ''' <summary>
    ''' Returns Nothing when no row has this ID.
    ''' </summary>
    Public Shared Function LoadByID(lngHotCashierID As Long, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsPosHotCashier
        'Load by primary key
        Using scSelect As SqlClient.SqlCommand = CreateSelect({"[HotCashierID] = @HotCashierID"}, {CreateParam("@HotCashierID", SqlDbType.BigInt, lngHotCashierID)}, Nothing, scConnection, stTransaction)

            ' Load the object
            Return LoadFromCommand(scSelect)

        End Using

    End Function

    ' WRITING
    Public Sub Save(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)

        ' Check record is either new or dirty
        If m_blnIsNew Then

            ' Create the command
            Using scInsert As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)

                ' Set the params
                SetParamsInsert(scInsert)

                ' Execute reader . . .
                Using drReader As SqlClient.SqlDataReader = scInsert.ExecuteReader

                    ' Get the inserted key (A single record is guaranteed)
                    Try
                        ' Get the inserted ID
                        If drReader.Read Then HotCashierID = CLng(drReader(0))
                    Finally
                        ' Ensure the reader closes
                        drReader.Close()
                    End Try

                End Using

                ' Update object state to Read from Database
                m_blnIsNew = False
                m_blnIsDirty = False

            End Using

        ElseIf m_blnIsDirty Then

            ' Create the command
            Using scUpdate As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)

                ' Set the params
                SetParamsUpdate(scUpdate)

                ' Execute
                scUpdate.ExecuteNonQuery()

                ' Update object state to Read from Database
                m_blnIsNew = False
                m_blnIsDirty = False

            End Using

        End If

    End Sub

    ' DELETING
    Public Sub Delete(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing)

        ' Check record already exists on database
        If Not m_blnIsNew Then

            ' Create the command
            Using scDelete As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)

                ' Set the params
                SetParamsDelete(scDelete)

                ' Execute
                scDelete.ExecuteNonQuery()

            End Using

        End If

    End Sub

    ' BULK WRITING
    Public Shared Function Save(lstRecords As List(Of DbPcsPosHotCashier), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsPosHotCashier.Changes

        'Insert or Update
        Dim lnqInsertOrUpdate As New LinkedList(Of DbPcsPosHotCashier)

        ' Create insert set an update set and do appropriate bulk merge(s)
        For Each tRecord As DbPcsPosHotCashier In lstRecords
            ' Unchanged records are not sent at all. __RecordIndex__ then counts positions in this
            ' filtered array, not in lstRecords, but the array holds the same objects, so new IDs
            ' reach the caller's records.
            If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then lnqInsertOrUpdate.AddLast(tRecord)
        Next

        ' Do the insert and updates
        Return BulkMerge(lnqInsertOrUpdate.ToArray, True, True, False, scConnection, stTransaction)

    End Function

    ''' <summary>
    ''' Passes delete = True, so every row in PosHotCashiers whose ID is not in lstRecords is
    ''' removed, and an empty list deletes all rows. Listed records that are not dirty upload
    ''' __MODIFIED__ = 0 and stay as they are; new records are inserted.
    ''' </summary>
    Public Shared Function Sync(lstRecords As List(Of DbPcsPosHotCashier), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsPosHotCashier.Changes

        ' Do the bulk merge
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)

    End Function

    ''' <summary>
    ''' Returns the number of rows actually removed. IDs not in the table add nothing, and an ID
    ''' listed twice is still one deleted row. Record flags are not changed.
    ''' </summary>
    Public Shared Function Delete(lstRecords As List(Of DbPcsPosHotCashier), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Integer

        ' Do the bulk delete
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)

    End Function

    ' BULK SUPPORT METHODS
    Protected Shared Function BulkMerge(atRecords() As DbPcsPosHotCashier, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As DbPcsPosHotCashier.Changes

        ' After a failure inside a transaction #Source is left in place. The caller must drop it
        ' before the next bulk call on that connection, or CREATE TABLE [#Source] fails because
        ' the name already exists. On failure the records keep their new and dirty flags, so a
        ' retry sends them again.
        Dim chgResult As DbPcsPosHotCashier.Changes
        Dim exException As Exception = Nothing

        ' Make a temp table to update/insert from
        CreateMergeSourceTempTable(scConnection, stTransaction)

        ' The temp table is created before the Try, so if creation fails there is nothing to drop.
        Try

            ' Upload records to the temp table
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            ' Create a merge command to update the selected records or insert into the table
            Using scMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)

                ' Execute the merge to do the inserts and updates.  The reader returns all the + and - changes from our bulk merge
                ' as #Action/DbPcsPosHotCashier rows
                chgResult = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)

            End Using

        Catch ex As Exception

            ' Record the exception to throw once we have cleaned up the temp table
            exException = ex

        Finally

            ' No exceptions or we are not in a transaction, safe to drop our temp table now, otherwise it's
            ' the callers responsibility.  Dropping the #Source table *will* roll back the transaction if an error
            ' has occured and cause all sorts of problems for the rest of the session!
            If exException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)

        End Try

        ' Throw the exception here after cleaning up the #Source table, this is so the transaction is NOT aborted (if any)
        If exException IsNot Nothing Then Throw exException

        ' With a successful mege all records are no longer new or dirty
        For Each tRecord In atRecords
            ' Flags are cleared only after the merge succeeded. IDs of inserted rows were already
            ' set by ProcessMerge.
            tRecord.m_blnIsNew = False
            tRecord.m_blnIsDirty = False
        Next

        Return chgResult

    End Function

    Protected Shared Function BulkDelete(atRecords() As DbPcsPosHotCashier, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Integer

        Dim exException As Exception = Nothing
        Dim drRow As DataRow

        ' Make a temp table to delete from
        CreateDeleteSourceTempTable(scConnection, stTransaction)

        ' The Finally runs before the returned count leaves the function, so #Source is dropped on
        ' success as well.
        Try

            ' Upload records into temp table
            Using dtSource As DataTable = CreateBulkDeleteTable()

                ' Create a DataRow in the DataTable for each record
                For Each tRecord In atRecords

                    ' Serialise the record to the tempoary table
                    drRow = dtSource.NewRow
                    tRecord.SetRowDelete(drRow)
                    dtSource.Rows.Add(drRow)

                Next

                ' Create the bulk copier
                Using sbcCopier As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)

                    ' Set up the columns
                    sbcCopier.DestinationTableName = "#Source"

                    ' Specify column mappings in the source table
                    For Each dcColumn As DataColumn In dtSource.Columns
                        sbcCopier.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next

                    ' Do the actual import
                    sbcCopier.WriteToServer(dtSource)

                End Using

            End Using

            ' Create the merge command
            Using scMerge As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)

                ' Execute the merge and return affected row count
                Return scMerge.ExecuteNonQuery

            End Using

        Catch ex As Exception

            ' Record the exception to throw once we have cleaned up the temp table
            exException = ex

        Finally

            ' No exceptions or we are not in a transaction, safe to drop our temp table now, otherwise it's
            ' the callers responsibility.  Dropping the #Source table *will* roll back the transaction if an error
            ' has occured and cause all sorts of problems for the rest of the session!
            If exException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)

        End Try

        ' Throw the exception here after cleaning up the #Source table, this is so the transaction is NOT aborted (if any)
        If exException IsNot Nothing Then Throw exException

    End Function

    ''' <summary>
    ''' Output columns are 0 = INSERTED.HotCashierID, 1 = $action and 2 = __RecordIndex__. A deleted
    ''' row has no source row, so column 2 is NULL and no record is touched. An updated row writes
    ''' back the same ID, which raises no event because the setter ignores equal values. $action
    ''' comes back in upper case ('INSERT'), so it is lowered before matching, and any other text is
    ''' not counted.
    ''' </summary>
    Protected Shared Function ProcessMerge(atRecords() As DbPcsPosHotCashier, scMerge As SqlClient.SqlCommand, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As DbPcsPosHotCashier.Changes

        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        ' Execute the merge and get the resulting identity values
        Using drReader As SqlClient.SqlDataReader = scMerge.ExecuteReader

            ' Obtain the identity of new records
            Try
                ' Marries up the #RecordIndex to the identiy column for us to return and update the object collection
                Do While drReader.Read

                    ' Check for inserted identity and assign
                    If Not drReader.IsDBNull(2) Then atRecords(CInt(drReader(2))).HotCashierID = CLng(drReader(0))
                    ' Count the action types
                    Select Case CStr(drReader(1)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                Loop
            Finally
                ' Make sure the reader is closed
                drReader.Close()
            End Try

        End Using

        ' Return the change count
        Return New DbPcsPosHotCashier.Changes(intInserted, intUpdated, intDeleted)

    End Function

    Protected Shared Sub UploadMergeRecordsToTemp(atRecords() As DbPcsPosHotCashier, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)

        ' Create the merge DataTable
        Using dtSource As DataTable = CreateBulkMergeTable()

            ' Create a DataRow in the DataTable for each record
            For Each tRecord In atRecords

                ' Serialise the record to the tempoary table
                Dim drRow = dtSource.NewRow
                tRecord.SetRowMerge(drRow)
                dtSource.Rows.Add(drRow)

            Next

            ' Create the bulk copier
            Using sbcCopier As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)

                ' Set up the columns
                sbcCopier.DestinationTableName = "#Source"

                ' Specify column mappings in the source table
                For Each dcColumn As DataColumn In dtSource.Columns
                    ' Columns are mapped by name because #Source has __RecordIndex__ between
                    ' HotCashierSortOrder and __MODIFIED__. Mapping by position would push the
                    ' flag into the identity column.
                    sbcCopier.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                ' Do the actual import
                sbcCopier.WriteToServer(dtSource)

            End Using

        End Using

    End Sub

    ''' <summary>
    ''' __RecordIndex__ is not in the uploaded DataTable, so the server numbers rows 0, 1, 2 and so
    ''' on as they arrive. ProcessMerge uses that number as an index into atRecords, which relies on
    ''' rows getting identities in upload order. #Source is scoped to the session, so only one bulk
    ''' call can hold it at a time on a connection.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)

        ' Define the create table SQL
        Dim strCreateTable As String = "CREATE TABLE [#Source] ([HotCashierID] BIGINT, [OperatorCode] SMALLINT, [HotCashierSortOrder] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlClient.SqlCommand(strCreateTable, scConnection, stTransaction)

            ' Set the command timeout
            scCommand.CommandTimeout = SQLTIMEOUT

            ' Execute the command
            scCommand.ExecuteNonQuery()

        End Using

    End Sub

    ''' <summary>
    ''' One column, matched by name to the column in CreateBulkDeleteTable.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)

        ' Define the create table SQL
        Dim strCreateTable As String = "CREATE TABLE [#Source] ([HotCashierID] BIGINT)"

        Using scCommand As New SqlClient.SqlCommand(strCreateTable, scConnection, stTransaction)

            ' Set the command timeout
            scCommand.CommandTimeout = SQLTIMEOUT

            ' Execute the command
            scCommand.ExecuteNonQuery()

        End Using

    End Sub

    Protected Shared Sub DropSourceTempTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction)

        ' Impliment try to drop the temp table
        Dim strDropTable As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlClient.SqlCommand(strDropTable, scConnection, stTransaction)

            ' Set the command timeout
            scCommand.CommandTimeout = SQLTIMEOUT

            ' Execute the command
            scCommand.ExecuteNonQuery()

        End Using

    End Sub

    ''' <summary>
    ''' Column names must equal the #Source column names, because the bulk copy maps them by name.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable

        ' Create the table (name important)
        Dim dtSource As New DataTable("PosHotCashiers")

        ' Create the columns, types, nullable - all must be present
        With dtSource.Columns
            .Add("HotCashierID", GetType(Long))
            .Add("OperatorCode", GetType(Short))
            .Add("HotCashierSortOrder", GetType(Integer))
            .Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        End With

        Return dtSource

    End Function

    Protected Shared Function CreateBulkDeleteTable() As DataTable

        ' Create the table (name important)
        Dim dtSource As New DataTable("PosHotCashiers")

        ' Create the columns, types, nullable - all must be present
        With dtSource.Columns
            .Add("HotCashierID", GetType(Long))
        End With

        Return dtSource

    End Function

    Protected Shared Function LoadFromScalar(scCommand As SqlClient.SqlCommand) As Object

        Return scCommand.ExecuteScalar

    End Function

    ''' <summary>
    ''' Reads only the first row and returns Nothing when the command yields none.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlClient.SqlCommand) As DbPcsPosHotCashier

        Dim tLoadedObject As DbPcsPosHotCashier = Nothing

        ' Create the reader
        Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader
            ' Load the object
            Try
                If drReader.Read Then tLoadedObject = New DbPcsPosHotCashier(drReader)
            Finally
                ' Make sure the reader is closed
                drReader.Close()
            End Try
        End Using

        ' Return the result
        Return tLoadedObject

    End Function

    ''' <summary>
    ''' Rows keep the order the command returns. LoadAll adds no ORDER BY, so HotCashierSortOrder is
    ''' not applied here.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlClient.SqlCommand) As List(Of DbPcsPosHotCashier)

        Dim lstLoadedObjects As New List(Of DbPcsPosHotCashier)

        ' Create the reader
        Using drReader As SqlClient.SqlDataReader = scCommand.ExecuteReader
            Try
                ' Load the collection
                Do While drReader.Read
                    lstLoadedObjects.Add(New DbPcsPosHotCashier(drReader))
                Loop
            Finally
                ' Make sure the reader is closed
                drReader.Close()
            End Try
        End Using

        ' Return collection
        Return lstLoadedObjects

    End Function

    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlClient.SqlParameter

        Return New SqlClient.SqlParameter(strName, sdtType) With {.Value = objValue}

    End Function

    Protected Shared Function CreateCount(astrWhere() As String, aspParams() As SqlClient.SqlParameter, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

        'Build sql statement
        Dim strSql As String = "SELECT COUNT(*)" & vbNewLine &
                               "FROM [PosHotCashiers]"

        ' Same WHERE building as CreateSelect. With no fragments the whole table is counted.
        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If

        'Create the command
        Dim scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

        'Set the command timeout
        scCommand.CommandTimeout = SQLTIMEOUT

        'Add parameters if required
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)

        'Return the instance
        Return scCommand

    End Function

    Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlClient.SqlParameter, astrSort() As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)

    End Function

    Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlClient.SqlParameter, astrSort() As String, intLimit As Integer, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

        Dim strSql As String

        'Build sql statement
        If intLimit < 0 Then
            ' No record limit
            strSql = "SELECT "
        Else
            'Select TOP style
            strSql = "SELECT TOP (" & intLimit & ") "
        End If

        'Fields
        strSql &= "[HotCashierID], [OperatorCode], [HotCashierSortOrder]" & vbNewLine &
                  "FROM [PosHotCashiers]"

        If astrWhere IsNot Nothing AndAlso astrWhere.Length > 0 Then
            strSql &= vbNewLine & "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        End If

        If astrSort IsNot Nothing AndAlso astrSort.Length > 0 Then
            strSql &= vbNewLine & "ORDER BY " & String.Join(", ", astrSort)
        End If

        'Create the command
        Dim scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

        'Set the command timeout
        scCommand.CommandTimeout = SQLTIMEOUT

        'Add parameters if required
        If aspParams IsNot Nothing AndAlso aspParams.Length > 0 Then scCommand.Parameters.AddRange(aspParams)

        'Return the instance
        Return scCommand

    End Function

    Protected Shared Function CreateInsert(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

        ' Command text
        Dim strSql As String = "DECLARE @Output TABLE([HotCashierID] BIGINT);" & vbNewLine &
                               "INSERT INTO [PosHotCashiers] ([OperatorCode], [HotCashierSortOrder])" & vbNewLine &
                               "OUTPUT INSERTED.[HotCashierID] INTO @Output" & vbNewLine &
                               "VALUES (@OperatorCode, @HotCashierSortOrder);" & vbNewLine &
                               "SELECT * FROM @Output"

        ' Create the command
        Dim scInsert As New SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scInsert.Parameters.Add("@OperatorCode", SqlDbType.SmallInt)
        scInsert.Parameters.Add("@HotCashierSortOrder", SqlDbType.Int)

        Return scInsert

    End Function

    Protected Shared Function CreateUpdate(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

        ' Command text
        Dim strSql As String = "UPDATE [PosHotCashiers]" & vbNewLine &
                               "SET [OperatorCode] = @OperatorCode, [HotCashierSortOrder] = @HotCashierSortOrder" & vbNewLine &
                               "WHERE ([HotCashierID] = @HotCashierID)"

        ' Create the command
        Dim scUpdate As New SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scUpdate.Parameters.Add("@HotCashierID", SqlDbType.BigInt)
        scUpdate.Parameters.Add("@OperatorCode", SqlDbType.SmallInt)
        scUpdate.Parameters.Add("@HotCashierSortOrder", SqlDbType.Int)

        Return scUpdate

    End Function

    Protected Shared Function CreateDelete(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

        ' Command text
        Dim strSql As String = "DELETE FROM [PosHotCashiers]" & vbNewLine &
                               "WHERE [HotCashierID] = @HotCashierID"

        ' Create the command
        Dim scDelete As New SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        scDelete.Parameters.Add("@HotCashierID", SqlDbType.BigInt)

        Return scDelete

    End Function

    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, astrPartitionFields() As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand
        ' Bulk merge text initial
        Dim strSql As String = "DECLARE @Output TABLE([HotCashierID] BIGINT, [__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
                               "MERGE INTO [PosHotCashiers] AS d" & vbNewLine &
                               "USING [#Source] AS s" & vbNewLine &
                               "ON (((d.[HotCashierID] IS NOT NULL AND s.[HotCashierID] IS NOT NULL AND d.[HotCashierID] = s.[HotCashierID]) OR (d.[HotCashierID] IS NULL AND s.[HotCashierID] IS NULL)))" & vbNewLine

        'Set the partition (if any)
        If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
            ' Each partition field adds an equality between target and source columns with
            ' bracket-escaped names. For example, a field StoreID gives AND (d.[StoreID] =
            ' s.[StoreID]).
            strSql &= "AND (" & String.Join(") AND (", (From strField In astrPartitionFields Select "d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField)).ToArray) & ")" & vbNewLine
        End If

        If blnInsert Then
            ' Add insert variant
            strSql &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
            ' New records upload HotCashierID 0. Unless a row with ID 0 exists they match nothing
            ' and are inserted, so several new records in one call do not collide. Two listed
            ' records with the same existing ID, both flagged for update, match one target row
            ' twice, which MERGE rejects.
            strSql &= "    THEN INSERT ([OperatorCode], [HotCashierSortOrder])" & vbNewLine
            strSql &= "    VALUES (s.[OperatorCode], s.[HotCashierSortOrder])" & vbNewLine
        End If

        ' With partition fields, deletes are limited to rows whose partition columns equal
        ' @-parameters named after each field. Those parameters must be added to the returned
        ' command by the caller, since none are created here. BulkMerge and BulkMergeAsync pass
        ' Nothing, so they never take this branch.
        If blnDelete Then
            ' Add Deleting
            If astrPartitionFields IsNot Nothing AndAlso astrPartitionFields.Length > 0 Then
                'Add AND condition (to avoid error 360 in mssql - see https://docs.microsoft.com/en-us/sql/t-sql/statements/merge-transact-sql?view=sql-server-ver15#a-use-update-and-delete-together-in-a-merge-statement)
                strSql &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", (From strField In astrPartitionFields Select "d." & EscapeSqlName(strField) & " = @" & strField).ToArray) & ")" & vbNewLine
            Else
                strSql &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If

            strSql &= "    THEN DELETE" & vbNewLine

        End If

        ' Only rows whose uploaded flag is 1 are updated; the column needs no alias because only
        ' #Source has it. Matched rows with flag 0 are neither changed nor output, so they do not
        ' count towards Updated.
        If blnUpdate Then
            ' Add update variant (only update when the source was loaded from the table and set as dirty) #__MODIFIED__# is set to false if the record's source is sync
            strSql &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strSql &= "    THEN UPDATE SET d.[OperatorCode] = s.[OperatorCode], d.[HotCashierSortOrder] = s.[HotCashierSortOrder]" & vbNewLine
        End If

        ' Finish the merge and return the records affected
        strSql &= "OUTPUT INSERTED.[HotCashierID], $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
        ' Results are gathered in @Output and selected afterwards rather than sent straight from
        ' OUTPUT, because OUTPUT without INTO is rejected when the target table has enabled
        ' triggers.
        strSql &= "SELECT * FROM @Output"

        ' Create the command
        Dim scMerge As New SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        Return scMerge

    End Function

    ''' <summary>
    ''' Deletes each matching table row once, however many times its ID appears in #Source, and
    ''' ExecuteNonQuery returns that row count.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As SqlClient.SqlCommand

        ' Bulk merge text initial
        Dim strSql As String = "DELETE d" & vbNewLine &
                               "FROM [PosHotCashiers] d" & vbNewLine &
                               "INNER JOIN [#Source] s ON (((d.[HotCashierID] IS NOT NULL AND s.[HotCashierID] IS NOT NULL AND d.[HotCashierID] = s.[HotCashierID]) OR (d.[HotCashierID] IS NULL AND s.[HotCashierID] IS NULL)))"

        ' Create the command
        Dim scMerge As New SqlClient.SqlCommand(strSql, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}

        Return scMerge

    End Function

    ''' <summary>
    ''' Closing brackets are doubled so the name stays a single identifier: a]b becomes [a]]b].
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String

        Return "[" & strName.Replace("]", "]]") & "]"

    End Function

#End Region

#Region "Support Classes"

    ''' <summary>
    ''' Column positions looked up by name, for readers whose column order or names differ from
    ''' CreateSelect.
    ''' </summary>
    Public NotInheritable Class Ordinals

        Public FieldHotCashierID As Integer
        Public FieldOperatorCode As Integer
        Public FieldHotCashierSortOrder As Integer

        Public Sub New(drReader As SqlClient.SqlDataReader, Optional strFieldPrefix As String = Nothing)

            ' Get all column names
            Dim lstColumns As New List(Of String)
            For intColumn As Integer = 0 To drReader.FieldCount - 1
                ' Names are lowered on both sides, so matching ignores case. With prefix hc_ the
                ' lookup is hc_hotcashierid. If a name occurs twice the first position wins, and a
                ' missing one gives -1.
                lstColumns.Add(drReader.GetName(intColumn).ToLower)
            Next

            ' Get ordinals
            FieldHotCashierID = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "HotCashierID").ToLower)
            FieldOperatorCode = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "OperatorCode").ToLower)
            FieldHotCashierSortOrder = lstColumns.IndexOf((If(strFieldPrefix, String.Empty) & "HotCashierSortOrder").ToLower)

        End Sub

    End Class

    Public Structure Changes

        Public Total As Integer
        Public Inserted As Integer
        Public Updated As Integer
        Public Deleted As Integer

        ''' <summary>
        ''' Total is the sum of the three counts; for example, 2 inserted, 1 updated and 3 deleted
        ''' gives 6.
        ''' </summary>
        Public Sub New(intInserted As Integer, intUpdated As Integer, intDeleted As Integer)

            Total = intInserted + intUpdated + intDeleted
            Inserted = intInserted
            Updated = intUpdated
            Deleted = intDeleted

        End Sub

    End Structure

#End Region

#Region "Generated Async Methods"

    Public Shared Async Function GetCountAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)

        ' Create the command
        Using scCount As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)

            ' Return result
            Return CInt(Await LoadFromScalarAsync(scCount))

        End Using

    End Function

    Public Shared Async Function LoadAllAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of List(Of DbPcsPosHotCashier))
        'Load all
        Using scSelect As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)

            ' Load the object
            Return Await LoadFromCommandListAsync(scSelect)

        End Using

    End Function

    Public Shared Async Function LoadByIDAsync(lngHotCashierID As Long, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of DbPcsPosHotCashier)
        'Load by primary key
        Using scSelect As SqlClient.SqlCommand = CreateSelect({"[HotCashierID] = @HotCashierID"}, {CreateParam("@HotCashierID", SqlDbType.BigInt, lngHotCashierID)}, Nothing, scConnection, stTransaction)

            ' Load the object
            Return Await LoadFromCommandAsync(scSelect)

        End Using

    End Function

    Public Async Function SaveAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task

        ' Check record is either new or dirty
        If m_blnIsNew Then

            ' Create the command
            Using scInsert As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)

                ' Set the params
                SetParamsInsert(scInsert)

                ' Execute reader . . .
                Using drReader As SqlClient.SqlDataReader = Await scInsert.ExecuteReaderAsync

                    ' Get the inserted key (A single record is guaranteed)
                    Try
                        ' Get the inserted ID
                        If Await drReader.ReadAsync Then HotCashierID = CLng(drReader(0))
                    Finally
                        ' Ensure the reader closes
                        drReader.Close()
                    End Try

                End Using

                ' Update object state to Read from Database
                m_blnIsNew = False
                m_blnIsDirty = False

            End Using

        ElseIf m_blnIsDirty Then

            ' Create the command
            Using scUpdate As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)

                ' Set the params
                SetParamsUpdate(scUpdate)

                ' Execute
                Await scUpdate.ExecuteNonQueryAsync

                ' Update object state to Read from Database
                m_blnIsNew = False
                m_blnIsDirty = False

            End Using

        End If

    End Function

    Public Async Function DeleteAsync(scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task

        ' Check record already exists on database
        If Not m_blnIsNew Then

            ' Create the command
            Using scDelete As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)

                ' Set the params
                SetParamsDelete(scDelete)

                ' Execute
                Await scDelete.ExecuteNonQueryAsync

            End Using

        End If

    End Function

    Public Shared Async Function SaveAsync(lstRecords As List(Of DbPcsPosHotCashier), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of DbPcsPosHotCashier.Changes)

        'Insert or Update
        Dim lnqInsertOrUpdate As New LinkedList(Of DbPcsPosHotCashier)

        ' Create insert set an update set and do appropriate bulk merge(s)
        For Each tRecord As DbPcsPosHotCashier In lstRecords
            If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then lnqInsertOrUpdate.AddLast(tRecord)
        Next

        ' Do the insert and updates
        Return Await BulkMergeAsync(lnqInsertOrUpdate.ToArray, True, True, False, scConnection, stTransaction)

    End Function

    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsPosHotCashier), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of DbPcsPosHotCashier.Changes)

        ' Do the bulk merge
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)

    End Function

    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsPosHotCashier), scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Task(Of Integer)

        ' Do the bulk delete
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)

    End Function

    ''' <summary>
    ''' Same flow as BulkMerge. The temp table is dropped with the synchronous DropSourceTempTable
    ''' because Visual Basic does not allow Await inside a Finally block.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(atRecords() As DbPcsPosHotCashier, blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of DbPcsPosHotCashier.Changes)

        Dim chgResult As DbPcsPosHotCashier.Changes
        Dim exException As Exception = Nothing

        ' Make a temp table to update/insert from
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try

            ' Upload records to the temp table
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            ' Create a merge command to update the selected records or insert into the table
            Using scMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)

                ' Execute the merge to do the inserts and updates.  The reader returns all the + and - changes from our bulk merge
                ' as #Action/DbPcsPosHotCashier rows
                chgResult = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)

            End Using

        Catch ex As Exception

            ' Record the exception to throw once we have cleaned up the temp table
            exException = ex

        Finally

            ' No exceptions or we are not in a transaction, safe to drop our temp table now, otherwise it's
            ' the callers responsibility.  Dropping the #Source table *will* roll back the transaction if an error
            ' has occured and cause all sorts of problems for the rest of the session!
            If exException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)

        End Try

        ' Throw the exception here after cleaning up the #Source table, this is so the transaction is NOT aborted (if any)
        If exException IsNot Nothing Then Throw exException

        ' With a successful mege all records are no longer new or dirty
        For Each tRecord In atRecords
            tRecord.m_blnIsNew = False
            tRecord.m_blnIsDirty = False
        Next

        Return chgResult

    End Function

    ''' <summary>
    ''' Same flow as BulkDelete, with the synchronous drop in Finally for the same reason as
    ''' BulkMergeAsync.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords() As DbPcsPosHotCashier, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of Integer)

        Dim exException As Exception = Nothing
        Dim drRow As DataRow

        ' Make a temp table to delete from
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try

            ' Upload records into temp table
            Using dtSource As DataTable = CreateBulkDeleteTable()

                ' Create a DataRow in the DataTable for each record
                For Each tRecord In atRecords

                    ' Serialise the record to the tempoary table
                    drRow = dtSource.NewRow
                    tRecord.SetRowDelete(drRow)
                    dtSource.Rows.Add(drRow)

                Next

                ' Create the bulk copier
                Using sbcCopier As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)

                    ' Set up the columns
                    sbcCopier.DestinationTableName = "#Source"

                    ' Specify column mappings in the source table
                    For Each dcColumn As DataColumn In dtSource.Columns
                        sbcCopier.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                    Next

                    ' Do the actual import
                    Await sbcCopier.WriteToServerAsync(dtSource)

                End Using

            End Using

            ' Create the merge command
            Using scMerge As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)

                ' Execute the merge and return affected row count
                Return Await scMerge.ExecuteNonQueryAsync

            End Using

        Catch ex As Exception

            ' Record the exception to throw once we have cleaned up the temp table
            exException = ex

        Finally

            ' No exceptions or we are not in a transaction, safe to drop our temp table now, otherwise it's
            ' the callers responsibility.  Dropping the #Source table *will* roll back the transaction if an error
            ' has occured and cause all sorts of problems for the rest of the session!
            If exException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)

        End Try

        ' Throw the exception here after cleaning up the #Source table, this is so the transaction is NOT aborted (if any)
        If exException IsNot Nothing Then Throw exException

    End Function

    Protected Shared Async Function ProcessMergeAsync(atRecords() As DbPcsPosHotCashier, scMerge As SqlClient.SqlCommand, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task(Of DbPcsPosHotCashier.Changes)

        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        ' Execute the merge and get the resulting identity values
        Using drReader As SqlClient.SqlDataReader = Await scMerge.ExecuteReaderAsync

            ' Obtain the identity of new records
            Try
                ' Marries up the #RecordIndex to the identiy column for us to return and update the object collection
                Do While Await drReader.ReadAsync

                    ' Check for inserted identity and assign
                    If Not drReader.IsDBNull(2) Then atRecords(CInt(drReader(2))).HotCashierID = CLng(drReader(0))
                    ' Count the action types
                    Select Case CStr(drReader(1)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                Loop
            Finally
                ' Make sure the reader is closed
                drReader.Close()
            End Try

        End Using

        ' Return the change count
        Return New DbPcsPosHotCashier.Changes(intInserted, intUpdated, intDeleted)

    End Function

    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords() As DbPcsPosHotCashier, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task

        ' Create the merge DataTable
        Using dtSource As DataTable = CreateBulkMergeTable()

            ' Create a DataRow in the DataTable for each record
            For Each tRecord In atRecords

                ' Serialise the record to the tempoary table
                Dim drRow = dtSource.NewRow
                tRecord.SetRowMerge(drRow)
                dtSource.Rows.Add(drRow)

            Next

            ' Create the bulk copier
            Using sbcCopier As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)

                ' Set up the columns
                sbcCopier.DestinationTableName = "#Source"

                ' Specify column mappings in the source table
                For Each dcColumn As DataColumn In dtSource.Columns
                    sbcCopier.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                ' Do the actual import
                Await sbcCopier.WriteToServerAsync(dtSource)

            End Using

        End Using

    End Function

    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task

        ' Define the create table SQL
        Dim strCreateTable As String = "CREATE TABLE [#Source] ([HotCashierID] BIGINT, [OperatorCode] SMALLINT, [HotCashierSortOrder] INT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"

        Using scCommand As New SqlClient.SqlCommand(strCreateTable, scConnection, stTransaction)

            ' Set the command timeout
            scCommand.CommandTimeout = SQLTIMEOUT

            ' Execute the command
            Await scCommand.ExecuteNonQueryAsync

        End Using

    End Function

    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task

        ' Define the create table SQL
        Dim strCreateTable As String = "CREATE TABLE [#Source] ([HotCashierID] BIGINT)"

        Using scCommand As New SqlClient.SqlCommand(strCreateTable, scConnection, stTransaction)

            ' Set the command timeout
            scCommand.CommandTimeout = SQLTIMEOUT

            ' Execute the command
            Await scCommand.ExecuteNonQueryAsync

        End Using

    End Function

    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task

        ' Impliment try to drop the temp table
        Dim strDropTable As String = "DROP TABLE [#Source]"

        Using scCommand As New SqlClient.SqlCommand(strDropTable, scConnection, stTransaction)

            ' Set the command timeout
            scCommand.CommandTimeout = SQLTIMEOUT

            ' Execute the command
            Await scCommand.ExecuteNonQueryAsync

        End Using

    End Function

    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlClient.SqlCommand) As Task(Of Object)

        Return Await scCommand.ExecuteScalarAsync

    End Function

    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlClient.SqlCommand) As Task(Of DbPcsPosHotCashier)

        Dim tLoadedObject As DbPcsPosHotCashier = Nothing

        ' Create the reader
        Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync
            ' Load the object
            Try
                If Await drReader.ReadAsync Then tLoadedObject = New DbPcsPosHotCashier(drReader)
            Finally
                ' Make sure the reader is closed
                drReader.Close()
            End Try
        End Using

        ' Return the result
        Return tLoadedObject

    End Function

    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlClient.SqlCommand) As Task(Of List(Of DbPcsPosHotCashier))

        Dim lstLoadedObjects As New List(Of DbPcsPosHotCashier)

        ' Create the reader
        Using drReader As SqlClient.SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                ' Load the collection
                Do While Await drReader.ReadAsync
                    lstLoadedObjects.Add(New DbPcsPosHotCashier(drReader))
                Loop
            Finally
                ' Make sure the reader is closed
                drReader.Close()
            End Try
        End Using

        ' Return collection
        Return lstLoadedObjects

    End Function

#End Region

End Class
