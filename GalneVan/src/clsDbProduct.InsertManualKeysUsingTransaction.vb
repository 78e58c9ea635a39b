Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports BradaNor.clsDbTransaction
Imports BradaNor.clsDbTransaction.clsDbTransDetail
Partial Public NotInheritable Class clsDbProduct


#Region "insert"

    ''' <summary>
    ''' Inserts one Product row on the caller's connection and inside the caller's transaction.
    ''' Nothing here opens, commits or rolls back. The row only becomes permanent when the caller
    ''' commits, and after a failure the rollback is left to the caller.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDbProduct.clsDrProduct)
        ' The trace scope is disposed on every exit, including when an exception leaves the
        ' method.
        Using scope = New modPerformance.TraceObject()
#If TRACE_METHODS Then
                ' This exists only when TRACE_METHODS is defined and is never assigned here, so
                ' the Finally block records Nothing.
                Dim methodProps As String = Nothing
#End If

            ' The Try sits inside the trace scope's Using, so scope is still in reach in both
            ' Catch blocks and the Finally block. Building the SQL text, adding parameters and
            ' executing are all inside the Try, so a failure at any of those steps reaches the
            ' same handlers. The command's own Using ends before a Catch runs, so the command is
            ' already disposed when the failure is recorded.
            Try

                ' The column list and the VALUES list are matched by position, not by name. A new
                ' column needs its placeholder at the same position in VALUES and a matching
                ' parameter added below. Otherwise values land in the wrong columns or the
                ' statement fails.
                Dim sSQLCommand As String = "INSERT INTO [Product] " _
                   & "([fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], " _
                                & "[fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], " _
                                & "[fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], " _
                                & "[fldProductActive], " _
                                & "[fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], " _
                                & "[fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], " _
                                & "[fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], " _
                                & "[fldProductMinLevel2], [fldProductMaxLevel], " _
                                & "[fldProductLevelDays], [fldProductLevelDays2], " _
                                & "[fldProductLastPrint], [fldProductTriger], " _
                                & "[fldProductLastWarning], [fldProductMaxLevel2], " _
                                & "[fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], " _
                                & "[fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], " _
                                & "[fldProductPackets], [fldProductPacked], [fldProductPackedWeight], " _
                                & "[fldProductNutritionAllergens], [fldProductNutritionIngredients], " _
                                & "[fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], " _
                                & "[fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], " _
                                & "[fldProductNutritionProtein], [fldProductNutritionEnergy], " _
                                & "[fldProductNutritionSize], [fldProductNutritionServes], " _
                                & "[fldProductCategoryID], [fldProductCustom1], " _
                                & "[fldProductCustom2], [fldProductCustom3], " _
                                & "[fldProductCustomText1], [fldProductCustomText2], " _
                                & "[fldProductRetailReadyPackage], " _
                                & "[fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " _
                                & "[fldProductRetailReadyDescription], " _
                                & "[fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " _
                                & "[fldProductPiecesDependent], " _
                                & "[fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], " _
                                & "[fldProductHideReplenishment], [fldProductWarningDays], " _
                                & "[fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], " _
                                & "[fldProductFrozen], [fldProductExport], " _
                                & "[fldProductCustom4], [fldProductCustom5], " _
                                & "[ProductIsSynch], " _
                                & "[ProductLabel], " _
                                & "[ProductPrice2], " _
                                & "[ProductPosForeColor], " _
                                & "[ProductPosBackColor], " _
                                & "[ProductPosSortOrder], " _
                                & "[ProductMinPrice]) " _
                    & "VALUES (@fldProductCode, @fldProductEANBarcode, @fldProductGeneralStatement, @fldProductDescription, @fldProductFixWeight, @fldProductMinWeight, @fldProductMaxWeight, " _
                                & "@fldProductMSAGrade, @fldProductHungStyle, @fldMSAGrillGradeID, @fldMSACornGradeID, " _
                                & "@fldMSARoastGradeID, @fldMSAStirFryGradeID, @fldMSASlowCookGradeID, @fldMSAThinSliceGradeID, " _
                                & "@fldProductActive, " _
                                & "@fldProductEnterPieces, @fldProductPrice, @fldProductUseExpiry, @fldProductTareWeight, " _
                                & "@fldProductTypeID, @fldProductTax, @fldProductWeightBase, @fldSpecieCode, @fldProductPackage, @fldProductGrade, @fldProductAccountingCode, " _
                                & "@fldProductMinLevel, @fldProductValue, @fldProductLevel, @fldProductPieces, " _
                                & "@fldProductMinLevel2, @fldProductMaxLevel, " _
                                & "@fldProductLevelDays, @fldProductLevelDays2, " _
                                & "@fldProductLastPrint, @fldProductTriger, " _
                                & "@fldProductLastWarning, @fldProductMaxLevel2, " _
                                & "@fldProductLevelWeight, @fldProductCounter, @fldProductShelfSize, @fldProductPicked, " _
                                & "@fldProductLocationID, @fldProductCustCode, @fldProductNonInventory, " _
                                & "@fldProductPackets, @fldProductPacked, @fldProductPackedWeight, " _
                                & "@fldProductNutritionAllergens, @fldProductNutritionIngredients, " _
                                & "@fldProductNutritionPotassium, @fldProductNutritionSodium, @fldProductNutritionSugars, " _
                                & "@fldProductNutritionCarbTotal, @fldProductNutritionFat, @fldProductNutritionFatTotal, " _
                                & "@fldProductNutritionProtein, @fldProductNutritionEnergy, " _
                                & "@fldProductNutritionSize, @fldProductNutritionServes, " _
                                & "@fldProductCategoryID, @fldProductCustom1, " _
                                & "@fldProductCustom2, @fldProductCustom3, " _
                                & "@fldProductCustomText1, @fldProductCustomText2, " _
                                & "@fldProductRetailReadyPackage, " _
                                & "@fldPriceRetailCost, @fldPriceRetailPrice1, @fldPriceRetailPrice2, @fldPriceRetailPrice3, @fldPriceRetailPrice4, @fldPriceRetailPrice5, @fldPriceRetailPrice6, " _
                                & "@fldProductRetailReadyDescription, " _
                                & "@fldProductPickedTarget, @fldProductPickedTargetWeight, @fldProductRetailReadyFixWeight, " _
                                & "@fldProductPiecesDependent, " _
                                & "@fldPriceRetailPrice7, @fldPriceRetailPrice8, @fldPriceRetailPrice9, @fldPriceRetailPrice10, " _
                                & "@fldProductHideReplenishment, @fldProductWarningDays, " _
                                & "@fldMSAShabuShabuGradeID, @fldMSAYakinikuGradeID, " _
                                & "@fldProductFrozen, @fldProductExport, " _
                                & "@fldProductCustom4, @fldProductCustom5, " _
                                & "@ProductIsSynch, " _
                                & "@ProductLabel, " _
                                & "@ProductPrice2, " _
                                & "@ProductPosForeColor, " _
                                & "@ProductPosBackColor, " _
                                & "@ProductPosSortOrder, " _
                                & "@ProductMinPrice)"

                ' The transaction has to be passed to the command. While the connection has a
                ' pending local transaction, SqlClient refuses to run a command that is not
                ' enlisted in it.
                Using scCommand As New SqlClient.SqlCommand(sSQLCommand, scConnection, stTransaction)

                    ' Sixty seconds instead of the 30-second default. A timeout raises a
                    ' SqlException, which the general handler below wraps.
                    scCommand.CommandTimeout = 60

                    'control data.
                    scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCode)
                    ' Each value is sent as the row holds it. DBNull.Value goes to the server as
                    ' SQL NULL, while a value of Nothing leaves the parameter unsupplied and the
                    ' insert fails. The barcode is stored as a number, so leading zeros are not
                    ' kept: 0012345678905 is stored as 12345678905.
                    scCommand.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldProductEANBarcode)
                    ' VarChar parameters have no size set, so the size is taken from each value. A
                    ' value longer than its column is rejected by the server rather than cut short
                    ' here.
                    scCommand.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductGeneralStatement)
                    ' An empty description is sent as an empty string, which the server keeps
                    ' apart from NULL. Only DBNull.Value gives a NULL column.
                    scCommand.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductDescription)
                    ' Weights, levels, prices and nutrition amounts all go as Money, which keeps
                    ' four decimal places. A weight of 1.5 is held as 1.5000, and digits past the
                    ' fourth are not kept.
                    scCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductFixWeight)
                    ' No check here that the minimum is at most the maximum. Both weights go to
                    ' the server exactly as the row holds them, and any such rule has to be kept
                    ' by the caller or by the table.
                    scCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMinWeight)
                    ' Money covers about plus or minus 922 trillion. A value outside that range
                    ' fails the whole insert, and the server then holds no part of the row.
                    scCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMaxWeight)
                    ' SmallInt holds -32768 to 32767. A grade or species code outside that range
                    ' fails the insert.
                    scCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = drRow(clsDbProduct.FieldNamefldProductMSAGrade)
                    ' Hung style is free text sent as VarChar, so no list of allowed styles is
                    ' enforced here.
                    scCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductHungStyle)
                    ' The grade IDs are BigInt, while the MSA grade above is SmallInt. A number
                    ' that fits here can still be too large for that one, so the two need separate
                    ' range checks.
                    scCommand.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAGrillGradeID)
                    ' Each grade ID is read on its own from the row. A missing grade should be
                    ' DBNull.Value so that it becomes NULL rather than failing the insert.
                    scCommand.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSACornGradeID)
                    ' Like the other grade IDs, this goes as BigInt, which accepts values up to
                    ' about 9.2 quintillion.
                    scCommand.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSARoastGradeID)
                    ' Parameters are matched to the VALUES placeholders by name, not by the order
                    ' they are added. The order of these Add calls can change freely, but each
                    ' placeholder still needs one.
                    scCommand.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAStirFryGradeID)
                    ' A placeholder in the SQL text with no parameter of the same name makes the
                    ' server reject the statement with an undeclared-variable error. That
                    ' SqlException is wrapped like any other failure.
                    scCommand.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSASlowCookGradeID)
                    ' The thin slice grade ID is sent as BigInt, the same as the grade IDs before
                    ' it.
                    scCommand.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAThinSliceGradeID)
                    ' Bit stores True as 1 and False as 0. The active flag is written as the row
                    ' holds it, with no default applied here.
                    scCommand.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductActive)
                    ' The enter-pieces flag is another Bit and follows the same True to 1 rule.
                    scCommand.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductEnterPieces)
                    ' The price is Money. For example, 12.3 is held as 12.3000.
                    scCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPrice)
                    ' The use-expiry flag is sent as Bit.
                    scCommand.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductUseExpiry)
                    ' The tare weight is Money, like the other weights. Nothing here checks it
                    ' against the fixed weight or the minimum and maximum weights.
                    scCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductTareWeight)
                    ' Int holds -2,147,483,648 to 2,147,483,647, which is a narrower range than
                    ' the BigInt IDs above.
                    scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductTypeID)
                    ' The tax flag is a Bit, not a rate, so only yes or no is stored here.
                    scCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductTax)
                    ' The weight-base flag is sent as Bit.
                    scCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductWeightBase)
                    ' The species code is the second SmallInt parameter and has the same range
                    ' limit as the MSA grade.
                    scCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = drRow(clsDbProduct.FieldNamefldSpecieCode)
                    ' The package, grade and accounting code are text. Each one's size comes from
                    ' its own value on every call.
                    scCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductPackage)
                    ' The grade here is VarChar text, separate from the numeric MSA grade and
                    ' grade-ID columns above.
                    scCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductGrade)
                    ' The accounting code is kept as text, so a leading zero in a value such as
                    ' 0042 is kept, unlike in the BigInt barcode.
                    scCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductAccountingCode)
                    ' The stock levels are Money, so fractional levels such as 2.5 are kept to
                    ' four decimal places.
                    scCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMinLevel)
                    ' The product value is sent as Money.
                    scCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductValue)
                    ' The current level is Money, so a level written here with more than four
                    ' decimal places is rounded to four.
                    scCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductLevel)
                    ' The piece count is an Int, so whole numbers only. Nothing here relates it to
                    ' the level values.
                    scCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductPieces)
                    ' The second minimum and maximum levels are independent Money values, with no
                    ' ordering enforced between them or with the first pair.
                    scCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMinLevel2)
                    ' The maximum level is not compared with the minimum level here.
                    scCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMaxLevel)
                    ' The level days are stored as text, not as a number, so whatever form the row
                    ' holds is written as is.
                    scCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductLevelDays)
                    ' The second level-days value is VarChar too and is written independently of
                    ' the first.
                    scCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductLevelDays2)
                    ' SQL datetime starts at 1 January 1753. An earlier date, such as
                    ' DateTime.MinValue, fails the insert instead of being stored.
                    scCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = drRow(clsDbProduct.FieldNamefldProductLastPrint)
                    ' The trigger flag is a Bit written as the row holds it.
                    scCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductTriger)
                    ' The last-warning date has the same 1753 lower limit. Datetime also keeps
                    ' time only to steps of about 3 ms, so 12:00:00.001 is stored as 12:00:00.000.
                    scCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = drRow(clsDbProduct.FieldNamefldProductLastWarning)
                    ' The second maximum level is Money, with no check against the second minimum
                    ' level.
                    scCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductMaxLevel2)
                    ' The level weight is Money, with four decimal places.
                    scCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductLevelWeight)
                    ' The counter is a Bit flag, not a count, so only True or False is stored.
                    scCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductCounter)
                    ' The shelf size is a whole number sent as Int.
                    scCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductShelfSize)
                    ' The picked value is an Int. It is written as given, with no increment
                    ' applied here.
                    scCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductPicked)
                    ' The location ID is BigInt. Nothing here confirms that the location exists,
                    ' so that is left to any constraint on the table.
                    scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldProductLocationID)
                    ' The customer code is VarChar text.
                    scCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustCode)
                    ' The non-inventory flag is sent as Bit.
                    scCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductNonInventory)
                    ' Packets and packed go as Money even though they read as counts. A value of 3
                    ' is held as 3.0000.
                    scCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPackets)
                    ' The packed amount is Money, so it is kept to four decimal places.
                    scCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPacked)
                    ' The packed weight is Money, like the other weights.
                    scCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPackedWeight)
                    ' Allergen text goes as VarChar. Its size comes from its own value, so long
                    ' and short lists are sent with different sizes.
                    scCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductNutritionAllergens)
                    ' The ingredients text is VarChar, so characters outside the server's code
                    ' page may not survive, unlike in the NVarChar label.
                    scCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductNutritionIngredients)
                    ' The nutrition amounts are Money with four decimal places. For example,
                    ' 0.12345 becomes 0.1235.
                    scCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionPotassium)
                    ' The sodium amount is Money.
                    scCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionSodium)
                    ' The sugars amount is Money.
                    scCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionSugars)
                    ' The total carbohydrate amount is Money. Nothing here checks that the parts
                    ' add up to the totals.
                    scCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionCarbTotal)
                    ' The fat and total fat values are written separately, and nothing here
                    ' compares the two.
                    scCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionFat)
                    ' The total fat amount is Money.
                    scCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionFatTotal)
                    ' The protein amount is Money.
                    scCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionProtein)
                    ' The energy amount is Money, written in whatever unit the row holds.
                    scCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionEnergy)
                    ' The serving size is Money, so fractional sizes such as 150.5 are kept.
                    scCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionSize)
                    ' The number of serves is Money too, so a value such as 2.5 is stored as
                    ' 2.5000.
                    scCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductNutritionServes)
                    ' The category ID is BigInt. Whether the category exists is not checked here.
                    scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldProductCategoryID)
                    ' The custom fields are free VarChar text with no format imposed here.
                    scCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom1)
                    ' Custom field 2 is VarChar.
                    scCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom2)
                    ' Custom field 3 is VarChar.
                    scCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom3)

                    ' The custom text fields are VarChar and are written as given.
                    scCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustomText1)
                    ' Custom text field 2 is VarChar.
                    scCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustomText2)
                    ' The retail-ready package is text, separate from the package column above.
                    scCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductRetailReadyPackage)
                    ' The retail cost and the ten retail prices are independent Money values.
                    ' Nothing here requires a price to be at least the cost or the prices to rise
                    ' in order.
                    scCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailCost)
                    ' Retail price 1 is Money.
                    scCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice1)
                    ' Retail price 2 is Money.
                    scCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice2)
                    ' Retail price 3 is Money.
                    scCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice3)
                    ' Retail price 4 is Money.
                    scCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice4)
                    ' Retail price 5 is Money.
                    scCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice5)
                    ' Retail price 6 is Money. Prices 7 to 10 come later in the column list, so
                    ' their positions in VALUES follow that later place.
                    scCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice6)
                    ' The retail-ready description is VarChar text, separate from the main
                    ' description.
                    scCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductRetailReadyDescription)
                    ' The picked target is an Int, while the target weight next to it is Money.
                    scCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductPickedTarget)
                    ' The picked target weight is Money.
                    scCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductPickedTargetWeight)
                    ' The retail-ready fixed weight is Money, independent of the main fixed
                    ' weight.
                    scCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldProductRetailReadyFixWeight)
                    ' The pieces-dependent flag is sent as Bit.
                    scCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductPiecesDependent)
                    ' Retail prices 7 to 10 sit after pieces-dependent in both the column list and
                    ' the VALUES list, and both lists must keep that same place.
                    scCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice7)
                    ' Retail price 8 is Money.
                    scCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice8)
                    ' Retail price 9 is Money.
                    scCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice9)
                    ' Retail price 10 is Money.
                    scCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = drRow(clsDbProduct.FieldNamefldPriceRetailPrice10)
                    ' The hide-replenishment flag is a Bit.
                    scCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductHideReplenishment)
                    ' The warning days are a whole-number Int, unlike the level days, which are
                    ' stored as text.
                    scCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNamefldProductWarningDays)
                    ' These two grade IDs are BigInt, like the other MSA grade IDs.
                    scCommand.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAShabuShabuGradeID)
                    ' The yakiniku grade ID is BigInt.
                    scCommand.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = drRow(clsDbProduct.FieldNamefldMSAYakinikuGradeID)
                    ' The frozen flag is sent as Bit.
                    scCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductFrozen)
                    ' The export flag is sent as Bit.
                    scCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNamefldProductExport)
                    ' Custom fields 4 and 5 are VarChar, like custom fields 1 to 3.
                    scCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom4)
                    ' Custom field 5 is VarChar.
                    scCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = drRow(clsDbProduct.FieldNamefldProductCustom5)

                    ' From here on, the columns have no fld prefix. The column name in the SQL
                    ' text and the field-name constant used to read the row are separate, so
                    ' renaming one does not change the other.
                    scCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = drRow(clsDbProduct.FieldNameProductIsSynch)
                    ' This is the only Unicode text parameter. The VarChar fields above are
                    ' converted to the server's code page, so characters it lacks may not survive
                    ' there.
                    scCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = drRow(clsDbProduct.FieldNameProductLabel)
                    ' Decimal has no precision or scale set here, so both are taken from the
                    ' value. The server then fits it to the column's own scale.
                    scCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = drRow(clsDbProduct.FieldNameProductPrice2)
                    ' Char is fixed length. A value shorter than the column is padded with spaces
                    ' up to the column's length, and those spaces come back when the value is
                    ' read.
                    scCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = drRow(clsDbProduct.FieldNameProductPosForeColor)
                    ' The back colour is the same fixed-length Char as the fore colour, so the
                    ' same space padding applies.
                    scCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = drRow(clsDbProduct.FieldNameProductPosBackColor)
                    ' The sort order is an Int. Nothing here checks for duplicates, so two
                    ' products can be given the same position.
                    scCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = drRow(clsDbProduct.FieldNameProductPosSortOrder)
                    ' Like ProductPrice2, this Decimal takes its precision and scale from the
                    ' value. Nothing here compares it with ProductPrice2 or the other prices.
                    scCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = drRow(clsDbProduct.FieldNameProductMinPrice)

                    ' The affected-row count is not checked. A duplicate key, a broken constraint
                    ' or a value the server cannot convert raises a SqlException here, handled
                    ' below.
                    scCommand.ExecuteNonQuery()


                End Using


            Catch tae As Threading.ThreadAbortException
                ' This handler has to stay ahead of the general one, or the abort would be wrapped
                ' in an ApplicationException. The runtime raises a ThreadAbortException again at
                ' the end of the handler anyway.
                scope.Exception(tae)
                ' Throw with no argument keeps the original stack trace.
                Throw

            Catch ex As Exception
                ' The trace scope is given the original exception, not the wrapper built on the
                ' next line.
                scope.Exception(ex)
                ' The original exception is kept as InnerException, so callers can still reach a
                ' SqlException number through it. Every other failure, whether from the server or
                ' from converting a value, reaches the caller in this wrapped form.
                Throw New ApplicationException("clsDbProduct.Insert: Error inserting record to table ""Product"": " & ex.Message, ex)

            Finally
#If TRACE_METHODS Then
                    ' This runs on success and on failure, so both are traced. It is compiled only
                    ' with TRACE_METHODS.
                    scope.AddProperties(methodProps)
#End If

            End Try
        End Using

    End Sub

#End Region

End Class
