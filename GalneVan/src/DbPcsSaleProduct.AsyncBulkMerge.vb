' Writes lists of DbPcsSaleProduct records to the database in bulk by staging them in a temporary
' source table and running one set-based command against it. Both public entry points copy the
' list to an array and delegate: SyncAsync merges with insert, update and delete all enabled, and
' DeleteAsync deletes. Each bulk method creates the temp table, uploads the rows, runs its
' command, then drops the table. Every step uses the same connection and optional transaction,
' because a SQL Server temp table exists only on the connection that made it.
Imports System.Data.SqlClient

Partial Public Class DbPcsSaleProduct

    ''' <summary>
    ''' All three flags true means the merge command is built to insert, update and delete, and the
    ''' returned Changes holds the count for each action.
    ''' </summary>
    Shared Async Function SyncAsync(lstRecords As List(Of DbPcsSaleProduct), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of DbPcsSaleProduct.Changes)
        Return Await BulkMergeAsync(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsSaleProduct), scConnection As SqlConnection, Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        Return Await BulkDeleteAsync(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    Protected Shared Async Function BulkMergeAsync(atRecords() As DbPcsSaleProduct,
                                                   blnInsert As Boolean,
                                                   blnUpdate As Boolean,
                                                   blnDelete As Boolean,
                                                   scConnection As SqlConnection,
                                                   stTransaction As SqlTransaction) As Task(Of DbPcsSaleProduct.Changes)
        Dim ex As Exception = Nothing
        ' The temp table is created before the Try, so a failure here propagates directly with no
        ' drop attempt.
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Dim chgResult As DbPcsSaleProduct.Changes
        Try
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            ' Create a merge query that combines the INSERT, UPDATE, and DELETE operations
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                chgResult = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch Exception As Exception
            ex = Exception
        Finally
            ' The drop runs after success, or after a failure when no transaction was given. A
            ' failure inside a caller's transaction leaves the temp table on the connection.
            If ex Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        ' The exception is held until after Finally so the cleanup rule above can see whether one
        ' occurred.
        If ex IsNot Nothing Then
            Throw ex
        End If
        ' Flags are cleared only after a successful merge. On failure the records stay marked new
        ' or dirty.
        For Each obj In atRecords
            obj.m_blnIsNew = False
            obj.m_blnIsDirty = False
        Next
        Return chgResult
    End Function

    Protected Shared Async Function BulkDeleteAsync(atRecords() As DbPcsSaleProduct,
                 scConnection As SqlConnection,
                 stTransaction As SqlTransaction) As Task(Of Integer)
        Dim ex As Exception = Nothing
        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)
        Dim intDeletedCount As Integer
        Try
            ' Load the temp table from the client records
            Dim adtBulkDelete As DataTable = CreateBulkDeleteTable()
            Using adtBulkDelete
                Dim adrBulkDelete As DataRow
                For Each i In atRecords
                    adrBulkDelete = adtBulkDelete.NewRow

                    i.SetRowDelete(adrBulkDelete)

                    adtBulkDelete.Rows.Add(adrBulkDelete)
                Next

                ' Upload the records
                Using scBulkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction) With {.DestinationTableName = "#Source"}
                    ' Mapping every column by name means column order in #Source does not matter
                    ' to the bulk copy.
                    For Each scColumn As DataColumn In adtBulkDelete.Columns
                        scBulkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(scColumn.ColumnName, scColumn.ColumnName))
                    Next
                    Await scBulkCopy.WriteToServerAsync(adtBulkDelete)
                End Using
            End Using

            Using scDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' The result is the rows-affected figure the delete command reports.
                intDeletedCount = Await scDelete.ExecuteNonQueryAsync
            End Using
        Catch Exception As Exception
            ex = Exception
        Finally
            If ex Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If ex IsNot Nothing Then
            Throw ex
        End If
        Return intDeletedCount
    End Function

    Protected Shared Async Function ProcessMergeAsync(atRecords() As DbPcsSaleProduct, scMerge As SqlCommand, scConnection As SqlConnection, stTransaction As SqlTransaction) As Task(Of DbPcsSaleProduct.Changes)
        Using scOutput As SqlDataReader = Await scMerge.ExecuteReaderAsync
            ' Merge the temp table into the physical table. Get the actions.
            Dim intInserted As Integer
            Dim intUpdated As Integer
            Dim intDeleted As Integer

            Try
                While Await scOutput.ReadAsync
                    ' Only the first column of each output row is read, compared in lower case,
                    ' and values other than insert, update or delete are ignored. For example,
                    ' rows INSERT, update, INSERT give Changes(2, 1, 0).
                    Select Case CStr(scOutput(0)).ToLowerInvariant
                        Case "insert"
                            intInserted += 1

                        Case "update"
                            intUpdated += 1

                        Case "delete"
                            intDeleted += 1

                    End Select
                End While
            Finally
                ' Closing in Finally releases the reader even when reading throws.
                scOutput.Close()
            End Try

            Return New DbPcsSaleProduct.Changes(intInserted, intUpdated, intDeleted)
        End Using
    End Function

End Class
