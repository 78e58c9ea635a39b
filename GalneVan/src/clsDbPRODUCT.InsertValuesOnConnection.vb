' Inserts one row into the PRODUCT table over a connection the caller supplies, binding every
' column value as a typed SQL parameter rather than splicing it into the SQL text. The single
' shared Insert method builds a fixed INSERT statement and adds one parameter per column. Empty
' Nullable arguments and Nothing strings become DBNull, and the command runs once. The connection
' is neither opened nor closed here, so the caller owns its lifetime and any transaction around
' it. Every failure is handed to a performance trace object and rethrown. Apart from a thread
' abort, each failure is wrapped in an ApplicationException that names the method and the table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT

#Region "Methods"

#Region "Insert"

    ''' <summary>
    ''' Arguments follow the column order of the INSERT statement below. Arguments typed as plain
    ''' Long or Boolean are always written as values, so 0 or False is stored instead of NULL; these
    ''' are the barcode, the eight grade IDs, EnterPieces and UseExpiry. For Nullable and String
    ''' arguments, each call decides whether the column gets NULL. Callers passing arguments by
    ''' position must keep this exact order: swapping two arguments of the same type still compiles,
    ''' but stores each value in the other's column.
    ''' </summary>
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal strfldProductCode As String, ByVal lngfldProductEANBarcode As Long, ByVal strfldProductGeneralStatement As String, ByVal strfldProductDescription As String, ByVal decfldProductFixWeight As Nullable(Of Decimal), ByVal decfldProductMinWeight As Nullable(Of Decimal), ByVal decfldProductMaxWeight As Nullable(Of Decimal), ByVal shtfldProductMSAGrade As Nullable(Of Short), ByVal strfldProductHungStyle As String, ByVal lngfldMSAGrillGradeID As Long, ByVal lngfldMSACornGradeID As Long, ByVal lngfldMSARoastGradeID As Long, ByVal lngfldMSAStirFryGradeID As Long, ByVal lngfldMSASlowCookGradeID As Long, ByVal lngfldMSAThinSliceGradeID As Long, ByVal blnfldProductActive As Nullable(Of Boolean), ByVal blnfldProductEnterPieces As Boolean, ByVal decfldProductPrice As Nullable(Of Decimal), ByVal blnfldProductUseExpiry As Boolean, ByVal decfldProductTareWeight As Nullable(Of Decimal), ByVal intfldProductTypeID As Nullable(Of Integer), ByVal blnfldProductTax As Nullable(Of Boolean), ByVal blnfldProductWeightBase As Nullable(Of Boolean), ByVal shtfldSpecieCode As Nullable(Of Short), ByVal strfldProductPackage As String, ByVal strfldProductGrade As String, ByVal strfldProductAccountingCode As String, ByVal decfldProductMinLevel As Nullable(Of Decimal), ByVal decfldProductValue As Nullable(Of Decimal), ByVal decfldProductLevel As Nullable(Of Decimal), ByVal intfldProductPieces As Nullable(Of Integer), ByVal decfldProductLevelWeight As Nullable(Of Decimal), ByVal decfldProductMaxLevel2 As Nullable(Of Decimal), ByVal dtfldProductLastWarning As Nullable(Of Date), ByVal blnfldProductTriger As Nullable(Of Boolean), ByVal blnfldProductNonInventory As Nullable(Of Boolean), ByVal dtfldProductLastPrint As Nullable(Of Date), ByVal strfldProductLevelDays2 As String, ByVal strfldProductLevelDays As String, ByVal decfldProductMaxLevel As Nullable(Of Decimal), ByVal decfldProductMinLevel2 As Nullable(Of Decimal), ByVal blnfldProductCounter As Nullable(Of Boolean), ByVal intfldProductShelfSize As Nullable(Of Integer), ByVal intfldProductPicked As Nullable(Of Integer), ByVal lngfldProductLocationID As Nullable(Of Long), ByVal strfldProductCustCode As String, ByVal decfldProductPackets As Nullable(Of Decimal), ByVal decfldProductPacked As Nullable(Of Decimal), ByVal strfldProductNutritionAllergens As String, ByVal strfldProductNutritionIngredients As String, ByVal decfldProductNutritionPotassium As Nullable(Of Decimal), ByVal decfldProductNutritionSodium As Nullable(Of Decimal), ByVal decfldProductNutritionSugars As Nullable(Of Decimal), ByVal decfldProductNutritionCarbTotal As Nullable(Of Decimal), ByVal decfldProductNutritionFat As Nullable(Of Decimal), ByVal decfldProductNutritionProtein As Nullable(Of Decimal), ByVal decfldProductNutritionEnergy As Nullable(Of Decimal), ByVal decfldProductNutritionSize As Nullable(Of Decimal), ByVal decfldProductNutritionServes As Nullable(Of Decimal), ByVal lngfldProductCategoryID As Nullable(Of Long), ByVal decfldProductNutritionFatTotal As Nullable(Of Decimal), ByVal strfldProductCustom3 As String, ByVal strfldProductCustom2 As String, ByVal strfldProductCustom1 As String, ByVal strfldProductCustomText2 As String, ByVal strfldProductCustomText1 As String, ByVal decfldProductPackedWeight As Nullable(Of Decimal), ByVal decfldPriceRetailCost As Nullable(Of Decimal), ByVal decfldPriceRetailPrice1 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice2 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice3 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice4 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice5 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice6 As Nullable(Of Decimal), ByVal strfldProductRetailReadyDescription As String, ByVal strfldProductRetailReadyPackage As String, ByVal intfldProductPickedTarget As Nullable(Of Integer), ByVal decfldProductPickedTargetWeight As Nullable(Of Decimal), ByVal decfldProductRetailReadyFixWeight As Nullable(Of Decimal), ByVal blnfldProductPiecesDependent As Nullable(Of Boolean), ByVal decfldPriceRetailPrice7 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice8 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice9 As Nullable(Of Decimal), ByVal decfldPriceRetailPrice10 As Nullable(Of Decimal), ByVal blnfldProductHideReplenishment As Nullable(Of Boolean), ByVal intfldProductWarningDays As Nullable(Of Integer), ByVal blnfldProductFrozen As Nullable(Of Boolean), ByVal blnfldProductExport As Nullable(Of Boolean), ByVal lngfldMSAShabuShabuGradeID As Long, ByVal lngfldMSAYakinikuGradeID As Long, ByVal blnProductIsSynch As Nullable(Of Boolean), ByVal strProductLabel As String, ByVal decProductMinPrice As Nullable(Of Decimal), ByVal decProductPrice2 As Nullable(Of Decimal), ByVal strfldProductCustom4 As String, ByVal strfldProductCustom5 As String, ByVal strProductPosForeColor As String, ByVal strProductPosBackColor As String, ByVal intProductPosSortOrder As Nullable(Of Integer))
        ' The trace object spans the whole insert, including both error handlers. Using disposes
        ' it as control leaves the block, so that happens after any exception has been reported to
        ' it and rethrown.
        Using pt As New modPerformance.TraceObject
            ' Everything that can fail is inside this Try: building parameters, the command
            ' timeout, the server's rejection of the row, and a connection that is not open. Each
            ' of these reaches one of the two handlers at the end.
            Try
                ' Column names and @ placeholders are listed in the same order, and SQL Server
                ' pairs them by position. The parameters added below are matched to placeholders
                ' by name. To add a column, edit both lists here and add one Parameters.Add call;
                ' a placeholder without a matching parameter makes the server reject the statement
                ' for an undeclared variable. Naming a column explicitly with a NULL value also
                ' means any default defined on that column is not applied. No OUTPUT clause or
                ' identity query follows, so the new row's key is not returned.
                Dim strSQL As String = "INSERT INTO [PRODUCT] ([fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder]) VALUES (@fldProductCode, @fldProductEANBarcode, @fldProductGeneralStatement, @fldProductDescription, @fldProductFixWeight, @fldProductMinWeight, @fldProductMaxWeight, @fldProductMSAGrade, @fldProductHungStyle, @fldMSAGrillGradeID, @fldMSACornGradeID, @fldMSARoastGradeID, @fldMSAStirFryGradeID, @fldMSASlowCookGradeID, @fldMSAThinSliceGradeID, @fldProductActive, @fldProductEnterPieces, @fldProductPrice, @fldProductUseExpiry, @fldProductTareWeight, @fldProductTypeID, @fldProductTax, @fldProductWeightBase, @fldSpecieCode, @fldProductPackage, @fldProductGrade, @fldProductAccountingCode, @fldProductMinLevel, @fldProductValue, @fldProductLevel, @fldProductPieces, @fldProductLevelWeight, @fldProductMaxLevel2, @fldProductLastWarning, @fldProductTriger, @fldProductNonInventory, @fldProductLastPrint, @fldProductLevelDays2, @fldProductLevelDays, @fldProductMaxLevel, @fldProductMinLevel2, @fldProductCounter, @fldProductShelfSize, @fldProductPicked, @fldProductLocationID, @fldProductCustCode, @fldProductPackets, @fldProductPacked, @fldProductNutritionAllergens, @fldProductNutritionIngredients, @fldProductNutritionPotassium, @fldProductNutritionSodium, @fldProductNutritionSugars, @fldProductNutritionCarbTotal, @fldProductNutritionFat, @fldProductNutritionProtein, @fldProductNutritionEnergy, @fldProductNutritionSize, @fldProductNutritionServes, @fldProductCategoryID, @fldProductNutritionFatTotal, @fldProductCustom3, @fldProductCustom2, @fldProductCustom1, @fldProductCustomText2, @fldProductCustomText1, @fldProductPackedWeight, @fldPriceRetailCost, @fldPriceRetailPrice1, @fldPriceRetailPrice2, @fldPriceRetailPrice3, @fldPriceRetailPrice4, @fldPriceRetailPrice5, @fldPriceRetailPrice6, @fldProductRetailReadyDescription, @fldProductRetailReadyPackage, @fldProductPickedTarget, @fldProductPickedTargetWeight, @fldProductRetailReadyFixWeight, @fldProductPiecesDependent, @fldPriceRetailPrice7, @fldPriceRetailPrice8, @fldPriceRetailPrice9, @fldPriceRetailPrice10, @fldProductHideReplenishment, @fldProductWarningDays, @fldProductFrozen, @fldProductExport, @fldMSAShabuShabuGradeID, @fldMSAYakinikuGradeID, @ProductIsSynch, @ProductLabel, @ProductMinPrice, @ProductPrice2, @fldProductCustom4, @fldProductCustom5, @ProductPosForeColor, @ProductPosBackColor, @ProductPosSortOrder)"

                ' The command runs on the caller's connection and is disposed at End Using, which
                ' leaves the connection itself open. The Transaction property is not set. If the
                ' caller has begun a SqlTransaction on this connection, SqlClient refuses to
                ' execute a command that is not enlisted in it.
                Using cmdToExecute As New SqlCommand(strSQL, scConnection)
                    With cmdToExecute
                        ' Five seconds, well under the SqlCommand default of 30. An insert held up
                        ' by locks for longer than this raises a timeout SqlException, which the
                        ' general handler below wraps.
                        .CommandTimeout = 5

                        ' The code, statement and description strings are bound without a null
                        ' check. A Nothing argument leaves the parameter's Value empty, and
                        ' SqlClient then reports that parameter as not supplied, so callers must
                        ' pass a string here. An empty string is a real value and is stored as
                        ' empty text. VarChar with no size lets SqlClient size each parameter from
                        ' the length of the string it carries.
                        .Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = CType(strfldProductCode, String)
                        ' The barcode is a non-nullable Long sent as BigInt, so a product without
                        ' a barcode still stores whatever number the caller passes, such as 0.
                        .Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = CType(lngfldProductEANBarcode, Long)
                        .Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = CType(strfldProductGeneralStatement, String)
                        .Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = CType(strfldProductDescription, String)
                        ' This pattern repeats for every optional value type from here on. When
                        ' HasValue is False, the parameter receives DBNull.Value and the column
                        ' gets NULL; otherwise CType unwraps the Nullable to its underlying value.
                        ' For example, an empty decfldProductFixWeight writes NULL, while 1.25 is
                        ' sent as money 1.25. Both branches add a parameter with the same name and
                        ' type, so exactly one parameter exists per placeholder whichever branch
                        ' runs.
                        If Not decfldProductFixWeight.HasValue Then
                            ' Weights, prices, stock levels, packet counts and nutrition amounts
                            ' are all sent as SqlDbType.Money. That type keeps four decimal places
                            ' and has a range of roughly plus or minus 922 trillion; a Decimal
                            ' beyond that range makes the insert fail when the command runs.
                            .Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = CType(decfldProductFixWeight, Decimal)
                        End If
                        ' Minimum and maximum weight are stored exactly as given. Nothing here
                        ' compares them with each other or with the fixed weight, so any such rule
                        ' has to be enforced by the caller or by the table.
                        If Not decfldProductMinWeight.HasValue Then
                            .Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = CType(decfldProductMinWeight, Decimal)
                        End If
                        If Not decfldProductMaxWeight.HasValue Then
                            .Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = CType(decfldProductMaxWeight, Decimal)
                        End If
                        ' The grade and species code are sent as SmallInt. The Short argument type
                        ' already limits them to -32768 through 32767 before the call, so they
                        ' cannot overflow the parameter.
                        If Not shtfldProductMSAGrade.HasValue Then
                            .Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = CType(shtfldProductMSAGrade, Int16)
                        End If
                        ' Optional strings are tested against Nothing, because strings have no
                        ' HasValue. Nothing becomes NULL, while an empty string is stored as empty
                        ' text. A caller that wants blank input stored as NULL must convert it to
                        ' Nothing before calling.
                        If strfldProductHungStyle Is Nothing Then
                            .Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = CType(strfldProductHungStyle, String)
                        End If
                        ' These grade IDs are plain Long, not Nullable, so they are always written
                        ' as numbers. This method has no way to store NULL in these six columns or
                        ' in the two further grade ID columns near the end.
                        .Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = CType(lngfldMSAGrillGradeID, Long)
                        .Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = CType(lngfldMSACornGradeID, Long)
                        .Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = CType(lngfldMSARoastGradeID, Long)
                        .Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = CType(lngfldMSAStirFryGradeID, Long)
                        .Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = CType(lngfldMSASlowCookGradeID, Long)
                        .Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = CType(lngfldMSAThinSliceGradeID, Long)
                        ' Booleans map to Bit: True is stored as 1, False as 0, and an empty
                        ' Nullable as NULL. Active may be NULL here, unlike EnterPieces and
                        ' UseExpiry, which take a plain Boolean and always write 0 or 1.
                        If Not blnfldProductActive.HasValue Then
                            .Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = CType(blnfldProductActive, Boolean)
                        End If
                        .Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = CType(blnfldProductEnterPieces, Boolean)
                        ' The base price uses the same money rule as the weights. A price of 0 is
                        ' stored as 0, not NULL, because only an empty Nullable produces NULL.
                        If Not decfldProductPrice.HasValue Then
                            .Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = CType(decfldProductPrice, Decimal)
                        End If
                        .Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = CType(blnfldProductUseExpiry, Boolean)
                        If Not decfldProductTareWeight.HasValue Then
                            .Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = CType(decfldProductTareWeight, Decimal)
                        End If
                        ' The product type is sent as Int. An empty argument writes NULL
                        ' explicitly rather than leaving the column out, so a server-side default
                        ' type would not be used for this row.
                        If Not intfldProductTypeID.HasValue Then
                            .Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = CType(intfldProductTypeID, Int32)
                        End If
                        If Not blnfldProductTax.HasValue Then
                            .Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = CType(blnfldProductTax, Boolean)
                        End If
                        If Not blnfldProductWeightBase.HasValue Then
                            .Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = CType(blnfldProductWeightBase, Boolean)
                        End If
                        ' The species code follows the same SmallInt handling as the grade above;
                        ' an empty Nullable stores NULL.
                        If Not shtfldSpecieCode.HasValue Then
                            .Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = CType(shtfldSpecieCode, Int16)
                        End If
                        If strfldProductPackage Is Nothing Then
                            .Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = CType(strfldProductPackage, String)
                        End If
                        If strfldProductGrade Is Nothing Then
                            .Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = CType(strfldProductGrade, String)
                        End If
                        If strfldProductAccountingCode Is Nothing Then
                            .Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = CType(strfldProductAccountingCode, String)
                        End If
                        ' The stock level figures (MinLevel, Level, LevelWeight and the numbered
                        ' variants below) are independent columns. None is derived from another
                        ' here, and each is bound as money or NULL on its own.
                        If Not decfldProductMinLevel.HasValue Then
                            .Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = CType(decfldProductMinLevel, Decimal)
                        End If
                        If Not decfldProductValue.HasValue Then
                            .Parameters.Add("@fldProductValue", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductValue", SqlDbType.Money).Value = CType(decfldProductValue, Decimal)
                        End If
                        If Not decfldProductLevel.HasValue Then
                            .Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = CType(decfldProductLevel, Decimal)
                        End If
                        ' The piece count is sent as Int; the Nullable(Of Integer) argument
                        ' already holds it within the Int32 range.
                        If Not intfldProductPieces.HasValue Then
                            .Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = CType(intfldProductPieces, Int32)
                        End If
                        If Not decfldProductLevelWeight.HasValue Then
                            .Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = CType(decfldProductLevelWeight, Decimal)
                        End If
                        If Not decfldProductMaxLevel2.HasValue Then
                            .Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = CType(decfldProductMaxLevel2, Decimal)
                        End If
                        ' Dates are sent as SqlDbType.DateTime, whose range is narrower than .NET
                        ' Date. A value such as Date.MinValue cannot be converted and the insert
                        ' fails, so an absent date must be passed as an empty Nullable to store
                        ' NULL. DateTime also rounds the time of day to its own steps of about
                        ' three milliseconds.
                        If Not dtfldProductLastWarning.HasValue Then
                            .Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = CType(dtfldProductLastWarning, Date)
                        End If
                        ' The Triger flag uses the same tri-state Bit pattern as Active: empty
                        ' writes NULL, and True or False write 1 or 0.
                        If Not blnfldProductTriger.HasValue Then
                            .Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = CType(blnfldProductTriger, Boolean)
                        End If
                        If Not blnfldProductNonInventory.HasValue Then
                            .Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = CType(blnfldProductNonInventory, Boolean)
                        End If
                        If Not dtfldProductLastPrint.HasValue Then
                            .Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = CType(dtfldProductLastPrint, Date)
                        End If
                        ' The level day strings are stored as text exactly as passed. No format
                        ' check or parsing happens here, so their contents are only interpreted by
                        ' whatever code reads them back.
                        If strfldProductLevelDays2 Is Nothing Then
                            .Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = CType(strfldProductLevelDays2, String)
                        End If
                        If strfldProductLevelDays Is Nothing Then
                            .Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = CType(strfldProductLevelDays, String)
                        End If
                        If Not decfldProductMaxLevel.HasValue Then
                            .Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = CType(decfldProductMaxLevel, Decimal)
                        End If
                        If Not decfldProductMinLevel2.HasValue Then
                            .Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = CType(decfldProductMinLevel2, Decimal)
                        End If
                        If Not blnfldProductCounter.HasValue Then
                            .Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = CType(blnfldProductCounter, Boolean)
                        End If
                        If Not intfldProductShelfSize.HasValue Then
                            .Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = CType(intfldProductShelfSize, Int32)
                        End If
                        If Not intfldProductPicked.HasValue Then
                            .Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = CType(intfldProductPicked, Int32)
                        End If
                        ' Location and category IDs are Nullable(Of Long), unlike the grade IDs,
                        ' so these two may be NULL. CType to Int64 unwraps to the same type as
                        ' Long.
                        If Not lngfldProductLocationID.HasValue Then
                            .Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = CType(lngfldProductLocationID, Int64)
                        End If
                        ' The customer code is optional text; Nothing stores NULL and an empty
                        ' string stores empty text.
                        If strfldProductCustCode Is Nothing Then
                            .Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = CType(strfldProductCustCode, String)
                        End If
                        If Not decfldProductPackets.HasValue Then
                            .Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = CType(decfldProductPackets, Decimal)
                        End If
                        If Not decfldProductPacked.HasValue Then
                            .Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = CType(decfldProductPacked, Decimal)
                        End If
                        ' No size is fixed on these parameters, so the whole allergen or
                        ' ingredient text is sent. If it is longer than the column allows, the
                        ' server raises a truncation error under SqlClient's default settings, and
                        ' no row is inserted.
                        If strfldProductNutritionAllergens Is Nothing Then
                            .Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = CType(strfldProductNutritionAllergens, String)
                        End If
                        If strfldProductNutritionIngredients Is Nothing Then
                            .Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = CType(strfldProductNutritionIngredients, String)
                        End If
                        ' Every nutrition amount goes through the money type, so each is held to
                        ' four decimal places by the server's money type, whatever unit the caller
                        ' uses.
                        If Not decfldProductNutritionPotassium.HasValue Then
                            .Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = CType(decfldProductNutritionPotassium, Decimal)
                        End If
                        If Not decfldProductNutritionSodium.HasValue Then
                            .Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = CType(decfldProductNutritionSodium, Decimal)
                        End If
                        If Not decfldProductNutritionSugars.HasValue Then
                            .Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = CType(decfldProductNutritionSugars, Decimal)
                        End If
                        If Not decfldProductNutritionCarbTotal.HasValue Then
                            .Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = CType(decfldProductNutritionCarbTotal, Decimal)
                        End If
                        If Not decfldProductNutritionFat.HasValue Then
                            .Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = CType(decfldProductNutritionFat, Decimal)
                        End If
                        If Not decfldProductNutritionProtein.HasValue Then
                            .Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = CType(decfldProductNutritionProtein, Decimal)
                        End If
                        If Not decfldProductNutritionEnergy.HasValue Then
                            .Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = CType(decfldProductNutritionEnergy, Decimal)
                        End If
                        If Not decfldProductNutritionSize.HasValue Then
                            .Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = CType(decfldProductNutritionSize, Decimal)
                        End If
                        If Not decfldProductNutritionServes.HasValue Then
                            .Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = CType(decfldProductNutritionServes, Decimal)
                        End If
                        If Not lngfldProductCategoryID.HasValue Then
                            .Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = CType(lngfldProductCategoryID, Int64)
                        End If
                        If Not decfldProductNutritionFatTotal.HasValue Then
                            .Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = CType(decfldProductNutritionFatTotal, Decimal)
                        End If
                        ' The custom fields are added in the order 3, 2, 1 and text 2, 1, matching
                        ' the column list. Parameters are matched by name, so the order of these
                        ' Add calls does not affect which column receives which value.
                        If strfldProductCustom3 Is Nothing Then
                            .Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = CType(strfldProductCustom3, String)
                        End If
                        If strfldProductCustom2 Is Nothing Then
                            .Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = CType(strfldProductCustom2, String)
                        End If
                        If strfldProductCustom1 Is Nothing Then
                            .Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = CType(strfldProductCustom1, String)
                        End If
                        If strfldProductCustomText2 Is Nothing Then
                            .Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = CType(strfldProductCustomText2, String)
                        End If
                        If strfldProductCustomText1 Is Nothing Then
                            .Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = CType(strfldProductCustomText1, String)
                        End If
                        If Not decfldProductPackedWeight.HasValue Then
                            .Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = CType(decfldProductPackedWeight, Decimal)
                        End If
                        ' The retail cost and the first six retail price tiers are bound here.
                        ' Tiers 7 to 10 are added further down, after the picked-target values,
                        ' where their columns sit in the INSERT list.
                        If Not decfldPriceRetailCost.HasValue Then
                            .Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = CType(decfldPriceRetailCost, Decimal)
                        End If
                        If Not decfldPriceRetailPrice1.HasValue Then
                            .Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = CType(decfldPriceRetailPrice1, Decimal)
                        End If
                        If Not decfldPriceRetailPrice2.HasValue Then
                            .Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = CType(decfldPriceRetailPrice2, Decimal)
                        End If
                        If Not decfldPriceRetailPrice3.HasValue Then
                            .Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = CType(decfldPriceRetailPrice3, Decimal)
                        End If
                        If Not decfldPriceRetailPrice4.HasValue Then
                            .Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = CType(decfldPriceRetailPrice4, Decimal)
                        End If
                        If Not decfldPriceRetailPrice5.HasValue Then
                            .Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = CType(decfldPriceRetailPrice5, Decimal)
                        End If
                        If Not decfldPriceRetailPrice6.HasValue Then
                            .Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = CType(decfldPriceRetailPrice6, Decimal)
                        End If
                        If strfldProductRetailReadyDescription Is Nothing Then
                            .Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = CType(strfldProductRetailReadyDescription, String)
                        End If
                        If strfldProductRetailReadyPackage Is Nothing Then
                            .Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = CType(strfldProductRetailReadyPackage, String)
                        End If
                        ' The picked target is an Int count, and the picked target weight below is
                        ' money. Both are optional and independent, so either can be stored
                        ' without the other.
                        If Not intfldProductPickedTarget.HasValue Then
                            .Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = CType(intfldProductPickedTarget, Int32)
                        End If
                        If Not decfldProductPickedTargetWeight.HasValue Then
                            .Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = CType(decfldProductPickedTargetWeight, Decimal)
                        End If
                        If Not decfldProductRetailReadyFixWeight.HasValue Then
                            .Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = CType(decfldProductRetailReadyFixWeight, Decimal)
                        End If
                        ' PiecesDependent is nullable, unlike EnterPieces near the top, so this
                        ' flag can be stored as NULL.
                        If Not blnfldProductPiecesDependent.HasValue Then
                            .Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = CType(blnfldProductPiecesDependent, Boolean)
                        End If
                        If Not decfldPriceRetailPrice7.HasValue Then
                            .Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = CType(decfldPriceRetailPrice7, Decimal)
                        End If
                        If Not decfldPriceRetailPrice8.HasValue Then
                            .Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = CType(decfldPriceRetailPrice8, Decimal)
                        End If
                        If Not decfldPriceRetailPrice9.HasValue Then
                            .Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = CType(decfldPriceRetailPrice9, Decimal)
                        End If
                        If Not decfldPriceRetailPrice10.HasValue Then
                            .Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = CType(decfldPriceRetailPrice10, Decimal)
                        End If
                        If Not blnfldProductHideReplenishment.HasValue Then
                            .Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = CType(blnfldProductHideReplenishment, Boolean)
                        End If
                        ' The warning day count is sent as Int; an empty Nullable stores NULL
                        ' rather than zero days.
                        If Not intfldProductWarningDays.HasValue Then
                            .Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = CType(intfldProductWarningDays, Int32)
                        End If
                        If Not blnfldProductFrozen.HasValue Then
                            .Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = CType(blnfldProductFrozen, Boolean)
                        End If
                        If Not blnfldProductExport.HasValue Then
                            .Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = CType(blnfldProductExport, Boolean)
                        End If
                        ' These two grade IDs are plain Long like the six earlier ones, so they
                        ' are always written as numbers and never NULL.
                        .Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = CType(lngfldMSAShabuShabuGradeID, Long)
                        .Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = CType(lngfldMSAYakinikuGradeID, Long)
                        ' Several of the remaining columns are named without the fld prefix. Their
                        ' parameter names mirror the column names exactly, so renaming one side
                        ' means renaming the matching placeholder and Add call as well.
                        If Not blnProductIsSynch.HasValue Then
                            .Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = CType(blnProductIsSynch, Boolean)
                        End If
                        ' ProductLabel is the only text sent as NVarChar, so its Unicode
                        ' characters reach the server as is. The VarChar parameters elsewhere
                        ' travel as non-Unicode text, where characters outside the server's code
                        ' page may not survive.
                        If strProductLabel Is Nothing Then
                            .Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = CType(strProductLabel, String)
                        End If
                        ' ProductMinPrice and ProductPrice2 use SqlDbType.Decimal rather than
                        ' Money, and no precision or scale is set here. SqlClient takes those from
                        ' the value supplied, and the column's own definition decides how the
                        ' value is stored.
                        If Not decProductMinPrice.HasValue Then
                            .Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            .Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = CType(decProductMinPrice, Decimal)
                        End If
                        If Not decProductPrice2.HasValue Then
                            .Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            .Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = CType(decProductPrice2, Decimal)
                        End If
                        ' Custom4 and Custom5 follow the same Nothing-to-NULL rule as the other
                        ' custom fields, even though their columns come near the end of the list.
                        If strfldProductCustom4 Is Nothing Then
                            .Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = CType(strfldProductCustom4, String)
                        End If
                        If strfldProductCustom5 Is Nothing Then
                            .Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = CType(strfldProductCustom5, String)
                        End If
                        ' The colour strings are sent as fixed-length Char with no size set. The
                        ' text passes through unchanged, with no check of its format, and Nothing
                        ' stores NULL.
                        If strProductPosForeColor Is Nothing Then
                            .Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            .Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = CType(strProductPosForeColor, String)
                        End If
                        If strProductPosBackColor Is Nothing Then
                            .Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            .Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = CType(strProductPosBackColor, String)
                        End If
                        ' The sort order is an optional Int. An empty argument stores NULL, so any
                        ' ordering by this column must allow for rows without a value.
                        If Not intProductPosSortOrder.HasValue Then
                            .Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = CType(intProductPosSortOrder, Int32)
                        End If
                    End With
                    ' Runs the statement once. The affected-row count it returns is discarded, so
                    ' success is signalled only by the absence of an exception. A rejected row
                    ' raises a SqlException that the general handler below wraps; causes include a
                    ' violated table constraint, a required column left NULL, an over-long value
                    ' and a timeout.
                    cmdToExecute.ExecuteNonQuery()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught first so that it is reported to the trace object
                ' and rethrown unchanged, keeping its original stack. If it fell through to the
                ' general handler below, it would be wrapped in an ApplicationException like any
                ' other failure.
                pt.Exception(ex)
                Throw
            Catch ex As Exception
                ' Every other exception is reported to the trace object and then wrapped. This
                ' includes a SqlException from the server and an InvalidOperationException from a
                ' closed connection or missing transaction.
                pt.Exception(ex)
                ' The new message starts with the method and table name, followed by the original
                ' message. For example, a timeout yields that prefix followed by the SqlClient
                ' timeout text. The original exception stays available as InnerException, so a
                ' caller that needs the SQL error number must look there.
                Throw New ApplicationException("clsDbPRODUCT.Insert: Error inserting record to table ""PRODUCT"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region ' Insert

#End Region ' Methods

End Class ' clsDbPRODUCT
