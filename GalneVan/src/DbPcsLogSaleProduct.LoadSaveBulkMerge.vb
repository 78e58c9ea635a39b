' Writes log-sale-product records to SQL Server, either one at a time through parameterised
' commands or in bulk by copying rows into the temporary table #Source and running a merge or
' delete command against it. The per-record Save and Delete use the m_blnIsNew and m_blnIsDirty
' flags to choose insert, update or nothing. The list-level Save, Sync and Delete pass arrays to
' BulkMerge or BulkDelete, which create #Source, upload, execute and then drop it. #Source is a
' session-local temporary table, so every step of a bulk call must run on the same connection, and
' the same transaction if one is given.
Partial Public Class DbPcsLogSaleProduct

#Region " Methods "

    ''' <summary>
    ''' Parameters are filled by position, so this order must match the parameter order of the
    ''' command built by CreateUpdate. Fields wrapped in If(x, DBNull.Value) send a database NULL
    ''' when they are Nothing. For example, a record with no notes sets parameter 24 to
    ''' DBNull.Value.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = Me.m_gLogSalesProductsID
        scCommand.Parameters(1).Value = Me.m_gLogSalesID
        scCommand.Parameters(2).Value = Me.m_dLogSalesProductsTimestamp
        scCommand.Parameters(3).Value = Me.m_bytLogSalesProductsStatus
        scCommand.Parameters(4).Value = Me.m_lngfldSaleID
        scCommand.Parameters(5).Value = Me.m_intfldSaleProductID
        scCommand.Parameters(6).Value = If(Me.m_strfldSaleProductCode, DBNull.Value)
        scCommand.Parameters(7).Value = Me.m_decfldSaleProductWeight
        scCommand.Parameters(8).Value = Me.m_decfldSaleProductPrice
        scCommand.Parameters(9).Value = Me.m_intfldSaleProductQuantity
        scCommand.Parameters(10).Value = Me.m_strfldSaleProductDescription
        scCommand.Parameters(11).Value = If(Me.m_decfldSaleProductTax, DBNull.Value)
        scCommand.Parameters(12).Value = If(Me.m_decfldSaleProductPriceOrg, DBNull.Value)
        scCommand.Parameters(13).Value = If(Me.m_decfldSaleProductPricePerUnit, DBNull.Value)
        scCommand.Parameters(14).Value = If(Me.m_blnfldSaleProductManualWeight, DBNull.Value)
        scCommand.Parameters(15).Value = Me.m_blnfldSaleProductManualPrice
        scCommand.Parameters(16).Value = If(Me.m_blnfldSaleProductWeightBased, DBNull.Value)
        scCommand.Parameters(17).Value = If(Me.m_decfldSaleProductCostPrice, DBNull.Value)
        scCommand.Parameters(18).Value = If(Me.m_intGiftCardID, DBNull.Value)
        scCommand.Parameters(19).Value = If(Me.m_strScannedBarcode, DBNull.Value)
        scCommand.Parameters(20).Value = If(Me.m_blnIsWeightCalculated, DBNull.Value)
        scCommand.Parameters(21).Value = If(Me.m_intParentSaleProductID, DBNull.Value)
        scCommand.Parameters(22).Value = If(Me.m_gPosKitItemID, DBNull.Value)
        scCommand.Parameters(23).Value = If(Me.m_gPosKitID, DBNull.Value)
        scCommand.Parameters(24).Value = If(Me.m_strNotes, DBNull.Value)
        scCommand.Parameters(25).Value = If(Me.m_blnIsSpecial, DBNull.Value)
        scCommand.Parameters(26).Value = If(Me.m_decPriceBreakPricePerUnitIncTax, DBNull.Value)
        scCommand.Parameters(27).Value = If(Me.m_decPriceBreakTaxPerItem, DBNull.Value)
        scCommand.Parameters(28).Value = If(Me.m_blnTaxable, DBNull.Value)
        scCommand.Parameters(29).Value = If(Me.m_strProductPLU, DBNull.Value)
        scCommand.Parameters(30).Value = If(Me.m_blnPrinted, DBNull.Value)
        scCommand.Parameters(31).Value = If(Me.m_strGiftCardCode, DBNull.Value)
        scCommand.Parameters(32).Value = If(Me.m_blnIsPriceBreak, DBNull.Value)
        scCommand.Parameters(33).Value = If(Me.m_gPosProductOptionID, DBNull.Value)
        scCommand.Parameters(34).Value = If(Me.m_blnIsSurchargeRow, DBNull.Value)
        scCommand.Parameters(35).Value = If(Me.m_blnIsDiscountable, DBNull.Value)
    End Sub

    ''' <summary>
    ''' Only the key is needed, because the delete command identifies the row by LogSalesProductsID
    ''' alone.
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = Me.m_gLogSalesProductsID
    End Sub

    ''' <summary>
    ''' Fills a row of the bulk-merge DataTable with the same 36 values, in the same order, that
    ''' SetParamsUpdate sends. Index 36 also carries the dirty flag. Index order must match the
    ''' DataTable from CreateBulkMergeTable, whose column names are then mapped by name onto
    ''' #Source.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = Me.m_gLogSalesProductsID
        drRow(1) = Me.m_gLogSalesID
        drRow(2) = Me.m_dLogSalesProductsTimestamp
        drRow(3) = Me.m_bytLogSalesProductsStatus
        drRow(4) = Me.m_lngfldSaleID
        drRow(5) = Me.m_intfldSaleProductID
        drRow(6) = If(Me.m_strfldSaleProductCode, DBNull.Value)
        drRow(7) = Me.m_decfldSaleProductWeight
        drRow(8) = Me.m_decfldSaleProductPrice
        drRow(9) = Me.m_intfldSaleProductQuantity
        drRow(10) = Me.m_strfldSaleProductDescription
        drRow(11) = If(Me.m_decfldSaleProductTax, DBNull.Value)
        drRow(12) = If(Me.m_decfldSaleProductPriceOrg, DBNull.Value)
        drRow(13) = If(Me.m_decfldSaleProductPricePerUnit, DBNull.Value)
        drRow(14) = If(Me.m_blnfldSaleProductManualWeight, DBNull.Value)
        drRow(15) = Me.m_blnfldSaleProductManualPrice
        drRow(16) = If(Me.m_blnfldSaleProductWeightBased, DBNull.Value)
        drRow(17) = If(Me.m_decfldSaleProductCostPrice, DBNull.Value)
        drRow(18) = If(Me.m_intGiftCardID, DBNull.Value)
        drRow(19) = If(Me.m_strScannedBarcode, DBNull.Value)
        drRow(20) = If(Me.m_blnIsWeightCalculated, DBNull.Value)
        drRow(21) = If(Me.m_intParentSaleProductID, DBNull.Value)
        drRow(22) = If(Me.m_gPosKitItemID, DBNull.Value)
        drRow(23) = If(Me.m_gPosKitID, DBNull.Value)
        drRow(24) = If(Me.m_strNotes, DBNull.Value)
        drRow(25) = If(Me.m_blnIsSpecial, DBNull.Value)
        drRow(26) = If(Me.m_decPriceBreakPricePerUnitIncTax, DBNull.Value)
        drRow(27) = If(Me.m_decPriceBreakTaxPerItem, DBNull.Value)
        drRow(28) = If(Me.m_blnTaxable, DBNull.Value)
        drRow(29) = If(Me.m_strProductPLU, DBNull.Value)
        drRow(30) = If(Me.m_blnPrinted, DBNull.Value)
        drRow(31) = If(Me.m_strGiftCardCode, DBNull.Value)
        drRow(32) = If(Me.m_blnIsPriceBreak, DBNull.Value)
        drRow(33) = If(Me.m_gPosProductOptionID, DBNull.Value)
        drRow(34) = If(Me.m_blnIsSurchargeRow, DBNull.Value)
        drRow(35) = If(Me.m_blnIsDiscountable, DBNull.Value)
        drRow(36) = Me.m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Writes only the key, matching the single column of the #Source table that
    ''' CreateDeleteSourceTempTable creates.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = Me.m_gLogSalesProductsID
    End Sub

    ''' <summary>
    ''' Passing Nothing for both filter arguments counts every row. LoadFromScalar turns the single
    ''' scalar result into the returned Integer.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        Using scCommand As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromScalar(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' With no where clauses, parameters or third argument, the select returns every row, and each
    ''' one becomes a list entry.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsLogSaleProduct)
        Using scCommand As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' Filters on the primary key through a UniqueIdentifier parameter, so at most one row matches.
    ''' LoadFromCommand turns that result into a single record.
    ''' </summary>
    Public Shared Function LoadByID(ByVal gLogSalesProductsID As Guid, ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsLogSaleProduct
        Using scCommand As SqlClient.SqlCommand = CreateSelect(
            New String() {"[LogSalesProductsID] = @LogSalesProductsID"},
            New SqlClient.SqlParameter() {CreateParam("@LogSalesProductsID", SqlDbType.UniqueIdentifier, gLogSalesProductsID)},
            Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scCommand)
        End Using
    End Function

    ''' <summary>
    ''' A new record is inserted and the method returns at once, so the update branch never runs in
    ''' the same call. A record that is neither new nor dirty causes no database call. The flags are
    ''' cleared only after ExecuteNonQuery returns, so a failed write leaves them set and a later
    ''' Save retries it.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
        If Me.m_blnIsNew Then
            Using scChange As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scChange)
                scChange.ExecuteNonQuery()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
            Return
        End If
        If Me.m_blnIsDirty Then
            Using scChange As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scChange)
                scChange.ExecuteNonQuery()
                Me.m_blnIsNew = False
                Me.m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A record still marked new is skipped, since it has no row in the table yet. The flags are
    ''' left unchanged after the delete, so a later Save on this object takes the update path if it
    ''' is dirty.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
        If Not Me.m_blnIsNew Then
            Using scChange As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
                SetParamsDelete(scChange)
                scChange.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Only new or dirty records are sent to the merge, with insert and update enabled and delete
    ''' disabled. With nothing changed, BulkMerge still runs with an empty array: it creates, fills
    ''' and drops #Source and returns zero counts.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsLogSaleProduct), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
        Dim lstChanged As New LinkedList(Of DbPcsLogSaleProduct)
        For Each rec As DbPcsLogSaleProduct In lstRecords
            If rec.m_blnIsNew OrElse rec.m_blnIsDirty Then
                lstChanged.AddLast(rec)
            End If
        Next
        Return BulkMerge(lstChanged.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Unlike Save, every record is passed, whatever its flags, and the merge's delete branch is
    ''' enabled (blnDelete = True). This makes it the only caller in this class that turns that
    ''' branch on.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsLogSaleProduct), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Changes
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Every record in the list is sent, new ones included. The result is the number of rows the
    ''' delete command reports as affected.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsLogSaleProduct), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' #Source is created before the Try. If creation fails, the error propagates directly and no
    ''' drop is attempted.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords() As DbPcsLogSaleProduct, ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Changes
        Dim chReturnValue As Changes = Nothing
        Dim ex As Exception = Nothing

        CreateMergeSourceTempTable(scConnection, stTransaction)
        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            Using scMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                chReturnValue = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch ex2 As Exception
            ' The exception is held so the Finally block can choose whether to drop #Source before
            ' it is rethrown.
            ex = ex2
        Finally
            ' The drop runs on success, or after a failure when no transaction is in use. With a
            ' transaction and a failure it is skipped. #Source may then remain on the connection,
            ' and the next CREATE TABLE [#Source] on that connection would fail while it exists.
            If ex Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If ex IsNot Nothing Then
            Throw ex
        End If

        ' Flags are reset only after the whole merge succeeded, and only on the records passed in.
        ' With Save, unchanged records never reach this loop.
        For Each t As DbPcsLogSaleProduct In atRecords
            t.m_blnIsNew = False
            t.m_blnIsDirty = False
        Next
        Return chReturnValue
    End Function

    Protected Shared Function BulkDelete(ByVal atRecords() As DbPcsLogSaleProduct, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Integer
        Dim intReturnValue As Integer
        Dim ex As Exception = Nothing

        ' Follows the same create, upload, execute and drop sequence as BulkMerge, but #Source
        ' holds only key values.
        CreateDeleteSourceTempTable(scConnection, stTransaction)
        Try
            Using dtRecords As DataTable = CreateBulkDeleteTable()
                Dim drRow As DataRow
                For Each t As DbPcsLogSaleProduct In atRecords
                    drRow = dtRecords.NewRow
                    t.SetRowDelete(drRow)
                    dtRecords.Rows.Add(drRow)
                Next

                ' Columns are mapped by name rather than by position, so DataTable column names
                ' must equal the #Source column names.
                Using bcCopier As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                    bcCopier.DestinationTableName = "#Source"
                    For Each col As DataColumn In dtRecords.Columns
                        bcCopier.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(col.ColumnName, col.ColumnName))
                    Next
                    bcCopier.WriteToServer(dtRecords)
                End Using
            End Using

            ' ExecuteNonQuery returns the number of affected rows, and that number becomes the
            ' method's result.
            Using scMerge As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intReturnValue = scMerge.ExecuteNonQuery
            End Using
        Catch ex2 As Exception
            ex = ex2
        Finally
            ' Uses the same rule as BulkMerge: the temporary table is dropped unless a transaction
            ' is active and the delete failed.
            If ex Is Nothing OrElse stTransaction Is Nothing Then
                DropSourceTempTable(scConnection, stTransaction)
            End If
        End Try
        If ex IsNot Nothing Then
            Throw ex
        End If

        Return intReturnValue
    End Function

    ''' <summary>
    ''' Tallies one change per row returned by the merge command, based on its first column. The
    ''' comparison ignores case, and any other value is ignored. For example, rows "INSERT",
    ''' "update" and "INSERT" give Changes(2, 1, 0).
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords() As DbPcsLogSaleProduct, ByVal scMerge As SqlClient.SqlCommand, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Changes
        Dim intInserts As Integer
        Dim intUpdates As Integer
        Dim intDeletes As Integer
        Using drChanges As SqlClient.SqlDataReader = scMerge.ExecuteReader
            Try
                While drChanges.Read
                    Select Case CStr(drChanges(0)).ToLowerInvariant
                        Case "insert"
                            intInserts += 1
                        Case "update"
                            intUpdates += 1
                        Case "delete"
                            intDeletes += 1
                    End Select
                End While
            Finally
                drChanges.Close()
            End Try
        End Using
        Return New Changes(intInserts, intUpdates, intDeletes)
    End Function

    ''' <summary>
    ''' Builds one DataTable row per record with SetRowMerge, then sends all of them to #Source in a
    ''' single SqlBulkCopy on the caller's connection and transaction. With the Default options,
    ''' [__RecordIndex__] is generated by the server from 0, incrementing by 1 for each row
    ''' inserted.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords() As DbPcsLogSaleProduct, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Using dtRecords As DataTable = CreateBulkMergeTable()
            Dim drRow As DataRow
            For Each t As DbPcsLogSaleProduct In atRecords
                drRow = dtRecords.NewRow
                t.SetRowMerge(drRow)
                dtRecords.Rows.Add(drRow)
            Next

            Using bcCopier As New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                bcCopier.DestinationTableName = "#Source"
                For Each col As DataColumn In dtRecords.Columns
                    bcCopier.ColumnMappings.Add(New SqlClient.SqlBulkCopyColumnMapping(col.ColumnName, col.ColumnName))
                Next
                bcCopier.WriteToServer(dtRecords)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Columns 0 to 35 match the entity's fields in the same order that SetRowMerge and
    ''' SetParamsUpdate use. [__RecordIndex__] is an identity column that is never supplied from the
    ''' client. [__MODIFIED__] is NOT NULL, so every uploaded row must carry a value for it, or the
    ''' bulk copy fails.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Const strSQL As String = "CREATE TABLE [#Source] ([LogSalesProductsID] UNIQUEIDENTIFIER, [LogSalesID] UNIQUEIDENTIFIER, [LogSalesProductsTimestamp] DATETIME2(7), [LogSalesProductsStatus] TINYINT, [fldSaleID] BIGINT, [fldSaleProductID] INT, [fldSaleProductCode] VARCHAR(MAX), [fldSaleProductWeight] SMALLMONEY, [fldSaleProductPrice] MONEY, [fldSaleProductQuantity] INT, [fldSaleProductDescription] VARCHAR(MAX), [fldSaleProductTax] SMALLMONEY, [fldSaleProductPriceOrg] MONEY, [fldSaleProductPricePerUnit] MONEY, [fldSaleProductManualWeight] BIT, [fldSaleProductManualPrice] BIT, [fldSaleProductWeightBased] BIT, [fldSaleProductCostPrice] SMALLMONEY, [GiftCardID] INT, [ScannedBarcode] VARCHAR(MAX), [IsWeightCalculated] BIT, [ParentSaleProductID] INT, [PosKitItemID] UNIQUEIDENTIFIER, [PosKitID] UNIQUEIDENTIFIER, [Notes] NVARCHAR(MAX), [IsSpecial] BIT, [PriceBreakPricePerUnitIncTax] MONEY, [PriceBreakTaxPerItem] MONEY, [Taxable] BIT, [ProductPLU] VARCHAR(MAX), [Printed] BIT, [GiftCardCode] VARCHAR(MAX), [IsPriceBreak] BIT, [PosProductOptionID] UNIQUEIDENTIFIER, [IsSurchargeRow] BIT, [IsDiscountable] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTimeout
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same name as the merge table, so DropSourceTempTable serves both paths, and only
    ''' one of them can have #Source open on a connection at a time.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Const strSQL As String = "CREATE TABLE [#Source] ([LogSalesProductsID] UNIQUEIDENTIFIER)"
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTimeout
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Fails if #Source does not exist on this connection, so it must only run after one of the
    ''' create methods has succeeded.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Const strSQL As String = "DROP TABLE [#Source]"
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTimeout
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

#End Region

End Class
