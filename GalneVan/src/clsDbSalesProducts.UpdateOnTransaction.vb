' Writes and reads rows of the SalesProducts table, where a row is addressed by the pair fldSaleID
' and fldSaleProductID. The three Update overloads each issue one parameterised UPDATE on a
' connection and transaction that the caller supplies and owns. They differ only in where the
' values come from: separate arguments, a clsDrSalesProducts row, or SqlParameter objects whose
' names also choose the columns to set. The two GetDataRow overloads instead open their own
' connection from g_strConnectionString, fill a clsDtSalesProducts and return its first row or
' Nothing. Every method handles errors the same way: the exception goes to a TraceObject, a
' ThreadAbortException is rethrown as is, and anything else is wrapped in an ApplicationException
' that keeps the original as InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesProducts

#Region "Field Names"

#End Region

#Region "Update Methods"

    ''' <summary>
    ''' Overwrites every non-key column of one sale line with the given arguments, so a caller
    ''' changing one field must still pass the current values of all the others. Nullable arguments
    ''' without a value and Nothing strings become database NULL. fldSaleID and fldSaleProductID
    ''' only select the row and are never changed. The command joins stTransaction, so nothing is
    ''' persisted until the caller commits, and a rollback undoes it.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
        ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer, _
        ByVal strfldSaleProductCode As String, ByVal decfldSaleProductWeight As Decimal, ByVal decfldSaleProductPrice As Decimal, _
        ByVal intfldSaleProductQuantity As Integer, ByVal strfldSaleProductDescription As String, ByVal decfldSaleProductTax As System.Nullable(Of Decimal), _
        ByVal decfldSaleProductPriceOrg As System.Nullable(Of Decimal), ByVal decfldSaleProductPricePerUnit As System.Nullable(Of Decimal), ByVal blnfldSaleProductManualWeight As System.Nullable(Of Boolean), _
        ByVal blnfldSaleProductManualPrice As Boolean, ByVal blnfldSaleProductWeightBased As System.Nullable(Of Boolean), ByVal decfldSaleProductCostPrice As System.Nullable(Of Decimal), _
        ByVal intGiftCardID As System.Nullable(Of Integer), ByVal strScannedBarcode As String, ByVal blnIsWeightCalculated As System.Nullable(Of Boolean), _
        ByVal intParentSaleProductID As System.Nullable(Of Integer), ByVal guidPosKitItemID As System.Nullable(Of Guid), ByVal guidPosKitID As System.Nullable(Of Guid), _
        ByVal strNotes As String, ByVal blnIsSpecial As System.Nullable(Of Boolean), ByVal decPriceBreakPricePerUnitIncTax As System.Nullable(Of Decimal), _
        ByVal decPriceBreakTaxPerItem As System.Nullable(Of Decimal), ByVal blnTaxable As System.Nullable(Of Boolean), ByVal strProductPLU As String, _
        ByVal blnPrinted As System.Nullable(Of Boolean), ByVal strGiftCardCode As String, ByVal blnIsPriceBreak As System.Nullable(Of Boolean))

        Using objTrace As New TraceObject()
            Try
                ' The column list and placeholder names here must stay in step with the parameters
                ' added below. A placeholder with no matching parameter makes SQL Server reject
                ' the command, which surfaces as the ApplicationException further down.
                Dim strSql As String = "UPDATE [SalesProducts] SET " & _
                    "[fldSaleProductCode] = @fldSaleProductCode, " & _
                    "[fldSaleProductWeight] = @fldSaleProductWeight, " & _
                    "[fldSaleProductPrice] = @fldSaleProductPrice, " & _
                    "[fldSaleProductQuantity] = @fldSaleProductQuantity, " & _
                    "[fldSaleProductDescription] = @fldSaleProductDescription, " & _
                    "[fldSaleProductTax] = @fldSaleProductTax, " & _
                    "[fldSaleProductPriceOrg] = @fldSaleProductPriceOrg, " & _
                    "[fldSaleProductPricePerUnit] = @fldSaleProductPricePerUnit, " & _
                    "[fldSaleProductManualWeight] = @fldSaleProductManualWeight, " & _
                    "[fldSaleProductManualPrice] = @fldSaleProductManualPrice, " & _
                    "[fldSaleProductWeightBased] = @fldSaleProductWeightBased, " & _
                    "[fldSaleProductCostPrice] = @fldSaleProductCostPrice, " & _
                    "[GiftCardID] = @GiftCardID, " & _
                    "[ScannedBarcode] = @ScannedBarcode, " & _
                    "[IsWeightCalculated] = @IsWeightCalculated, " & _
                    "[ParentSaleProductID] = @ParentSaleProductID, " & _
                    "[PosKitItemID] = @PosKitItemID, " & _
                    "[PosKitID] = @PosKitID, " & _
                    "[Notes] = @Notes, " & _
                    "[IsSpecial] = @IsSpecial, " & _
                    "[PriceBreakPricePerUnitIncTax] = @PriceBreakPricePerUnitIncTax, " & _
                    "[PriceBreakTaxPerItem] = @PriceBreakTaxPerItem, " & _
                    "[Taxable] = @Taxable, " & _
                    "[ProductPLU] = @ProductPLU, " & _
                    "[Printed] = @Printed, " & _
                    "[GiftCardCode] = @GiftCardCode, " & _
                    "[IsPriceBreak] = @IsPriceBreak " & _
                    "WHERE [fldSaleID] = @fldSaleID " & _
                    "AND [fldSaleProductID] = @fldSaleProductID"

                ' Passing stTransaction ties the command to the caller's transaction, because
                ' SqlClient refuses to run a command on a connection with a pending local
                ' transaction unless that transaction is set on it. The connection must already be
                ' open, since this method never opens or closes it.
                Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' Allows 60 seconds, instead of the SqlClient default of 30, before the
                    ' command is abandoned with a timeout exception.
                    cmdCommand.CommandTimeout = 60

                    ' The key parameters feed only the WHERE clause. BigInt matches the Long sale
                    ' ID and Int matches the Integer line ID.
                    cmdCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID

                    cmdCommand.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = intfldSaleProductID

                    ' A Nothing string is sent as DBNull.Value because SqlClient treats a
                    ' parameter whose Value is Nothing as not supplied, and the command then
                    ' fails. The same pattern repeats for the other checked string arguments
                    ' below.
                    If strfldSaleProductCode Is Nothing Then
                        cmdCommand.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = strfldSaleProductCode
                    End If

                    ' Weight is sent as Money like the prices, so it is stored at the four-decimal
                    ' scale of that type. For example, 1.2345 fits exactly, while further decimal
                    ' places are not kept.
                    cmdCommand.Parameters.Add("@fldSaleProductWeight", SqlDbType.Money).Value = decfldSaleProductWeight

                    cmdCommand.Parameters.Add("@fldSaleProductPrice", SqlDbType.Money).Value = decfldSaleProductPrice

                    cmdCommand.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int).Value = intfldSaleProductQuantity

                    cmdCommand.Parameters.Add("@fldSaleProductDescription", SqlDbType.VarChar).Value = strfldSaleProductDescription

                    ' HasValue decides between NULL and a number. Nothing for the tax stores NULL,
                    ' while a tax of 0 stores 0, so the two cases stay distinguishable in the
                    ' table.
                    If Not decfldSaleProductTax.HasValue Then
                        cmdCommand.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = decfldSaleProductTax
                    End If

                    If Not decfldSaleProductPriceOrg.HasValue Then
                        cmdCommand.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = decfldSaleProductPriceOrg
                    End If

                    If Not decfldSaleProductPricePerUnit.HasValue Then
                        cmdCommand.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = decfldSaleProductPricePerUnit
                    End If

                    If Not blnfldSaleProductManualWeight.HasValue Then
                        cmdCommand.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        ' Assigning the Nullable to Value boxes its underlying Boolean, so the
                        ' parameter receives a plain True or False rather than a Nullable wrapper.
                        cmdCommand.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = blnfldSaleProductManualWeight
                    End If

                    ' Manual price is a plain Boolean, so unlike the neighbouring flags this
                    ' column is always written as 0 or 1 and is never set to NULL by this
                    ' overload.
                    cmdCommand.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit).Value = blnfldSaleProductManualPrice

                    If Not blnfldSaleProductWeightBased.HasValue Then
                        cmdCommand.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = blnfldSaleProductWeightBased
                    End If

                    If Not decfldSaleProductCostPrice.HasValue Then
                        cmdCommand.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = decfldSaleProductCostPrice
                    End If

                    If Not intGiftCardID.HasValue Then
                        cmdCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
                    End If

                    If strScannedBarcode Is Nothing Then
                        cmdCommand.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = strScannedBarcode
                    End If

                    If Not blnIsWeightCalculated.HasValue Then
                        cmdCommand.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = blnIsWeightCalculated
                    End If

                    If Not intParentSaleProductID.HasValue Then
                        cmdCommand.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = intParentSaleProductID
                    End If

                    If Not guidPosKitItemID.HasValue Then
                        cmdCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
                    End If

                    If Not guidPosKitID.HasValue Then
                        cmdCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
                    End If

                    ' Notes is sent as NVarChar, so Unicode text is kept, while the code, barcode,
                    ' PLU and gift-card code parameters use VarChar.
                    If strNotes Is Nothing Then
                        cmdCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                    End If

                    If Not blnIsSpecial.HasValue Then
                        cmdCommand.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = blnIsSpecial
                    End If

                    If Not decPriceBreakPricePerUnitIncTax.HasValue Then
                        cmdCommand.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = decPriceBreakPricePerUnitIncTax
                    End If

                    If Not decPriceBreakTaxPerItem.HasValue Then
                        cmdCommand.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = decPriceBreakTaxPerItem
                    End If

                    If Not blnTaxable.HasValue Then
                        cmdCommand.Parameters.Add("@Taxable", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@Taxable", SqlDbType.Bit).Value = blnTaxable
                    End If

                    If strProductPLU Is Nothing Then
                        cmdCommand.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = strProductPLU
                    End If

                    If Not blnPrinted.HasValue Then
                        cmdCommand.Parameters.Add("@Printed", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@Printed", SqlDbType.Bit).Value = blnPrinted
                    End If

                    If strGiftCardCode Is Nothing Then
                        cmdCommand.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = strGiftCardCode
                    End If

                    If Not blnIsPriceBreak.HasValue Then
                        cmdCommand.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdCommand.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = blnIsPriceBreak
                    End If

                    ' The rows-affected count is discarded. If no row has this sale and line ID,
                    ' the statement succeeds, changes nothing and raises no error.
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch tae As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged. This catch must stay ahead of
                ' the general one, otherwise the abort would be wrapped in an ApplicationException
                ' like any other error.
                objTrace.Exception(tae)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' Other failures, such as a constraint violation, a timeout or a broken
                ' connection, are rewrapped with the method and table name put before the original
                ' message. The transaction is left for the caller to roll back.
                Throw New System.ApplicationException("clsDbSalesProducts.Update: Error updating record in table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the same statement as the argument-based overload, but reads every value from drRow by
    ''' column name through the row's default indexer. A DataRow holds DBNull.Value for null
    ''' columns, so nulls pass straight into the parameters without the checks the other overload
    ''' needs. The row's own key columns decide which database row is overwritten.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrSalesProducts)
        Using objTrace As New TraceObject()
            Try
                Dim strSql As String = "UPDATE [SalesProducts] SET " & _
                    "[fldSaleProductCode] = @fldSaleProductCode, " & _
                    "[fldSaleProductWeight] = @fldSaleProductWeight, " & _
                    "[fldSaleProductPrice] = @fldSaleProductPrice, " & _
                    "[fldSaleProductQuantity] = @fldSaleProductQuantity, " & _
                    "[fldSaleProductDescription] = @fldSaleProductDescription, " & _
                    "[fldSaleProductTax] = @fldSaleProductTax, " & _
                    "[fldSaleProductPriceOrg] = @fldSaleProductPriceOrg, " & _
                    "[fldSaleProductPricePerUnit] = @fldSaleProductPricePerUnit, " & _
                    "[fldSaleProductManualWeight] = @fldSaleProductManualWeight, " & _
                    "[fldSaleProductManualPrice] = @fldSaleProductManualPrice, " & _
                    "[fldSaleProductWeightBased] = @fldSaleProductWeightBased, " & _
                    "[fldSaleProductCostPrice] = @fldSaleProductCostPrice, " & _
                    "[GiftCardID] = @GiftCardID, " & _
                    "[ScannedBarcode] = @ScannedBarcode, " & _
                    "[IsWeightCalculated] = @IsWeightCalculated, " & _
                    "[ParentSaleProductID] = @ParentSaleProductID, " & _
                    "[PosKitItemID] = @PosKitItemID, " & _
                    "[PosKitID] = @PosKitID, " & _
                    "[Notes] = @Notes, " & _
                    "[IsSpecial] = @IsSpecial, " & _
                    "[PriceBreakPricePerUnitIncTax] = @PriceBreakPricePerUnitIncTax, " & _
                    "[PriceBreakTaxPerItem] = @PriceBreakTaxPerItem, " & _
                    "[Taxable] = @Taxable, " & _
                    "[ProductPLU] = @ProductPLU, " & _
                    "[Printed] = @Printed, " & _
                    "[GiftCardCode] = @GiftCardCode, " & _
                    "[IsPriceBreak] = @IsPriceBreak " & _
                    "WHERE [fldSaleID] = @fldSaleID " & _
                    "AND [fldSaleProductID] = @fldSaleProductID"

                Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60
                    ' Values come out of the row as Object, and SqlClient converts them to the
                    ' declared SqlDbType when the command runs. A value that cannot be converted
                    ' fails at that point and is rewrapped below.
                    cmdCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                    cmdCommand.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = drRow(FieldNamefldSaleProductID)
                    cmdCommand.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleProductCode)
                    cmdCommand.Parameters.Add("@fldSaleProductWeight", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductWeight)
                    cmdCommand.Parameters.Add("@fldSaleProductPrice", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPrice)
                    cmdCommand.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int).Value = drRow(FieldNamefldSaleProductQuantity)
                    cmdCommand.Parameters.Add("@fldSaleProductDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleProductDescription)
                    cmdCommand.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductTax)
                    cmdCommand.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPriceOrg)
                    cmdCommand.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPricePerUnit)
                    cmdCommand.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductManualWeight)
                    cmdCommand.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductManualPrice)
                    cmdCommand.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductWeightBased)
                    cmdCommand.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductCostPrice)
                    cmdCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = drRow(FieldNameGiftCardID)
                    cmdCommand.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = drRow(FieldNameScannedBarcode)
                    cmdCommand.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = drRow(FieldNameIsWeightCalculated)
                    cmdCommand.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = drRow(FieldNameParentSaleProductID)
                    cmdCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
                    cmdCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
                    cmdCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow(FieldNameNotes)
                    cmdCommand.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = drRow(FieldNameIsSpecial)
                    cmdCommand.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = drRow(FieldNamePriceBreakPricePerUnitIncTax)
                    cmdCommand.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = drRow(FieldNamePriceBreakTaxPerItem)
                    cmdCommand.Parameters.Add("@Taxable", SqlDbType.Bit).Value = drRow(FieldNameTaxable)
                    cmdCommand.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = drRow(FieldNameProductPLU)
                    cmdCommand.Parameters.Add("@Printed", SqlDbType.Bit).Value = drRow(FieldNamePrinted)
                    cmdCommand.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = drRow(FieldNameGiftCardCode)
                    cmdCommand.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = drRow(FieldNameIsPriceBreak)
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch tae As Threading.ThreadAbortException
                objTrace.Exception(tae)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbSalesProducts.Update: Error updating record in table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New TraceObject()
            Try
                Dim astrSetStatements As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    ' A name without '@' is rejected before any SQL is built, because the name
                    ' serves both as the column and as the placeholder. This exception is itself
                    ' caught by the general catch below and wrapped a second time.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " _
                        & spParam.ParameterName)
                    ' The bracketed column name is taken from the parameter itself, so the
                    ' caller's parameter names must match real SalesProducts column names exactly.
                    astrSetStatements.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' The key condition is appended after the caller's assignments and always uses the
                ' @fldSaleID and @fldSaleProductID placeholders that are filled from the method
                ' arguments next.
                Dim strSql As String = "UPDATE [SalesProducts] SET " _
                    & String.Join(", ", astrSetStatements.ToArray) _
                    & " WHERE " & "[fldSaleID] = @fldSaleID" _
                    & " AND " & "[fldSaleProductID] = @fldSaleProductID"

                Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60

                    ' The key parameters are added before the caller's ones. Order does not matter
                    ' to SqlClient, which binds parameters by name.
                    cmdCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                    cmdCommand.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = intfldSaleProductID

                    ' AddRange attaches the caller's own SqlParameter objects, with their
                    ' SqlDbType and Value unchanged. A SqlParameter can belong to only one
                    ' parameter collection at a time, so these same instances cannot be handed
                    ' straight to another command afterwards.
                    cmdCommand.Parameters.AddRange(aspParams)

                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch tae As Threading.ThreadAbortException
                objTrace.Exception(tae)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbSalesProducts.Update: Error updating record in table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Select Methods"

    ''' <summary>
    ''' Returns the first row SQL Server sends back for an unfiltered SELECT of the whole table, or
    ''' Nothing when the table is empty. With no ORDER BY, which row comes first is not fixed. Fill
    ''' reads every row into memory even though only one is returned. The method opens and closes
    ''' its own connection, so it runs outside any transaction held by the Update callers.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrSalesProducts
        Using objTrace As New TraceObject()
            Dim drRow As clsDrSalesProducts = Nothing

            Try
                ' Fill matches these result columns to the columns of clsDtSalesProducts by name,
                ' so this list decides what the returned row holds.
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                ' Each call opens a fresh connection from g_strConnectionString, and SqlClient
                ' connection pooling keeps repeated opening and closing cheap.
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, cnConnection)
                        cmdCommand.CommandTimeout = 60

                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            Using dt As New clsDtSalesProducts
                                ' The connection is already open, so Fill uses it as is and leaves
                                ' it open for the explicit Close below.
                                daAdapter.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    ' The cast relies on clsDtSalesProducts creating rows of type
                                    ' clsDrSalesProducts. If it did not, the resulting
                                    ' InvalidCastException would be wrapped by the catch below.
                                    drRow = CType(dt.Rows(0), clsDrSalesProducts)
                                End If
                            End Using
                        End Using
                    End Using
                    cnConnection.Close()
                End Using

            Catch tae As Threading.ThreadAbortException
                objTrace.Exception(tae)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbSalesProducts.GetDataRow: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
            End Try

            ' Nothing here means the query returned no rows. Errors never reach this line, because
            ' both catches rethrow.
            Return drRow
        End Using
    End Function

    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrSalesProducts
        Using objTrace As New TraceObject()
            Dim drRow As clsDrSalesProducts = Nothing

            Try
                Dim strSql As String = "SELECT [fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak] FROM [SalesProducts]"

                Dim astrWhereClause As New List(Of String)
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " _
                        & spParam.ParameterName)
                    ' Trim removes '@' from both ends of the name, so "@Notes" maps to [Notes]. A
                    ' parameter whose value is DBNull never matches, since "= NULL" is not true
                    ' under SQL Server's default ANSI_NULLS setting, so rows cannot be found by a
                    ' NULL column this way.
                    astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Without this check, an empty parameter list would leave a dangling " WHERE " and
                ' the statement would not parse.
                If astrWhereClause.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhereClause.ToArray, " AND ")
                End If

                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdCommand As New SqlCommand(strSql, cnConnection)
                        cmdCommand.CommandTimeout = 60

                        ' These parameters are bound by name to the placeholders built above. As
                        ' in the partial update, the caller's instances stay attached to this
                        ' command's collection afterwards.
                        cmdCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlDataAdapter(cmdCommand)
                            Using dt As New clsDtSalesProducts
                                daAdapter.Fill(dt)
                                ' Fill loads every matching row, but only the first is kept.
                                ' Because there is no ORDER BY, which row that is when several
                                ' match depends on the server.
                                If dt.Rows.Count > 0 Then
                                    drRow = CType(dt.Rows(0), clsDrSalesProducts)
                                End If
                            End Using
                        End Using
                    End Using
                    cnConnection.Close()
                End Using

            Catch tae As Threading.ThreadAbortException
                objTrace.Exception(tae)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbSalesProducts.GetDataRow: Error retrieving data from table ""SalesProducts"": " & ex.Message, ex)
            End Try

            Return drRow
        End Using
    End Function

#End Region

End Class
