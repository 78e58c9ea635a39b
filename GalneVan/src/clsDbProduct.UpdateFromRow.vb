' Copies one product record held in a clsDrProduct back into the Product table with a single
' parameterized SQL Server UPDATE. That UPDATE rewrites every listed column for the row whose
' fldProductCode matches. Control runs straight through: the constant statement is paired with one
' typed SqlParameter per placeholder, each filled from drRow through a FieldName constant. The
' command then executes on a fresh connection built from g_strConnectionString. A
' modPerformance.TraceObject brackets the whole call and is told of any exception before it
' propagates. Adding or removing a column needs three matching edits: the SET clause, the
' parameter line and the FieldName constant that line reads.
Option Explicit On
Option Strict On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Math

Partial Public NotInheritable Class clsDbProduct
#Region "Database Functions"

    ''' <summary>
    ''' Overwrites every non-key column in the SET list with drRow's current values, so a caller
    ''' that changed only one field still sends all of them, and any outdated value held in drRow
    ''' replaces what is stored.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrProduct)
        ' The trace object spans the whole method, catch blocks included, so it gets the exception
        ' report before its own disposal at End Using, which also runs when the method throws.
        Using objPerformanceOuter As New modPerformance.TraceObject
            Try
                'build SQL update statement
                Const strSQL = "UPDATE [Product]" & _
                                " SET [fldProductEANBarcode] = @fldProductEANBarcode" & _
                                    ", [fldProductGeneralStatement] = @fldProductGeneralStatement" & _
                                    ", [fldProductDescription] = @fldProductDescription" & _
                                    ", [fldProductFixWeight] = @fldProductFixWeight" & _
                                    ", [fldProductMinWeight] = @fldProductMinWeight" & _
                                    ", [fldProductMaxWeight] = @fldProductMaxWeight" & _
                                    ", [fldProductMSAGrade] = @fldProductMSAGrade" & _
                                    ", [fldProductHungStyle] = @fldProductHungStyle" & _
                                    ", [fldMSAGrillGradeID] = @fldMSAGrillGradeID" & _
                                    ", [fldMSACornGradeID] = @fldMSACornGradeID" & _
                                    ", [fldMSARoastGradeID] = @fldMSARoastGradeID" & _
                                    ", [fldMSAStirFryGradeID] = @fldMSAStirFryGradeID" & _
                                    ", [fldMSASlowCookGradeID] = @fldMSASlowCookGradeID" & _
                                    ", [fldMSAThinSliceGradeID] = @fldMSAThinSliceGradeID" & _
                                    ", [fldProductActive] = @fldProductActive" & _
                                    ", [fldProductEnterPieces] = @fldProductEnterPieces" & _
                                    ", [fldProductPrice] = @fldProductPrice" & _
                                    ", [fldProductUseExpiry] = @fldProductUseExpiry" & _
                                    ", [fldProductTareWeight] = @fldProductTareWeight" & _
                                    ", [fldProductTypeID] = @fldProductTypeID" & _
                                    ", [fldProductTax] = @fldProductTax" & _
                                    ", [fldProductWeightBase] = @fldProductWeightBase" & _
                                    ", [fldSpecieCode] = @fldSpecieCode" & _
                                    ", [fldProductPackage] = @fldProductPackage" & _
                                    ", [fldProductGrade] = @fldProductGrade" & _
                                    ", [fldProductAccountingCode] = @fldProductAccountingCode" & _
                                    ", [fldProductMinLevel] = @fldProductMinLevel" & _
                                    ", [fldProductValue] = @fldProductValue" & _
                                    ", [fldProductLevel] = @fldProductLevel" & _
                                    ", [fldProductPieces] = @fldProductPieces" & _
                                    ", [fldProductMinLevel2] = @fldProductMinLevel2" & _
                                    ", [fldProductMaxLevel] = @fldProductMaxLevel" & _
                                    ", [fldProductLevelDays] = @fldProductLevelDays" & _
                                    ", [fldProductLevelDays2] = @fldProductLevelDays2" & _
                                    ", [fldProductLastPrint] = @fldProductLastPrint" & _
                                    ", [fldProductTriger] = @fldProductTriger" & _
                                    ", [fldProductLastWarning] = @fldProductLastWarning" & _
                                    ", [fldProductMaxLevel2] = @fldProductMaxLevel2" & _
                                    ", [fldProductLevelWeight] = @fldProductLevelWeight" & _
                                    ", [fldProductCounter] = @fldProductCounter" & _
                                    ", [fldProductShelfSize] = @fldProductShelfSize" & _
                                    ", [fldProductPicked] = @fldProductPicked" & _
                                    ", [fldProductLocationID] = @fldProductLocationID" & _
                                    ", [fldProductCustCode] = @fldProductCustCode" & _
                                    ", [fldProductNonInventory] = @fldProductNonInventory" & _
                                    ", [fldProductPackets] = @fldProductPackets" & _
                                    ", [fldProductPacked] = @fldProductPacked" & _
                                    ", [fldProductPackedWeight] = @fldProductPackedWeight" & _
                                    ", [fldProductNutritionAllergens] = @fldProductNutritionAllergens" & _
                                    ", [fldProductNutritionIngredients] = @fldProductNutritionIngredients" & _
                                    ", [fldProductNutritionPotassium] = @fldProductNutritionPotassium" & _
                                    ", [fldProductNutritionSodium] = @fldProductNutritionSodium" & _
                                    ", [fldProductNutritionSugars] = @fldProductNutritionSugars" & _
                                    ", [fldProductNutritionCarbTotal] = @fldProductNutritionCarbTotal" & _
                                    ", [fldProductNutritionFat] = @fldProductNutritionFat" & _
                                    ", [fldProductNutritionFatTotal] = @fldProductNutritionFatTotal" & _
                                    ", [fldProductNutritionProtein] = @fldProductNutritionProtein" & _
                                    ", [fldProductNutritionEnergy] = @fldProductNutritionEnergy" & _
                                    ", [fldProductNutritionSize] = @fldProductNutritionSize" & _
                                    ", [fldProductNutritionServes] = @fldProductNutritionServes" & _
                                    ", [fldProductCategoryID] = @fldProductCategoryID" & _
                                    ", [fldProductCustom1] = @fldProductCustom1" & _
                                    ", [fldProductCustom2] = @fldProductCustom2" & _
                                    ", [fldProductCustom3] = @fldProductCustom3" & _
                                    ", [fldProductCustomText1] = @fldProductCustomText1" & _
                                    ", [fldProductCustomText2] = @fldProductCustomText2" & _
                                    ", [fldProductRetailReadyPackage] = @fldProductRetailReadyPackage" & _
                                    ", [fldPriceRetailCost] = @fldPriceRetailCost" & _
                                    ", [fldPriceRetailPrice1] = @fldPriceRetailPrice1" & _
                                    ", [fldPriceRetailPrice2] = @fldPriceRetailPrice2" & _
                                    ", [fldPriceRetailPrice3] = @fldPriceRetailPrice3" & _
                                    ", [fldPriceRetailPrice4] = @fldPriceRetailPrice4" & _
                                    ", [fldPriceRetailPrice5] = @fldPriceRetailPrice5" & _
                                    ", [fldPriceRetailPrice6] = @fldPriceRetailPrice6" & _
                                    ", [fldProductRetailReadyDescription] = @fldProductRetailReadyDescription" & _
                                    ", [fldProductPickedTarget] = @fldProductPickedTarget" & _
                                    ", [fldProductPickedTargetWeight] = @fldProductPickedTargetWeight" & _
                                    ", [fldProductRetailReadyFixWeight] = @fldProductRetailReadyFixWeight" & _
                                    ", [fldProductPiecesDependent] = @fldProductPiecesDependent" & _
                                    ", [fldPriceRetailPrice7] = @fldPriceRetailPrice7" & _
                                    ", [fldPriceRetailPrice8] = @fldPriceRetailPrice8" & _
                                    ", [fldPriceRetailPrice9] = @fldPriceRetailPrice9" & _
                                    ", [fldPriceRetailPrice10] = @fldPriceRetailPrice10" & _
                                    ", [fldProductHideReplenishment] = @fldProductHideReplenishment" & _
                                    ", [fldProductWarningDays] = @fldProductWarningDays" & _
                                    ", [fldMSAShabuShabuGradeID] = @fldMSAShabuShabuGradeID" & _
                                    ", [fldMSAYakinikuGradeID] = @fldMSAYakinikuGradeID" & _
                                    ", [fldProductFrozen] = @fldProductFrozen" & _
                                    ", [fldProductExport] = @fldProductExport" & _
                                    ", [fldProductCustom4] = @fldProductCustom4" & _
                                    ", [fldProductCustom5] = @fldProductCustom5" & _
                                    ", [ProductIsSynch] = @ProductIsSynch" & _
                                    ", [ProductLabel] = @ProductLabel" & _
                                    ", [ProductPrice2] = @ProductPrice2" & _
                                    ", [ProductPosForeColor] = @ProductPosForeColor" & _
                                    ", [ProductPosBackColor] = @ProductPosBackColor" & _
                                    ", [ProductPosSortOrder] = @ProductPosSortOrder" & _
                                    ", [ProductMinPrice] = @ProductMinPrice" & _
                                " WHERE [fldProductCode] = @fldProductCode"

                ' A new connection is opened per call and disposed at End Using, so nothing is
                ' held between calls; with SqlClient's default pooling the physical connection is
                ' normally reused. A failure to open, such as a bad connection string or an
                ' unreachable server, lands in the general catch below and is wrapped.
                Using objSQLConn As New SqlConnection(g_strConnectionString)
                    ' Opening before the command is built means connection failures surface before
                    ' any value is read from drRow.
                    objSQLConn.Open()
                    Using objCommand As New SqlCommand(strSQL, objSQLConn)
                        ' Allows the statement 60 seconds, twice SqlCommand's 30-second default,
                        ' before a timeout SqlException is raised; that exception is then wrapped
                        ' by the general catch.
                        objCommand.CommandTimeout = 60
                        ' SqlClient binds parameters by name, so the order of these Add calls need
                        ' not follow the SQL text. The key is added first but appears only in the
                        ' WHERE clause, so this method never changes a product's code. Every @name
                        ' in strSQL needs a matching Add here; otherwise the server rejects the
                        ' statement for an undeclared variable and nothing is updated.
                        objCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
                        ' Each value is assigned as returned by drRow's indexer, and the declared
                        ' SqlDbType governs conversion when the command runs. A value that cannot
                        ' convert, for example text in this BigInt slot, fails inside
                        ' ExecuteNonQuery rather than here. Because all parameters travel in one
                        ' statement, no column is written in that case.
                        objCommand.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = drRow(FieldNamefldProductEANBarcode)
                        objCommand.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = drRow(FieldNamefldProductGeneralStatement)
                        objCommand.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductDescription)
                        ' Weights, levels, prices and nutrition amounts are sent as SQL money,
                        ' which has a fixed scale of four decimal places and a bounded range; a
                        ' value outside that range makes the whole update fail.
                        objCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductFixWeight)
                        objCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductMinWeight)
                        objCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductMaxWeight)
                        ' SmallInt accepts -32768 through 32767; a larger value in drRow fails
                        ' conversion and aborts the update, as does the same case for
                        ' fldSpecieCode below.
                        objCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = drRow(FieldNamefldProductMSAGrade)
                        objCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = drRow(FieldNamefldProductHungStyle)
                        objCommand.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAGrillGradeID)
                        objCommand.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSACornGradeID)
                        objCommand.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSARoastGradeID)
                        objCommand.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAStirFryGradeID)
                        objCommand.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSASlowCookGradeID)
                        objCommand.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAThinSliceGradeID)
                        ' Bit parameters carry the row's flags; a Boolean True is stored as 1 and
                        ' False as 0.
                        objCommand.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductActive)
                        objCommand.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = drRow(FieldNamefldProductEnterPieces)
                        objCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = drRow(FieldNamefldProductPrice)
                        objCommand.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = drRow(FieldNamefldProductUseExpiry)
                        objCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductTareWeight)
                        ' Int parameters are 32-bit, so a value beyond the Int32 range fails
                        ' conversion just like the SmallInt case above.
                        objCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                        objCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = drRow(FieldNamefldProductTax)
                        objCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = drRow(FieldNamefldProductWeightBase)
                        objCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldSpecieCode)
                        objCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = drRow(FieldNamefldProductPackage)
                        objCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = drRow(FieldNamefldProductGrade)
                        objCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductAccountingCode)
                        objCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = drRow(FieldNamefldProductMinLevel)
                        objCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = drRow(FieldNamefldProductValue)
                        objCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = drRow(FieldNamefldProductLevel)
                        objCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = drRow(FieldNamefldProductPieces)
                        objCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = drRow(FieldNamefldProductMinLevel2)
                        objCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = drRow(FieldNamefldProductMaxLevel)
                        objCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLevelDays)
                        objCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLevelDays2)
                        ' DateTime maps to SQL datetime, whose range is narrower than .NET
                        ' DateTime, so DateTime.MinValue would be rejected at execution;
                        ' fldProductLastWarning two lines below behaves the same way.
                        objCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = drRow(FieldNamefldProductLastPrint)
                        objCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = drRow(FieldNamefldProductTriger)
                        objCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = drRow(FieldNamefldProductLastWarning)
                        objCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = drRow(FieldNamefldProductMaxLevel2)
                        objCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductLevelWeight)
                        objCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = drRow(FieldNamefldProductCounter)
                        objCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = drRow(FieldNamefldProductShelfSize)
                        objCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = drRow(FieldNamefldProductPicked)
                        objCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductLocationID)
                        objCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustCode)
                        objCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = drRow(FieldNamefldProductNonInventory)
                        objCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = drRow(FieldNamefldProductPackets)
                        objCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = drRow(FieldNamefldProductPacked)
                        objCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductPackedWeight)
                        ' VarChar parameters are added without a size, so SqlClient sizes each one
                        ' from the length of the value it carries, and a string longer than the
                        ' column causes a server-side truncation error instead of being cut on the
                        ' client. VarChar also sends non-Unicode text, so characters outside the
                        ' database code page may not survive.
                        objCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = drRow(FieldNamefldProductNutritionAllergens)
                        objCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = drRow(FieldNamefldProductNutritionIngredients)
                        objCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionPotassium)
                        objCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionSodium)
                        objCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionSugars)
                        objCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionCarbTotal)
                        objCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionFat)
                        objCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionFatTotal)
                        objCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionProtein)
                        objCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionEnergy)
                        objCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionSize)
                        objCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionServes)
                        objCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductCategoryID)
                        objCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom1)
                        objCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom2)
                        objCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom3)
                        objCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustomText1)
                        objCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustomText2)
                        objCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = drRow(FieldNamefldProductRetailReadyPackage)
                        objCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailCost)
                        objCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice1)
                        objCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice2)
                        objCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice3)
                        objCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice4)
                        objCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice5)
                        objCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice6)
                        objCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductRetailReadyDescription)
                        objCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = drRow(FieldNamefldProductPickedTarget)
                        objCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductPickedTargetWeight)
                        objCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductRetailReadyFixWeight)
                        objCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = drRow(FieldNamefldProductPiecesDependent)
                        objCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice7)
                        objCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice8)
                        objCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice9)
                        objCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice10)
                        objCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = drRow(FieldNamefldProductHideReplenishment)
                        objCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = drRow(FieldNamefldProductWarningDays)
                        objCommand.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAShabuShabuGradeID)
                        objCommand.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAYakinikuGradeID)
                        objCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = drRow(FieldNamefldProductFrozen)
                        objCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = drRow(FieldNamefldProductExport)
                        objCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom4)
                        objCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom5)

                        ' The remaining columns have no fld prefix and use different types from
                        ' the block above: NVarChar for Unicode text, Char for fixed-length text
                        ' and Decimal instead of Money. Each @name still has to match exactly one
                        ' SET entry in strSQL.
                        objCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = drRow(FieldNameProductIsSynch)
                        objCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = drRow(FieldNameProductLabel)
                        ' Decimal is added without Precision or Scale, so both are taken from the
                        ' value supplied; the column's own definition then decides whether it
                        ' fits, and a value too large for it fails the update.
                        objCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = drRow(FieldNameProductPrice2)
                        ' Char parameters carry fixed-length text; with no size set the length
                        ' comes from the value, and SQL Server pads a shorter string with spaces
                        ' to the column width when storing it.
                        objCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = drRow(FieldNameProductPosForeColor)
                        objCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = drRow(FieldNameProductPosBackColor)
                        objCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = drRow(FieldNameProductPosSortOrder)
                        objCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = drRow(FieldNameProductMinPrice)

                        ' Runs the single UPDATE and discards the returned row count, so a product
                        ' code that matches no row finishes without any error, and one matching
                        ' several rows updates them all. All columns change together in one
                        ' statement, so a conversion or constraint failure leaves the row as it
                        ' was.
                        objCommand.ExecuteNonQuery()
                    End Using
                    ' Reached only on success; when an exception is thrown, the enclosing Using
                    ' still closes the connection through Dispose.
                    objSQLConn.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' This catch must stay ahead of the general one because VB takes the first
                ' matching Catch; otherwise a thread abort would be wrapped in
                ' ApplicationException. The trace object still records it.
                objPerformanceOuter.Exception(ex)
                ' A bare Throw rethrows the same exception with its original stack trace; in .NET
                ' Framework a ThreadAbortException is raised again at the end of a catch block
                ' anyway, so it cannot be swallowed here.
                Throw
            Catch ex As System.Exception
                ' Every other failure, including SqlException from opening, conversion or
                ' execution, is recorded first, so the trace object sees the original exception
                ' rather than the wrapper.
                objPerformanceOuter.Exception(ex)
                ' Wraps the error with the method and table in the message and keeps the original
                ' as InnerException. For example, a timeout whose message is "Timeout expired."
                ' surfaces as: clsDbProduct.Update: Error updating record in table "Product":
                ' Timeout expired. Callers that need the SqlException details must read
                ' InnerException, since catching SqlException directly will not match.
                Throw New ApplicationException("clsDbProduct.Update: Error updating record in table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region


End Class
