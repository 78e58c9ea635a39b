' Three overloads of a shared Update rewrite one row of the SalesProducts table, found by the pair
' of sale ID and sale product ID, using a connection the caller supplies. The first takes every
' column as its own argument and turns Nothing strings and empty Nullables into DBNull. The second
' reads the same columns from a row object through the class's FieldName constants. The third
' builds its SET list from whatever parameters it is given. All three use a 60-second timeout,
' trace through a TraceObject, rethrow thread aborts unchanged and wrap any other failure in an
' ApplicationException. None of them opens or closes the connection or checks how many rows
' changed, so the caller must open it first, and keys that match no row update nothing without an
' error.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesProducts

    ''' <summary>
    ''' Overwrites every non-key column of the row. A caller cannot leave a column as it was,
    ''' because a Nothing string or an empty Nullable writes NULL. The two ID arguments appear only
    ''' in the WHERE clause, so this method can never change a row's keys.
    ''' </summary>
    Friend Shared Sub Update( _
                        ByVal scConnection As SqlConnection, _
                        ByVal lngfldSaleID As Long, _
                        ByVal intfldSaleProductID As Integer, _
                        ByVal strfldSaleProductCode As String, _
                        ByVal decfldSaleProductWeight As Decimal, _
                        ByVal decfldSaleProductPrice As Decimal, _
                        ByVal intfldSaleProductQuantity As Integer, _
                        ByVal strfldSaleProductDescription As String, _
                        ByVal decfldSaleProductTax As Nullable(Of Decimal), _
                        ByVal decfldSaleProductPriceOrg As Nullable(Of Decimal), _
                        ByVal decfldSaleProductPricePerUnit As Nullable(Of Decimal), _
                        ByVal blnfldSaleProductManualWeight As Nullable(Of Boolean), _
                        ByVal blnfldSaleProductManualPrice As Boolean, _
                        ByVal blnfldSaleProductWeightBased As Nullable(Of Boolean), _
                        ByVal decfldSaleProductCostPrice As Nullable(Of Decimal), _
                        ByVal intGiftCardID As Nullable(Of Integer), _
                        ByVal strScannedBarcode As String, _
                        ByVal blnIsWeightCalculated As Nullable(Of Boolean), _
                        ByVal intParentSaleProductID As Nullable(Of Integer), _
                        ByVal guidPosKitItemID As Nullable(Of Guid), _
                        ByVal guidPosKitID As Nullable(Of Guid), _
                        ByVal strNotes As String, _
                        ByVal blnIsSpecial As Nullable(Of Boolean), _
                        ByVal decPriceBreakPricePerUnitIncTax As Nullable(Of Decimal), _
                        ByVal decPriceBreakTaxPerItem As Nullable(Of Decimal), _
                        ByVal blnTaxable As Nullable(Of Boolean), _
                        ByVal strProductPLU As String, _
                        ByVal blnPrinted As Nullable(Of Boolean), _
                        ByVal strGiftCardCode As String, _
                        ByVal blnIsPriceBreak As Nullable(Of Boolean) _
                    )

        ' The Try sits inside the TraceObject's Using block, so the trace object is disposed only
        ' after the catch handlers have logged to it, even when an exception escapes.
        Using objTrace As New TraceObject()
            Try
                ' Both key columns are matched in WHERE and are absent from SET. Any column added
                ' to the table must be added here and to the parameter list below, and also to the
                ' matching text in the row-based overload.
                Const strSql As String = "UPDATE [SalesProducts] SET [fldSaleProductCode] = @fldSaleProductCode, [fldSaleProductWeight] = @fldSaleProductWeight, [fldSaleProductPrice] = @fldSaleProductPrice, [fldSaleProductQuantity] = @fldSaleProductQuantity, [fldSaleProductDescription] = @fldSaleProductDescription, [fldSaleProductTax] = @fldSaleProductTax, [fldSaleProductPriceOrg] = @fldSaleProductPriceOrg, [fldSaleProductPricePerUnit] = @fldSaleProductPricePerUnit, [fldSaleProductManualWeight] = @fldSaleProductManualWeight, [fldSaleProductManualPrice] = @fldSaleProductManualPrice, [fldSaleProductWeightBased] = @fldSaleProductWeightBased, [fldSaleProductCostPrice] = @fldSaleProductCostPrice, [GiftCardID] = @GiftCardID, [ScannedBarcode] = @ScannedBarcode, [IsWeightCalculated] = @IsWeightCalculated, [ParentSaleProductID] = @ParentSaleProductID, [PosKitItemID] = @PosKitItemID, [PosKitID] = @PosKitID, [Notes] = @Notes, [IsSpecial] = @IsSpecial, [PriceBreakPricePerUnitIncTax] = @PriceBreakPricePerUnitIncTax, [PriceBreakTaxPerItem] = @PriceBreakTaxPerItem, [Taxable] = @Taxable, [ProductPLU] = @ProductPLU, [Printed] = @Printed, [GiftCardCode] = @GiftCardCode, [IsPriceBreak] = @IsPriceBreak WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    ' Sixty seconds replaces ADO.NET's 30-second default. A timeout surfaces as a
                    ' SqlException and reaches the general catch handler below.
                    scCommand.CommandTimeout = 60

                    ' The sale ID is a Long and so is sent as BigInt; the sale product ID is an
                    ' Integer and is sent as Int, matching the WHERE placeholders.
                    scCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                    scCommand.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = intfldSaleProductID
                    ' SqlClient treats a parameter whose Value is Nothing as not supplied and
                    ' rejects the command. For that reason Nothing is replaced with DBNull.Value,
                    ' which writes SQL NULL.
                    If strfldSaleProductCode Is Nothing Then
                        scCommand.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = strfldSaleProductCode
                    End If
                    ' Weight is sent as Money, which keeps four decimal places. A weight such as
                    ' 1.23456 therefore cannot be stored with all its digits.
                    scCommand.Parameters.Add("@fldSaleProductWeight", SqlDbType.Money).Value = decfldSaleProductWeight
                    scCommand.Parameters.Add("@fldSaleProductPrice", SqlDbType.Money).Value = decfldSaleProductPrice
                    scCommand.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int).Value = intfldSaleProductQuantity
                    scCommand.Parameters.Add("@fldSaleProductDescription", SqlDbType.VarChar).Value = strfldSaleProductDescription
                    ' An empty Nullable becomes DBNull. A Nullable that has a value is boxed as
                    ' its plain Decimal, so the Money parameter receives an ordinary number.
                    If Not decfldSaleProductTax.HasValue Then
                        scCommand.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = decfldSaleProductTax
                    End If
                    If Not decfldSaleProductPriceOrg.HasValue Then
                        scCommand.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = decfldSaleProductPriceOrg
                    End If
                    If Not decfldSaleProductPricePerUnit.HasValue Then
                        scCommand.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = decfldSaleProductPricePerUnit
                    End If
                    If Not blnfldSaleProductManualWeight.HasValue Then
                        scCommand.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = blnfldSaleProductManualWeight
                    End If
                    ' ManualPrice is a plain Boolean rather than a Nullable, so this column is
                    ' always written as 0 or 1 and never as NULL.
                    scCommand.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit).Value = blnfldSaleProductManualPrice
                    If Not blnfldSaleProductWeightBased.HasValue Then
                        scCommand.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = blnfldSaleProductWeightBased
                    End If
                    If Not decfldSaleProductCostPrice.HasValue Then
                        scCommand.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = decfldSaleProductCostPrice
                    End If
                    If Not intGiftCardID.HasValue Then
                        scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
                    End If
                    If strScannedBarcode Is Nothing Then
                        scCommand.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = strScannedBarcode
                    End If
                    If Not blnIsWeightCalculated.HasValue Then
                        scCommand.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = blnIsWeightCalculated
                    End If
                    If Not intParentSaleProductID.HasValue Then
                        scCommand.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = intParentSaleProductID
                    End If
                    ' Both kit IDs are Nullable Guids sent as UniqueIdentifier, using the same
                    ' HasValue test as the numeric and Boolean columns.
                    If Not guidPosKitItemID.HasValue Then
                        scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
                    End If
                    If Not guidPosKitID.HasValue Then
                        scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
                    End If
                    ' Notes is the one text column sent as NVarChar, so it carries Unicode text.
                    ' The other string parameters are VarChar, which sends non-Unicode text.
                    If strNotes Is Nothing Then
                        scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                    End If
                    If Not blnIsSpecial.HasValue Then
                        scCommand.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = blnIsSpecial
                    End If
                    If Not decPriceBreakPricePerUnitIncTax.HasValue Then
                        scCommand.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = decPriceBreakPricePerUnitIncTax
                    End If
                    If Not decPriceBreakTaxPerItem.HasValue Then
                        scCommand.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = decPriceBreakTaxPerItem
                    End If
                    If Not blnTaxable.HasValue Then
                        scCommand.Parameters.Add("@Taxable", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@Taxable", SqlDbType.Bit).Value = blnTaxable
                    End If
                    If strProductPLU Is Nothing Then
                        scCommand.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = strProductPLU
                    End If
                    If Not blnPrinted.HasValue Then
                        scCommand.Parameters.Add("@Printed", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@Printed", SqlDbType.Bit).Value = blnPrinted
                    End If
                    If strGiftCardCode Is Nothing Then
                        scCommand.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = strGiftCardCode
                    End If
                    If Not blnIsPriceBreak.HasValue Then
                        scCommand.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = blnIsPriceBreak
                    End If

                    ' The affected-row count is discarded. Zero rows (no match) and one row both
                    ' return normally.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is caught first so that an abort is logged and then passed
                ' on as is. The general handler below would otherwise wrap it in an
                ' ApplicationException.
                objTrace.Exception(ex)

                ' A bare Throw re-raises the original exception and keeps its stack trace.
                Throw
            Catch ex As Exception
                ' Every other failure is traced before wrapping, so the log records the original
                ' exception type and stack.
                objTrace.Exception(ex)

                ' The original message is appended to a fixed prefix, and the exception is kept as
                ' InnerException. For example, a SqlException whose message is "Timeout expired"
                ' becomes an ApplicationException whose message ends with ": Timeout expired", and
                ' callers can still reach the SqlException through InnerException.
                Throw New ApplicationException("clsDbSalesProducts.Update: Error updating record in table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same update, but every value, keys included, is read from drRow by the class's FieldName
    ''' constants. Each value goes straight into its parameter with no Nothing or HasValue handling,
    ''' so whatever the row's indexer returns for a column is what gets sent.
    ''' </summary>
    Friend Shared Sub Update( _
                        ByVal scConnection As SqlConnection, _
                        ByVal drRow As clsDbSalesProducts.clsDrSalesProducts _
                    )

        Using objTrace As New TraceObject()
            Try
                ' The text is identical to the first overload's statement. The parameter names
                ' below must stay in step with it, because any placeholder left without a
                ' parameter makes the command fail.
                Const strSql As String = "UPDATE [SalesProducts] SET [fldSaleProductCode] = @fldSaleProductCode, [fldSaleProductWeight] = @fldSaleProductWeight, [fldSaleProductPrice] = @fldSaleProductPrice, [fldSaleProductQuantity] = @fldSaleProductQuantity, [fldSaleProductDescription] = @fldSaleProductDescription, [fldSaleProductTax] = @fldSaleProductTax, [fldSaleProductPriceOrg] = @fldSaleProductPriceOrg, [fldSaleProductPricePerUnit] = @fldSaleProductPricePerUnit, [fldSaleProductManualWeight] = @fldSaleProductManualWeight, [fldSaleProductManualPrice] = @fldSaleProductManualPrice, [fldSaleProductWeightBased] = @fldSaleProductWeightBased, [fldSaleProductCostPrice] = @fldSaleProductCostPrice, [GiftCardID] = @GiftCardID, [ScannedBarcode] = @ScannedBarcode, [IsWeightCalculated] = @IsWeightCalculated, [ParentSaleProductID] = @ParentSaleProductID, [PosKitItemID] = @PosKitItemID, [PosKitID] = @PosKitID, [Notes] = @Notes, [IsSpecial] = @IsSpecial, [PriceBreakPricePerUnitIncTax] = @PriceBreakPricePerUnitIncTax, [PriceBreakTaxPerItem] = @PriceBreakTaxPerItem, [Taxable] = @Taxable, [ProductPLU] = @ProductPLU, [Printed] = @Printed, [GiftCardCode] = @GiftCardCode, [IsPriceBreak] = @IsPriceBreak WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60

                    ' The WHERE keys come from the row as well, so the row must hold the key
                    ' values of the database record it is meant to overwrite.
                    scCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                    scCommand.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = drRow(FieldNamefldSaleProductID)
                    scCommand.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleProductCode)
                    scCommand.Parameters.Add("@fldSaleProductWeight", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductWeight)
                    scCommand.Parameters.Add("@fldSaleProductPrice", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPrice)
                    scCommand.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int).Value = drRow(FieldNamefldSaleProductQuantity)
                    scCommand.Parameters.Add("@fldSaleProductDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleProductDescription)
                    scCommand.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductTax)
                    scCommand.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPriceOrg)
                    scCommand.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPricePerUnit)
                    scCommand.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductManualWeight)
                    scCommand.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductManualPrice)
                    scCommand.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductWeightBased)
                    scCommand.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductCostPrice)
                    scCommand.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = drRow(FieldNameGiftCardID)
                    scCommand.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = drRow(FieldNameScannedBarcode)
                    scCommand.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = drRow(FieldNameIsWeightCalculated)
                    scCommand.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = drRow(FieldNameParentSaleProductID)
                    scCommand.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
                    scCommand.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
                    scCommand.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow(FieldNameNotes)
                    scCommand.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = drRow(FieldNameIsSpecial)
                    scCommand.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = drRow(FieldNamePriceBreakPricePerUnitIncTax)
                    scCommand.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = drRow(FieldNamePriceBreakTaxPerItem)
                    scCommand.Parameters.Add("@Taxable", SqlDbType.Bit).Value = drRow(FieldNameTaxable)
                    scCommand.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = drRow(FieldNameProductPLU)
                    scCommand.Parameters.Add("@Printed", SqlDbType.Bit).Value = drRow(FieldNamePrinted)
                    scCommand.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = drRow(FieldNameGiftCardCode)
                    scCommand.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = drRow(FieldNameIsPriceBreak)

                    ' As in the first overload, no check is made that a row was actually matched.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Same abort handling as the first overload: trace it, then rethrow it unchanged.
                objTrace.Exception(ex)

                Throw
            Catch ex As Exception
                objTrace.Exception(ex)

                ' The prefix names Update without saying which overload raised the error.
                Throw New ApplicationException("clsDbSalesProducts.Update: Error updating record in table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial update. Only the columns named by the given parameters are written, and every other
    ''' column keeps its current value. Each parameter name, minus its leading '@', must equal a
    ''' SalesProducts column name, because it becomes both the column and its placeholder.
    ''' </summary>
    Friend Shared Sub Update( _
                        ByVal scConnection As SqlConnection, _
                        ByVal lngfldSaleID As Long, _
                        ByVal intfldSaleProductID As Integer, _
                        ByVal ParamArray aspParams As SqlParameter() _
                    )

        Using objTrace As New TraceObject()
            Try
                ' Collects one "[column] = @column" fragment per parameter, in the order the
                ' parameters were passed.
                Dim lstCtrl As New Generic.List(Of String)
                Dim strSql As String

                For Each spParameter As SqlParameter In aspParams
                    ' Checked before any SQL is built. A name such as "Printed" is rejected,
                    ' because without the '@' the fragment would not form a valid placeholder.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    ' For example, "@Printed" yields "[Printed] = @Printed". TrimStart removes
                    ' every leading '@', so "@@x" would produce the column name "x" but keep the
                    ' placeholder "@@x".
                    lstCtrl.Add("[" & spParameter.ParameterName.TrimStart("@"c) & "] = " & spParameter.ParameterName)
                Next
                ' With "@Printed" and "@Notes" this gives "UPDATE [SalesProducts] SET [Printed] =
                ' @Printed, [Notes] = @Notes WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID]
                ' = @fldSaleProductID". With no parameters, SET is followed directly by WHERE, the
                ' server rejects the statement, and the error comes back wrapped by the handler
                ' below.
                strSql = "UPDATE [SalesProducts] SET " & String.Join(", ", lstCtrl.ToArray()) & " WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60

                    ' The key parameters are added before the caller's, using the same types as
                    ' the other overloads.
                    scCommand.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                    scCommand.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = intfldSaleProductID
                    ' The caller's SqlParameter objects are attached as given, with their own
                    ' types and values. A NULL must therefore be passed as DBNull.Value, since a
                    ' Nothing value counts as not supplied.
                    scCommand.Parameters.AddRange(aspParams)

                    ' The statement runs only after validation has passed for every parameter, so
                    ' a badly named parameter aborts before anything reaches the server.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Abort handling is the same as in the other overloads.
                objTrace.Exception(ex)

                Throw
            Catch ex As Exception
                objTrace.Exception(ex)

                ' This wraps the '@' validation failure as well. That ApplicationException becomes
                ' the InnerException of a second ApplicationException, and its message is repeated
                ' after the prefix.
                Throw New ApplicationException("clsDbSalesProducts.Update: Error updating record in table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
