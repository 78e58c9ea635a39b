' Writes one row to the SalesProducts table in SQL Server, either from 29 separate arguments
' (Insert) or from a clsDrSalesProducts row read by column name (InsertManualKeys). Both methods
' use the same INSERT text and the same steps: open a connection from g_strConnectionString, bind
' one typed parameter per column, execute, then close. The public constants pair each column name
' with the SqlDbType used for it. InsertManualKeys reads row values through the name constants,
' while both methods write the parameter types out literally. Any failure is reported to a
' TraceObject and rethrown, wrapped in an ApplicationException unless it is a thread abort.
Partial Public NotInheritable Class clsDbSalesProducts
    
#Region "Field Definitions"
    
    ''' <summary>
    ''' Each FieldName constant is the exact column name, and InsertManualKeys also uses it as the
    ''' key into drRow. Changing its text changes which row column is read, but not the SQL, whose
    ''' column list is written out separately.
    ''' </summary>
    Public Const FieldNamefldSaleID As String = "fldSaleID"
    ''' <summary>
    ''' The paired FieldType constant records the SqlDbType for the column. The insert methods
    ''' repeat these types literally rather than reading the constants, so a type change here has to
    ''' be made in both methods as well.
    ''' </summary>
    Public Const FieldTypefldSaleID As SqlDbType = SqlDbType.BigInt
    
    ''' <summary>
    ''' Int maps to a VB Integer, unlike the BigInt sale ID above, which maps to Long.
    ''' </summary>
    Public Const FieldNamefldSaleProductID As String = "fldSaleProductID"
    Public Const FieldTypefldSaleProductID As SqlDbType = SqlDbType.Int
    
    Public Const FieldNamefldSaleProductCode As String = "fldSaleProductCode"
    ''' <summary>
    ''' VarChar is non-Unicode, so characters outside the column's code page may not be stored as
    ''' typed, unlike Notes, which is NVarChar.
    ''' </summary>
    Public Const FieldTypefldSaleProductCode As SqlDbType = SqlDbType.VarChar
    
    Public Const FieldNamefldSaleProductWeight As String = "fldSaleProductWeight"
    ''' <summary>
    ''' Money keeps four decimal places, so a weight such as 1.23456 cannot be stored exactly.
    ''' </summary>
    Public Const FieldTypefldSaleProductWeight As SqlDbType = SqlDbType.Money
    
    Public Const FieldNamefldSaleProductPrice As String = "fldSaleProductPrice"
    Public Const FieldTypefldSaleProductPrice As SqlDbType = SqlDbType.Money
    
    Public Const FieldNamefldSaleProductQuantity As String = "fldSaleProductQuantity"
    Public Const FieldTypefldSaleProductQuantity As SqlDbType = SqlDbType.Int
    
    Public Const FieldNamefldSaleProductDescription As String = "fldSaleProductDescription"
    Public Const FieldTypefldSaleProductDescription As SqlDbType = SqlDbType.VarChar
    
    Public Const FieldNamefldSaleProductTax As String = "fldSaleProductTax"
    Public Const FieldTypefldSaleProductTax As SqlDbType = SqlDbType.Money
    
    Public Const FieldNamefldSaleProductPriceOrg As String = "fldSaleProductPriceOrg"
    Public Const FieldTypefldSaleProductPriceOrg As SqlDbType = SqlDbType.Money
    
    Public Const FieldNamefldSaleProductPricePerUnit As String = "fldSaleProductPricePerUnit"
    Public Const FieldTypefldSaleProductPricePerUnit As SqlDbType = SqlDbType.Money
    
    Public Const FieldNamefldSaleProductManualWeight As String = "fldSaleProductManualWeight"
    ''' <summary>
    ''' Bit columns take Boolean values, with True stored as 1 and False as 0. Through Insert, the
    ''' nullable Boolean? arguments can also store NULL.
    ''' </summary>
    Public Const FieldTypefldSaleProductManualWeight As SqlDbType = SqlDbType.Bit
    
    Public Const FieldNamefldSaleProductManualPrice As String = "fldSaleProductManualPrice"
    Public Const FieldTypefldSaleProductManualPrice As SqlDbType = SqlDbType.Bit
    
    Public Const FieldNamefldSaleProductWeightBased As String = "fldSaleProductWeightBased"
    Public Const FieldTypefldSaleProductWeightBased As SqlDbType = SqlDbType.Bit
    
    Public Const FieldNamefldSaleProductCostPrice As String = "fldSaleProductCostPrice"
    Public Const FieldTypefldSaleProductCostPrice As SqlDbType = SqlDbType.Money
    
    Public Const FieldNameGiftCardID As String = "GiftCardID"
    Public Const FieldTypeGiftCardID As SqlDbType = SqlDbType.Int
    
    Public Const FieldNameScannedBarcode As String = "ScannedBarcode"
    Public Const FieldTypeScannedBarcode As SqlDbType = SqlDbType.VarChar
    
    Public Const FieldNameIsWeightCalculated As String = "IsWeightCalculated"
    Public Const FieldTypeIsWeightCalculated As SqlDbType = SqlDbType.Bit
    
    Public Const FieldNameParentSaleProductID As String = "ParentSaleProductID"
    Public Const FieldTypeParentSaleProductID As SqlDbType = SqlDbType.Int
    
    Public Const FieldNamePosKitItemID As String = "PosKitItemID"
    ''' <summary>
    ''' UniqueIdentifier columns take .NET Guid values.
    ''' </summary>
    Public Const FieldTypePosKitItemID As SqlDbType = SqlDbType.UniqueIdentifier
    
    Public Const FieldNamePosKitID As String = "PosKitID"
    Public Const FieldTypePosKitID As SqlDbType = SqlDbType.UniqueIdentifier
    
    Public Const FieldNameNotes As String = "Notes"
    ''' <summary>
    ''' NVarChar keeps Unicode text, so notes are not limited to one code page like the VarChar
    ''' columns.
    ''' </summary>
    Public Const FieldTypeNotes As SqlDbType = SqlDbType.NVarChar
    
    Public Const FieldNameIsSpecial As String = "IsSpecial"
    Public Const FieldTypeIsSpecial As SqlDbType = SqlDbType.Bit
    
    Public Const FieldNamePriceBreakPricePerUnitIncTax As String = "PriceBreakPricePerUnitIncTax"
    Public Const FieldTypePriceBreakPricePerUnitIncTax As SqlDbType = SqlDbType.Money
    
    Public Const FieldNamePriceBreakTaxPerItem As String = "PriceBreakTaxPerItem"
    Public Const FieldTypePriceBreakTaxPerItem As SqlDbType = SqlDbType.Money
    
    Public Const FieldNameTaxable As String = "Taxable"
    Public Const FieldTypeTaxable As SqlDbType = SqlDbType.Bit
    
    Public Const FieldNameProductPLU As String = "ProductPLU"
    Public Const FieldTypeProductPLU As SqlDbType = SqlDbType.VarChar
    
    Public Const FieldNamePrinted As String = "Printed"
    Public Const FieldTypePrinted As SqlDbType = SqlDbType.Bit
    
    Public Const FieldNameGiftCardCode As String = "GiftCardCode"
    Public Const FieldTypeGiftCardCode As SqlDbType = SqlDbType.VarChar
    
    Public Const FieldNameIsPriceBreak As String = "IsPriceBreak"
    Public Const FieldTypeIsPriceBreak As SqlDbType = SqlDbType.Bit
    
#End Region
    
    ''' <summary>
    '''  Inserts a record into the "SalesProducts" table.
    ''' </summary>
    Friend Shared Sub Insert(
      ByVal lngfldSaleID As Long, 
      ByVal intfldSaleProductID As Integer, 
      ByVal strfldSaleProductCode As String, 
      ByVal decfldSaleProductWeight As Decimal, 
      ByVal decfldSaleProductPrice As Decimal, 
      ByVal intfldSaleProductQuantity As Integer, 
      ByVal strfldSaleProductDescription As String, 
      ByVal decfldSaleProductTax As Decimal?, 
      ByVal decfldSaleProductPriceOrg As Decimal?, 
      ByVal decfldSaleProductPricePerUnit As Decimal?, 
      ByVal blnfldSaleProductManualWeight As Boolean?, 
      ByVal blnfldSaleProductManualPrice As Boolean, 
      ByVal blnfldSaleProductWeightBased As Boolean?, 
      ByVal decfldSaleProductCostPrice As Decimal?, 
      ByVal intGiftCardID As Integer?, 
      ByVal strScannedBarcode As String, 
      ByVal blnIsWeightCalculated As Boolean?, 
      ByVal intParentSaleProductID As Integer?, 
      ByVal guidPosKitItemID As Guid?, 
      ByVal guidPosKitID As Guid?, 
      ByVal strNotes As String, 
      ByVal blnIsSpecial As Boolean?, 
      ByVal decPriceBreakPricePerUnitIncTax As Decimal?, 
      ByVal decPriceBreakTaxPerItem As Decimal?, 
      ByVal blnTaxable As Boolean?, 
      ByVal strProductPLU As String, 
      ByVal blnPrinted As Boolean?, 
      ByVal strGiftCardCode As String, 
      ByVal blnIsPriceBreak As Boolean?)
        
        ' The TraceObject lives for the whole call and is disposed when the call ends, whether the
        ' insert succeeds or throws. Both catch blocks report to it before rethrowing.
        Using objPerformance As New TraceObject
            Try
                
                ' The column list and the VALUES list must stay in the same order and count, 29
                ' each. Parameters are bound by name, so the order of the Add calls below does not
                ' matter, but every @name here needs exactly one matching Add.
                Const strSQL As String = "INSERT INTO [SalesProducts] ([fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak]) VALUES (@fldSaleID, @fldSaleProductID, @fldSaleProductCode, @fldSaleProductWeight, @fldSaleProductPrice, @fldSaleProductQuantity, @fldSaleProductDescription, @fldSaleProductTax, @fldSaleProductPriceOrg, @fldSaleProductPricePerUnit, @fldSaleProductManualWeight, @fldSaleProductManualPrice, @fldSaleProductWeightBased, @fldSaleProductCostPrice, @GiftCardID, @ScannedBarcode, @IsWeightCalculated, @ParentSaleProductID, @PosKitItemID, @PosKitID, @Notes, @IsSpecial, @PriceBreakPricePerUnitIncTax, @PriceBreakTaxPerItem, @Taxable, @ProductPLU, @Printed, @GiftCardCode, @IsPriceBreak)"
                
                ' A new connection is opened for every call, and nothing here starts a transaction
                ' across several inserts. The Using block closes the connection even if a later
                ' step throws.
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    ' If the server cannot be reached, Open throws and the general catch wraps
                    ' that error.
                    cn.Open()
                    
                    Using cmd As New SqlClient.SqlCommand(strSQL, cn)
                        ' Allows 60 seconds instead of the SqlCommand default of 30 before a
                        ' timeout exception is raised, which the general catch then wraps.
                        cmd.CommandTimeout = 60
                        '  Set SqlCommand parameters and values.
                        
                        cmd.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                        
                        ' Non-nullable arguments such as this Integer are always bound directly,
                        ' so Insert can never write NULL into these columns.
                        cmd.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = intfldSaleProductID
                        
                        ' A SqlParameter whose Value is Nothing counts as not supplied, and the
                        ' command would fail on the missing @fldSaleProductCode. So Nothing is
                        ' sent as DBNull.Value, which stores SQL NULL. An empty string is not
                        ' Nothing and is stored as an empty value.
                        If strfldSaleProductCode Is Nothing Then
                            cmd.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = strfldSaleProductCode
                        End If
                        
                        ' Weight is a plain Decimal and is always sent. Because of Money's four
                        ' decimal places, a value like 1.23456 does not reach the table exactly.
                        cmd.Parameters.Add("@fldSaleProductWeight", SqlDbType.Money).Value = decfldSaleProductWeight
                        
                        cmd.Parameters.Add("@fldSaleProductPrice", SqlDbType.Money).Value = decfldSaleProductPrice
                        
                        cmd.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int).Value = intfldSaleProductQuantity
                        
                        cmd.Parameters.Add("@fldSaleProductDescription", SqlDbType.VarChar).Value = strfldSaleProductDescription
                        
                        ' A Decimal? without a value boxes to Nothing, which would leave the
                        ' parameter unsent, so DBNull.Value is used instead. With a value, for
                        ' example 1.50, the boxed Decimal 1.50 is sent.
                        If Not decfldSaleProductTax.HasValue Then
                            cmd.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = decfldSaleProductTax
                        End If
                        
                        If Not decfldSaleProductPriceOrg.HasValue Then
                            cmd.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = decfldSaleProductPriceOrg
                        End If
                        
                        If Not decfldSaleProductPricePerUnit.HasValue Then
                            cmd.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = decfldSaleProductPricePerUnit
                        End If
                        
                        ' A Boolean? has three outcomes: no value stores NULL, True stores 1 and
                        ' False stores 0.
                        If Not blnfldSaleProductManualWeight.HasValue Then
                            cmd.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = blnfldSaleProductManualWeight
                        End If
                        
                        ' ManualPrice is a plain Boolean, so this column always receives 0 or 1
                        ' from Insert and never NULL.
                        cmd.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit).Value = blnfldSaleProductManualPrice
                        
                        If Not blnfldSaleProductWeightBased.HasValue Then
                            cmd.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = blnfldSaleProductWeightBased
                        End If
                        
                        If Not decfldSaleProductCostPrice.HasValue Then
                            cmd.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = decfldSaleProductCostPrice
                        End If
                        
                        ' The same HasValue pattern applies: NULL when the argument is empty,
                        ' otherwise the Integer as given.
                        If Not intGiftCardID.HasValue Then
                            cmd.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
                        End If
                        
                        If strScannedBarcode Is Nothing Then
                            cmd.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = strScannedBarcode
                        End If
                        
                        If Not blnIsWeightCalculated.HasValue Then
                            cmd.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = blnIsWeightCalculated
                        End If
                        
                        ' The parent ID is stored exactly as passed. No check here confirms that
                        ' it matches an existing sale product row.
                        If Not intParentSaleProductID.HasValue Then
                            cmd.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = intParentSaleProductID
                        End If
                        
                        ' A Guid? with a value is sent as a UniqueIdentifier, and one without a
                        ' value stores NULL.
                        If Not guidPosKitItemID.HasValue Then
                            cmd.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
                        End If
                        
                        If Not guidPosKitID.HasValue Then
                            cmd.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
                        End If
                        
                        ' Notes uses NVarChar, so any Unicode text passed is kept; Nothing becomes
                        ' NULL.
                        If strNotes Is Nothing Then
                            cmd.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
                        End If
                        
                        If Not blnIsSpecial.HasValue Then
                            cmd.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = blnIsSpecial
                        End If
                        
                        ' Both price-break amounts follow the nullable Money pattern and are
                        ' independent: either one can be NULL while the other has a value.
                        If Not decPriceBreakPricePerUnitIncTax.HasValue Then
                            cmd.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = decPriceBreakPricePerUnitIncTax
                        End If
                        
                        If Not decPriceBreakTaxPerItem.HasValue Then
                            cmd.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = decPriceBreakTaxPerItem
                        End If
                        
                        If Not blnTaxable.HasValue Then
                            cmd.Parameters.Add("@Taxable", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@Taxable", SqlDbType.Bit).Value = blnTaxable
                        End If
                        
                        ' The PLU follows the string rule: Nothing stores NULL and an empty string
                        ' stays empty.
                        If strProductPLU Is Nothing Then
                            cmd.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = strProductPLU
                        End If
                        
                        If Not blnPrinted.HasValue Then
                            cmd.Parameters.Add("@Printed", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@Printed", SqlDbType.Bit).Value = blnPrinted
                        End If
                        
                        ' The gift card code follows the same string rule and is bound separately
                        ' from the GiftCardID integer above.
                        If strGiftCardCode Is Nothing Then
                            cmd.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = strGiftCardCode
                        End If
                        
                        ' After this parameter, every @name in the statement has a value, so the
                        ' command can run.
                        If Not blnIsPriceBreak.HasValue Then
                            cmd.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmd.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = blnIsPriceBreak
                        End If
                        
                        ' Runs the INSERT and ignores the returned row count, so success means
                        ' only that SQL Server raised no error. Constraint violations surface as
                        ' exceptions that the general catch wraps.
                        cmd.ExecuteNonQuery()
                        
                    End Using
                    
                    ' Closes the connection before the Using block disposes it. On an exception
                    ' path only the disposal runs, and that also closes the connection.
                    cn.Close()
                End Using
                
            Catch exThread As Threading.ThreadAbortException
                ' The thread abort is caught first so that it is logged, then rethrown unchanged
                ' with its type and stack trace rather than wrapped. This catch must stay above
                ' the general one, which would otherwise take it.
                objPerformance.Exception(exThread)
                Throw
                
            Catch ex As Exception
                objPerformance.Exception(ex)
                ' Every other failure, including connection, timeout, conversion and SQL errors,
                ' becomes an ApplicationException. Its message includes the original text, and the
                ' original exception is kept as InnerException.
                Throw New ApplicationException("clsDbSalesProducts.Insert: Error inserting record to table ""SalesProducts"": " & ex.Message, ex)
                
            End Try
        End Using
    End Sub
    
    ''' <summary>
    '''  Inserts a record from a clsDrSalesProducts row into the "SalesProducts" table.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(drRow As clsDrSalesProducts)
        ' The TraceObject has the same lifetime and role as in Insert.
        Using objPerformance As New TraceObject
            Try
                
                ' The statement is identical to Insert's, and the two must be changed together if
                ' a column is added or renamed.
                Const strSQL As String = "INSERT INTO [SalesProducts] ([fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak]) VALUES (@fldSaleID, @fldSaleProductID, @fldSaleProductCode, @fldSaleProductWeight, @fldSaleProductPrice, @fldSaleProductQuantity, @fldSaleProductDescription, @fldSaleProductTax, @fldSaleProductPriceOrg, @fldSaleProductPricePerUnit, @fldSaleProductManualWeight, @fldSaleProductManualPrice, @fldSaleProductWeightBased, @fldSaleProductCostPrice, @GiftCardID, @ScannedBarcode, @IsWeightCalculated, @ParentSaleProductID, @PosKitItemID, @PosKitID, @Notes, @IsSpecial, @PriceBreakPricePerUnitIncTax, @PriceBreakTaxPerItem, @Taxable, @ProductPLU, @Printed, @GiftCardCode, @IsPriceBreak)"
                
                ' As in Insert, each call gets its own connection, which the Using block closes on
                ' success or failure.
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    
                    Using cmd As New SqlClient.SqlCommand(strSQL, cn)
                        ' Uses the same 60-second timeout as Insert.
                        cmd.CommandTimeout = 60
                        '  Set SqlCommand parameters and values.
                        
                        cmd.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                        
                        ' Each value is read from drRow by its FieldName constant and sent as
                        ' returned, with no Nothing or HasValue checks. A NULL column must
                        ' therefore come back as DBNull.Value, since a Nothing would leave the
                        ' parameter unsent.
                        cmd.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = drRow(FieldNamefldSaleProductID)
                        
                        ' The SqlDbType is fixed here, so the row's value is converted to VarChar
                        ' when the command runs. A value that cannot be converted raises an
                        ' exception that the general catch wraps.
                        cmd.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleProductCode)
                        
                        cmd.Parameters.Add("@fldSaleProductWeight", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductWeight)
                        
                        cmd.Parameters.Add("@fldSaleProductPrice", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPrice)
                        
                        cmd.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int).Value = drRow(FieldNamefldSaleProductQuantity)
                        
                        cmd.Parameters.Add("@fldSaleProductDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleProductDescription)
                        
                        ' The tax value is passed through as is, so a row holding DBNull.Value
                        ' stores NULL, just as an empty Decimal? does in Insert.
                        cmd.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductTax)
                        
                        cmd.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPriceOrg)
                        
                        cmd.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPricePerUnit)
                        
                        ' Bit parameters expect a Boolean, or a value that converts to one, from
                        ' the row.
                        cmd.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductManualWeight)
                        
                        ' Here ManualPrice is read from the row like every other column, so it
                        ' gets no special non-null handling as it does in Insert.
                        cmd.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductManualPrice)
                        
                        cmd.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductWeightBased)
                        
                        cmd.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductCostPrice)
                        
                        cmd.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = drRow(FieldNameGiftCardID)
                        
                        cmd.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = drRow(FieldNameScannedBarcode)
                        
                        cmd.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = drRow(FieldNameIsWeightCalculated)
                        
                        cmd.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = drRow(FieldNameParentSaleProductID)
                        
                        ' The row must give a Guid, or DBNull.Value, for this UniqueIdentifier
                        ' parameter to convert.
                        cmd.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
                        
                        cmd.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
                        
                        ' Notes keeps its NVarChar type here, so Unicode text from the row is
                        ' preserved.
                        cmd.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow(FieldNameNotes)
                        
                        cmd.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = drRow(FieldNameIsSpecial)
                        
                        cmd.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = drRow(FieldNamePriceBreakPricePerUnitIncTax)
                        
                        cmd.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = drRow(FieldNamePriceBreakTaxPerItem)
                        
                        cmd.Parameters.Add("@Taxable", SqlDbType.Bit).Value = drRow(FieldNameTaxable)
                        
                        cmd.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = drRow(FieldNameProductPLU)
                        
                        cmd.Parameters.Add("@Printed", SqlDbType.Bit).Value = drRow(FieldNamePrinted)
                        
                        cmd.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = drRow(FieldNameGiftCardCode)
                        
                        ' This is the last of the 29 parameters, matching the VALUES list in the
                        ' statement above.
                        cmd.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = drRow(FieldNameIsPriceBreak)
                        
                        ' Executes the INSERT and ignores the row count, as Insert does.
                        cmd.ExecuteNonQuery()
                        
                    End Using
                    
                    ' Explicit close, with disposal by the Using block still covering the
                    ' exception path.
                    cn.Close()
                End Using
                
            Catch exThread As Threading.ThreadAbortException
                ' The thread abort is logged and rethrown unchanged, and must stay above the
                ' general catch for the same reason as in Insert.
                objPerformance.Exception(exThread)
                Throw
                
            Catch ex As Exception
                objPerformance.Exception(ex)
                ' Wraps any other failure the same way as Insert, keeping the original exception
                ' as InnerException so the underlying SQL or conversion error is still available.
                Throw New ApplicationException("clsDbSalesProducts.Insert: Error inserting record to table ""SalesProducts"": " & ex.Message, ex)
                
            End Try
        End Using
    End Sub
    
    
End Class
