' Writes one edited product row back to the PRODUCT table inside a transaction the caller already
' holds. The Update routine builds one parameterised UPDATE that overwrites every listed column,
' fills each parameter from the row object by its field-name key, and runs it on the supplied
' connection and transaction. Commit and rollback stay with the caller, so several writes like
' this one can share one unit of work. Any failure is passed to a trace object and then thrown
' again: thread aborts as they are, everything else wrapped with the table name.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT

    ''' <summary>
    ''' Overwrites all listed columns of the product whose code matches the row's product code. The
    ''' connection must already be open and the transaction must belong to it, because the command
    ''' is bound to both. This routine never commits or rolls back, so the caller decides whether
    ''' the change is kept after it returns or throws. Friend and Shared mean it is called on the
    ''' class from inside this assembly, with no instance needed.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction _
                                 , ByVal drRow As clsDbPRODUCT.clsDrPRODUCT)

        ' The Using block disposes the trace object when the routine ends, whether it returns
        ' normally or leaves through either Throw below. Both catch blocks therefore report to it
        ' while it is still alive.
        Using oTrc As New TraceObject()
            ' Everything that can fail sits inside this Try: building the command, binding the
            ' parameters and running the statement. The two catch blocks decide how each failure
            ' reaches the caller.
            Try
                Dim strSql As String

                ' The statement text holds only column names and parameter markers and never row
                ' values, so quotes or other characters in product text cannot change the SQL.
                ' Every SET entry is separated by a comma and the last one must have none before
                ' WHERE. The final group puts its comma at the start of each piece, so a new
                ' column added after ProductPosSortOrder must follow that same ", [Column] =
                ' @Column" form. Each marker here needs a matching Parameters.Add below, or SQL
                ' Server rejects the statement because a scalar variable is not declared.
                strSql = "UPDATE" &
                               " [PRODUCT]" &
                               " SET" &
                               " [fldProductEANBarcode] = @fldProductEANBarcode," &
                               " [fldProductGeneralStatement] = @fldProductGeneralStatement," &
                               " [fldProductDescription] = @fldProductDescription," &
                               " [fldProductFixWeight] = @fldProductFixWeight," &
                               " [fldProductMinWeight] = @fldProductMinWeight," &
                               " [fldProductMaxWeight] = @fldProductMaxWeight," &
                               " [fldProductMSAGrade] = @fldProductMSAGrade," &
                               " [fldProductHungStyle] = @fldProductHungStyle," &
                               " [fldMSAGrillGradeID] = @fldMSAGrillGradeID," &
                               " [fldMSACornGradeID] = @fldMSACornGradeID," &
                               " [fldMSARoastGradeID] = @fldMSARoastGradeID," &
                               " [fldMSAStirFryGradeID] = @fldMSAStirFryGradeID," &
                               " [fldMSASlowCookGradeID] = @fldMSASlowCookGradeID," &
                               " [fldMSAThinSliceGradeID] = @fldMSAThinSliceGradeID," &
                               " [fldProductActive] = @fldProductActive," &
                               " [fldProductEnterPieces] = @fldProductEnterPieces," &
                               " [fldProductPrice] = @fldProductPrice," &
                               " [fldProductUseExpiry] = @fldProductUseExpiry," &
                               " [fldProductTareWeight] = @fldProductTareWeight," &
                               " [fldProductTypeID] = @fldProductTypeID," &
                               " [fldProductTax] = @fldProductTax," &
                               " [fldProductWeightBase] = @fldProductWeightBase," &
                               " [fldSpecieCode] = @fldSpecieCode," &
                               " [fldProductPackage] = @fldProductPackage," &
                               " [fldProductGrade] = @fldProductGrade," &
                               " [fldProductAccountingCode] = @fldProductAccountingCode," &
                               " [fldProductMinLevel] = @fldProductMinLevel," &
                               " [fldProductValue] = @fldProductValue," &
                               " [fldProductLevel] = @fldProductLevel," &
                               " [fldProductPieces] = @fldProductPieces," &
                               " [fldProductLevelWeight] = @fldProductLevelWeight," &
                               " [fldProductMaxLevel2] = @fldProductMaxLevel2," &
                               " [fldProductLastWarning] = @fldProductLastWarning," &
                               " [fldProductTriger] = @fldProductTriger," &
                               " [fldProductNonInventory] = @fldProductNonInventory," &
                               " [fldProductLastPrint] = @fldProductLastPrint," &
                               " [fldProductLevelDays2] = @fldProductLevelDays2," &
                               " [fldProductLevelDays] = @fldProductLevelDays," &
                               " [fldProductMaxLevel] = @fldProductMaxLevel," &
                               " [fldProductMinLevel2] = @fldProductMinLevel2," &
                               " [fldProductCounter] = @fldProductCounter," &
                               " [fldProductShelfSize] = @fldProductShelfSize," &
                               " [fldProductPicked] = @fldProductPicked," &
                               " [fldProductLocationID] = @fldProductLocationID," &
                               " [fldProductCustCode] = @fldProductCustCode," &
                               " [fldProductPackets] = @fldProductPackets," &
                               " [fldProductPacked] = @fldProductPacked," &
                               " [fldProductNutritionAllergens] = @fldProductNutritionAllergens," &
                               " [fldProductNutritionIngredients] = @fldProductNutritionIngredients," &
                               " [fldProductNutritionPotassium] = @fldProductNutritionPotassium," &
                               " [fldProductNutritionSodium] = @fldProductNutritionSodium," &
                               " [fldProductNutritionSugars] = @fldProductNutritionSugars," &
                               " [fldProductNutritionCarbTotal] = @fldProductNutritionCarbTotal," &
                               " [fldProductNutritionFat] = @fldProductNutritionFat," &
                               " [fldProductNutritionProtein] = @fldProductNutritionProtein," &
                               " [fldProductNutritionEnergy] = @fldProductNutritionEnergy," &
                               " [fldProductNutritionSize] = @fldProductNutritionSize," &
                               " [fldProductNutritionServes] = @fldProductNutritionServes," &
                               " [fldProductCategoryID] = @fldProductCategoryID," &
                               " [fldProductNutritionFatTotal] = @fldProductNutritionFatTotal," &
                               " [fldProductCustom3] = @fldProductCustom3," &
                               " [fldProductCustom2] = @fldProductCustom2," &
                               " [fldProductCustom1] = @fldProductCustom1," &
                               " [fldProductCustomText2] = @fldProductCustomText2," &
                               " [fldProductCustomText1] = @fldProductCustomText1," &
                               " [fldProductPackedWeight] = @fldProductPackedWeight," &
                               " [fldPriceRetailCost] = @fldPriceRetailCost," &
                               " [fldPriceRetailPrice1] = @fldPriceRetailPrice1," &
                               " [fldPriceRetailPrice2] = @fldPriceRetailPrice2," &
                               " [fldPriceRetailPrice3] = @fldPriceRetailPrice3," &
                               " [fldPriceRetailPrice4] = @fldPriceRetailPrice4," &
                               " [fldPriceRetailPrice5] = @fldPriceRetailPrice5," &
                               " [fldPriceRetailPrice6] = @fldPriceRetailPrice6," &
                               " [fldProductRetailReadyDescription] = @fldProductRetailReadyDescription," &
                               " [fldProductRetailReadyPackage] = @fldProductRetailReadyPackage," &
                               " [fldProductPickedTarget] = @fldProductPickedTarget," &
                               " [fldProductPickedTargetWeight] = @fldProductPickedTargetWeight," &
                               " [fldProductRetailReadyFixWeight] = @fldProductRetailReadyFixWeight," &
                               " [fldProductPiecesDependent] = @fldProductPiecesDependent," &
                               " [fldPriceRetailPrice7] = @fldPriceRetailPrice7," &
                               " [fldPriceRetailPrice8] = @fldPriceRetailPrice8," &
                               " [fldPriceRetailPrice9] = @fldPriceRetailPrice9," &
                               " [fldPriceRetailPrice10] = @fldPriceRetailPrice10," &
                               " [fldProductHideReplenishment] = @fldProductHideReplenishment," &
                               " [fldProductWarningDays] = @fldProductWarningDays," &
                               " [fldProductFrozen] = @fldProductFrozen," &
                               " [fldProductExport] = @fldProductExport," &
                                       " [fldMSAShabuShabuGradeID] = @fldMSAShabuShabuGradeID," &
                               " [fldMSAYakinikuGradeID] = @fldMSAYakinikuGradeID" &
                               ", [ProductIsSynch] = @ProductIsSynch" &
                               ", [ProductLabel] = @ProductLabel" &
                               ", [ProductMinPrice] = @ProductMinPrice" &
                               ", [ProductPrice2] = @ProductPrice2" &
                               ", [fldProductCustom4] = @fldProductCustom4" &
                               ", [fldProductCustom5] = @fldProductCustom5" &
                               ", [ProductPosForeColor] = @ProductPosForeColor" &
                               ", [ProductPosBackColor] = @ProductPosBackColor" &
                               ", [ProductPosSortOrder] = @ProductPosSortOrder" &
                               " WHERE [fldProductCode] = @fldProductCode"

                ' The transaction is passed in along with the connection because SqlClient refuses
                ' to run a command on a connection with an open local transaction unless the
                ' command is given that transaction. The Using block disposes the command once the
                ' statement has run or failed.
                Using daCommand As New SqlCommand(strSql, scConnection, stTransaction)

                    ' The limit is five seconds. A statement that waits longer, for example behind
                    ' a lock held by another transaction, ends with a timeout SqlException, which
                    ' the general catch then wraps.
                    daCommand.CommandTimeout = 5

                    ' SqlClient matches parameters by name, not by position. That is why the key
                    ' used in WHERE can be added first even though it appears last in the text. A
                    ' VarChar parameter with no size given takes its size from the value it is
                    ' sent.
                    daCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
                    ' Every Value below comes from the row object's indexer, keyed by the matching
                    ' field-name member. A DBNull.Value stored in the row is written as SQL NULL.
                    ' If the row returned Nothing instead, SqlClient would treat the parameter as
                    ' not supplied and the statement would fail. The value must also convert to
                    ' the declared SqlDbType; here BigInt needs something that fits a 64-bit
                    ' integer.
                    daCommand.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = drRow(FieldNamefldProductEANBarcode)
                    daCommand.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = drRow(FieldNamefldProductGeneralStatement)
                    daCommand.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductDescription)
                    ' Weights, levels, prices and nutrition amounts in this list are sent as
                    ' Money, which holds four decimal places. For example, a weight of 1.23456 is
                    ' stored as 1.2346.
                    daCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductFixWeight)
                    daCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductMinWeight)
                    daCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductMaxWeight)
                    ' SmallInt parameters such as this one and the species code accept only values
                    ' from -32768 to 32767. A value outside that range fails during conversion,
                    ' before the statement reaches the server.
                    daCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = drRow(FieldNamefldProductMSAGrade)
                    daCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = drRow(FieldNamefldProductHungStyle)
                    daCommand.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAGrillGradeID)
                    daCommand.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSACornGradeID)
                    daCommand.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSARoastGradeID)
                    daCommand.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAStirFryGradeID)
                    daCommand.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSASlowCookGradeID)
                    daCommand.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAThinSliceGradeID)
                    ' Bit parameters carry flags. A Boolean in the row maps to 1 or 0, and DBNull
                    ' maps to NULL.
                    daCommand.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductActive)
                    daCommand.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = drRow(FieldNamefldProductEnterPieces)
                    daCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = drRow(FieldNamefldProductPrice)
                    daCommand.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = drRow(FieldNamefldProductUseExpiry)
                    daCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductTareWeight)
                    ' Int parameters take 32-bit whole numbers, while the grade, category and
                    ' location identifiers use BigInt. The row must hold values of a compatible
                    ' type for each one.
                    daCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
                    daCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = drRow(FieldNamefldProductTax)
                    daCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = drRow(FieldNamefldProductWeightBase)
                    daCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldSpecieCode)
                    daCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = drRow(FieldNamefldProductPackage)
                    daCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = drRow(FieldNamefldProductGrade)
                    daCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductAccountingCode)
                    daCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = drRow(FieldNamefldProductMinLevel)
                    daCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = drRow(FieldNamefldProductValue)
                    daCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = drRow(FieldNamefldProductLevel)
                    daCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = drRow(FieldNamefldProductPieces)
                    daCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductLevelWeight)
                    daCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = drRow(FieldNamefldProductMaxLevel2)
                    ' DateTime parameters such as this one and the last-print time go to the
                    ' database's datetime range. A row value earlier than the year 1753 cannot be
                    ' sent and makes the command fail.
                    daCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = drRow(FieldNamefldProductLastWarning)
                    daCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = drRow(FieldNamefldProductTriger)
                    daCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = drRow(FieldNamefldProductNonInventory)
                    daCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = drRow(FieldNamefldProductLastPrint)
                    ' The level-days fields go as text even though their names suggest counts. The
                    ' row's value is therefore sent as a string, and no numeric range applies to
                    ' it here.
                    daCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLevelDays2)
                    daCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLevelDays)
                    daCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = drRow(FieldNamefldProductMaxLevel)
                    daCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = drRow(FieldNamefldProductMinLevel2)
                    daCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = drRow(FieldNamefldProductCounter)
                    daCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = drRow(FieldNamefldProductShelfSize)
                    daCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = drRow(FieldNamefldProductPicked)
                    daCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductLocationID)
                    daCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustCode)
                    daCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = drRow(FieldNamefldProductPackets)
                    daCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = drRow(FieldNamefldProductPacked)
                    daCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = drRow(FieldNamefldProductNutritionAllergens)
                    daCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = drRow(FieldNamefldProductNutritionIngredients)
                    daCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionPotassium)
                    daCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionSodium)
                    daCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionSugars)
                    daCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionCarbTotal)
                    daCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionFat)
                    daCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionProtein)
                    daCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionEnergy)
                    daCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionSize)
                    daCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionServes)
                    ' The category, location and grading identifiers are written exactly as the
                    ' row holds them. Any foreign-key rule on these columns is enforced by the
                    ' database when the statement runs, not by this code.
                    daCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductCategoryID)
                    daCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionFatTotal)
                    daCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom3)
                    daCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom2)
                    daCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom1)
                    daCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustomText2)
                    daCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustomText1)
                    daCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductPackedWeight)
                    daCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailCost)
                    daCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice1)
                    daCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice2)
                    daCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice3)
                    daCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice4)
                    daCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice5)
                    daCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice6)
                    daCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductRetailReadyDescription)
                    daCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = drRow(FieldNamefldProductRetailReadyPackage)
                    daCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = drRow(FieldNamefldProductPickedTarget)
                    daCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductPickedTargetWeight)
                    daCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductRetailReadyFixWeight)
                    daCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = drRow(FieldNamefldProductPiecesDependent)
                    daCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice7)
                    daCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice8)
                    daCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice9)
                    daCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice10)
                    daCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = drRow(FieldNamefldProductHideReplenishment)
                    daCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = drRow(FieldNamefldProductWarningDays)
                    daCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = drRow(FieldNamefldProductFrozen)
                    daCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = drRow(FieldNamefldProductExport)
                    daCommand.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAShabuShabuGradeID)
                    daCommand.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAYakinikuGradeID)
                    ' The parameters from here on match the comma-first group at the end of the
                    ' statement text. Their column names lack the fld prefix, so each field-name
                    ' key must be spelled to match exactly.
                    daCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = drRow(FieldNameProductIsSynch)
                    ' This is the only NVarChar parameter, so the label keeps Unicode characters
                    ' that the VarChar text parameters above may not preserve.
                    daCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = drRow(FieldNameProductLabel)
                    ' A Decimal parameter with no precision or scale set takes both from the value
                    ' it is sent. The column's own definition then decides whether that value is
                    ' rounded or rejected when stored.
                    daCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = drRow(FieldNameProductMinPrice)
                    daCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = drRow(FieldNameProductPrice2)
                    daCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom4)
                    daCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom5)
                    ' Char parameters with no size take the length of the value. The database pads
                    ' or rejects the value depending on how the column is defined.
                    daCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = drRow(FieldNameProductPosForeColor)
                    daCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = drRow(FieldNameProductPosBackColor)
                    ' This is the last parameter. Together with the product code it gives one
                    ' parameter for every marker in the statement text, and that count must stay
                    ' equal whenever a column is added or removed.
                    daCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = drRow(FieldNameProductPosSortOrder)

                    ' The count of affected rows is discarded. If no product has this code,
                    ' nothing changes and the routine still returns without error; if several rows
                    ' share the code, all of them are overwritten.
                    daCommand.ExecuteNonQuery()

                End Using

            Catch oex As System.Threading.ThreadAbortException
                ' The abort is recorded in the trace before it leaves the routine, so even an
                ' interrupted update leaves a trace entry.
                oTrc.Exception(oex)
                ' Throw with no argument sends the same abort on with its original stack trace.
                ' Callers therefore see a ThreadAbortException, not the wrapped form used below.
                Throw

            Catch ex As Exception
                ' Every other failure, such as a timeout, a constraint violation, a parameter that
                ' did not convert or a missing column, is recorded in the trace before it is
                ' wrapped.
                oTrc.Exception(ex)
                ' The new exception adds the routine and table name to the original message and
                ' keeps the original as InnerException. Callers that need the SqlException
                ' details, such as its error number, must read InnerException, because a catch for
                ' SqlException will not match this one. The transaction stays open either way, and
                ' rolling it back is up to the caller.
                Throw New ApplicationException("clsDbPRODUCT.Update: Error updating record in table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
