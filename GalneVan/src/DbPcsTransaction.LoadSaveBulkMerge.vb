' Saves DbPcsTransaction records to SQL Server, either one record at a time or as a list in bulk.
' The single-record Save and Delete choose insert, update or nothing from the m_blnIsNew and
' m_blnIsDirty flags, and they fill positional command parameters from the fields. The list
' operations create a session temp table named #Source and copy the records into it with
' SqlBulkCopy. They then run one merge or delete command against it and drop the table again.
' Merge results are matched back to the records through a zero-based upload index, which lets each
' record receive its generated ID and row version. Every step of a bulk call runs on the same
' connection and transaction, because #Source exists only on that connection.
Partial Public Class DbPcsTransaction
    Implements ComponentModel.INotifyPropertyChanged

#Region " Members "
#Region " Database Fields "

#End Region ' Database Fields
#End Region ' Members

#Region " Form Parameters and Rowmerging "
    ''' <summary>
    ''' Fills the parameters of the command built by CreateUpdate by position, so slot N must stay
    ''' the same column as in that command's parameter list. Non-nullable fields are assigned
    ''' directly. Slot 0 is the key that identifies the row.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlClient.SqlCommand)

        scCommand.Parameters(0).Value = m_lngfldTransactionID
        scCommand.Parameters(1).Value = m_strfldProductCode
        scCommand.Parameters(2).Value = m_strfldGradeCode
        scCommand.Parameters(3).Value = m_blnfldTransactionFresh
        scCommand.Parameters(4).Value = m_strfldPackageCode
        scCommand.Parameters(5).Value = m_dfldTransactionDateTime
        scCommand.Parameters(6).Value = m_intfldTransactionExpiryOffset
        scCommand.Parameters(7).Value = m_dfldTransactionExpiryDate
        ' A ternary If needs one common result type, so each value is cast to Object before it is
        ' paired with DBNull.Value. A Nullable without a value goes to the server as NULL. For
        ' example, an unset m_intfldTransactionPieces sends DBNull, and a value of 12 sends 12.
        scCommand.Parameters(8).Value = If(m_intfldTransactionPieces.HasValue, CType(m_intfldTransactionPieces.Value, Object), DBNull.Value)
        scCommand.Parameters(9).Value = m_decfldTransactionNetWeight
        scCommand.Parameters(10).Value = m_blnfldTransactionExport
        scCommand.Parameters(11).Value = m_shtfldOperatorCode
        scCommand.Parameters(12).Value = m_blnfldTransactionCarton
        scCommand.Parameters(13).Value = If(m_lngfldProductEAN.HasValue, CType(m_lngfldProductEAN.Value, Object), DBNull.Value)
        scCommand.Parameters(14).Value = If(m_lngfldTransactionStateID.HasValue, CType(m_lngfldTransactionStateID.Value, Object), DBNull.Value)
        scCommand.Parameters(15).Value = If(m_blnfldTransactionSold.HasValue, CType(m_blnfldTransactionSold.Value, Object), DBNull.Value)
        ' Only a Nothing string becomes NULL. An empty string "" fails the Is Nothing test and is
        ' sent as an empty value.
        scCommand.Parameters(16).Value = If(m_strfldTransactionPC Is Nothing, DBNull.Value, CType(m_strfldTransactionPC, Object))
        scCommand.Parameters(17).Value = If(m_lngfldBatchID.HasValue, CType(m_lngfldBatchID.Value, Object), DBNull.Value)
        scCommand.Parameters(18).Value = If(m_blnfldTrasnactionMark.HasValue, CType(m_blnfldTrasnactionMark.Value, Object), DBNull.Value)
        scCommand.Parameters(19).Value = If(m_strfldTrasnactionNote Is Nothing, DBNull.Value, CType(m_strfldTrasnactionNote, Object))
        scCommand.Parameters(20).Value = If(m_strfldTransactionSupplier Is Nothing, DBNull.Value, CType(m_strfldTransactionSupplier, Object))
        scCommand.Parameters(21).Value = If(m_decfldTransactionTareWeight.HasValue, CType(m_decfldTransactionTareWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(22).Value = If(m_strfldTransactionCustomer Is Nothing, DBNull.Value, CType(m_strfldTransactionCustomer, Object))
        scCommand.Parameters(23).Value = If(m_decfldTransactionPrice.HasValue, CType(m_decfldTransactionPrice.Value, Object), DBNull.Value)
        scCommand.Parameters(24).Value = If(m_strfldExternalSerial Is Nothing, DBNull.Value, CType(m_strfldExternalSerial, Object))
        scCommand.Parameters(25).Value = If(m_blnfldIsProcessed.HasValue, CType(m_blnfldIsProcessed.Value, Object), DBNull.Value)
        scCommand.Parameters(26).Value = If(m_decfldTransactionActualWeight.HasValue, CType(m_decfldTransactionActualWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(27).Value = If(m_blnfldTransactionSubOp.HasValue, CType(m_blnfldTransactionSubOp.Value, Object), DBNull.Value)
        scCommand.Parameters(28).Value = If(m_strNonTraceableNote Is Nothing, DBNull.Value, CType(m_strNonTraceableNote, Object))
        scCommand.Parameters(29).Value = If(m_decStockQty.HasValue, CType(m_decStockQty.Value, Object), DBNull.Value)
        scCommand.Parameters(30).Value = If(m_decStockConsumed.HasValue, CType(m_decStockConsumed.Value, Object), DBNull.Value)
        scCommand.Parameters(31).Value = If(m_intfldTransactionOrderID.HasValue, CType(m_intfldTransactionOrderID.Value, Object), DBNull.Value)
        scCommand.Parameters(32).Value = If(m_lngfldKillNumber.HasValue, CType(m_lngfldKillNumber.Value, Object), DBNull.Value)
        scCommand.Parameters(33).Value = If(m_decfldTemperature.HasValue, CType(m_decfldTemperature.Value, Object), DBNull.Value)
        scCommand.Parameters(34).Value = If(m_lngProcessorID.HasValue, CType(m_lngProcessorID.Value, Object), DBNull.Value)
        scCommand.Parameters(35).Value = If(m_strExternalBatchId Is Nothing, DBNull.Value, CType(m_strExternalBatchId, Object))
    End Sub
    ''' <summary>
    ''' A delete needs only the key, so only parameter 0 is filled.
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlClient.SqlCommand)

        scCommand.Parameters(0).Value = m_lngfldTransactionID
    End Sub

    ''' <summary>
    ''' Writes one record into a row of the bulk-merge DataTable, using the same column order and
    ''' the same null rules as SetParamsUpdate. The row is then copied into #Source by
    ''' UploadMergeRecordsToTemp.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)

        drRow.Item(0) = m_lngfldTransactionID
        drRow.Item(1) = m_strfldProductCode
        drRow.Item(2) = m_strfldGradeCode
        drRow.Item(3) = m_blnfldTransactionFresh
        drRow.Item(4) = m_strfldPackageCode
        drRow.Item(5) = m_dfldTransactionDateTime
        drRow.Item(6) = m_intfldTransactionExpiryOffset
        drRow.Item(7) = m_dfldTransactionExpiryDate
        drRow.Item(8) = If(m_intfldTransactionPieces.HasValue, CType(m_intfldTransactionPieces.Value, Object), DBNull.Value)
        drRow.Item(9) = m_decfldTransactionNetWeight
        drRow.Item(10) = m_blnfldTransactionExport
        drRow.Item(11) = m_shtfldOperatorCode
        drRow.Item(12) = m_blnfldTransactionCarton
        drRow.Item(13) = If(m_lngfldProductEAN.HasValue, CType(m_lngfldProductEAN.Value, Object), DBNull.Value)
        drRow.Item(14) = If(m_lngfldTransactionStateID.HasValue, CType(m_lngfldTransactionStateID.Value, Object), DBNull.Value)
        drRow.Item(15) = If(m_blnfldTransactionSold.HasValue, CType(m_blnfldTransactionSold.Value, Object), DBNull.Value)
        drRow.Item(16) = If(m_strfldTransactionPC Is Nothing, DBNull.Value, CType(m_strfldTransactionPC, Object))
        drRow.Item(17) = If(m_lngfldBatchID.HasValue, CType(m_lngfldBatchID.Value, Object), DBNull.Value)
        drRow.Item(18) = If(m_blnfldTrasnactionMark.HasValue, CType(m_blnfldTrasnactionMark.Value, Object), DBNull.Value)
        drRow.Item(19) = If(m_strfldTrasnactionNote Is Nothing, DBNull.Value, CType(m_strfldTrasnactionNote, Object))
        drRow.Item(20) = If(m_strfldTransactionSupplier Is Nothing, DBNull.Value, CType(m_strfldTransactionSupplier, Object))
        drRow.Item(21) = If(m_decfldTransactionTareWeight.HasValue, CType(m_decfldTransactionTareWeight.Value, Object), DBNull.Value)
        drRow.Item(22) = If(m_strfldTransactionCustomer Is Nothing, DBNull.Value, CType(m_strfldTransactionCustomer, Object))
        drRow.Item(23) = If(m_decfldTransactionPrice.HasValue, CType(m_decfldTransactionPrice.Value, Object), DBNull.Value)
        drRow.Item(24) = If(m_strfldExternalSerial Is Nothing, DBNull.Value, CType(m_strfldExternalSerial, Object))
        drRow.Item(25) = If(m_blnfldIsProcessed.HasValue, CType(m_blnfldIsProcessed.Value, Object), DBNull.Value)
        drRow.Item(26) = If(m_decfldTransactionActualWeight.HasValue, CType(m_decfldTransactionActualWeight.Value, Object), DBNull.Value)
        drRow.Item(27) = If(m_blnfldTransactionSubOp.HasValue, CType(m_blnfldTransactionSubOp.Value, Object), DBNull.Value)
        drRow.Item(28) = If(m_strNonTraceableNote Is Nothing, DBNull.Value, CType(m_strNonTraceableNote, Object))
        drRow.Item(29) = If(m_decStockQty.HasValue, CType(m_decStockQty.Value, Object), DBNull.Value)
        drRow.Item(30) = If(m_decStockConsumed.HasValue, CType(m_decStockConsumed.Value, Object), DBNull.Value)
        drRow.Item(31) = If(m_intfldTransactionOrderID.HasValue, CType(m_intfldTransactionOrderID.Value, Object), DBNull.Value)
        drRow.Item(32) = If(m_lngfldKillNumber.HasValue, CType(m_lngfldKillNumber.Value, Object), DBNull.Value)
        drRow.Item(33) = If(m_decfldTemperature.HasValue, CType(m_decfldTemperature.Value, Object), DBNull.Value)
        drRow.Item(34) = If(m_lngProcessorID.HasValue, CType(m_lngProcessorID.Value, Object), DBNull.Value)
        drRow.Item(35) = If(m_strExternalBatchId Is Nothing, DBNull.Value, CType(m_strExternalBatchId, Object))
        ' Column 36 carries the dirty flag as a plain Boolean, never DBNull. This fits the NOT
        ' NULL __MODIFIED__ column of #Source, so the merge command receives, for each row,
        ' whether the record had unsaved changes.
        drRow.Item(36) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Rows for BulkDelete carry only the transaction ID, matching the one-column #Source created
    ''' for deletes.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow.Item(0) = m_lngfldTransactionID
    End Sub
#End Region ' Form Parameters and Rowmerging

#Region " Get Table Values "
    ''' <summary>
    ''' The caller's array is reversed in place, so it cannot be reused afterwards. For example,
    ''' bytes 00 00 00 00 00 00 07 D1 become D1 07 00 00 00 00 00 00. On a little-endian machine,
    ''' ToUInt64 then reads this as &amp;H7D1, which is 2001. The array must hold at least 8 bytes.
    ''' </summary>
    Protected Shared Function GetRowVersion(ByVal abytInput() As Byte) As ULong

        ' The VB.Net SQL implementation is little endian
        Array.Reverse(abytInput) ' inplace
        Return BitConverter.ToUInt64(abytInput, 0)
    End Function
#End Region ' Get Table Values

#Region " Get Records Count "
    ''' <summary>
    ''' Passes no filter clause and no parameters to CreateCount. The scalar result is converted
    ''' with CInt, so the count must fit in an Integer.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlClient.SqlConnection,
                       Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer


        Using scSelect As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CInt(LoadFromScalar(scSelect))
        End Using
    End Function
#End Region ' Get Records Count

#Region " Get Record "
    ''' <summary>
    ''' Passes no filter, no parameters and no third argument to CreateSelect. LoadFromCommandList
    ''' turns every returned row into a record.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlClient.SqlConnection,
                       Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsTransaction)

        Using scSelect As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scSelect)
        End Using
    End Function
    ''' <summary>
    ''' Builds a single WHERE clause on the key and binds the ID as a BigInt parameter.
    ''' LoadFromCommand then builds the record from the result.
    ''' </summary>
    Public Shared Function LoadByID(ByVal lngfldTransactionID As Long,
                       ByVal scConnection As SqlClient.SqlConnection,
                       Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsTransaction

        Using scSelect As SqlClient.SqlCommand = CreateSelect(New String() {"[fldTransactionID] = @fldTransactionID"},
        New SqlClient.SqlParameter() {
            CreateParam("@fldTransactionID", SqlDbType.BigInt,
                          lngfldTransactionID)},
                                 Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scSelect)
        End Using
    End Function
#End Region ' Get Record

#Region " Save Record "
    ''' <summary>
    ''' Inserts when the record is new and updates when it is dirty. Otherwise nothing runs. Both
    ''' commands are read as a result set, not with ExecuteNonQuery, because the server sends back
    ''' values that must be copied onto the record.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlClient.SqlConnection,
                    Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)

        If m_blnIsNew Then
            ' Insert the record to the table if it is new
            Using scInsert As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scInsert)

                Using drChanges As SqlClient.SqlDataReader = scInsert.ExecuteReader
                    Try
                        If drChanges.Read Then
                            ' On insert, column 0 holds the generated transaction ID and column 1
                            ' holds the row version as bytes. Both are assigned through
                            ' properties, not fields. If Read returns False, the ID and row
                            ' version keep their old values.
                            fldTransactionID = CLng(drChanges.Item(0))
                            TransactionRowVersion = GetRowVersion(CType(drChanges.Item(1), Byte()))
                        End If
                    Finally
                        drChanges.Close()
                    End Try
                End Using

                ' The flags are cleared only after the reader has finished without an exception. A
                ' failed insert leaves the record marked new, so a later Save tries the insert
                ' again.
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            ' Update the record in the table if it is dirty
            Using scUpdate As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scUpdate)

                Using drChanges As SqlClient.SqlDataReader = scUpdate.ExecuteReader
                    Try
                        If drChanges.Read Then
                            ' An update returns only the new row version, in column 0. The ID is
                            ' already known.
                            TransactionRowVersion = GetRowVersion(CType(drChanges.Item(0), Byte()))
                        End If
                    Finally
                        drChanges.Close()
                    End Try
                End Using

                ' The same rule as for insert applies: a failure in ExecuteReader leaves the
                ' record dirty, so it can be saved again.
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub
#End Region ' Save Record

