' Bulk-loads and reads rows of this record type through a session-scoped temporary table named
' #Source, all within the caller's connection and transaction. A caller first creates #Source with
' either the full merge layout or the key-only delete layout, then fills it, and finally drops it.
' Only one #Source can exist on a connection at a time, so it must be dropped before the other
' layout is created. The load helpers build one record per reader row.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices

Partial Public Class DbPcsLogSaleProduct : Implements INotifyPropertyChanged

    ''' <summary>
    ''' Requires #Source to already exist on the same connection and transaction, in the layout from
    ''' CreateMergeSourceTempTableAsync. Each record fills one DataRow through SetRowMerge, in array
    ''' order. An empty array sends zero rows.
    ''' </summary>
    Protected Shared Async Function UploadMergeRecordsToTempAsync(ByVal atRecords As DbPcsLogSaleProduct(), ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Using dtToMerge As DataTable = CreateBulkMergeTable()
            For Each objRecord As DbPcsLogSaleProduct In atRecords
                Dim dr As DataRow = dtToMerge.NewRow
                objRecord.SetRowMerge(dr)
                dtToMerge.Rows.Add(dr)
            Next

            ' The transaction must be passed because #Source was created inside it, and a bulk
            ' copy on a connection with an open transaction has to be enlisted in that
            ' transaction.
            Using sbCpy As New SqlBulkCopy(scConnection, SqlBulkCopyOptions.Default, stTransaction)
                sbCpy.DestinationTableName = "#Source"

                ' Columns are mapped by name, so the DataTable's column order need not match
                ' #Source. Because __MODIFIED__ is NOT NULL, the load fails unless the source rows
                ' supply it.
                For Each dcColumn As DataColumn In dtToMerge.Columns
                    sbCpy.ColumnMappings.Add(New SqlBulkCopyColumnMapping(dcColumn.ColumnName, dcColumn.ColumnName))
                Next

                Await sbCpy.WriteToServerAsync(dtToMerge)
            End Using
        End Using
    End Function
    Protected Shared Async Function CreateMergeSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Using scCommand As New SqlCommand(Nothing, scConnection, stTransaction)
            ' __RecordIndex__ is an identity starting at 0, so it numbers rows in insert order:
            ' the first uploaded row gets 0, the second gets 1.
            scCommand.CommandText = "CREATE TABLE [#Source] ([LogSalesProductsID] UNIQUEIDENTIFIER, [LogSalesID] UNIQUEIDENTIFIER, [LogSalesProductsTimestamp] DATETIME2(7), [LogSalesProductsStatus] TINYINT, [fldSaleID] BIGINT, [fldSaleProductID] INT, [fldSaleProductCode] VARCHAR(MAX), [fldSaleProductWeight] SMALLMONEY, [fldSaleProductPrice] MONEY, [fldSaleProductQuantity] INT, [fldSaleProductDescription] VARCHAR(MAX), [fldSaleProductTax] SMALLMONEY, [fldSaleProductPriceOrg] MONEY, [fldSaleProductPricePerUnit] MONEY, [fldSaleProductManualWeight] BIT, [fldSaleProductManualPrice] BIT, [fldSaleProductWeightBased] BIT, [fldSaleProductCostPrice] SMALLMONEY, [GiftCardID] INT, [ScannedBarcode] VARCHAR(MAX), [IsWeightCalculated] BIT, [ParentSaleProductID] INT, [PosKitItemID] UNIQUEIDENTIFIER, [PosKitID] UNIQUEIDENTIFIER, [Notes] NVARCHAR(MAX), [IsSpecial] BIT, [PriceBreakPricePerUnitIncTax] MONEY, [PriceBreakTaxPerItem] MONEY, [Taxable] BIT, [ProductPLU] VARCHAR(MAX), [Printed] BIT, [GiftCardCode] VARCHAR(MAX), [IsPriceBreak] BIT, [PosProductOptionID] UNIQUEIDENTIFIER, [IsSurchargeRow] BIT, [IsDiscountable] BIT, [__RecordIndex__] BIGINT IDENTITY(0, 1), [__MODIFIED__] BIT NOT NULL)"
            scCommand.CommandTimeout = SQLTIMEOUT

            Await scCommand.ExecuteNonQueryAsync
        End Using
    End Function
    Protected Shared Async Function CreateDeleteSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Using scCommand As New SqlCommand(Nothing, scConnection, stTransaction)
            ' This layout uses the same temp-table name but holds only the key column, so a
            ' merge-layout #Source must be dropped first or this CREATE fails.
            scCommand.CommandText = "CREATE TABLE [#Source] ([LogSalesProductsID] UNIQUEIDENTIFIER)"
            scCommand.CommandTimeout = SQLTIMEOUT

            Await scCommand.ExecuteNonQueryAsync
        End Using
    End Function
    Protected Shared Async Function DropSourceTempTableAsync(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As Task
        Using scCommand As New SqlCommand(Nothing, scConnection, stTransaction)
            ' Without this drop, #Source stays until the connection closes, and the next create on
            ' that connection fails.
            scCommand.CommandText = "DROP TABLE [#Source]"
            scCommand.CommandTimeout = SQLTIMEOUT

            Await scCommand.ExecuteNonQueryAsync
        End Using
    End Function

    Protected Shared Async Function LoadFromScalarAsync(ByVal scCommand As SqlCommand) As Task(Of Object)
        ' Returns the first column of the first row, Nothing when there are no rows, or DBNull
        ' when that value is SQL NULL.
        Return Await scCommand.ExecuteScalarAsync()
    End Function
    Protected Shared Async Function LoadFromCommandAsync(ByVal scCommand As SqlCommand) As Task(Of DbPcsLogSaleProduct)
        Dim dbRecord As DbPcsLogSaleProduct = Nothing

        Using srReader As SqlDataReader = Await scCommand.ExecuteReaderAsync()
            Try
                ' Only the first row is read and any further rows are ignored. If there are no
                ' rows, the result is Nothing.
                If Await srReader.ReadAsync Then
                    dbRecord = New DbPcsLogSaleProduct(srReader)
                End If
            Finally
                srReader.Close()
            End Try
        End Using

        Return dbRecord
    End Function
    Protected Shared Async Function LoadFromCommandListAsync(ByVal scCommand As SqlCommand) As Task(Of List(Of DbPcsLogSaleProduct))
        Dim oData As New List(Of DbPcsLogSaleProduct)

        Using srReader As SqlDataReader = Await scCommand.ExecuteReaderAsync
            Try
                ' Builds one record per row, in reader order. An empty result gives an empty list,
                ' not Nothing.
                While Await srReader.ReadAsync
                    oData.Add(New DbPcsLogSaleProduct(srReader))
                End While
            Finally
                srReader.Close()
            End Try
        End Using

        Return oData
    End Function

End Class
