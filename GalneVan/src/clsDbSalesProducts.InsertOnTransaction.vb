' Both methods write one row into the SalesProducts table on a connection and transaction that the
' caller supplies, so the row is committed or rolled back together with the caller's other work in
' that transaction. Insert takes every column as its own argument and turns Nothing into DBNull
' for the optional ones. InsertManualKeys reads each column from a clsDrSalesProducts row by its
' FieldName constant. Both use the same 29-column INSERT text and the same parameter types, so a
' column change must be made in both SQL strings and both parameter lists.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesProducts
#Region " Constants "
	
#End Region

#Region " Methods "
	''' <summary>Добавляет запись в таблицу SalesProducts</summary>
	Friend Shared Sub Insert(ByVal scConnection As SqlConnection _
		, ByVal stTransaction As SqlTransaction _
		, ByVal lngfldSaleID As Long, ByVal intfldSaleProductID As Integer, ByVal strfldSaleProductCode As String _
		, ByVal decfldSaleProductWeight As Decimal, ByVal decfldSaleProductPrice As Decimal, ByVal intfldSaleProductQuantity As Integer _
		, ByVal strfldSaleProductDescription As String, ByVal decfldSaleProductTax As Nullable(Of Decimal), ByVal decfldSaleProductPriceOrg As Nullable(Of Decimal) _
		, ByVal decfldSaleProductPricePerUnit As Nullable(Of Decimal), ByVal blnfldSaleProductManualWeight As Nullable(Of Boolean), ByVal blnfldSaleProductManualPrice As Boolean _
		, ByVal blnfldSaleProductWeightBased As Nullable(Of Boolean), ByVal decfldSaleProductCostPrice As Nullable(Of Decimal), ByVal intGiftCardID As Nullable(Of Integer) _
		, ByVal strScannedBarcode As String, ByVal blnIsWeightCalculated As Nullable(Of Boolean), ByVal intParentSaleProductID As Nullable(Of Integer) _
		, ByVal guidPosKitItemID As Nullable(Of Guid), ByVal guidPosKitID As Nullable(Of Guid), ByVal strNotes As String _
		, ByVal blnIsSpecial As Nullable(Of Boolean), ByVal decPriceBreakPricePerUnitIncTax As Nullable(Of Decimal), ByVal decPriceBreakTaxPerItem As Nullable(Of Decimal) _
		, ByVal blnTaxable As Nullable(Of Boolean), ByVal strProductPLU As String, ByVal blnPrinted As Nullable(Of Boolean) _
		, ByVal strGiftCardCode As String, ByVal blnIsPriceBreak As Nullable(Of Boolean))
' The Using encloses the Try, so objTrace is still alive inside both Catch blocks and is disposed
' whether the method returns normally or rethrows.
Using objTrace As New TraceObject
		Try
			' Each @name placeholder must match a Parameters.Add name below, and each VALUES
			' position must match the column list. The same text appears in InsertManualKeys and
			' must be kept identical.
			Dim strSQL As String = "INSERT INTO [SalesProducts] ([fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak]) VALUES (@fldSaleID, @fldSaleProductID, @fldSaleProductCode, @fldSaleProductWeight, @fldSaleProductPrice, @fldSaleProductQuantity, @fldSaleProductDescription, @fldSaleProductTax, @fldSaleProductPriceOrg, @fldSaleProductPricePerUnit, @fldSaleProductManualWeight, @fldSaleProductManualPrice, @fldSaleProductWeightBased, @fldSaleProductCostPrice, @GiftCardID, @ScannedBarcode, @IsWeightCalculated, @ParentSaleProductID, @PosKitItemID, @PosKitID, @Notes, @IsSpecial, @PriceBreakPricePerUnitIncTax, @PriceBreakTaxPerItem, @Taxable, @ProductPLU, @Printed, @GiftCardCode, @IsPriceBreak)"
			' The command is bound to stTransaction because SqlClient rejects a command on a
			' connection with a pending local transaction unless the command carries that
			' transaction. Nothing here opens the connection, commits or rolls back; the caller
			' must pass an open connection with its own transaction.
			Using cmdInsert As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
				' Sixty seconds replaces the SqlCommand default of thirty.
				cmdInsert.CommandTimeout = 60

				' The sale id, product id, weight, price, quantity and manual-price flag are
				' non-nullable value types, so they are always sent as real values with no DBNull
				' branch.
				cmdInsert.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
				cmdInsert.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = intfldSaleProductID
				' Each optional argument chooses between DBNull.Value and its value. A parameter
				' whose Value is Nothing counts as not supplied in SqlClient, and the command
				' would then fail instead of storing NULL.
				If strfldSaleProductCode Is Nothing Then cmdInsert.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = DBNull.Value Else cmdInsert.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = strfldSaleProductCode
				' The weight goes into a Money parameter, like the prices, so it is stored with
				' the four decimal places of the SQL money type.
				cmdInsert.Parameters.Add("@fldSaleProductWeight", SqlDbType.Money).Value = decfldSaleProductWeight
				cmdInsert.Parameters.Add("@fldSaleProductPrice", SqlDbType.Money).Value = decfldSaleProductPrice
				cmdInsert.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int).Value = intfldSaleProductQuantity
				cmdInsert.Parameters.Add("@fldSaleProductDescription", SqlDbType.VarChar).Value = strfldSaleProductDescription
				' For a Nullable(Of Decimal), Is Nothing is true when HasValue is False. Tax =
				' Nothing stores NULL, and Tax = 1.50 stores 1.5000.
				If decfldSaleProductTax Is Nothing Then cmdInsert.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = DBNull.Value Else cmdInsert.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = decfldSaleProductTax
				If decfldSaleProductPriceOrg Is Nothing Then cmdInsert.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = DBNull.Value Else cmdInsert.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = decfldSaleProductPriceOrg
				If decfldSaleProductPricePerUnit Is Nothing Then cmdInsert.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = DBNull.Value Else cmdInsert.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = decfldSaleProductPricePerUnit
				If blnfldSaleProductManualWeight Is Nothing Then cmdInsert.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = DBNull.Value Else cmdInsert.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = blnfldSaleProductManualWeight
				' This flag is a plain Boolean, so the column always gets 0 or 1 and never NULL,
				' unlike the other bit columns here.
				cmdInsert.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit).Value = blnfldSaleProductManualPrice
				If blnfldSaleProductWeightBased Is Nothing Then cmdInsert.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = DBNull.Value Else cmdInsert.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = blnfldSaleProductWeightBased
				If decfldSaleProductCostPrice Is Nothing Then cmdInsert.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = DBNull.Value Else cmdInsert.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = decfldSaleProductCostPrice
				If intGiftCardID Is Nothing Then cmdInsert.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = DBNull.Value Else cmdInsert.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = intGiftCardID
				If strScannedBarcode Is Nothing Then cmdInsert.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = DBNull.Value Else cmdInsert.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = strScannedBarcode
				If blnIsWeightCalculated Is Nothing Then cmdInsert.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = DBNull.Value Else cmdInsert.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = blnIsWeightCalculated
				If intParentSaleProductID Is Nothing Then cmdInsert.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = DBNull.Value Else cmdInsert.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = intParentSaleProductID
				' The kit item and kit ids are sent as uniqueidentifier. A missing Guid becomes
				' NULL, not Guid.Empty.
				If guidPosKitItemID Is Nothing Then cmdInsert.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = DBNull.Value Else cmdInsert.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = guidPosKitItemID
				If guidPosKitID Is Nothing Then cmdInsert.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = DBNull.Value Else cmdInsert.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = guidPosKitID
				' Notes is the only NVarChar parameter, so Unicode text survives here. The other
				' string columns are sent as non-Unicode VarChar.
				If strNotes Is Nothing Then cmdInsert.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = DBNull.Value Else cmdInsert.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = strNotes
				If blnIsSpecial Is Nothing Then cmdInsert.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = DBNull.Value Else cmdInsert.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = blnIsSpecial
				If decPriceBreakPricePerUnitIncTax Is Nothing Then cmdInsert.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = DBNull.Value Else cmdInsert.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = decPriceBreakPricePerUnitIncTax
				If decPriceBreakTaxPerItem Is Nothing Then cmdInsert.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = DBNull.Value Else cmdInsert.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = decPriceBreakTaxPerItem
				If blnTaxable Is Nothing Then cmdInsert.Parameters.Add("@Taxable", SqlDbType.Bit).Value = DBNull.Value Else cmdInsert.Parameters.Add("@Taxable", SqlDbType.Bit).Value = blnTaxable
				If strProductPLU Is Nothing Then cmdInsert.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = DBNull.Value Else cmdInsert.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = strProductPLU
				If blnPrinted Is Nothing Then cmdInsert.Parameters.Add("@Printed", SqlDbType.Bit).Value = DBNull.Value Else cmdInsert.Parameters.Add("@Printed", SqlDbType.Bit).Value = blnPrinted
				If strGiftCardCode Is Nothing Then cmdInsert.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = DBNull.Value Else cmdInsert.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = strGiftCardCode
				If blnIsPriceBreak Is Nothing Then cmdInsert.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = DBNull.Value Else cmdInsert.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = blnIsPriceBreak

				' The affected-row count is discarded. A constraint or type error surfaces as a
				' SqlException and reaches the general Catch below.
				cmdInsert.ExecuteNonQuery()
			End Using
		Catch ex As Threading.ThreadAbortException
			' A ThreadAbortException is traced and rethrown unchanged with Throw, which keeps its
			' stack. It is not wrapped like other errors.
			objTrace.Exception(ex)
			Throw
		Catch ex As Exception
			objTrace.Exception(ex)
			' Every other failure is wrapped in an ApplicationException whose message starts with
			' the method prefix and whose InnerException holds the original. Callers that need the
			' SqlException details must read InnerException.
			Throw New ApplicationException("clsDbSalesProducts.Insert: Error inserting record to table ""SalesProducts"": " & ex.Message, ex)
		End Try
		End Using
	End Sub
	''' <summary>Добавляет запись в таблицу SalesProducts</summary>
	Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbSalesProducts.clsDrSalesProducts)
