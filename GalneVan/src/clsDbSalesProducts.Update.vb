' Three overloads of Update write new values into one row of the SalesProducts table, found by the
' pair of sale ID and sale product ID. The first takes every column as a typed argument and turns
' Nothing strings and empty nullables into DBNull. The second reads the same columns from a row
' object, using field-name members. The third builds its SET list only from the SqlParameter
' objects the caller passes. Each overload opens its own connection from g_strConnectionString and
' runs one parameterized UPDATE with a 60-second timeout. On failure it records the exception on a
' trace object and throws an ApplicationException, except that thread aborts are rethrown
' unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesProducts

    ''' <summary>
    ''' Overwrites all 27 non-key columns of the row at once, so a caller that wants to change one
    ''' field must still pass the current values of all the others. If no row has this sale ID and
    ''' sale product ID, nothing is changed and no error is raised.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldSaleID As Long, _
                             ByVal intfldSaleProductID As Integer, _
                             ByVal strfldSaleProductCode As String, _
                             ByVal decfldSaleProductWeight As Decimal, _
                             ByVal decfldSaleProductPrice As Decimal, _
                             ByVal intfldSaleProductQuantity As Integer, _
                             ByVal strfldSaleProductDescription As String, _
                             ByVal decfldSaleProductTax As Decimal?, _
                             ByVal decfldSaleProductPriceOrg As Decimal?, _
                             ByVal decfldSaleProductPricePerUnit As Decimal?, _
                             ByVal blnfldSaleProductManualWeight As Boolean?, _
                             ByVal blnfldSaleProductManualPrice As Boolean, _
                             ByVal blnfldSaleProductWeightBased As Boolean?, _
                             ByVal decfldSaleProductCostPrice As Decimal?, _
                             ByVal intGiftCardID As Integer?, _
                             ByVal strScannedBarcode As String, _
                             ByVal blnIsWeightCalculated As Boolean?, _
                             ByVal intParentSaleProductID As Integer?, _
                             ByVal guidPosKitItemID As Guid?, _
                             ByVal guidPosKitID As Guid?, _
                             ByVal strNotes As String, _
                             ByVal blnIsSpecial As Boolean?, _
                             ByVal decPriceBreakPricePerUnitIncTax As Decimal?, _
                             ByVal decPriceBreakTaxPerItem As Decimal?, _
                             ByVal blnTaxable As Boolean?, _
                             ByVal strProductPLU As String, _
                             ByVal blnPrinted As Boolean?, _
                             ByVal strGiftCardCode As String, _
                             ByVal blnIsPriceBreak As Boolean?)

        ' The Using for the trace object encloses the whole Try, so objTrace is still in scope
        ' inside both Catch handlers, and it is disposed after they rethrow.
        Using objTrace As New modPerformance.TraceObject()
            Try
                ' Every @name in this text must get a matching parameter below, or the server
                ' rejects the statement. Keep this column list and the parameter block in step
                ' when adding a column.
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
                    "WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

                ' A new connection is opened for each call. If Open or the command throws, the
                ' Using still disposes the connection before the Catch handlers run.
                Using objConn As New SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New System.Data.SqlClient.SqlCommand(strSql, objConn)
                        objCmd.CommandTimeout = 60 ' Override default command timeout of 30 seconds
                        ' The two key parameters are typed BigInt and Int to match the Long and
                        ' Integer arguments that feed the WHERE clause.
                        objCmd.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                        objCmd.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = intfldSaleProductID
                        ' A Nothing string is sent as DBNull.Value, which stores NULL in the
                        ' column. Any other string, including a zero-length one, is stored as
                        ' given.
                        If strfldSaleProductCode Is Nothing Then
                            objCmd.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = strfldSaleProductCode
                        End If
                        ' Weight, price and quantity are plain value types, so they are always
                        ' written as values and these columns can never be set to NULL through
                        ' this overload.
                        objCmd.Parameters.Add("@fldSaleProductWeight", SqlDbType.Money).Value = decfldSaleProductWeight
                        objCmd.Parameters.Add("@fldSaleProductPrice", SqlDbType.Money).Value = decfldSaleProductPrice
                        objCmd.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int).Value = intfldSaleProductQuantity
                        ' Description is assigned directly, without the Nothing test used for the
                        ' other string arguments.
                        objCmd.Parameters.Add("@fldSaleProductDescription", SqlDbType.VarChar).Value = strfldSaleProductDescription
                        ' Nullable pattern used for the rest of the list: an empty Decimal?,
                        ' Boolean?, Integer? or Guid? becomes DBNull.Value. A filled one is boxed
                        ' as its underlying value, so the parameter receives a Decimal, Boolean,
                        ' Integer or Guid and never the Nullable wrapper.
                        If Not decfldSaleProductTax.HasValue Then
                            objCmd.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = decfldSaleProductTax
                        End If
                        If Not decfldSaleProductPriceOrg.HasValue Then
                            objCmd.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = decfldSaleProductPriceOrg
                        End If
                        If Not decfldSaleProductPricePerUnit.HasValue Then
                            objCmd.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = decfldSaleProductPricePerUnit
                        End If
                        If Not blnfldSaleProductManualWeight.HasValue Then
                            objCmd.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = blnfldSaleProductManualWeight
                        End If
                        ' ManualPrice is a non-nullable Boolean, unlike the other flags, so it is
                        ' always written as 1 or 0 and never as NULL.
                        objCmd.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit).Value = blnfldSaleProductManualPrice
                        If Not blnfldSaleProductWeightBased.HasValue Then
                            objCmd.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = blnfldSaleProductWeightBased
                        End If
                        ' Cost price follows the same rule as tax and original price: NULL when
                        ' the caller has no value, otherwise sent as Money.
                        If Not decfldSaleProductCostPrice.HasValue Then
                            objCmd.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = decfldSaleProductCostPrice
                        End If
                        If Not intGiftCardID.HasValue Then
                            objCmd.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
                        End If
                        ' Barcode, PLU and gift card code go as VarChar, and notes go as NVarChar,
                        ' each with the same Nothing-to-NULL handling as the product code.
                        If strScannedBarcode Is Nothing Then
                            objCmd.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = strScannedBarcode
                        End If
                        If Not blnIsWeightCalculated.HasValue Then
                            objCmd.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = blnIsWeightCalculated
                        End If
                        If Not intParentSaleProductID.HasValue Then
                            objCmd.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = intParentSaleProductID
                        End If
                        ' The kit identifiers are sent as UniqueIdentifier, so a filled Guid?
                        ' reaches the column unchanged.
                        If Not guidPosKitItemID.HasValue Then
                            objCmd.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
                        End If
                        If Not guidPosKitID.HasValue Then
                            objCmd.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
                        End If
                        ' Notes is the only text parameter typed NVarChar, so characters outside
                        ' the server's non-Unicode code page reach the column as written.
                        If strNotes Is Nothing Then
                            objCmd.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                        End If
                        If Not blnIsSpecial.HasValue Then
                            objCmd.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = blnIsSpecial
                        End If
                        ' The two price-break amounts are independent nullables. Either one can be
                        ' NULL while the other holds a value, and the IsPriceBreak flag below is
                        ' written separately.
                        If Not decPriceBreakPricePerUnitIncTax.HasValue Then
                            objCmd.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = decPriceBreakPricePerUnitIncTax
                        End If
                        If Not decPriceBreakTaxPerItem.HasValue Then
                            objCmd.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = decPriceBreakTaxPerItem
                        End If
                        If Not blnTaxable.HasValue Then
                            objCmd.Parameters.Add("@Taxable", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@Taxable", SqlDbType.Bit).Value = blnTaxable
                        End If
                        If strProductPLU Is Nothing Then
                            objCmd.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = strProductPLU
                        End If
                        If Not blnPrinted.HasValue Then
                            objCmd.Parameters.Add("@Printed", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@Printed", SqlDbType.Bit).Value = blnPrinted
                        End If
                        If strGiftCardCode Is Nothing Then
                            objCmd.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = strGiftCardCode
                        End If
                        If Not blnIsPriceBreak.HasValue Then
                            objCmd.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            objCmd.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = blnIsPriceBreak
                        End If
                        ' The affected-row count that ExecuteNonQuery returns is ignored, so a
                        ' caller cannot tell from this method whether the row existed.
                        objCmd.ExecuteNonQuery()
                    End Using
                    ' Close runs only on the success path. When an exception is thrown, the
                    ' enclosing Using disposes the connection.
                    objConn.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' This handler must stay before the general Exception handler.
                ' ThreadAbortException derives from Exception, so otherwise it would be wrapped
                ' instead of propagating as an abort.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The wrapped error keeps the original as InnerException and prefixes its message.
                ' A command timeout, for example, surfaces as "clsDbSalesProducts.Update: Error
                ' updating record in table "SalesProducts": " followed by the SqlClient timeout
                ' text.
                Throw New ApplicationException("clsDbSalesProducts.Update: Error updating record in table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same statement and parameter types as the typed overload, but every value comes straight
    ''' from drRow through its field-name members. Nothing here converts missing values, so any
    ''' column meant to be NULL must already hold DBNull.Value in the row.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDbSalesProducts.clsDrSalesProducts)
        Using objTrace As New modPerformance.TraceObject()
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
                    "WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

                Using objConn As New SqlConnection(g_strConnectionString)
                    objConn.Open()
                    ' Only the value source differs from the typed overload. The timeout,
                    ' connection lifetime and error handling are the same.
                    Using objCmd As New System.Data.SqlClient.SqlCommand(strSql, objConn)
                        objCmd.CommandTimeout = 60 ' Override default command timeout of 30 seconds
                        ' Each SqlDbType is still declared explicitly, so SqlClient converts the
                        ' object the row returns to that type. For example, a Decimal under the
                        ' Money weight column is sent as Money, not inferred from the object.
                        objCmd.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                        objCmd.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = drRow(FieldNamefldSaleProductID)
                        ' The product code, description, notes and the other text fields are
                        ' passed exactly as the row holds them, NULLs included. This differs from
                        ' the typed overload, which decides NULL from a Nothing test.
                        objCmd.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleProductCode)
                        objCmd.Parameters.Add("@fldSaleProductWeight", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductWeight)
                        objCmd.Parameters.Add("@fldSaleProductPrice", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPrice)
                        objCmd.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int).Value = drRow(FieldNamefldSaleProductQuantity)
                        objCmd.Parameters.Add("@fldSaleProductDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleProductDescription)
                        objCmd.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductTax)
                        objCmd.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPriceOrg)
                        objCmd.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPricePerUnit)
                        objCmd.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductManualWeight)
                        ' ManualPrice is read like every other field here, so whether it can be
                        ' NULL depends on the row, not on a Boolean argument as in the typed
                        ' overload.
                        objCmd.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductManualPrice)
                        objCmd.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductWeightBased)
                        objCmd.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductCostPrice)
                        objCmd.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = drRow(FieldNameGiftCardID)
                        objCmd.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = drRow(FieldNameScannedBarcode)
                        objCmd.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = drRow(FieldNameIsWeightCalculated)
                        objCmd.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = drRow(FieldNameParentSaleProductID)
                        objCmd.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
                        objCmd.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
                        objCmd.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow(FieldNameNotes)
                        objCmd.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = drRow(FieldNameIsSpecial)
                        objCmd.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = drRow(FieldNamePriceBreakPricePerUnitIncTax)
                        objCmd.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = drRow(FieldNamePriceBreakTaxPerItem)
                        objCmd.Parameters.Add("@Taxable", SqlDbType.Bit).Value = drRow(FieldNameTaxable)
                        objCmd.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = drRow(FieldNameProductPLU)
                        objCmd.Parameters.Add("@Printed", SqlDbType.Bit).Value = drRow(FieldNamePrinted)
                        objCmd.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = drRow(FieldNameGiftCardCode)
                        objCmd.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = drRow(FieldNameIsPriceBreak)
                        ' As in the typed overload, the affected-row count is ignored, so a sale
                        ' product that no longer exists is not reported.
                        objCmd.ExecuteNonQuery()
                    End Using
                    objConn.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSalesProducts.Update: Error updating record in table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Partial update: only the columns named by the passed parameters are changed. Each parameter
    ''' name without its leading @ must be a SalesProducts column name, because it is written into
    ''' the SQL text as the column. With no parameters the SET list is empty, so the server rejects
    ''' the statement and the caller gets the wrapped ApplicationException.
    ''' </summary>
    Friend Shared Sub Update(ByVal lngfldSaleID As Long, _
                             ByVal intfldSaleProductID As Integer, _
                             ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject()
            ' These locals are declared outside the Try because only the clause list and SQL text
            ' are built before the connection opens.
            Dim strSql As String
            Dim colClauses As New Generic.List(Of String)

            Try
                ' Names are checked before any connection is opened, so a bad name costs no
                ' database round trip.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' This exception is raised inside the Try, so the general handler below
                        ' wraps it again. A parameter named "Notes" ends up as
                        ' "clsDbSalesProducts.Update: Error updating record in table
                        ' "SalesProducts": Parameter name missing leading '@'. Parameter: Notes".
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The clause reuses the parameter name on both sides: "@Printed" becomes
                    ' "[Printed] = @Printed". Whatever value and SqlDbType the caller set on that
                    ' parameter is what the column receives.
                    colClauses.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With parameters "@Notes" and "@Printed" this yields "UPDATE [SalesProducts] SET
                ' [Notes] = @Notes, [Printed] = @Printed WHERE [fldSaleID] = @fldSaleID AND
                ' [fldSaleProductID] = @fldSaleProductID".
                strSql = "UPDATE [SalesProducts] SET " & String.Join(", ", colClauses.ToArray()) & " " & _
                    "WHERE [fldSaleID] = @fldSaleID AND [fldSaleProductID] = @fldSaleProductID"

                Using objConn As New SqlConnection(g_strConnectionString)
                    objConn.Open()
                    Using objCmd As New System.Data.SqlClient.SqlCommand(strSql, objConn)
                        objCmd.CommandTimeout = 60 ' Override default command timeout of 30 seconds
                        ' The key parameters are added here under fixed names, so callers must not
                        ' pass parameters named @fldSaleID or @fldSaleProductID of their own.
                        objCmd.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                        objCmd.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = intfldSaleProductID
                        ' AddRange adds the caller's own SqlParameter instances to this command's
                        ' collection, keeping their types and values, DBNull included. An instance
                        ' that already belongs to another command's collection is refused by
                        ' SqlClient, and that error is wrapped like any other.
                        objCmd.Parameters.AddRange(aspParams)
                        objCmd.ExecuteNonQuery()
                    End Using
                    ' The connection is closed explicitly only when the update succeeds. On
                    ' failure, disposal by the Using closes it.
                    objConn.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                ' Placed before the general handler so an abort is rethrown as itself rather than
                ' wrapped. It is recorded on the trace object first, like every other error.
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every error from this overload, including the name check above and server errors
                ' from unknown column names, reaches the caller as an ApplicationException with
                ' the original as InnerException.
                Throw New ApplicationException("clsDbSalesProducts.Update: Error updating record in table ""SalesProducts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
