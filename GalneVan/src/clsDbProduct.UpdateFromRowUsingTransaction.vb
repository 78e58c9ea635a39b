' Writes one product's column values back to the Product table through a single parameterized
' UPDATE that runs inside a connection and transaction supplied by the caller. Update reads every
' column value out of a clsDrProduct row by its field-name key, binds each value to a typed SQL
' parameter, and executes the statement against the row whose fldProductCode matches. The caller
' must open the connection and begin the transaction beforehand, and afterwards decides whether to
' commit or roll back, because nothing here ends the transaction. Failures are passed to
' _T.Exception and rethrown, and every exception except a thread abort is wrapped in an
' ApplicationException.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbProduct

    ''' <summary>
    ''' Shared and Friend, so code in the same assembly calls it without an instance. stTransaction
    ''' must belong to scConnection, because SqlClient rejects a command whose transaction is tied
    ''' to another connection. On a connection with a pending local transaction, SqlClient also
    ''' rejects a command that has no transaction set. The connection is neither opened nor closed
    ''' here, so it must already be open, and it stays open for the caller's further work in the
    ''' same transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrProduct)
        ' The Using block spans the whole body, both catch paths included, so _T is disposed on
        ' success and on every thrown exception alike.
        Using _T As New modPerformance.TraceObject()
            ' Every failure from building or executing the command leaves through the two handlers
            ' below and none is swallowed, so a caller sharing the transaction always learns that
            ' this update did not complete and can roll back.
            Try
                'Grab my command text
                Dim strSQL As String = _
                    "UPDATE [Product] " & _
                    "SET [fldProductEANBarcode] = @fldProductEANBarcode, [fldProductGeneralStatement] = @fldProductGeneralStatement, [fldProductDescription] = @fldProductDescription, [fldProductFixWeight] = @fldProductFixWeight, [fldProductMinWeight] = @fldProductMinWeight, [fldProductMaxWeight] = @fldProductMaxWeight, [fldProductMSAGrade] = @fldProductMSAGrade, [fldProductHungStyle] = @fldProductHungStyle, [fldMSAGrillGradeID] = @fldMSAGrillGradeID, [fldMSACornGradeID] = @fldMSACornGradeID, [fldMSARoastGradeID] = @fldMSARoastGradeID, [fldMSAStirFryGradeID] = @fldMSAStirFryGradeID, [fldMSASlowCookGradeID] = @fldMSASlowCookGradeID, [fldMSAThinSliceGradeID] = @fldMSAThinSliceGradeID, [fldProductActive] = @fldProductActive, [fldProductEnterPieces] = @fldProductEnterPieces, [fldProductPrice] = @fldProductPrice, [fldProductUseExpiry] = @fldProductUseExpiry, [fldProductTareWeight] = @fldProductTareWeight, [fldProductTypeID] = @fldProductTypeID, [fldProductTax] = @fldProductTax, [fldProductWeightBase] = @fldProductWeightBase, [fldSpecieCode] = @fldSpecieCode, [fldProductPackage] = @fldProductPackage, [fldProductGrade] = @fldProductGrade, [fldProductAccountingCode] = @fldProductAccountingCode, [fldProductMinLevel] = @fldProductMinLevel, [fldProductValue] = @fldProductValue, [fldProductLevel] = @fldProductLevel, [fldProductPieces] = @fldProductPieces, [fldProductMinLevel2] = @fldProductMinLevel2, [fldProductMaxLevel] = @fldProductMaxLevel, [fldProductLevelDays] = @fldProductLevelDays, [fldProductLevelDays2] = @fldProductLevelDays2, [fldProductLastPrint] = @fldProductLastPrint, [fldProductTriger] = @fldProductTriger, [fldProductLastWarning] = @fldProductLastWarning, [fldProductMaxLevel2] = @fldProductMaxLevel2, [fldProductLevelWeight] = @fldProductLevelWeight, [fldProductCounter] = @fldProductCounter, [fldProductShelfSize] = @fldProductShelfSize, [fldProductPicked] = @fldProductPicked, [fldProductLocationID] = @fldProductLocationID, [fldProductCustCode] = @fldProductCustCode, [fldProductNonInventory] = @fldProductNonInventory, [fldProductPackets] = @fldProductPackets, [fldProductPacked] = @fldProductPacked, [fldProductPackedWeight] = @fldProductPackedWeight, [fldProductNutritionAllergens] = @fldProductNutritionAllergens, [fldProductNutritionIngredients] = @fldProductNutritionIngredients, [fldProductNutritionPotassium] = @fldProductNutritionPotassium, [fldProductNutritionSodium] = @fldProductNutritionSodium, [fldProductNutritionSugars] = @fldProductNutritionSugars, [fldProductNutritionCarbTotal] = @fldProductNutritionCarbTotal, [fldProductNutritionFat] = @fldProductNutritionFat, [fldProductNutritionFatTotal] = @fldProductNutritionFatTotal, [fldProductNutritionProtein] = @fldProductNutritionProtein, [fldProductNutritionEnergy] = @fldProductNutritionEnergy, [fldProductNutritionSize] = @fldProductNutritionSize, [fldProductNutritionServes] = @fldProductNutritionServes, [fldProductCategoryID] = @fldProductCategoryID, [fldProductCustom1] = @fldProductCustom1, [fldProductCustom2] = @fldProductCustom2, [fldProductCustom3] = @fldProductCustom3, [fldProductCustomText1] = @fldProductCustomText1, [fldProductCustomText2] = @fldProductCustomText2, [fldProductRetailReadyPackage] = @fldProductRetailReadyPackage, [fldPriceRetailCost] = @fldPriceRetailCost, [fldPriceRetailPrice1] = @fldPriceRetailPrice1, [fldPriceRetailPrice2] = @fldPriceRetailPrice2, [fldPriceRetailPrice3] = @fldPriceRetailPrice3, [fldPriceRetailPrice4] = @fldPriceRetailPrice4, [fldPriceRetailPrice5] = @fldPriceRetailPrice5, [fldPriceRetailPrice6] = @fldPriceRetailPrice6, [fldProductRetailReadyDescription] = @fldProductRetailReadyDescription, [fldProductPickedTarget] = @fldProductPickedTarget, [fldProductPickedTargetWeight] = @fldProductPickedTargetWeight, [fldProductRetailReadyFixWeight] = @fldProductRetailReadyFixWeight, [fldProductPiecesDependent] = @fldProductPiecesDependent, [fldPriceRetailPrice7] = @fldPriceRetailPrice7, [fldPriceRetailPrice8] = @fldPriceRetailPrice8, [fldPriceRetailPrice9] = @fldPriceRetailPrice9, [fldPriceRetailPrice10] = @fldPriceRetailPrice10, [fldProductHideReplenishment] = @fldProductHideReplenishment, [fldProductWarningDays] = @fldProductWarningDays, [fldMSAShabuShabuGradeID] = @fldMSAShabuShabuGradeID, [fldMSAYakinikuGradeID] = @fldMSAYakinikuGradeID, [fldProductFrozen] = @fldProductFrozen, [fldProductExport] = @fldProductExport, [fldProductCustom4] = @fldProductCustom4, [fldProductCustom5] = @fldProductCustom5, [ProductIsSynch] = @ProductIsSynch, [ProductLabel] = @ProductLabel, [ProductPrice2] = @ProductPrice2, [ProductPosForeColor] = @ProductPosForeColor, [ProductPosBackColor] = @ProductPosBackColor, [ProductPosSortOrder] = @ProductPosSortOrder, [ProductMinPrice] = @ProductMinPrice " & _
                    "WHERE [fldProductCode] = @fldProductCode"

                'Pass our values to the command for save
                Using cmCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds, double the SqlClient default of 30. A statement still running
                    ' after that raises a SqlException, which the general handler wraps.
                    cmCommand.CommandTimeout = 60
                    ' The product code only feeds the WHERE clause and is absent from the SET
                    ' list, so this method never changes a product's code. SqlClient matches
                    ' parameters by name, so the Add calls need not follow the order of the SQL
                    ' text. Each @name in the text still needs a parameter here, or SQL Server
                    ' rejects the statement. No size is given for this or any other VarChar, so
                    ' each size is taken from the value being sent.
                    cmCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCode)
                    ' The barcode is sent as a 64-bit integer, so the row value must convert to a
                    ' whole number. A value that cannot convert makes ExecuteNonQuery fail, and
                    ' that failure is reported through the general handler.
                    cmCommand.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldProductEANBarcode)
                    cmCommand.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductGeneralStatement)
                    cmCommand.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductDescription)
                    ' Weights, levels, prices and nutrition amounts go out as SQL money, which
                    ' holds at most four decimal places, so further digits in the row value do not
                    ' survive the round trip.
                    cmCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductFixWeight)
                    cmCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMinWeight)
                    cmCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMaxWeight)
                    ' SmallInt limits the grade to the 16-bit range of -32768 to 32767. A larger
                    ' value makes the send fail with an overflow instead of being truncated.
                    cmCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = drRow(clsDbProduct.FieldNamefldProductMSAGrade)
                    cmCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductHungStyle)
                    cmCommand.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAGrillGradeID)
                    cmCommand.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSACornGradeID)
                    cmCommand.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSARoastGradeID)
                    cmCommand.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAStirFryGradeID)
                    cmCommand.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSASlowCookGradeID)
                    cmCommand.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAThinSliceGradeID)
                    ' Bit flags take the row's Boolean value, with True written as 1 and False as
                    ' 0.
                    cmCommand.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductActive)
                    cmCommand.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductEnterPieces)
                    cmCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPrice)
                    cmCommand.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductUseExpiry)
                    cmCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductTareWeight)
                    cmCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductTypeID)
                    cmCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductTax)
                    cmCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductWeightBase)
                    ' The specie code is SmallInt like the MSA grade above, so the same 16-bit
                    ' range applies.
                    cmCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = drRow(clsDbProduct.FieldNamefldSpecieCode)
                    cmCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductPackage)
                    cmCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductGrade)
                    cmCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductAccountingCode)
                    cmCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMinLevel)
                    cmCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductValue)
                    cmCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductLevel)
                    cmCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductPieces)
                    cmCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMinLevel2)
                    cmCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMaxLevel)
                    cmCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductLevelDays)
                    cmCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductLevelDays2)
                    ' DateTime parameters use the SQL datetime type, whose range begins much later
                    ' than the .NET minimum. A DateTime.MinValue left in the row makes the send
                    ' fail with an overflow, which the general handler then wraps.
                    cmCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = drRow(clsDbProduct.FieldNamefldProductLastPrint)
                    cmCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductTriger)
                    cmCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = drRow(clsDbProduct.FieldNamefldProductLastWarning)
                    cmCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMaxLevel2)
                    cmCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductLevelWeight)
                    cmCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductCounter)
                    cmCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductShelfSize)
                    cmCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductPicked)
                    cmCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldProductLocationID)
                    cmCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustCode)
                    cmCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductNonInventory)
                    cmCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPackets)
                    cmCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPacked)
                    cmCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPackedWeight)
                    cmCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductNutritionAllergens)
                    cmCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductNutritionIngredients)
                    cmCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionPotassium)
                    cmCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionSodium)
                    cmCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionSugars)
                    cmCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionCarbTotal)
                    cmCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionFat)
                    cmCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionFatTotal)
                    cmCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionProtein)
                    cmCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionEnergy)
                    cmCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionSize)
                    cmCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionServes)
                    ' Category and location IDs go out as BigInt, so the row values must fit a
                    ' 64-bit integer.
                    cmCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldProductCategoryID)
                    cmCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom1)
                    cmCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom2)
                    cmCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom3)
                    cmCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustomText1)
                    cmCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustomText2)
                    cmCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductRetailReadyPackage)
                    cmCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailCost)
                    cmCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice1)
                    cmCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice2)
                    cmCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice3)
                    cmCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice4)
                    cmCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice5)
                    cmCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice6)
                    cmCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductRetailReadyDescription)
                    ' Count-style fields such as picked target, shelf size and warning days use
                    ' Int, so the row must carry whole numbers in the 32-bit range.
                    cmCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductPickedTarget)
                    cmCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPickedTargetWeight)
                    cmCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductRetailReadyFixWeight)
                    cmCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductPiecesDependent)
                    cmCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice7)
                    cmCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice8)
                    cmCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice9)
                    cmCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice10)
                    cmCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductHideReplenishment)
                    cmCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductWarningDays)
                    cmCommand.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAShabuShabuGradeID)
                    cmCommand.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAYakinikuGradeID)
                    cmCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductFrozen)
                    cmCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductExport)
                    cmCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom4)
                    cmCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom5)

                    ' The columns from here on lack the fld prefix, and the group adds parameter
                    ' types the list above does not use: NVarChar, Decimal and Char. Each one
                    ' still needs a matching SET entry and @ name in the SQL text, so adding a
                    ' column means changing both the text and this list.
                    cmCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNameProductIsSynch)
                    ' NVarChar sends the label as Unicode. The VarChar parameters above send text
                    ' converted to the server collation's code page, so characters outside that
                    ' page survive only in this column.
                    cmCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = drRow(clsDbProduct.FieldNameProductLabel)
                    ' Decimal is given no precision or scale, so both are taken from the value
                    ' being sent. SQL Server then converts the value to the column's declared type
                    ' when it stores it.
                    cmCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = drRow(clsDbProduct.FieldNameProductPrice2)
                    ' Char is given no size either, so the length sent matches the string held in
                    ' the row.
                    cmCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = drRow(clsDbProduct.FieldNameProductPosForeColor)
                    cmCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = drRow(clsDbProduct.FieldNameProductPosBackColor)
                    cmCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNameProductPosSortOrder)
                    cmCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = drRow(clsDbProduct.FieldNameProductMinPrice)

                    ' The count of affected rows is discarded. A code that matches no row
                    ' therefore updates nothing and raises no error, and a code shared by several
                    ' rows updates each of them. Nothing is committed here, so the change becomes
                    ' permanent only when the caller commits stTransaction.
                    cmCommand.ExecuteNonQuery()
                End Using
            Catch exThread As ThreadAbortException
                ' ThreadAbortException derives from Exception, so this handler must stay above the
                ' general one or thread aborts would be wrapped too. The runtime rethrows a
                ' ThreadAbortException at the end of its catch block anyway, and the explicit
                ' Throw keeps the original stack trace.
                _T.Exception(exThread)
                Throw
            Catch ex As Exception
                ' Every other exception, whether it comes from SqlClient, a value conversion or
                ' the timeout, is passed to _T.Exception before it is wrapped.
                _T.Exception(ex)
                ' The wrapper's message names the method and the table, then appends the original
                ' message. The original exception stays reachable as InnerException with its own
                ' type and stack trace. A caller catching SqlException directly never sees one
                ' from this method, because only the ApplicationException escapes this path.
                Throw New ApplicationException("clsDbProduct.Update: Error updating record in table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
End Class
