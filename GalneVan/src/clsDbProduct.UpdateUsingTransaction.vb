Imports System.Data.SqlClient
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbProduct
#Region " Methods "

    ''' <summary>
    ''' Writes one product's values back to the Product table, matching rows by fldProductCode.
    ''' Every column in the SET list is overwritten on each call. A caller that changes one field
    ''' must still pass the current value of all the others. Passing Nothing for an optional field
    ''' clears that column to NULL rather than leaving it unchanged. The code appears only in the
    ''' WHERE clause, so it cannot be changed here. The connection must already be open. Committing
    ''' or rolling back stays with the caller. The count returned by ExecuteNonQuery is not checked,
    ''' so a code that matches no row changes nothing and raises no error.
    ''' </summary>
    Friend Shared Sub Update( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal strfldProductCode As String, _
            ByVal lngfldProductEANBarcode As Long, _
            ByVal strfldProductGeneralStatement As String, _
            ByVal strfldProductDescription As String, _
            ByVal decfldProductFixWeight As System.Nullable(Of Decimal), _
            ByVal decfldProductMinWeight As System.Nullable(Of Decimal), _
            ByVal decfldProductMaxWeight As System.Nullable(Of Decimal), _
            ByVal shtfldProductMSAGrade As System.Nullable(Of Short), _
            ByVal strfldProductHungStyle As String, _
            ByVal lngfldMSAGrillGradeID As Long, _
            ByVal lngfldMSACornGradeID As Long, _
            ByVal lngfldMSARoastGradeID As Long, _
            ByVal lngfldMSAStirFryGradeID As Long, _
            ByVal lngfldMSASlowCookGradeID As Long, _
            ByVal lngfldMSAThinSliceGradeID As Long, _
            ByVal blnfldProductActive As Boolean, _
            ByVal blnfldProductEnterPieces As Boolean, _
            ByVal decfldProductPrice As System.Nullable(Of Decimal), _
            ByVal blnfldProductUseExpiry As Boolean, _
            ByVal decfldProductTareWeight As System.Nullable(Of Decimal), _
            ByVal intfldProductTypeID As System.Nullable(Of Integer), _
            ByVal blnfldProductTax As System.Nullable(Of Boolean), _
            ByVal blnfldProductWeightBase As System.Nullable(Of Boolean), _
            ByVal shtfldSpecieCode As System.Nullable(Of Short), _
            ByVal strfldProductPackage As String, _
            ByVal strfldProductGrade As String, _
            ByVal strfldProductAccountingCode As String, _
            ByVal decfldProductMinLevel As System.Nullable(Of Decimal), _
            ByVal decfldProductValue As System.Nullable(Of Decimal), _
            ByVal decfldProductLevel As System.Nullable(Of Decimal), _
            ByVal intfldProductPieces As System.Nullable(Of Integer), _
            ByVal decfldProductMinLevel2 As System.Nullable(Of Decimal), _
            ByVal decfldProductMaxLevel As System.Nullable(Of Decimal), _
            ByVal strfldProductLevelDays As String, _
            ByVal strfldProductLevelDays2 As String, _
            ByVal dtfldProductLastPrint As System.Nullable(Of Date), _
            ByVal blnfldProductTriger As System.Nullable(Of Boolean), _
            ByVal dtfldProductLastWarning As System.Nullable(Of Date), _
            ByVal decfldProductMaxLevel2 As System.Nullable(Of Decimal), _
            ByVal decfldProductLevelWeight As System.Nullable(Of Decimal), _
            ByVal blnfldProductCounter As System.Nullable(Of Boolean), _
            ByVal intfldProductShelfSize As System.Nullable(Of Integer), _
            ByVal intfldProductPicked As System.Nullable(Of Integer), _
            ByVal lngfldProductLocationID As System.Nullable(Of Long), _
            ByVal strfldProductCustCode As String, _
            ByVal blnfldProductNonInventory As System.Nullable(Of Boolean), _
            ByVal decfldProductPackets As System.Nullable(Of Decimal), _
            ByVal decfldProductPacked As System.Nullable(Of Decimal), _
            ByVal decfldProductPackedWeight As System.Nullable(Of Decimal), _
            ByVal strfldProductNutritionAllergens As String, _
            ByVal strfldProductNutritionIngredients As String, _
            ByVal decfldProductNutritionPotassium As System.Nullable(Of Decimal), _
            ByVal decfldProductNutritionSodium As System.Nullable(Of Decimal), _
            ByVal decfldProductNutritionSugars As System.Nullable(Of Decimal), _
            ByVal decfldProductNutritionCarbTotal As System.Nullable(Of Decimal), _
            ByVal decfldProductNutritionFat As System.Nullable(Of Decimal), _
            ByVal decfldProductNutritionFatTotal As System.Nullable(Of Decimal), _
            ByVal decfldProductNutritionProtein As System.Nullable(Of Decimal), _
            ByVal decfldProductNutritionEnergy As System.Nullable(Of Decimal), _
            ByVal decfldProductNutritionSize As System.Nullable(Of Decimal), _
            ByVal decfldProductNutritionServes As System.Nullable(Of Decimal), _
            ByVal lngfldProductCategoryID As System.Nullable(Of Long), _
            ByVal strfldProductCustom1 As String, _
            ByVal strfldProductCustom2 As String, _
            ByVal strfldProductCustom3 As String, _
            ByVal strfldProductCustomText1 As String, _
            ByVal strfldProductCustomText2 As String, _
            ByVal strfldProductRetailReadyPackage As String, _
            ByVal decfldPriceRetailCost As System.Nullable(Of Decimal), _
            ByVal decfldPriceRetailPrice1 As System.Nullable(Of Decimal), _
            ByVal decfldPriceRetailPrice2 As System.Nullable(Of Decimal), _
            ByVal decfldPriceRetailPrice3 As System.Nullable(Of Decimal), _
            ByVal decfldPriceRetailPrice4 As System.Nullable(Of Decimal), _
            ByVal decfldPriceRetailPrice5 As System.Nullable(Of Decimal), _
            ByVal decfldPriceRetailPrice6 As System.Nullable(Of Decimal), _
            ByVal strfldProductRetailReadyDescription As String, _
            ByVal intfldProductPickedTarget As System.Nullable(Of Integer), _
            ByVal decfldProductPickedTargetWeight As System.Nullable(Of Decimal), _
            ByVal decfldProductRetailReadyFixWeight As System.Nullable(Of Decimal), _
            ByVal blnfldProductPiecesDependent As System.Nullable(Of Boolean), _
            ByVal decfldPriceRetailPrice7 As System.Nullable(Of Decimal), _
            ByVal decfldPriceRetailPrice8 As System.Nullable(Of Decimal), _
            ByVal decfldPriceRetailPrice9 As System.Nullable(Of Decimal), _
            ByVal decfldPriceRetailPrice10 As System.Nullable(Of Decimal), _
            ByVal blnfldProductHideReplenishment As System.Nullable(Of Boolean), _
            ByVal intfldProductWarningDays As System.Nullable(Of Integer), _
            ByVal lngfldMSAShabuShabuGradeID As Long, _
            ByVal lngfldMSAYakinikuGradeID As Long, _
            ByVal blnfldProductFrozen As System.Nullable(Of Boolean), _
            ByVal blnfldProductExport As System.Nullable(Of Boolean), _
            ByVal strfldProductCustom4 As String, _
            ByVal strfldProductCustom5 As String, _
            ByVal blnProductIsSynch As Nullable(Of Boolean), _
            ByVal strProductLabel As String, _
            ByVal decProductPrice2 As System.Nullable(Of Decimal), _
            ByVal strProductPosForeColor As String, _
            ByVal strProductPosBackColor As String, _
            ByVal intProductPosSortOrder As Integer?, _
            ByVal decProductMinPrice As System.Nullable(Of Decimal))

        ' The Using block disposes Trace on every exit path, including both rethrows below.
        Using Trace As New TraceObject

            ' Nothing here retries or rolls back. After a failure the caller's transaction is
            ' still open, and the caller decides whether to roll it back.
            Try

                ' Update record in table.
                Dim strSQL As String = "UPDATE [Product] SET " & _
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
                        "[fldProductMinLevel2] = @fldProductMinLevel2, " & _
                        "[fldProductMaxLevel] = @fldProductMaxLevel, " & _
                        "[fldProductLevelDays] = @fldProductLevelDays, " & _
                        "[fldProductLevelDays2] = @fldProductLevelDays2, " & _
                        "[fldProductLastPrint] = @fldProductLastPrint, " & _
                        "[fldProductTriger] = @fldProductTriger, " & _
                        "[fldProductLastWarning] = @fldProductLastWarning, " & _
                        "[fldProductMaxLevel2] = @fldProductMaxLevel2, " & _
                        "[fldProductLevelWeight] = @fldProductLevelWeight, " & _
                        "[fldProductCounter] = @fldProductCounter, " & _
                        "[fldProductShelfSize] = @fldProductShelfSize, " & _
                        "[fldProductPicked] = @fldProductPicked, " & _
                        "[fldProductLocationID] = @fldProductLocationID, " & _
                        "[fldProductCustCode] = @fldProductCustCode, " & _
                        "[fldProductNonInventory] = @fldProductNonInventory, " & _
                        "[fldProductPackets] = @fldProductPackets, " & _
                        "[fldProductPacked] = @fldProductPacked, " & _
                        "[fldProductPackedWeight] = @fldProductPackedWeight, " & _
                        "[fldProductNutritionAllergens] = @fldProductNutritionAllergens, " & _
                        "[fldProductNutritionIngredients] = @fldProductNutritionIngredients, " & _
                        "[fldProductNutritionPotassium] = @fldProductNutritionPotassium, " & _
                        "[fldProductNutritionSodium] = @fldProductNutritionSodium, " & _
                        "[fldProductNutritionSugars] = @fldProductNutritionSugars, " & _
                        "[fldProductNutritionCarbTotal] = @fldProductNutritionCarbTotal, " & _
                        "[fldProductNutritionFat] = @fldProductNutritionFat, " & _
                        "[fldProductNutritionFatTotal] = @fldProductNutritionFatTotal, " & _
                        "[fldProductNutritionProtein] = @fldProductNutritionProtein, " & _
                        "[fldProductNutritionEnergy] = @fldProductNutritionEnergy, " & _
                        "[fldProductNutritionSize] = @fldProductNutritionSize, " & _
                        "[fldProductNutritionServes] = @fldProductNutritionServes, " & _
                        "[fldProductCategoryID] = @fldProductCategoryID, " & _
                        "[fldProductCustom1] = @fldProductCustom1, " & _
                        "[fldProductCustom2] = @fldProductCustom2, " & _
                        "[fldProductCustom3] = @fldProductCustom3, " & _
                        "[fldProductCustomText1] = @fldProductCustomText1, " & _
                        "[fldProductCustomText2] = @fldProductCustomText2, " & _
                        "[fldProductRetailReadyPackage] = @fldProductRetailReadyPackage, " & _
                        "[fldPriceRetailCost] = @fldPriceRetailCost, " & _
                        "[fldPriceRetailPrice1] = @fldPriceRetailPrice1, " & _
                        "[fldPriceRetailPrice2] = @fldPriceRetailPrice2, " & _
                        "[fldPriceRetailPrice3] = @fldPriceRetailPrice3, " & _
                        "[fldPriceRetailPrice4] = @fldPriceRetailPrice4, " & _
                        "[fldPriceRetailPrice5] = @fldPriceRetailPrice5, " & _
                        "[fldPriceRetailPrice6] = @fldPriceRetailPrice6, " & _
                        "[fldProductRetailReadyDescription] = @fldProductRetailReadyDescription, " & _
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
                        "[fldMSAShabuShabuGradeID] = @fldMSAShabuShabuGradeID, " & _
                        "[fldMSAYakinikuGradeID] = @fldMSAYakinikuGradeID, " & _
                        "[fldProductFrozen] = @fldProductFrozen, " & _
                        "[fldProductExport] = @fldProductExport, " & _
                        "[fldProductCustom4] = @fldProductCustom4, " & _
                        "[fldProductCustom5] = @fldProductCustom5, " & _
                        "[ProductIsSynch] = @ProductIsSynch, " & _
                        "[ProductLabel] = @ProductLabel, " & _
                        "[ProductPrice2] = @ProductPrice2, " & _
                        "[ProductPosForeColor] = @ProductPosForeColor, " & _
                        "[ProductPosBackColor] = @ProductPosBackColor, " & _
                        "[ProductPosSortOrder] = @ProductPosSortOrder, " & _
                        "[ProductMinPrice] = @ProductMinPrice " & _
                        "WHERE [fldProductCode] = @fldProductCode"
                ' Passing stTransaction enlists the command in the caller's transaction. SqlClient
                ' will not run a command without it on a connection that has a pending local
                ' transaction. If the connection has no transaction, Nothing is acceptable. The
                ' Using block disposes only the command; the connection is left open for the
                ' caller.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set command timeout to 1 minute.
                    scCommand.CommandTimeout = 60

                    ' Add command parameters.
                    scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    ' Parameters are matched by name, not by position. The Add calls need not
                    ' follow the SET order, but every placeholder in strSQL needs a parameter with
                    ' exactly the same spelling. The barcode is a non-nullable Long, so it is
                    ' always written, and 0 is stored as 0, never as NULL. A 13-digit EAN such as
                    ' 9999999999999 fits well within BigInt.
                    scCommand.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = lngfldProductEANBarcode
                    ' The product code above and these two strings are bound without a Nothing
                    ' check. A Value of Nothing counts as a missing parameter in SqlClient, so
                    ' callers must always pass a string here. An empty string is accepted and
                    ' stored as empty text.
                    scCommand.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = strfldProductGeneralStatement
                    ' Unlike the optional text fields further down, the description never passes
                    ' through a Nothing check, so this method gives a caller no way to set the
                    ' column to NULL. The closest a caller can get is empty text. The value goes
                    ' to the server as passed: a description of 40 characters is sent as exactly
                    ' those 40 characters, with no trimming, padding or case change. If more than
                    ' one row shares the product code in the WHERE clause, every matching row
                    ' receives this same description and all the other values below.
                    scCommand.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = strfldProductDescription
                    ' Each optional value needs this branch. Boxing an empty Nullable yields
                    ' Nothing, and SqlClient treats a Value of Nothing as a parameter that was
                    ' never supplied, so the statement would fail. Only DBNull.Value actually
                    ' writes NULL. Money keeps four decimal places, so a weight of 1.23456 is
                    ' stored with only four of its five places. A value beyond about ±922 trillion
                    ' cannot be converted and fails the whole update.
                    If Not decfldProductFixWeight.HasValue Then
                        ' The NULL branch and the value branch use the same name and the same
                        ' Money type, so whichever one runs, @fldProductFixWeight is added exactly
                        ' once and the parameter's type does not depend on the caller's input.
                        ' Zero counts as a value: passing 0 writes 0.0000, and only an empty
                        ' Nullable clears the column. For example, a fixed weight of 0.75 is
                        ' written as 0.7500, while Nothing leaves the column NULL after the
                        ' update.
                        scCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' A Nullable that has a value boxes to its underlying Decimal, so the
                        ' parameter receives a plain number.
                        scCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = decfldProductFixWeight
                    End If
                    ' The minimum and maximum weights are bound separately and never compared
                    ' here. A caller passing a minimum of 5 and a maximum of 2 gets exactly those
                    ' numbers written, as 5.0000 and 2.0000. Any rule that the range must be
                    ' ordered has to be kept by the caller or by the database, because this method
                    ' writes whatever pair it receives.
                    If Not decfldProductMinWeight.HasValue Then
                        ' This branch runs only when the caller passes an empty Nullable. A
                        ' minimum weight of 0 takes the Else branch and writes 0.0000, so a zero
                        ' minimum and an unset minimum stay distinguishable in the table.
                        scCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = decfldProductMinWeight
                    End If
                    If Not decfldProductMaxWeight.HasValue Then
                        ' Because every call writes this column, a NULL read back later shows only
                        ' that the most recent caller passed an empty value. It does not show that
                        ' a maximum weight was never set.
                        scCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = decfldProductMaxWeight
                    End If
                    ' SmallInt covers the full range of Short, from -32768 to 32767, so no value
                    ' from the caller can overflow here.
                    If Not shtfldProductMSAGrade.HasValue Then
                        scCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        ' A grade of 7 boxes to a Short and is stored as 7, and an empty Nullable
                        ' stores NULL. No mapping or lookup happens between the number passed and
                        ' the number written, so the caller must already hold the value the column
                        ' expects.
                        scCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = shtfldProductMSAGrade
                    End If
                    ' Only Nothing becomes NULL; an empty string is written as an empty string.
                    ' Depending on the caller, the column can therefore hold either NULL or empty
                    ' text. The same rule applies to every optional text field below. No Size is
                    ' set, so the length is taken from the value. Text longer than the column
                    ' makes the server reject the whole UPDATE, not just this field.
                    If strfldProductHungStyle Is Nothing Then
                        scCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        ' A non-empty style is written exactly as given, including any leading or
                        ' trailing spaces. Nothing here trims it, changes its case or checks it
                        ' against a list of allowed styles.
                        scCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = strfldProductHungStyle
                    End If
                    ' The grade IDs are non-nullable Longs, so these six columns always receive a
                    ' value. A caller cannot clear them to NULL through this method, and 0 is
                    ' written as 0.
                    scCommand.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = lngfldMSAGrillGradeID
                    ' BigInt has the same 64-bit width as Long, so every ID a caller can pass fits
                    ' the parameter without conversion. Whether an ID must match a row in another
                    ' table is up to the database. If the database rejects one, the single UPDATE
                    ' statement fails as a whole and reaches the general Catch below. None of the
                    ' other columns of this row change in that case.
                    scCommand.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = lngfldMSACornGradeID
                    scCommand.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = lngfldMSARoastGradeID
                    scCommand.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = lngfldMSAStirFryGradeID
                    scCommand.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = lngfldMSASlowCookGradeID
                    scCommand.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = lngfldMSAThinSliceGradeID
                    ' Active, EnterPieces and UseExpiry are plain Booleans, so they are always
                    ' written as 0 or 1 and can never be NULL.
                    scCommand.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = blnfldProductActive
                    ' EnterPieces is written whatever pieces or weights are supplied elsewhere in
                    ' this call. The method does not tie this flag to @fldProductPieces or to any
                    ' other piece-related column, so a True flag with a NULL piece count is stored
                    ' exactly as passed.
                    scCommand.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = blnfldProductEnterPieces
                    If Not decfldProductPrice.HasValue Then
                        scCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' Prices on this path use Money, like the weights, so 12.99 is written as
                        ' 12.9900. The later @ProductPrice2 and @ProductMinPrice are bound as
                        ' Decimal instead. A single call can therefore send price values to the
                        ' table through two different SQL types, and each type handles decimal
                        ' places differently.
                        scCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = decfldProductPrice
                    End If
                    scCommand.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = blnfldProductUseExpiry
                    If Not decfldProductTareWeight.HasValue Then
                        scCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' A tare weight of 0.25 is stored as 0.2500. The method does not subtract
                        ' it from, or compare it with, any of the weights above. Each weight
                        ' column is written independently as the caller passed it.
                        scCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = decfldProductTareWeight
                    End If
                    If Not intfldProductTypeID.HasValue Then
                        ' The NULL branch still names Int as the parameter type, so SqlClient
                        ' sends a typed int NULL for this column rather than an untyped one. The
                        ' NULL and value branches therefore present the same parameter type to the
                        ' server.
                        scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        ' Integer and Int are both 32-bit, so any type ID from -2147483648 to
                        ' 2147483647 passes through unchanged. An empty Nullable stores NULL,
                        ' which stays distinct from an ID of 0.
                        scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                    End If
                    ' A nullable flag has three stored states: True writes 1, False writes 0, and
                    ' Nothing writes NULL.
                    If Not blnfldProductTax.HasValue Then
                        scCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        ' For example, True is stored as 1, False as 0 and an empty Nullable as
                        ' NULL. Code that reads this column back must handle all three cases and
                        ' cannot treat the column as a plain Boolean. WeightBase and the other
                        ' nullable flags below follow the same pattern.
                        scCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = blnfldProductTax
                    End If
                    If Not blnfldProductWeightBase.HasValue Then
                        scCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = blnfldProductWeightBase
                    End If
                    If Not shtfldSpecieCode.HasValue Then
                        scCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        ' The specie code is sent as SmallInt, so any Short from the caller fits.
                        ' An empty Nullable stores NULL rather than 0, so a product whose code was
                        ' cleared reads back differently from one whose code is 0.
                        scCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = shtfldSpecieCode
                    End If
                    If strfldProductPackage Is Nothing Then
                        scCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        ' A package name is written exactly as passed. Because an empty string and
                        ' Nothing reach the table differently, any query that looks for products
                        ' without a package has to test for both NULL and empty text.
                        scCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = strfldProductPackage
                    End If
                    If strfldProductGrade Is Nothing Then
                        ' The grade text here is a separate column from the numeric
                        ' @fldProductMSAGrade and the grade IDs bound above. This method writes
                        ' each one as passed and does not derive any of them from another, so the
                        ' three can disagree if the caller passes unrelated values.
                        scCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = strfldProductGrade
                    End If
                    If strfldProductAccountingCode Is Nothing Then
                        scCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        ' The accounting code is stored as free text with no format check in this
                        ' method. A code such as 4000-01 is written character for character, and
                        ' separators or spacing the caller includes are kept as they are.
                        scCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = strfldProductAccountingCode
                    End If
                    ' Stock levels are sent as Money as well, so a fractional level such as 2.5 is
                    ' kept, but only to four decimal places.
                    If Not decfldProductMinLevel.HasValue Then
                        scCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' This minimum is not compared with @fldProductMaxLevel or
                        ' @fldProductLevel. A minimum of 10 with a maximum of 4 is written exactly
                        ' as given, as 10.0000 and 4.0000.
                        scCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = decfldProductMinLevel
                    End If
                    If Not decfldProductValue.HasValue Then
                        scCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' The product value is sent with the same Money type as the prices.
                        ' Nothing here derives it from the price, level or weight, so it is stored
                        ' exactly as the caller computed it, and changing those other fields in
                        ' the same call does not recalculate it.
                        scCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = decfldProductValue
                    End If
                    If Not decfldProductLevel.HasValue Then
                        ' The current level is written as passed, so this update can overwrite a
                        ' level that another process changed after the caller read it. The WHERE
                        ' clause tests only the product code and never the old level, so the last
                        ' writer's level is the one that remains.
                        scCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = decfldProductLevel
                    End If
                    If Not intfldProductPieces.HasValue Then
                        scCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = DBNull.Value
                    Else
                        ' Pieces is an Int count, unlike the Money levels around it, so it cannot
                        ' carry a fraction. A piece count of 2.5 cannot reach this column through
                        ' this method, because the caller must already hold it as an Integer.
                        scCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = intfldProductPieces
                    End If
                    If Not decfldProductMinLevel2.HasValue Then
                        scCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' The second minimum and the second maximum further down are bound the
                        ' same way as the first pair and are written independently of it. Nothing
                        ' here keeps the two pairs consistent with each other.
                        scCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = decfldProductMinLevel2
                    End If
                    If Not decfldProductMaxLevel.HasValue Then
                        ' A maximum level of 100 is stored as 100.0000. The minimum bound above is
                        ' not compared with it, and an empty Nullable clears just this column.
                        scCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = decfldProductMaxLevel
                    End If
                    If strfldProductLevelDays Is Nothing Then
                        scCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        ' The level-days value is passed as text and not parsed, so whatever list
                        ' or format the caller uses is stored character for character. The same
                        ' applies to the second level-days value bound next.
                        scCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = strfldProductLevelDays
                    End If
                    If strfldProductLevelDays2 Is Nothing Then
                        scCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = strfldProductLevelDays2
                    End If
                    ' A .NET Date can hold values far earlier than the SQL datetime type accepts.
                    ' Passing an uninitialised Date such as Date.MinValue, instead of Nothing,
                    ' makes the statement fail. Stored times are also rounded to steps of roughly
                    ' a third of a hundredth of a second, so a read-back value may not equal the
                    ' one sent.
                    If Not dtfldProductLastPrint.HasValue Then
                        scCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        ' As an example of the rounding, a time whose fraction ends in .001
                        ' seconds is stored ending in .000, a fraction ending in .005 becomes
                        ' .007, and one ending in .998 becomes .997. Code that compares a
                        ' read-back time with the one it sent should allow for this difference
                        ' rather than test for exact equality.
                        scCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = dtfldProductLastPrint
                    End If
                    If Not blnfldProductTriger.HasValue Then
                        scCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = blnfldProductTriger
                    End If
                    If Not dtfldProductLastWarning.HasValue Then
                        scCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        ' The last-warning time goes through the same datetime conversion as the
                        ' last-print time, so the range limit and the rounding shown above apply
                        ' here too. An empty Nullable stores NULL.
                        scCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = dtfldProductLastWarning
                    End If
                    If Not decfldProductMaxLevel2.HasValue Then
                        scCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' The second maximum is written without reference to @fldProductMinLevel2.
                        ' For example, a second minimum of 20 and a second maximum of 10 are
                        ' stored as 20.0000 and 10.0000 without complaint.
                        scCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = decfldProductMaxLevel2
                    End If
                    If Not decfldProductLevelWeight.HasValue Then
                        scCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' The level weight is a Money value independent of the piece-based levels.
                        ' A level of 12 with a level weight of 30.5 is stored as 12.0000 and
                        ' 30.5000, and nothing here computes one from the other.
                        scCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = decfldProductLevelWeight
                    End If
                    If Not blnfldProductCounter.HasValue Then
                        scCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = blnfldProductCounter
                    End If
                    If Not intfldProductShelfSize.HasValue Then
                        scCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = DBNull.Value
                    Else
                        ' Shelf size and the picked count below are 32-bit Int values, so a
                        ' negative number such as -1 is accepted and written. This method applies
                        ' no lower bound to either one.
                        scCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = intfldProductShelfSize
                    End If
                    If Not intfldProductPicked.HasValue Then
                        scCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = DBNull.Value
                    Else
                        ' Like the level, the picked count is overwritten with the caller's value.
                        ' If another process changes it between the caller's read and this update,
                        ' that change is lost, because the WHERE clause tests only the product
                        ' code.
                        scCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = intfldProductPicked
                    End If
                    ' Unlike the grade IDs, the location and category IDs are nullable, so Nothing
                    ' clears the link to NULL.
                    If Not lngfldProductLocationID.HasValue Then
                        scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        ' A location ID of 0 writes 0, which is a different stored value from
                        ' NULL. Only an empty Nullable removes the link.
                        scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
                    End If
                    If strfldProductCustCode Is Nothing Then
                        scCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = strfldProductCustCode
                    End If
                    If Not blnfldProductNonInventory.HasValue Then
                        scCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        ' NonInventory is stored as given. The method does not change any level or
                        ' stock column based on it, so setting it to True leaves the level values
                        ' written above exactly as passed.
                        scCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = blnfldProductNonInventory
                    End If
                    If Not decfldProductPackets.HasValue Then
                        scCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' Packets, packed and packed weight all use Money, so even a whole count
                        ' such as 3 is sent as 3.0000. A caller that reads these columns back
                        ' through SqlClient gets a Decimal, not an Integer.
                        scCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = decfldProductPackets
                    End If
                    If Not decfldProductPacked.HasValue Then
                        scCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = decfldProductPacked
                    End If
                    If Not decfldProductPackedWeight.HasValue Then
                        scCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = decfldProductPackedWeight
                    End If
                    If strfldProductNutritionAllergens Is Nothing Then
                        scCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        ' Allergen text is written as one string exactly as passed. Nothing here
                        ' splits, joins or trims it, so a list such as milk, egg is stored with
                        ' that separator and spacing. The ingredients text bound next is handled
                        ' the same way.
                        scCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = strfldProductNutritionAllergens
                    End If
                    If strfldProductNutritionIngredients Is Nothing Then
                        scCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = strfldProductNutritionIngredients
                    End If
                    If Not decfldProductNutritionPotassium.HasValue Then
                        scCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' The nutrition numbers from potassium to serves are all bound as Money,
                        ' so 0.1234 keeps every place while 0.12345 keeps only four. Each one is
                        ' independent. Fat and total fat, for instance, are two separate columns,
                        ' and nothing here checks that one does not exceed the other.
                        scCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = decfldProductNutritionPotassium
                    End If
                    If Not decfldProductNutritionSodium.HasValue Then
                        scCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = decfldProductNutritionSodium
                    End If
                    If Not decfldProductNutritionSugars.HasValue Then
                        scCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = decfldProductNutritionSugars
                    End If
                    If Not decfldProductNutritionCarbTotal.HasValue Then
                        scCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = decfldProductNutritionCarbTotal
                    End If
                    If Not decfldProductNutritionFat.HasValue Then
                        scCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = decfldProductNutritionFat
                    End If
                    If Not decfldProductNutritionFatTotal.HasValue Then
                        scCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = decfldProductNutritionFatTotal
                    End If
                    If Not decfldProductNutritionProtein.HasValue Then
                        scCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = decfldProductNutritionProtein
                    End If
                    If Not decfldProductNutritionEnergy.HasValue Then
                        scCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' Energy is stored as the number given, with no unit conversion here. A
                        ' value of 1500 is written as 1500.0000 whatever unit the caller had in
                        ' mind.
                        scCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = decfldProductNutritionEnergy
                    End If
                    If Not decfldProductNutritionSize.HasValue Then
                        scCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = decfldProductNutritionSize
                    End If
                    If Not decfldProductNutritionServes.HasValue Then
                        scCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' Size and serves are independent Money values. This method does not
                        ' multiply or divide them, so any figure derived from both must be
                        ' computed by the caller or by whatever reads the row.
                        scCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = decfldProductNutritionServes
                    End If
                    If Not lngfldProductCategoryID.HasValue Then
                        scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        ' Like the location ID, a category ID of 0 is stored as 0, and only an
                        ' empty Nullable stores NULL. BigInt matches Long exactly, so no category
                        ' ID can overflow the parameter.
                        scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                    End If
                    If strfldProductCustom1 Is Nothing Then
                        scCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        ' Custom1 to Custom3 here, Custom4 and Custom5 further down, and the two
                        ' CustomText fields next are seven separate columns. Nothing in this
                        ' method copies, combines or cross-checks them, so each one holds only
                        ' what the caller passed for it.
                        scCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = strfldProductCustom1
                    End If
                    If strfldProductCustom2 Is Nothing Then
                        scCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = strfldProductCustom2
                    End If
                    If strfldProductCustom3 Is Nothing Then
                        scCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = strfldProductCustom3
                    End If
                    If strfldProductCustomText1 Is Nothing Then
                        ' CustomText1 and CustomText2 are bound as VarChar like the numbered
                        ' custom fields. Their content is not inspected, so any text the caller
                        ' supplies is stored unchanged.
                        scCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = strfldProductCustomText1
                    End If
                    If strfldProductCustomText2 Is Nothing Then
                        scCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = strfldProductCustomText2
                    End If
                    If strfldProductRetailReadyPackage Is Nothing Then
                        scCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = strfldProductRetailReadyPackage
                    End If
                    If Not decfldPriceRetailCost.HasValue Then
                        scCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' Retail cost and the ten retail prices are all bound as Money and fall
                        ' into two groups: Price1 to Price6 here, and Price7 to Price10 after the
                        ' pieces-dependent flag. Each value is written independently. A cost of 8
                        ' with a Price1 of 5 is stored unchanged, and an empty Nullable clears
                        ' just that one price.
                        scCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = decfldPriceRetailCost
                    End If
                    If Not decfldPriceRetailPrice1.HasValue Then
                        scCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = decfldPriceRetailPrice1
                    End If
                    If Not decfldPriceRetailPrice2.HasValue Then
                        scCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = decfldPriceRetailPrice2
                    End If
                    If Not decfldPriceRetailPrice3.HasValue Then
                        scCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = decfldPriceRetailPrice3
                    End If
                    If Not decfldPriceRetailPrice4.HasValue Then
                        scCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = decfldPriceRetailPrice4
                    End If
                    If Not decfldPriceRetailPrice5.HasValue Then
                        scCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = decfldPriceRetailPrice5
                    End If
                    If Not decfldPriceRetailPrice6.HasValue Then
                        scCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = decfldPriceRetailPrice6
                    End If
                    If strfldProductRetailReadyDescription Is Nothing Then
                        scCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        ' The retail-ready description is a separate column from the main
                        ' description bound earlier. Unlike that one, it passes through the
                        ' Nothing check, so a caller can clear it to NULL.
                        scCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = strfldProductRetailReadyDescription
                    End If
                    If Not intfldProductPickedTarget.HasValue Then
                        scCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = DBNull.Value
                    Else
                        ' The picked target is an Int count, while the picked target weight below
                        ' is Money. A target of 12 pieces is written as 12, and a target weight of
                        ' 12 is written as 12.0000.
                        scCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = intfldProductPickedTarget
                    End If
                    If Not decfldProductPickedTargetWeight.HasValue Then
                        scCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' A target weight of 12.5 is stored as 12.5000. It is not derived from the
                        ' picked target count above, so the two can disagree if a caller passes
                        ' unrelated values.
                        scCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = decfldProductPickedTargetWeight
                    End If
                    If Not decfldProductRetailReadyFixWeight.HasValue Then
                        scCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' The retail-ready fixed weight is a separate column from
                        ' @fldProductFixWeight. The method never copies one into the other, so
                        ' both must be passed even when they are meant to be equal.
                        scCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = decfldProductRetailReadyFixWeight
                    End If
                    If Not blnfldProductPiecesDependent.HasValue Then
                        scCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = blnfldProductPiecesDependent
                    End If
                    If Not decfldPriceRetailPrice7.HasValue Then
                        scCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = decfldPriceRetailPrice7
                    End If
                    If Not decfldPriceRetailPrice8.HasValue Then
                        scCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = decfldPriceRetailPrice8
                    End If
                    If Not decfldPriceRetailPrice9.HasValue Then
                        scCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = decfldPriceRetailPrice9
                    End If
                    If Not decfldPriceRetailPrice10.HasValue Then
                        scCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = decfldPriceRetailPrice10
                    End If
                    If Not blnfldProductHideReplenishment.HasValue Then
                        scCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        ' HideReplenishment is a three-state flag like Tax, stored as 1, 0 or
                        ' NULL. This method only writes it and does not use it to change any other
                        ' column.
                        scCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = blnfldProductHideReplenishment
                    End If
                    If Not intfldProductWarningDays.HasValue Then
                        scCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = DBNull.Value
                    Else
                        ' Warning days is an Int, so a value such as 30 is written as 30. Zero and
                        ' negative counts are accepted as given, and an empty Nullable stores
                        ' NULL.
                        scCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = intfldProductWarningDays
                    End If
                    ' These two grade IDs follow the same rule as the six above: they are always
                    ' written and never set to NULL.
                    scCommand.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = lngfldMSAShabuShabuGradeID
                    scCommand.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = lngfldMSAYakinikuGradeID
                    If Not blnfldProductFrozen.HasValue Then
                        scCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        ' Frozen and Export are nullable flags, unlike Active, EnterPieces and
                        ' UseExpiry, so a caller can clear them to NULL.
                        scCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = blnfldProductFrozen
                    End If
                    If Not blnfldProductExport.HasValue Then
                        scCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        ' True writes 1, False writes 0 and an empty Nullable writes NULL, so code
                        ' reading Export back must handle NULL as well as the two Boolean values.
                        scCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = blnfldProductExport
                    End If

                    If strfldProductCustom4 Is Nothing Then
                        scCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = strfldProductCustom4
                    End If
                    If strfldProductCustom5 Is Nothing Then
                        scCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = strfldProductCustom5
                    End If
                    ' For a Nullable, Is Nothing is the same test as the Not HasValue checks used
                    ' elsewhere.
                    If blnProductIsSynch Is Nothing Then
                        scCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        ' IsSynch is written like the other nullable flags. Because every call
                        ' sets it, an update made for any other reason also overwrites whatever
                        ' value this column held before.
                        scCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = blnProductIsSynch
                    End If

                    ' NVarChar keeps Unicode text intact. The VarChar fields above are sent as
                    ' non-Unicode, so characters outside the server's code page may not survive
                    ' there.
                    If strProductLabel Is Nothing Then
                        scCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = strProductLabel
                    End If

                    ' No precision or scale is set, so SqlClient takes both from the value being
                    ' sent. Unlike the Money fields above, this price is not cut to four places on
                    ' the client side. The column's own scale applies when the server stores it.
                    If Not decProductPrice2.HasValue Then
                        ' The typed NULL here is Decimal, matching the value branch, so the server
                        ' sees the same parameter type whether or not a price is passed.
                        scCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        ' For example, 12.34567 is sent with all five decimal places, while the
                        ' same number passed as @fldProductPrice would lose the fifth. Whether the
                        ' fifth place survives in the table depends on the column's declared
                        ' scale.
                        scCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = decProductPrice2
                    End If

                    ' The colour text is sent exactly as given, and no format check is made on it
                    ' here.
                    If strProductPosForeColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        ' The fore and back colours are separate columns with the same Char
                        ' binding. Nothing here checks that they differ, so a caller may store the
                        ' same colour for both.
                        scCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = strProductPosForeColor
                    End If

                    If strProductPosBackColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = strProductPosBackColor
                    End If

                    ' Integer? is shorthand for Nullable(Of Integer), so the same HasValue test
                    ' applies.
                    If Not intProductPosSortOrder.HasValue Then
                        scCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        ' Sort order values are not checked for uniqueness or range here. Two
                        ' products can be written with the same position, for example both 3, and
                        ' a negative order such as -1 is stored as given.
                        scCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = intProductPosSortOrder
                    End If

                    ' This is bound as a Decimal with no precision or scale, the same as
                    ' @ProductPrice2, so it is not limited to Money's four places.
                    If Not decProductMinPrice.HasValue Then
                        scCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        ' Nothing here compares the minimum price with @fldProductPrice or
                        ' @ProductPrice2, so a minimum of 10 with a price of 8 is written
                        ' unchanged.
                        scCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = decProductMinPrice
                    End If


                    ' Execute statement.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' This clause must stay before the general Exception clause, because VB takes the
                ' first Catch that matches. Thread aborts are logged and rethrown with a bare
                ' Throw, which keeps the original exception and stack trace instead of wrapping
                ' them.
                Trace.Exception(ex)
                ' The general Exception clause below does not see this rethrow. An exception
                ' raised inside one Catch clause is never handled by the other Catch clauses of
                ' the same Try, so a thread abort leaves the method as the original
                ' ThreadAbortException, without the ApplicationException wrapper that other
                ' failures get.
                Throw
            Catch ex As Exception
                ' This clause handles every other failure the same way: a timeout, a server error
                ' such as truncation or a constraint violation, or a missing parameter. Each one
                ' is logged and then wrapped with the method and table name.
                Trace.Exception(ex)
                ' The original exception is kept as InnerException. A caller that needs
                ' SqlException details, such as the error number, must look there, because a Catch
                ' for SqlException around this call will not match.
                Throw New ApplicationException("clsDbProduct.Update: Error updating record in table ""Product"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

#End Region

End Class
