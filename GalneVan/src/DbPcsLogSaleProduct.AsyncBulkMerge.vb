' Merges or deletes DbPcsLogSaleProduct records in bulk on SQL Server by staging them in the
' #Source temp table. The table is created, filled with SqlBulkCopy, and then read by a merge or
' delete command built elsewhere; it is dropped again afterwards. A merge's result rows are
' counted into a Changes value. Only after a successful merge are the records marked as neither
' new nor dirty.
Imports System.Data.SqlClient
Imports System.ComponentModel

Partial Public Class DbPcsLogSaleProduct
    Implements INotifyPropertyChanged

#Region " Task Overloads "

    Public Shared Async Function SyncAsync(lstRecords As List(Of DbPcsLogSaleProduct),
                                           scConnection As SqlConnection,
                                           Optional stTransaction As SqlTransaction = Nothing) As Task(Of Changes)
        ' All three merge actions are enabled. The list is copied to an array, so passing Nothing
        ' throws before any database work.
        Return Await BulkMergeAsync(lstRecords.ToArray(), True, True, True, scConnection, stTransaction)
    End Function

    Public Shared Async Function DeleteAsync(lstRecords As List(Of DbPcsLogSaleProduct),
                                             scConnection As SqlConnection,
                                             Optional stTransaction As SqlTransaction = Nothing) As Task(Of Integer)
        ' A Nothing list throws here before the temp table is created.
        Return Await BulkDeleteAsync(lstRecords.ToArray(), scConnection, stTransaction)
    End Function

#End Region

#Region " Public Shared Functions "

    Protected Shared Async Function BulkMergeAsync(atRecords As DbPcsLogSaleProduct(),
                                                   blnInsert As Boolean,
                                                   blnUpdate As Boolean,
                                                   blnDelete As Boolean,
                                                   scConnection As SqlConnection,
                                                   stTransaction As SqlTransaction) As Task(Of Changes)

        Dim exErrors As Exception = Nothing
        Dim chResults As Changes

        ' This runs before the Try, so if creating the temp table fails, no drop is attempted.
        Await CreateMergeSourceTempTableAsync(scConnection, stTransaction)
        Try
            'Upload the merge records to the temp table.
            Await UploadMergeRecordsToTempAsync(atRecords, scConnection, stTransaction)

            'Create a command that will be used to perform the merge.
            Using scMerge As SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                'Perform the actual merge.
                chResults = Await ProcessMergeAsync(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex As Exception
            ' The exception is held rather than thrown, so the Finally block can decide about the
            ' temp table before the error reaches the caller.
            exErrors = ex
        Finally
            ' On success, or when there is no transaction, the temp table is dropped. On failure
            ' inside the caller's transaction, the drop is skipped.
            If exErrors Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If exErrors IsNot Nothing Then Throw exErrors

        ' This step is reached only when nothing failed, so a failed merge leaves every record's
        ' flags unchanged.
        For Each dbRecord In atRecords
            dbRecord.m_blnIsNew = False
            dbRecord.m_blnIsDirty = False
        Next
        Return chResults

    End Function

    ''' <summary>
    ''' Follows the same temp-table lifecycle as BulkMergeAsync but uploads rows shaped by
    ''' SetRowDelete. It returns the affected-row count instead of a Changes value.
    ''' </summary>
    Protected Shared Async Function BulkDeleteAsync(atRecords As DbPcsLogSaleProduct(),
                                                    scConnection As SqlConnection,
                                                    stTransaction As SqlTransaction) As Task(Of Integer)

        'Create the temp table that will hold the records to delete
        Dim exError As Exception = Nothing
        Dim intRowsAffected As Integer

        Await CreateDeleteSourceTempTableAsync(scConnection, stTransaction)

        Try

            'Upload the records to be deleted to the temp table.
            Using dtDelete As DataTable = CreateBulkDeleteTable()

                For Each dbRecord In atRecords
                    Dim drNew As DataRow = dtDelete.NewRow()
                    dbRecord.SetRowDelete(drNew)
                    dtDelete.Rows.Add(drNew)
                Next

                Using bcUpdate As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)

                    ' #Source is a session-local temp table. The upload and the delete command
                    ' must therefore use this same connection.
                    bcUpdate.DestinationTableName = "#Source"

                    ' Mapping each column to itself by name means the DataTable's column order
                    ' need not match the temp table's.
                    For Each drColumn As DataColumn In dtDelete.Columns
                        bcUpdate.ColumnMappings.Add(New SqlBulkCopyColumnMapping(drColumn.ColumnName, drColumn.ColumnName))
                    Next

                    Await bcUpdate.WriteToServerAsync(dtDelete)

                End Using

            End Using

            'Perform the Delete
            Using cmDelete As SqlCommand = CreateBulkDelete(scConnection, stTransaction)

                'Return the number of records affected by the delete
                intRowsAffected = Await cmDelete.ExecuteNonQueryAsync()

            End Using

        Catch ex As Exception
            exError = ex
        Finally
            ' This applies the same rule as the merge path: skip the drop only when an error
            ' occurred within a transaction.
            If exError Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exError IsNot Nothing Then Throw exError
        ' This is the count reported by ExecuteNonQueryAsync for the delete command.
        Return intRowsAffected

    End Function

    Protected Shared Async Function ProcessMergeAsync(atRecords As DbPcsLogSaleProduct(),
                                                      scMerge As SqlCommand,
                                                      scConnection As SqlConnection,
                                                      stTransaction As SqlTransaction) As Task(Of Changes)

        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer

        'Each row returned by the merge names the action taken on a record.
        Using sdrResults As SqlDataReader = Await scMerge.ExecuteReaderAsync()
            Try
                While Await sdrResults.ReadAsync()
                    ' Only the first column is read, compared case-insensitively. Any other value
                    ' is ignored. For example, rows "INSERT", "update", "Update" give 1 insert, 2
                    ' updates and 0 deletes.
                    Select Case CStr(sdrResults(0)).ToLowerInvariant()
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                End While
            Finally
                sdrResults.Close()
            End Try
        End Using

        ' The counts are passed in the order inserted, updated, deleted.
        Return New Changes(intInserted, intUpdated, intDeleted)

    End Function

#End Region

End Class