' The values are taken from drRow and passed to the parameters unchanged, without the
' Nothing-to-DBNull step that Insert applies. Each indexed value must therefore already be
' acceptable as a parameter value, including for the nullable columns.
Using objTrace As New TraceObject
		Try
			' This is the same column list and placeholder set as in Insert. Any change to one
			' must be mirrored in the other and in both parameter blocks.
			Dim strSQL As String = "INSERT INTO [SalesProducts] ([fldSaleID], [fldSaleProductID], [fldSaleProductCode], [fldSaleProductWeight], [fldSaleProductPrice], [fldSaleProductQuantity], [fldSaleProductDescription], [fldSaleProductTax], [fldSaleProductPriceOrg], [fldSaleProductPricePerUnit], [fldSaleProductManualWeight], [fldSaleProductManualPrice], [fldSaleProductWeightBased], [fldSaleProductCostPrice], [GiftCardID], [ScannedBarcode], [IsWeightCalculated], [ParentSaleProductID], [PosKitItemID], [PosKitID], [Notes], [IsSpecial], [PriceBreakPricePerUnitIncTax], [PriceBreakTaxPerItem], [Taxable], [ProductPLU], [Printed], [GiftCardCode], [IsPriceBreak]) VALUES (@fldSaleID, @fldSaleProductID, @fldSaleProductCode, @fldSaleProductWeight, @fldSaleProductPrice, @fldSaleProductQuantity, @fldSaleProductDescription, @fldSaleProductTax, @fldSaleProductPriceOrg, @fldSaleProductPricePerUnit, @fldSaleProductManualWeight, @fldSaleProductManualPrice, @fldSaleProductWeightBased, @fldSaleProductCostPrice, @GiftCardID, @ScannedBarcode, @IsWeightCalculated, @ParentSaleProductID, @PosKitItemID, @PosKitID, @Notes, @IsSpecial, @PriceBreakPricePerUnitIncTax, @PriceBreakTaxPerItem, @Taxable, @ProductPLU, @Printed, @GiftCardCode, @IsPriceBreak)"
			Using cmdInsert As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
				' The timeout is the same sixty seconds as in Insert.
				cmdInsert.CommandTimeout = 60
				' Both key columns, fldSaleID and fldSaleProductID, come from the row itself, so
				' the caller decides the key values being written.
				cmdInsert.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
				cmdInsert.Parameters.Add("@fldSaleProductID", SqlDbType.Int).Value = drRow(FieldNamefldSaleProductID)
				cmdInsert.Parameters.Add("@fldSaleProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleProductCode)
				cmdInsert.Parameters.Add("@fldSaleProductWeight", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductWeight)
				cmdInsert.Parameters.Add("@fldSaleProductPrice", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPrice)
				cmdInsert.Parameters.Add("@fldSaleProductQuantity", SqlDbType.Int).Value = drRow(FieldNamefldSaleProductQuantity)
				' The parameter SqlDbType values here repeat those in Insert, so a stored row
				' looks the same whichever method wrote it.
				cmdInsert.Parameters.Add("@fldSaleProductDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleProductDescription)
				cmdInsert.Parameters.Add("@fldSaleProductTax", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductTax)
				cmdInsert.Parameters.Add("@fldSaleProductPriceOrg", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPriceOrg)
				cmdInsert.Parameters.Add("@fldSaleProductPricePerUnit", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductPricePerUnit)
				cmdInsert.Parameters.Add("@fldSaleProductManualWeight", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductManualWeight)
				cmdInsert.Parameters.Add("@fldSaleProductManualPrice", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductManualPrice)
				cmdInsert.Parameters.Add("@fldSaleProductWeightBased", SqlDbType.Bit).Value = drRow(FieldNamefldSaleProductWeightBased)
				cmdInsert.Parameters.Add("@fldSaleProductCostPrice", SqlDbType.Money).Value = drRow(FieldNamefldSaleProductCostPrice)
				cmdInsert.Parameters.Add("@GiftCardID", SqlDbType.Int).Value = drRow(FieldNameGiftCardID)
				cmdInsert.Parameters.Add("@ScannedBarcode", SqlDbType.VarChar).Value = drRow(FieldNameScannedBarcode)
				cmdInsert.Parameters.Add("@IsWeightCalculated", SqlDbType.Bit).Value = drRow(FieldNameIsWeightCalculated)
				cmdInsert.Parameters.Add("@ParentSaleProductID", SqlDbType.Int).Value = drRow(FieldNameParentSaleProductID)
				cmdInsert.Parameters.Add("@PosKitItemID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitItemID)
				cmdInsert.Parameters.Add("@PosKitID", SqlDbType.UniqueIdentifier).Value = drRow(FieldNamePosKitID)
				' As in Insert, Notes alone is NVarChar, so Unicode in the row's Notes value is
				' kept.
				cmdInsert.Parameters.Add("@Notes", SqlDbType.NVarChar).Value = drRow(FieldNameNotes)
				cmdInsert.Parameters.Add("@IsSpecial", SqlDbType.Bit).Value = drRow(FieldNameIsSpecial)
				cmdInsert.Parameters.Add("@PriceBreakPricePerUnitIncTax", SqlDbType.Money).Value = drRow(FieldNamePriceBreakPricePerUnitIncTax)
				cmdInsert.Parameters.Add("@PriceBreakTaxPerItem", SqlDbType.Money).Value = drRow(FieldNamePriceBreakTaxPerItem)
				cmdInsert.Parameters.Add("@Taxable", SqlDbType.Bit).Value = drRow(FieldNameTaxable)
				cmdInsert.Parameters.Add("@ProductPLU", SqlDbType.VarChar).Value = drRow(FieldNameProductPLU)
				cmdInsert.Parameters.Add("@Printed", SqlDbType.Bit).Value = drRow(FieldNamePrinted)
				cmdInsert.Parameters.Add("@GiftCardCode", SqlDbType.VarChar).Value = drRow(FieldNameGiftCardCode)
				cmdInsert.Parameters.Add("@IsPriceBreak", SqlDbType.Bit).Value = drRow(FieldNameIsPriceBreak)
				' As in Insert, the row count is ignored, and any database error goes to the Catch
				' blocks below.
				cmdInsert.ExecuteNonQuery()
			End Using
		Catch ex As Threading.ThreadAbortException
			' Thread aborts are traced and rethrown as they are, matching Insert.
			objTrace.Exception(ex)
			Throw
		Catch ex As Exception
			objTrace.Exception(ex)
			' The message prefix also reads clsDbSalesProducts.Insert, so the text alone does not
			' tell which of the two methods failed. The stack trace of the wrapped exception does.
			Throw New ApplicationException("clsDbSalesProducts.Insert: Error inserting record to table ""SalesProducts"": " & ex.Message, ex)
		End Try
		End Using
	End Sub
#End Region
End Class