#Region " Delete Record "
    ''' <summary>
    ''' A record still marked new has no database row, so the method returns without running any
    ''' command. On success no flag is changed, so the object still looks saved.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlClient.SqlConnection,
                      Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)

        If m_blnIsNew Then Return
        Using scDelete As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
            SetParamsDelete(scDelete)

            scDelete.ExecuteNonQuery()
        End Using
    End Sub
#End Region ' Delete Record

#Region " Save List "
    ''' <summary>
    ''' Collects only the new or dirty records and merges them with insert and update enabled and
    ''' delete disabled. Unchanged records are never uploaded. An empty or fully clean list still
    ''' creates and drops #Source.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsTransaction),
                             ByVal scConnection As SqlClient.SqlConnection,
                             Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Changes


        Dim llstMerges As LinkedList(Of DbPcsTransaction) = New LinkedList(Of DbPcsTransaction)
        For Each tRecord As DbPcsTransaction In lstRecords
            ' A LinkedList gathers the matches, and ToArray fixes their order. That order is the
            ' index the merge results are mapped back by.
            If tRecord.m_blnIsNew OrElse tRecord.m_blnIsDirty Then llstMerges.AddLast(tRecord)
        Next
        Return BulkMerge(llstMerges.ToArray, True, True, False, scConnection, stTransaction)
    End Function
    ''' <summary>
    ''' Unlike Save, every record in the list is uploaded whatever its flags, and the delete switch
    ''' of CreateBulkMerge is set to True.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsTransaction),
                             ByVal scConnection As SqlClient.SqlConnection,
                             Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function
    ''' <summary>
    ''' Deletes by ID in one bulk command and returns the number of rows the server reports as
    ''' affected.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsTransaction),
                             ByVal scConnection As SqlClient.SqlConnection,
                             Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function
#End Region ' Save List

#Region " Bulk Merges "
    ''' <summary>
    ''' Runs the bulk sequence: create #Source, upload atRecords in array order, execute the merge,
    ''' then apply the results back. The three Boolean switches go straight to CreateBulkMerge.
    ''' Exceptions are caught and stored so that the cleanup decision can look at them before they
    ''' are thrown again.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords() As DbPcsTransaction, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean,
                                        ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Changes

        '  Create the source temp table
        Dim tException As Exception = Nothing
        Dim tStatistics As Changes
        ' The table is created outside the Try block. If the creation fails, no drop is attempted
        ' for a table that was never made.
        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            ' Upload all records to a source temp table
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)

            ' Merge the records to database
            Using scMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                tStatistics = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch tError As Exception
            tException = tError
        Finally
            ' The temp table is dropped after success, or after a failure when no transaction was
            ' supplied. When a failure happens inside the caller's transaction, no drop is
            ' attempted and only the original exception surfaces.
            If (tException Is Nothing OrElse stTransaction Is Nothing) Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If tException IsNot Nothing Then Throw tException

        '  Reset the state
        For Each tRecord As DbPcsTransaction In atRecords
            ' All records are cleared together, and only after the whole merge has succeeded.
            ' After a failure the flags stay as they were, so the same list can be merged again.
            tRecord.m_blnIsNew = False
            tRecord.m_blnIsDirty = False
        Next
        Return tStatistics
    End Function
    ''' <summary>
    ''' Follows the same create, upload, execute and drop pattern as BulkMerge, but with an ID-only
    ''' #Source and CreateBulkDelete. The record flags are never touched.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords() As DbPcsTransaction,
                                ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Integer

        '  Create the source temp table
        Dim tException As Exception = Nothing
        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            ' Upload all records to a source temp table
            Using tBulkDeleteTable As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow
                For Each tRecord As DbPcsTransaction In atRecords
                    drRow = tBulkDeleteTable.NewRow
                    tRecord.SetRowDelete(drRow)
                    tBulkDeleteTable.Rows.Add(drRow)
                Next

                ' Columns are mapped to #Source by name, not by position. The DataTable's column
                ' names must therefore exist in the temp table.
                Using tBulkCopy As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(
                    scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    tBulkCopy.DestinationTableName = "#Source"
                    For Each tColumn As DataColumn In tBulkDeleteTable.Columns
                        tBulkCopy.ColumnMappings.Add(
                            New SqlClient.SqlBulkCopyColumnMapping(
                                tColumn.ColumnName, tColumn.ColumnName))
                    Next
                    tBulkCopy.WriteToServer(tBulkDeleteTable)
                End Using
            End Using

            ' Delete the records from database
            Using scDelete As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                ' Returning from inside the Try block still runs the Finally block, so #Source is
                ' dropped after a successful delete before the count reaches the caller.
                Return scDelete.ExecuteNonQuery
            End Using
        Catch tError As Exception
            tException = tError
        Finally
            If (tException Is Nothing OrElse stTransaction Is Nothing) Then DropSourceTempTable(scConnection, stTransaction)
        End Try
        If tException IsNot Nothing Then Throw tException
    End Function
#End Region ' Bulk Merges

#Region " Merge Helpers "
    ''' <summary>
    ''' Reads the merge output row by row. Column 0 is the ID, column 1 the row version, column 2
    ''' the action name and column 3 the upload index. The index is written back to the matching
    ''' array element, and the method counts each action.
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords() As DbPcsTransaction, ByVal scMerge As SqlClient.SqlCommand, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Changes
        Dim intInserts As Integer
        Dim intUpdates As Integer
        Dim intDeletes As Integer

        Using drChanges As SqlClient.SqlDataReader = scMerge.ExecuteReader
            Try
                Dim tRecord As DbPcsTransaction
                While drChanges.Read
                    ' A row with a NULL index is counted but updates no record. A non-null index
                    ' is a zero-based position in atRecords. For example, the third uploaded
                    ' record has __RecordIndex__ 2 and updates atRecords(2).
                    If Not drChanges.IsDBNull(3) Then
                        tRecord = atRecords(CInt(drChanges.Item(3)))
                        tRecord.fldTransactionID = CLng(drChanges.Item(0))
                        tRecord.TransactionRowVersion = GetRowVersion(CType(drChanges.Item(1), Byte()))
                    End If

                    ' The action name is compared case-insensitively. Any value other than insert,
                    ' update or delete is ignored by all three counters.
                    Select Case CStr(drChanges.Item(2)).ToLowerInvariant
                        Case "insert" : intInserts += 1
                        Case "update" : intUpdates += 1
                        Case "delete" : intDeletes += 1
                    End Select

                End While
            Finally
                drChanges.Close()
            End Try
        End Using

        Return New Changes(intInserts, intUpdates, intDeletes)
    End Function
    ''' <summary>
    ''' Builds one DataRow for each record in array order and copies them all to #Source in one
    ''' SqlBulkCopy call. The IDENTITY index assigned by the server follows the order in which the
    ''' rows are sent.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords() As DbPcsTransaction, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)

        ' Upload all records to a source temp table
        Dim drRow As DataRow
        Using tBulkCopyTable As DataTable = CreateBulkMergeTable()
            For Each tRecord As DbPcsTransaction In atRecords
                drRow = tBulkCopyTable.NewRow
                tRecord.SetRowMerge(drRow)
                tBulkCopyTable.Rows.Add(drRow)
            Next
            ' The caller's transaction is passed in, so the copied rows belong to the same unit of
            ' work as the merge that reads them.
            Using tBulkCopy As SqlClient.SqlBulkCopy = New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                tBulkCopy.DestinationTableName = "#Source"
                For Each tColumn As DataColumn In tBulkCopyTable.Columns
                    tBulkCopy.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(tColumn.ColumnName, tColumn.ColumnName))
                Next
                tBulkCopy.WriteToServer(tBulkCopyTable)
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Creates a session-scoped #Source table with one column for each database field, plus two
    ''' extra columns. __RecordIndex__ is an IDENTITY starting at 0 with step 1, which links each
    ''' uploaded row to its array position. __MODIFIED__ receives each record's dirty flag.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Dim strSQL As String = "CREATE TABLE [#Source] ([fldTransactionID] BIGINT, [fldProductCode] VARCHAR(MAX), [fldGradeCode] VARCHAR(MAX), [fldTransactionFresh] BIT, [fldPackageCode] VARCHAR(MAX), [fldTransactionDateTime] DATETIME, [fldTransactionExpiryOffset] INT, [fldTransactionExpiryDate] DATETIME, [fldTransactionPieces] INT, [fldTransactionNetWeight] MONEY, [fldTransactionExport] BIT, [fldOperatorCode] SMALLINT, [fldTransactionCarton] BIT, [fldProductEAN] BIGINT, [fldTransactionStateID] BIGINT, [fldTransactionSold] BIT, [fldTransactionPC] VARCHAR(MAX), [fldBatchID] BIGINT, [fldTrasnactionMark] BIT, [fldTrasnactionNote] VARCHAR(MAX), [fldTransactionSupplier] VARCHAR(MAX), [fldTransactionTareWeight] MONEY, [fldTransactionCustomer] VARCHAR(MAX), [fldTransactionPrice] SMALLMONEY, [fldExternalSerial] NVARCHAR(MAX), [fldIsProcessed] BIT, [fldTransactionActualWeight] DECIMAL(29,9), [fldTransactionSubOp] BIT, [NonTraceableNote] VARCHAR(MAX), [StockQty] DECIMAL(29,9), [StockConsumed] DECIMAL(29,9), [fldTransactionOrderID] INT, [fldKillNumber] BIGINT, [fldTemperature] DECIMAL(29,9), [ProcessorID] BIGINT, [ExternalBatchId] NVARCHAR(MAX), [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            ' SQLTIMEOUT sets how long the CREATE statement may run before the client gives up.
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub
    ''' <summary>
    ''' The delete path reuses the name #Source with only the key column. Because of this, a merge
    ''' and a delete cannot both hold the table at the same time on one connection.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Dim strSQL As String = "CREATE TABLE [#Source] ([fldTransactionID] BIGINT)"
        Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub
#End Region ' Merge Helpers
End Class
