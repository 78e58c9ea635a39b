' Stages sale product rows in a session-scoped #Source temp table and reads sale products back
' from commands, all asynchronously. A caller first creates #Source in merge or delete form, then
' bulk-uploads records into it, and finally drops it. Every step takes the same connection and
' transaction because a # table lives only in the session that created it. Both create methods use
' the name #Source, so it must be dropped before the other form is created on the same connection.
Imports GalneVan.PcsTables

Partial Public Class DbPcsSaleProduct
#Region "Async"
    ''' <summary>
    ''' Fills a DataTable shaped by CreateBulkMergeTable with one row per record via SetRowMerge,
    ''' then bulk copies it into #Source, which must already exist in merge form; an empty array
    ''' still runs the copy with zero rows.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(atRecords() As DbPcsSaleProduct, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
        Using dt = CreateBulkMergeTable()
            For Each oRec In atRecords
                Dim oRow = dt.NewRow()
                oRec.SetRowMerge(oRow)
                dt.Rows.Add(oRow)
            Next

            ' Passing the transaction enlists the copy in the caller's transaction, so a rollback
            ' also undoes the upload.
            Using bulk = New SqlClient.SqlBulkCopy(scConnection, SqlClient.SqlBulkCopyOptions.Default, stTransaction)
                bulk.DestinationTableName = "#Source"
                ' Columns are mapped by name, so each DataTable column must match a #Source
                ' column; any #Source column left unmapped receives its default or, for the
                ' identity column, a server-assigned value.
                For Each oColumn As DataColumn In dt.Columns
                    bulk.ColumnMappings.Add(New System.Data.SqlClient.SqlBulkCopyColumnMapping(oColumn.ColumnName, oColumn.ColumnName))
                Next

                Await bulk.WriteToServerAsync(dt)
            End Using
        End Using
    End Function


    Protected Shared Async Function CreateMergeSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
        ' __RecordIndex__ numbers rows in insert order starting at 0, so three uploaded rows get
        ' 0, 1 and 2; __MODIFIED__ is NOT NULL, so every inserted row needs a value for it.
        Using cmd As New System.Data.SqlClient.SqlCommand("CREATE TABLE [#Source] ([fldSaleID] BIGINT, [fldSaleProductID] INT, [fldSaleProductCode] VARCHAR(MAX), [fldSaleProductWeight] SMALLMONEY, [fldSaleProductPrice] MONEY, [fldSaleProductQuantity] INT, [fldSaleProductDescription] VARCHAR(MAX), [fldSaleProductTax] SMALLMONEY, [fldSaleProductPriceOrg] MONEY, [fldSaleProductPricePerUnit] MONEY, [fldSaleProductManualWeight] BIT, [fldSaleProductManualPrice] BIT, [fldSaleProductWeightBased] BIT, [fldSaleProductCostPrice] SMALLMONEY, [GiftCardID] INT, [ScannedBarcode] VARCHAR(MAX), [IsWeightCalculated] BIT, [ParentSaleProductID] INT, [PosKitItemID] UNIQUEIDENTIFIER, [PosKitID] UNIQUEIDENTIFIER, [Notes] NVARCHAR(MAX), [IsSpecial] BIT, [PriceBreakPricePerUnitIncTax] MONEY, [PriceBreakTaxPerItem] MONEY, [Taxable] BIT, [ProductPLU] VARCHAR(MAX), [Printed] BIT, [GiftCardCode] VARCHAR(MAX), [IsPriceBreak] BIT, [PosProductOptionID] UNIQUEIDENTIFIER, [IsSurchargeRow] BIT, [IsDiscountable] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)",
            scConnection, stTransaction)

            cmd.CommandTimeout = SQLTIMEOUT
            Await cmd.ExecuteNonQueryAsync()
        End Using
    End Function


    Protected Shared Async Function CreateDeleteSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
        ' The delete form holds only the sale and product key pair that identifies each row.
        Using cmd As New System.Data.SqlClient.SqlCommand("CREATE TABLE [#Source] ([fldSaleID] BIGINT, [fldSaleProductID] INT)",
            scConnection, stTransaction)

            cmd.CommandTimeout = SQLTIMEOUT
            Await cmd.ExecuteNonQueryAsync()
        End Using
    End Function

    ''' <summary>
    ''' Fails with a SQL error if #Source does not exist in this session.
    ''' </summary>
    Protected Shared Async Function DropSourceTempTableAsync(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As Task
        Using cmd As New System.Data.SqlClient.SqlCommand("DROP TABLE [#Source]",
            scConnection, stTransaction)

            cmd.CommandTimeout = SQLTIMEOUT
            Await cmd.ExecuteNonQueryAsync()
        End Using
    End Function

    Protected Shared Async Function LoadFromScalarAsync(scCommand As SqlClient.SqlCommand) As Task(Of Object)
        Return Await scCommand.ExecuteScalarAsync()
    End Function

    ''' <summary>
    ''' Reads at most the first row and ignores any others; an empty result returns Nothing.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandAsync(scCommand As SqlClient.SqlCommand) As Task(Of DbPcsSaleProduct)
        Dim oRecord As DbPcsSaleProduct = Nothing
        Using drReader = Await scCommand.ExecuteReaderAsync()
            Try
                If Await drReader.ReadAsync() Then
                    oRecord = New DbPcsSaleProduct(drReader)
                End If
            Finally
                drReader.Close()
            End Try
        End Using
        Return oRecord
    End Function

    ''' <summary>
    ''' Builds one record per row in result order; an empty result yields an empty list rather than
    ''' Nothing.
    ''' </summary>
    Protected Shared Async Function LoadFromCommandListAsync(scCommand As SqlClient.SqlCommand) As Task(Of List(Of DbPcsSaleProduct))
        Dim atRecords As New List(Of DbPcsSaleProduct)
        Using drReader = Await scCommand.ExecuteReaderAsync()
            Try
                While Await drReader.ReadAsync()
                    atRecords.Add(New DbPcsSaleProduct(drReader))
                End While
            Finally
                drReader.Close()
            End Try
        End Using
        Return atRecords
    End Function
#End Region
End Class
