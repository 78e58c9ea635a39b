' Writes the editable columns of one PRODUCT record back to SQL Server with a single parameterised
' UPDATE matched on fldProductCode. Each value is read from the supplied clsDrPRODUCT through Item
' with a FieldName constant and bound to a parameter of a fixed SqlDbType. The method opens and
' closes its own connection, so it is not tied to any connection the caller already holds. All
' work runs inside a TraceObject scope: failures are passed to that object and then rethrown, with
' a thread abort rethrown unchanged and anything else wrapped in an ApplicationException. Nothing
' is returned and the number of rows changed is never checked.
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT
    '''<summary>Updates selected record in the Database.</summary>
    Friend Shared Sub Update(ByVal drRow As clsDrPRODUCT)

        ' The trace object's Using block encloses the whole Try, including both Catch blocks, so
        ' Exception is called on it while it is still in scope and it is disposed only after any
        ' rethrow leaves this block.
        Using objPerformanceTrace = New TraceObject()
            ' Building the SQL text, opening the connection, binding every parameter and executing
            ' all sit inside this Try, so a failure at any of these steps reaches the same two
            ' Catch blocks below.
            Try
                'strSQL  - String variable holding SQL statement sent to server

                Dim strSQL As String = "UPDATE [PRODUCT] SET " &
                                            "[fldProductEANBarcode] = @fldProductEANBarcode, " &
                                            "[fldProductGeneralStatement] = @fldProductGeneralStatement, " &
                                            "[fldProductDescription] = @fldProductDescription, " &
                                            "[fldProductFixWeight] = @fldProductFixWeight, " &
                                            "[fldProductMinWeight] = @fldProductMinWeight, " &
                                            "[fldProductMaxWeight] = @fldProductMaxWeight, " &
                                            "[fldProductMSAGrade] = @fldProductMSAGrade, " &
                                            "[fldProductHungStyle] = @fldProductHungStyle, " &
                                            "[fldMSAGrillGradeID] = @fldMSAGrillGradeID, " &
                                            "[fldMSACornGradeID] = @fldMSACornGradeID, " &
                                            "[fldMSARoastGradeID] = @fldMSARoastGradeID, " &
                                            "[fldMSAStirFryGradeID] = @fldMSAStirFryGradeID, " &
                                            "[fldMSASlowCookGradeID] = @fldMSASlowCookGradeID, " &
                                            "[fldMSAThinSliceGradeID] = @fldMSAThinSliceGradeID, " &
                                            "[fldProductActive] = @fldProductActive, " &
                                            "[fldProductEnterPieces] = @fldProductEnterPieces, " &
                                            "[fldProductPrice] = @fldProductPrice, " &
                                            "[fldProductUseExpiry] = @fldProductUseExpiry, " &
                                            "[fldProductTareWeight] = @fldProductTareWeight, " &
                                            "[fldProductTypeID] = @fldProductTypeID, " &
                                            "[fldProductTax] = @fldProductTax, " &
                                            "[fldProductWeightBase] = @fldProductWeightBase, " &
                                            "[fldSpecieCode] = @fldSpecieCode, " &
                                            "[fldProductPackage] = @fldProductPackage, " &
                                            "[fldProductGrade] = @fldProductGrade, " &
                                            "[fldProductAccountingCode] = @fldProductAccountingCode, " &
                                            "[fldProductMinLevel] = @fldProductMinLevel, " &
                                            "[fldProductValue] = @fldProductValue, " &
                                            "[fldProductLevel] = @fldProductLevel, " &
                                            "[fldProductPieces] = @fldProductPieces, " &
                                            "[fldProductLevelWeight] = @fldProductLevelWeight, " &
                                            "[fldProductMaxLevel2] = @fldProductMaxLevel2, " &
                                            "[fldProductLastWarning] = @fldProductLastWarning, " &
                                            "[fldProductTriger] = @fldProductTriger, " &
                                            "[fldProductNonInventory] = @fldProductNonInventory, " &
                                            "[fldProductLastPrint] = @fldProductLastPrint, " &
                                            "[fldProductLevelDays2] = @fldProductLevelDays2, " &
                                            "[fldProductLevelDays] = @fldProductLevelDays, " &
                                            "[fldProductMaxLevel] = @fldProductMaxLevel, " &
                                            "[fldProductMinLevel2] = @fldProductMinLevel2, " &
                                            "[fldProductCounter] = @fldProductCounter, " &
                                            "[fldProductShelfSize] = @fldProductShelfSize, " &
                                            "[fldProductPicked] = @fldProductPicked, " &
                                            "[fldProductLocationID] = @fldProductLocationID, " &
                                            "[fldProductCustCode] = @fldProductCustCode, " &
                                            "[fldProductPackets] = @fldProductPackets, " &
                                            "[fldProductPacked] = @fldProductPacked, " &
                                            "[fldProductNutritionAllergens] = @fldProductNutritionAllergens, " &
                                            "[fldProductNutritionIngredients] = @fldProductNutritionIngredients, " &
                                            "[fldProductNutritionPotassium] = @fldProductNutritionPotassium, " &
                                            "[fldProductNutritionSodium] = @fldProductNutritionSodium, " &
                                            "[fldProductNutritionSugars] = @fldProductNutritionSugars, " &
                                            "[fldProductNutritionCarbTotal] = @fldProductNutritionCarbTotal, " &
                                            "[fldProductNutritionFat] = @fldProductNutritionFat, " &
                                            "[fldProductNutritionProtein] = @fldProductNutritionProtein, " &
                                            "[fldProductNutritionEnergy] = @fldProductNutritionEnergy, " &
                                            "[fldProductNutritionSize] = @fldProductNutritionSize, " &
                                            "[fldProductNutritionServes] = @fldProductNutritionServes, " &
                                            "[fldProductCategoryID] = @fldProductCategoryID, " &
                                            "[fldProductNutritionFatTotal] = @fldProductNutritionFatTotal, " &
                                            "[fldProductCustom3] = @fldProductCustom3, " &
                                            "[fldProductCustom2] = @fldProductCustom2, " &
                                            "[fldProductCustom1] = @fldProductCustom1, " &
                                            "[fldProductCustomText2] = @fldProductCustomText2, " &
                                            "[fldProductCustomText1] = @fldProductCustomText1, " &
                                            "[fldProductPackedWeight] = @fldProductPackedWeight, " &
                                            "[fldPriceRetailCost] = @fldPriceRetailCost, " &
                                            "[fldPriceRetailPrice1] = @fldPriceRetailPrice1, " &
                                            "[fldPriceRetailPrice2] = @fldPriceRetailPrice2, " &
                                            "[fldPriceRetailPrice3] = @fldPriceRetailPrice3, " &
                                            "[fldPriceRetailPrice4] = @fldPriceRetailPrice4, " &
                                            "[fldPriceRetailPrice5] = @fldPriceRetailPrice5, " &
                                            "[fldPriceRetailPrice6] = @fldPriceRetailPrice6, " &
                                            "[fldProductRetailReadyDescription] = @fldProductRetailReadyDescription, " &
                                            "[fldProductRetailReadyPackage] = @fldProductRetailReadyPackage, " &
                                            "[fldProductPickedTarget] = @fldProductPickedTarget, " &
                                            "[fldProductPickedTargetWeight] = @fldProductPickedTargetWeight, " &
                                            "[fldProductRetailReadyFixWeight] = @fldProductRetailReadyFixWeight, " &
                                            "[fldProductPiecesDependent] = @fldProductPiecesDependent, " &
                                            "[fldPriceRetailPrice7] = @fldPriceRetailPrice7, " &
                                            "[fldPriceRetailPrice8] = @fldPriceRetailPrice8, " &
                                            "[fldPriceRetailPrice9] = @fldPriceRetailPrice9, " &
                                            "[fldPriceRetailPrice10] = @fldPriceRetailPrice10, " &
                                            "[fldProductHideReplenishment] = @fldProductHideReplenishment, " &
                                            "[fldProductWarningDays] = @fldProductWarningDays, " &
                                            "[fldProductFrozen] = @fldProductFrozen, " &
                                            "[fldProductExport] = @fldProductExport, " &
                                            "[fldMSAShabuShabuGradeID] = @fldMSAShabuShabuGradeID, " &
                                            "[fldMSAYakinikuGradeID] = @fldMSAYakinikuGradeID, " &
                                            "[ProductIsSynch] = @ProductIsSynch, " &
                                            "[ProductLabel] = @ProductLabel, " &
                                            "[ProductMinPrice] = @ProductMinPrice, " &
                                            "[ProductPrice2] = @ProductPrice2, " &
                                            "[fldProductCustom4] = @fldProductCustom4, " &
                                            "[fldProductCustom5] = @fldProductCustom5, " &
                                            "[ProductPosForeColor] = @ProductPosForeColor, " &
                                            "[ProductPosBackColor] = @ProductPosBackColor, " &
                                            "[ProductPosSortOrder] = @ProductPosSortOrder " &
                                        "WHERE [fldProductCode] = @fldProductCode"

                ' A fresh SqlConnection is created from g_strConnectionString on every call. The
                ' Using block disposes it on every exit path, including when ExecuteNonQuery or a
                ' parameter conversion throws.
                Using objDBConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection must be open before ExecuteNonQuery. If the server cannot be
                    ' reached or the connection string is rejected, the exception from this call
                    ' goes to the general Catch and comes back to the caller as an
                    ' ApplicationException.
                    objDBConnection.Open()

                    ' The command is bound to the UPDATE text and to the connection opened just
                    ' above. Its own Using block releases it before the connection is closed.
                    Using objDBCommand As New System.Data.SqlClient.SqlCommand(strSQL, objDBConnection)
                        ' The With block lets every parameter line below start with a leading dot
                        ' instead of naming objDBCommand again.
                        With objDBCommand
                            ' The time limit is in seconds. If the UPDATE does not finish within
                            ' five seconds, for example because it is blocked waiting on the row,
                            ' SqlClient raises a timeout SqlException, which is wrapped like any
                            ' other failure.
                            .CommandTimeout = 5

                            'Add values for WHERE clause
                            .Parameters.Add("@fldProductCode", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCode)

                            'Add values for UPDATE clause
                            .Parameters.Add("@fldProductEANBarcode", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductEANBarcode)
                            ' SqlClient binds these parameters by name, not by position, so their
                            ' order need not follow the SET list. However, every @name in strSQL
                            ' must have a matching Add line here, and the server rejects the
                            ' statement if one is missing. A column added to the SET list
                            ' therefore needs a parameter here too, with a SqlDbType that fits its
                            ' column. VarChar sends non-Unicode text. Because no Size is given, it
                            ' is taken from the length of each value.
                            .Parameters.Add("@fldProductGeneralStatement", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductGeneralStatement)
                            .Parameters.Add("@fldProductDescription", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductDescription)
                            ' Money parameters carry amounts with four decimal places. The
                            ' weights, levels, prices and nutrition figures below all use this
                            ' type, with ProductMinPrice and ProductPrice2 as the exceptions
                            ' further down.
                            .Parameters.Add("@fldProductFixWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductFixWeight)
                            .Parameters.Add("@fldProductMinWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMinWeight)
                            .Parameters.Add("@fldProductMaxWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMaxWeight)
                            ' SmallInt only holds -32768 to 32767. A value outside that range
                            ' fails when the command executes, not here, because SqlClient
                            ' converts parameter values at execution time.
                            .Parameters.Add("@fldProductMSAGrade", System.Data.SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldProductMSAGrade)
                            .Parameters.Add("@fldProductHungStyle", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductHungStyle)
                            ' These grade IDs, like the location and category IDs further down,
                            ' are sent as 64-bit BigInt values.
                            .Parameters.Add("@fldMSAGrillGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAGrillGradeID)
                            .Parameters.Add("@fldMSACornGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSACornGradeID)
                            .Parameters.Add("@fldMSARoastGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSARoastGradeID)
                            .Parameters.Add("@fldMSAStirFryGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAStirFryGradeID)
                            .Parameters.Add("@fldMSASlowCookGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSASlowCookGradeID)
                            .Parameters.Add("@fldMSAThinSliceGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAThinSliceGradeID)
                            ' Bit parameters take the row's Boolean-style values and write them as
                            ' 0 or 1 into the matching bit columns.
                            .Parameters.Add("@fldProductActive", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductActive)
                            .Parameters.Add("@fldProductEnterPieces", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductEnterPieces)
                            .Parameters.Add("@fldProductPrice", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPrice)
                            .Parameters.Add("@fldProductUseExpiry", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductUseExpiry)
                            .Parameters.Add("@fldProductTareWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductTareWeight)
                            ' Int parameters hold 32-bit whole numbers. Whatever object Item
                            ' returns must convert to one, or execution fails with an error that
                            ' is wrapped as an ApplicationException.
                            .Parameters.Add("@fldProductTypeID", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamefldProductTypeID)
                            .Parameters.Add("@fldProductTax", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductTax)
                            .Parameters.Add("@fldProductWeightBase", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductWeightBase)
                            ' fldSpecieCode is bound as SmallInt, so the same -32768 to 32767
                            ' range applies as for fldProductMSAGrade.
                            .Parameters.Add("@fldSpecieCode", System.Data.SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldSpecieCode)
                            .Parameters.Add("@fldProductPackage", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductPackage)
                            .Parameters.Add("@fldProductGrade", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductGrade)
                            .Parameters.Add("@fldProductAccountingCode", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductAccountingCode)
                            .Parameters.Add("@fldProductMinLevel", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMinLevel)
                            .Parameters.Add("@fldProductValue", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductValue)
                            .Parameters.Add("@fldProductLevel", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductLevel)
                            .Parameters.Add("@fldProductPieces", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamefldProductPieces)
                            .Parameters.Add("@fldProductLevelWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductLevelWeight)
                            .Parameters.Add("@fldProductMaxLevel2", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMaxLevel2)
                            ' A DateTime parameter cannot hold dates before 1 January 1753. A .NET
                            ' DateTime.MinValue left in this field therefore makes ExecuteNonQuery
                            ' fail with an overflow, which surfaces as the wrapped
                            ' ApplicationException.
                            .Parameters.Add("@fldProductLastWarning", System.Data.SqlDbType.DateTime).Value = drRow.Item(FieldNamefldProductLastWarning)
                            .Parameters.Add("@fldProductTriger", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductTriger)
                            .Parameters.Add("@fldProductNonInventory", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductNonInventory)
                            ' The same SQL datetime range applies to fldProductLastPrint as to
                            ' fldProductLastWarning above.
                            .Parameters.Add("@fldProductLastPrint", System.Data.SqlDbType.DateTime).Value = drRow.Item(FieldNamefldProductLastPrint)
                            ' fldProductLevelDays2 and fldProductLevelDays are sent as text
                            ' (VarChar), not as numbers, so the row must supply string-compatible
                            ' values for them.
                            .Parameters.Add("@fldProductLevelDays2", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductLevelDays2)
                            .Parameters.Add("@fldProductLevelDays", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductLevelDays)
                            .Parameters.Add("@fldProductMaxLevel", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMaxLevel)
                            .Parameters.Add("@fldProductMinLevel2", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMinLevel2)
                            .Parameters.Add("@fldProductCounter", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductCounter)
                            .Parameters.Add("@fldProductShelfSize", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamefldProductShelfSize)
                            .Parameters.Add("@fldProductPicked", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamefldProductPicked)
                            .Parameters.Add("@fldProductLocationID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductLocationID)
                            .Parameters.Add("@fldProductCustCode", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustCode)
                            .Parameters.Add("@fldProductPackets", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPackets)
                            .Parameters.Add("@fldProductPacked", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPacked)
                            ' Allergen and ingredient text is bound as VarChar with no declared
                            ' Size, so each value's own length sets the parameter size sent to the
                            ' server.
                            .Parameters.Add("@fldProductNutritionAllergens", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductNutritionAllergens)
                            .Parameters.Add("@fldProductNutritionIngredients", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductNutritionIngredients)
                            .Parameters.Add("@fldProductNutritionPotassium", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionPotassium)
                            .Parameters.Add("@fldProductNutritionSodium", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionSodium)
                            .Parameters.Add("@fldProductNutritionSugars", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionSugars)
                            .Parameters.Add("@fldProductNutritionCarbTotal", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionCarbTotal)
                            .Parameters.Add("@fldProductNutritionFat", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionFat)
                            .Parameters.Add("@fldProductNutritionProtein", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionProtein)
                            .Parameters.Add("@fldProductNutritionEnergy", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionEnergy)
                            .Parameters.Add("@fldProductNutritionSize", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionSize)
                            .Parameters.Add("@fldProductNutritionServes", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionServes)
                            ' fldProductCategoryID uses BigInt like the other ID columns. Its
                            ' parameter is placed among the nutrition values here, which is
                            ' harmless because binding is by name.
                            .Parameters.Add("@fldProductCategoryID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductCategoryID)
                            .Parameters.Add("@fldProductNutritionFatTotal", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionFatTotal)
                            .Parameters.Add("@fldProductCustom3", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom3)
                            .Parameters.Add("@fldProductCustom2", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom2)
                            .Parameters.Add("@fldProductCustom1", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom1)
                            .Parameters.Add("@fldProductCustomText2", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustomText2)
                            .Parameters.Add("@fldProductCustomText1", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustomText1)
                            .Parameters.Add("@fldProductPackedWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPackedWeight)
                            ' The retail cost and the ten retail prices, including
                            ' PriceRetailPrice7 to 10 further down, are all bound as Money.
                            .Parameters.Add("@fldPriceRetailCost", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailCost)
                            .Parameters.Add("@fldPriceRetailPrice1", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice1)
                            .Parameters.Add("@fldPriceRetailPrice2", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice2)
                            .Parameters.Add("@fldPriceRetailPrice3", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice3)
                            .Parameters.Add("@fldPriceRetailPrice4", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice4)
                            .Parameters.Add("@fldPriceRetailPrice5", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice5)
                            .Parameters.Add("@fldPriceRetailPrice6", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice6)
                            .Parameters.Add("@fldProductRetailReadyDescription", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductRetailReadyDescription)
                            .Parameters.Add("@fldProductRetailReadyPackage", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductRetailReadyPackage)
                            ' fldProductPickedTarget is a whole-number Int, while its companion
                            ' fldProductPickedTargetWeight on the next line is Money.
                            .Parameters.Add("@fldProductPickedTarget", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamefldProductPickedTarget)
                            .Parameters.Add("@fldProductPickedTargetWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPickedTargetWeight)
                            .Parameters.Add("@fldProductRetailReadyFixWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductRetailReadyFixWeight)
                            .Parameters.Add("@fldProductPiecesDependent", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductPiecesDependent)
                            .Parameters.Add("@fldPriceRetailPrice7", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice7)
                            .Parameters.Add("@fldPriceRetailPrice8", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice8)
                            .Parameters.Add("@fldPriceRetailPrice9", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice9)
                            .Parameters.Add("@fldPriceRetailPrice10", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice10)
                            .Parameters.Add("@fldProductHideReplenishment", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductHideReplenishment)
                            ' fldProductWarningDays is bound as Int, unlike fldProductLevelDays
                            ' and fldProductLevelDays2, which are bound as VarChar.
                            .Parameters.Add("@fldProductWarningDays", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamefldProductWarningDays)
                            .Parameters.Add("@fldProductFrozen", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductFrozen)
                            .Parameters.Add("@fldProductExport", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductExport)
                            .Parameters.Add("@fldMSAShabuShabuGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAShabuShabuGradeID)
                            .Parameters.Add("@fldMSAYakinikuGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAYakinikuGradeID)
                            ' ProductIsSynch, together with the other columns that lack the fld
                            ' prefix, is updated by this same statement, so it is overwritten with
                            ' whatever the row holds.
                            .Parameters.Add("@ProductIsSynch", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNameProductIsSynch)
                            ' ProductLabel is the only text parameter sent as NVarChar, which
                            ' carries Unicode. The other text columns in this statement use
                            ' VarChar or Char.
                            .Parameters.Add("@ProductLabel", System.Data.SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductLabel)
                            ' Decimal parameters are given no Precision or Scale here, so
                            ' SqlClient derives both from each value it is given.
                            .Parameters.Add("@ProductMinPrice", System.Data.SqlDbType.Decimal).Value = drRow.Item(FieldNameProductMinPrice)
                            .Parameters.Add("@ProductPrice2", System.Data.SqlDbType.Decimal).Value = drRow.Item(FieldNameProductPrice2)
                            .Parameters.Add("@fldProductCustom4", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom4)
                            .Parameters.Add("@fldProductCustom5", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom5)
                            ' The two POS colour values are bound as fixed-length Char with no
                            ' Size, so the parameter length comes from the string supplied.
                            .Parameters.Add("@ProductPosForeColor", System.Data.SqlDbType.Char).Value = drRow.Item(FieldNameProductPosForeColor)
                            .Parameters.Add("@ProductPosBackColor", System.Data.SqlDbType.Char).Value = drRow.Item(FieldNameProductPosBackColor)
                            ' ProductPosSortOrder is the last SET column, and its parameter
                            ' completes the set of names used in strSQL, including @fldProductCode
                            ' for the WHERE clause.
                            .Parameters.Add("@ProductPosSortOrder", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNameProductPosSortOrder)

                            ' The row count returned by ExecuteNonQuery is discarded. A product
                            ' code that matches no row therefore finishes without error and
                            ' changes nothing. If several rows share the code, all of them receive
                            ' these values.
                            .ExecuteNonQuery()
                        End With
                    End Using

                    ' Close runs only on the success path. The enclosing Using block disposes the
                    ' connection anyway when an exception skips this line.
                    objDBConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is caught first because Catch clauses are tried in order. If this
                ' clause came after the general one, the abort would be wrapped in an
                ' ApplicationException.
                objPerformanceTrace.Exception(ex)
                ' The bare Throw rethrows the same abort exception with its original stack trace,
                ' after the trace object has recorded it.
                Throw
            Catch ex As Exception
                ' Every other failure, including connection, timeout, conversion and SQL errors,
                ' is first passed to the trace object.
                objPerformanceTrace.Exception(ex)
                ' Callers receive an ApplicationException whose message starts with the method and
                ' table name and appends the original message. The original exception is kept as
                ' InnerException, so its type and details remain available to handlers.
                Throw New ApplicationException("clsDbPRODUCT.Update: Error updating record in table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

End Class
