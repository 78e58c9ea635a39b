' Builds a sale-product log record from one row of a SqlDataReader, and writes the same values
' into the positional parameters of an insert command. The constructor reads a column only when
' its ordinal is 0 or more; a column marked -1 is skipped, and its field keeps whatever value it
' already had. SetParamsInsert assigns by fixed parameter index, so the command's parameter list
' must follow the field order used here. Both methods go through the same m_ fields, so a record
' loaded from a row and then saved sends those values unchanged. Database NULLs become Nothing on
' read, and Nothing becomes DBNull.Value on write.
Imports System.ComponentModel

Partial Public Class DbPcsLogSaleProduct
    Implements INotifyPropertyChanged

#Region "Events"

    ''' <summary>
    ''' Raises PropertyChanged with the given name. The name is passed through as plain text without
    ''' any check, so it must match a property name exactly for bound listeners to react.
    ''' </summary>
    Protected Sub RaisePropertyChanged(strPropertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
    End Sub

#End Region

#Region "Private Fields"
#End Region

#Region "New"
    ''' <summary>
    ''' Creates a new instance of the DbPcsLogSaleProduct class.
    ''' </summary>
    Public Sub New(ByVal drReader As System.Data.SqlClient.SqlDataReader, ByVal oOrdinals As DbPcsLogSaleProduct.Ordinals)
        ' Each ordinal is a column position in the reader, and -1 means the query did not select
        ' that column. This lets one constructor serve queries that return only some of the
        ' columns.
        If oOrdinals.FieldLogSalesProductsID > -1 Then
            ' No IsDBNull test is made here, so this column is treated as required. A NULL makes
            ' the conversion throw. The same holds for every column below that is read without
            ' IsDBNull.
            Me.m_gLogSalesProductsID = CType(drReader(oOrdinals.FieldLogSalesProductsID), Guid)
        End If

        If oOrdinals.FieldLogSalesID > -1 Then
            Me.m_gLogSalesID = CType(drReader(oOrdinals.FieldLogSalesID), Guid)
        End If

        If oOrdinals.FieldLogSalesProductsTimestamp > -1 Then
            Me.m_dLogSalesProductsTimestamp = CDate(drReader(oOrdinals.FieldLogSalesProductsTimestamp))
        End If

        If oOrdinals.FieldLogSalesProductsStatus > -1 Then
            Me.m_bytLogSalesProductsStatus = CByte(drReader(oOrdinals.FieldLogSalesProductsStatus))
        End If

        If oOrdinals.FieldfldSaleID > -1 Then
            ' CLng and CInt convert whatever numeric type the reader returns. A stored value
            ' outside the range of the target type makes the conversion throw OverflowException
            ' rather than truncate.
            Me.m_lngfldSaleID = CLng(drReader(oOrdinals.FieldfldSaleID))
        End If

        If oOrdinals.FieldfldSaleProductID > -1 Then
            Me.m_intfldSaleProductID = CInt(drReader(oOrdinals.FieldfldSaleProductID))
        End If

        If oOrdinals.FieldfldSaleProductCode > -1 Then
            ' Nullable string columns are tested with IsDBNull first, because CStr on DBNull.Value
            ' throws. A NULL code is therefore stored as Nothing.
            Me.m_strfldSaleProductCode = CStr(If(drReader.IsDBNull(oOrdinals.FieldfldSaleProductCode), Nothing, drReader(oOrdinals.FieldfldSaleProductCode)))
        End If

        If oOrdinals.FieldfldSaleProductWeight > -1 Then
            Me.m_decfldSaleProductWeight = CDec(drReader(oOrdinals.FieldfldSaleProductWeight))
        End If

        If oOrdinals.FieldfldSaleProductPrice > -1 Then
            Me.m_decfldSaleProductPrice = CDec(drReader(oOrdinals.FieldfldSaleProductPrice))
        End If

        If oOrdinals.FieldfldSaleProductQuantity > -1 Then
            Me.m_intfldSaleProductQuantity = CInt(drReader(oOrdinals.FieldfldSaleProductQuantity))
        End If

        If oOrdinals.FieldfldSaleProductDescription > -1 Then
            Me.m_strfldSaleProductDescription = CStr(drReader(oOrdinals.FieldfldSaleProductDescription))
        End If

        If oOrdinals.FieldfldSaleProductTax > -1 Then
            ' CType(Nothing, Decimal?) fixes the type of the If expression as Decimal?. Without
            ' it, If would infer Decimal and turn Nothing into 0D. With it, a NULL tax is stored
            ' as no value, not as a tax of 0.
            Me.m_decfldSaleProductTax = If(Not drReader.IsDBNull(oOrdinals.FieldfldSaleProductTax), CDec(drReader(oOrdinals.FieldfldSaleProductTax)), CType(Nothing, Decimal?))
        End If

        If oOrdinals.FieldfldSaleProductPriceOrg > -1 Then
            Me.m_decfldSaleProductPriceOrg = If(Not drReader.IsDBNull(oOrdinals.FieldfldSaleProductPriceOrg), CDec(drReader(oOrdinals.FieldfldSaleProductPriceOrg)), CType(Nothing, Decimal?))
        End If

        If oOrdinals.FieldfldSaleProductPricePerUnit > -1 Then
            Me.m_decfldSaleProductPricePerUnit = If(Not drReader.IsDBNull(oOrdinals.FieldfldSaleProductPricePerUnit), CDec(drReader(oOrdinals.FieldfldSaleProductPricePerUnit)), CType(Nothing, Decimal?))
        End If

        If oOrdinals.FieldfldSaleProductManualWeight > -1 Then
            ' The Boolean? cast works the same way as the Decimal? case above. A bare Nothing here
            ' would become False, and a NULL would then look like an explicit False.
            Me.m_blnfldSaleProductManualWeight = If(Not drReader.IsDBNull(oOrdinals.FieldfldSaleProductManualWeight), CBool(drReader(oOrdinals.FieldfldSaleProductManualWeight)), CType(Nothing, Boolean?))
        End If

        If oOrdinals.FieldfldSaleProductManualPrice > -1 Then
            Me.m_blnfldSaleProductManualPrice = CBool(drReader(oOrdinals.FieldfldSaleProductManualPrice))
        End If

        If oOrdinals.FieldfldSaleProductWeightBased > -1 Then
            Me.m_blnfldSaleProductWeightBased = If(Not drReader.IsDBNull(oOrdinals.FieldfldSaleProductWeightBased), CBool(drReader(oOrdinals.FieldfldSaleProductWeightBased)), CType(Nothing, Boolean?))
        End If

        If oOrdinals.FieldfldSaleProductCostPrice > -1 Then
            Me.m_decfldSaleProductCostPrice = If(Not drReader.IsDBNull(oOrdinals.FieldfldSaleProductCostPrice), CDec(drReader(oOrdinals.FieldfldSaleProductCostPrice)), CType(Nothing, Decimal?))
        End If

        If oOrdinals.FieldGiftCardID > -1 Then
            ' A NULL gift card ID stays Nothing rather than becoming 0. This keeps "no gift card"
            ' distinct from a card numbered 0.
            Me.m_intGiftCardID = If(Not drReader.IsDBNull(oOrdinals.FieldGiftCardID), CInt(drReader(oOrdinals.FieldGiftCardID)), CType(Nothing, Integer?))
        End If

        If oOrdinals.FieldScannedBarcode > -1 Then
            Me.m_strScannedBarcode = CStr(If(drReader.IsDBNull(oOrdinals.FieldScannedBarcode), Nothing, drReader(oOrdinals.FieldScannedBarcode)))
        End If

        If oOrdinals.FieldIsWeightCalculated > -1 Then
            Me.m_blnIsWeightCalculated = If(Not drReader.IsDBNull(oOrdinals.FieldIsWeightCalculated), CBool(drReader(oOrdinals.FieldIsWeightCalculated)), CType(Nothing, Boolean?))
        End If

        If oOrdinals.FieldParentSaleProductID > -1 Then
            Me.m_intParentSaleProductID = If(Not drReader.IsDBNull(oOrdinals.FieldParentSaleProductID), CInt(drReader(oOrdinals.FieldParentSaleProductID)), CType(Nothing, Integer?))
        End If

        If oOrdinals.FieldPosKitItemID > -1 Then
            ' For Guid? columns, a NULL is kept as no value. A bare Nothing would instead produce
            ' Guid.Empty.
            Me.m_gPosKitItemID = If(Not drReader.IsDBNull(oOrdinals.FieldPosKitItemID), CType(drReader(oOrdinals.FieldPosKitItemID), Guid), CType(Nothing, Guid?))
        End If

        If oOrdinals.FieldPosKitID > -1 Then
            Me.m_gPosKitID = If(Not drReader.IsDBNull(oOrdinals.FieldPosKitID), CType(drReader(oOrdinals.FieldPosKitID), Guid), CType(Nothing, Guid?))
        End If

        If oOrdinals.FieldNotes > -1 Then
            Me.m_strNotes = CStr(If(drReader.IsDBNull(oOrdinals.FieldNotes), Nothing, drReader(oOrdinals.FieldNotes)))
        End If

        If oOrdinals.FieldIsSpecial > -1 Then
            Me.m_blnIsSpecial = If(Not drReader.IsDBNull(oOrdinals.FieldIsSpecial), CBool(drReader(oOrdinals.FieldIsSpecial)), CType(Nothing, Boolean?))
        End If

        If oOrdinals.FieldPriceBreakPricePerUnitIncTax > -1 Then
            Me.m_decPriceBreakPricePerUnitIncTax = If(Not drReader.IsDBNull(oOrdinals.FieldPriceBreakPricePerUnitIncTax), CDec(drReader(oOrdinals.FieldPriceBreakPricePerUnitIncTax)), CType(Nothing, Decimal?))
        End If

        If oOrdinals.FieldPriceBreakTaxPerItem > -1 Then
            Me.m_decPriceBreakTaxPerItem = If(Not drReader.IsDBNull(oOrdinals.FieldPriceBreakTaxPerItem), CDec(drReader(oOrdinals.FieldPriceBreakTaxPerItem)), CType(Nothing, Decimal?))
        End If

        If oOrdinals.FieldTaxable > -1 Then
            Me.m_blnTaxable = If(Not drReader.IsDBNull(oOrdinals.FieldTaxable), CBool(drReader(oOrdinals.FieldTaxable)), CType(Nothing, Boolean?))
        End If

        If oOrdinals.FieldProductPLU > -1 Then
            ' The PLU is read with the same IsDBNull-to-Nothing pattern as the other nullable
            ' strings, so SetParamsInsert can later turn it back into NULL.
            Me.m_strProductPLU = CStr(If(drReader.IsDBNull(oOrdinals.FieldProductPLU), Nothing, drReader(oOrdinals.FieldProductPLU)))
        End If

        If oOrdinals.FieldPrinted > -1 Then
            Me.m_blnPrinted = If(Not drReader.IsDBNull(oOrdinals.FieldPrinted), CBool(drReader(oOrdinals.FieldPrinted)), CType(Nothing, Boolean?))
        End If

        If oOrdinals.FieldGiftCardCode > -1 Then
            Me.m_strGiftCardCode = CStr(If(drReader.IsDBNull(oOrdinals.FieldGiftCardCode), Nothing, drReader(oOrdinals.FieldGiftCardCode)))
        End If

        If oOrdinals.FieldIsPriceBreak > -1 Then
            Me.m_blnIsPriceBreak = If(Not drReader.IsDBNull(oOrdinals.FieldIsPriceBreak), CBool(drReader(oOrdinals.FieldIsPriceBreak)), CType(Nothing, Boolean?))
        End If

        If oOrdinals.FieldPosProductOptionID > -1 Then
            Me.m_gPosProductOptionID = If(Not drReader.IsDBNull(oOrdinals.FieldPosProductOptionID), CType(drReader(oOrdinals.FieldPosProductOptionID), Guid), CType(Nothing, Guid?))
        End If

        If oOrdinals.FieldIsSurchargeRow > -1 Then
            Me.m_blnIsSurchargeRow = If(Not drReader.IsDBNull(oOrdinals.FieldIsSurchargeRow), CBool(drReader(oOrdinals.FieldIsSurchargeRow)), CType(Nothing, Boolean?))
        End If

        If oOrdinals.FieldIsDiscountable > -1 Then
            ' This is the last optional column. Any field whose ordinal was -1 is left untouched
            ' by the constructor and is written back unchanged by SetParamsInsert.
            Me.m_blnIsDiscountable = If(Not drReader.IsDBNull(oOrdinals.FieldIsDiscountable), CBool(drReader(oOrdinals.FieldIsDiscountable)), CType(Nothing, Boolean?))
        End If
    End Sub
#End Region


#Region "Save Data"

#Region "SetParamsInsert"
    ''' <summary>
    ''' Fills the command's parameters by index 0 through 35 and does not execute the command. The
    ''' command must already hold at least 36 parameters, declared in this exact order. An index
    ''' past the end throws, and a reordered list silently writes values into the wrong columns.
    ''' </summary>
    Protected Sub SetParamsInsert(ByVal scCommand As System.Data.SqlClient.SqlCommand)
        scCommand.Parameters(0).Value = Me.m_gLogSalesProductsID
        scCommand.Parameters(1).Value = Me.m_gLogSalesID
        scCommand.Parameters(2).Value = Me.m_dLogSalesProductsTimestamp
        scCommand.Parameters(3).Value = Me.m_bytLogSalesProductsStatus
        scCommand.Parameters(4).Value = Me.m_lngfldSaleID
        scCommand.Parameters(5).Value = Me.m_intfldSaleProductID
        ' The two-argument If returns DBNull.Value only when the string is Nothing. SQL then
        ' receives NULL, matching how the constructor read a NULL into Nothing.
        scCommand.Parameters(6).Value = If(Me.m_strfldSaleProductCode, DBNull.Value)
        scCommand.Parameters(7).Value = Me.m_decfldSaleProductWeight
        scCommand.Parameters(8).Value = Me.m_decfldSaleProductPrice
        scCommand.Parameters(9).Value = Me.m_intfldSaleProductQuantity
        ' The description is assigned as is, with no DBNull substitution, matching the
        ' constructor, which reads this column without a null test.
        scCommand.Parameters(10).Value = Me.m_strfldSaleProductDescription
        ' For nullable value types, HasValue chooses between the value and DBNull.Value. A plain
        ' Nothing in Value would not be sent as NULL. For example, a tax of 1.50 is sent as 1.50,
        ' and an unset tax is sent as NULL.
        scCommand.Parameters(11).Value = If(Me.m_decfldSaleProductTax.HasValue, Me.m_decfldSaleProductTax.Value, DBNull.Value)
        scCommand.Parameters(12).Value = If(Me.m_decfldSaleProductPriceOrg.HasValue, Me.m_decfldSaleProductPriceOrg.Value, DBNull.Value)
        scCommand.Parameters(13).Value = If(Me.m_decfldSaleProductPricePerUnit.HasValue, Me.m_decfldSaleProductPricePerUnit.Value, DBNull.Value)
        scCommand.Parameters(14).Value = If(Me.m_blnfldSaleProductManualWeight.HasValue, Me.m_blnfldSaleProductManualWeight.Value, DBNull.Value)
        ' The manual-price flag is a non-nullable field, so it is always sent as True or False,
        ' never NULL.
        scCommand.Parameters(15).Value = Me.m_blnfldSaleProductManualPrice
        scCommand.Parameters(16).Value = If(Me.m_blnfldSaleProductWeightBased.HasValue, Me.m_blnfldSaleProductWeightBased.Value, DBNull.Value)
        scCommand.Parameters(17).Value = If(Me.m_decfldSaleProductCostPrice.HasValue, Me.m_decfldSaleProductCostPrice.Value, DBNull.Value)
        scCommand.Parameters(18).Value = If(Me.m_intGiftCardID.HasValue, Me.m_intGiftCardID.Value, DBNull.Value)
        scCommand.Parameters(19).Value = If(Me.m_strScannedBarcode, DBNull.Value)
        scCommand.Parameters(20).Value = If(Me.m_blnIsWeightCalculated.HasValue, Me.m_blnIsWeightCalculated.Value, DBNull.Value)
        scCommand.Parameters(21).Value = If(Me.m_intParentSaleProductID.HasValue, Me.m_intParentSaleProductID.Value, DBNull.Value)
        ' Kit-item and kit Guid? fields follow the same HasValue pattern. A missing kit link is
        ' saved as NULL rather than as an empty Guid.
        scCommand.Parameters(22).Value = If(Me.m_gPosKitItemID.HasValue, Me.m_gPosKitItemID.Value, DBNull.Value)
        scCommand.Parameters(23).Value = If(Me.m_gPosKitID.HasValue, Me.m_gPosKitID.Value, DBNull.Value)
        scCommand.Parameters(24).Value = If(Me.m_strNotes, DBNull.Value)
        scCommand.Parameters(25).Value = If(Me.m_blnIsSpecial.HasValue, Me.m_blnIsSpecial.Value, DBNull.Value)
        scCommand.Parameters(26).Value = If(Me.m_decPriceBreakPricePerUnitIncTax.HasValue, Me.m_decPriceBreakPricePerUnitIncTax.Value, DBNull.Value)
        scCommand.Parameters(27).Value = If(Me.m_decPriceBreakTaxPerItem.HasValue, Me.m_decPriceBreakTaxPerItem.Value, DBNull.Value)
        scCommand.Parameters(28).Value = If(Me.m_blnTaxable.HasValue, Me.m_blnTaxable.Value, DBNull.Value)
        ' The PLU, like the other reference-type strings here, uses the coalescing If. An empty
        ' string is sent as an empty string; only Nothing becomes NULL.
        scCommand.Parameters(29).Value = If(Me.m_strProductPLU, DBNull.Value)
        scCommand.Parameters(30).Value = If(Me.m_blnPrinted.HasValue, Me.m_blnPrinted.Value, DBNull.Value)
        scCommand.Parameters(31).Value = If(Me.m_strGiftCardCode, DBNull.Value)
        scCommand.Parameters(32).Value = If(Me.m_blnIsPriceBreak.HasValue, Me.m_blnIsPriceBreak.Value, DBNull.Value)
        scCommand.Parameters(33).Value = If(Me.m_gPosProductOptionID.HasValue, Me.m_gPosProductOptionID.Value, DBNull.Value)
        scCommand.Parameters(34).Value = If(Me.m_blnIsSurchargeRow.HasValue, Me.m_blnIsSurchargeRow.Value, DBNull.Value)
        ' Index 35 is the last parameter set, so the insert command must declare exactly the 36
        ' positions assigned in this method, in the same order.
        scCommand.Parameters(35).Value = If(Me.m_blnIsDiscountable.HasValue, Me.m_blnIsDiscountable.Value, DBNull.Value)
    End Sub
#End Region

#End Region

End Class
