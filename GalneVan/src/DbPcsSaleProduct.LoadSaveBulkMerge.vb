' Persists sale product records to SQL Server, either one at a time or in bulk. Single records use
' Save and Delete, where the m_blnIsNew and m_blnIsDirty flags choose between an insert command,
' an update command, a delete command or no call at all. Bulk calls follow a fixed order: create
' the session temp table #Source, fill it through SqlBulkCopy, run one merge or delete statement
' against it, then drop it. The SetParams and SetRow helpers fill command parameters and DataRow
' columns by position, so their indexes must match the commands and tables made by the Create*
' builders.
Imports System.Data.SqlClient

Partial Public Class DbPcsSaleProduct
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' Fills the update command by ordinal: the two key columns go in positions 0 and 1, and the
    ''' remaining fields follow in #Source column order. Nullable values without a value, and string
    ''' fields that are Nothing, are sent as DBNull.Value. Each is boxed to Object first so that
    ''' both branches of If share one type.
    ''' </summary>
    Protected Sub SetParamsUpdate(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSaleID
        scCommand.Parameters(1).Value = m_intfldSaleProductID
        scCommand.Parameters(2).Value = If(m_strfldSaleProductCode Is Nothing, DBNull.Value, CType(m_strfldSaleProductCode, Object))
        scCommand.Parameters(3).Value = m_decfldSaleProductWeight
        scCommand.Parameters(4).Value = m_decfldSaleProductPrice
        scCommand.Parameters(5).Value = m_intfldSaleProductQuantity
        scCommand.Parameters(6).Value = m_strfldSaleProductDescription
        scCommand.Parameters(7).Value = If(m_decfldSaleProductTax.HasValue, CType(m_decfldSaleProductTax.Value, Object), DBNull.Value)
        scCommand.Parameters(8).Value = If(m_decfldSaleProductPriceOrg.HasValue, CType(m_decfldSaleProductPriceOrg.Value, Object), DBNull.Value)
        scCommand.Parameters(9).Value = If(m_decfldSaleProductPricePerUnit.HasValue, CType(m_decfldSaleProductPricePerUnit.Value, Object), DBNull.Value)
        scCommand.Parameters(10).Value = If(m_blnfldSaleProductManualWeight.HasValue, CType(m_blnfldSaleProductManualWeight.Value, Object), DBNull.Value)
        scCommand.Parameters(11).Value = m_blnfldSaleProductManualPrice
        scCommand.Parameters(12).Value = If(m_blnfldSaleProductWeightBased.HasValue, CType(m_blnfldSaleProductWeightBased.Value, Object), DBNull.Value)
        scCommand.Parameters(13).Value = If(m_decfldSaleProductCostPrice.HasValue, CType(m_decfldSaleProductCostPrice.Value, Object), DBNull.Value)
        scCommand.Parameters(14).Value = If(m_intGiftCardID.HasValue, CType(m_intGiftCardID.Value, Object), DBNull.Value)
        scCommand.Parameters(15).Value = If(m_strScannedBarcode Is Nothing, DBNull.Value, CType(m_strScannedBarcode, Object))
        scCommand.Parameters(16).Value = If(m_blnIsWeightCalculated.HasValue, CType(m_blnIsWeightCalculated.Value, Object), DBNull.Value)
        scCommand.Parameters(17).Value = If(m_intParentSaleProductID.HasValue, CType(m_intParentSaleProductID.Value, Object), DBNull.Value)
        scCommand.Parameters(18).Value = If(m_gPosKitItemID.HasValue, CType(m_gPosKitItemID.Value, Object), DBNull.Value)
        scCommand.Parameters(19).Value = If(m_gPosKitID.HasValue, CType(m_gPosKitID.Value, Object), DBNull.Value)
        scCommand.Parameters(20).Value = If(m_strNotes Is Nothing, DBNull.Value, CType(m_strNotes, Object))
        scCommand.Parameters(21).Value = If(m_blnIsSpecial.HasValue, CType(m_blnIsSpecial.Value, Object), DBNull.Value)
        scCommand.Parameters(22).Value = If(m_decPriceBreakPricePerUnitIncTax.HasValue, CType(m_decPriceBreakPricePerUnitIncTax.Value, Object), DBNull.Value)
        scCommand.Parameters(23).Value = If(m_decPriceBreakTaxPerItem.HasValue, CType(m_decPriceBreakTaxPerItem.Value, Object), DBNull.Value)
        scCommand.Parameters(24).Value = If(m_blnTaxable.HasValue, CType(m_blnTaxable.Value, Object), DBNull.Value)
        scCommand.Parameters(25).Value = If(m_strProductPLU Is Nothing, DBNull.Value, CType(m_strProductPLU, Object))
        scCommand.Parameters(26).Value = If(m_blnPrinted.HasValue, CType(m_blnPrinted.Value, Object), DBNull.Value)
        scCommand.Parameters(27).Value = If(m_strGiftCardCode Is Nothing, DBNull.Value, CType(m_strGiftCardCode, Object))
        scCommand.Parameters(28).Value = If(m_blnIsPriceBreak.HasValue, CType(m_blnIsPriceBreak.Value, Object), DBNull.Value)
        scCommand.Parameters(29).Value = If(m_gPosProductOptionID.HasValue, CType(m_gPosProductOptionID.Value, Object), DBNull.Value)
        scCommand.Parameters(30).Value = If(m_blnIsSurchargeRow.HasValue, CType(m_blnIsSurchargeRow.Value, Object), DBNull.Value)
        scCommand.Parameters(31).Value = If(m_blnIsDiscountable.HasValue, CType(m_blnIsDiscountable.Value, Object), DBNull.Value)
    End Sub

    ''' <summary>
    ''' Only the composite key (sale ID, product ID) is needed to find the row to delete.
    ''' </summary>
    Protected Sub SetParamsDelete(ByVal scCommand As SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = m_lngfldSaleID
        scCommand.Parameters(1).Value = m_intfldSaleProductID
    End Sub

    ''' <summary>
    ''' Uses the same column order as SetParamsUpdate, with one extra column 32 that carries
    ''' m_blnIsDirty. The extra value lets the uploaded merge rows tell changed records apart from
    ''' unchanged ones. Column positions refer to the table from CreateBulkMergeTable.
    ''' </summary>
    Protected Sub SetRowMerge(ByVal drRow As DataRow)
        drRow(0) = m_lngfldSaleID
        drRow(1) = m_intfldSaleProductID
        drRow(2) = If(m_strfldSaleProductCode Is Nothing, DBNull.Value, CType(m_strfldSaleProductCode, Object))
        drRow(3) = m_decfldSaleProductWeight
        drRow(4) = m_decfldSaleProductPrice
        drRow(5) = m_intfldSaleProductQuantity
        drRow(6) = m_strfldSaleProductDescription
        drRow(7) = If(m_decfldSaleProductTax.HasValue, CType(m_decfldSaleProductTax.Value, Object), DBNull.Value)
        drRow(8) = If(m_decfldSaleProductPriceOrg.HasValue, CType(m_decfldSaleProductPriceOrg.Value, Object), DBNull.Value)
        drRow(9) = If(m_decfldSaleProductPricePerUnit.HasValue, CType(m_decfldSaleProductPricePerUnit.Value, Object), DBNull.Value)
        drRow(10) = If(m_blnfldSaleProductManualWeight.HasValue, CType(m_blnfldSaleProductManualWeight.Value, Object), DBNull.Value)
        drRow(11) = m_blnfldSaleProductManualPrice
        drRow(12) = If(m_blnfldSaleProductWeightBased.HasValue, CType(m_blnfldSaleProductWeightBased.Value, Object), DBNull.Value)
        drRow(13) = If(m_decfldSaleProductCostPrice.HasValue, CType(m_decfldSaleProductCostPrice.Value, Object), DBNull.Value)
        drRow(14) = If(m_intGiftCardID.HasValue, CType(m_intGiftCardID.Value, Object), DBNull.Value)
        drRow(15) = If(m_strScannedBarcode Is Nothing, DBNull.Value, CType(m_strScannedBarcode, Object))
        drRow(16) = If(m_blnIsWeightCalculated.HasValue, CType(m_blnIsWeightCalculated.Value, Object), DBNull.Value)
        drRow(17) = If(m_intParentSaleProductID.HasValue, CType(m_intParentSaleProductID.Value, Object), DBNull.Value)
        drRow(18) = If(m_gPosKitItemID.HasValue, CType(m_gPosKitItemID.Value, Object), DBNull.Value)
        drRow(19) = If(m_gPosKitID.HasValue, CType(m_gPosKitID.Value, Object), DBNull.Value)
        drRow(20) = If(m_strNotes Is Nothing, DBNull.Value, CType(m_strNotes, Object))
        drRow(21) = If(m_blnIsSpecial.HasValue, CType(m_blnIsSpecial.Value, Object), DBNull.Value)
        drRow(22) = If(m_decPriceBreakPricePerUnitIncTax.HasValue, CType(m_decPriceBreakPricePerUnitIncTax.Value, Object), DBNull.Value)
        drRow(23) = If(m_decPriceBreakTaxPerItem.HasValue, CType(m_decPriceBreakTaxPerItem.Value, Object), DBNull.Value)
        drRow(24) = If(m_blnTaxable.HasValue, CType(m_blnTaxable.Value, Object), DBNull.Value)
        drRow(25) = If(m_strProductPLU Is Nothing, DBNull.Value, CType(m_strProductPLU, Object))
        drRow(26) = If(m_blnPrinted.HasValue, CType(m_blnPrinted.Value, Object), DBNull.Value)
        drRow(27) = If(m_strGiftCardCode Is Nothing, DBNull.Value, CType(m_strGiftCardCode, Object))
        drRow(28) = If(m_blnIsPriceBreak.HasValue, CType(m_blnIsPriceBreak.Value, Object), DBNull.Value)
        drRow(29) = If(m_gPosProductOptionID.HasValue, CType(m_gPosProductOptionID.Value, Object), DBNull.Value)
        drRow(30) = If(m_blnIsSurchargeRow.HasValue, CType(m_blnIsSurchargeRow.Value, Object), DBNull.Value)
        drRow(31) = If(m_blnIsDiscountable.HasValue, CType(m_blnIsDiscountable.Value, Object), DBNull.Value)
        drRow(32) = m_blnIsDirty
    End Sub

    ''' <summary>
    ''' Writes only the two key columns, matching the two-column #Source made by
    ''' CreateDeleteSourceTempTable.
    ''' </summary>
    Protected Sub SetRowDelete(ByVal drRow As DataRow)
        drRow(0) = m_lngfldSaleID
        drRow(1) = m_intfldSaleProductID
    End Sub

    ''' <summary>
    ''' Counts every row, because no filter or parameters are passed. The scalar is cast straight to
    ''' Integer.
    ''' </summary>
    Public Shared Function GetCount(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        Using scSelect As SqlClient.SqlCommand = CreateCount(Nothing, Nothing, scConnection, stTransaction)
            Return CType(LoadFromScalar(scSelect), Integer)
        End Using
    End Function

    ''' <summary>
    ''' Loads every row with no filter conditions or parameters, and returns one object per row.
    ''' </summary>
    Public Shared Function LoadAll(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As List(Of DbPcsSaleProduct)
        Using scSelect As SqlClient.SqlCommand = CreateSelect(Nothing, Nothing, Nothing, scConnection, stTransaction)
            Return LoadFromCommandList(scSelect)
        End Using
    End Function

    ''' <summary>
    ''' Looks up one line by its composite key. CreateSelect gets both conditions and their typed
    ''' parameters, with BigInt for the sale ID and Int for the line ID. The result is whatever
    ''' LoadFromCommand returns for zero or one matching row.
    ''' </summary>
    Public Shared Function LoadByID(ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer, ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsSaleProduct
        Using scSelect As SqlClient.SqlCommand = CreateSelect(New String() {"[fldSaleID] = @fldSaleID", "[fldSaleProductID] = @fldSaleProductID"}, New SqlClient.SqlParameter() {CreateParam("@fldSaleID", SqlDbType.BigInt, lngfldSaleID), CreateParam("@fldSaleProductID", SqlDbType.Int, intfldSaleProductID)}, Nothing, scConnection, stTransaction)
            Return LoadFromCommand(scSelect)
        End Using
    End Function

    ''' <summary>
    ''' Chooses the operation from the flags. A new record is inserted, even if it is also dirty. An
    ''' existing dirty record is updated. A clean existing record causes no database call.
    ''' </summary>
    Public Sub Save(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
        If m_blnIsNew Then
            Using scInsert As SqlClient.SqlCommand = CreateInsert(scConnection, stTransaction)
                SetParamsInsert(scInsert)
                scInsert.ExecuteNonQuery()
                ' The flags are reset only after ExecuteNonQuery returns. If the command throws,
                ' the record stays new or dirty, so calling Save again retries the same operation.
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        ElseIf m_blnIsDirty Then
            Using scUpdate As SqlClient.SqlCommand = CreateUpdate(scConnection, stTransaction)
                SetParamsUpdate(scUpdate)
                scUpdate.ExecuteNonQuery()
                ' m_blnIsNew is already False on this branch; only the dirty flag changes state
                ' here.
                m_blnIsNew = False
                m_blnIsDirty = False
            End Using
        End If
    End Sub

    ''' <summary>
    ''' A record that was never inserted has no row, so the method returns without a call. After a
    ''' delete, the flags are left as they were.
    ''' </summary>
    Public Sub Delete(ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing)
        If m_blnIsNew Then Return
        Using scDelete As SqlClient.SqlCommand = CreateDelete(scConnection, stTransaction)
            SetParamsDelete(scDelete)
            scDelete.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Sends only pending changes. For example, a list of 5 records with 2 new and 1 dirty uploads
    ''' 3 rows. Insert and update are enabled and delete is disabled, so rows missing from the list
    ''' are left alone. An empty selection still creates, merges and drops #Source.
    ''' </summary>
    Public Shared Function Save(ByVal lstRecords As List(Of DbPcsSaleProduct), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsSaleProduct.Changes
        Dim lnkChanges As New LinkedList(Of DbPcsSaleProduct)
        For Each dbtRecord As DbPcsSaleProduct In lstRecords
            If dbtRecord.m_blnIsNew OrElse dbtRecord.m_blnIsDirty Then lnkChanges.AddLast(dbtRecord)
        Next
        Return BulkMerge(lnkChanges.ToArray, True, True, False, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Uploads every record, changed or not, and enables the delete branch of the merge as well.
    ''' The returned Changes can therefore include deletions alongside inserts and updates.
    ''' </summary>
    Public Shared Function Sync(ByVal lstRecords As List(Of DbPcsSaleProduct), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As DbPcsSaleProduct.Changes
        Return BulkMerge(lstRecords.ToArray, True, True, True, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Removes every listed record in one statement and returns the server's affected-row count.
    ''' New, unsaved records in the list are uploaded as keys too.
    ''' </summary>
    Public Shared Function Delete(ByVal lstRecords As List(Of DbPcsSaleProduct), ByVal scConnection As SqlClient.SqlConnection, Optional ByVal stTransaction As SqlClient.SqlTransaction = Nothing) As Integer
        Return BulkDelete(lstRecords.ToArray, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Runs the whole bulk merge sequence: create #Source, upload the records, build and execute
    ''' the merge, then count its output rows. The temp table is created before the Try block, so if
    ''' that creation fails, nothing needs dropping.
    ''' </summary>
    Protected Shared Function BulkMerge(ByVal atRecords As DbPcsSaleProduct(), ByVal blnInsert As Boolean, ByVal blnUpdate As Boolean, ByVal blnDelete As Boolean, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As DbPcsSaleProduct.Changes
        Dim chReturn As DbPcsSaleProduct.Changes
        Dim exException As Exception = Nothing

        CreateMergeSourceTempTable(scConnection, stTransaction)

        Try
            UploadMergeRecordsToTemp(atRecords, scConnection, stTransaction)
            Using scMerge As SqlClient.SqlCommand = CreateBulkMerge(blnInsert, blnUpdate, blnDelete, Nothing, scConnection, stTransaction)
                chReturn = ProcessMerge(atRecords, scMerge, scConnection, stTransaction)
            End Using
        Catch tex As Exception
            exException = tex

        Finally
            ' The temp table is dropped on success, or whenever there is no caller transaction. If
            ' the call fails inside a caller's transaction, the drop is skipped, so #Source stays
            ' on that connection. The pending exception is then the one that reaches the caller.
            If exException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exException IsNot Nothing Then Throw exException

        ' Each record in the array is marked saved only after the merge completed. For the shared
        ' Save, this covers just the filtered new or dirty records.
        For Each dbtRecord As DbPcsSaleProduct In atRecords
            dbtRecord.m_blnIsNew = False
            dbtRecord.m_blnIsDirty = False
        Next

        Return chReturn
    End Function

    ''' <summary>
    ''' Mirrors BulkMerge, but with a two-column key table and a plain delete command. The result is
    ''' the count from ExecuteNonQuery rather than per-row output.
    ''' </summary>
    Protected Shared Function BulkDelete(ByVal atRecords As DbPcsSaleProduct(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As Integer
        Dim intRecordsAffected As Integer
        Dim drRow As DataRow
        Dim exException As Exception = Nothing

        CreateDeleteSourceTempTable(scConnection, stTransaction)

        Try
            Using dtSource As DataTable = CreateBulkDeleteTable()
                ' Builds one key row per record, in array order. Duplicate keys are uploaded as
                ' they are.
                For Each dbtRecord As DbPcsSaleProduct In atRecords
                    drRow = dtSource.NewRow
                    dbtRecord.SetRowDelete(drRow)
                    dtSource.Rows.Add(drRow)
                Next
                ' The bulk copy runs on the caller's connection and transaction. This is required
                ' because #Source is a local temp table that only this session can see.
                Using blkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                    blkCopy.DestinationTableName = "#Source"
                    ' Columns are mapped by name, so the DataTable's column names must match the
                    ' #Source column names exactly.
                    For Each dcCol As DataColumn In dtSource.Columns
                        blkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcCol.ColumnName, dcCol.ColumnName))
                    Next
                    blkCopy.WriteToServer(dtSource)
                End Using
            End Using
            Using scDelete As SqlClient.SqlCommand = CreateBulkDelete(scConnection, stTransaction)
                intRecordsAffected = scDelete.ExecuteNonQuery
            End Using
        Catch tex As Exception
            exException = tex
        Finally
            ' Uses the same drop rule as BulkMerge: always drop on success, and on failure drop
            ' only when no caller transaction is in play.
            If exException Is Nothing OrElse stTransaction Is Nothing Then DropSourceTempTable(scConnection, stTransaction)
        End Try

        If exException IsNot Nothing Then Throw exException

        Return intRecordsAffected
    End Function

    ''' <summary>
    ''' Reads one row per affected target row. The first column holds the action name, compared
    ''' without regard to case. For example, output rows INSERT, UPDATE, INSERT give Changes(2, 1,
    ''' 0). Any other action value is ignored, and an empty result gives (0, 0, 0).
    ''' </summary>
    Protected Shared Function ProcessMerge(ByVal atRecords As DbPcsSaleProduct(), ByVal scMerge As SqlClient.SqlCommand, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As DbPcsSaleProduct.Changes
        Dim intInserted As Integer
        Dim intUpdated As Integer
        Dim intDeleted As Integer
        Using drReader As SqlClient.SqlDataReader = scMerge.ExecuteReader
            Try
                Do While drReader.Read
                    Select Case CType(drReader(0), String).ToLowerInvariant
                        Case "insert"
                            intInserted += 1
                        Case "update"
                            intUpdated += 1
                        Case "delete"
                            intDeleted += 1
                    End Select
                Loop
            Finally
                ' The reader is closed explicitly even if reading throws, so the connection is
                ' free again before the next command in the sequence runs.
                drReader.Close()
            End Try
        End Using
        Return New DbPcsSaleProduct.Changes(intInserted, intUpdated, intDeleted)
    End Function

    ''' <summary>
    ''' Copies every record into a DataTable from CreateBulkMergeTable through SetRowMerge, then
    ''' streams it into #Source. Columns are mapped by name, so a DataTable column without a
    ''' matching #Source name makes WriteToServer fail.
    ''' </summary>
    Protected Shared Sub UploadMergeRecordsToTemp(ByVal atRecords As DbPcsSaleProduct(), ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Dim drRow As DataRow
        Using dtSource As DataTable = CreateBulkMergeTable()
            For Each dbtRecord As DbPcsSaleProduct In atRecords
                drRow = dtSource.NewRow
                dbtRecord.SetRowMerge(drRow)
                dtSource.Rows.Add(drRow)
            Next
            ' The bulk copy shares the connection and transaction of the surrounding merge, so the
            ' upload and the merge see the same temp table and stay in the same unit of work.
            Using blkCopy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                blkCopy.DestinationTableName = "#Source"
                For Each dcCol As DataColumn In dtSource.Columns
                    blkCopy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcCol.ColumnName, dcCol.ColumnName))
                Next
                blkCopy.WriteToServer(dtSource)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Creates #Source with one column per record field, in the same order as SetRowMerge. It adds
    ''' two columns after the fields. __RecordIndex__ is an identity starting at 0 with step 1,
    ''' which the server fills, so no DataTable column feeds it. __MODIFIED__ is NOT NULL, so every
    ''' uploaded row must supply it. The name #Source is shared with the delete path, so only one
    ''' bulk operation can use a connection at a time.
    ''' </summary>
    Protected Shared Sub CreateMergeSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Dim strSQL As String
        strSQL = "CREATE TABLE [#Source] ([fldSaleID] BIGINT, [fldSaleProductID] INT, [fldSaleProductCode] VARCHAR(MAX), [fldSaleProductWeight] SMALLMONEY, [fldSaleProductPrice] MONEY, [fldSaleProductQuantity] INT, [fldSaleProductDescription] VARCHAR(MAX), [fldSaleProductTax] SMALLMONEY, [fldSaleProductPriceOrg] MONEY, [fldSaleProductPricePerUnit] MONEY, [fldSaleProductManualWeight] BIT, [fldSaleProductManualPrice] BIT, [fldSaleProductWeightBased] BIT, [fldSaleProductCostPrice] SMALLMONEY, [GiftCardID] INT, [ScannedBarcode] VARCHAR(MAX), [IsWeightCalculated] BIT, [ParentSaleProductID] INT, [PosKitItemID] UNIQUEIDENTIFIER, [PosKitID] UNIQUEIDENTIFIER, [Notes] NVARCHAR(MAX), [IsSpecial] BIT, [PriceBreakPricePerUnitIncTax] MONEY, [PriceBreakTaxPerItem] MONEY, [Taxable] BIT, [ProductPLU] VARCHAR(MAX), [Printed] BIT, [GiftCardCode] VARCHAR(MAX), [IsPriceBreak] BIT, [PosProductOptionID] UNIQUEIDENTIFIER, [IsSurchargeRow] BIT, [IsDiscountable] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            ' SQLTIMEOUT is applied to each temp table command. An open transaction or a long
            ' queue can otherwise stall even DDL.
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Creates a key-only #Source, holding the sale ID and line ID, for BulkDelete. The column
    ''' types match the BigInt and Int key parameters used in LoadByID.
    ''' </summary>
    Protected Shared Sub CreateDeleteSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Dim strSQL As String
        strSQL = "CREATE TABLE [#Source] ([fldSaleID] BIGINT, [fldSaleProductID] INT)"
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Drops whichever #Source the current bulk call created; both the merge and delete paths call
    ''' it under the same rule. If the table is missing, ExecuteNonQuery throws.
    ''' </summary>
    Protected Shared Sub DropSourceTempTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Dim strSQL As String
        strSQL = "DROP TABLE [#Source]"
        Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
            scCommand.CommandTimeout = SQLTIMEOUT
            scCommand.ExecuteNonQuery()
        End Using
    End Sub

End Class
