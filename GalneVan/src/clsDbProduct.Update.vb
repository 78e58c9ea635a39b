' Overwrites the columns of every Product row whose fldProductCode equals the given code, using
' one parameterized UPDATE statement built from the caller's arguments. Update has a fixed SET
' list with one named placeholder per column. It opens its own connection from
' g_strConnectionString, binds each argument to a typed SqlClient parameter and runs the statement
' once, with no transaction of its own. Nullable arguments, and every string except the code,
' general statement and description, become DBNull when Nothing and clear their column rather than
' keeping its old value, so callers must pass the full desired row. Thread aborts are reported and
' rethrown unchanged; any other failure is reported and rethrown wrapped in an
' ApplicationException that names this method.
Partial Public NotInheritable Class clsDbProduct

#Region "   Public Methods"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Updates an existing record in the table "Product".
    ''' </summary>
    ''' <param name="strfldProductCode">Primary key field.</param>
    ''' <param name="lngfldProductEANBarcode">Mandatory.</param>
    ''' <param name="strfldProductGeneralStatement">Optional.</param>
    ''' <param name="strfldProductDescription">Optional.</param>
    ''' <param name="decfldProductFixWeight">Optional.</param>
    ''' <param name="decfldProductMinWeight">Optional.</param>
    ''' <param name="decfldProductMaxWeight">Optional.</param>
    ''' <param name="shtfldProductMSAGrade">Optional.</param>
    ''' <param name="strfldProductHungStyle">Optional.</param>
    ''' <param name="lngfldMSAGrillGradeID">Mandatory.</param>
    ''' <param name="lngfldMSACornGradeID">Mandatory.</param>
    ''' <param name="lngfldMSARoastGradeID">Mandatory.</param>
    ''' <param name="lngfldMSAStirFryGradeID">Mandatory.</param>
    ''' <param name="lngfldMSASlowCookGradeID">Mandatory.</param>
    ''' <param name="lngfldMSAThinSliceGradeID">Mandatory.</param>
    ''' <param name="blnfldProductActive">Mandatory.</param>
    ''' <param name="blnfldProductEnterPieces">Mandatory.</param>
    ''' <param name="decfldProductPrice">Optional.</param>
    ''' <param name="blnfldProductUseExpiry">Mandatory.</param>
    ''' <param name="decfldProductTareWeight">Optional.</param>
    ''' <param name="intfldProductTypeID">Optional.</param>
    ''' <param name="blnfldProductTax">Optional.</param>
    ''' <param name="blnfldProductWeightBase">Optional.</param>
    ''' <param name="shtfldSpecieCode">Optional.</param>
    ''' <param name="strfldProductPackage">Optional.</param>
    ''' <param name="strfldProductGrade">Optional.</param>
    ''' <param name="strfldProductAccountingCode">Optional.</param>
    ''' <param name="decfldProductMinLevel">Optional.</param>
    ''' <param name="decfldProductValue">Optional.</param>
    ''' <param name="decfldProductLevel">Optional.</param>
    ''' <param name="intfldProductPieces">Optional.</param>
    ''' <param name="decfldProductMinLevel2">Optional.</param>
    ''' <param name="decfldProductMaxLevel">Optional.</param>
    ''' <param name="strfldProductLevelDays">Optional.</param>
    ''' <param name="strfldProductLevelDays2">Optional.</param>
    ''' <param name="dtfldProductLastPrint">Optional.</param>
    ''' <param name="blnfldProductTriger">Optional.</param>
    ''' <param name="dtfldProductLastWarning">Optional.</param>
    ''' <param name="decfldProductMaxLevel2">Optional.</param>
    ''' <param name="decfldProductLevelWeight">Optional.</param>
    ''' <param name="blnfldProductCounter">Optional.</param>
    ''' <param name="intfldProductShelfSize">Optional.</param>
    ''' <param name="intfldProductPicked">Optional.</param>
    ''' <param name="lngfldProductLocationID">Optional.</param>
    ''' <param name="strfldProductCustCode">Optional.</param>
    ''' <param name="blnfldProductNonInventory">Optional.</param>
    ''' <param name="decfldProductPackets">Optional.</param>
    ''' <param name="decfldProductPacked">Optional.</param>
    ''' <param name="decfldProductPackedWeight">Optional.</param>
    ''' <param name="strfldProductNutritionAllergens">Optional.</param>
    ''' <param name="strfldProductNutritionIngredients">Optional.</param>
    ''' <param name="decfldProductNutritionPotassium">Optional.</param>
    ''' <param name="decfldProductNutritionSodium">Optional.</param>
    ''' <param name="decfldProductNutritionSugars">Optional.</param>
    ''' <param name="decfldProductNutritionCarbTotal">Optional.</param>
    ''' <param name="decfldProductNutritionFat">Optional.</param>
    ''' <param name="decfldProductNutritionFatTotal">Optional.</param>
    ''' <param name="decfldProductNutritionProtein">Optional.</param>
    ''' <param name="decfldProductNutritionEnergy">Optional.</param>
    ''' <param name="decfldProductNutritionSize">Optional.</param>
    ''' <param name="decfldProductNutritionServes">Optional.</param>
    ''' <param name="lngfldProductCategoryID">Optional.</param>
    ''' <param name="strfldProductCustom1">Optional.</param>
    ''' <param name="strfldProductCustom2">Optional.</param>
    ''' <param name="strfldProductCustom3">Optional.</param>
    ''' <param name="strfldProductCustomText1">Optional.</param>
    ''' <param name="strfldProductCustomText2">Optional.</param>
    ''' <param name="strfldProductRetailReadyPackage">Optional.</param>
    ''' <param name="decfldPriceRetailCost">Optional.</param>
    ''' <param name="decfldPriceRetailPrice1">Optional.</param>
    ''' <param name="decfldPriceRetailPrice2">Optional.</param>
    ''' <param name="decfldPriceRetailPrice3">Optional.</param>
    ''' <param name="decfldPriceRetailPrice4">Optional.</param>
    ''' <param name="decfldPriceRetailPrice5">Optional.</param>
    ''' <param name="decfldPriceRetailPrice6">Optional.</param>
    ''' <param name="strfldProductRetailReadyDescription">Optional.</param>
    ''' <param name="intfldProductPickedTarget">Optional.</param>
    ''' <param name="decfldProductPickedTargetWeight">Optional.</param>
    ''' <param name="decfldProductRetailReadyFixWeight">Optional.</param>
    ''' <param name="blnfldProductPiecesDependent">Optional.</param>
    ''' <param name="decfldPriceRetailPrice7">Optional.</param>
    ''' <param name="decfldPriceRetailPrice8">Optional.</param>
    ''' <param name="decfldPriceRetailPrice9">Optional.</param>
    ''' <param name="decfldPriceRetailPrice10">Optional.</param>
    ''' <param name="blnfldProductHideReplenishment">Optional.</param>
    ''' <param name="intfldProductWarningDays">Optional.</param>
    ''' <param name="lngfldMSAShabuShabuGradeID">Mandatory.</param>
    ''' <param name="lngfldMSAYakinikuGradeID">Mandatory.</param>
    ''' <param name="blnfldProductFrozen">Optional.</param>
    ''' <param name="blnfldProductExport">Optional.</param>
    ''' <param name="strfldProductCustom4">Optional.</param>
    ''' <param name="strfldProductCustom5">Optional.</param>
    ''' -----------------------------------------------------------------------------
    Friend Shared Sub Update( _
                            ByVal strfldProductCode As String, _
                            ByVal lngfldProductEANBarcode As Long, _
                            ByVal strfldProductGeneralStatement As String, _
                            ByVal strfldProductDescription As String, _
                            ByVal decfldProductFixWeight As Nullable(Of Decimal), _
                            ByVal decfldProductMinWeight As Nullable(Of Decimal), _
                            ByVal decfldProductMaxWeight As Nullable(Of Decimal), _
                            ByVal shtfldProductMSAGrade As Nullable(Of Short), _
                            ByVal strfldProductHungStyle As String, _
                            ByVal lngfldMSAGrillGradeID As Long, _
                            ByVal lngfldMSACornGradeID As Long, _
                            ByVal lngfldMSARoastGradeID As Long, _
                            ByVal lngfldMSAStirFryGradeID As Long, _
                            ByVal lngfldMSASlowCookGradeID As Long, _
                            ByVal lngfldMSAThinSliceGradeID As Long, _
                            ByVal blnfldProductActive As Boolean, _
                            ByVal blnfldProductEnterPieces As Boolean, _
                            ByVal decfldProductPrice As Nullable(Of Decimal), _
                            ByVal blnfldProductUseExpiry As Boolean, _
                            ByVal decfldProductTareWeight As Nullable(Of Decimal), _
                            ByVal intfldProductTypeID As Nullable(Of Integer), _
                            ByVal blnfldProductTax As Nullable(Of Boolean), _
                            ByVal blnfldProductWeightBase As Nullable(Of Boolean), _
                            ByVal shtfldSpecieCode As Nullable(Of Short), _
                            ByVal strfldProductPackage As String, _
                            ByVal strfldProductGrade As String, _
                            ByVal strfldProductAccountingCode As String, _
                            ByVal decfldProductMinLevel As Nullable(Of Decimal), _
                            ByVal decfldProductValue As Nullable(Of Decimal), _
                            ByVal decfldProductLevel As Nullable(Of Decimal), _
                            ByVal intfldProductPieces As Nullable(Of Integer), _
                            ByVal decfldProductMinLevel2 As Nullable(Of Decimal), _
                            ByVal decfldProductMaxLevel As Nullable(Of Decimal), _
                            ByVal strfldProductLevelDays As String, _
                            ByVal strfldProductLevelDays2 As String, _
                            ByVal dtfldProductLastPrint As Nullable(Of Date), _
                            ByVal blnfldProductTriger As Nullable(Of Boolean), _
                            ByVal dtfldProductLastWarning As Nullable(Of Date), _
                            ByVal decfldProductMaxLevel2 As Nullable(Of Decimal), _
                            ByVal decfldProductLevelWeight As Nullable(Of Decimal), _
                            ByVal blnfldProductCounter As Nullable(Of Boolean), _
                            ByVal intfldProductShelfSize As Nullable(Of Integer), _
                            ByVal intfldProductPicked As Nullable(Of Integer), _
                            ByVal lngfldProductLocationID As Nullable(Of Long), _
                            ByVal strfldProductCustCode As String, _
                            ByVal blnfldProductNonInventory As Nullable(Of Boolean), _
                            ByVal decfldProductPackets As Nullable(Of Decimal), _
                            ByVal decfldProductPacked As Nullable(Of Decimal), _
                            ByVal decfldProductPackedWeight As Nullable(Of Decimal), _
                            ByVal strfldProductNutritionAllergens As String, _
                            ByVal strfldProductNutritionIngredients As String, _
                            ByVal decfldProductNutritionPotassium As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionSodium As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionSugars As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionCarbTotal As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionFat As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionFatTotal As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionProtein As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionEnergy As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionSize As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionServes As Nullable(Of Decimal), _
                            ByVal lngfldProductCategoryID As Nullable(Of Long), _
                            ByVal strfldProductCustom1 As String, _
                            ByVal strfldProductCustom2 As String, _
                            ByVal strfldProductCustom3 As String, _
                            ByVal strfldProductCustomText1 As String, _
                            ByVal strfldProductCustomText2 As String, _
                            ByVal strfldProductRetailReadyPackage As String, _
                            ByVal decfldPriceRetailCost As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice1 As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice2 As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice3 As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice4 As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice5 As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice6 As Nullable(Of Decimal), _
                            ByVal strfldProductRetailReadyDescription As String, _
                            ByVal intfldProductPickedTarget As Nullable(Of Integer), _
                            ByVal decfldProductPickedTargetWeight As Nullable(Of Decimal), _
                            ByVal decfldProductRetailReadyFixWeight As Nullable(Of Decimal), _
                            ByVal blnfldProductPiecesDependent As Nullable(Of Boolean), _
                            ByVal decfldPriceRetailPrice7 As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice8 As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice9 As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice10 As Nullable(Of Decimal), _
                            ByVal blnfldProductHideReplenishment As Nullable(Of Boolean), _
                            ByVal intfldProductWarningDays As Nullable(Of Integer), _
                            ByVal lngfldMSAShabuShabuGradeID As Long, _
                            ByVal lngfldMSAYakinikuGradeID As Long, _
                            ByVal blnfldProductFrozen As Nullable(Of Boolean), _
                            ByVal blnfldProductExport As Nullable(Of Boolean), _
                            ByVal strfldProductCustom4 As String, _
                            ByVal strfldProductCustom5 As String, _
                            ByVal blnProductIsSynch As Nullable(Of Boolean), _
                            ByVal strProductLabel As String, _
                            ByVal decProductPrice2 As Nullable(Of Decimal), _
                            ByVal strProductPosForeColor As String, _
                            ByVal strProductPosBackColor As String, _
                            ByVal intProductPosSortOrder As Nullable(Of Integer), _
                            ByVal decProductMinPrice As Nullable(Of Decimal))

        ' The trace object is created before anything else, so its scope covers building the SQL,
        ' opening the connection and executing. Because it sits in a Using block, it is disposed
        ' on every exit path, including after either Catch block below rethrows. Both Catch blocks
        ' report to this same instance, so the object must stay alive until the Try has finished.
        Using objPerformanceInfo As New modPerformance.TraceObject

            ' Every step that can fail is inside this Try: opening the connection, binding and
            ' executing. No exception is swallowed. One Catch rethrows the original and the other
            ' throws a wrapper, so a caller can rely on this method having completed the UPDATE
            ' whenever it returns normally.
            Try

                ' Create sql
                Dim strSql As String

                ' Update record
                strSql = "UPDATE [Product]" & _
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

                ' A fresh connection is made on each call from the global connection string, read
                ' at call time, so a change to that string takes effect on the next Update. The
                ' Using block releases the connection even if binding or execution throws. No
                ' transaction is begun, so the single UPDATE commits by itself: either all listed
                ' columns change or none do.
                Using cnUpdate As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection must be open before ExecuteNonQuery runs. A bad connection
                    ' string or an unreachable server throws here, before any parameter is bound,
                    ' and the general Catch wraps it.
                    cnUpdate.Open()
                    ' The command pairs the SQL text with the open connection. SqlClient matches
                    ' parameters to the @ placeholders by name, so the order of the Add calls
                    ' below need not follow the SET list. Every placeholder in strSql does need a
                    ' parameter with exactly the same name, or the server rejects the whole
                    ' statement and no column is changed.
                    Using cmdUpdate As New SqlClient.SqlCommand(strSql, cnUpdate)
                        ' The command timeout is sixty seconds, twice the SqlCommand default of
                        ' thirty. If the matching row stays locked by another session longer than
                        ' that, a timeout SqlException is raised and reaches the general Catch,
                        ' which wraps it in the ApplicationException.
                        cmdUpdate.CommandTimeout = 60
                        ' Add parameters
                        cmdUpdate.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                        ' The EAN barcode is a plain Long, so it is always written and can never
                        ' be set to NULL here. BigInt carries the full signed 64-bit range of
                        ' Long, so no value can overflow during binding. The product code bound
                        ' just above is the only value used in the WHERE clause; every other
                        ' parameter feeds the SET list.
                        cmdUpdate.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = lngfldProductEANBarcode
                        ' The general statement, and the description on the next line, are
                        ' assigned without a Nothing check. In SqlClient, a parameter whose Value
                        ' is Nothing counts as not supplied, and the statement then fails with an
                        ' error naming that parameter. The same holds for the product code above.
                        ' These three strings must therefore be real strings, never Nothing.
                        cmdUpdate.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = strfldProductGeneralStatement
                        ' VarChar parameters are given no size, so SqlClient sizes each one from
                        ' the length of the string actually passed. Text longer than the column
                        ' definition is rejected by the server, not cut short here. Characters
                        ' outside the database code page may not survive storage in a varchar
                        ' column.
                        cmdUpdate.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = strfldProductDescription
                        ' This is the first use of the pattern repeated for every Nullable
                        ' argument. Is Nothing is true when the Nullable has no value, and that
                        ' case is bound as DBNull. For example, passing Nothing for the fixed
                        ' weight sets fldProductFixWeight to NULL, while passing 2.5 stores 2.5.
                        If decfldProductFixWeight Is Nothing Then
                            ' DBNull.Value, not Nothing, is what makes SqlClient send SQL NULL.
                            ' Assigning Nothing would count as a parameter not supplied, and the
                            ' server would refuse the statement.
                            cmdUpdate.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            ' When a value is present, the Decimal inside the Nullable is what
                            ' gets bound. The Money type keeps only four decimal places, so a
                            ' weight such as 12.34567 cannot be stored exactly. Code that compares
                            ' stored weights with values computed in memory should allow for that.
                            cmdUpdate.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = decfldProductFixWeight
                        End If
                        ' The minimum weight is bound exactly as given. Nothing here compares it
                        ' with the maximum weight bound next, so a minimum of 5 with a maximum of
                        ' 3 is written unchanged.
                        If decfldProductMinWeight Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            ' The minimum weight is stored as Money, the same as the fixed weight
                            ' above, and is limited to four decimal places.
                            cmdUpdate.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = decfldProductMinWeight
                        End If
                        ' The maximum weight follows the same Nothing-to-NULL rule. Each of the
                        ' three weight limits can be cleared on its own without touching the other
                        ' two.
                        If decfldProductMaxWeight Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = decfldProductMaxWeight
                        End If
                        ' SmallInt and Short share the same 16-bit range, from -32768 to 32767, so
                        ' any Short passed in binds without overflow. Nothing clears the MSA grade
                        ' column.
                        If shtfldProductMSAGrade Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = DBNull.Value
                        Else
                            ' The boxed Short value is passed through unchanged, and the server
                            ' stores it as given.
                            cmdUpdate.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = shtfldProductMSAGrade
                        End If
                        ' This is the first string argument with a Nothing check. Unlike the
                        ' description and general statement above, a Nothing hung style is written
                        ' as NULL instead of failing the statement.
                        If strfldProductHungStyle Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = strfldProductHungStyle
                        End If
                        ' The six cooking-method grade IDs starting here are plain Long values,
                        ' never Nullable. Whatever number the caller passes, including 0, is
                        ' stored, and this method has no way to set these columns to NULL.
                        cmdUpdate.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = lngfldMSAGrillGradeID
                        cmdUpdate.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = lngfldMSACornGradeID
                        cmdUpdate.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = lngfldMSARoastGradeID
                        cmdUpdate.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = lngfldMSAStirFryGradeID
                        cmdUpdate.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = lngfldMSASlowCookGradeID
                        ' This is the last of the six BigInt grade IDs in this group. The shabu
                        ' shabu and yakiniku grade IDs are bound further down using the same rule.
                        cmdUpdate.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = lngfldMSAThinSliceGradeID
                        ' A plain Boolean goes to a Bit parameter, with True stored as 1 and False
                        ' as 0. The active flag and the enter-pieces flag on the next line are
                        ' always written and can never be NULL.
                        cmdUpdate.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = blnfldProductActive
                        cmdUpdate.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = blnfldProductEnterPieces
                        ' The price is stored as Money. Nothing clears it, and a value present
                        ' keeps four decimal places, so 9.99 round-trips exactly.
                        If decfldProductPrice Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = decfldProductPrice
                        End If
                        ' The expiry flag is a plain Boolean like the active flag, so it is always
                        ' written as 0 or 1, never NULL.
                        cmdUpdate.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = blnfldProductUseExpiry
                        ' The tare weight uses the same Money mapping as the other weights.
                        ' Nothing here relates it to the fixed, minimum or maximum weights.
                        If decfldProductTareWeight Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = decfldProductTareWeight
                        End If
                        ' The product type ID is a 32-bit Int, matching the range of the Integer
                        ' argument. Nothing clears the column, and any other value is stored as
                        ' given.
                        If intfldProductTypeID Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                        End If
                        ' A Nullable Boolean has three states: Nothing is stored as NULL, False as
                        ' 0 and True as 1. A caller who means "not taxed" must pass False to get
                        ' 0; passing Nothing leaves the column NULL.
                        If blnfldProductTax Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = blnfldProductTax
                        End If
                        ' The weight-base flag follows the same three-state mapping as the tax
                        ' flag above.
                        If blnfldProductWeightBase Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = blnfldProductWeightBase
                        End If
                        ' The specie code is a SmallInt, like the MSA grade, so any Short value
                        ' fits. Nothing clears the column.
                        If shtfldSpecieCode Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = shtfldSpecieCode
                        End If
                        ' The package text is nullable, so Nothing clears it. A non-Nothing value
                        ' is sized by SqlClient from its own length.
                        If strfldProductPackage Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = strfldProductPackage
                        End If
                        ' The grade text is bound separately from the numeric MSA grade above. The
                        ' two are not kept in step here, and each takes whatever the caller
                        ' passes.
                        If strfldProductGrade Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = strfldProductGrade
                        End If
                        ' The accounting code follows the same string rule: Nothing becomes NULL,
                        ' and any other value is stored as passed.
                        If strfldProductAccountingCode Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = strfldProductAccountingCode
                        End If
                        ' The stock-level figures starting here (minimum, value, level, the second
                        ' minimum, both maximums and the level weight) are all bound as Money.
                        ' Each keeps four decimal places whether it holds a count or a weight.
                        ' Each is cleared independently when Nothing.
                        If decfldProductMinLevel Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = decfldProductMinLevel
                        End If
                        ' The value figure is bound as Money like the level figures around it.
                        ' Nothing clears it.
                        If decfldProductValue Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = decfldProductValue
                        End If
                        ' The current level is written from the argument as given. This method
                        ' does not add to or subtract from the stored level, so concurrent updates
                        ' of the same product overwrite each other.
                        If decfldProductLevel Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = decfldProductLevel
                        End If
                        ' The pieces count is an Int parameter from a Nullable Integer. Nothing
                        ' clears it, and any Integer fits the Int range.
                        If intfldProductPieces Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = intfldProductPieces
                        End If
                        ' The second minimum level is bound as Money and is not compared here with
                        ' the first minimum or either maximum.
                        If decfldProductMinLevel2 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = decfldProductMinLevel2
                        End If
                        ' The maximum level is bound as given, with Nothing stored as NULL.
                        If decfldProductMaxLevel Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = decfldProductMaxLevel
                        End If
                        ' The level-days text is stored exactly as passed, with no check of its
                        ' content or format.
                        If strfldProductLevelDays Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = strfldProductLevelDays
                        End If
                        ' The second level-days string follows the same rule as the first: Nothing
                        ' becomes NULL.
                        If strfldProductLevelDays2 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = strfldProductLevelDays2
                        End If
                        ' SqlDbType.DateTime covers a narrower range than .NET Date and rounds
                        ' times to increments of about three milliseconds. A Date such as
                        ' Date.MinValue is outside the SQL range and makes the statement fail.
                        ' Nothing clears the last-print time.
                        If dtfldProductLastPrint Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            ' The Date inside the Nullable is bound as given. Its time part may
                            ' come back slightly different after the DateTime rounding described
                            ' above.
                            cmdUpdate.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = dtfldProductLastPrint
                        End If
                        ' The Triger flag uses the three-state Nullable Boolean mapping: Nothing
                        ' stores NULL, not 0.
                        If blnfldProductTriger Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = blnfldProductTriger
                        End If
                        ' The last-warning time has the same DateTime range and rounding rules as
                        ' the last-print time above.
                        If dtfldProductLastWarning Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = dtfldProductLastWarning
                        End If
                        ' The second maximum level is Money, bound independently of the first
                        ' maximum.
                        If decfldProductMaxLevel2 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = decfldProductMaxLevel2
                        End If
                        ' The level weight is stored as Money and keeps four decimal places, like
                        ' the other weights.
                        If decfldProductLevelWeight Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = decfldProductLevelWeight
                        End If
                        ' The counter flag is a Nullable Boolean: Nothing becomes NULL, and True
                        ' or False becomes 1 or 0.
                        If blnfldProductCounter Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = blnfldProductCounter
                        End If
                        ' The shelf size is an Int from a Nullable Integer, stored as given or
                        ' cleared when Nothing.
                        If intfldProductShelfSize Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = intfldProductShelfSize
                        End If
                        ' The picked count is written as an absolute value. This method performs
                        ' no increment.
                        If intfldProductPicked Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = intfldProductPicked
                        End If
                        ' The location ID is a Nullable Long bound as BigInt. Unlike the grade
                        ' IDs, it can be cleared to NULL.
                        If lngfldProductLocationID Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
                        End If
                        ' The customer code text is nullable. Nothing clears it.
                        If strfldProductCustCode Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = strfldProductCustCode
                        End If
                        ' The non-inventory flag follows the three-state rule: only True stores 1,
                        ' and Nothing stores NULL.
                        If blnfldProductNonInventory Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = blnfldProductNonInventory
                        End If
                        ' The packets, packed and packed-weight figures starting here are all
                        ' bound as Money, with four decimal places, whatever unit they count.
                        If decfldProductPackets Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = decfldProductPackets
                        End If
                        ' The packed figure is written as given, not derived from packets or
                        ' weights in this method.
                        If decfldProductPacked Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = decfldProductPacked
                        End If
                        ' The packed weight is cleared when Nothing and otherwise stored as Money.
                        If decfldProductPackedWeight Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = decfldProductPackedWeight
                        End If
                        ' The allergen and ingredient texts are VarChar. SqlClient sizes each from
                        ' its actual length, so long ingredient lists are limited only by the
                        ' column definition.
                        If strfldProductNutritionAllergens Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = strfldProductNutritionAllergens
                        End If
                        ' Ingredients follow the same rule as allergens: Nothing becomes NULL.
                        If strfldProductNutritionIngredients Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = strfldProductNutritionIngredients
                        End If
                        ' The nutrition values starting here, from potassium through serves, are
                        ' all bound as Money. Each keeps four decimal places and is cleared
                        ' independently when Nothing.
                        If decfldProductNutritionPotassium Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = decfldProductNutritionPotassium
                        End If
                        ' Sodium is stored as Money, like potassium above.
                        If decfldProductNutritionSodium Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = decfldProductNutritionSodium
                        End If
                        ' Sugars are stored as given, with no relation to the carbohydrate total
                        ' checked here.
                        If decfldProductNutritionSugars Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = decfldProductNutritionSugars
                        End If
                        ' The carbohydrate total is stored independently of sugars, with no sum or
                        ' comparison done here.
                        If decfldProductNutritionCarbTotal Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = decfldProductNutritionCarbTotal
                        End If
                        ' Fat and the fat total on the next block are bound separately. Neither is
                        ' derived from the other.
                        If decfldProductNutritionFat Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = decfldProductNutritionFat
                        End If
                        ' The fat total is written as given. Nothing clears it.
                        If decfldProductNutritionFatTotal Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = decfldProductNutritionFatTotal
                        End If
                        ' Protein is stored as Money and cleared when Nothing.
                        If decfldProductNutritionProtein Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = decfldProductNutritionProtein
                        End If
                        ' Energy is stored as given, not computed here from the other nutrients.
                        If decfldProductNutritionEnergy Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = decfldProductNutritionEnergy
                        End If
                        ' The nutrition size is a Money value with four decimal places.
                        If decfldProductNutritionSize Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = decfldProductNutritionSize
                        End If
                        ' Serves is bound as Money, so a fractional value such as 2.5 is stored as
                        ' is.
                        If decfldProductNutritionServes Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = decfldProductNutritionServes
                        End If
                        ' The category ID is a Nullable Long bound as BigInt, and it can be
                        ' cleared to NULL.
                        If lngfldProductCategoryID Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                        End If
                        ' The custom text columns 1 to 3 each follow the nullable string rule.
                        ' Custom 4 and 5 are bound further down in the same way.
                        If strfldProductCustom1 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = strfldProductCustom1
                        End If
                        ' Custom 2 is stored as passed, and Nothing clears it.
                        If strfldProductCustom2 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = strfldProductCustom2
                        End If
                        ' Custom 3 follows the same rule as custom 1 and 2.
                        If strfldProductCustom3 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = strfldProductCustom3
                        End If
                        ' The two custom text columns are nullable VarChar values, sized from the
                        ' string passed.
                        If strfldProductCustomText1 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = strfldProductCustomText1
                        End If
                        ' The second custom text value becomes NULL when Nothing.
                        If strfldProductCustomText2 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = strfldProductCustomText2
                        End If
                        ' The retail-ready package text is nullable, with Nothing stored as NULL.
                        If strfldProductRetailReadyPackage Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = strfldProductRetailReadyPackage
                        End If
                        ' The retail cost and retail price tiers 1 to 6 are separate Money
                        ' parameters. Any tier can be cleared to NULL alone, and nothing here
                        ' compares prices with cost.
                        If decfldPriceRetailCost Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = decfldPriceRetailCost
                        End If
                        ' Price tier 1 is stored as Money, with four decimal places.
                        If decfldPriceRetailPrice1 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = decfldPriceRetailPrice1
                        End If
                        ' Price tier 2 is bound independently of the other tiers.
                        If decfldPriceRetailPrice2 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = decfldPriceRetailPrice2
                        End If
                        ' Price tier 3 follows the same Nullable-to-Money pattern.
                        If decfldPriceRetailPrice3 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = decfldPriceRetailPrice3
                        End If
                        ' Price tier 4 becomes NULL when Nothing.
                        If decfldPriceRetailPrice4 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = decfldPriceRetailPrice4
                        End If
                        ' Price tier 5 is stored as given.
                        If decfldPriceRetailPrice5 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = decfldPriceRetailPrice5
                        End If
                        ' Price tier 6 is the last tier before the retail-ready fields. Tiers 7 to
                        ' 10 follow further down.
                        If decfldPriceRetailPrice6 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = decfldPriceRetailPrice6
                        End If
                        ' The retail-ready description is separate from fldProductDescription.
                        ' Unlike that column, it can be cleared with Nothing.
                        If strfldProductRetailReadyDescription Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = strfldProductRetailReadyDescription
                        End If
                        ' The picked target is an Int, stored as an absolute value, and Nothing
                        ' clears it.
                        If intfldProductPickedTarget Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = intfldProductPickedTarget
                        End If
                        ' The picked target weight is stored as Money, with no link to the target
                        ' count checked here.
                        If decfldProductPickedTargetWeight Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = decfldProductPickedTargetWeight
                        End If
                        ' The retail-ready fixed weight is bound separately from
                        ' fldProductFixWeight above, and each can differ.
                        If decfldProductRetailReadyFixWeight Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = decfldProductRetailReadyFixWeight
                        End If
                        ' The pieces-dependent flag uses the three-state mapping: Nothing stores
                        ' NULL.
                        If blnfldProductPiecesDependent Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = blnfldProductPiecesDependent
                        End If
                        ' Price tiers 7 to 10 are added after the retail-ready parameters. Because
                        ' SqlClient binds by name, this position has no effect on which column
                        ' each value reaches.
                        If decfldPriceRetailPrice7 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = decfldPriceRetailPrice7
                        End If
                        ' Price tier 8 is stored as Money and cleared when Nothing.
                        If decfldPriceRetailPrice8 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = decfldPriceRetailPrice8
                        End If
                        ' Price tier 9 follows the same pattern as the other tiers.
                        If decfldPriceRetailPrice9 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = decfldPriceRetailPrice9
                        End If
                        ' Price tier 10 is the last price tier bound.
                        If decfldPriceRetailPrice10 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = decfldPriceRetailPrice10
                        End If
                        ' The hide-replenishment flag stores NULL for Nothing, not False.
                        If blnfldProductHideReplenishment Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = blnfldProductHideReplenishment
                        End If
                        ' The warning-days value is an Int from a Nullable Integer. Nothing clears
                        ' it.
                        If intfldProductWarningDays Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = intfldProductWarningDays
                        End If
                        ' These two grade IDs are plain Long values, like the six bound earlier.
                        ' They are always written, and 0 is stored as 0 rather than NULL.
                        cmdUpdate.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = lngfldMSAShabuShabuGradeID
                        cmdUpdate.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = lngfldMSAYakinikuGradeID
                        ' The frozen flag follows the three-state Nullable Boolean mapping.
                        If blnfldProductFrozen Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = blnfldProductFrozen
                        End If
                        ' The export flag stores 1, 0 or NULL for True, False or Nothing.
                        If blnfldProductExport Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = blnfldProductExport
                        End If
                        ' Custom 4 and 5 follow the same nullable VarChar rule as custom 1 to 3.
                        If strfldProductCustom4 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = strfldProductCustom4
                        End If
                        ' Custom 5 is stored as passed, and Nothing clears it.
                        If strfldProductCustom5 Is Nothing Then
                            cmdUpdate.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = strfldProductCustom5
                        End If
                        ' The placeholders for the last seven columns have no fld prefix, so their
                        ' names must match the unprefixed @ names in strSql exactly. The synch
                        ' flag uses the three-state mapping.
                        If blnProductIsSynch Is Nothing Then
                            cmdUpdate.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = blnProductIsSynch
                        End If
                        ' The label is bound as NVarChar, unlike the VarChar strings above, so
                        ' characters outside the database code page are kept intact.
                        If strProductLabel Is Nothing Then
                            cmdUpdate.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = strProductLabel
                        End If
                        ' SqlDbType.Decimal is given no precision or scale here, so SqlClient
                        ' infers them from the value passed. The column's own definition decides
                        ' what is stored, and a value too large for it makes the server reject the
                        ' statement.
                        If decProductPrice2 Is Nothing Then
                            cmdUpdate.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            ' Unlike the Money columns, this second price is not limited by the
                            ' parameter to four decimal places.
                            cmdUpdate.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = decProductPrice2
                        End If
                        ' The colour strings are bound as Char, with the size taken from the value
                        ' passed. Nothing clears the column, and no format check is made on the
                        ' text.
                        If strProductPosForeColor Is Nothing Then
                            cmdUpdate.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = strProductPosForeColor
                        End If
                        ' The background colour follows the same Char rule as the foreground
                        ' colour.
                        If strProductPosBackColor Is Nothing Then
                            cmdUpdate.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = strProductPosBackColor
                        End If
                        ' The sort order is an Int from a Nullable Integer. Nothing stores NULL
                        ' instead of any default order.
                        If intProductPosSortOrder Is Nothing Then
                            cmdUpdate.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = intProductPosSortOrder
                        End If
                        ' The minimum price is Decimal like the second price above. Nothing here
                        ' compares it with any other price.
                        If decProductMinPrice Is Nothing Then
                            cmdUpdate.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            cmdUpdate.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = decProductMinPrice
                        End If
                        ' The row count returned by ExecuteNonQuery is discarded. When no row has
                        ' the given code the count is 0 and the method still returns normally, so
                        ' an unknown code changes nothing and raises no error.
                        cmdUpdate.ExecuteNonQuery()
                    End Using
                    ' The connection is closed explicitly on the success path. The Dispose at End
                    ' Using also closes it, including when an exception skipped this line, so both
                    ' running is harmless.
                    cnUpdate.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException

                ' Report exception
                objPerformanceInfo.Exception(exThreadAbort)

                ' The thread-abort Catch is placed before the general one because
                ' ThreadAbortException derives from Exception and would otherwise be caught and
                ' wrapped. A bare Throw rethrows the same abort with its original stack, so
                ' callers see it unchanged after it has been reported to the trace object.
                Throw

            Catch ex As Exception

                ' Report exception
                objPerformanceInfo.Exception(ex)

                ' Rethrow error
                Throw New ApplicationException("clsDbProduct.Update: Error updating record in table ""Product"": " & ex.Message, ex)

            End Try

        End Using

    End Sub

#End Region

End Class
