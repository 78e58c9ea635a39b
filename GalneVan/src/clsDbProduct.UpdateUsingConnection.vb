Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbProduct
#Region "BUSINESS COMMANDS - UPDATE"
    ''' <summary>
    ''' Overwrites every listed column of the one Product row whose code matches; there is no
    ''' partial update. Any string argument left as Nothing, or any Nullable without a value, clears
    ''' its column to NULL. Callers must pass the full current record, including values they did not
    ''' edit, or those columns are blanked.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, _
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
            ByVal dtfldProductLastPrint As Nullable(Of DateTime), _
            ByVal blnfldProductTriger As Nullable(Of Boolean), _
            ByVal dtfldProductLastWarning As Nullable(Of DateTime), _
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
        ' The trace object is disposed on every exit from this method, including both rethrows
        ' below.
        Using objTrace As New modPerformance.TraceObject()
            ' The Try sits inside the Using so that objTrace is still in scope in both Catch
            ' blocks and can record a failure before the trace object is disposed. Everything from
            ' building the SQL text to executing it runs inside the Try, so an error while
            ' creating the command or adding a parameter is handled the same way as a failure
            ' reported by the server.
            Try
                ' SqlClient binds parameters by name, not by position, so the order of the Add
                ' calls below need not follow this SET list. Every @name here needs a matching
                ' Add, or SQL Server rejects the command for using an undeclared variable. The
                ' last seven columns have no fld prefix, and their parameter names follow the
                ' column names as they stand.
                Dim strSQL As String = "UPDATE [Product] " & _
                    "SET [fldProductEANBarcode] = @fldProductEANBarcode, " & _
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
                ' The command is disposed when this block ends; the connection it uses is not.
                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Allow up to 60 seconds instead of the SqlClient default of 30. Past that the
                    ' command ends with a timeout SqlException, which the general Catch wraps.
                    scCommand.CommandTimeout = 60
                    ' The product code is only the WHERE key and is never itself changed. It has
                    ' no Nothing check. A parameter whose Value is Nothing counts as not supplied,
                    ' so SQL Server rejects the command instead of matching NULL, and callers must
                    ' always pass a code.
                    scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    ' The barcode is a non-nullable Long sent as BigInt, so it is always written
                    ' and can never be cleared to NULL; zero is stored as zero. Because it is
                    ' stored as a number it keeps no leading zeros: 0012345678905 is stored as
                    ' 12345678905.
                    scCommand.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = lngfldProductEANBarcode
                    ' The general statement and description are set directly, with no DBNull
                    ' substitution. Passing Nothing for either makes the command fail rather than
                    ' clearing the column.
                    scCommand.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = strfldProductGeneralStatement
                    ' No Size is set on any VarChar parameter, so SqlClient sizes each one from
                    ' the length of the string it carries. The column width is therefore enforced
                    ' only by the server. Under SQL Server's default settings, a description
                    ' longer than its column makes the UPDATE fail with a truncation error instead
                    ' of being cut short, and the general Catch wraps that error.
                    scCommand.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = strfldProductDescription
                    ' Money-typed parameters keep four decimal places, so finer fractions are
                    ' rounded on the way in. For example, a weight of 1.23456 is written as
                    ' 1.2346. The same applies to every Money parameter below, including stock
                    ' levels, packed counts, nutrition values, cost and retail prices. A value
                    ' outside the Money range makes the call throw, and the general Catch wraps
                    ' that error.
                    If Not decfldProductFixWeight.HasValue Then
                        ' DBNull.Value is what asks SQL Server for NULL. Assigning Nothing would
                        ' leave the parameter without a value, and the server would reject the
                        ' whole command for a missing parameter. That is why every optional column
                        ' below uses this same two-branch pattern instead of assigning the
                        ' argument directly.
                        scCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' HasValue is True on this branch, so assigning the Nullable to the
                        ' Object-typed Value boxes the plain Decimal inside it, and SqlClient sees
                        ' an ordinary Decimal. Both branches register the same name and SqlDbType
                        ' and differ only in the value. A change to the type must be made in both
                        ' branches, or the column is sent differently depending on whether it has
                        ' a value.
                        scCommand.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = decfldProductFixWeight
                    End If
                    ' Minimum and maximum weight are written independently and nothing here
                    ' compares them. A minimum of 5 with a maximum of 2 is stored exactly as
                    ' given, and clearing one leaves the other as passed.
                    If Not decfldProductMinWeight.HasValue Then
                        ' Whether NULL is accepted depends on the column's own definition. For a
                        ' column declared NOT NULL, a missing value here makes the server reject
                        ' the UPDATE. A single UPDATE statement is atomic, so on any such
                        ' rejection no column of the row is changed, not even those whose values
                        ' were valid.
                        scCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        ' The Money range runs from -922,337,203,685,477.5808 to
                        ' 922,337,203,685,477.5807. For example, Decimal.MaxValue lies outside it
                        ' and makes the call throw, while any value inside it is only rounded to
                        ' four places.
                        scCommand.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = decfldProductMinWeight
                    End If
                    If Not decfldProductMaxWeight.HasValue Then
                        ' A cleared maximum is stored as NULL, not zero. Code reading the row back
                        ' must therefore tell a missing maximum apart from a maximum of 0, and a
                        ' SQL comparison against NULL is neither true nor false.
                        scCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = decfldProductMaxWeight
                    End If
                    ' SmallInt covers the full Short range of -32768 to 32767, so the grade cannot
                    ' overflow on the way in. The specie code below is sent the same way.
                    If Not shtfldProductMSAGrade.HasValue Then
                        scCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        ' The Short is sent unchanged. No range of valid grades is applied, so a
                        ' negative grade such as -1 is written as given.
                        scCommand.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = shtfldProductMSAGrade
                    End If
                    ' For string columns only Nothing becomes NULL. A zero-length string is
                    ' written as it is, so the column then holds an empty string rather than NULL.
                    ' Every optional string below follows this rule.
                    If strfldProductHungStyle Is Nothing Then
                        ' Example: passing Nothing stores NULL here, while String.Empty takes the
                        ' Else branch and stores a zero-length value. A query testing IS NULL
                        ' finds only the first of the two.
                        scCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = strfldProductHungStyle
                    End If
                    ' The six MSA grade IDs here are plain Longs. They are always written as
                    ' numbers and can never be cleared to NULL through this method; a zero is
                    ' stored as zero.
                    scCommand.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = lngfldMSAGrillGradeID
                    ' The grade IDs are written as passed and are not looked up anywhere in this
                    ' method. If the database ties these columns to another table, an ID with no
                    ' matching row, including 0, makes the server reject the update, and the
                    ' general Catch wraps that error.
                    scCommand.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = lngfldMSACornGradeID
                    scCommand.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = lngfldMSARoastGradeID
                    scCommand.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = lngfldMSAStirFryGradeID
                    scCommand.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = lngfldMSASlowCookGradeID
                    scCommand.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = lngfldMSAThinSliceGradeID
                    ' Active, EnterPieces and UseExpiry are plain Booleans and always store 0 or
                    ' 1. The other flags in this method are Nullable and store NULL when they have
                    ' no value.
                    scCommand.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = blnfldProductActive
                    ' A Boolean sent as Bit stores True as 1 and False as 0. These three flags
                    ' have no Nullable wrapper, so a caller has no way to express an unknown value
                    ' for them, and the stored value is always one of the two.
                    scCommand.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = blnfldProductEnterPieces
                    ' The product price is a column separate from the retail cost, the ten retail
                    ' price levels, ProductPrice2 and ProductMinPrice. Each is written from its
                    ' own argument, and none is derived from another here.
                    If Not decfldProductPrice.HasValue Then
                        scCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = decfldProductPrice
                    End If
                    ' Use-expiry is not tied to the last-warning time or the warning days further
                    ' down. Turning it off does not clear them; they are stored exactly as passed.
                    scCommand.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = blnfldProductUseExpiry
                    ' Tare weight is written as given. Nothing here subtracts it from, or compares
                    ' it with, the fixed, minimum or maximum weights.
                    If Not decfldProductTareWeight.HasValue Then
                        scCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = decfldProductTareWeight
                    End If
                    ' Int matches the range of a VB Integer, -2147483648 to 2147483647. Type IDs,
                    ' piece counts, shelf sizes, sort order and the other Integer arguments below
                    ' therefore cannot overflow on the way in.
                    If Not intfldProductTypeID.HasValue Then
                        scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                    End If
                    ' Nullable flags have three stored states: True gives 1, False gives 0, and no
                    ' value gives NULL. Code reading the column back must treat NULL on its own,
                    ' because a SQL test such as fldProductTax = 0 does not match a NULL row.
                    If Not blnfldProductTax.HasValue Then
                        scCommand.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = DBNull.Value
                    Else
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
                        scCommand.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = shtfldSpecieCode
                    End If
                    If strfldProductPackage Is Nothing Then
                        scCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = strfldProductPackage
                    End If
                    If strfldProductGrade Is Nothing Then
                        scCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = strfldProductGrade
                    End If
                    ' No trimming is applied to any string parameter. For example, the leading
                    ' space in " A1" is stored along with the code, and a later exact match on
                    ' "A1" does not find it.
                    If strfldProductAccountingCode Is Nothing Then
                        scCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = strfldProductAccountingCode
                    End If
                    ' Min and max stock levels, and their second pair, MinLevel2 and MaxLevel2,
                    ' are each written from their own argument. As with the weights, no ordering
                    ' between a minimum and its maximum is checked.
                    If Not decfldProductMinLevel.HasValue Then
                        scCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = decfldProductMinLevel
                    End If
                    If Not decfldProductValue.HasValue Then
                        scCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = decfldProductValue
                    End If
                    ' The WHERE clause tests only the product code, so the last call to run wins.
                    ' A caller holding an older copy of the record writes that older stock level
                    ' back over a newer one, because nothing compares the stored values before
                    ' overwriting them.
                    If Not decfldProductLevel.HasValue Then
                        scCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = decfldProductLevel
                    End If
                    If Not intfldProductPieces.HasValue Then
                        scCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = intfldProductPieces
                    End If
                    If Not decfldProductMinLevel2.HasValue Then
                        scCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = decfldProductMinLevel2
                    End If
                    If Not decfldProductMaxLevel.HasValue Then
                        scCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = decfldProductMaxLevel
                    End If
                    ' Both level-days values are plain text. No format is checked, so whatever
                    ' string the caller builds is stored as it stands.
                    If strfldProductLevelDays Is Nothing Then
                        scCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = strfldProductLevelDays
                    End If
                    If strfldProductLevelDays2 Is Nothing Then
                        scCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = strfldProductLevelDays2
                    End If
                    ' SQL DateTime cannot hold DateTime.MinValue. An unset print or warning time
                    ' must be passed as Nothing, not as a default DateTime, or the call throws.
                    ' Stored times are rounded to the DateTime type's resolution of about 3
                    ' milliseconds.
                    If Not dtfldProductLastPrint.HasValue Then
                        scCommand.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = DBNull.Value
                    Else
                        ' An example of the DateTime rounding: a time ending in .995 seconds is
                        ' stored as .997, one ending in .994 as .993, and one ending in .999 rolls
                        ' up to the next whole second. A value read back may therefore differ from
                        ' the one written by about 2 milliseconds, so exact equality tests on it
                        ' can fail.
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
                        ' SQL DateTime keeps no time zone or DateTimeKind. A UTC value and a local
                        ' value with the same clock reading are stored identically, so the caller
                        ' must pass times in one agreed form.
                        scCommand.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = dtfldProductLastWarning
                    End If
                    If Not decfldProductMaxLevel2.HasValue Then
                        scCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = decfldProductMaxLevel2
                    End If
                    If Not decfldProductLevelWeight.HasValue Then
                        scCommand.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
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
                        scCommand.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = intfldProductShelfSize
                    End If
                    ' The picked count here and the picked target further down are separate
                    ' columns. Nothing in this method compares them or derives one from the other.
                    If Not intfldProductPicked.HasValue Then
                        scCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = intfldProductPicked
                    End If
                    ' The location and category IDs below are Nullable Longs sent as BigInt.
                    ' Passing no value writes NULL for that column.
                    If Not lngfldProductLocationID.HasValue Then
                        scCommand.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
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
                        scCommand.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = blnfldProductNonInventory
                    End If
                    ' Packets and packed counts go through Money, so a fractional count such as
                    ' 2.5 is kept rather than rejected. Only digits beyond the fourth decimal
                    ' place are rounded away.
                    If Not decfldProductPackets.HasValue Then
                        scCommand.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = DBNull.Value
                    Else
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
                    ' No length limit is applied to the allergen and ingredient text on the way
                    ' in, so long lists are sent in full. The column's own width decides whether
                    ' the update succeeds.
                    If strfldProductNutritionAllergens Is Nothing Then
                        scCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = strfldProductNutritionAllergens
                    End If
                    If strfldProductNutritionIngredients Is Nothing Then
                        scCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = strfldProductNutritionIngredients
                    End If
                    ' Each nutrition value is stored as the caller supplies it. Nothing here
                    ' derives energy from fat, protein or carbohydrate, or relates sugars to total
                    ' carbohydrate, or fat to total fat.
                    If Not decfldProductNutritionPotassium.HasValue Then
                        scCommand.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = DBNull.Value
                    Else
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
                        scCommand.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = decfldProductNutritionEnergy
                    End If
                    ' Serving size and number of servings are both Money, so a fractional number
                    ' of servings such as 2.5 is stored as 2.5.
                    If Not decfldProductNutritionSize.HasValue Then
                        scCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = decfldProductNutritionSize
                    End If
                    If Not decfldProductNutritionServes.HasValue Then
                        scCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = decfldProductNutritionServes
                    End If
                    If Not lngfldProductCategoryID.HasValue Then
                        scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                    End If
                    ' Custom fields 1 to 3 here, 4 and 5 further down, and the two custom text
                    ' fields are independent columns. Passing Nothing clears only its own column
                    ' and leaves the others as passed.
                    If strfldProductCustom1 Is Nothing Then
                        scCommand.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = DBNull.Value
                    Else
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
                    ' Retail cost is written independently of the retail price levels. No margin
                    ' between cost and price, and no minimum-price rule, is applied here.
                    If Not decfldPriceRetailCost.HasValue Then
                        scCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = decfldPriceRetailCost
                    End If
                    ' Retail price levels 1 to 6 here, and 7 to 10 further down, are separate
                    ' columns. Each one without a value is cleared to NULL on its own, whatever
                    ' the others hold.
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
                        scCommand.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = strfldProductRetailReadyDescription
                    End If
                    If Not intfldProductPickedTarget.HasValue Then
                        scCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = intfldProductPickedTarget
                    End If
                    If Not decfldProductPickedTargetWeight.HasValue Then
                        scCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = decfldProductPickedTargetWeight
                    End If
                    ' The retail-ready fixed weight is a column separate from fldProductFixWeight
                    ' near the top. Setting one here does not change the other.
                    If Not decfldProductRetailReadyFixWeight.HasValue Then
                        scCommand.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = DBNull.Value
                    Else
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
                    ' SQL Server matches parameter names whole. @fldPriceRetailPrice1 and
                    ' @fldPriceRetailPrice10 are therefore two distinct parameters, even though
                    ' one name begins with the other.
                    If Not decfldPriceRetailPrice10.HasValue Then
                        scCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = decfldPriceRetailPrice10
                    End If
                    If Not blnfldProductHideReplenishment.HasValue Then
                        scCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = blnfldProductHideReplenishment
                    End If
                    ' Warning days is an Integer count. A value of 0 is stored as 0, which stays
                    ' distinct from the NULL written when no value is passed.
                    If Not intfldProductWarningDays.HasValue Then
                        scCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = intfldProductWarningDays
                    End If
                    ' These two grade IDs are plain Longs like the six above. They are always
                    ' written, and a zero is stored as zero, never as NULL.
                    scCommand.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = lngfldMSAShabuShabuGradeID
                    ' A zero grade ID is sent as the number 0 here, exactly like the other six
                    ' grade IDs, so readers of the row cannot rely on NULL to mark a missing grade
                    ' in any of these eight columns.
                    scCommand.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = lngfldMSAYakinikuGradeID
                    If Not blnfldProductFrozen.HasValue Then
                        scCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = blnfldProductFrozen
                    End If
                    ' The frozen and export flags are separate columns. Setting one has no effect
                    ' on the other, and each is cleared to NULL on its own when passed without a
                    ' value.
                    If Not blnfldProductExport.HasValue Then
                        scCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = blnfldProductExport
                    End If
                    If strfldProductCustom4 Is Nothing Then
                        scCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = strfldProductCustom4
                    End If
                    ' Custom field 5 follows the same rule as the other custom fields: Nothing
                    ' clears it, and an empty string stores an empty value.
                    If strfldProductCustom5 Is Nothing Then
                        scCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = strfldProductCustom5
                    End If
                    ' The synch flag is overwritten like every other column. Passing Nothing
                    ' clears it to NULL rather than leaving the stored value in place.
                    If Not blnProductIsSynch.HasValue Then
                        scCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = blnProductIsSynch
                    End If
                    ' ProductLabel is the only text sent as NVarChar, so it carries Unicode. The
                    ' VarChar parameters send non-Unicode text, and characters outside the
                    ' database code page may not survive the round trip.
                    If strProductLabel Is Nothing Then
                        scCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = strProductLabel
                    End If
                    ' Decimal parameters are added without precision or scale, so SqlClient takes
                    ' both from the value sent. The column's own definition decides how the value
                    ' is finally stored. ProductMinPrice below is sent the same way.
                    If Not decProductPrice2.HasValue Then
                        ' An example of the inference: 12.5 is sent with scale 1 and 12.50 with
                        ' scale 2, because a .NET Decimal keeps trailing zeros. Unlike Money,
                        ' nothing rounds to four places before sending. If the column has scale 2,
                        ' the server rounds 3.14159 to 3.14 when storing it.
                        scCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = decProductPrice2
                    End If
                    ' Char is fixed-length non-Unicode text, and no size is set here, so the
                    ' length sent follows the string passed in. The back colour below is sent the
                    ' same way.
                    If strProductPosForeColor Is Nothing Then
                        ' An example: if the column is char(7) and a five-character string is
                        ' passed, the server pads the stored value with two trailing spaces. Code
                        ' reading it back may need to trim before comparing.
                        scCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = strProductPosForeColor
                    End If
                    If strProductPosBackColor Is Nothing Then
                        scCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = strProductPosBackColor
                    End If
                    ' Sort order is stored as given. Negative values and values shared with other
                    ' products are accepted, since nothing here checks the order against other
                    ' rows.
                    If Not intProductPosSortOrder.HasValue Then
                        scCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scCommand.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = intProductPosSortOrder
                    End If
                    ' The minimum price is not compared here with fldProductPrice, ProductPrice2
                    ' or any retail price level, so a minimum above the selling price is stored as
                    ' passed.
                    If Not decProductMinPrice.HasValue Then
                        scCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = DBNull.Value
                    Else
                        ' This is the last parameter added before execution. A new column added to
                        ' the SET list needs its own Add somewhere above this point; since names
                        ' bind by name, where it goes in the sequence does not matter.
                        scCommand.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = decProductMinPrice
                    End If
                    ' ExecuteNonQuery needs scConnection to be open already, because this method
                    ' never opens or closes it; the connection belongs to the caller. No
                    ' Transaction is assigned to the command, so the call also fails if the caller
                    ' has a local transaction pending on that connection. The returned row count
                    ' is ignored. A product code that matches no row therefore changes nothing and
                    ' raises no error.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch tae As Threading.ThreadAbortException
                ' This Catch must stay ahead of the general one. ThreadAbortException derives from
                ' Exception, and the first matching Catch wins. The abort is logged and rethrown
                ' unwrapped, so callers see the abort itself and not an ApplicationException.
                objTrace.Exception(tae)
                ' A bare Throw rethrows the same exception object with its original stack trace,
                ' while writing Throw tae would restart the trace at this line. The runtime also
                ' raises a ThreadAbortException again at the end of any Catch that handles it,
                ' unless the abort is reset, so the bare Throw only makes that path explicit.
                Throw
            Catch ex As Exception
                ' Record the exception on the trace object before wrapping, so the original
                ' exception type and stack are logged even if the caller only inspects the
                ' wrapper.
                objTrace.Exception(ex)
                ' Every other failure reaches the caller as an ApplicationException whose message
                ' names the method and table, with the original exception kept as InnerException.
                ' That includes timeouts, constraint errors, a closed connection and out-of-range
                ' values. For a timeout the message reads: clsDbProduct.Update: Error updating
                ' record in table "Product": followed by the SqlClient text. The doubled quotes in
                ' the literal produce single quote marks around Product.
                Throw New ApplicationException("clsDbProduct.Update: Error updating record in table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region
End Class
