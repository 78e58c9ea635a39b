' Builds the SQL Server commands and staging tables that read, count, insert, update, delete and
' bulk-merge rows of the LogSalesProducts table, and turns reader rows into DbPcsLogSaleProduct
' instances. Callers get a command from one of the Create functions, set or supply its parameters,
' and pass select commands to LoadFromCommand, LoadFromCommandList or LoadFromScalar for
' execution. The bulk paths rely on a temporary table named [#Source] on the same connection. That
' table has the layout from CreateBulkMergeTable or CreateBulkDeleteTable, and CreateBulkMerge or
' CreateBulkDelete then apply it to the real table in one statement. The same 36 column names
' appear in the staging table, the SELECT, INSERT, UPDATE and MERGE texts and the Ordinals fields,
' so a schema change must be made in all of them.
Imports System.Data.SqlClient

Partial Public Class DbPcsLogSaleProduct
    Implements ComponentModel.INotifyPropertyChanged

#Region "Table Schema constants"

#End Region

#Region "Bulk merge function"

    ''' <summary>
    ''' Returns an empty in-memory table whose columns mirror the 36 table columns in SELECT order,
    ''' with CLR types matching the SqlDbType choices used by CreateInsert. It also has one extra
    ''' Boolean column named by BULK_MERGE_MODIFIED_FLAG_FIELD. CreateBulkMerge's UPDATE branch
    ''' reads that flag, so rows staged from this table decide individually whether a match
    ''' overwrites the target.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dt As New DataTable("LogSalesProducts")

        With dt.Columns
            .Add("LogSalesProductsID", GetType(Guid))
            .Add("LogSalesID", GetType(Guid))
            .Add("LogSalesProductsTimestamp", GetType(Date))
            .Add("LogSalesProductsStatus", GetType(Byte))
            .Add("fldSaleID", GetType(Int64))
            .Add("fldSaleProductID", GetType(Int32))
            .Add("fldSaleProductCode", GetType(String))
            .Add("fldSaleProductWeight", GetType(Decimal))
            .Add("fldSaleProductPrice", GetType(Decimal))
            .Add("fldSaleProductQuantity", GetType(Int32))
            .Add("fldSaleProductDescription", GetType(String))
            .Add("fldSaleProductTax", GetType(Decimal))
            .Add("fldSaleProductPriceOrg", GetType(Decimal))
            .Add("fldSaleProductPricePerUnit", GetType(Decimal))
            .Add("fldSaleProductManualWeight", GetType(Boolean))
            .Add("fldSaleProductManualPrice", GetType(Boolean))
            .Add("fldSaleProductWeightBased", GetType(Boolean))
            .Add("fldSaleProductCostPrice", GetType(Decimal))
            .Add("GiftCardID", GetType(Int32))
            .Add("ScannedBarcode", GetType(String))
            .Add("IsWeightCalculated", GetType(Boolean))
            .Add("ParentSaleProductID", GetType(Int32))
            .Add("PosKitItemID", GetType(Guid))
            .Add("PosKitID", GetType(Guid))
            .Add("Notes", GetType(String))
            .Add("IsSpecial", GetType(Boolean))
            .Add("PriceBreakPricePerUnitIncTax", GetType(Decimal))
            .Add("PriceBreakTaxPerItem", GetType(Decimal))
            .Add("Taxable", GetType(Boolean))
            .Add("ProductPLU", GetType(String))
            .Add("Printed", GetType(Boolean))
            .Add("GiftCardCode", GetType(String))
            .Add("IsPriceBreak", GetType(Boolean))
            .Add("PosProductOptionID", GetType(Guid))
            .Add("IsSurchargeRow", GetType(Boolean))
            .Add("IsDiscountable", GetType(Boolean))
            ' The flag column has no counterpart in the INSERT or UPDATE lists of the merge, so it
            ' only steers which matched rows are updated and is never written to LogSalesProducts.
            .Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        End With

        Return dt
    End Function

    ''' <summary>
    ''' Key-only staging table: CreateBulkDelete joins [#Source] on LogSalesProductsID alone, so no
    ''' other column is needed to pick the rows to remove.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dt As New DataTable("LogSalesProducts")

        With dt.Columns
            .Add("LogSalesProductsID", GetType(Guid))
        End With

        Return dt
    End Function

#End Region

#Region "Command primitives"

    ''' <summary>
    ''' Returns the first column of the first row, such as the COUNT(*) from CreateCount as an
    ''' Integer. ExecuteScalar gives Nothing when the query yields no rows and DBNull when that
    ''' value is NULL.
    ''' </summary>
    Protected Shared Function LoadFromScalar(ByVal scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar
    End Function

    ''' <summary>
    ''' Returns Nothing when the query yields no rows. Otherwise it builds one instance from the
    ''' first row and ignores any further rows, so callers wanting a single record should filter by
    ''' key or use a limit of 1.
    ''' </summary>
    Protected Shared Function LoadFromCommand(ByVal scCommand As SqlCommand) As DbPcsLogSaleProduct
        Dim infInstance As DbPcsLogSaleProduct = Nothing

        Using sdrReader As SqlDataReader = scCommand.ExecuteReader
            Try
                If sdrReader.Read Then
                    infInstance = New DbPcsLogSaleProduct(sdrReader)
                End If
            Finally
                ' The reader is closed before returning even if the constructor throws, which
                ' frees the connection for the next command run on it.
                sdrReader.Close()
            End Try
        End Using

        Return infInstance
    End Function

    ''' <summary>
    ''' Builds one instance per row in reader order, so the list keeps any ORDER BY from
    ''' CreateSelect. A query with no rows yields an empty list, never Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(ByVal scCommand As SqlCommand) As List(Of DbPcsLogSaleProduct)
        Dim lstList As New List(Of DbPcsLogSaleProduct)()

        Using sdrReader As SqlDataReader = scCommand.ExecuteReader
            Try
                Do While sdrReader.Read
                    lstList.Add(New DbPcsLogSaleProduct(sdrReader))
                Loop
            Finally
                sdrReader.Close()
            End Try
        End Using

        Return lstList
    End Function

    Protected Shared Function CreateParam(ByVal strName As String,
                                          ByVal sdtType As SqlDbType,
                                          ByVal objValue As Object) As SqlParameter
        ' Pairs an explicit SqlDbType with the value so SqlClient does not infer the type from the
        ' .NET value. This suits the where fragments passed to CreateCount and CreateSelect, which
        ' name parameters like @fldSaleID.
        Return New SqlParameter(strName, sdtType) With {.Value = objValue}
    End Function

    ''' <summary>
    ''' Each where entry is a raw SQL condition inserted verbatim, so values must reach the query
    ''' through aspParams rather than being concatenated into the strings. Nothing or an empty array
    ''' counts every row.
    ''' </summary>
    Protected Shared Function CreateCount(ByVal astrWhere() As String,
                                          ByVal aspParams() As SqlParameter,
                                          ByVal scConnection As SqlConnection,
                                          ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String

        strSql = "SELECT COUNT(*)" & vbCrLf &
                  "FROM [LogSalesProducts]"

        If Not astrWhere Is Nothing AndAlso
           astrWhere.Length > 0 Then
            ' Each condition is wrapped in its own parentheses before joining with AND. For
            ' example, {"[fldSaleID] = @id", "[Printed] = 0 OR [Taxable] = 1"} gives WHERE
            ' ([fldSaleID] = @id) AND ([Printed] = 0 OR [Taxable] = 1), so an OR inside one entry
            ' cannot loosen the others.
            strSql &= vbCrLf &
                       "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        CreateCount = New SqlCommand(strSql, scConnection, stTransaction)
        CreateCount.CommandTimeout = SQLTIMEOUT

        If Not aspParams Is Nothing AndAlso
           aspParams.Length > 0 Then
            ' A SqlParameter can sit in only one command's collection at a time, so the same
            ' parameter objects cannot be passed to a second command while the first still holds
            ' them.
            CreateCount.Parameters.AddRange(aspParams)
        End If
    End Function

    ''' <summary>
    ''' Convenience overload; the limit of -1 selects the unlimited branch of the full overload.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere() As String,
                                           ByVal aspParams() As SqlParameter,
                                           ByVal astrSort() As String,
                                           ByVal scConnection As SqlConnection,
                                           ByVal stTransaction As SqlTransaction) As SqlCommand
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Builds a SELECT of all 36 columns in the same order as CreateBulkMergeTable and the Ordinals
    ''' fields. Where entries are ANDed as in CreateCount, and sort entries are joined into one
    ''' ORDER BY.
    ''' </summary>
    Protected Shared Function CreateSelect(ByVal astrWhere() As String,
                                           ByVal aspParams() As SqlParameter,
                                           ByVal astrSort() As String,
                                           ByVal intLimit As Integer,
                                           ByVal scConnection As SqlConnection,
                                           ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String

        ' Any negative limit means no TOP clause. A limit of 0 still emits TOP (0), which returns
        ' no rows, and 50 gives "SELECT TOP (50) ".
        If intLimit < 0 Then
            strSql = "SELECT "
        Else
            strSql = "SELECT TOP (" & intLimit & ") "
        End If

        strSql &= "[LogSalesProductsID], [LogSalesID], [LogSalesProductsTimestamp], [LogSalesProductsStatus], [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak], [PosProductOptionID], [IsSurchargeRow], [IsDiscountable]" & vbCrLf &
                  "FROM [LogSalesProducts]"

        If Not astrWhere Is Nothing AndAlso
           astrWhere.Length > 0 Then
            strSql &= vbCrLf &
                       "WHERE (" & String.Join(")" & vbCrLf & "AND (", astrWhere) & ")"
        End If

        If Not astrSort Is Nothing AndAlso
           astrSort.Length > 0 Then
            ' Sort entries are raw SQL and joined with commas in the given order. For example,
            ' {"[fldSaleID] DESC", "[LogSalesProductsTimestamp]"} sorts by sale first and uses the
            ' timestamp only to break ties.
            strSql &= vbCrLf &
                       "ORDER BY " & String.Join(", ", astrSort)
        End If

        CreateSelect = New SqlCommand(strSql, scConnection, stTransaction)
        CreateSelect.CommandTimeout = SQLTIMEOUT

        If Not aspParams Is Nothing AndAlso
           aspParams.Length > 0 Then
            CreateSelect.Parameters.AddRange(aspParams)
        End If
    End Function

    ''' <summary>
    ''' Returns an INSERT with all 36 parameters declared but left without values. Callers set each
    ''' parameter's Value per row before executing, so one command can insert many rows inside the
    ''' given transaction. SqlClient binds by name, so the order of the Add calls does not have to
    ''' match the VALUES list.
    ''' </summary>
    Protected Shared Function CreateInsert(
                ByVal scConnection As SqlConnection,
                ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String

        strSql = "INSERT INTO [LogSalesProducts] ([LogSalesProductsID], [LogSalesID], [LogSalesProductsTimestamp], [LogSalesProductsStatus], [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak], [PosProductOptionID], [IsSurchargeRow], [IsDiscountable])" & vbCrLf &
                  "VALUES (@LogSalesProductsID, @LogSalesID, @LogSalesProductsTimestamp, @LogSalesProductsStatus, @fldSaleID, @fldSaleProductID, @fldSaleProductCode, @fldSaleProductWeight, @fldSaleProductPrice, @fldSaleProductQuantity, @fldSaleProductDescription, @fldSaleProductTax, @fldSaleProductPriceOrg, @fldSaleProductPricePerUnit, @fldSaleProductManualWeight, @fldSaleProductManualPrice, @fldSaleProductWeightBased, @fldSaleProductCostPrice, @GiftCardID, @ScannedBarcode, @IsWeightCalculated, @ParentSaleProductID, @PosKitItemID, @PosKitID, @Notes, @IsSpecial, @PriceBreakPricePerUnitIncTax, @PriceBreakTaxPerItem, @Taxable, @ProductPLU, @Printed, @GiftCardCode, @IsPriceBreak, @PosProductOptionID, @IsSurchargeRow, @IsDiscountable)"

        CreateInsert = New SqlCommand(strSql, scConnection, stTransaction)
        CreateInsert.CommandTimeout = SQLTIMEOUT
        CreateInsert.Parameters.Add("@LogSalesProductsID", SqlDbType.UniqueIdentifier)
        CreateInsert.Parameters.Add("@LogSalesID", SqlDbType.UniqueIdentifier)
        ' DateTime2 keeps the full precision of the timestamp assigned in FromSaleProduct.
        CreateInsert.Parameters.Add("@LogSalesProductsTimestamp", SqlDbType.DateTime2)
        CreateInsert.Parameters.Add("@LogSalesProductsStatus", SqlDbType.TinyInt)
        CreateInsert.Parameters.Add("@fldSaleID", SqlDbType.BigInt)
        CreateInsert.Parameters.Add("@fldSaleProductID", SqlDbType.Int)
        CreateInsert.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar)
        CreateInsert.Parameters.Add("@fldSaleProductWeight", SqlDbType.SmallMoney)
        CreateInsert.Parameters.Add("@fldSaleProductPrice", SqlDbType.Money)
        CreateInsert.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int)
        CreateInsert.Parameters.Add("@fldSaleProductDescription", SqlDbType.VarChar)
        CreateInsert.Parameters.Add("@fldSaleProductTax", SqlDbType.SmallMoney)
        CreateInsert.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money)
        CreateInsert.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money)
        CreateInsert.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit)
        CreateInsert.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit)
        CreateInsert.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit)
        CreateInsert.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.SmallMoney)
        CreateInsert.Parameters.Add("@GiftCardID", SqlDbType.Int)
        CreateInsert.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar)
        CreateInsert.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit)
        CreateInsert.Parameters.Add("@ParentSaleProductID", SqlDbType.Int)
        CreateInsert.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier)
        CreateInsert.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier)
        CreateInsert.Parameters.Add("@Notes", SqlDbType.NVarChar)
        CreateInsert.Parameters.Add("@IsSpecial", SqlDbType.Bit)
        CreateInsert.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money)
        CreateInsert.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money)
        CreateInsert.Parameters.Add("@Taxable", SqlDbType.Bit)
        CreateInsert.Parameters.Add("@ProductPLU", SqlDbType.VarChar)
        CreateInsert.Parameters.Add("@Printed", SqlDbType.Bit)
        CreateInsert.Parameters.Add("@GiftCardCode", SqlDbType.VarChar)
        CreateInsert.Parameters.Add("@IsPriceBreak", SqlDbType.Bit)
        CreateInsert.Parameters.Add("@PosProductOptionID", SqlDbType.UniqueIdentifier)
        CreateInsert.Parameters.Add("@IsSurchargeRow", SqlDbType.Bit)
        CreateInsert.Parameters.Add("@IsDiscountable", SqlDbType.Bit)
    End Function

    ''' <summary>
    ''' The key LogSalesProductsID appears only in the WHERE clause, so an update can change every
    ''' other column but never the key. If no row has that key, the command affects zero rows
    ''' without raising an error, and callers that need to detect this must check the count
    ''' ExecuteNonQuery returns.
    ''' </summary>
    Protected Shared Function CreateUpdate(
                ByVal scConnection As SqlConnection,
                ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String

        strSql = "UPDATE [LogSalesProducts]" & vbCrLf &
                  "SET [LogSalesID] = @LogSalesID, [LogSalesProductsTimestamp] = @LogSalesProductsTimestamp, [LogSalesProductsStatus] = @LogSalesProductsStatus, [fldSaleID] = @fldSaleID, [fldSaleProductID] = @fldSaleProductID, [fldSaleProductCode] = @fldSaleProductCode, [fldSaleProductWeight] = @fldSaleProductWeight, [fldSaleProductPrice] = @fldSaleProductPrice, [fldSaleProductQuantity] = @fldSaleProductQuantity, [fldSaleProductDescription] = @fldSaleProductDescription, [fldSaleProductTax] = @fldSaleProductTax, [fldSaleProductPriceOrg] = @fldSaleProductPriceOrg, [fldSaleProductPricePerUnit] = @fldSaleProductPricePerUnit, [fldSaleProductManualWeight] = @fldSaleProductManualWeight, [fldSaleProductManualPrice] = @fldSaleProductManualPrice, [fldSaleProductWeightBased] = @fldSaleProductWeightBased, [fldSaleProductCostPrice] = @fldSaleProductCostPrice, [GiftCardID] = @GiftCardID, [ScannedBarcode] = @ScannedBarcode, [IsWeightCalculated] = @IsWeightCalculated, [ParentSaleProductID] = @ParentSaleProductID, [PosKitItemID] = @PosKitItemID, [PosKitID] = @PosKitID, [Notes] = @Notes, [IsSpecial] = @IsSpecial, [PriceBreakPricePerUnitIncTax] = @PriceBreakPricePerUnitIncTax, [PriceBreakTaxPerItem] = @PriceBreakTaxPerItem, [Taxable] = @Taxable, [ProductPLU] = @ProductPLU, [Printed] = @Printed, [GiftCardCode] = @GiftCardCode, [IsPriceBreak] = @IsPriceBreak, [PosProductOptionID] = @PosProductOptionID, [IsSurchargeRow] = @IsSurchargeRow, [IsDiscountable] = @IsDiscountable" & vbCrLf &
                  "WHERE ([LogSalesProductsID] = @LogSalesProductsID)"

        CreateUpdate = New SqlCommand(strSql, scConnection, stTransaction)
        CreateUpdate.CommandTimeout = SQLTIMEOUT
        ' The key parameter is declared first here, but binding is by name, so its position among
        ' the Adds does not matter.
        CreateUpdate.Parameters.Add("@LogSalesProductsID", SqlDbType.UniqueIdentifier)
        CreateUpdate.Parameters.Add("@LogSalesID", SqlDbType.UniqueIdentifier)
        CreateUpdate.Parameters.Add("@LogSalesProductsTimestamp", SqlDbType.DateTime2)
        CreateUpdate.Parameters.Add("@LogSalesProductsStatus", SqlDbType.TinyInt)
        CreateUpdate.Parameters.Add("@fldSaleID", SqlDbType.BigInt)
        CreateUpdate.Parameters.Add("@fldSaleProductID", SqlDbType.Int)
        CreateUpdate.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar)
        CreateUpdate.Parameters.Add("@fldSaleProductWeight", SqlDbType.SmallMoney)
        CreateUpdate.Parameters.Add("@fldSaleProductPrice", SqlDbType.Money)
        CreateUpdate.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int)
        CreateUpdate.Parameters.Add("@fldSaleProductDescription", SqlDbType.VarChar)
        CreateUpdate.Parameters.Add("@fldSaleProductTax", SqlDbType.SmallMoney)
        CreateUpdate.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money)
        CreateUpdate.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money)
        CreateUpdate.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit)
        CreateUpdate.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit)
        CreateUpdate.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit)
        CreateUpdate.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.SmallMoney)
        CreateUpdate.Parameters.Add("@GiftCardID", SqlDbType.Int)
        CreateUpdate.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar)
        CreateUpdate.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit)
        CreateUpdate.Parameters.Add("@ParentSaleProductID", SqlDbType.Int)
        CreateUpdate.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier)
        CreateUpdate.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier)
        CreateUpdate.Parameters.Add("@Notes", SqlDbType.NVarChar)
        CreateUpdate.Parameters.Add("@IsSpecial", SqlDbType.Bit)
        CreateUpdate.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money)
        CreateUpdate.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money)
        CreateUpdate.Parameters.Add("@Taxable", SqlDbType.Bit)
        CreateUpdate.Parameters.Add("@ProductPLU", SqlDbType.VarChar)
        CreateUpdate.Parameters.Add("@Printed", SqlDbType.Bit)
        CreateUpdate.Parameters.Add("@GiftCardCode", SqlDbType.VarChar)
        CreateUpdate.Parameters.Add("@IsPriceBreak", SqlDbType.Bit)
        CreateUpdate.Parameters.Add("@PosProductOptionID", SqlDbType.UniqueIdentifier)
        CreateUpdate.Parameters.Add("@IsSurchargeRow", SqlDbType.Bit)
        CreateUpdate.Parameters.Add("@IsDiscountable", SqlDbType.Bit)
    End Function

    Protected Shared Function CreateDelete(
                ByVal scConnection As SqlConnection,
                ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String

        strSql = "DELETE FROM [LogSalesProducts]" & vbCrLf &
                  "WHERE [LogSalesProductsID] = @LogSalesProductsID"

        CreateDelete = New SqlCommand(strSql, scConnection, stTransaction)
        CreateDelete.CommandTimeout = SQLTIMEOUT
        CreateDelete.Parameters.Add("@LogSalesProductsID", SqlDbType.UniqueIdentifier)
    End Function

    ''' <summary>
    ''' Builds one batch that merges the staged [#Source] rows into LogSalesProducts and returns a
    ''' row per affected record. Each flag switches one MERGE branch on: insert for source rows with
    ''' no target match, delete for target rows with no source match, and update for matched rows.
    ''' The batch expects [#Source] to exist on this connection with the CreateBulkMergeTable
    ''' columns plus a [__RecordIndex__] column, which the OUTPUT clause reads.
    ''' </summary>
    Protected Shared Function CreateBulkMerge(ByVal blnInsert As Boolean,
                                              ByVal blnUpdate As Boolean,
                                              ByVal blnDelete As Boolean,
                                              ByVal astrPartitionFields() As String,
                                              ByVal scConnection As SqlConnection,
                                              ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String

        ' The table variable collects the MERGE output so the closing SELECT can return it as an
        ' ordinary result set with columns [__Action__] and [__RecordIndex__].
        strSql = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbCrLf &
                  "MERGE INTO [LogSalesProducts] AS d" & vbCrLf &
                  "USING [#Source] AS s" & vbCrLf &
                  "ON (((d.[LogSalesProductsID] IS NOT NULL AND s.[LogSalesProductsID] IS NOT NULL AND d.[LogSalesProductsID] = s.[LogSalesProductsID]) OR (d.[LogSalesProductsID] IS NULL AND s.[LogSalesProductsID] IS NULL)))" & vbCrLf

        If Not astrPartitionFields Is Nothing AndAlso
           astrPartitionFields.Length > 0 Then
            ' Partition fields are added to the match condition, so a source row pairs with a
            ' target row only when both the key and every listed field agree. For example, the
            ' field LogSalesID adds AND (d.[LogSalesID] = s.[LogSalesID]).
            strSql &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) ("d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField))).ToArray()) & ")" & vbCrLf
        End If

        If blnInsert Then
            strSql &= "WHEN NOT MATCHED BY TARGET" & vbCrLf
            strSql &= "    THEN INSERT ([LogSalesProductsID], [LogSalesID], [LogSalesProductsTimestamp], [LogSalesProductsStatus], [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak], [PosProductOptionID], [IsSurchargeRow], [IsDiscountable])" & vbCrLf
            strSql &= "    VALUES (s.[LogSalesProductsID], s.[LogSalesID], s.[LogSalesProductsTimestamp], s.[LogSalesProductsStatus], s.[fldSaleID], s.[fldSaleProductID], s.[fldSaleProductCode], s.[fldSaleProductWeight], s.[fldSaleProductPrice], s.[fldSaleProductQuantity], s.[fldSaleProductDescription], s.[fldSaleProductTax], s.[fldSaleProductPriceOrg], s.[fldSaleProductPricePerUnit], s.[fldSaleProductManualWeight], s.[fldSaleProductManualPrice], s.[fldSaleProductWeightBased], s.[fldSaleProductCostPrice], s.[GiftCardID], s.[ScannedBarcode], s.[IsWeightCalculated], s.[ParentSaleProductID], s.[PosKitItemID], s.[PosKitID], s.[Notes], s.[IsSpecial], s.[PriceBreakPricePerUnitIncTax], s.[PriceBreakTaxPerItem], s.[Taxable], s.[ProductPLU], s.[Printed], s.[GiftCardCode], s.[IsPriceBreak], s.[PosProductOptionID], s.[IsSurchargeRow], s.[IsDiscountable])" & vbCrLf
        End If

        If blnDelete Then
            If Not astrPartitionFields Is Nothing AndAlso
               astrPartitionFields.Length > 0 Then
                ' Each partition field here compares the target column to a parameter named @
                ' followed by the field name. The command declares no parameters, so the caller
                ' must add one per partition field before executing. Deletion is then limited to
                ' target rows in that partition, such as the one LogSalesID being resynchronised.
                strSql &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(Function(strField) ("d." & EscapeSqlName(strField) & " = @" & strField)).ToArray()) & ")" & vbCrLf
            Else
                ' With no partition fields, every row of LogSalesProducts that is missing from
                ' [#Source] is deleted, so the staged rows must then represent the whole table.
                strSql &= "WHEN NOT MATCHED BY SOURCE" & vbCrLf
            End If
            strSql &= "    THEN DELETE" & vbCrLf
        End If

        If blnUpdate Then
            ' Only source rows whose modified flag is 1 overwrite their match. Matched rows staged
            ' with 0 are left unchanged and produce no output row.
            strSql &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbCrLf
            strSql &= "    THEN UPDATE SET d.[LogSalesID] = s.[LogSalesID], d.[LogSalesProductsTimestamp] = s.[LogSalesProductsTimestamp], d.[LogSalesProductsStatus] = s.[LogSalesProductsStatus], d.[fldSaleID] = s.[fldSaleID], d.[fldSaleProductID] = s.[fldSaleProductID], d.[fldSaleProductCode] = s.[fldSaleProductCode], d.[fldSaleProductWeight] = s.[fldSaleProductWeight], d.[fldSaleProductPrice] = s.[fldSaleProductPrice], d.[fldSaleProductQuantity] = s.[fldSaleProductQuantity], d.[fldSaleProductDescription] = s.[fldSaleProductDescription], d.[fldSaleProductTax] = s.[fldSaleProductTax], d.[fldSaleProductPriceOrg] = s.[fldSaleProductPriceOrg], d.[fldSaleProductPricePerUnit] = s.[fldSaleProductPricePerUnit], d.[fldSaleProductManualWeight] = s.[fldSaleProductManualWeight], d.[fldSaleProductManualPrice] = s.[fldSaleProductManualPrice], d.[fldSaleProductWeightBased] = s.[fldSaleProductWeightBased], d.[fldSaleProductCostPrice] = s.[fldSaleProductCostPrice], d.[GiftCardID] = s.[GiftCardID], d.[ScannedBarcode] = s.[ScannedBarcode], d.[IsWeightCalculated] = s.[IsWeightCalculated], d.[ParentSaleProductID] = s.[ParentSaleProductID], d.[PosKitItemID] = s.[PosKitItemID], d.[PosKitID] = s.[PosKitID], d.[Notes] = s.[Notes], d.[IsSpecial] = s.[IsSpecial], d.[PriceBreakPricePerUnitIncTax] = s.[PriceBreakPricePerUnitIncTax], d.[PriceBreakTaxPerItem] = s.[PriceBreakTaxPerItem], d.[Taxable] = s.[Taxable], d.[ProductPLU] = s.[ProductPLU], d.[Printed] = s.[Printed], d.[GiftCardCode] = s.[GiftCardCode], d.[IsPriceBreak] = s.[IsPriceBreak], d.[PosProductOptionID] = s.[PosProductOptionID], d.[IsSurchargeRow] = s.[IsSurchargeRow], d.[IsDiscountable] = s.[IsDiscountable]" & vbCrLf
        End If

        ' $action yields INSERT, UPDATE or DELETE for each affected row. For example, staged rows
        ' 0 (new), 1 (flag 1) and 2 (flag 0), plus one unstaged target row with delete on, give
        ' (INSERT,0), (UPDATE,1) and (DELETE,NULL). Deleted rows have no source row, so their
        ' index is NULL.
        strSql &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbCrLf
        strSql &= "SELECT * FROM @Output"

        CreateBulkMerge = New SqlCommand(strSql, scConnection, stTransaction)
        CreateBulkMerge.CommandTimeout = SQLTIMEOUT
    End Function

    ''' <summary>
    ''' Removes every target row whose key matches a key staged in [#Source], and leaves all other
    ''' rows alone. As in the merge, a NULL staged key matches target rows whose key is NULL.
    ''' </summary>
    Protected Shared Function CreateBulkDelete(ByVal scConnection As SqlConnection,
                                               ByVal stTransaction As SqlTransaction) As SqlCommand
        Dim strSql As String

        strSql = "DELETE d" & vbCrLf &
                  "FROM [LogSalesProducts] d" & vbCrLf &
                  "INNER JOIN [#Source] s ON (((d.[LogSalesProductsID] IS NOT NULL AND s.[LogSalesProductsID] IS NOT NULL AND d.[LogSalesProductsID] = s.[LogSalesProductsID]) OR (d.[LogSalesProductsID] IS NULL AND s.[LogSalesProductsID] IS NULL)))"

        CreateBulkDelete = New SqlCommand(strSql, scConnection, stTransaction)
        CreateBulkDelete.CommandTimeout = SQLTIMEOUT
    End Function

    ''' <summary>
    ''' Brackets a column name and doubles any closing bracket inside it, so "a]b" becomes "[a]]b]"
    ''' and cannot end the identifier early. Only the d. and s. column references go through it; the
    ''' @ parameter names in CreateBulkMerge use the raw field name.
    ''' </summary>
    Protected Shared Function EscapeSqlName(ByVal strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

#End Region

    ''' <summary>
    ''' Snapshots a sale product as a new log entry. The timestamp is the local time of the call and
    ''' the status is the one given. Every public instance property of DbPcsSaleProduct whose name
    ''' also exists on DbPcsLogSaleProduct is copied by reflection. Source properties with no
    ''' same-named destination are skipped.
    ''' </summary>
    Public Shared Function FromSaleProduct(ByVal spSource As DbPcsSaleProduct, ByVal lesStatus As LogEntryStatus) As DbPcsLogSaleProduct
        Dim ipLogSaleProduct As New DbPcsLogSaleProduct()
        ' These two values are assigned before the copy loop, so a public property of the same
        ' name on DbPcsSaleProduct would overwrite them.
        ipLogSaleProduct.LogSalesProductsTimestamp = DateTime.Now
        ipLogSaleProduct.LogSalesProductsStatus = lesStatus

        For Each piSource As Reflection.PropertyInfo In GetType(DbPcsSaleProduct).GetProperties(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
            Dim piDest As Reflection.PropertyInfo = GetType(DbPcsLogSaleProduct).GetProperty(piSource.Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public)
            If piDest IsNot Nothing Then
                ' SetValue throws if the destination property has no setter or its type cannot
                ' accept the source value. Renaming or retyping a property on either class
                ' therefore changes what this copy does or makes it fail.
                piDest.SetValue(ipLogSaleProduct, piSource.GetValue(spSource))
            End If
        Next piSource

        Return ipLogSaleProduct
    End Function

    Partial Public NotInheritable Class Ordinals

#Region "Field ordinals"

        ''' <summary>
        ''' One integer per column of the CreateSelect list, named after that column. A column added
        ''' to the select therefore needs a matching field here.
        ''' </summary>
        Public FieldLogSalesProductsID As Integer
        Public FieldLogSalesID As Integer
        Public FieldLogSalesProductsTimestamp As Integer
        Public FieldLogSalesProductsStatus As Integer
        Public FieldfldSaleID As Integer
        Public FieldfldSaleProductID As Integer
        Public FieldfldSaleProductCode As Integer
        Public FieldfldSaleProductWeight As Integer
        Public FieldfldSaleProductPrice As Integer
        Public FieldfldSaleProductQuantity As Integer
        Public FieldfldSaleProductDescription As Integer
        Public FieldfldSaleProductTax As Integer
        Public FieldfldSaleProductPriceOrg As Integer
        Public FieldfldSaleProductPricePerUnit As Integer
        Public FieldfldSaleProductManualWeight As Integer
        Public FieldfldSaleProductManualPrice As Integer
        Public FieldfldSaleProductWeightBased As Integer
        Public FieldfldSaleProductCostPrice As Integer
        Public FieldGiftCardID As Integer
        Public FieldScannedBarcode As Integer
        Public FieldIsWeightCalculated As Integer
        Public FieldParentSaleProductID As Integer
        Public FieldPosKitItemID As Integer
        Public FieldPosKitID As Integer
        Public FieldNotes As Integer
        Public FieldIsSpecial As Integer
        Public FieldPriceBreakPricePerUnitIncTax As Integer
        Public FieldPriceBreakTaxPerItem As Integer
        Public FieldTaxable As Integer
        Public FieldProductPLU As Integer
        Public FieldPrinted As Integer
        Public FieldGiftCardCode As Integer
        Public FieldIsPriceBreak As Integer
        Public FieldPosProductOptionID As Integer
        Public FieldIsSurchargeRow As Integer
        Public FieldIsDiscountable As Integer

#End Region

    End Class
End Class
