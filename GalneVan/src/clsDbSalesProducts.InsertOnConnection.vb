' Writes one row into the SalesProducts table over a SqlConnection that the caller passes in. It
' offers two entry points that run the same 29-column parameterized INSERT. Insert takes each
' column as its own argument and turns Nothing strings and empty nullable values into DBNull
' itself. InsertManualKeys reads every value from a clsDrSalesProducts row through the class's
' field-name constants and passes each one on unchanged. Both set a 60-second command timeout,
' trace any exception through a TraceObject and rethrow it; the caller owns the connection, which
' neither method opens, closes, disposes or attaches to a transaction.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesProducts

    ''' <summary>
    ''' Inserts one sale line from separate arguments, writing fldSaleID and fldSaleProductID
    ''' exactly as the caller supplies them. The argument order follows the column list, and the
    ''' column list and parameter names here must stay identical to those in InsertManualKeys. The
    ''' connection must already be open, since ExecuteNonQuery throws otherwise. The nullable
    ''' arguments and the strings may be empty; the plain Long, Integer, Decimal and Boolean
    ''' arguments always produce a value.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer, ByVal strfldSaleProductCode As String, ByVal decfldSaleProductWeight As Decimal, ByVal decfldSaleProductPrice As Decimal, ByVal intfldSaleProductQuantity As Integer, ByVal strfldSaleProductDescription As String, ByVal decfldSaleProductTax As Decimal?, ByVal decfldSaleProductPriceOrg As Decimal?, ByVal decfldSaleProductPricePerUnit As Decimal?, ByVal blnfldSaleProductManualWeight As Boolean?, ByVal blnfldSaleProductManualPrice As Boolean, ByVal blnfldSaleProductWeightBased As Boolean?, ByVal decfldSaleProductCostPrice As Decimal?, ByVal intGiftCardID As Integer?, ByVal strScannedBarcode As String, ByVal blnIsWeightCalculated As Boolean?, ByVal intParentSaleProductID As Integer?, ByVal guidPosKitItemID As System.Guid?, ByVal guidPosKitID As System.Guid?, ByVal strNotes As String, ByVal blnIsSpecial As Boolean?, ByVal decPriceBreakPricePerUnitIncTax As Decimal?, ByVal decPriceBreakTaxPerItem As Decimal?, ByVal blnTaxable As Boolean?, ByVal strProductPLU As String, ByVal blnPrinted As Boolean?, ByVal strGiftCardCode As String, ByVal blnIsPriceBreak As Boolean?)

        ' The TraceObject encloses the whole Try, so it is still alive inside both Catch blocks
        ' when the exception is recorded. It is disposed only after the rethrow leaves the Using.
        Using TraceObject As New TraceObject
            ' Everything that can fail, from building the command to executing it, sits inside
            ' this Try, so every failure passes through one of the two handlers below.
            Try
                ' Define Insert Query.
                Dim strSql As String = "INSERT INTO [SalesProducts] " & _
                                       "([fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], " & _
                                       "[fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], " & _
                                       "[fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], " & _
                                       "[fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], " & _
                                       "[GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], " & _
                                       "[PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak]) " & _
                                       "VALUES (@fldSaleID, @fldSaleProductID, @fldSaleProductCode, @fldSaleProductWeight, " & _
                                       "@fldSaleProductPrice, @fldSaleProductQuantity, @fldSaleProductDescription, @fldSaleProductTax, " & _
                                       "@fldSaleProductPriceOrg, @fldSaleProductPricePerUnit, @fldSaleProductManualWeight, " & _
                                       "@fldSaleProductManualPrice, @fldSaleProductWeightBased, @fldSaleProductCostPrice, " & _
                                       "@GiftCardID, @ScannedBarcode, @IsWeightCalculated, @ParentSaleProductID, @PosKitItemID, " & _
                                       "@PosKitID, @Notes, @IsSpecial, @PriceBreakPricePerUnitIncTax, @PriceBreakTaxPerItem, @Taxable, @ProductPLU, @Printed, @GiftCardCode, @IsPriceBreak)"

                ' Create Insert command.
                Using cmdInsert As New SqlCommand(strSql, scConnection)
                    ' We use a smaller CommandTimeout as we want to trap timeouts.
                    cmdInsert.CommandTimeout = 60

                    ' Add the parameters.
                    With cmdInsert.Parameters
                        ' The sale ID goes as BigInt to match the Long argument, while the line ID
                        ' goes as Int. These non-nullable arguments have no DBNull branch, so they
                        ' are always sent as values, even when zero.
                        .Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                        .Add("@fldSaleProductID", SqlDbType.Int).Value = intfldSaleProductID
                        ' Each optional column follows the same pattern: a Nothing string, or a
                        ' nullable whose HasValue is False, becomes DBNull.Value and is stored as
                        ' SQL NULL, and otherwise the value itself is assigned. For example,
                        ' decfldSaleProductTax = Nothing sends NULL, while decfldSaleProductTax =
                        ' 1.5D boxes to the Decimal 1.5 and is sent as Money. SqlClient does not
                        ' treat a parameter whose Value is Nothing as NULL, which is why the
                        ' explicit DBNull is needed. With no Size set, VarChar parameters take
                        ' their length from the value.
                        If strfldSaleProductCode Is Nothing Then
                            .Add("@fldSaleProductCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldSaleProductCode", SqlDbType.VarChar).Value = strfldSaleProductCode
                        End If
                        ' Weight and price are both sent as Money with no DBNull branch, because
                        ' their arguments are plain Decimals.
                        .Add("@fldSaleProductWeight", SqlDbType.Money).Value = decfldSaleProductWeight
                        .Add("@fldSaleProductPrice", SqlDbType.Money).Value = decfldSaleProductPrice
                        .Add("@fldSaleProductQuantity", SqlDbType.Int).Value = intfldSaleProductQuantity
                        ' Unlike the other string arguments, the description is assigned directly
                        ' with no Nothing check, so it is not converted to DBNull here.
                        .Add("@fldSaleProductDescription", SqlDbType.VarChar).Value = strfldSaleProductDescription
                        If Not (decfldSaleProductTax.HasValue) Then
                            .Add("@fldSaleProductTax", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldSaleProductTax", SqlDbType.Money).Value = decfldSaleProductTax
                        End If
                        If Not (decfldSaleProductPriceOrg.HasValue) Then
                            .Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = decfldSaleProductPriceOrg
                        End If
                        If Not (decfldSaleProductPricePerUnit.HasValue) Then
                            .Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = decfldSaleProductPricePerUnit
                        End If
                        If Not (blnfldSaleProductManualWeight.HasValue) Then
                            .Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = blnfldSaleProductManualWeight
                        End If
                        ' The manual-price flag is a plain Boolean, so it is always written as 0
                        ' or 1. The neighbouring manual-weight and weight-based flags can be NULL.
                        .Add("@fldSaleProductManualPrice", SqlDbType.Bit).Value = blnfldSaleProductManualPrice
                        If Not (blnfldSaleProductWeightBased.HasValue) Then
                            .Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = blnfldSaleProductWeightBased
                        End If
                        If Not (decfldSaleProductCostPrice.HasValue) Then
                            .Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = decfldSaleProductCostPrice
                        End If
                        If Not (intGiftCardID.HasValue) Then
                            .Add("@GiftCardID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
                        End If
                        If strScannedBarcode Is Nothing Then
                            .Add("@ScannedBarcode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@ScannedBarcode", SqlDbType.VarChar).Value = strScannedBarcode
                        End If
                        If Not (blnIsWeightCalculated.HasValue) Then
                            .Add("@IsWeightCalculated", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@IsWeightCalculated", SqlDbType.Bit).Value = blnIsWeightCalculated
                        End If
                        If Not (intParentSaleProductID.HasValue) Then
                            .Add("@ParentSaleProductID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@ParentSaleProductID", SqlDbType.Int).Value = intParentSaleProductID
                        End If
                        ' The kit identifiers are Guid? values sent as UniqueIdentifier; when
                        ' either has no value, that column is stored as NULL.
                        If Not (guidPosKitItemID.HasValue) Then
                            .Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            .Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
                        End If
                        If Not (guidPosKitID.HasValue) Then
                            .Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            .Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
                        End If
                        ' Notes is the only text parameter typed NVarChar, so Unicode characters
                        ' in notes are passed through as Unicode; the other text columns go as
                        ' VarChar.
                        If strNotes Is Nothing Then
                            .Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            .Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                        End If
                        If Not (blnIsSpecial.HasValue) Then
                            .Add("@IsSpecial", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@IsSpecial", SqlDbType.Bit).Value = blnIsSpecial
                        End If
                        If Not (decPriceBreakPricePerUnitIncTax.HasValue) Then
                            .Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = decPriceBreakPricePerUnitIncTax
                        End If
                        If Not (decPriceBreakTaxPerItem.HasValue) Then
                            .Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = decPriceBreakTaxPerItem
                        End If
                        If Not (blnTaxable.HasValue) Then
                            .Add("@Taxable", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@Taxable", SqlDbType.Bit).Value = blnTaxable
                        End If
                        If strProductPLU Is Nothing Then
                            .Add("@ProductPLU", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@ProductPLU", SqlDbType.VarChar).Value = strProductPLU
                        End If
                        If Not (blnPrinted.HasValue) Then
                            .Add("@Printed", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@Printed", SqlDbType.Bit).Value = blnPrinted
                        End If
                        If strGiftCardCode Is Nothing Then
                            .Add("@GiftCardCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@GiftCardCode", SqlDbType.VarChar).Value = strGiftCardCode
                        End If
                        If Not (blnIsPriceBreak.HasValue) Then
                            .Add("@IsPriceBreak", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@IsPriceBreak", SqlDbType.Bit).Value = blnIsPriceBreak
                        End If
                    End With

                    ' Execute Query
                    cmdInsert.ExecuteNonQuery()
                End Using

            Catch ThreadAbortEx As Threading.ThreadAbortException
                ' Make sure we trace of this error.
                TraceObject.Exception(ThreadAbortEx)
                ' The ThreadAbortException handler comes before the general one because Catch
                ' clauses are tried in order. The exception is only traced and then rethrown with
                ' a bare Throw, which keeps its type and stack trace instead of wrapping it. The
                ' runtime would re-raise it at the end of the Catch in any case.
                Throw

            Catch Ex As Exception
                ' Make sure we trace of this error.
                TraceObject.Exception(Ex)
                ' Any other failure, such as a SQL error, a timeout after the 60 seconds set
                ' above, or a closed connection, is traced and then replaced by an
                ' ApplicationException. Its message adds a prefix to the original text, and its
                ' InnerException keeps the original exception, so callers need to look at
                ' InnerException for the SqlException details.
                Throw New ApplicationException("clsDbSalesProducts.Insert: Error inserting record to table ""SalesProducts"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts one sale line taken from a typed row, reading each column through the class's
    ''' FieldName constants. Values are copied as stored in the row, with no checks or conversion,
    ''' so a column holding DBNull is sent as NULL and each value must already fit its SqlDbType.
    ''' The SQL text is the same as in Insert, so when a column is added or renamed, both methods
    ''' must be changed together.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDbSalesProducts.clsDrSalesProducts)

        ' The trace-and-rethrow arrangement is the same as in Insert. A Nothing drRow throws at
        ' the first indexer call inside the Try and is therefore wrapped like any other failure.
        Using TraceObject As New TraceObject
            Try
                ' Define Insert Query.
                Dim strSql As String = "INSERT INTO [SalesProducts] " & _
                                       "([fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], " & _
                                       "[fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], " & _
                                       "[fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], " & _
                                       "[fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], " & _
                                       "[GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], " & _
                                       "[PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak]) " & _
                                       "VALUES (@fldSaleID, @fldSaleProductID, @fldSaleProductCode, @fldSaleProductWeight, " & _
                                       "@fldSaleProductPrice, @fldSaleProductQuantity, @fldSaleProductDescription, @fldSaleProductTax, " & _
                                       "@fldSaleProductPriceOrg, @fldSaleProductPricePerUnit, @fldSaleProductManualWeight, " & _
                                       "@fldSaleProductManualPrice, @fldSaleProductWeightBased, @fldSaleProductCostPrice, " & _
                                       "@GiftCardID, @ScannedBarcode, @IsWeightCalculated, @ParentSaleProductID, @PosKitItemID, " & _
                                       "@PosKitID, @Notes, @IsSpecial, @PriceBreakPricePerUnitIncTax, @PriceBreakTaxPerItem, @Taxable, @ProductPLU, @Printed, @GiftCardCode, @IsPriceBreak)"

                ' Create Insert command.
                Using cmdInsert As New SqlCommand(strSql, scConnection)
                    ' We use a smaller CommandTimeout as we want to trap timeouts.
                    cmdInsert.CommandTimeout = 60

                    ' Add the parameters.
                    With cmdInsert.Parameters
                        ' The parameter names, types and order mirror the Insert method exactly
                        ' and only the source of the values differs, so both methods produce the
                        ' same column mapping.
                        .Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                        .Add("@fldSaleProductID", SqlDbType.Int).Value = drRow(FieldNamefldSaleProductID)
                        .Add("@fldSaleProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleProductCode)
                        .Add("@fldSaleProductWeight", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductWeight)
                        .Add("@fldSaleProductPrice", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPrice)
                        .Add("@fldSaleProductQuantity", SqlDbType.Int).Value = drRow(FieldNamefldSaleProductQuantity)
                        .Add("@fldSaleProductDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleProductDescription)
                        .Add("@fldSaleProductTax", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductTax)
                        .Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPriceOrg)
                        .Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPricePerUnit)
                        .Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductManualWeight)
                        .Add("@fldSaleProductManualPrice", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductManualPrice)
                        .Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductWeightBased)
                        .Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductCostPrice)
                        .Add("@GiftCardID", SqlDbType.Int).Value = drRow(FieldNameGiftCardID)
                        .Add("@ScannedBarcode", SqlDbType.VarChar).Value = drRow(FieldNameScannedBarcode)
                        .Add("@IsWeightCalculated", SqlDbType.Bit).Value = drRow(FieldNameIsWeightCalculated)
                        .Add("@ParentSaleProductID", SqlDbType.Int).Value = drRow(FieldNameParentSaleProductID)
                        .Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
                        .Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
                        ' As in Insert, Notes is the only NVarChar parameter.
                        .Add("@Notes", SqlDbType.NVarChar).Value = drRow(FieldNameNotes)
                        .Add("@IsSpecial", SqlDbType.Bit).Value = drRow(FieldNameIsSpecial)
                        .Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = drRow(FieldNamePriceBreakPricePerUnitIncTax)
                        .Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = drRow(FieldNamePriceBreakTaxPerItem)
                        .Add("@Taxable", SqlDbType.Bit).Value = drRow(FieldNameTaxable)
                        .Add("@ProductPLU", SqlDbType.VarChar).Value = drRow(FieldNameProductPLU)
                        .Add("@Printed", SqlDbType.Bit).Value = drRow(FieldNamePrinted)
                        .Add("@GiftCardCode", SqlDbType.VarChar).Value = drRow(FieldNameGiftCardCode)
                        .Add("@IsPriceBreak", SqlDbType.Bit).Value = drRow(FieldNameIsPriceBreak)
                    End With

                    ' Execute Query
                    cmdInsert.ExecuteNonQuery()
                End Using

            Catch ThreadAbortEx As Threading.ThreadAbortException
                ' Make sure we trace of this error.
                TraceObject.Exception(ThreadAbortEx)
                ' The exception is rethrown as it is, for the same reason as in Insert, before the
                ' general handler can wrap it.
                Throw

            Catch Ex As Exception
                ' Make sure we trace of this error.
                TraceObject.Exception(Ex)
                ' The message uses the prefix "clsDbSalesProducts.Insert" here too, so a failure
                ' from this method reads the same as one from Insert in logs. Only the stack
                ' trace, not the message, shows which method failed.
                Throw New ApplicationException("clsDbSalesProducts.Insert: Error inserting record to table ""SalesProducts"": " & Ex.Message, Ex)
            End Try
        End Using
    End Sub

End Class
