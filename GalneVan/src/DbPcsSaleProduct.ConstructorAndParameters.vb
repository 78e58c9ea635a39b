' Builds a sale-product record from the current row of a SqlDataReader and copies its fields, by
' position, into the parameters of an insert command; it also raises property-change
' notifications. The constructor reads a column only when Ordinals gives it an index above -1, so
' a query that leaves out a column leaves the matching field at its default. Columns read with an
' IsDBNull check become Nothing when NULL, and SetParamsInsert turns Nothing back into
' DBNull.Value. The parameter indexes in SetParamsInsert must line up with the parameters already
' on the command.
Imports System.ComponentModel
Imports System.Data.SqlClient

Partial Public Class DbPcsSaleProduct
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' The reader must already be on a row when this runs. An ordinal of -1 skips that column
    ''' entirely; for example, if FieldfldSaleProductTax is -1, m_decfldSaleProductTax keeps its
    ''' default with no value instead of being read.
    ''' </summary>
    Public Sub New(ByVal drReader As SqlDataReader, ByVal oOrdinals As Ordinals)
        ' The ID, weight, price and quantity columns are converted with no IsDBNull check, so the
        ' row must hold real values there; converting DBNull.Value with CLng, CInt or CDec throws
        ' InvalidCastException.
        If oOrdinals.FieldfldSaleID > -1 Then m_lngfldSaleID = CLng(drReader(oOrdinals.FieldfldSaleID))
        If oOrdinals.FieldfldSaleProductID > -1 Then m_intfldSaleProductID = CInt(drReader(oOrdinals.FieldfldSaleProductID))
        ' String columns checked with IsDBNull map NULL to Nothing, and CStr(Nothing) stays
        ' Nothing, so the field holds no string instead of DBNull.
        If oOrdinals.FieldfldSaleProductCode > -1 Then m_strfldSaleProductCode = CStr(If(drReader.IsDBNull(oOrdinals.FieldfldSaleProductCode), Nothing, drReader(oOrdinals.FieldfldSaleProductCode)))
        If oOrdinals.FieldfldSaleProductWeight > -1 Then m_decfldSaleProductWeight = CDec(drReader(oOrdinals.FieldfldSaleProductWeight))
        If oOrdinals.FieldfldSaleProductPrice > -1 Then m_decfldSaleProductPrice = CDec(drReader(oOrdinals.FieldfldSaleProductPrice))
        If oOrdinals.FieldfldSaleProductQuantity > -1 Then m_intfldSaleProductQuantity = CInt(drReader(oOrdinals.FieldfldSaleProductQuantity))
        If oOrdinals.FieldfldSaleProductDescription > -1 Then m_strfldSaleProductDescription = CStr(drReader(oOrdinals.FieldfldSaleProductDescription))
        ' Nullable columns follow one pattern: NULL gives a Nullable with HasValue False, and
        ' anything else is converted and wrapped. For example, a NULL tax column gives no value,
        ' while 1.50 gives a Nullable holding 1.50D.
        If oOrdinals.FieldfldSaleProductTax > -1 Then m_decfldSaleProductTax = If(drReader.IsDBNull(oOrdinals.FieldfldSaleProductTax), New Nullable(Of System.Decimal), New Nullable(Of System.Decimal)(CDec(drReader(oOrdinals.FieldfldSaleProductTax))))
        If oOrdinals.FieldfldSaleProductPriceOrg > -1 Then m_decfldSaleProductPriceOrg = If(drReader.IsDBNull(oOrdinals.FieldfldSaleProductPriceOrg), New Nullable(Of System.Decimal), New Nullable(Of System.Decimal)(CDec(drReader(oOrdinals.FieldfldSaleProductPriceOrg))))
        If oOrdinals.FieldfldSaleProductPricePerUnit > -1 Then m_decfldSaleProductPricePerUnit = If(drReader.IsDBNull(oOrdinals.FieldfldSaleProductPricePerUnit), New Nullable(Of System.Decimal), New Nullable(Of System.Decimal)(CDec(drReader(oOrdinals.FieldfldSaleProductPricePerUnit))))
        If oOrdinals.FieldfldSaleProductManualWeight > -1 Then m_blnfldSaleProductManualWeight = If(drReader.IsDBNull(oOrdinals.FieldfldSaleProductManualWeight), New Nullable(Of System.Boolean), New Nullable(Of System.Boolean)(CBool(drReader(oOrdinals.FieldfldSaleProductManualWeight))))
        ' Unlike the manual-weight flag above, this flag is a plain Boolean read without an
        ' IsDBNull check, so a NULL here throws when converted.
        If oOrdinals.FieldfldSaleProductManualPrice > -1 Then m_blnfldSaleProductManualPrice = CBool(drReader(oOrdinals.FieldfldSaleProductManualPrice))
        If oOrdinals.FieldfldSaleProductWeightBased > -1 Then m_blnfldSaleProductWeightBased = If(drReader.IsDBNull(oOrdinals.FieldfldSaleProductWeightBased), New Nullable(Of System.Boolean), New Nullable(Of System.Boolean)(CBool(drReader(oOrdinals.FieldfldSaleProductWeightBased))))
        If oOrdinals.FieldfldSaleProductCostPrice > -1 Then m_decfldSaleProductCostPrice = If(drReader.IsDBNull(oOrdinals.FieldfldSaleProductCostPrice), New Nullable(Of System.Decimal), New Nullable(Of System.Decimal)(CDec(drReader(oOrdinals.FieldfldSaleProductCostPrice))))
        If oOrdinals.FieldGiftCardID > -1 Then m_intGiftCardID = If(drReader.IsDBNull(oOrdinals.FieldGiftCardID), New Nullable(Of System.Int32), New Nullable(Of System.Int32)(CInt(drReader(oOrdinals.FieldGiftCardID))))
        If oOrdinals.FieldScannedBarcode > -1 Then m_strScannedBarcode = CStr(If(drReader.IsDBNull(oOrdinals.FieldScannedBarcode), Nothing, drReader(oOrdinals.FieldScannedBarcode)))
        If oOrdinals.FieldIsWeightCalculated > -1 Then m_blnIsWeightCalculated = If(drReader.IsDBNull(oOrdinals.FieldIsWeightCalculated), New Nullable(Of Boolean), New Nullable(Of Boolean)(CBool(drReader(oOrdinals.FieldIsWeightCalculated))))
        If oOrdinals.FieldParentSaleProductID > -1 Then m_intParentSaleProductID = If(drReader.IsDBNull(oOrdinals.FieldParentSaleProductID), New Nullable(Of Int32), New Nullable(Of Int32)(CInt(drReader(oOrdinals.FieldParentSaleProductID))))
        ' Guid columns use DirectCast, not a conversion, so the value must already be a boxed
        ' Guid, as SqlClient returns for uniqueidentifier columns; any other type throws
        ' InvalidCastException.
        If oOrdinals.FieldPosKitItemID > -1 Then m_gPosKitItemID = If(drReader.IsDBNull(oOrdinals.FieldPosKitItemID), New Nullable(Of Guid), New Nullable(Of Guid)(DirectCast(drReader(oOrdinals.FieldPosKitItemID), Guid)))
        If oOrdinals.FieldPosKitID > -1 Then m_gPosKitID = If(drReader.IsDBNull(oOrdinals.FieldPosKitID), New Nullable(Of Guid), New Nullable(Of Guid)(DirectCast(drReader(oOrdinals.FieldPosKitID), Guid)))
        If oOrdinals.FieldNotes > -1 Then m_strNotes = CStr(If(drReader.IsDBNull(oOrdinals.FieldNotes), Nothing, drReader(oOrdinals.FieldNotes)))
        If oOrdinals.FieldIsSpecial > -1 Then m_blnIsSpecial = If(drReader.IsDBNull(oOrdinals.FieldIsSpecial), New Nullable(Of Boolean), New Nullable(Of Boolean)(CBool(drReader(oOrdinals.FieldIsSpecial))))
        If oOrdinals.FieldPriceBreakPricePerUnitIncTax > -1 Then m_decPriceBreakPricePerUnitIncTax = If(drReader.IsDBNull(oOrdinals.FieldPriceBreakPricePerUnitIncTax), New Nullable(Of System.Decimal), New Nullable(Of System.Decimal)(CDec(drReader(oOrdinals.FieldPriceBreakPricePerUnitIncTax))))
        If oOrdinals.FieldPriceBreakTaxPerItem > -1 Then m_decPriceBreakTaxPerItem = If(drReader.IsDBNull(oOrdinals.FieldPriceBreakTaxPerItem), New Nullable(Of System.Decimal), New Nullable(Of System.Decimal)(CDec(drReader(oOrdinals.FieldPriceBreakTaxPerItem))))
        If oOrdinals.FieldTaxable > -1 Then m_blnTaxable = If(drReader.IsDBNull(oOrdinals.FieldTaxable), New Nullable(Of Boolean), New Nullable(Of Boolean)(CBool(drReader(oOrdinals.FieldTaxable))))
        If oOrdinals.FieldProductPLU > -1 Then m_strProductPLU = CStr(If(drReader.IsDBNull(oOrdinals.FieldProductPLU), Nothing, drReader(oOrdinals.FieldProductPLU)))
        If oOrdinals.FieldPrinted > -1 Then m_blnPrinted = If(drReader.IsDBNull(oOrdinals.FieldPrinted), New Nullable(Of Boolean), New Nullable(Of Boolean)(CBool(drReader(oOrdinals.FieldPrinted))))
        If oOrdinals.FieldGiftCardCode > -1 Then m_strGiftCardCode = CStr(If(drReader.IsDBNull(oOrdinals.FieldGiftCardCode), Nothing, drReader(oOrdinals.FieldGiftCardCode)))
        If oOrdinals.FieldIsPriceBreak > -1 Then m_blnIsPriceBreak = If(drReader.IsDBNull(oOrdinals.FieldIsPriceBreak), New Nullable(Of Boolean), New Nullable(Of Boolean)(CBool(drReader(oOrdinals.FieldIsPriceBreak))))
        If oOrdinals.FieldPosProductOptionID > -1 Then m_gPosProductOptionID = If(drReader.IsDBNull(oOrdinals.FieldPosProductOptionID), New Nullable(Of Guid), New Nullable(Of Guid)(DirectCast(drReader(oOrdinals.FieldPosProductOptionID), Guid)))
        If oOrdinals.FieldIsSurchargeRow > -1 Then m_blnIsSurchargeRow = If(drReader.IsDBNull(oOrdinals.FieldIsSurchargeRow), New Nullable(Of Boolean), New Nullable(Of Boolean)(CBool(drReader(oOrdinals.FieldIsSurchargeRow))))
        If oOrdinals.FieldIsDiscountable > -1 Then m_blnIsDiscountable = If(drReader.IsDBNull(oOrdinals.FieldIsDiscountable), New Nullable(Of Boolean), New Nullable(Of Boolean)(CBool(drReader(oOrdinals.FieldIsDiscountable))))
    End Sub
        ''' <summary>
        ''' Sends PropertyChanged with this object as sender and the given name; RaiseEvent does
        ''' nothing when no handler is attached, so no null check is needed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal strPropertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(strPropertyName))
        End Sub
        ''' <summary>
        ''' Parameters are set by index 0 to 31, not by name, so the command must already hold at
        ''' least 32 parameters in exactly this field order. A shorter collection throws on the
        ''' missing index, and a reordered one sends values to the wrong columns without any error.
        ''' </summary>
        Protected Sub SetParamsInsert(ByVal scCommand As SqlCommand)
            scCommand.Parameters(0).Value = m_lngfldSaleID
            scCommand.Parameters(1).Value = m_intfldSaleProductID
            ' The two-argument If replaces Nothing with DBNull.Value, because ADO.NET does not
            ' send a parameter whose Value is Nothing as SQL NULL.
            scCommand.Parameters(2).Value = If(m_strfldSaleProductCode, DBNull.Value)
            ' Weight, price and quantity are non-nullable fields, so they always have a value and
            ' are assigned as they are.
            scCommand.Parameters(3).Value = m_decfldSaleProductWeight
            scCommand.Parameters(4).Value = m_decfldSaleProductPrice
            scCommand.Parameters(5).Value = m_intfldSaleProductQuantity
            ' The description is assigned directly with no DBNull fallback, so a Nothing here is
            ' not turned into SQL NULL the way the product code above is.
            scCommand.Parameters(6).Value = m_strfldSaleProductDescription
            ' For a Nullable field, If yields the boxed inner value when HasValue is True and
            ' DBNull.Value otherwise. For example, a tax of 1.50 sends 1.50D, and a tax with no
            ' value sends NULL.
            scCommand.Parameters(7).Value = If(m_decfldSaleProductTax, DBNull.Value)
            scCommand.Parameters(8).Value = If(m_decfldSaleProductPriceOrg, DBNull.Value)
            scCommand.Parameters(9).Value = If(m_decfldSaleProductPricePerUnit, DBNull.Value)
            scCommand.Parameters(10).Value = If(m_blnfldSaleProductManualWeight, DBNull.Value)
            ' The manual-price flag is a plain Boolean, matching how the constructor reads it, so
            ' it always sends True or False and never NULL.
            scCommand.Parameters(11).Value = m_blnfldSaleProductManualPrice
            scCommand.Parameters(12).Value = If(m_blnfldSaleProductWeightBased, DBNull.Value)
            scCommand.Parameters(13).Value = If(m_decfldSaleProductCostPrice, DBNull.Value)
            scCommand.Parameters(14).Value = If(m_intGiftCardID, DBNull.Value)
            scCommand.Parameters(15).Value = If(m_strScannedBarcode, DBNull.Value)
            scCommand.Parameters(16).Value = If(m_blnIsWeightCalculated, DBNull.Value)
            scCommand.Parameters(17).Value = If(m_intParentSaleProductID, DBNull.Value)
            ' Kit IDs are Nullable(Of Guid), so a kit item with no value is sent as NULL, while a
            ' set Guid is sent as it is.
            scCommand.Parameters(18).Value = If(m_gPosKitItemID, DBNull.Value)
            scCommand.Parameters(19).Value = If(m_gPosKitID, DBNull.Value)
            scCommand.Parameters(20).Value = If(m_strNotes, DBNull.Value)
            scCommand.Parameters(21).Value = If(m_blnIsSpecial, DBNull.Value)
            scCommand.Parameters(22).Value = If(m_decPriceBreakPricePerUnitIncTax, DBNull.Value)
            scCommand.Parameters(23).Value = If(m_decPriceBreakTaxPerItem, DBNull.Value)
            scCommand.Parameters(24).Value = If(m_blnTaxable, DBNull.Value)
            scCommand.Parameters(25).Value = If(m_strProductPLU, DBNull.Value)
            scCommand.Parameters(26).Value = If(m_blnPrinted, DBNull.Value)
            scCommand.Parameters(27).Value = If(m_strGiftCardCode, DBNull.Value)
            scCommand.Parameters(28).Value = If(m_blnIsPriceBreak, DBNull.Value)
            scCommand.Parameters(29).Value = If(m_gPosProductOptionID, DBNull.Value)
            scCommand.Parameters(30).Value = If(m_blnIsSurchargeRow, DBNull.Value)
            ' Index 31 is the last one set, which is why the command needs at least 32 parameters;
            ' a new column needs a matching change in the constructor, in Ordinals and here at the
            ' same position.
            scCommand.Parameters(31).Value = If(m_blnIsDiscountable, DBNull.Value)
        End Sub
    End Class
