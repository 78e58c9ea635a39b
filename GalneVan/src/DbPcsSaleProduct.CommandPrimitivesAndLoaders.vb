' Builds the SQL Server commands, parameter sets and DataTable shapes used to read and write rows
' of the SalesProducts table, whose rows are identified by the pair fldSaleID and
' fldSaleProductID. Each builder returns an unexecuted SqlCommand bound to the caller's connection
' and transaction. The single-row insert, update and delete commands carry typed parameters
' without values, which the caller fills, and the select and count builders take WHERE fragments
' plus matching parameters. The loader helpers run a command and turn each reader row into a
' DbPcsSaleProduct through its reader constructor. Bulk merge and delete read from a #Source
' temporary table that the caller stages first, and two shared subs change line numbering and
' parent links on a connection of their own.
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.SqlClient
Imports System.Reflection

Partial Public Class DbPcsSaleProduct
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' The column names and CLR types mirror the column list used by the insert, update and merge
    ''' SQL, so a row filled here can be copied straight into #Source for CreateBulkMerge. The final
    ''' column holds the per-row modified flag that the merge's WHEN MATCHED clause tests, so only
    ''' rows flagged true are updated.
    ''' </summary>
    Protected Shared Function CreateBulkMergeTable() As DataTable
        Dim dtTable As New DataTable("SalesProducts")
        With dtTable.Columns
            .Add("fldSaleID", GetType(Long))
            .Add("fldSaleProductID", GetType(Integer))
            .Add("fldSaleProductCode", GetType(String))
            .Add("fldSaleProductWeight", GetType(Decimal))
            .Add("fldSaleProductPrice", GetType(Decimal))
            .Add("fldSaleProductQuantity", GetType(Integer))
            .Add("fldSaleProductDescription", GetType(String))
            .Add("fldSaleProductTax", GetType(Decimal))
            .Add("fldSaleProductPriceOrg", GetType(Decimal))
            .Add("fldSaleProductPricePerUnit", GetType(Decimal))
            .Add("fldSaleProductManualWeight", GetType(Boolean))
            .Add("fldSaleProductManualPrice", GetType(Boolean))
            .Add("fldSaleProductWeightBased", GetType(Boolean))
            .Add("fldSaleProductCostPrice", GetType(Decimal))
            .Add("GiftCardID", GetType(Integer))
            .Add("ScannedBarcode", GetType(String))
            .Add("IsWeightCalculated", GetType(Boolean))
            .Add("ParentSaleProductID", GetType(Integer))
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
            ' Without this column the WHEN MATCHED test in CreateBulkMerge would have nothing to
            ' read from #Source, and the merge command would fail when executed.
            .Add(BULK_MERGE_MODIFIED_FLAG_FIELD, GetType(Boolean))
        End With
        Return dtTable
    End Function

    ''' <summary>
    ''' Holds only the two key columns, because CreateBulkDelete joins #Source to SalesProducts on
    ''' those keys alone.
    ''' </summary>
    Protected Shared Function CreateBulkDeleteTable() As DataTable
        Dim dtTable As New DataTable("SalesProducts")
        With dtTable.Columns
            .Add("fldSaleID", GetType(Long))
            .Add("fldSaleProductID", GetType(Integer))
        End With
        Return dtTable
    End Function

    ''' <summary>
    ''' Returns whatever ExecuteScalar yields: the first column of the first row, or Nothing when
    ''' the query returns no rows. For a command from CreateCount this is the COUNT(*) value.
    ''' </summary>
    Protected Shared Function LoadFromScalar(scCommand As SqlCommand) As Object
        Return scCommand.ExecuteScalar()
    End Function

    ''' <summary>
    ''' Reads at most one row, and any further rows the command returns are ignored. When the result
    ''' set is empty, Nothing is returned instead of an empty object, so callers must check for
    ''' Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommand(scCommand As SqlCommand) As DbPcsSaleProduct
        Dim docThis As DbPcsSaleProduct = Nothing
        Using drdData As SqlDataReader = scCommand.ExecuteReader()
            Try
                If (drdData.Read()) Then
                    docThis = New DbPcsSaleProduct(drdData)
                End If
            Finally
                ' Runs even if the constructor throws on a bad row, so the reader is released
                ' before the exception leaves the method and the connection can run its next
                ' command.
                drdData.Close()
            End Try
        End Using
        Return docThis
    End Function

    ''' <summary>
    ''' Builds one DbPcsSaleProduct per row in the order the reader returns them. An empty result
    ''' gives an empty list, never Nothing.
    ''' </summary>
    Protected Shared Function LoadFromCommandList(scCommand As SqlCommand) As List(Of DbPcsSaleProduct)
        Dim lstResults As New List(Of DbPcsSaleProduct)
        Using drdData As SqlDataReader = scCommand.ExecuteReader()
            Try
                While drdData.Read
                    Dim docThis As New DbPcsSaleProduct(drdData)
                    lstResults.Add(docThis)
                End While
            Finally
                drdData.Close()
            End Try
        End Using
        Return lstResults
    End Function

    ''' <summary>
    ''' Sets Value exactly as passed. In ADO.NET a parameter whose Value is Nothing is not sent to
    ''' the server at all, so pass DBNull.Value when SQL NULL is wanted.
    ''' </summary>
    Protected Shared Function CreateParam(strName As String, sdtType As SqlDbType, objValue As Object) As SqlParameter
        Return New SqlParameter(strName, sdtType) With {
            .Value = objValue
        }
    End Function

    Protected Shared Function CreateCount(astrWhere() As String, aspParams() As SqlParameter,
                        scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand

        Dim strSQL As String = "SELECT COUNT(*)" & vbNewLine &
            "FROM [SalesProducts]"
        ' For example, {"[fldSaleID] = @id", "[Printed] = 0"} becomes WHERE ([fldSaleID] = @id),
        ' then AND ([Printed] = 0) on the next line. The brackets keep an OR inside one fragment
        ' from joining onto its neighbours.
        If (Not astrWhere Is Nothing AndAlso astrWhere.Length > 0) Then strSQL &= vbNewLine &
            "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        Dim cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        ' AddRange attaches the passed SqlParameter objects themselves, and an ADO.NET parameter
        ' already attached to one command cannot be added to another, so build a new array for
        ' each command.
        If (Not aspParams Is Nothing AndAlso aspParams.Length > 0) Then cmdSelect.Parameters.AddRange(aspParams)
        Return cmdSelect
    End Function

    Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlParameter,
                        astrSort() As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand

        ' A limit of -1 selects the branch with no TOP clause, so every matching row is returned.
        Return CreateSelect(astrWhere, aspParams, astrSort, -1, scConnection, stTransaction)
    End Function

    ''' <summary>
    ''' Any negative intLimit omits TOP, while zero or more emits TOP (n). For example, 0 gives TOP
    ''' (0) and returns no rows, and 5 gives TOP (5). The column order here matches the fields of
    ''' Ordinals.
    ''' </summary>
    Protected Shared Function CreateSelect(astrWhere() As String, aspParams() As SqlParameter,
                        astrSort() As String, intLimit As Integer,
                        scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand

        Dim strSQL As String
        If (intLimit < 0) Then
            strSQL = "SELECT "
        Else
            strSQL = "SELECT TOP (" & intLimit & ") "
        End If
        strSQL &= "[fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak], [PosProductOptionID], [IsSurchargeRow], [IsDiscountable]" & vbNewLine &
            "FROM [SalesProducts]"
        If (Not astrWhere Is Nothing AndAlso astrWhere.Length > 0) Then strSQL &= vbNewLine &
            "WHERE (" & String.Join(")" & vbNewLine & "AND (", astrWhere) & ")"
        ' Sort entries are raw SQL terms joined with commas, such as {"[fldSaleProductID] DESC"}.
        ' Without them SQL Server returns rows in no guaranteed order.
        If (Not astrSort Is Nothing AndAlso astrSort.Length > 0) Then strSQL &= vbNewLine &
            "ORDER BY " & String.Join(", ", astrSort)
        Dim cmdSelect As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        If (Not aspParams Is Nothing AndAlso aspParams.Length > 0) Then cmdSelect.Parameters.AddRange(aspParams)
        Return cmdSelect

    End Function

    ''' <summary>
    ''' Every column, including both key columns, is written from a parameter. The parameters are
    ''' created without values, so the caller sets all 32 before executing, and the command can be
    ''' run again with new values.
    ''' </summary>
    Protected Shared Function CreateInsert(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "INSERT INTO [SalesProducts] ([fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak], [PosProductOptionID], [IsSurchargeRow], [IsDiscountable])" & vbNewLine &
            "VALUES (@fldSaleID, @fldSaleProductID, @fldSaleProductCode, @fldSaleProductWeight, @fldSaleProductPrice, @fldSaleProductQuantity, @fldSaleProductDescription, @fldSaleProductTax, @fldSaleProductPriceOrg, @fldSaleProductPricePerUnit, @fldSaleProductManualWeight, @fldSaleProductManualPrice, @fldSaleProductWeightBased, @fldSaleProductCostPrice, @GiftCardID, @ScannedBarcode, @IsWeightCalculated, @ParentSaleProductID, @PosKitItemID, @PosKitID, @Notes, @IsSpecial, @PriceBreakPricePerUnitIncTax, @PriceBreakTaxPerItem, @Taxable, @ProductPLU, @Printed, @GiftCardCode, @IsPriceBreak, @PosProductOptionID, @IsSurchargeRow, @IsDiscountable)"
        Dim cmdInsert As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        With cmdInsert.Parameters
            .Add("@fldSaleID", SqlDbType.BigInt)
            .Add("@fldSaleProductID", SqlDbType.Int)
            .Add("@fldSaleProductCode", SqlDbType.VarChar)
            ' SmallMoney accepts only about -214,748.3648 to 214,748.3647 with four decimal
            ' places, so weight, tax and cost-price values outside that range fail when the
            ' command executes, unlike the Money columns.
            .Add("@fldSaleProductWeight", SqlDbType.SmallMoney)
            .Add("@fldSaleProductPrice", SqlDbType.Money)
            .Add("@fldSaleProductQuantity", SqlDbType.Int)
            .Add("@fldSaleProductDescription", SqlDbType.VarChar)
            .Add("@fldSaleProductTax", SqlDbType.SmallMoney)
            .Add("@fldSaleProductPriceOrg", SqlDbType.Money)
            .Add("@fldSaleProductPricePerUnit", SqlDbType.Money)
            .Add("@fldSaleProductManualWeight", SqlDbType.Bit)
            .Add("@fldSaleProductManualPrice", SqlDbType.Bit)
            .Add("@fldSaleProductWeightBased", SqlDbType.Bit)
            .Add("@fldSaleProductCostPrice", SqlDbType.SmallMoney)
            .Add("@GiftCardID", SqlDbType.Int)
            .Add("@ScannedBarcode", SqlDbType.VarChar)
            .Add("@IsWeightCalculated", SqlDbType.Bit)
            .Add("@ParentSaleProductID", SqlDbType.Int)
            .Add("@PosKitItemID", SqlDbType.UniqueIdentifier)
            .Add("@PosKitID", SqlDbType.UniqueIdentifier)
            ' Notes is the only Unicode (NVarChar) parameter. The other text parameters are
            ' VarChar, so characters outside the database code page may not round-trip.
            .Add("@Notes", SqlDbType.NVarChar)
            .Add("@IsSpecial", SqlDbType.Bit)
            .Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money)
            .Add("@PriceBreakTaxPerItem", SqlDbType.Money)
            .Add("@Taxable", SqlDbType.Bit)
            .Add("@ProductPLU", SqlDbType.VarChar)
            .Add("@Printed", SqlDbType.Bit)
            .Add("@GiftCardCode", SqlDbType.VarChar)
            .Add("@IsPriceBreak", SqlDbType.Bit)
            .Add("@PosProductOptionID", SqlDbType.UniqueIdentifier)
            .Add("@IsSurchargeRow", SqlDbType.Bit)
            .Add("@IsDiscountable", SqlDbType.Bit)
        End With
        Return cmdInsert
    End Function

    ''' <summary>
    ''' The SET list excludes fldSaleID and fldSaleProductID, which only locate the row in the WHERE
    ''' clause. To change a line's key, use SetProductLineIndex. If no row has the given keys, the
    ''' command changes nothing and raises no error.
    ''' </summary>
    Protected Shared Function CreateUpdate(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "UPDATE [SalesProducts]" & vbNewLine &
            "SET [fldSaleProductCode] = @fldSaleProductCode, [fldSaleProductWeight] = @fldSaleProductWeight, [fldSaleProductPrice] = @fldSaleProductPrice, [fldSaleProductQuantity] = @fldSaleProductQuantity, [fldSaleProductDescription] = @fldSaleProductDescription, [fldSaleProductTax] = @fldSaleProductTax, [fldSaleProductPriceOrg] = @fldSaleProductPriceOrg, [fldSaleProductPricePerUnit] = @fldSaleProductPricePerUnit, [fldSaleProductManualWeight] = @fldSaleProductManualWeight, [fldSaleProductManualPrice] = @fldSaleProductManualPrice, [fldSaleProductWeightBased] = @fldSaleProductWeightBased, [fldSaleProductCostPrice] = @fldSaleProductCostPrice, [GiftCardID] = @GiftCardID, [ScannedBarcode] = @ScannedBarcode, [IsWeightCalculated] = @IsWeightCalculated, [ParentSaleProductID] = @ParentSaleProductID, [PosKitItemID] = @PosKitItemID, [PosKitID] = @PosKitID, [Notes] = @Notes, [IsSpecial] = @IsSpecial, [PriceBreakPricePerUnitIncTax] = @PriceBreakPricePerUnitIncTax, [PriceBreakTaxPerItem] = @PriceBreakTaxPerItem, [Taxable] = @Taxable, [ProductPLU] = @ProductPLU, [Printed] = @Printed, [GiftCardCode] = @GiftCardCode, [IsPriceBreak] = @IsPriceBreak, [PosProductOptionID] = @PosProductOptionID, [IsSurchargeRow] = @IsSurchargeRow, [IsDiscountable] = @IsDiscountable" & vbNewLine &
            "WHERE ([fldSaleID] = @fldSaleID) And ([fldSaleProductID] = @fldSaleProductID)"
        Dim cmdUpdate As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        With cmdUpdate.Parameters
            ' The key parameters must be filled along with the 30 value parameters, or the WHERE
            ' clause has nothing to match.
            .Add("@fldSaleID", SqlDbType.BigInt)
            .Add("@fldSaleProductID", SqlDbType.Int)
            .Add("@fldSaleProductCode", SqlDbType.VarChar)
            .Add("@fldSaleProductWeight", SqlDbType.SmallMoney)
            .Add("@fldSaleProductPrice", SqlDbType.Money)
            .Add("@fldSaleProductQuantity", SqlDbType.Int)
            .Add("@fldSaleProductDescription", SqlDbType.VarChar)
            .Add("@fldSaleProductTax", SqlDbType.SmallMoney)
            .Add("@fldSaleProductPriceOrg", SqlDbType.Money)
            .Add("@fldSaleProductPricePerUnit", SqlDbType.Money)
            .Add("@fldSaleProductManualWeight", SqlDbType.Bit)
            .Add("@fldSaleProductManualPrice", SqlDbType.Bit)
            .Add("@fldSaleProductWeightBased", SqlDbType.Bit)
            .Add("@fldSaleProductCostPrice", SqlDbType.SmallMoney)
            .Add("@GiftCardID", SqlDbType.Int)
            .Add("@ScannedBarcode", SqlDbType.VarChar)
            .Add("@IsWeightCalculated", SqlDbType.Bit)
            .Add("@ParentSaleProductID", SqlDbType.Int)
            .Add("@PosKitItemID", SqlDbType.UniqueIdentifier)
            .Add("@PosKitID", SqlDbType.UniqueIdentifier)
            .Add("@Notes", SqlDbType.NVarChar)
            .Add("@IsSpecial", SqlDbType.Bit)
            .Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money)
            .Add("@PriceBreakTaxPerItem", SqlDbType.Money)
            .Add("@Taxable", SqlDbType.Bit)
            .Add("@ProductPLU", SqlDbType.VarChar)
            .Add("@Printed", SqlDbType.Bit)
            .Add("@GiftCardCode", SqlDbType.VarChar)
            .Add("@IsPriceBreak", SqlDbType.Bit)
            .Add("@PosProductOptionID", SqlDbType.UniqueIdentifier)
            .Add("@IsSurchargeRow", SqlDbType.Bit)
            .Add("@IsDiscountable", SqlDbType.Bit)
        End With
        Return cmdUpdate
    End Function

    ''' <summary>
    ''' Deletes at most the single row with the given sale and line keys. Both parameters are left
    ''' without values for the caller to set.
    ''' </summary>
    Protected Shared Function CreateDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        Dim strSQL As String = "DELETE FROM [SalesProducts]" & vbNewLine &
            "WHERE ([fldSaleID] = @fldSaleID) And ([fldSaleProductID] = @fldSaleProductID)"
        Dim cmdDelete As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        With cmdDelete.Parameters
            .Add("@fldSaleID", SqlDbType.BigInt)
            .Add("@fldSaleProductID", SqlDbType.Int)
        End With
        Return cmdDelete
    End Function

    ''' <summary>
    ''' Creates a SqlCommand to perfom a bulk merge operation
    '''
    ''' The Sql Command's data source must be a DataTable named "#Source" created using the same structure
    ''' as <see cref="CreateBulkMergeTable"/>
    ''' </summary>
    Protected Shared Function CreateBulkMerge(blnInsert As Boolean, blnUpdate As Boolean, blnDelete As Boolean,
                                       astrPartitionFields() As String,
                                       scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand

        ' The @Output table variable collects one row per affected target row. Its NVARCHAR(10)
        ' width holds the $action values INSERT, UPDATE and DELETE.
        Dim strSQL As String = "DECLARE @Output TABLE([__Action__] NVARCHAR(10), [__RecordIndex__] BIGINT);" & vbNewLine &
            "MERGE INTO [SalesProducts] AS d" & vbNewLine &
            "USING [#Source] AS s" & vbNewLine &
            "ON (((d.[fldSaleID] IS NOT NULL AND s.[fldSaleID] IS NOT NULL AND d.[fldSaleID] = s.[fldSaleID]) OR (d.[fldSaleID] IS NULL AND s.[fldSaleID] IS NULL))) AND (((d.[fldSaleProductID] IS NOT NULL AND s.[fldSaleProductID] IS NOT NULL AND d.[fldSaleProductID] = s.[fldSaleProductID]) OR (d.[fldSaleProductID] IS NULL AND s.[fldSaleProductID] IS NULL)))" & vbNewLine
        ' Partition fields narrow the match. For example, {"fldSaleID"} also requires
        ' d.[fldSaleID] = s.[fldSaleID]. Names are bracket-escaped in the ON clause, but the WHEN
        ' NOT MATCHED BY SOURCE clause below uses them raw as parameter names.
        If (Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0) Then strSQL &= "AND (" & String.Join(") AND (", astrPartitionFields.Select(
            Function(strField) ("d." & EscapeSqlName(strField) & " = s." & EscapeSqlName(strField))).ToArray) & ")" & vbNewLine
        ' Source rows with no matching target row are inserted with every column, including both
        ' keys, taken from #Source.
        If (blnInsert) Then
            strSQL &= "WHEN NOT MATCHED BY TARGET" & vbNewLine
            strSQL &= "    THEN INSERT ([fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak], [PosProductOptionID], [IsSurchargeRow], [IsDiscountable])" & vbNewLine
            strSQL &= "    VALUES (s.[fldSaleID], s.[fldSaleProductID], s.[fldSaleProductCode], s.[fldSaleProductWeight], s.[fldSaleProductPrice], s.[fldSaleProductQuantity], s.[fldSaleProductDescription], s.[fldSaleProductTax], s.[fldSaleProductPriceOrg], s.[fldSaleProductPricePerUnit], s.[fldSaleProductManualWeight], s.[fldSaleProductManualPrice], s.[fldSaleProductWeightBased], s.[fldSaleProductCostPrice], s.[GiftCardID], s.[ScannedBarcode], s.[IsWeightCalculated], s.[ParentSaleProductID], s.[PosKitItemID], s.[PosKitID], s.[Notes], s.[IsSpecial], s.[PriceBreakPricePerUnitIncTax], s.[PriceBreakTaxPerItem], s.[Taxable], s.[ProductPLU], s.[Printed], s.[GiftCardCode], s.[IsPriceBreak], s.[PosProductOptionID], s.[IsSurchargeRow], s.[IsDiscountable])" & vbNewLine
        End If
        ' A target row that no #Source row matches is deleted. Without partition fields this
        ' covers every such row in the whole table, not just one sale.
        If (blnDelete) Then
            If (Not astrPartitionFields Is Nothing AndAlso astrPartitionFields.Length > 0) Then
                ' With partition fields, deletion is limited to target rows whose field equals a
                ' parameter named @ plus the field name. The caller must add those parameters. For
                ' example, partition {"fldSaleID"} with @fldSaleID = 100 deletes only sale 100's
                ' lines that are missing from #Source and leaves other sales untouched.
                strSQL &= "WHEN NOT MATCHED BY SOURCE AND (" & String.Join(") AND (", astrPartitionFields.Select(
                    Function(strField) ("d." & EscapeSqlName(strField) & " = @" & strField)).ToArray) & ")" & vbNewLine
            Else
                strSQL &= "WHEN NOT MATCHED BY SOURCE" & vbNewLine
            End If
            strSQL &= "    THEN DELETE" & vbNewLine
        End If
        ' Matched rows are updated only when the modified-flag column is 1, so unchanged rows
        ' staged in #Source cost no write. The key columns are never rewritten.
        If (blnUpdate) Then
            strSQL &= "WHEN MATCHED AND " & EscapeSqlName(BULK_MERGE_MODIFIED_FLAG_FIELD) & " = 1" & vbNewLine
            strSQL &= "    THEN UPDATE SET d.[fldSaleProductCode] = s.[fldSaleProductCode], d.[fldSaleProductWeight] = s.[fldSaleProductWeight], d.[fldSaleProductPrice] = s.[fldSaleProductPrice], d.[fldSaleProductQuantity] = s.[fldSaleProductQuantity], d.[fldSaleProductDescription] = s.[fldSaleProductDescription], d.[fldSaleProductTax] = s.[fldSaleProductTax], d.[fldSaleProductPriceOrg] = s.[fldSaleProductPriceOrg], d.[fldSaleProductPricePerUnit] = s.[fldSaleProductPricePerUnit], d.[fldSaleProductManualWeight] = s.[fldSaleProductManualWeight], d.[fldSaleProductManualPrice] = s.[fldSaleProductManualPrice], d.[fldSaleProductWeightBased] = s.[fldSaleProductWeightBased], d.[fldSaleProductCostPrice] = s.[fldSaleProductCostPrice], d.[GiftCardID] = s.[GiftCardID], d.[ScannedBarcode] = s.[ScannedBarcode], d.[IsWeightCalculated] = s.[IsWeightCalculated], d.[ParentSaleProductID] = s.[ParentSaleProductID], d.[PosKitItemID] = s.[PosKitItemID], d.[PosKitID] = s.[PosKitID], d.[Notes] = s.[Notes], d.[IsSpecial] = s.[IsSpecial], d.[PriceBreakPricePerUnitIncTax] = s.[PriceBreakPricePerUnitIncTax], d.[PriceBreakTaxPerItem] = s.[PriceBreakTaxPerItem], d.[Taxable] = s.[Taxable], d.[ProductPLU] = s.[ProductPLU], d.[Printed] = s.[Printed], d.[GiftCardCode] = s.[GiftCardCode], d.[IsPriceBreak] = s.[IsPriceBreak], d.[PosProductOptionID] = s.[PosProductOptionID], d.[IsSurchargeRow] = s.[IsSurchargeRow], d.[IsDiscountable] = s.[IsDiscountable]" & vbNewLine
        End If
        ' #Source must therefore have a __RecordIndex__ column, so each output row can be mapped
        ' back to the staged row it came from. For DELETE actions no source row exists, so the
        ' index comes back NULL.
        strSQL &= "OUTPUT $action, s.[__RecordIndex__] INTO @Output;" & vbNewLine
        ' The final SELECT returns the collected rows to the caller, so this command is run as a
        ' reader, not as ExecuteNonQuery.
        strSQL &= "SELECT * FROM @Output"
        Dim cmdBulkUpsert As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        Return cmdBulkUpsert
    End Function

    ''' <summary>
    ''' Creates a SqlCommand to perfom a bulk delete operation
    '''
    ''' The Sql Command's data source must be a DataTable named "#Source" created using the same structure
    ''' as <see cref="CreateBulkDeleteTable"/>
    ''' </summary>
    Protected Shared Function CreateBulkDelete(scConnection As SqlConnection, stTransaction As SqlTransaction) As SqlCommand
        ' This join treats NULL as equal to NULL on both keys, like the merge, because plain =
        ' never matches NULL. Each target row whose keys appear in #Source is deleted. Source rows
        ' with no match are silently skipped.
        Dim strSQL As String = "DELETE d" & vbNewLine &
            "FROM [SalesProducts] d" & vbNewLine &
            "INNER JOIN [#Source] s ON (((d.[fldSaleID] IS NOT NULL AND s.[fldSaleID] IS NOT NULL AND d.[fldSaleID] = s.[fldSaleID]) OR (d.[fldSaleID] IS NULL AND s.[fldSaleID] IS NULL))) And (((d.[fldSaleProductID] IS NOT NULL AND s.[fldSaleProductID] IS NOT NULL AND d.[fldSaleProductID] = s.[fldSaleProductID]) OR (d.[fldSaleProductID] IS NULL AND s.[fldSaleProductID] IS NULL)))"
        Dim cmdBulkDelete As New SqlCommand(strSQL, scConnection, stTransaction) With {.CommandTimeout = SQLTIMEOUT}
        Return cmdBulkDelete
    End Function

    ''' <summary>
    ''' Wraps a name in brackets and doubles any closing bracket. For example, a]b becomes [a]]b],
    ''' so the name stays a single identifier.
    ''' </summary>
    Protected Shared Function EscapeSqlName(strName As String) As String
        Return "[" & strName.Replace("]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Read-only, so the reflection copy in Clone skips it, and a clone keeps whatever its
    ''' parameterless constructor set.
    ''' </summary>
    Public ReadOnly Property IsNew As Boolean
        Get
            Return m_blnIsNew
        End Get
    End Property

    ''' <summary>
    ''' Also read-only, so Clone does not copy it.
    ''' </summary>
    Public ReadOnly Property IsDirty As Boolean
        Get
            Return m_blnIsDirty
        End Get
    End Property

    ''' <summary>
    ''' Copies every public instance property that has both a getter and a setter onto a new object
    ''' made with the parameterless constructor. Reference-type values are assigned, not duplicated,
    ''' so a clone and its source share any mutable objects those properties hold. Properties that
    ''' take index parameters would make GetValue throw here.
    ''' </summary>
    Public Function Clone() As DbPcsSaleProduct
        Dim row As New DbPcsSaleProduct
        Dim tpe As Type = GetType(DbPcsSaleProduct)
        For Each pfi As PropertyInfo In tpe.GetProperties(BindingFlags.Instance Or BindingFlags.Public)
            If (pfi.CanRead AndAlso pfi.CanWrite) Then
                pfi.SetValue(row, pfi.GetValue(Me))
            End If
        Next
        Return row
    End Function


#Region "Loader methods"

    ''' <summary>
    ''' Returns every line of one sale as a list that is empty when the sale has none. No sort order
    ''' is passed, so the order is whatever SQL Server produces. The query runs on the caller's
    ''' connection, which must already be open, and in stTransaction when one is given.
    ''' </summary>
    Public Shared Function LoadBySaleID(lngfldSaleID As Long,
                                  scConnection As SqlConnection,
                                  Optional stTransaction As SqlTransaction = Nothing) As List(Of DbPcsSaleProduct)

        Dim lstResults As List(Of DbPcsSaleProduct)

        Using cmdSelect As SqlCommand = DbPcsSaleProduct.CreateSelect(
                    {"[fldSaleID] = @fldSaleID"},
                    {DbPcsSaleProduct.CreateParam("@fldSaleID", SqlDbType.BigInt, lngfldSaleID)},
                    Nothing, scConnection, stTransaction)

            lstResults = DbPcsSaleProduct.LoadFromCommandList(cmdSelect)
        End Using

        LoadBySaleID = lstResults
    End Function

    Public Shared Sub SetProductLineIndex(lngSaleID As Long, intOldIndex As Integer, intNewIndex As Integer)
        Dim strSQL As String = "UPDATE [SalesProducts] SET [fldSaleProductID] = @NewIndex WHERE [fldSaleID] = @SaleID AND [fldSaleProductID] = @OldIndex"
        Using sqlConnection As New SqlConnection(g_strConnectionString)
            sqlConnection.Open()

            Using sqlCmd = New SqlCommand(strSQL, sqlConnection)
                sqlCmd.CommandTimeout = 5
                sqlCmd.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
                sqlCmd.Parameters.Add("@OldIndex", SqlDbType.Int).Value = intOldIndex
                sqlCmd.Parameters.Add("@NewIndex", SqlDbType.Int).Value = intNewIndex
                sqlCmd.ExecuteNonQuery()
            End Using

            ' The Using block would also close and dispose the connection, but this explicit close
            ' releases it before End Using is reached.
            sqlConnection.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Sets ParentSaleProductID on the line whose fldSaleProductID equals intSaleProductI within
    ''' sale lngSaleID. Like SetProductLineIndex, it uses its own connection and a 5-second timeout,
    ''' and it updates nothing if the line does not exist.
    ''' </summary>
    Public Shared Sub SetSaleLineParentIndex(lngSaleID As Long, intSaleProductI As Integer, intParentSaleProductID As Integer)
        Dim strSQL As String = "UPDATE [SalesProducts] SET [ParentSaleProductID] = @ParentSaleProductID WHERE [fldSaleID] = @SaleID AND [fldSaleProductID] = @fldSaleProductID"
        Using sqlConnection As New SqlConnection(g_strConnectionString)
            sqlConnection.Open()

            Using sqlCmd = New SqlCommand(strSQL, sqlConnection)
                sqlCmd.CommandTimeout = 5
                sqlCmd.Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
                sqlCmd.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = intParentSaleProductID
                sqlCmd.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = intSaleProductI
                sqlCmd.ExecuteNonQuery()
            End Using

            sqlConnection.Close()
        End Using
    End Sub

#End Region

    Partial Public NotInheritable Class Ordinals
        ''' <summary>
        ''' Holds one Integer per SalesProducts column, in the same order as the SELECT list built
        ''' by CreateSelect. As fields, each starts at 0 until assigned.
        ''' </summary>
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
    End Class

End Class
