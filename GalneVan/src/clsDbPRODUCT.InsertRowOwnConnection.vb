' Inserts one product row into the PRODUCT table from a caller-supplied row object, using its own
' SQL Server connection rather than a caller's connection or transaction. The row's values are
' read by field-name constants, bound one by one to named parameters of a single constant INSERT
' statement, and executed once. Every column value comes from the row, key columns included, and
' nothing generated by the database is read back. Any failure is passed to a trace object. A
' thread abort is then rethrown unchanged, and any other failure is wrapped in an
' ApplicationException whose inner exception is the original.
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT

    'Manual 
    Friend Shared Sub InsertManualKeys(ByVal drRow As clsDrPRODUCT)
        ' The trace object encloses the whole Try, so it is still alive inside both Catch blocks
        ' when they hand it the exception. It is disposed on success and on failure alike, once
        ' the handlers have run. drRow must not be Nothing, because indexing it in the parameter
        ' lines would then throw, and the general handler wraps that like any other failure.
        Using audit As New TraceObject
            ' Everything that can fail sits inside this Try: opening the connection, building
            ' parameters and running the insert. So a connection failure is reported with the same
            ' "Error inserting record" message as a rejected row.
            Try
                ' Joining only literal pieces keeps this a compile-time constant, and no row value
                ' is ever spliced into the text; all data travels through the @ parameters. The
                ' column list and the VALUES list are matched by position, so a new column must go
                ' at the same position in both lists and needs a matching parameter below. A
                ' placeholder with no added parameter makes the server reject the statement as an
                ' undeclared variable.
                Const sql As String = _
                    "INSERT INTO " & _
                    "[PRODUCT] " & _
                    "([fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], " & _
                    "[fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], " & _
                    "[fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], " & _
                    "[fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], " & _
                    "[fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], " & _
                    "[fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], " & _
                    "[fldProductTareWeight], [fldProductTypeID], [fldProductTax], " & _
                    "[fldProductWeightBase], [fldSpecieCode], [fldProductPackage], " & _
                    "[fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], " & _
                    "[fldProductValue], [fldProductLevel], [fldProductPieces], " & _
                    "[fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], " & _
                    "[fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], " & _
                    "[fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], " & _
                    "[fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], " & _
                    "[fldProductPicked], [fldProductLocationID], [fldProductCustCode], " & _
                    "[fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], " & _
                    "[fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], " & _
                    "[fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], " & _
                    "[fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], " & _
                    "[fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], " & _
                    "[fldProductCustom3], [fldProductCustom2], [fldProductCustom1], " & _
                    "[fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], " & _
                    "[fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], " & _
                    "[fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], " & _
                    "[fldPriceRetailPrice6], [fldProductRetailReadyDescription], " & _
                    "[fldProductRetailReadyPackage], [fldProductPickedTarget], " & _
                    "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " & _
                    "[fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], " & _
                    "[fldPriceRetailPrice9], [fldPriceRetailPrice10], " & _
                    "[fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], " & _
                    "[fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], " & _
                    "[fldProductCustom4], " & _
                    "[fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder]" & _
                    ") " & _
                    "VALUES " & _
                    "(@fldProductCode, @fldProductEANBarcode, @fldProductGeneralStatement, @fldProductDescription, " & _
                    "@fldProductFixWeight, @fldProductMinWeight, @fldProductMaxWeight, @fldProductMSAGrade, " & _
                    "@fldProductHungStyle, " & _
                    "@fldMSAGrillGradeID, @fldMSACornGradeID, @fldMSARoastGradeID, @fldMSAStirFryGradeID, " & _
                    "@fldMSASlowCookGradeID, @fldMSAThinSliceGradeID, " & _
                    "@fldProductActive, @fldProductEnterPieces, @fldProductPrice, @fldProductUseExpiry, " & _
                    "@fldProductTareWeight, @fldProductTypeID, @fldProductTax, @fldProductWeightBase, " & _
                    "@fldSpecieCode, @fldProductPackage, @fldProductGrade, @fldProductAccountingCode, " & _
                    "@fldProductMinLevel, @fldProductValue, @fldProductLevel, @fldProductPieces, " & _
                    "@fldProductLevelWeight, @fldProductMaxLevel2, @fldProductLastWarning, @fldProductTriger, " & _
                    "@fldProductNonInventory, @fldProductLastPrint, @fldProductLevelDays2, @fldProductLevelDays, " & _
                    "@fldProductMaxLevel, @fldProductMinLevel2, @fldProductCounter, @fldProductShelfSize, " & _
                    "@fldProductPicked, @fldProductLocationID, @fldProductCustCode, @fldProductPackets, " & _
                    "@fldProductPacked, @fldProductNutritionAllergens, @fldProductNutritionIngredients, " & _
                    "@fldProductNutritionPotassium, @fldProductNutritionSodium, @fldProductNutritionSugars, " & _
                    "@fldProductNutritionCarbTotal, @fldProductNutritionFat, @fldProductNutritionProtein, " & _
                    "@fldProductNutritionEnergy, @fldProductNutritionSize, " & _
                    "@fldProductNutritionServes, @fldProductCategoryID, @fldProductNutritionFatTotal, " & _
                    "@fldProductCustom3, @fldProductCustom2, @fldProductCustom1, @fldProductCustomText2, " & _
                    "@fldProductCustomText1, @fldProductPackedWeight, @fldPriceRetailCost, " & _
                    "@fldPriceRetailPrice1, @fldPriceRetailPrice2, @fldPriceRetailPrice3, @fldPriceRetailPrice4, " & _
                    "@fldPriceRetailPrice5, @fldPriceRetailPrice6, @fldProductRetailReadyDescription, " & _
                    "@fldProductRetailReadyPackage, @fldProductPickedTarget, @fldProductPickedTargetWeight, " & _
                    "@fldProductRetailReadyFixWeight, @fldProductPiecesDependent, @fldPriceRetailPrice7, " & _
                    "@fldPriceRetailPrice8, @fldPriceRetailPrice9, @fldPriceRetailPrice10, @fldProductHideReplenishment, " & _
                    "@fldProductWarningDays, @fldProductFrozen, @fldProductExport, @fldMSAShabuShabuGradeID, @fldMSAYakinikuGradeID, " & _
                    "@ProductIsSynch, @ProductLabel, @ProductMinPrice, @ProductPrice2, " & _
                    "@fldProductCustom4, " & _
                    "@fldProductCustom5, @ProductPosForeColor, @ProductPosBackColor, @ProductPosSortOrder" & _
                    ")"
                ' A new connection is made from the shared global connection string on each call.
                ' The insert therefore commits on its own and cannot be rolled back together with
                ' other work the caller does.
                Using con As New SqlConnection(g_strConnectionString)
                    ' Open failures, such as an unreachable server, throw here and are wrapped
                    ' below. The connection's own open timeout is governed by the connection
                    ' string, not by the command timeout set next.
                    con.Open()
                    ' The command is tied to the open connection and is disposed before the
                    ' connection is closed, an order the nested Using blocks enforce.
                    Using cmd As New SqlCommand(sql, con)
                        ' The statement gets five seconds. If the server has not finished by then,
                        ' for example because another session holds a lock on the table, a
                        ' SqlException is thrown and wrapped, and the row is not inserted.
                        cmd.CommandTimeout = 5

                        ' Parameters are matched to placeholders by name, not by the order of
                        ' these Add calls, so each name must be spelled exactly as in the SQL
                        ' text. No size is given for the string types, so each length is taken
                        ' from the value. DBNull.Value is sent as SQL NULL, while a value of
                        ' Nothing leaves the parameter unsupplied and the server rejects the
                        ' statement.
                        cmd.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
                        ' This is sent as a 64-bit integer, so the barcode goes through a number
                        ' and keeps no leading zeros: a value of 00123 would be stored as 123.
                        cmd.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = drRow(FieldNamefldProductEANBarcode)
                        cmd.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = drRow(FieldNamefldProductGeneralStatement)
                        cmd.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductDescription)
                        ' Money keeps four decimal places, so a weight of 1.23456 is stored as
                        ' 1.2346. A value that cannot be converted to a decimal fails when the
                        ' command executes, not here.
                        cmd.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductFixWeight)
                        cmd.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductMinWeight)
                        cmd.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductMaxWeight)
                        ' SmallInt holds -32768 to 32767. A grade outside that range, such as
                        ' 40000, fails at execution and surfaces as the wrapped
                        ' ApplicationException.
                        cmd.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = drRow(FieldNamefldProductMSAGrade)
                        cmd.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = drRow(FieldNamefldProductHungStyle)
                        cmd.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAGrillGradeID)
                        cmd.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSACornGradeID)
                        cmd.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSARoastGradeID)
                        cmd.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAStirFryGradeID)
                        cmd.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSASlowCookGradeID)
                        cmd.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAThinSliceGradeID)
                        ' Bit columns take Boolean values, with True stored as 1 and False as 0.
                        cmd.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductActive)
                        cmd.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = drRow(FieldNamefldProductEnterPieces)
                        cmd.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = drRow(FieldNamefldProductPrice)
                        cmd.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = drRow(FieldNamefldProductUseExpiry)
                        cmd.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductTareWeight)
                        cmd.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                        cmd.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = drRow(FieldNamefldProductTax)
                        cmd.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = drRow(FieldNamefldProductWeightBase)
                        cmd.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldSpecieCode)
                        cmd.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = drRow(FieldNamefldProductPackage)
                        cmd.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = drRow(FieldNamefldProductGrade)
                        cmd.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductAccountingCode)
                        cmd.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = drRow(FieldNamefldProductMinLevel)
                        cmd.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = drRow(FieldNamefldProductValue)
                        cmd.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = drRow(FieldNamefldProductLevel)
                        cmd.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = drRow(FieldNamefldProductPieces)
                        cmd.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductLevelWeight)
                        cmd.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = drRow(FieldNamefldProductMaxLevel2)
                        ' SQL datetime cannot store dates before 1753, so an unset .NET DateTime
                        ' (DateTime.MinValue, year 1) fails with an overflow error instead of
                        ' being stored. The same applies to fldProductLastPrint, and DBNull.Value
                        ' must be used for an empty date.
                        cmd.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = drRow(FieldNamefldProductLastWarning)
                        cmd.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = drRow(FieldNamefldProductTriger)
                        cmd.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = drRow(FieldNamefldProductNonInventory)
                        cmd.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = drRow(FieldNamefldProductLastPrint)
                        cmd.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLevelDays2)
                        cmd.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLevelDays)
                        cmd.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = drRow(FieldNamefldProductMaxLevel)
                        cmd.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = drRow(FieldNamefldProductMinLevel2)
                        cmd.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = drRow(FieldNamefldProductCounter)
                        cmd.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = drRow(FieldNamefldProductShelfSize)
                        cmd.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = drRow(FieldNamefldProductPicked)
                        cmd.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductLocationID)
                        cmd.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustCode)
                        cmd.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = drRow(FieldNamefldProductPackets)
                        cmd.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = drRow(FieldNamefldProductPacked)
                        cmd.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = drRow(FieldNamefldProductNutritionAllergens)
                        cmd.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = drRow(FieldNamefldProductNutritionIngredients)
                        cmd.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionPotassium)
                        cmd.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionSodium)
                        cmd.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionSugars)
                        cmd.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionCarbTotal)
                        cmd.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionFat)
                        cmd.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionProtein)
                        cmd.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionEnergy)
                        cmd.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionSize)
                        cmd.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionServes)
                        cmd.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductCategoryID)
                        cmd.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionFatTotal)
                        cmd.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom3)
                        cmd.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom2)
                        cmd.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom1)
                        cmd.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustomText2)
                        cmd.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustomText1)
                        cmd.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductPackedWeight)
                        cmd.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailCost)
                        cmd.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice1)
                        cmd.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice2)
                        cmd.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice3)
                        cmd.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice4)
                        cmd.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice5)
                        cmd.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice6)
                        cmd.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductRetailReadyDescription)
                        cmd.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = drRow(FieldNamefldProductRetailReadyPackage)
                        cmd.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = drRow(FieldNamefldProductPickedTarget)
                        cmd.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductPickedTargetWeight)
                        cmd.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductRetailReadyFixWeight)
                        cmd.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = drRow(FieldNamefldProductPiecesDependent)
                        cmd.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice7)
                        cmd.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice8)
                        cmd.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice9)
                        cmd.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice10)
                        cmd.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = drRow(FieldNamefldProductHideReplenishment)
                        cmd.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = drRow(FieldNamefldProductWarningDays)
                        cmd.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = drRow(FieldNamefldProductFrozen)
                        cmd.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = drRow(FieldNamefldProductExport)
                        cmd.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAShabuShabuGradeID)
                        cmd.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAYakinikuGradeID)
                        cmd.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = drRow(FieldNameProductIsSynch)
                        ' The label is sent as NVarChar, unlike the VarChar text columns, so
                        ' characters outside the database's code page are kept rather than
                        ' replaced.
                        cmd.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = drRow(FieldNameProductLabel)
                        ' These two use Decimal rather than Money. With no precision or scale set
                        ' on the parameter, both are taken from the value supplied.
                        cmd.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = drRow(FieldNameProductMinPrice)
                        cmd.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = drRow(FieldNameProductPrice2)
                        cmd.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom4)
                        cmd.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom5)
                        ' Char is a fixed-length string type, but with no size set the length sent
                        ' is taken from the value itself.
                        cmd.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = drRow(FieldNameProductPosForeColor)
                        cmd.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = drRow(FieldNameProductPosBackColor)
                        ' This is the last parameter, and the insert runs right after it. The
                        ' affected-row count is discarded, so success is signalled only by the
                        ' absence of an exception. If the table rejects the row, for example over
                        ' a duplicate key or a NOT NULL column receiving NULL, the SqlException
                        ' flows to the general handler.
                        cmd.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = drRow(FieldNameProductPosSortOrder)

                        'Insert the record to the table.
                        cmd.ExecuteNonQuery()
                    End Using
                    ' This line is reached only when the insert succeeds, because an exception
                    ' jumps past it. The enclosing Using still closes and releases the connection
                    ' when it disposes it.
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' A thread abort is recorded and rethrown with a bare Throw, which keeps its
                ' original type and stack trace. This handler must stay above the general
                ' Exception handler, because the first matching Catch wins and the general one
                ' would otherwise wrap it.
                audit.Exception(ex)
                Throw
            Catch ex As Exception
                ' Every other failure is recorded before being replaced, whether it came from
                ' connecting, converting a parameter value or executing.
                audit.Exception(ex)
                ' Callers receive an ApplicationException whose message adds the table name in
                ' front of the original message, e.g. "...table "PRODUCT": Timeout expired...".
                ' Its InnerException keeps the original exception, such as a SqlException with its
                ' error number, for callers that need to tell causes apart.
                Throw New ApplicationException("clsDbPRODUCT.Insert: Error inserting record to table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
