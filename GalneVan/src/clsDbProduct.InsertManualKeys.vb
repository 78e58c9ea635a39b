' Inserts one Product row into SQL Server from the values held in a clsDrProduct, using a single
' parameterized INSERT with an explicit column list. Work runs inside a trace object: a new
' connection is opened from the global connection string, each named parameter is filled from the
' row through its FieldName constant, and the statement is executed once. Failures are reported to
' the trace object first and then rethrown, either unchanged for a thread abort or wrapped in an
' ApplicationException for anything else. No state is kept between calls, and each call commits
' its own row independently.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProduct

  ''' <summary>
  ''' The caller must supply a row that returns a value for every FieldName constant used below,
  ''' because each value is bound directly without checks or defaults. To store a database NULL the
  ''' row must return DBNull.Value; a parameter whose Value is Nothing is treated by ADO.NET as not
  ''' supplied, and the INSERT fails with a missing-parameter error. Nothing is returned, so success
  ''' is signalled only by the absence of an exception.
  ''' </summary>
  Friend Shared Sub InsertManualKeys(drRow As clsDrProduct)
    ' The Using block disposes the trace object whether the insert succeeds or throws, and both
    ' catch blocks report to it before rethrowing, so every failure is recorded once before it
    ' leaves this method.
    Using t = New modPerformance.TraceObject
      Try
        ' The column list and the VALUES list must stay in the same order and length, because SQL
        ' Server pairs them by position. Parameters, by contrast, are matched by name, so the
        ' order of the Add calls below does not matter. Adding a column therefore needs three
        ' edits: the column name, its @placeholder in the same position, and a matching
        ' Parameters.Add. Columns left out of the list receive their table default or NULL.
        Dim strSQL As String = "INSERT INTO [Product] ([fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice]) VALUES (@fldProductCode, @fldProductEANBarcode, @fldProductGeneralStatement, @fldProductDescription, @fldProductFixWeight, @fldProductMinWeight, @fldProductMaxWeight, @fldProductMSAGrade, @fldProductHungStyle, @fldMSAGrillGradeID, @fldMSACornGradeID, @fldMSARoastGradeID, @fldMSAStirFryGradeID, @fldMSASlowCookGradeID, @fldMSAThinSliceGradeID, @fldProductActive, @fldProductEnterPieces, @fldProductPrice, @fldProductUseExpiry, @fldProductTareWeight, @fldProductTypeID, @fldProductTax, @fldProductWeightBase, @fldSpecieCode, @fldProductPackage, @fldProductGrade, @fldProductAccountingCode, @fldProductMinLevel, @fldProductValue, @fldProductLevel, @fldProductPieces, @fldProductMinLevel2, @fldProductMaxLevel, @fldProductLevelDays, @fldProductLevelDays2, @fldProductLastPrint, @fldProductTriger, @fldProductLastWarning, @fldProductMaxLevel2, @fldProductLevelWeight, @fldProductCounter, @fldProductShelfSize, @fldProductPicked, @fldProductLocationID, @fldProductCustCode, @fldProductNonInventory, @fldProductPackets, @fldProductPacked, @fldProductPackedWeight, @fldProductNutritionAllergens, @fldProductNutritionIngredients, @fldProductNutritionPotassium, @fldProductNutritionSodium, @fldProductNutritionSugars, @fldProductNutritionCarbTotal, @fldProductNutritionFat, @fldProductNutritionFatTotal, @fldProductNutritionProtein, @fldProductNutritionEnergy, @fldProductNutritionSize, @fldProductNutritionServes, @fldProductCategoryID, @fldProductCustom1, @fldProductCustom2, @fldProductCustom3, @fldProductCustomText1, @fldProductCustomText2, @fldProductRetailReadyPackage, @fldPriceRetailCost, @fldPriceRetailPrice1, @fldPriceRetailPrice2, @fldPriceRetailPrice3, @fldPriceRetailPrice4, @fldPriceRetailPrice5, @fldPriceRetailPrice6, @fldProductRetailReadyDescription, @fldProductPickedTarget, @fldProductPickedTargetWeight, @fldProductRetailReadyFixWeight, @fldProductPiecesDependent, @fldPriceRetailPrice7, @fldPriceRetailPrice8, @fldPriceRetailPrice9, @fldPriceRetailPrice10, @fldProductHideReplenishment, @fldProductWarningDays, @fldMSAShabuShabuGradeID, @fldMSAYakinikuGradeID, @fldProductFrozen, @fldProductExport, @fldProductCustom4, @fldProductCustom5, @ProductIsSynch, @ProductLabel, @ProductPrice2, @ProductPosForeColor, @ProductPosBackColor, @ProductPosSortOrder, @ProductMinPrice)"

        ' A new SqlConnection is created on every call from g_strConnectionString. With ADO.NET
        ' pooling this usually reuses a pooled physical connection. The Using block returns it to
        ' the pool even when an exception skips the Close below.
        Using objDbConn As New SqlConnection(g_strConnectionString)
          ' The connection must be open before ExecuteNonQuery. A bad connection string or an
          ' unreachable server fails here and reaches the general catch, so the caller sees it as
          ' an ApplicationException.
          objDbConn.Open()

          Using cmdCommand As New SqlCommand(strSQL, objDbConn)
            ' This raises the limit from the ADO.NET default of 30 seconds to 60. If the limit
            ' expires, a SqlException is thrown from ExecuteNonQuery and wrapped by the general
            ' catch.
            cmdCommand.CommandTimeout = 60

            ' Each parameter is given an explicit SqlDbType, and the row value is converted to it
            ' only when the command runs. A value that cannot convert, such as text in a BigInt
            ' slot, fails at ExecuteNonQuery rather than on this line. VarChar parameters declared
            ' without a size take their size from the value.
            cmdCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCode)
            cmdCommand.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = drRow(FieldNamefldProductEANBarcode)
            cmdCommand.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = drRow(FieldNamefldProductGeneralStatement)
            cmdCommand.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductDescription)
            ' Money carries four decimal places, so a weight of 1.23456 cannot be stored exactly.
            ' The same precision applies to every Money parameter below, including prices, levels
            ' and nutrition amounts.
            cmdCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductFixWeight)
            cmdCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductMinWeight)
            cmdCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductMaxWeight)
            ' SmallInt accepts only -32768 to 32767. A row value outside that range fails when the
            ' statement executes.
            cmdCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = drRow(FieldNamefldProductMSAGrade)
            cmdCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = drRow(FieldNamefldProductHungStyle)
            cmdCommand.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAGrillGradeID)
            cmdCommand.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSACornGradeID)
            cmdCommand.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSARoastGradeID)
            cmdCommand.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAStirFryGradeID)
            cmdCommand.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSASlowCookGradeID)
            cmdCommand.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAThinSliceGradeID)
            ' Bit parameters take Boolean values, with True sent as 1 and False as 0.
            cmdCommand.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = drRow(FieldNamefldProductActive)
            cmdCommand.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = drRow(FieldNamefldProductEnterPieces)
            cmdCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = drRow(FieldNamefldProductPrice)
            cmdCommand.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = drRow(FieldNamefldProductUseExpiry)
            cmdCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductTareWeight)
            ' Int parameters hold 32-bit values. The BigInt parameters above and below accept
            ' 64-bit values, so a number too large for Int must go to a BigInt column.
            cmdCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = drRow(FieldNamefldProductTypeID)
            cmdCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = drRow(FieldNamefldProductTax)
            cmdCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = drRow(FieldNamefldProductWeightBase)
            cmdCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldSpecieCode)
            cmdCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = drRow(FieldNamefldProductPackage)
            cmdCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = drRow(FieldNamefldProductGrade)
            cmdCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductAccountingCode)
            cmdCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = drRow(FieldNamefldProductMinLevel)
            cmdCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = drRow(FieldNamefldProductValue)
            cmdCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = drRow(FieldNamefldProductLevel)
            cmdCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = drRow(FieldNamefldProductPieces)
            cmdCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = drRow(FieldNamefldProductMinLevel2)
            cmdCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = drRow(FieldNamefldProductMaxLevel)
            cmdCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLevelDays)
            cmdCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = drRow(FieldNamefldProductLevelDays2)
            ' SQL datetime has a lower bound much later than .NET DateTime.MinValue, so an unset
            ' DateTime in the row is rejected rather than stored. Supply DBNull.Value when no date
            ' applies. The same rule holds for fldProductLastWarning.
            cmdCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = drRow(FieldNamefldProductLastPrint)
            cmdCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = drRow(FieldNamefldProductTriger)
            cmdCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = drRow(FieldNamefldProductLastWarning)
            cmdCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = drRow(FieldNamefldProductMaxLevel2)
            cmdCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductLevelWeight)
            cmdCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = drRow(FieldNamefldProductCounter)
            cmdCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = drRow(FieldNamefldProductShelfSize)
            cmdCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = drRow(FieldNamefldProductPicked)
            cmdCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductLocationID)
            cmdCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustCode)
            cmdCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = drRow(FieldNamefldProductNonInventory)
            cmdCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = drRow(FieldNamefldProductPackets)
            cmdCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = drRow(FieldNamefldProductPacked)
            cmdCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductPackedWeight)
            cmdCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = drRow(FieldNamefldProductNutritionAllergens)
            cmdCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = drRow(FieldNamefldProductNutritionIngredients)
            cmdCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionPotassium)
            cmdCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionSodium)
            cmdCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionSugars)
            cmdCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionCarbTotal)
            cmdCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionFat)
            cmdCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionFatTotal)
            cmdCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionProtein)
            cmdCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionEnergy)
            cmdCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionSize)
            cmdCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = drRow(FieldNamefldProductNutritionServes)
            cmdCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = drRow(FieldNamefldProductCategoryID)
            cmdCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom1)
            cmdCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom2)
            cmdCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom3)
            cmdCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustomText1)
            cmdCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustomText2)
            cmdCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = drRow(FieldNamefldProductRetailReadyPackage)
            cmdCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailCost)
            cmdCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice1)
            cmdCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice2)
            cmdCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice3)
            cmdCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice4)
            cmdCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice5)
            cmdCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice6)
            cmdCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = drRow(FieldNamefldProductRetailReadyDescription)
            cmdCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = drRow(FieldNamefldProductPickedTarget)
            cmdCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductPickedTargetWeight)
            cmdCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = drRow(FieldNamefldProductRetailReadyFixWeight)
            cmdCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = drRow(FieldNamefldProductPiecesDependent)
            cmdCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice7)
            cmdCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice8)
            cmdCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice9)
            cmdCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = drRow(FieldNamefldPriceRetailPrice10)
            cmdCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = drRow(FieldNamefldProductHideReplenishment)
            cmdCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = drRow(FieldNamefldProductWarningDays)
            cmdCommand.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAShabuShabuGradeID)
            cmdCommand.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = drRow(FieldNamefldMSAYakinikuGradeID)
            cmdCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = drRow(FieldNamefldProductFrozen)
            cmdCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = drRow(FieldNamefldProductExport)
            cmdCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom4)
            cmdCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = drRow(FieldNamefldProductCustom5)
            cmdCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = drRow(FieldNameProductIsSynch)
            ' This is the only NVarChar parameter, so the label keeps Unicode characters. Text in
            ' the VarChar parameters is converted to the database's non-Unicode code page.
            cmdCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = drRow(FieldNameProductLabel)
            ' No Precision or Scale is set on this Decimal parameter, so ADO.NET infers them from
            ' the value passed. The column's own definition then decides what is actually stored.
            ' ProductMinPrice below works the same way.
            cmdCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = drRow(FieldNameProductPrice2)
            ' Char is a fixed-length character type. The value comes straight from the row, so its
            ' format is whatever the row holds; the background colour parameter follows the same
            ' rule.
            cmdCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = drRow(FieldNameProductPosForeColor)
            cmdCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = drRow(FieldNameProductPosBackColor)
            cmdCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = drRow(FieldNameProductPosSortOrder)
            cmdCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = drRow(FieldNameProductMinPrice)

            ' This runs the single INSERT. The returned affected-row count is ignored. A
            ' constraint violation, such as a duplicate key or a missing foreign key, raises a
            ' SqlException here, and the general catch wraps it. No transaction is opened, so the
            ' row is committed as soon as this call succeeds.
            cmdCommand.ExecuteNonQuery()
          End Using

          ' This returns the connection to the pool on the success path. When an exception is
          ' thrown, this line is skipped and the End Using disposal releases the connection
          ' instead.
          objDbConn.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        ' Thread aborts are caught separately so they are still reported to the trace.
        t.Exception(ex)
        ' The abort is rethrown as-is, so its type is preserved. Wrapping it in
        ' ApplicationException would hide that type from callers, and the runtime re-raises a
        ' thread abort at the end of the catch in any case.
        Throw
      Catch ex As Exception
        ' Every other failure is reported to the trace with its original exception. This covers
        ' connection, conversion, timeout and constraint errors.
        t.Exception(ex)
        ' The original exception becomes the InnerException, so callers can still examine the
        ' underlying SqlException and its error number. The message adds the table name in front
        ' of the original text.
        Throw New ApplicationException("clsDbProduct.Insert: Error inserting record to table ""Product"": " & ex.Message, ex)
      End Try
    End Using
  End Sub
End Class
