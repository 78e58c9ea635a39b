Imports System.Data.SqlClient

Partial Public Class DbPcsSalesShift

#Region "CRUD Async"

    Public Shared Async Function GetCountAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Using scCommand As SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromScalarAsync(scCommand)
        End Using
    End Function

    Public Shared Async Function LoadAllAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of List(Of DbPcsSalesShift))
        Using scCommand As SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandListAsync(scCommand)
        End Using
    End Function

    Public Shared Async Function LoadByIDAsync(ByVal lngfldSalesShiftID As Long, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsSalesShift)
        Using scCommand As SqlCommand = CreateSelect({"[fldSalesShiftID] = @fldSalesShiftID"}, {CreateParam("@fldSalesShiftID", SqlDbType.BigInt, lngfldSalesShiftID)}, Nothing, scConnection, stTransaction)
            Return Await LoadFromCommandAsync(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Same rules as Save: a new record always inserts, and an existing one writes only when dirty.
    ''' </summary>
    Public Async Function SaveAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        ' The new flag is set only by the parameterless constructor, so a record built from a
        ' reader always takes the update branch here.
        If m_blnIsNew Then
            ' CreateInsert returns a batch whose final SELECT yields the generated ID as its only
            ' row. That is why the command is read with a reader and not run with ExecuteNonQuery.
            Using scCommand As SqlCommand = CreateInsert(scConnection, stTransaction)

                SetParamsInsert(scCommand)

                Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
                    Try
                        ' If no row comes back, the ID keeps its previous value, which is 0 for a
                        ' fresh record, and the flags below are still cleared.
                        If Await drReader.ReadAsync() Then
                            ' The reader value is an Object and is converted implicitly to Long.
                            ' Going through the property raises PropertyChanged only when the ID
                            ' actually differs.
                            fldSalesShiftID = drReader(0)
                        End If
                    Finally
                        ' Closing in Finally releases the reader even if reading throws, so the
                        ' connection is free for the next command, such as another save in the
                        ' same transaction.
                        drReader.Close()
                    End Try
                End Using

                ' The flags clear only after the insert succeeded. An exception from
                ' ExecuteReaderAsync leaves the record new, so a retry inserts again.
                m_blnIsNew = False
                m_blnIsDirty = False

            End Using
        Else
            ' A clean existing record sends nothing, so repeated SaveAsync calls after one save
            ' cost no round trip.
            If m_blnIsDirty Then
                Using scCommand As SqlCommand = CreateUpdate(scConnection, stTransaction)

                    SetParamsUpdate(scCommand)

                    ' The affected-row count is ignored, so an ID with no matching row still
                    ' clears the dirty flag.
                    Await scCommand.ExecuteNonQueryAsync()

                    m_blnIsNew = False
                    m_blnIsDirty = False

                End Using
            End If
        End If
    End Function

    ''' <summary>
    ''' A record never saved sends nothing, and its flags are not changed.
    ''' </summary>
    Public Async Function DeleteAsync(ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task
        If Not m_blnIsNew Then
            Using scCommand As SqlCommand = CreateDelete(scConnection, stTransaction)
                ' Only the ID parameter is set, so the other field values have no effect on which
                ' row is deleted.
                SetParamsDelete(scCommand)
                ' The row count is discarded, so deleting an ID that is already gone raises no
                ' error.
                Await scCommand.ExecuteNonQueryAsync()
            End Using
        End If
    End Function

#End Region

#Region "CRUD Async optimized for multiple records"

    ''' <summary>
    ''' Only new or dirty records are merged, with delete off, so rows absent from the list stay in
    ''' the table.
    ''' </summary>
    Public Shared Async Function SaveAsync(ByVal lstRecords As List(Of DbPcsSalesShift), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        Dim oRecord As DbPcsSalesShift
        Dim lstMerge As LinkedList(Of DbPcsSalesShift) = New LinkedList(Of DbPcsSalesShift)
        ' Records are kept in list order. The array index each one gets later is the same index
        ' that ProcessMergeAsync receives back as __RecordIndex__. Example: of three records only
        ' the second and third are dirty, so they become indexes 0 and 1.
        For Each oRecord In lstRecords
            If oRecord.m_blnIsNew OrElse oRecord.m_blnIsDirty Then lstMerge.AddLast(oRecord)
        Next 'oRecord As DbPcsSalesShift
        ' The array holds the same record objects as lstRecords. The IDs and cleared flags written
        ' by BulkMergeAsync are therefore visible through the caller's list.
        Return Await BulkMergeAsync(lstMerge.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Delete is on, so every SalesShift row not in the list is removed. An empty list empties the
    ''' table.
    ''' </summary>
    Public Shared Async Function SyncAsync(ByVal lstRecords As List(Of DbPcsSalesShift), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        ' Clean records are sent too, with __MODIFIED__ 0. They count as present, so their rows
        ' are not deleted, but they are not updated either, and they add nothing to the returned
        ' counts.
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Returns the rows actually deleted, which can be fewer than the list size.
    ''' </summary>
    Public Shared Async Function DeleteAsync(ByVal lstRecords As List(Of DbPcsSalesShift), ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        ' BulkDeleteAsync never touches the records' flags, so deleted records still report
        ' themselves as saved and clean.
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function

#End Region

#Region "CRUD Async helpers"

    ''' <summary>
    ''' The steps must run in order: create #Source, upload the rows, run the merge and read its
    ''' output, then drop. Each step depends on the previous one on the same open connection.
    ''' </summary>
    Protected Shared Async Function BulkMergeAsync(ByVal atRecords As DbPcsSalesShift(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)

        ' ciChanges is read only after the Try completed without error, because any failure is
        ' rethrown first.
        Dim ciChanges As Changes
        Dim exError As Exception = Nothing

        ' This runs before the Try, so a failed create leaves nothing to drop.
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)

        Try

            ' The upload must finish before the merge runs, since the MERGE reads #Source and the
            ' identity column numbers rows as they are copied.
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            ' With no partition fields, rows match on ID alone, and a delete-enabled merge applies
            ' to the whole table.
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                ciChanges = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using

        Catch ex As Exception
            ' Catching every exception lets the Finally decide about the drop before the error
            ' continues to the caller.
            exError = ex
        Finally
            ' Visual Basic does not allow Await inside Finally, so the synchronous drop runs here
            ' and the error is captured to be rethrown afterwards. As in BulkMerge, the drop is
            ' skipped after a failure inside a transaction.
            If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exError IsNot Nothing Then Throw exError

        ' Flags are cleared only after the whole merge succeeded. On error the records keep their
        ' new and dirty state.
        For Each oRecord As DbPcsSalesShift In atRecords
            oRecord.m_blnIsNew = False
            oRecord.m_blnIsDirty = False
        Next 'oRecord As DbPcsSalesShift

        Return ciChanges

    End Function

    ''' <summary>
    ''' Follows the same lifecycle as BulkMergeAsync, but #Source holds only IDs and no flags are
    ''' cleared afterwards.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(ByVal atRecords As DbPcsSalesShift(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Integer)

        Dim intDeleted As Integer
        Dim exError As Exception = Nothing

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try

            Using dtBulk As DataTable = CreateBulkDeleteTable()

                Dim drRow As DataRow
                ' Each record contributes only its ID. A never-saved record carries ID 0 and
                ' matches only a row whose ID is 0.
                For Each oRecord As DbPcsSalesShift In atRecords
                    drRow = dtBulk.NewRow()
                    oRecord.SetRowDelete(drRow)
                    dtBulk.Rows.Add(drRow)
                Next 'oRecord As DbPcsSalesShift

                Using scBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    scBulkCopy.DestinationTableName = "#Source"
                    For Each oColumn As DataColumn In dtBulk.Columns
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                    Next 'oColumn As DataColumn
                    ' Passing the transaction to SqlBulkCopy puts the copied rows in the same
                    ' transaction as the CREATE, so a rollback removes both.
                    Await scBulkCopy.WriteToServerAsync(dtBulk)
                End Using

            End Using

            Using scMerge As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' The count returned is the number of target rows removed by the join, which
                ' becomes the method's result.
                intDeleted = Await scMerge.ExecuteNonQueryAsync()
            End Using

        Catch ex As Exception
            exError = ex
        Finally
            ' The synchronous drop is used for the same reason as in BulkMergeAsync, with the same
            ' transaction rule.
            If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exError IsNot Nothing Then Throw exError

        Return intDeleted

    End Function

    Protected Shared Async Function ProcessMergeAsync(ByVal atRecords As DbPcsSalesShift(), ByVal scMerge As SqlCommand, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task(Of Changes)

        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        Using drResults As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                ' There is one output row per action taken. Matched rows whose __MODIFIED__ is 0
                ' produce no row.
                Do While Await drResults.ReadAsync()
                    ' The mapping is the same as in ProcessMerge: the third column is the record's
                    ' position in atRecords, and it is NULL for deleted target rows.
                    If Not drResults.IsDBNull(2) Then atRecords(drResults(2)).fldSalesShiftID = drResults(0)
                    ' Example: output actions INSERT, INSERT and UPDATE give Changes(2, 1, 0) with
                    ' a Total of 3.
                    Select Case CStr(drResults(1)).ToLowerInvariant
                        Case "insert" : intInserted += 1
                        Case "update" : intUpdated += 1
                        Case "delete" : intDeleted += 1
                    End Select
                Loop
            Finally
                drResults.Close()
            End Try
        End Using

        Return New Changes(intInserted, intUpdated, intDeleted)

    End Function

    ''' <summary>
    ''' The records become rows in the same order as atRecords, which is what lets the identity
    ''' values serve as indexes into that array.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsSalesShift(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task

        Using dtBulk As DataTable = CreateBulkMergeTable()

            Dim drRow As DataRow
            For Each oRecord As DbPcsSalesShift In atRecords
                drRow = dtBulk.NewRow()
                ' SetRowMerge writes by position, so it depends on the column order set in
                ' CreateBulkMergeTable. The name mapping below only links the DataTable to
                ' #Source.
                oRecord.SetRowMerge(drRow)
                dtBulk.Rows.Add(drRow)
            Next 'oRecord As DbPcsSalesShift

            Using scBulkCopy As SqlBulkCopy = New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                scBulkCopy.DestinationTableName = "#Source"
                For Each oColumn As DataColumn In dtBulk.Columns
                    scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next 'oColumn As DataColumn
                Await scBulkCopy.WriteToServerAsync(dtBulk)
            End Using

        End Using

    End Function

    ''' <summary>
    ''' The column types must accept the DataTable's values: Long to BIGINT, Date to DATETIME,
    ''' Boolean to BIT and String to VARCHAR(MAX). The # prefix makes the table local to this
    ''' connection's session.
    ''' </summary>
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task

        Dim strSql As String = "CREATE TABLE [#Source] (" _
            & "[fldSalesShiftID] BIGINT, " _
            & "[fldSalesShiftOpenDate] DATETIME, " _
            & "[fldSalesShiftCloseDate] DATETIME, " _
            & "[fldSalesShiftClosed] BIT, " _
            & "[fldSalesShiftComputerName] VARCHAR(MAX), " _
            & "[fldSalesShiftNote] VARCHAR(MAX), " _
            & "[fldSalesShiftExported] BIT, " _
            & "[__RecordIndex__] BIGINT IDENTITY(0, 1), " _
            & "[__MODIFIED__] BIT NOT NULL)"

        Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            ' If #Source already exists on this connection, the CREATE fails, and the bulk method
            ' throws before reaching its Try.
            Await scCommand.ExecuteNonQueryAsync()
        End Using

    End Function

    ''' <summary>
    ''' #Source has a single ID column here, matching the one column of CreateBulkDeleteTable.
    ''' </summary>
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task

        Dim strSql As String = "CREATE TABLE [#Source] (" _
            & "[fldSalesShiftID] BIGINT)"

        Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using

    End Function

    ''' <summary>
    ''' Issues the same DROP as DropSourceTempTable, but awaited.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task

        Dim strSql As String = "DROP TABLE [#Source]"

        Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            Await scCommand.ExecuteNonQueryAsync()
        End Using

    End Function

    ''' <summary>
    ''' Column names must match #Source, because bulk copy maps by name. __RecordIndex__ is left out
    ''' so the identity numbers rows 0, 1, 2 in upload order. The synchronous path uses this table
    ''' too.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable

        ' The DataTable's name is not used when copying, because the bulk copy sets
        ' DestinationTableName to #Source.
        Dim dtTable As DataTable = New DataTable("SalesShift")

        With dtTable.Columns
            .Add("fldSalesShiftID", GetType(Long))
            .Add("fldSalesShiftOpenDate", GetType(Date))
            .Add("fldSalesShiftCloseDate", GetType(Date))
            .Add("fldSalesShiftClosed", GetType(Boolean))
            .Add("fldSalesShiftComputerName", GetType(String))
            .Add("fldSalesShiftNote", GetType(String))
            .Add("fldSalesShiftExported", GetType(Boolean))
            ' #Source declares this column NOT NULL, so every row needs a value. SetRowMerge
            ' always fills it from the dirty flag. A new but clean record gets 0, which the insert
            ' branch ignores.
            .Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        End With 'dtTable.Columns

        Return dtTable

    End Function

    ''' <summary>
    ''' Holds one Long column named like the #Source ID column, so the name mapping in
    ''' BulkDeleteAsync lines up.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable

        Dim dtTable As DataTable = New DataTable("SalesShift")

        With dtTable.Columns
            .Add("fldSalesShiftID", GetType(Long))
        End With 'dtTable.Columns

        Return dtTable

    End Function

    ''' <summary>
    ''' ExecuteScalarAsync returns the first column of the first row. COUNT(*) always yields exactly
    ''' one row, so the result is never empty here.
    ''' </summary>
    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Only the first row is read. Returns Nothing when the command yields no row.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsSalesShift)
        Dim oRecord As DbPcsSalesShift = Nothing
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drReader.ReadAsync() Then
                    ' This uses the positional constructor, so the command must list its columns
                    ' in EscapedSelectFields order, as CreateSelect does.
                    oRecord = New DbPcsSalesShift(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsSalesShift))
        Dim lstRecords As List(Of DbPcsSalesShift) = New List(Of DbPcsSalesShift)
        Using drReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                ' Each row is turned into a record before the next read, since the reader only
                ' moves forward.
                Do While Await drReader.ReadAsync()
                    lstRecords.Add(New DbPcsSalesShift(drReader))
                Loop
            Finally
                drReader.Close()
            End Try
        End Using
        ' A query with no rows gives an empty list, not Nothing.
        Return lstRecords
    End Function

#End Region

End Class
