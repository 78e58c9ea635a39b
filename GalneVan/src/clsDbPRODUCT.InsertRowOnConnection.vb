' Writes one product record into the PRODUCT table over a database connection that the caller
' supplies and owns. InsertManualKeys builds a fixed parameterized INSERT and binds every listed
' column from the matching item of drRow, each with an explicit SQL type. It then executes the
' statement once under a 5-second timeout inside a performance trace scope. The connection is
' neither opened nor closed here, so it must already be open when the method is called. On failure
' the exception is first handed to the trace object; a thread abort is rethrown unchanged, and any
' other error is wrapped in an ApplicationException that names the table.
Partial Public NotInheritable Class clsDbPRODUCT
    ''' <summary>
    ''' Inserts exactly one row and returns nothing: no generated identity or row count comes back
    ''' to the caller. Every column value comes from drRow, so the caller must fill all the listed
    ''' fields, including fldProductCode, before calling. A caller that shares the connection across
    ''' several calls gets one independent statement per call, since no transaction is attached to
    ''' the command.
    ''' </summary>
    Friend Overloads Shared Sub InsertManualKeys(scConnection As System.Data.SqlClient.SqlConnection, drRow As clsDrPRODUCT)
        ' The trace object lives for the whole method, so its scope closes on success and on every
        ' exception path. Both Catch blocks report to it while it is still alive, before the
        ' exception leaves the method.
        Using objPerformanceTrace As New modPerformance.TraceObject

            ' Everything from building the command to executing it sits inside this Try. A type
            ' mismatch, a timeout or a constraint violation is therefore reported to the trace
            ' object before it leaves the method.
            Try
                ' The column list and the VALUES list pair up by position: the Nth column receives
                ' the Nth placeholder. Adding or removing a column means editing both lists here
                ' and the matching Parameters.Add call below. If a placeholder has no parameter,
                ' the server rejects the statement because the variable is not declared. Values
                ' never enter the SQL text; they travel only as typed parameters.
                Dim strInsert As String = "INSERT INTO [PRODUCT] ([fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder]) VALUES (@fldProductCode, @fldProductEANBarcode, @fldProductGeneralStatement, @fldProductDescription, @fldProductFixWeight, @fldProductMinWeight, @fldProductMaxWeight, @fldProductMSAGrade, @fldProductHungStyle, @fldMSAGrillGradeID, @fldMSACornGradeID, @fldMSARoastGradeID, @fldMSAStirFryGradeID, @fldMSASlowCookGradeID, @fldMSAThinSliceGradeID, @fldProductActive, @fldProductEnterPieces, @fldProductPrice, @fldProductUseExpiry, @fldProductTareWeight, @fldProductTypeID, @fldProductTax, @fldProductWeightBase, @fldSpecieCode, @fldProductPackage, @fldProductGrade, @fldProductAccountingCode, @fldProductMinLevel, @fldProductValue, @fldProductLevel, @fldProductPieces, @fldProductLevelWeight, @fldProductMaxLevel2, @fldProductLastWarning, @fldProductTriger, @fldProductNonInventory, @fldProductLastPrint, @fldProductLevelDays2, @fldProductLevelDays, @fldProductMaxLevel, @fldProductMinLevel2, @fldProductCounter, @fldProductShelfSize, @fldProductPicked, @fldProductLocationID, @fldProductCustCode, @fldProductPackets, @fldProductPacked, @fldProductNutritionAllergens, @fldProductNutritionIngredients, @fldProductNutritionPotassium, @fldProductNutritionSodium, @fldProductNutritionSugars, @fldProductNutritionCarbTotal, @fldProductNutritionFat, @fldProductNutritionProtein, @fldProductNutritionEnergy, @fldProductNutritionSize, @fldProductNutritionServes, @fldProductCategoryID, @fldProductNutritionFatTotal, @fldProductCustom3, @fldProductCustom2, @fldProductCustom1, @fldProductCustomText2, @fldProductCustomText1, @fldProductPackedWeight, @fldPriceRetailCost, @fldPriceRetailPrice1, @fldPriceRetailPrice2, @fldPriceRetailPrice3, @fldPriceRetailPrice4, @fldPriceRetailPrice5, @fldPriceRetailPrice6, @fldProductRetailReadyDescription, @fldProductRetailReadyPackage, @fldProductPickedTarget, @fldProductPickedTargetWeight, @fldProductRetailReadyFixWeight, @fldProductPiecesDependent, @fldPriceRetailPrice7, @fldPriceRetailPrice8, @fldPriceRetailPrice9, @fldPriceRetailPrice10, @fldProductHideReplenishment, @fldProductWarningDays, @fldProductFrozen, @fldProductExport, @fldMSAShabuShabuGradeID, @fldMSAYakinikuGradeID, @ProductIsSynch, @ProductLabel, @ProductMinPrice, @ProductPrice2, @fldProductCustom4, @fldProductCustom5, @ProductPosForeColor, @ProductPosBackColor, @ProductPosSortOrder)"

                ' The command reuses the caller's connection, and the Using block disposes only
                ' the command, never the connection. If the connection has an open local
                ' transaction, SqlClient refuses to run a command whose Transaction property is
                ' not set, because none is assigned here.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strInsert, scConnection)
                    ' The timeout is in seconds, so a blocked or slow insert is abandoned after 5
                    ' seconds. That surfaces as an exception and reaches the general Catch below,
                    ' where it is wrapped.
                    scCommand.CommandTimeout = 5
                    ' SqlClient binds parameters by name, so the order of these Add calls does not
                    ' have to follow the column order. No size is given, so for variable-length
                    ' string types the size is taken from each value when the command runs. A
                    ' value longer than the column fails on the server as truncation. If an item
                    ' yields Nothing instead of DBNull.Value, SqlClient treats the parameter as
                    ' not supplied and execution fails.
                    scCommand.Parameters.Add("@fldProductCode", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCode)
                    ' BigInt carries a 64-bit integer, so any value that drRow holds for this
                    ' barcode must convert to Int64. Leading zeros are not kept in an integer
                    ' column: 0012345 is stored as 12345.
                    scCommand.Parameters.Add("@fldProductEANBarcode", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductEANBarcode)
                    scCommand.Parameters.Add("@fldProductGeneralStatement", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductGeneralStatement)
                    scCommand.Parameters.Add("@fldProductDescription", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductDescription)
                    ' Money keeps four decimal places, so a weight such as 1.23456 is stored as
                    ' 1.2346. The same rounding applies to every other Money parameter below,
                    ' including the prices, levels and nutrition amounts.
                    scCommand.Parameters.Add("@fldProductFixWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductFixWeight)
                    scCommand.Parameters.Add("@fldProductMinWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMinWeight)
                    scCommand.Parameters.Add("@fldProductMaxWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMaxWeight)
                    ' SmallInt holds only -32768 to 32767. A grade value of 40000 fails the
                    ' conversion when the command executes, and that failure is wrapped by the
                    ' general Catch.
                    scCommand.Parameters.Add("@fldProductMSAGrade", System.Data.SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldProductMSAGrade)
                    scCommand.Parameters.Add("@fldProductHungStyle", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductHungStyle)
                    scCommand.Parameters.Add("@fldMSAGrillGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAGrillGradeID)
                    scCommand.Parameters.Add("@fldMSACornGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSACornGradeID)
                    scCommand.Parameters.Add("@fldMSARoastGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSARoastGradeID)
                    scCommand.Parameters.Add("@fldMSAStirFryGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAStirFryGradeID)
                    scCommand.Parameters.Add("@fldMSASlowCookGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSASlowCookGradeID)
                    scCommand.Parameters.Add("@fldMSAThinSliceGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAThinSliceGradeID)
                    ' Bit parameters take Boolean values, which the server stores as 1 or 0. The
                    ' same applies to every Bit flag in this list.
                    scCommand.Parameters.Add("@fldProductActive", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductActive)
                    scCommand.Parameters.Add("@fldProductEnterPieces", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductEnterPieces)
                    scCommand.Parameters.Add("@fldProductPrice", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPrice)
                    scCommand.Parameters.Add("@fldProductUseExpiry", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductUseExpiry)
                    scCommand.Parameters.Add("@fldProductTareWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductTareWeight)
                    scCommand.Parameters.Add("@fldProductTypeID", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamefldProductTypeID)
                    scCommand.Parameters.Add("@fldProductTax", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductTax)
                    scCommand.Parameters.Add("@fldProductWeightBase", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductWeightBase)
                    scCommand.Parameters.Add("@fldSpecieCode", System.Data.SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldSpecieCode)
                    scCommand.Parameters.Add("@fldProductPackage", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductPackage)
                    scCommand.Parameters.Add("@fldProductGrade", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductGrade)
                    scCommand.Parameters.Add("@fldProductAccountingCode", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductAccountingCode)
                    scCommand.Parameters.Add("@fldProductMinLevel", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMinLevel)
                    scCommand.Parameters.Add("@fldProductValue", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductValue)
                    scCommand.Parameters.Add("@fldProductLevel", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductLevel)
                    scCommand.Parameters.Add("@fldProductPieces", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamefldProductPieces)
                    scCommand.Parameters.Add("@fldProductLevelWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductLevelWeight)
                    scCommand.Parameters.Add("@fldProductMaxLevel2", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMaxLevel2)
                    ' SQL Server's DateTime type rounds fractional seconds to steps of about 1/300
                    ' second. A DateTime value below that type's minimum raises an error when the
                    ' command executes rather than being clamped.
                    scCommand.Parameters.Add("@fldProductLastWarning", System.Data.SqlDbType.DateTime).Value = drRow.Item(FieldNamefldProductLastWarning)
                    scCommand.Parameters.Add("@fldProductTriger", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductTriger)
                    scCommand.Parameters.Add("@fldProductNonInventory", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductNonInventory)
                    scCommand.Parameters.Add("@fldProductLastPrint", System.Data.SqlDbType.DateTime).Value = drRow.Item(FieldNamefldProductLastPrint)
                    scCommand.Parameters.Add("@fldProductLevelDays2", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductLevelDays2)
                    scCommand.Parameters.Add("@fldProductLevelDays", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductLevelDays)
                    scCommand.Parameters.Add("@fldProductMaxLevel", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMaxLevel)
                    scCommand.Parameters.Add("@fldProductMinLevel2", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMinLevel2)
                    scCommand.Parameters.Add("@fldProductCounter", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductCounter)
                    scCommand.Parameters.Add("@fldProductShelfSize", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamefldProductShelfSize)
                    scCommand.Parameters.Add("@fldProductPicked", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamefldProductPicked)
                    scCommand.Parameters.Add("@fldProductLocationID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductLocationID)
                    scCommand.Parameters.Add("@fldProductCustCode", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustCode)
                    scCommand.Parameters.Add("@fldProductPackets", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPackets)
                    scCommand.Parameters.Add("@fldProductPacked", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPacked)
                    scCommand.Parameters.Add("@fldProductNutritionAllergens", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductNutritionAllergens)
                    scCommand.Parameters.Add("@fldProductNutritionIngredients", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductNutritionIngredients)
                    scCommand.Parameters.Add("@fldProductNutritionPotassium", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionPotassium)
                    scCommand.Parameters.Add("@fldProductNutritionSodium", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionSodium)
                    scCommand.Parameters.Add("@fldProductNutritionSugars", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionSugars)
                    scCommand.Parameters.Add("@fldProductNutritionCarbTotal", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionCarbTotal)
                    scCommand.Parameters.Add("@fldProductNutritionFat", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionFat)
                    scCommand.Parameters.Add("@fldProductNutritionProtein", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionProtein)
                    scCommand.Parameters.Add("@fldProductNutritionEnergy", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionEnergy)
                    scCommand.Parameters.Add("@fldProductNutritionSize", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionSize)
                    scCommand.Parameters.Add("@fldProductNutritionServes", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionServes)
                    scCommand.Parameters.Add("@fldProductCategoryID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductCategoryID)
                    scCommand.Parameters.Add("@fldProductNutritionFatTotal", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionFatTotal)
                    scCommand.Parameters.Add("@fldProductCustom3", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom3)
                    scCommand.Parameters.Add("@fldProductCustom2", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom2)
                    scCommand.Parameters.Add("@fldProductCustom1", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom1)
                    scCommand.Parameters.Add("@fldProductCustomText2", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustomText2)
                    scCommand.Parameters.Add("@fldProductCustomText1", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustomText1)
                    scCommand.Parameters.Add("@fldProductPackedWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPackedWeight)
                    scCommand.Parameters.Add("@fldPriceRetailCost", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailCost)
                    scCommand.Parameters.Add("@fldPriceRetailPrice1", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice1)
                    scCommand.Parameters.Add("@fldPriceRetailPrice2", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice2)
                    scCommand.Parameters.Add("@fldPriceRetailPrice3", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice3)
                    scCommand.Parameters.Add("@fldPriceRetailPrice4", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice4)
                    scCommand.Parameters.Add("@fldPriceRetailPrice5", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice5)
                    scCommand.Parameters.Add("@fldPriceRetailPrice6", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice6)
                    scCommand.Parameters.Add("@fldProductRetailReadyDescription", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductRetailReadyDescription)
                    scCommand.Parameters.Add("@fldProductRetailReadyPackage", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductRetailReadyPackage)
                    scCommand.Parameters.Add("@fldProductPickedTarget", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamefldProductPickedTarget)
                    scCommand.Parameters.Add("@fldProductPickedTargetWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPickedTargetWeight)
                    scCommand.Parameters.Add("@fldProductRetailReadyFixWeight", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldProductRetailReadyFixWeight)
                    scCommand.Parameters.Add("@fldProductPiecesDependent", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductPiecesDependent)
                    scCommand.Parameters.Add("@fldPriceRetailPrice7", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice7)
                    scCommand.Parameters.Add("@fldPriceRetailPrice8", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice8)
                    scCommand.Parameters.Add("@fldPriceRetailPrice9", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice9)
                    scCommand.Parameters.Add("@fldPriceRetailPrice10", System.Data.SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice10)
                    scCommand.Parameters.Add("@fldProductHideReplenishment", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductHideReplenishment)
                    scCommand.Parameters.Add("@fldProductWarningDays", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNamefldProductWarningDays)
                    scCommand.Parameters.Add("@fldProductFrozen", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductFrozen)
                    scCommand.Parameters.Add("@fldProductExport", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductExport)
                    scCommand.Parameters.Add("@fldMSAShabuShabuGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAShabuShabuGradeID)
                    scCommand.Parameters.Add("@fldMSAYakinikuGradeID", System.Data.SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAYakinikuGradeID)
                    scCommand.Parameters.Add("@ProductIsSynch", System.Data.SqlDbType.Bit).Value = drRow.Item(FieldNameProductIsSynch)
                    ' This is one of the few Unicode parameters. Label text keeps characters that
                    ' a VarChar column could map to '?' under its collation's code page.
                    scCommand.Parameters.Add("@ProductLabel", System.Data.SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductLabel)
                    ' No precision or scale is set here, so SqlClient infers them from the Decimal
                    ' value itself. The column's own definition then decides any rounding or
                    ' overflow when the value is stored.
                    scCommand.Parameters.Add("@ProductMinPrice", System.Data.SqlDbType.Decimal).Value = drRow.Item(FieldNameProductMinPrice)
                    scCommand.Parameters.Add("@ProductPrice2", System.Data.SqlDbType.Decimal).Value = drRow.Item(FieldNameProductPrice2)
                    scCommand.Parameters.Add("@fldProductCustom4", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom4)
                    scCommand.Parameters.Add("@fldProductCustom5", System.Data.SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom5)
                    ' Char is fixed-length on the server, so a shorter colour value stored in a
                    ' char column is padded with trailing spaces. Code that compares the stored
                    ' value later may need to trim it.
                    scCommand.Parameters.Add("@ProductPosForeColor", System.Data.SqlDbType.Char).Value = drRow.Item(FieldNameProductPosForeColor)
                    scCommand.Parameters.Add("@ProductPosBackColor", System.Data.SqlDbType.Char).Value = drRow.Item(FieldNameProductPosBackColor)
                    ' This is the last of the 99 Add calls. Each placeholder in the VALUES list
                    ' now has a parameter of the same name.
                    scCommand.Parameters.Add("@ProductPosSortOrder", System.Data.SqlDbType.Int).Value = drRow.Item(FieldNameProductPosSortOrder)
                    ' This sends the single INSERT and waits for it to finish. A key, constraint
                    ' or conversion error raised by the server appears here as an exception, and
                    ' the returned row count is discarded.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch Exception As System.Threading.ThreadAbortException
                ' This catch must stay ahead of the general one: VB tests Catch clauses in order,
                ' so otherwise a thread abort would be wrapped as an ordinary insert error. It is
                ' still reported to the trace object first.
                objPerformanceTrace.Exception(Exception)
                ' Throw with no operand rethrows the same abort exception and keeps its original
                ' stack trace, so the abort continues unwrapped.
                Throw
            Catch Exception As System.Exception
                ' This catches every remaining failure, whether from parameter conversion,
                ' timeout, connection state or the server. Each one is reported to the trace
                ' object before being wrapped.
                objPerformanceTrace.Exception(Exception)
                ' The original exception becomes the InnerException, so callers can still read the
                ' SQL error number and stack through it. The new message adds the table name in
                ' front of the original message text.
                Throw New System.ApplicationException("clsDbPRODUCT.Insert: Error inserting record to table ""PRODUCT"": " & Exception.Message, Exception)
            End Try
        End Using
    End Sub

End Class
