' Overwrites every non-key column of one PRODUCT row, found by its product code, on a
' SqlConnection the caller supplies. The single Update method builds a fixed UPDATE statement with
' one named placeholder per column. It binds each argument to a typed SqlParameter, turning a
' missing nullable value or a Nothing string into DBNull so that the column is set to NULL. It
' then runs the statement once. Any failure goes to the trace object and then propagates: a thread
' abort is rethrown unchanged, and every other exception is wrapped in an ApplicationException.
' The method does not open, close or dispose the connection; the caller owns its state and any
' transaction.
Imports System.Data.SqlClient

''' <summary>
''' clsDbPRODUCT - ADO data provider object for the table "PRODUCT". 
''' </summary>
Partial Public NotInheritable Class clsDbPRODUCT

#Region " Public Methods "

#Region " Update Method "

    ''' <summary>
    '''	Updates a single record in the PRODUCT table.
    ''' </summary>
    ''' <param name="scConnection">Required: System.Data.SqlClient.SqlConnection. The connection to the database.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
            ByVal strfldProductCode As String, _
            ByVal lngfldProductEANBarcode As Long, _
            ByVal strfldProductGeneralStatement As String, _
            ByVal strfldProductDescription As String, _
            ByVal decfldProductFixWeight As Decimal?, _
            ByVal decfldProductMinWeight As Decimal?, _
            ByVal decfldProductMaxWeight As Decimal?, _
            ByVal shtfldProductMSAGrade As Short?, _
            ByVal strfldProductHungStyle As String, _
            ByVal lngfldMSAGrillGradeID As Long, _
            ByVal lngfldMSACornGradeID As Long, _
            ByVal lngfldMSARoastGradeID As Long, _
            ByVal lngfldMSAStirFryGradeID As Long, _
            ByVal lngfldMSASlowCookGradeID As Long, _
            ByVal lngfldMSAThinSliceGradeID As Long, _
            ByVal blnfldProductActive As Boolean?, _
            ByVal blnfldProductEnterPieces As Boolean, _
            ByVal decfldProductPrice As Decimal?, _
            ByVal blnfldProductUseExpiry As Boolean, _
            ByVal decfldProductTareWeight As Decimal?, _
            ByVal intfldProductTypeID As Integer?, _
            ByVal blnfldProductTax As Boolean?, _
            ByVal blnfldProductWeightBase As Boolean?, _
            ByVal shtfldSpecieCode As Short?, _
            ByVal strfldProductPackage As String, _
            ByVal strfldProductGrade As String, _
            ByVal strfldProductAccountingCode As String, _
            ByVal decfldProductMinLevel As Decimal?, _
            ByVal decfldProductValue As Decimal?, _
            ByVal decfldProductLevel As Decimal?, _
            ByVal intfldProductPieces As Integer?, _
            ByVal decfldProductLevelWeight As Decimal?, _
            ByVal decfldProductMaxLevel2 As Decimal?, _
            ByVal dtfldProductLastWarning As Date?, _
            ByVal blnfldProductTriger As Boolean?, _
            ByVal blnfldProductNonInventory As Boolean?, _
            ByVal dtfldProductLastPrint As Date?, _
            ByVal strfldProductLevelDays2 As String, _
            ByVal strfldProductLevelDays As String, _
            ByVal decfldProductMaxLevel As Decimal?, _
            ByVal decfldProductMinLevel2 As Decimal?, _
            ByVal blnfldProductCounter As Boolean?, _
            ByVal intfldProductShelfSize As Integer?, _
            ByVal intfldProductPicked As Integer?, _
            ByVal lngfldProductLocationID As Long?, _
            ByVal strfldProductCustCode As String, _
            ByVal decfldProductPackets As Decimal?, _
            ByVal decfldProductPacked As Decimal?, _
            ByVal strfldProductNutritionAllergens As String, _
            ByVal strfldProductNutritionIngredients As String, _
            ByVal decfldProductNutritionPotassium As Decimal?, _
            ByVal decfldProductNutritionSodium As Decimal?, _
            ByVal decfldProductNutritionSugars As Decimal?, _
            ByVal decfldProductNutritionCarbTotal As Decimal?, _
            ByVal decfldProductNutritionFat As Decimal?, _
            ByVal decfldProductNutritionProtein As Decimal?, _
            ByVal decfldProductNutritionEnergy As Decimal?, _
            ByVal decfldProductNutritionSize As Decimal?, _
            ByVal decfldProductNutritionServes As Decimal?, _
            ByVal lngfldProductCategoryID As Long?, _
            ByVal decfldProductNutritionFatTotal As Decimal?, _
            ByVal strfldProductCustom3 As String, _
            ByVal strfldProductCustom2 As String, _
            ByVal strfldProductCustom1 As String, _
            ByVal strfldProductCustomText2 As String, _
            ByVal strfldProductCustomText1 As String, _
            ByVal decfldProductPackedWeight As Decimal?, _
            ByVal decfldPriceRetailCost As Decimal?, _
            ByVal decfldPriceRetailPrice1 As Decimal?, _
            ByVal decfldPriceRetailPrice2 As Decimal?, _
            ByVal decfldPriceRetailPrice3 As Decimal?, _
            ByVal decfldPriceRetailPrice4 As Decimal?, _
            ByVal decfldPriceRetailPrice5 As Decimal?, _
            ByVal decfldPriceRetailPrice6 As Decimal?, _
            ByVal strfldProductRetailReadyDescription As String, _
            ByVal strfldProductRetailReadyPackage As String, _
            ByVal intfldProductPickedTarget As Integer?, _
            ByVal decfldProductPickedTargetWeight As Decimal?, _
            ByVal decfldProductRetailReadyFixWeight As Decimal?, _
            ByVal blnfldProductPiecesDependent As Boolean?, _
            ByVal decfldPriceRetailPrice7 As Decimal?, _
            ByVal decfldPriceRetailPrice8 As Decimal?, _
            ByVal decfldPriceRetailPrice9 As Decimal?, _
            ByVal decfldPriceRetailPrice10 As Decimal?, _
            ByVal blnfldProductHideReplenishment As Boolean?, _
            ByVal intfldProductWarningDays As Integer?, _
            ByVal blnfldProductFrozen As Boolean?, _
            ByVal blnfldProductExport As Boolean?, _
            ByVal lngfldMSAShabuShabuGradeID As Long, _
            ByVal lngfldMSAYakinikuGradeID As Long, _
            ByVal blnProductIsSynch As Boolean?, _
            ByVal strProductLabel As String, _
            ByVal decProductMinPrice As Decimal?, _
            ByVal decProductPrice2 As Decimal?, _
            ByVal strfldProductCustom4 As String, _
            ByVal strfldProductCustom5 As String, _
            ByVal strProductPosForeColor As String, _
            ByVal strProductPosBackColor As String, _
            ByVal intProductPosSortOrder As Integer?)
        ' The trace object covers the whole call, including both catch blocks, so it can still
        ' receive the exception there. The Using block disposes it after a rethrow has left the
        ' Try, so it is cleaned up on both the success path and the failure path.
        Using trace As New TraceObject
            ' The Try covers building the command, binding every parameter and executing, so an
            ' error at any of these steps ends up in one of the two catch blocks below instead of
            ' escaping unreported.
            Try

                ' Update the record in the database based on a primary key


                Dim strCommand As String = "UPDATE [PRODUCT] SET " & _
                            "[fldProductEANBarcode] = @fldProductEANBarcode, " & _
                            "[fldProductGeneralStatement] = @fldProductGeneralStatement, " & _
                            "[fldProductDescription] = @fldProductDescription, " & _
                            "[fldProductFixWeight] = @fldProductFixWeight, " & _
                            "[fldProductMinWeight] = @fldProductMinWeight, " & _
                            "[fldProductMaxWeight] = @fldProductMaxWeight, " & _
                            "[fldProductMSAGrade] = @fldProductMSAGrade, " & _
                            "[fldProductHungStyle] = @fldProductHungStyle, " & _
                            "[fldMSAGrillGradeID] = @fldMSAGrillGradeID, " & _
                            "[fldMSACornGradeID] = @fldMSACornGradeID, " & _
                            "[fldMSARoastGradeID] = @fldMSARoastGradeID, " & _
                            "[fldMSAStirFryGradeID] = @fldMSAStirFryGradeID, " & _
                            "[fldMSASlowCookGradeID] = @fldMSASlowCookGradeID, " & _
                            "[fldMSAThinSliceGradeID] = @fldMSAThinSliceGradeID, " & _
                            "[fldProductActive] = @fldProductActive, " & _
                            "[fldProductEnterPieces] = @fldProductEnterPieces, " & _
                            "[fldProductPrice] = @fldProductPrice, " & _
                            "[fldProductUseExpiry] = @fldProductUseExpiry, " & _
                            "[fldProductTareWeight] = @fldProductTareWeight, " & _
                            "[fldProductTypeID] = @fldProductTypeID, " & _
                            "[fldProductTax] = @fldProductTax, " & _
                            "[fldProductWeightBase] = @fldProductWeightBase, " & _
                            "[fldSpecieCode] = @fldSpecieCode, " & _
                            "[fldProductPackage] = @fldProductPackage, " & _
                            "[fldProductGrade] = @fldProductGrade, " & _
                            "[fldProductAccountingCode] = @fldProductAccountingCode, " & _
                            "[fldProductMinLevel] = @fldProductMinLevel, " & _
                            "[fldProductValue] = @fldProductValue, " & _
                            "[fldProductLevel] = @fldProductLevel, " & _
                            "[fldProductPieces] = @fldProductPieces, " & _
                            "[fldProductLevelWeight] = @fldProductLevelWeight, " & _
                            "[fldProductMaxLevel2] = @fldProductMaxLevel2, " & _
                            "[fldProductLastWarning] = @fldProductLastWarning, " & _
                            "[fldProductTriger] = @fldProductTriger, " & _
                            "[fldProductNonInventory] = @fldProductNonInventory, " & _
                            "[fldProductLastPrint] = @fldProductLastPrint, " & _
                            "[fldProductLevelDays2] = @fldProductLevelDays2, " & _
                            "[fldProductLevelDays] = @fldProductLevelDays, " & _
                            "[fldProductMaxLevel] = @fldProductMaxLevel, " & _
                            "[fldProductMinLevel2] = @fldProductMinLevel2, " & _
                            "[fldProductCounter] = @fldProductCounter, " & _
                            "[fldProductShelfSize] = @fldProductShelfSize, " & _
                            "[fldProductPicked] = @fldProductPicked, " & _
                            "[fldProductLocationID] = @fldProductLocationID, " & _
                            "[fldProductCustCode] = @fldProductCustCode, " & _
                            "[fldProductPackets] = @fldProductPackets, " & _
                            "[fldProductPacked] = @fldProductPacked, " & _
                            "[fldProductNutritionAllergens] = @fldProductNutritionAllergens, " & _
                            "[fldProductNutritionIngredients] = @fldProductNutritionIngredients, " & _
                            "[fldProductNutritionPotassium] = @fldProductNutritionPotassium, " & _
                            "[fldProductNutritionSodium] = @fldProductNutritionSodium, " & _
                            "[fldProductNutritionSugars] = @fldProductNutritionSugars, " & _
                            "[fldProductNutritionCarbTotal] = @fldProductNutritionCarbTotal, " & _
                            "[fldProductNutritionFat] = @fldProductNutritionFat, " & _
                            "[fldProductNutritionProtein] = @fldProductNutritionProtein, " & _
                            "[fldProductNutritionEnergy] = @fldProductNutritionEnergy, " & _
                            "[fldProductNutritionSize] = @fldProductNutritionSize, " & _
                            "[fldProductNutritionServes] = @fldProductNutritionServes, " & _
                            "[fldProductCategoryID] = @fldProductCategoryID, " & _
                            "[fldProductNutritionFatTotal] = @fldProductNutritionFatTotal, " & _
                            "[fldProductCustom3] = @fldProductCustom3, " & _
                            "[fldProductCustom2] = @fldProductCustom2, " & _
                            "[fldProductCustom1] = @fldProductCustom1, " & _
                            "[fldProductCustomText2] = @fldProductCustomText2, " & _
                            "[fldProductCustomText1] = @fldProductCustomText1, " & _
                            "[fldProductPackedWeight] = @fldProductPackedWeight, " & _
                            "[fldPriceRetailCost] = @fldPriceRetailCost, " & _
                            "[fldPriceRetailPrice1] = @fldPriceRetailPrice1, " & _
                            "[fldPriceRetailPrice2] = @fldPriceRetailPrice2, " & _
                            "[fldPriceRetailPrice3] = @fldPriceRetailPrice3, " & _
                            "[fldPriceRetailPrice4] = @fldPriceRetailPrice4, " & _
                            "[fldPriceRetailPrice5] = @fldPriceRetailPrice5, " & _
                            "[fldPriceRetailPrice6] = @fldPriceRetailPrice6, " & _
                            "[fldProductRetailReadyDescription] = @fldProductRetailReadyDescription, " & _
                            "[fldProductRetailReadyPackage] = @fldProductRetailReadyPackage, " & _
                            "[fldProductPickedTarget] = @fldProductPickedTarget, " & _
                            "[fldProductPickedTargetWeight] = @fldProductPickedTargetWeight, " & _
                            "[fldProductRetailReadyFixWeight] = @fldProductRetailReadyFixWeight, " & _
                            "[fldProductPiecesDependent] = @fldProductPiecesDependent, " & _
                            "[fldPriceRetailPrice7] = @fldPriceRetailPrice7, " & _
                            "[fldPriceRetailPrice8] = @fldPriceRetailPrice8, " & _
                            "[fldPriceRetailPrice9] = @fldPriceRetailPrice9, " & _
                            "[fldPriceRetailPrice10] = @fldPriceRetailPrice10, " & _
                            "[fldProductHideReplenishment] = @fldProductHideReplenishment, " & _
                            "[fldProductWarningDays] = @fldProductWarningDays, " & _
                            "[fldProductFrozen] = @fldProductFrozen, " & _
                            "[fldProductExport] = @fldProductExport, " & _
                            "[fldMSAShabuShabuGradeID] = @fldMSAShabuShabuGradeID, " & _
                            "[fldMSAYakinikuGradeID] = @fldMSAYakinikuGradeID, " & _
                            "[ProductIsSynch] = @ProductIsSynch, " & _
                            "[ProductLabel] = @ProductLabel, " & _
                            "[ProductMinPrice] = @ProductMinPrice, " & _
                            "[ProductPrice2] = @ProductPrice2, " & _
                            "[fldProductCustom4] = @fldProductCustom4, " & _
                            "[fldProductCustom5] = @fldProductCustom5, " & _
                            "[ProductPosForeColor] = @ProductPosForeColor, " & _
                            "[ProductPosBackColor] = @ProductPosBackColor, " & _
                            "[ProductPosSortOrder] = @ProductPosSortOrder " & _
                        "WHERE [fldProductCode] = @fldProductCode"

                ' The SQL text holds only placeholder names, so no argument value is ever spliced
                ' into the statement; each value reaches the server through a parameter.
                ' fldProductCode appears only in the WHERE clause, so this method can never change
                ' a product's code. The Using disposes only the command. The connection must
                ' already be open, because ExecuteNonQuery on a closed connection throws
                ' InvalidOperationException. If the connection has a pending local transaction,
                ' SqlClient rejects a command whose Transaction property is unset, and this code
                ' never sets it.
                Using cmdToExecute As New SqlCommand(strCommand, scConnection)

                    ' The timeout is five seconds, well below the SqlCommand default of thirty. If
                    ' the row is locked or the server is slow, the wait ends with a SqlException
                    ' after about five seconds. That exception reaches the general catch block and
                    ' comes back to the caller wrapped as an ApplicationException.
                    cmdToExecute.CommandTimeout = 5

                    ' Add Parameters to Command.
                    Dim prmfldProductCode As SqlParameter = _
                            cmdToExecute.Parameters.Add("@fldProductCode", SqlDbType.VarChar)
                    ' The key value has no Nothing check. If it is Nothing, the parameter's Value
                    ' is null, SqlClient treats the parameter as not supplied, and execution
                    ' fails. If the code matches no row, the UPDATE affects zero rows and raises
                    ' no error, because the row count from ExecuteNonQuery is discarded. The
                    ' caller therefore cannot tell "no such product" from a successful update.
                    prmfldProductCode.Value = strfldProductCode
                    ' The barcode is a plain Long, not a nullable, so this column always receives
                    ' a number and can never be set to NULL through this method. A caller that
                    ' passes 0 stores 0.
                    cmdToExecute.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = lngfldProductEANBarcode
                    ' This string and the description on the next line are bound without the
                    ' Nothing check used for the later strings. The caller must pass non-Nothing
                    ' text for both, or SqlClient reports the parameter as missing and the whole
                    ' update fails.
                    cmdToExecute.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = strfldProductGeneralStatement
                    cmdToExecute.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = strfldProductDescription
                    ' This is the first of the repeated nullable blocks. When HasValue is False,
                    ' DBNull.Value is assigned explicitly, because a null Value would make
                    ' SqlClient treat the parameter as not supplied instead of as SQL NULL. Every
                    ' column is overwritten on each call, so passing Nothing here clears a stored
                    ' weight. A caller that wants to keep a value must pass the current one back
                    ' in.
                    If Not decfldProductFixWeight.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' Assigning the Decimal? to the Object-typed Value boxes the underlying
                        ' Decimal, because HasValue is True on this branch. The Money type carries
                        ' at most four decimal places, so a value such as 1.23456 does not reach
                        ' the column with full precision.
                        cmdToExecute.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = decfldProductFixWeight
                    End If
                    ' Minimum and maximum weight are bound independently. Nothing here checks that
                    ' the minimum is not above the maximum, so a minimum of 5 with a maximum of 2
                    ' is written exactly as given.
                    If Not decfldProductMinWeight.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = decfldProductMinWeight
                    End If
                    If Not decfldProductMaxWeight.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = decfldProductMaxWeight
                    End If
                    ' Short? already limits the value to -32768..32767, which is exactly the
                    ' SmallInt range, so this parameter cannot overflow during binding.
                    If Not shtfldProductMSAGrade.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = shtfldProductMSAGrade
                    End If
                    ' For strings the test is Is Nothing, not HasValue. Only Nothing is turned
                    ' into NULL; any other string, whatever its content, is sent as text.
                    If strfldProductHungStyle Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = strfldProductHungStyle
                    End If
                    ' The six grade IDs from here to the thin-slice one are plain Long arguments
                    ' with no DBNull branch. Each one always writes a number, including 0, and
                    ' none of these columns can be cleared to NULL by this method.
                    cmdToExecute.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = lngfldMSAGrillGradeID
                    cmdToExecute.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = lngfldMSACornGradeID
                    cmdToExecute.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = lngfldMSARoastGradeID
                    cmdToExecute.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = lngfldMSAStirFryGradeID
                    cmdToExecute.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = lngfldMSASlowCookGradeID
                    cmdToExecute.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = lngfldMSAThinSliceGradeID
                    ' Bit parameters give three possible outcomes from a Boolean?. True stores 1,
                    ' False stores 0, and Nothing stores NULL. So False and "unknown" stay
                    ' distinct in the table.
                    If Not blnfldProductActive.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = blnfldProductActive
                    End If
                    ' EnterPieces is a plain Boolean, so it always stores 0 or 1 and never NULL.
                    ' This differs from the neighbouring Active and Tax flags.
                    cmdToExecute.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = blnfldProductEnterPieces
                    ' The product price uses the same Money binding as the weights. Nothing clears
                    ' the stored price instead of leaving it unchanged.
                    If Not decfldProductPrice.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = decfldProductPrice
                    End If
                    ' UseExpiry is also a non-nullable Boolean, so every call writes an explicit 0
                    ' or 1 to this column.
                    cmdToExecute.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = blnfldProductUseExpiry
                    ' Tare weight is bound on its own. The method does no arithmetic between tare
                    ' and the fixed, minimum or maximum weights; each is stored as passed.
                    If Not decfldProductTareWeight.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = decfldProductTareWeight
                    End If
                    ' Integer? matches the Int parameter's 32-bit range, so binding cannot
                    ' overflow. Nothing stores NULL as the type ID.
                    If Not intfldProductTypeID.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                    End If
                    ' Tax is a nullable flag, so a caller that passes Nothing stores NULL rather
                    ' than False.
                    If Not blnfldProductTax.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = blnfldProductTax
                    End If
                    ' WeightBase follows the same three-state Bit rule as Tax: True, False or
                    ' NULL.
                    If Not blnfldProductWeightBase.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = blnfldProductWeightBase
                    End If
                    ' The species code uses the same SmallInt binding as the MSA grade above, with
                    ' Nothing stored as NULL.
                    If Not shtfldSpecieCode.HasValue Then
                        cmdToExecute.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = shtfldSpecieCode
                    End If
                    ' Package text is stored as given. Only Nothing turns into NULL.
                    If strfldProductPackage Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = strfldProductPackage
                    End If
                    ' The grade string is a separate column from the numeric MSA grade and the
                    ' grade IDs. Nothing here keeps them consistent with each other.
                    If strfldProductGrade Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = strfldProductGrade
                    End If
                    ' The accounting code is optional. Nothing clears it.
                    If strfldProductAccountingCode Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = strfldProductAccountingCode
                    End If
                    ' The stock-level figures from here on are bound as Money even though they are
                    ' quantities, so they keep up to four decimal places; for example, 12.5 is
                    ' stored as 12.5.
                    If Not decfldProductMinLevel.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = decfldProductMinLevel
                    End If
                    ' The product value uses the same Money rule. This method does not compute it
                    ' from price or level.
                    If Not decfldProductValue.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = decfldProductValue
                    End If
                    ' The current level is overwritten with whatever the caller passes, so two
                    ' callers updating the same product in turn can overwrite each other's level.
                    ' The statement has no check on the value previously stored.
                    If Not decfldProductLevel.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = decfldProductLevel
                    End If
                    ' The piece count is an Int and is kept separate from the Money-typed level
                    ' and level weight.
                    If Not intfldProductPieces.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = intfldProductPieces
                    End If
                    ' The level weight is bound independently of the level and the piece count;
                    ' the method applies no relation between them.
                    If Not decfldProductLevelWeight.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = decfldProductLevelWeight
                    End If
                    ' MaxLevel2 and MinLevel2 further down are bound independently of MaxLevel and
                    ' MinLevel. The method enforces no ordering within either pair.
                    If Not decfldProductMaxLevel2.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = decfldProductMaxLevel2
                    End If
                    ' DateTime parameters use the SQL datetime range, which starts in the year
                    ' 1753. A Date below that, such as Date.MinValue, makes execution fail. Stored
                    ' times are rounded to the type's roughly 3-millisecond resolution.
                    If Not dtfldProductLastWarning.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = dtfldProductLastWarning
                    End If
                    ' The parameter name must match the placeholder in the SQL text exactly as
                    ' spelled there, or SqlClient reports an undeclared or missing parameter.
                    If Not blnfldProductTriger.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = blnfldProductTriger
                    End If
                    ' NonInventory is another three-state flag; Nothing stores NULL.
                    If Not blnfldProductNonInventory.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = blnfldProductNonInventory
                    End If
                    ' The last-print time follows the same DateTime rule as the last-warning time.
                    ' Passing Nothing erases a previously recorded time.
                    If Not dtfldProductLastPrint.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = dtfldProductLastPrint
                    End If
                    ' Both level-days values are free text here. The method does not parse or
                    ' validate their content.
                    If strfldProductLevelDays2 Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = strfldProductLevelDays2
                    End If
                    ' The same Nothing-to-NULL rule applies to the first level-days string.
                    If strfldProductLevelDays Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = strfldProductLevelDays
                    End If
                    ' MaxLevel pairs with MinLevel above but is bound separately, so an inverted
                    ' pair is stored without complaint.
                    If Not decfldProductMaxLevel.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = decfldProductMaxLevel
                    End If
                    ' MinLevel2 is the counterpart of MaxLevel2 bound earlier, and has the same
                    ' lack of cross-checking.
                    If Not decfldProductMinLevel2.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = decfldProductMinLevel2
                    End If
                    ' Counter is a three-state Bit like the other nullable flags.
                    If Not blnfldProductCounter.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = blnfldProductCounter
                    End If
                    ' Shelf size and picked count use Int binding. A negative value is accepted
                    ' and stored, because no range check is made here.
                    If Not intfldProductShelfSize.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = intfldProductShelfSize
                    End If
                    ' The picked count is written as passed. The method does not increment it from
                    ' the stored value.
                    If Not intfldProductPicked.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = intfldProductPicked
                    End If
                    ' Unlike the grade IDs, the location ID is a nullable Long, so this column can
                    ' be cleared to NULL. A value is sent as BigInt.
                    If Not lngfldProductLocationID.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
                    End If
                    ' The customer code is optional text. Nothing clears it.
                    If strfldProductCustCode Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = strfldProductCustCode
                    End If
                    ' Packets and packed are Money-typed quantities, so fractional values with up
                    ' to four decimal places are stored.
                    If Not decfldProductPackets.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = decfldProductPackets
                    End If
                    ' Packed is bound separately from packed weight further down; nothing here
                    ' derives one from the other.
                    If Not decfldProductPacked.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = decfldProductPacked
                    End If
                    ' Allergens and ingredients are bound as VarChar, a non-Unicode type.
                    ' Characters outside the server's code page for the column may not round-trip.
                    ' ProductLabel is the only value sent as NVarChar.
                    If strfldProductNutritionAllergens Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = strfldProductNutritionAllergens
                    End If
                    ' Ingredients text follows the same VarChar and Nothing-to-NULL rules as
                    ' allergens.
                    If strfldProductNutritionIngredients Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = strfldProductNutritionIngredients
                    End If
                    ' All the nutrition figures from here on are Money-typed, so each is limited
                    ' to four decimal places and to the money range. A value outside that range
                    ' fails at execution and surfaces as an ApplicationException.
                    If Not decfldProductNutritionPotassium.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = decfldProductNutritionPotassium
                    End If
                    ' Sodium is bound independently of potassium. No unit conversion happens in
                    ' this method.
                    If Not decfldProductNutritionSodium.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = decfldProductNutritionSodium
                    End If
                    ' Sugars and total carbohydrate are separate columns. The method does not
                    ' check that sugars are at most the total.
                    If Not decfldProductNutritionSugars.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = decfldProductNutritionSugars
                    End If
                    ' The carbohydrate total is stored as passed, not summed from the other
                    ' nutrient arguments.
                    If Not decfldProductNutritionCarbTotal.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = decfldProductNutritionCarbTotal
                    End If
                    ' Fat here and FatTotal further down are two independent columns. Each gets
                    ' its own nullable binding, and no relation is enforced between them.
                    If Not decfldProductNutritionFat.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = decfldProductNutritionFat
                    End If
                    ' Protein follows the same nullable Money rule as the other nutrients.
                    If Not decfldProductNutritionProtein.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = decfldProductNutritionProtein
                    End If
                    ' Energy is stored as a Money value; Nothing clears it.
                    If Not decfldProductNutritionEnergy.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = decfldProductNutritionEnergy
                    End If
                    ' Serving size and servings count are bound separately. The method does not
                    ' multiply them.
                    If Not decfldProductNutritionSize.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = decfldProductNutritionSize
                    End If
                    ' The servings count is Money-typed, so a fractional count such as 2.5 is
                    ' accepted.
                    If Not decfldProductNutritionServes.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = decfldProductNutritionServes
                    End If
                    ' The category ID, like the location ID, is a nullable BigInt. Nothing removes
                    ' the category from the row.
                    If Not lngfldProductCategoryID.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                    End If
                    ' FatTotal's argument sits after CategoryID in the signature, and its
                    ' placeholder in the SQL text follows the same order, but binding order does
                    ' not matter: SqlClient matches parameters by name.
                    If Not decfldProductNutritionFatTotal.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = decfldProductNutritionFatTotal
                    End If
                    ' The custom strings are added in the order 3, 2, 1. That order has no effect,
                    ' because each value is tied to its placeholder by name, not by position.
                    If strfldProductCustom3 Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = strfldProductCustom3
                    End If
                    ' Custom2 uses the same VarChar binding and Nothing-to-NULL rule.
                    If strfldProductCustom2 Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = strfldProductCustom2
                    End If
                    ' Custom1 is the last of the first three custom text columns. Custom4 and
                    ' Custom5 are bound near the end.
                    If strfldProductCustom1 Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = strfldProductCustom1
                    End If
                    ' CustomText2 and CustomText1 are separate columns from Custom1 to Custom5.
                    ' All are VarChar.
                    If strfldProductCustomText2 Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = strfldProductCustomText2
                    End If
                    ' CustomText1 is stored as given; Nothing clears it.
                    If strfldProductCustomText1 Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = strfldProductCustomText1
                    End If
                    ' Packed weight is a Money value bound on its own.
                    If Not decfldProductPackedWeight.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = decfldProductPackedWeight
                    End If
                    ' The retail cost and Price1 to Price6 are bound independently. The method
                    ' does not check that any price is above cost or that the prices are in
                    ' ascending order.
                    If Not decfldPriceRetailCost.HasValue Then
                        cmdToExecute.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = decfldPriceRetailCost
                    End If
                    ' Each retail price slot is overwritten on every call, so a caller that fills
                    ' only some slots and passes Nothing for the rest clears the rest.
                    If Not decfldPriceRetailPrice1.HasValue Then
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = decfldPriceRetailPrice1
                    End If
                    ' Price2 follows the same nullable Money pattern.
                    If Not decfldPriceRetailPrice2.HasValue Then
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = decfldPriceRetailPrice2
                    End If
                    ' Price3 follows the same nullable Money pattern.
                    If Not decfldPriceRetailPrice3.HasValue Then
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = decfldPriceRetailPrice3
                    End If
                    ' Price4 follows the same nullable Money pattern.
                    If Not decfldPriceRetailPrice4.HasValue Then
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = decfldPriceRetailPrice4
                    End If
                    ' Price5 follows the same nullable Money pattern.
                    If Not decfldPriceRetailPrice5.HasValue Then
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = decfldPriceRetailPrice5
                    End If
                    ' Price6 is the last of the first group of retail prices; Price7 to Price10
                    ' are bound further down with identical handling.
                    If Not decfldPriceRetailPrice6.HasValue Then
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = decfldPriceRetailPrice6
                    End If
                    ' The retail-ready description is a separate column from the main description,
                    ' which has no Nothing check. Here Nothing is accepted and stored as NULL.
                    If strfldProductRetailReadyDescription Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = strfldProductRetailReadyDescription
                    End If
                    ' The retail-ready package text follows the Nothing-to-NULL rule, like the
                    ' main package string.
                    If strfldProductRetailReadyPackage Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = strfldProductRetailReadyPackage
                    End If
                    ' PickedTarget is an Int count, and the next value, the target weight, is
                    ' Money. The two are not cross-checked.
                    If Not intfldProductPickedTarget.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = intfldProductPickedTarget
                    End If
                    ' The target weight keeps up to four decimal places under the Money type.
                    If Not decfldProductPickedTargetWeight.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = decfldProductPickedTargetWeight
                    End If
                    ' The retail-ready fixed weight is independent of the main fixed weight bound
                    ' near the top.
                    If Not decfldProductRetailReadyFixWeight.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = decfldProductRetailReadyFixWeight
                    End If
                    ' PiecesDependent is a three-state flag, unlike EnterPieces, which always
                    ' stores 0 or 1.
                    If Not blnfldProductPiecesDependent.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = blnfldProductPiecesDependent
                    End If
                    ' Price7 to Price10 continue the retail price slots with the same nullable
                    ' Money handling as Price1 to Price6.
                    If Not decfldPriceRetailPrice7.HasValue Then
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = decfldPriceRetailPrice7
                    End If
                    ' Price8 follows the same nullable Money pattern.
                    If Not decfldPriceRetailPrice8.HasValue Then
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = decfldPriceRetailPrice8
                    End If
                    ' Price9 follows the same nullable Money pattern.
                    If Not decfldPriceRetailPrice9.HasValue Then
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = decfldPriceRetailPrice9
                    End If
                    ' Price10 is the last retail price slot.
                    If Not decfldPriceRetailPrice10.HasValue Then
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = decfldPriceRetailPrice10
                    End If
                    ' HideReplenishment is a three-state flag; Nothing stores NULL.
                    If Not blnfldProductHideReplenishment.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = blnfldProductHideReplenishment
                    End If
                    ' The number of warning days is stored as passed. A negative or zero value is
                    ' not rejected here.
                    If Not intfldProductWarningDays.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = intfldProductWarningDays
                    End If
                    ' Frozen is a three-state flag bound like the others.
                    If Not blnfldProductFrozen.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = blnfldProductFrozen
                    End If
                    ' Export is a three-state flag bound like the others.
                    If Not blnfldProductExport.HasValue Then
                        cmdToExecute.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = blnfldProductExport
                    End If
                    ' These two grade IDs are plain Long values like the six earlier ones, so they
                    ' always write a number and cannot be cleared.
                    cmdToExecute.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = lngfldMSAShabuShabuGradeID
                    cmdToExecute.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = lngfldMSAYakinikuGradeID
                    ' The remaining placeholders follow column names without the fld prefix. Each
                    ' parameter name must still match its SQL placeholder exactly.
                    If Not blnProductIsSynch.HasValue Then
                        cmdToExecute.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = blnProductIsSynch
                    End If
                    ' ProductLabel is the only value bound as NVarChar, so it can carry Unicode
                    ' text that the VarChar columns may not preserve.
                    If strProductLabel Is Nothing Then
                        cmdToExecute.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = strProductLabel
                    End If
                    ' Unlike the Money-typed values, the minimum price and Price2 are bound as
                    ' Decimal. No precision or scale is set on these parameters here.
                    If Not decProductMinPrice.HasValue Then
                        cmdToExecute.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = decProductMinPrice
                    End If
                    ' Price2 is a separate column from fldProductPrice and from the retail price
                    ' slots. All of them are bound independently.
                    If Not decProductPrice2.HasValue Then
                        cmdToExecute.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = decProductPrice2
                    End If
                    ' Custom4 and Custom5 use the same VarChar binding as Custom1 to Custom3, even
                    ' though they come after the label in the argument list.
                    If strfldProductCustom4 Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = strfldProductCustom4
                    End If
                    ' Custom5 follows the same VarChar binding and Nothing-to-NULL rule.
                    If strfldProductCustom5 Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = strfldProductCustom5
                    End If
                    ' Both colour strings are bound as Char rather than VarChar. Nothing stores
                    ' NULL, and any other string is sent as given.
                    If strProductPosForeColor Is Nothing Then
                        cmdToExecute.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = strProductPosForeColor
                    End If
                    ' The back colour is bound the same way as the fore colour, and independently
                    ' of it.
                    If strProductPosBackColor Is Nothing Then
                        cmdToExecute.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = strProductPosBackColor
                    End If
                    ' The sort order is the last placeholder in the SET list. Nothing here checks
                    ' it for uniqueness, so two products can share a position.
                    If Not intProductPosSortOrder.HasValue Then
                        cmdToExecute.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        ' Once this last parameter is added, every placeholder in the SQL text has
                        ' a match. Adding a column later needs both a SET entry and a parameter
                        ' with the same name; otherwise execution fails with a missing-parameter
                        ' error.
                        cmdToExecute.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = intProductPosSortOrder
                    End If


                    ' Execute the command.
                    cmdToExecute.ExecuteNonQuery()

                End Using
            Catch ex As Threading.ThreadAbortException
                ' A ThreadAbortException gets its own catch so that it is reported but not
                ' wrapped. The generic block below would otherwise convert it into an
                ' ApplicationException.
                trace.Exception(ex)
                ' A bare Throw rethrows the original exception with its stack trace. The runtime
                ' would also re-raise a thread abort at the end of the catch block.
                Throw
            Catch ex As Exception

                ' Some other kind of error occured (for example, the database was not found, 
                ' the table does not exist, the user does not have permission, the process 
                ' timed out, the server was not found). 

                ' Note: in a finalized release you would want to change the following behaviour. 
                ' Rather than simply "throwing" the exceptions back to the caller you may want 
                ' to more gracefully handle situations such as a server not being available.

                trace.Exception(ex)
                ' Every other failure, including SQL errors, timeouts and a closed connection, is
                ' wrapped with a message that starts with the method and table name, followed by
                ' the original message. The original exception is kept as InnerException, so a
                ' caller that needs the SqlException details must look there instead of catching
                ' SqlException directly.
                Throw New ApplicationException("clsDbPRODUCT.Update: Error updating record in table ""PRODUCT"": " & ex.Message, ex)

            End Try
        End Using
    End Sub

#End Region

#End Region

End Class
