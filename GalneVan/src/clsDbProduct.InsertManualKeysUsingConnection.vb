' Writes one product row into the Product table with a parameterized INSERT, using a connection
' the caller supplies. The partial class gains one shared method here. It builds the statement
' text, binds one typed parameter per column from the row object's named items, and runs the
' statement once. The caller owns the connection's lifetime and any transaction around it, because
' nothing here opens, closes or commits. Failures are passed to a trace object and reach the
' caller as an ApplicationException that carries the original error. Thread aborts are the
' exception: they are rethrown unchanged.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbProduct

#Region "Public Constants"

#End Region

#Region "Private classes"


#End Region

#Region "Private Constants"

#End Region

#Region "Private Variables"


#End Region

#Region "Public Properties"

#End Region

#Region "Private Properties"


#End Region

#Region "Public Methods"


    ''' <summary>
    ''' Shared and Friend, so code in the same assembly calls it without an instance. The connection
    ''' must already be open when it arrives, because ExecuteNonQuery below does not open it. The
    ''' method never closes it either, so one open connection can serve many inserts in a row.
    ''' Nothing is returned: drRow is not updated with any server-side value, and the affected-row
    ''' count is discarded.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(scConnection As SqlConnection, drRow As clsDbProduct.clsDrProduct)
        ' The trace object lives for the whole call, including both Catch blocks, because it is
        ' disposed only after the Try ends. The handlers below rely on it still being alive when
        ' they call its Exception method.
        Using oTrace As New TraceObject
            ' Reading values from drRow also sits inside this Try. A Nothing row therefore raises
            ' NullReferenceException on the first Item call and leaves through the general handler
            ' as an ApplicationException, before anything reaches the server.
            Try
                Dim sSql As String

                ' Column names and placeholders are listed in the same order, and each placeholder
                ' is named after its column. Values are never concatenated into this text; they
                ' travel only as parameters, so quotes or other characters in codes and
                ' descriptions are stored literally. Adding a column means extending both lists
                ' here and adding a matching Parameters.Add below. Otherwise the server rejects
                ' the statement because a placeholder has no supplied value.
                sSql = "INSERT INTO [Product] ([fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice]) VALUES (@fldProductCode, @fldProductEANBarcode, @fldProductGeneralStatement, @fldProductDescription, @fldProductFixWeight, @fldProductMinWeight, @fldProductMaxWeight, @fldProductMSAGrade, @fldProductHungStyle, @fldMSAGrillGradeID, @fldMSACornGradeID, @fldMSARoastGradeID, @fldMSAStirFryGradeID, @fldMSASlowCookGradeID, @fldMSAThinSliceGradeID, @fldProductActive, @fldProductEnterPieces, @fldProductPrice, @fldProductUseExpiry, @fldProductTareWeight, @fldProductTypeID, @fldProductTax, @fldProductWeightBase, @fldSpecieCode, @fldProductPackage, @fldProductGrade, @fldProductAccountingCode, @fldProductMinLevel, @fldProductValue, @fldProductLevel, @fldProductPieces, @fldProductMinLevel2, @fldProductMaxLevel, @fldProductLevelDays, @fldProductLevelDays2, @fldProductLastPrint, @fldProductTriger, @fldProductLastWarning, @fldProductMaxLevel2, @fldProductLevelWeight, @fldProductCounter, @fldProductShelfSize, @fldProductPicked, @fldProductLocationID, @fldProductCustCode, @fldProductNonInventory, @fldProductPackets, @fldProductPacked, @fldProductPackedWeight, @fldProductNutritionAllergens, @fldProductNutritionIngredients, @fldProductNutritionPotassium, @fldProductNutritionSodium, @fldProductNutritionSugars, @fldProductNutritionCarbTotal, @fldProductNutritionFat, @fldProductNutritionFatTotal, @fldProductNutritionProtein, @fldProductNutritionEnergy, @fldProductNutritionSize, @fldProductNutritionServes, @fldProductCategoryID, @fldProductCustom1, @fldProductCustom2, @fldProductCustom3, @fldProductCustomText1, @fldProductCustomText2, @fldProductRetailReadyPackage, @fldPriceRetailCost, @fldPriceRetailPrice1, @fldPriceRetailPrice2, @fldPriceRetailPrice3, @fldPriceRetailPrice4, @fldPriceRetailPrice5, @fldPriceRetailPrice6, @fldProductRetailReadyDescription, @fldProductPickedTarget, @fldProductPickedTargetWeight, @fldProductRetailReadyFixWeight, @fldProductPiecesDependent, @fldPriceRetailPrice7, @fldPriceRetailPrice8, @fldPriceRetailPrice9, @fldPriceRetailPrice10, @fldProductHideReplenishment, @fldProductWarningDays, @fldMSAShabuShabuGradeID, @fldMSAYakinikuGradeID, @fldProductFrozen, @fldProductExport, @fldProductCustom4, @fldProductCustom5, @ProductIsSynch, @ProductLabel, @ProductPrice2, @ProductPosForeColor, @ProductPosBackColor, @ProductPosSortOrder, @ProductMinPrice)"
                ' The command is created for this call and disposed by Using, while the caller's
                ' connection stays open. No Transaction is assigned to the command. If the caller
                ' has a pending SqlTransaction on this connection, SqlClient refuses to execute
                ' the command; otherwise the insert runs in autocommit mode.
                Using cmdToExecute As New SqlCommand(sSql, scConnection)
                    ' Sixty seconds instead of the SqlCommand default of thirty. A timeout
                    ' surfaces as a SqlException, which the general handler wraps.
                    cmdToExecute.CommandTimeout = 60

                    ' Parameters bind by name, so the order of these Add calls need not follow the
                    ' SQL text, but every name must match a placeholder exactly. The VarChar
                    ' parameters have no size, so SqlClient infers it from each value's length,
                    ' and length checks against the column are left to the server. DBNull.Value
                    ' from drRow.Item is sent as SQL NULL.
                    cmdToExecute.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCode)
                    ' BigInt means the barcode must fit a 64-bit integer. A non-numeric or
                    ' oversized value fails conversion when the command runs and is caught by the
                    ' general handler.
                    cmdToExecute.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductEANBarcode)
                    cmdToExecute.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductGeneralStatement)
                    cmdToExecute.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductDescription)
                    ' Weights, levels, prices and nutrition figures are sent as Money, which keeps
                    ' four decimal places. A value such as 1.2345 survives exactly, but any
                    ' further fraction digits do not.
                    cmdToExecute.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductFixWeight)
                    cmdToExecute.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMinWeight)
                    cmdToExecute.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMaxWeight)
                    ' SmallInt accepts -32768 to 32767. A larger value in the row fails conversion
                    ' at execution instead of being truncated.
                    cmdToExecute.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldProductMSAGrade)
                    cmdToExecute.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductHungStyle)
                    cmdToExecute.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAGrillGradeID)
                    cmdToExecute.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSACornGradeID)
                    cmdToExecute.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSARoastGradeID)
                    cmdToExecute.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAStirFryGradeID)
                    cmdToExecute.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSASlowCookGradeID)
                    cmdToExecute.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAThinSliceGradeID)
                    ' Bit parameters take Boolean values: True is stored as 1 and False as 0.
                    cmdToExecute.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductActive)
                    cmdToExecute.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductEnterPieces)
                    cmdToExecute.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPrice)
                    cmdToExecute.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductUseExpiry)
                    cmdToExecute.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductTareWeight)
                    ' Int holds 32-bit values, while the ID columns above use BigInt. An ID above
                    ' Int32.MaxValue is therefore accepted there but not here.
                    cmdToExecute.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow.Item(FieldNamefldProductTypeID)
                    cmdToExecute.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductTax)
                    cmdToExecute.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductWeightBase)
                    cmdToExecute.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldSpecieCode)
                    cmdToExecute.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductPackage)
                    cmdToExecute.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductGrade)
                    cmdToExecute.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductAccountingCode)
                    cmdToExecute.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMinLevel)
                    cmdToExecute.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductValue)
                    cmdToExecute.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductLevel)
                    cmdToExecute.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = drRow.Item(FieldNamefldProductPieces)
                    cmdToExecute.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMinLevel2)
                    cmdToExecute.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMaxLevel)
                    cmdToExecute.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductLevelDays)
                    cmdToExecute.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductLevelDays2)
                    ' DateTime maps to the SQL datetime type, whose range is narrower than .NET
                    ' DateTime. An unset DateTime.MinValue in the row is rejected rather than
                    ' stored, so DBNull is the way to leave this column empty.
                    cmdToExecute.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldProductLastPrint)
                    cmdToExecute.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductTriger)
                    cmdToExecute.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldProductLastWarning)
                    cmdToExecute.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductMaxLevel2)
                    cmdToExecute.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductLevelWeight)
                    cmdToExecute.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductCounter)
                    cmdToExecute.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = drRow.Item(FieldNamefldProductShelfSize)
                    cmdToExecute.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = drRow.Item(FieldNamefldProductPicked)
                    cmdToExecute.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductLocationID)
                    cmdToExecute.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustCode)
                    cmdToExecute.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductNonInventory)
                    cmdToExecute.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPackets)
                    cmdToExecute.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPacked)
                    cmdToExecute.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPackedWeight)
                    cmdToExecute.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductNutritionAllergens)
                    cmdToExecute.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductNutritionIngredients)
                    cmdToExecute.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionPotassium)
                    cmdToExecute.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionSodium)
                    cmdToExecute.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionSugars)
                    cmdToExecute.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionCarbTotal)
                    cmdToExecute.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionFat)
                    cmdToExecute.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionFatTotal)
                    cmdToExecute.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionProtein)
                    cmdToExecute.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionEnergy)
                    cmdToExecute.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionSize)
                    cmdToExecute.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductNutritionServes)
                    cmdToExecute.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldProductCategoryID)
                    cmdToExecute.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom1)
                    cmdToExecute.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom2)
                    cmdToExecute.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom3)
                    cmdToExecute.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustomText1)
                    cmdToExecute.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustomText2)
                    cmdToExecute.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductRetailReadyPackage)
                    cmdToExecute.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailCost)
                    cmdToExecute.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice1)
                    cmdToExecute.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice2)
                    cmdToExecute.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice3)
                    cmdToExecute.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice4)
                    cmdToExecute.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice5)
                    cmdToExecute.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice6)
                    cmdToExecute.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductRetailReadyDescription)
                    cmdToExecute.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = drRow.Item(FieldNamefldProductPickedTarget)
                    cmdToExecute.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductPickedTargetWeight)
                    cmdToExecute.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = drRow.Item(FieldNamefldProductRetailReadyFixWeight)
                    cmdToExecute.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductPiecesDependent)
                    cmdToExecute.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice7)
                    cmdToExecute.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice8)
                    cmdToExecute.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice9)
                    cmdToExecute.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = drRow.Item(FieldNamefldPriceRetailPrice10)
                    cmdToExecute.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductHideReplenishment)
                    cmdToExecute.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = drRow.Item(FieldNamefldProductWarningDays)
                    cmdToExecute.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAShabuShabuGradeID)
                    cmdToExecute.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldMSAYakinikuGradeID)
                    cmdToExecute.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductFrozen)
                    cmdToExecute.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = drRow.Item(FieldNamefldProductExport)
                    cmdToExecute.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom4)
                    cmdToExecute.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldProductCustom5)


                    ' The last columns drop the fld prefix, and their FieldName members and
                    ' placeholder names follow the same pattern. Each of them must be kept aligned
                    ' with the SQL text by hand.
                    cmdToExecute.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = drRow.Item(FieldNameProductIsSynch)
                    ' Unlike the VarChar parameters above, NVarChar carries Unicode text.
                    ' Characters outside the database code page in this label reach the column
                    ' intact when the column is also Unicode.
                    cmdToExecute.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = drRow.Item(FieldNameProductLabel)
                    ' Decimal is given no precision or scale, so SqlClient derives both from the
                    ' value itself. For example, 12.50 is sent with scale 2, and the column's own
                    ' definition decides how it is stored.
                    cmdToExecute.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = drRow.Item(FieldNameProductPrice2)
                    ' Char is fixed-length, and with no size given SqlClient takes the length from
                    ' the value. In a char(n) column, a shorter colour value comes back padded
                    ' with trailing spaces when read.
                    cmdToExecute.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = drRow.Item(FieldNameProductPosForeColor)
                    cmdToExecute.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = drRow.Item(FieldNameProductPosBackColor)
                    cmdToExecute.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = drRow.Item(FieldNameProductPosSortOrder)
                    cmdToExecute.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = drRow.Item(FieldNameProductMinPrice)

                    ' Runs the single INSERT. The returned count is not checked, so success is
                    ' signalled only by the absence of an exception. Server errors such as a
                    ' duplicate key or a constraint violation are thrown from this call.
                    cmdToExecute.ExecuteNonQuery()
                End Using


            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException gets its own Catch ahead of the general one, because VB
                ' takes the first matching Catch and this type also derives from Exception. It is
                ' traced and then rethrown untouched rather than wrapped.
                oTrace.Exception(ex)
                ' A bare Throw keeps the original stack trace.
                Throw
            Catch ex As Exception
                ' The original exception is traced before wrapping, so the trace records the inner
                ' error rather than the wrapper.
                oTrace.Exception(ex)
                ' The original exception becomes InnerException, so callers can still read a
                ' SqlException number. For example, a primary key violation reaches the caller as
                ' clsDbProduct.Insert: Error inserting record to table "Product": Violation of
                ' PRIMARY KEY constraint followed by the server's text. The prefix is fixed text
                ' and reads Insert for this method too.
                Throw New ApplicationException("clsDbProduct.Insert: Error inserting record to table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
