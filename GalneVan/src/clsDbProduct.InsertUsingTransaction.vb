Option Strict On
Option Explicit On
Option Infer Off

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProduct


#Region "Insert Function"

    ''' <summary>
    ''' adds new record to table "Product"
    ''' </summary>
    Friend Shared Sub Insert( _
                       ByVal scConnection As SqlConnection, _
                       ByVal stTransaction As SqlTransaction, _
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
                       ByVal blnProductIsSynch As System.Nullable(Of Boolean), _
                       ByVal strProductLabel As String, _
                       ByVal decProductPrice2 As System.Nullable(Of Decimal), _
                       ByVal strProductPosForeColor As String, _
                       ByVal strProductPosBackColor As String, _
                       ByVal intProductPosSortOrder As System.Nullable(Of Integer), _
                       ByVal decProductMinPrice As System.Nullable(Of Decimal))

        'create instance of trace object
        Using objperftrace As New modPerformance.TraceObject
            ' Inserts one Product row inside the caller's transaction. Preconditions: scConnection
            ' is open, and stTransaction is an active transaction on it. Each argument feeds one
            ' column, and an optional argument passed as Nothing is stored as NULL. Errors are
            ' logged through the trace object and rethrown, and nothing is committed or rolled
            ' back here.
            Dim strSQL As String
            ' The Try spans the whole insert, including building the parameters, so any failure is
            ' logged before it leaves the method.
            Try
                ' The column list and the VALUES list pair up by position. A column added, removed
                ' or moved in one list must change at the same place in the other, or values land
                ' in the wrong columns or the counts disagree. Parameters are bound by name, so
                ' the order of the Add calls below does not matter. Every placeholder named here
                ' still needs exactly one matching Add. Columns of Product not named here take
                ' their database default.
                strSQL = "INSERT INTO [Product] (" & _
                                "[fldProductCode], " & _
                                "[fldProductEANBarcode], " & _
                                "[fldProductGeneralStatement], " & _
                                "[fldProductDescription], " & _
                                "[fldProductFixWeight], " & _
                                "[fldProductMinWeight], " & _
                                "[fldProductMaxWeight], " & _
                                "[fldProductMSAGrade], " & _
                                "[fldProductHungStyle], " & _
                                "[fldMSAGrillGradeID], " & _
                                "[fldMSACornGradeID], " & _
                                "[fldMSARoastGradeID], " & _
                                "[fldMSAStirFryGradeID], " & _
                                "[fldMSASlowCookGradeID], " & _
                                "[fldMSAThinSliceGradeID], " & _
                                "[fldProductActive], " & _
                                "[fldProductEnterPieces], " & _
                                "[fldProductPrice], " & _
                                "[fldProductUseExpiry], " & _
                                "[fldProductTareWeight], " & _
                                "[fldProductTypeID], " & _
                                "[fldProductTax], " & _
                                "[fldProductWeightBase], " & _
                                "[fldSpecieCode], " & _
                                "[fldProductPackage], " & _
                                "[fldProductGrade], " & _
                                "[fldProductAccountingCode], " & _
                                "[fldProductMinLevel], " & _
                                "[fldProductValue], " & _
                                "[fldProductLevel], " & _
                                "[fldProductPieces], " & _
                                "[fldProductMinLevel2], " & _
                                "[fldProductMaxLevel], " & _
                                "[fldProductLevelDays], " & _
                                "[fldProductLevelDays2], " & _
                                "[fldProductLastPrint], " & _
                                "[fldProductTriger], " & _
                                "[fldProductLastWarning], " & _
                                "[fldProductMaxLevel2], " & _
                                "[fldProductLevelWeight], " & _
                                "[fldProductCounter], " & _
                                "[fldProductShelfSize], " & _
                                "[fldProductPicked], " & _
                                "[fldProductLocationID], " & _
                                "[fldProductCustCode], " & _
                                "[fldProductNonInventory], " & _
                                "[fldProductPackets], " & _
                                "[fldProductPacked], " & _
                                "[fldProductPackedWeight], " & _
                                "[fldProductNutritionAllergens], " & _
                                "[fldProductNutritionIngredients], " & _
                                "[fldProductNutritionPotassium], " & _
                                "[fldProductNutritionSodium], " & _
                                "[fldProductNutritionSugars], " & _
                                "[fldProductNutritionCarbTotal], " & _
                                "[fldProductNutritionFat], " & _
                                "[fldProductNutritionFatTotal], " & _
                                "[fldProductNutritionProtein], " & _
                                "[fldProductNutritionEnergy], " & _
                                "[fldProductNutritionSize], " & _
                                "[fldProductNutritionServes], " & _
                                "[fldProductCategoryID], " & _
                                "[fldProductCustom1], " & _
                                "[fldProductCustom2], " & _
                                "[fldProductCustom3], " & _
                                "[fldProductCustomText1], " & _
                                "[fldProductCustomText2], " & _
                                "[fldProductRetailReadyPackage], " & _
                                "[fldPriceRetailCost], " & _
                                "[fldPriceRetailPrice1], " & _
                                "[fldPriceRetailPrice2], " & _
                                "[fldPriceRetailPrice3], " & _
                                "[fldPriceRetailPrice4], " & _
                                "[fldPriceRetailPrice5], " & _
                                "[fldPriceRetailPrice6], " & _
                                "[fldProductRetailReadyDescription], " & _
                                "[fldProductPickedTarget], " & _
                                "[fldProductPickedTargetWeight], " & _
                                "[fldProductRetailReadyFixWeight], " & _
                                "[fldProductPiecesDependent], " & _
                                "[fldPriceRetailPrice7], " & _
                                "[fldPriceRetailPrice8], " & _
                                "[fldPriceRetailPrice9], " & _
                                "[fldPriceRetailPrice10], " & _
                                "[fldProductHideReplenishment], " & _
                                "[fldProductWarningDays], " & _
                                "[fldMSAShabuShabuGradeID], " & _
                                "[fldMSAYakinikuGradeID], " & _
                                "[fldProductFrozen], " & _
                                "[fldProductExport], " & _
                                "[fldProductCustom4], " & _
                                "[fldProductCustom5], " & _
                                "[ProductIsSynch], " & _
                                "[ProductLabel], " & _
                                "[ProductPrice2], " & _
                                "[ProductPosForeColor], " & _
                                "[ProductPosBackColor], " & _
                                "[ProductPosSortOrder], " & _
                                "[ProductMinPrice]" & _
                            ") VALUES (" & _
                                "@fldProductCode, " & _
                                "@fldProductEANBarcode, " & _
                                "@fldProductGeneralStatement, " & _
                                "@fldProductDescription, " & _
                                "@fldProductFixWeight, " & _
                                "@fldProductMinWeight, " & _
                                "@fldProductMaxWeight, " & _
                                "@fldProductMSAGrade, " & _
                                "@fldProductHungStyle, " & _
                                "@fldMSAGrillGradeID, " & _
                                "@fldMSACornGradeID, " & _
                                "@fldMSARoastGradeID, " & _
                                "@fldMSAStirFryGradeID, " & _
                                "@fldMSASlowCookGradeID, " & _
                                "@fldMSAThinSliceGradeID, " & _
                                "@fldProductActive, " & _
                                "@fldProductEnterPieces, " & _
                                "@fldProductPrice, " & _
                                "@fldProductUseExpiry, " & _
                                "@fldProductTareWeight, " & _
                                "@fldProductTypeID, " & _
                                "@fldProductTax, " & _
                                "@fldProductWeightBase, " & _
                                "@fldSpecieCode, " & _
                                "@fldProductPackage, " & _
                                "@fldProductGrade, " & _
                                "@fldProductAccountingCode, " & _
                                "@fldProductMinLevel, " & _
                                "@fldProductValue, " & _
                                "@fldProductLevel, " & _
                                "@fldProductPieces, " & _
                                "@fldProductMinLevel2, " & _
                                "@fldProductMaxLevel, " & _
                                "@fldProductLevelDays, " & _
                                "@fldProductLevelDays2, " & _
                                "@fldProductLastPrint, " & _
                                "@fldProductTriger, " & _
                                "@fldProductLastWarning, " & _
                                "@fldProductMaxLevel2, " & _
                                "@fldProductLevelWeight, " & _
                                "@fldProductCounter, " & _
                                "@fldProductShelfSize, " & _
                                "@fldProductPicked, " & _
                                "@fldProductLocationID, " & _
                                "@fldProductCustCode, " & _
                                "@fldProductNonInventory, " & _
                                "@fldProductPackets, " & _
                                "@fldProductPacked, " & _
                                "@fldProductPackedWeight, " & _
                                "@fldProductNutritionAllergens, " & _
                                "@fldProductNutritionIngredients, " & _
                                "@fldProductNutritionPotassium, " & _
                                "@fldProductNutritionSodium, " & _
                                "@fldProductNutritionSugars, " & _
                                "@fldProductNutritionCarbTotal, " & _
                                "@fldProductNutritionFat, " & _
                                "@fldProductNutritionFatTotal, " & _
                                "@fldProductNutritionProtein, " & _
                                "@fldProductNutritionEnergy, " & _
                                "@fldProductNutritionSize, " & _
                                "@fldProductNutritionServes, " & _
                                "@fldProductCategoryID, " & _
                                "@fldProductCustom1, " & _
                                "@fldProductCustom2, " & _
                                "@fldProductCustom3, " & _
                                "@fldProductCustomText1, " & _
                                "@fldProductCustomText2, " & _
                                "@fldProductRetailReadyPackage, " & _
                                "@fldPriceRetailCost, " & _
                                "@fldPriceRetailPrice1, " & _
                                "@fldPriceRetailPrice2, " & _
                                "@fldPriceRetailPrice3, " & _
                                "@fldPriceRetailPrice4, " & _
                                "@fldPriceRetailPrice5, " & _
                                "@fldPriceRetailPrice6, " & _
                                "@fldProductRetailReadyDescription, " & _
                                "@fldProductPickedTarget, " & _
                                "@fldProductPickedTargetWeight, " & _
                                "@fldProductRetailReadyFixWeight, " & _
                                "@fldProductPiecesDependent, " & _
                                "@fldPriceRetailPrice7, " & _
                                "@fldPriceRetailPrice8, " & _
                                "@fldPriceRetailPrice9, " & _
                                "@fldPriceRetailPrice10, " & _
                                "@fldProductHideReplenishment, " & _
                                "@fldProductWarningDays, " & _
                                "@fldMSAShabuShabuGradeID, " & _
                                "@fldMSAYakinikuGradeID, " & _
                                "@fldProductFrozen, " & _
                                "@fldProductExport, " & _
                                "@fldProductCustom4, " & _
                                "@fldProductCustom5, " & _
                                "@ProductIsSynch, " & _
                                "@ProductLabel, " & _
                                "@ProductPrice2, " & _
                                "@ProductPosForeColor, " & _
                                "@ProductPosBackColor, " & _
                                "@ProductPosSortOrder, " & _
                                "@ProductMinPrice" & _
                            ")"

                ' The command is enlisted in the caller's transaction. SqlClient will not run a
                ' command on a connection with a pending local transaction unless the command
                ' carries that same transaction, so stTransaction must belong to scConnection.
                ' This method neither commits nor rolls back. After an exception the caller still
                ' owns the open transaction and must roll it back. A successful insert stays
                ' invisible to other connections until the caller commits.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout is sixty seconds instead of the default thirty. A timeout raises
                    ' a SqlException that the handler below wraps, and the open transaction is
                    ' left for the caller to roll back.
                    scCommand.CommandTimeout = 60

                    ' Every parameter goes into scCommand.Parameters through this With block, and
                    ' the statement text refers to each one by its @ name. A name spelt
                    ' differently here than in strSQL leaves that placeholder undeclared, and SQL
                    ' Server rejects the whole batch when ExecuteNonQuery runs. The collection
                    ' belongs to scCommand and is thrown away with it at the end of the Using, so
                    ' no parameter carries over from one call to the next.
                    With scCommand.Parameters
                        ' The code, barcode, general statement and description are bound without a
                        ' Nothing check, so the caller must supply all four. Only the optional
                        ' strings further down turn Nothing into NULL.
                        .Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                        ' The barcode is stored as a number, so leading zeros are not kept.
                        ' 0012345678905 is stored as 12345678905, and anything that needs the full
                        ' digits must pad it back. A 13-digit EAN sits far inside the Long and
                        ' BigInt range.
                        .Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = lngfldProductEANBarcode
                        ' The parameter type is fixed as VarChar before the value is set, so
                        ' SqlClient does not infer NVarChar from the .NET String. An empty string
                        ' passes straight through and is stored as an empty value, because nothing
                        ' here trims it, checks its length or rejects it.
                        .Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = strfldProductGeneralStatement
                        ' No Size is set on the VarChar parameters, so each one takes its length
                        ' from the value. With SQL Server's default settings, a value longer than
                        ' its column makes the whole insert fail with a truncation error rather
                        ' than being cut short.
                        .Add("@fldProductDescription", SqlDbType.VarChar).Value = strfldProductDescription
                        ' Each nullable value needs this explicit branch. A Nullable with no value
                        ' boxes to Nothing, and SqlClient treats a parameter whose Value is
                        ' Nothing as not supplied, so the statement would fail instead of storing
                        ' NULL. DBNull.Value is what writes NULL. The same pattern repeats for
                        ' every optional parameter below, and any new optional column must follow
                        ' it.
                        If Not decfldProductFixWeight.HasValue Then
                            ' The parameter is still added with its SqlDbType when the value is
                            ' missing, so the server sees a typed Money NULL. Adding it only in
                            ' the Else branch would leave @fldProductFixWeight undeclared and the
                            ' statement would fail. Exactly one of the two Add calls runs on every
                            ' call, and every If/Else pair below keeps the same shape.
                            .Add("@fldProductFixWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            ' Money keeps four decimal places, so every weight, level, stock,
                            ' nutrition and price value sent as Money is rounded to four places:
                            ' 1.23456 is stored as 1.2346. A value beyond the Money range of about
                            ' plus or minus 922 trillion makes the insert fail rather than being
                            ' clipped.
                            .Add("@fldProductFixWeight", SqlDbType.Money).Value = decfldProductFixWeight
                        End If
                        ' Minimum, maximum and fixed weight are stored independently. Nothing here
                        ' checks that the minimum is at most the maximum or that the fixed weight
                        ' lies between them, so the caller must keep them consistent.
                        If Not decfldProductMinWeight.HasValue Then
                            ' Example: with MinWeight 2.5 and MaxWeight 2.0, each If takes its
                            ' Else branch. The row is written with 2.5000 and 2.0000, so the
                            ' minimum ends up above the maximum and no error is raised.
                            .Add("@fldProductMinWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            ' Assigning the Nullable to Value boxes only the Decimal inside it, so
                            ' the parameter holds a plain Decimal such as 2.5, which SqlClient
                            ' then converts to Money. The Nullable wrapper itself never reaches
                            ' the provider, and the same holds for every Else branch below.
                            .Add("@fldProductMinWeight", SqlDbType.Money).Value = decfldProductMinWeight
                        End If
                        ' A maximum of Nothing is stored as NULL. It does not default to the
                        ' minimum or to zero, so a product can have a lower bound and no upper
                        ' bound.
                        If Not decfldProductMaxWeight.HasValue Then
                            ' If only one of MinWeight and MaxWeight is given, the other is still
                            ' added here as a typed NULL. The statement has all of its
                            ' placeholders bound whichever combination the caller supplies.
                            .Add("@fldProductMaxWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductMaxWeight", SqlDbType.Money).Value = decfldProductMaxWeight
                        End If
                        ' SmallInt holds -32768 to 32767, exactly the Short range, so any grade or
                        ' specie value passed in fits without overflow.
                        If Not shtfldProductMSAGrade.HasValue Then
                            ' A grade of zero has a value, so it takes the Else branch and is
                            ' stored as 0. Only a Nullable with no value reaches this DBNull
                            ' branch, so 0 and NULL stay distinguishable in the column.
                            .Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = DBNull.Value
                        Else
                            .Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = shtfldProductMSAGrade
                        End If
                        ' Only Nothing becomes NULL for the optional strings. An empty or blank
                        ' string is stored exactly as given, so "" and NULL stay distinct in the
                        ' table.
                        If strfldProductHungStyle Is Nothing Then
                            ' To leave HungStyle empty in the database as NULL, the caller must
                            ' pass Nothing. Passing "" stores an empty value that a later IS NULL
                            ' query does not find.
                            .Add("@fldProductHungStyle", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductHungStyle", SqlDbType.VarChar).Value = strfldProductHungStyle
                        End If
                        ' The cut grade IDs are plain Long, not nullable, so they are always
                        ' written and never NULL from this method. A zero is stored as zero.
                        .Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = lngfldMSAGrillGradeID
                        ' The Corn, Roast, StirFry, SlowCook and ThinSlice IDs are bound as BigInt
                        ' like the Grill one, because their arguments are Long. Unlike LocationID
                        ' and CategoryID further down, these IDs have no NULL path, so a caller
                        ' with no grade to give still has to send some number.
                        .Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = lngfldMSACornGradeID
                        .Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = lngfldMSARoastGradeID
                        .Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = lngfldMSAStirFryGradeID
                        .Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = lngfldMSASlowCookGradeID
                        .Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = lngfldMSAThinSliceGradeID
                        ' Active and EnterPieces are plain Boolean and are always stored as 1 or
                        ' 0, as is UseExpiry below.
                        .Add("@fldProductActive", SqlDbType.Bit).Value = blnfldProductActive
                        ' EnterPieces is a plain Boolean, so a caller that never sets it passes
                        ' the default False, which is stored as 0. This method has no way to store
                        ' NULL in this column or in Active.
                        .Add("@fldProductEnterPieces", SqlDbType.Bit).Value = blnfldProductEnterPieces
                        If Not decfldProductPrice.HasValue Then
                            ' A price of Nothing becomes NULL, while a price of zero is a real
                            ' value stored as zero. Code reading the row has to treat these two
                            ' cases separately.
                            .Add("@fldProductPrice", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductPrice", SqlDbType.Money).Value = decfldProductPrice
                        End If
                        ' UseExpiry sits between Price and TareWeight both in the column list and
                        ' here. The Add order therefore follows the column order, even though
                        ' binding does not depend on it.
                        .Add("@fldProductUseExpiry", SqlDbType.Bit).Value = blnfldProductUseExpiry
                        If Not decfldProductTareWeight.HasValue Then
                            ' A tare weight of Nothing is stored as NULL rather than zero. Any
                            ' arithmetic on this column after reading it back has to choose its
                            ' own value for NULL.
                            .Add("@fldProductTareWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            ' Negative and zero tare values are not rejected here. -0.5 is stored
                            ' as -0.5000 and 0 as 0.0000.
                            .Add("@fldProductTareWeight", SqlDbType.Money).Value = decfldProductTareWeight
                        End If
                        If Not intfldProductTypeID.HasValue Then
                            ' A type of Nothing gives a row whose type column is NULL, not one
                            ' whose type is 0.
                            .Add("@fldProductTypeID", SqlDbType.Int).Value = DBNull.Value
                        Else
                            ' Integer and SQL int share the range -2147483648 to 2147483647. The
                            ' type ID, pieces, shelf size, picked count, picked target, warning
                            ' days and sort order therefore reach their parameters without
                            ' overflow. Any range limit narrower than that would have to come from
                            ' the table, because none is applied here.
                            .Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                        End If
                        ' The nullable flags are three-state: True is stored as 1, False as 0 and
                        ' Nothing as NULL. Readers must handle NULL separately from False.
                        If Not blnfldProductTax.HasValue Then
                            .Add("@fldProductTax", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductTax", SqlDbType.Bit).Value = blnfldProductTax
                        End If
                        ' WeightBase follows the same three-state rule as Tax. A caller that
                        ' leaves both as Nothing gets NULL in both columns, not 0.
                        If Not blnfldProductWeightBase.HasValue Then
                            .Add("@fldProductWeightBase", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductWeightBase", SqlDbType.Bit).Value = blnfldProductWeightBase
                        End If
                        ' The specie code uses the same SmallInt mapping as the MSA grade above. A
                        ' code of 0 is stored as 0, and a code of Nothing is stored as NULL.
                        If Not shtfldSpecieCode.HasValue Then
                            .Add("@fldSpecieCode", SqlDbType.SmallInt).Value = DBNull.Value
                        Else
                            .Add("@fldSpecieCode", SqlDbType.SmallInt).Value = shtfldSpecieCode
                        End If
                        ' Package, Grade and AccountingCode are three optional strings handled
                        ' alike. None of them gets a Size, so a long text goes as one long
                        ' parameter, and only the column width limits it.
                        If strfldProductPackage Is Nothing Then
                            .Add("@fldProductPackage", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductPackage", SqlDbType.VarChar).Value = strfldProductPackage
                        End If
                        ' This text grade is a separate column from the numeric fldProductMSAGrade
                        ' set above. The two are written independently, and nothing here keeps
                        ' them in agreement.
                        If strfldProductGrade Is Nothing Then
                            .Add("@fldProductGrade", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductGrade", SqlDbType.VarChar).Value = strfldProductGrade
                        End If
                        ' An accounting code with leading or trailing spaces keeps those spaces,
                        ' because no trimming happens before the value is bound.
                        If strfldProductAccountingCode Is Nothing Then
                            .Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = strfldProductAccountingCode
                        End If
                        ' MinLevel, Value and Level are all sent as Money, so each accepts a
                        ' fractional amount. A level of 12.5 is stored as 12.5000 and is not
                        ' rounded to a whole unit.
                        If Not decfldProductMinLevel.HasValue Then
                            .Add("@fldProductMinLevel", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductMinLevel", SqlDbType.Money).Value = decfldProductMinLevel
                        End If
                        If Not decfldProductValue.HasValue Then
                            .Add("@fldProductValue", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductValue", SqlDbType.Money).Value = decfldProductValue
                        End If
                        If Not decfldProductLevel.HasValue Then
                            .Add("@fldProductLevel", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductLevel", SqlDbType.Money).Value = decfldProductLevel
                        End If
                        ' Pieces is an Int, unlike the Money levels around it. Under Option
                        ' Strict, a fractional count cannot even be passed to this argument
                        ' without an explicit conversion by the caller.
                        If Not intfldProductPieces.HasValue Then
                            .Add("@fldProductPieces", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@fldProductPieces", SqlDbType.Int).Value = intfldProductPieces
                        End If
                        If Not decfldProductMinLevel2.HasValue Then
                            .Add("@fldProductMinLevel2", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductMinLevel2", SqlDbType.Money).Value = decfldProductMinLevel2
                        End If
                        ' The stock levels MinLevel, MaxLevel, MinLevel2 and MaxLevel2 are
                        ' likewise written as given, with no ordering check between them.
                        If Not decfldProductMaxLevel.HasValue Then
                            ' Example: with MinLevel 10 and MaxLevel 5, both take their Else
                            ' branches, and the row is written with 10.0000 and 5.0000.
                            .Add("@fldProductMaxLevel", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductMaxLevel", SqlDbType.Money).Value = decfldProductMaxLevel
                        End If
                        ' LevelDays and LevelDays2 are free text sent as VarChar. Their content is
                        ' stored as given, with no parsing or format check here.
                        If strfldProductLevelDays Is Nothing Then
                            .Add("@fldProductLevelDays", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductLevelDays", SqlDbType.VarChar).Value = strfldProductLevelDays
                        End If
                        If strfldProductLevelDays2 Is Nothing Then
                            .Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = strfldProductLevelDays2
                        End If
                        ' SQL datetime cannot hold Date.MinValue, so an unset date has to arrive
                        ' as Nothing. Passing a default Date makes the insert fail with an
                        ' overflow error. Stored times are rounded to steps of about three
                        ' milliseconds.
                        If Not dtfldProductLastPrint.HasValue Then
                            ' Stored times are rounded to the datetime step. A time ending in .001
                            ' seconds is kept as .000, and one ending in .005 as .007. Code that
                            ' compares a value read back with the Date it passed in can therefore
                            ' see a difference of a few milliseconds.
                            .Add("@fldProductLastPrint", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            ' A Date carries no time zone into a datetime column. A local time and
                            ' a UTC time with the same clock reading are stored identically, so
                            ' the caller decides which kind it passes.
                            .Add("@fldProductLastPrint", SqlDbType.DateTime).Value = dtfldProductLastPrint
                        End If
                        ' fldProductTriger is spelt the same way in the column list, the
                        ' placeholder and this Add call. A rename in any one of those places has
                        ' to be matched in the other two.
                        If Not blnfldProductTriger.HasValue Then
                            .Add("@fldProductTriger", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductTriger", SqlDbType.Bit).Value = blnfldProductTriger
                        End If
                        ' LastWarning follows the LastPrint pattern: Nothing means the row has no
                        ' warning time at all, and a reader sees NULL.
                        If Not dtfldProductLastWarning.HasValue Then
                            .Add("@fldProductLastWarning", SqlDbType.DateTime).Value = DBNull.Value
                        Else
                            ' The earliest value a datetime column holds lies in the year 1753.
                            ' Any Date before that fails the whole insert, not only this column.
                            .Add("@fldProductLastWarning", SqlDbType.DateTime).Value = dtfldProductLastWarning
                        End If
                        If Not decfldProductMaxLevel2.HasValue Then
                            .Add("@fldProductMaxLevel2", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductMaxLevel2", SqlDbType.Money).Value = decfldProductMaxLevel2
                        End If
                        ' LevelWeight is sent as Money like the other weights, so it carries at
                        ' most four decimal places.
                        If Not decfldProductLevelWeight.HasValue Then
                            .Add("@fldProductLevelWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductLevelWeight", SqlDbType.Money).Value = decfldProductLevelWeight
                        End If
                        ' Counter is three-state like the other nullable flags. NULL is stored
                        ' only when the caller passes Nothing.
                        If Not blnfldProductCounter.HasValue Then
                            .Add("@fldProductCounter", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductCounter", SqlDbType.Bit).Value = blnfldProductCounter
                        End If
                        ' ShelfSize and Picked are Int, and their sign is not checked here. -3 is
                        ' stored as -3.
                        If Not intfldProductShelfSize.HasValue Then
                            .Add("@fldProductShelfSize", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@fldProductShelfSize", SqlDbType.Int).Value = intfldProductShelfSize
                        End If
                        If Not intfldProductPicked.HasValue Then
                            .Add("@fldProductPicked", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@fldProductPicked", SqlDbType.Int).Value = intfldProductPicked
                        End If
                        If Not lngfldProductLocationID.HasValue Then
                            .Add("@fldProductLocationID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            .Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
                        End If
                        ' CustCode is optional and independent of fldProductCode above. The
                        ' required code is always bound, while this one becomes NULL when the
                        ' caller passes Nothing.
                        If strfldProductCustCode Is Nothing Then
                            .Add("@fldProductCustCode", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustCode", SqlDbType.VarChar).Value = strfldProductCustCode
                        End If
                        ' NonInventory is three-state. A product whose flag is Nothing is stored
                        ' as NULL, which is neither inventory nor non-inventory in this column.
                        If Not blnfldProductNonInventory.HasValue Then
                            .Add("@fldProductNonInventory", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductNonInventory", SqlDbType.Bit).Value = blnfldProductNonInventory
                        End If
                        ' Packets and Packed are sent as Money, so both accept fractional amounts
                        ' such as 1.5, which is stored as 1.5000.
                        If Not decfldProductPackets.HasValue Then
                            .Add("@fldProductPackets", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductPackets", SqlDbType.Money).Value = decfldProductPackets
                        End If
                        If Not decfldProductPacked.HasValue Then
                            .Add("@fldProductPacked", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductPacked", SqlDbType.Money).Value = decfldProductPacked
                        End If
                        ' PackedWeight is stored separately from Packed and from the product
                        ' weights above. Nothing derives it from them or checks it against them.
                        If Not decfldProductPackedWeight.HasValue Then
                            .Add("@fldProductPackedWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductPackedWeight", SqlDbType.Money).Value = decfldProductPackedWeight
                        End If
                        ' Line breaks, commas and other separators inside the allergen and
                        ' ingredient texts are stored as given. Nothing here splits, sorts or
                        ' normalises the list.
                        If strfldProductNutritionAllergens Is Nothing Then
                            .Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = strfldProductNutritionAllergens
                        End If
                        If strfldProductNutritionIngredients Is Nothing Then
                            .Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = strfldProductNutritionIngredients
                        End If
                        ' The nutrition amounts from Potassium to Serves are all Money and each is
                        ' written on its own. A FatTotal below Fat, or Sugars above CarbTotal, is
                        ' stored without complaint.
                        If Not decfldProductNutritionPotassium.HasValue Then
                            .Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = decfldProductNutritionPotassium
                        End If
                        If Not decfldProductNutritionSodium.HasValue Then
                            .Add("@fldProductNutritionSodium", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionSodium", SqlDbType.Money).Value = decfldProductNutritionSodium
                        End If
                        If Not decfldProductNutritionSugars.HasValue Then
                            .Add("@fldProductNutritionSugars", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionSugars", SqlDbType.Money).Value = decfldProductNutritionSugars
                        End If
                        If Not decfldProductNutritionCarbTotal.HasValue Then
                            .Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = decfldProductNutritionCarbTotal
                        End If
                        If Not decfldProductNutritionFat.HasValue Then
                            .Add("@fldProductNutritionFat", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionFat", SqlDbType.Money).Value = decfldProductNutritionFat
                        End If
                        If Not decfldProductNutritionFatTotal.HasValue Then
                            .Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = decfldProductNutritionFatTotal
                        End If
                        If Not decfldProductNutritionProtein.HasValue Then
                            .Add("@fldProductNutritionProtein", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionProtein", SqlDbType.Money).Value = decfldProductNutritionProtein
                        End If
                        If Not decfldProductNutritionEnergy.HasValue Then
                            .Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = decfldProductNutritionEnergy
                        End If
                        If Not decfldProductNutritionSize.HasValue Then
                            .Add("@fldProductNutritionSize", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionSize", SqlDbType.Money).Value = decfldProductNutritionSize
                        End If
                        ' Serves is Money as well, so a value of 2.5 servings is kept as 2.5000
                        ' and not rounded to a whole number.
                        If Not decfldProductNutritionServes.HasValue Then
                            .Add("@fldProductNutritionServes", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductNutritionServes", SqlDbType.Money).Value = decfldProductNutritionServes
                        End If
                        ' CategoryID is a nullable BigInt like LocationID. Nothing leaves the
                        ' product with no category, stored as NULL.
                        If Not lngfldProductCategoryID.HasValue Then
                            .Add("@fldProductCategoryID", SqlDbType.BigInt).Value = DBNull.Value
                        Else
                            .Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                        End If
                        ' Custom1 to Custom3 here, Custom4 and Custom5 further down, and the two
                        ' CustomText fields all follow one pattern. Each is written independently,
                        ' and Nothing in one of them does not affect the others.
                        If strfldProductCustom1 Is Nothing Then
                            .Add("@fldProductCustom1", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustom1", SqlDbType.VarChar).Value = strfldProductCustom1
                        End If
                        If strfldProductCustom2 Is Nothing Then
                            .Add("@fldProductCustom2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustom2", SqlDbType.VarChar).Value = strfldProductCustom2
                        End If
                        If strfldProductCustom3 Is Nothing Then
                            .Add("@fldProductCustom3", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustom3", SqlDbType.VarChar).Value = strfldProductCustom3
                        End If
                        If strfldProductCustomText1 Is Nothing Then
                            .Add("@fldProductCustomText1", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustomText1", SqlDbType.VarChar).Value = strfldProductCustomText1
                        End If
                        If strfldProductCustomText2 Is Nothing Then
                            .Add("@fldProductCustomText2", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustomText2", SqlDbType.VarChar).Value = strfldProductCustomText2
                        End If
                        ' RetailReadyPackage, RetailReadyDescription and RetailReadyFixWeight are
                        ' three separate arguments. They are stored without any check that they
                        ' are given together, so any of them can be NULL while the others are set.
                        If strfldProductRetailReadyPackage Is Nothing Then
                            .Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = strfldProductRetailReadyPackage
                        End If
                        ' The retail cost and the ten retail prices are all Money, with NULL for
                        ' Nothing. Prices 1 to 6 come here and prices 7 to 10 come later, after
                        ' PiecesDependent, in the same order in both statement lists.
                        If Not decfldPriceRetailCost.HasValue Then
                            .Add("@fldPriceRetailCost", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailCost", SqlDbType.Money).Value = decfldPriceRetailCost
                        End If
                        ' A retail price of Nothing is NULL, not zero. A row can have Price1 set
                        ' and Price2 empty, and no price is filled in from another.
                        If Not decfldPriceRetailPrice1.HasValue Then
                            .Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = decfldPriceRetailPrice1
                        End If
                        If Not decfldPriceRetailPrice2.HasValue Then
                            .Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = decfldPriceRetailPrice2
                        End If
                        If Not decfldPriceRetailPrice3.HasValue Then
                            .Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = decfldPriceRetailPrice3
                        End If
                        If Not decfldPriceRetailPrice4.HasValue Then
                            .Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = decfldPriceRetailPrice4
                        End If
                        If Not decfldPriceRetailPrice5.HasValue Then
                            .Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = decfldPriceRetailPrice5
                        End If
                        If Not decfldPriceRetailPrice6.HasValue Then
                            .Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = decfldPriceRetailPrice6
                        End If
                        If strfldProductRetailReadyDescription Is Nothing Then
                            .Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = strfldProductRetailReadyDescription
                        End If
                        ' PickedTarget is an Int count, while PickedTargetWeight below is Money.
                        ' The target can be given by pieces, by weight, by both or by neither, and
                        ' each one is NULL when absent.
                        If Not intfldProductPickedTarget.HasValue Then
                            .Add("@fldProductPickedTarget", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@fldProductPickedTarget", SqlDbType.Int).Value = intfldProductPickedTarget
                        End If
                        If Not decfldProductPickedTargetWeight.HasValue Then
                            .Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = decfldProductPickedTargetWeight
                        End If
                        ' This fixed weight is a separate column from fldProductFixWeight at the
                        ' top of the block. The two can hold different values, and neither is
                        ' copied into the other.
                        If Not decfldProductRetailReadyFixWeight.HasValue Then
                            .Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = decfldProductRetailReadyFixWeight
                        End If
                        ' PiecesDependent is three-state like the other nullable flags. Nothing
                        ' here ties its value to EnterPieces above.
                        If Not blnfldProductPiecesDependent.HasValue Then
                            .Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = blnfldProductPiecesDependent
                        End If
                        If Not decfldPriceRetailPrice7.HasValue Then
                            .Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = decfldPriceRetailPrice7
                        End If
                        If Not decfldPriceRetailPrice8.HasValue Then
                            .Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = decfldPriceRetailPrice8
                        End If
                        If Not decfldPriceRetailPrice9.HasValue Then
                            .Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = decfldPriceRetailPrice9
                        End If
                        If Not decfldPriceRetailPrice10.HasValue Then
                            .Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = DBNull.Value
                        Else
                            .Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = decfldPriceRetailPrice10
                        End If
                        ' HideReplenishment is stored as NULL when the caller passes Nothing.
                        ' Readers must decide what NULL means for it, because this method does not
                        ' turn it into False.
                        If Not blnfldProductHideReplenishment.HasValue Then
                            .Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = blnfldProductHideReplenishment
                        End If
                        ' WarningDays accepts zero and negative values as given. 0 is stored as 0,
                        ' -1 as -1, and Nothing as NULL.
                        If Not intfldProductWarningDays.HasValue Then
                            .Add("@fldProductWarningDays", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@fldProductWarningDays", SqlDbType.Int).Value = intfldProductWarningDays
                        End If
                        ' The ShabuShabu and Yakiniku grade IDs are plain Long like the six
                        ' earlier grade IDs, so they are always written. They are bound here
                        ' instead of next to the others, matching their place near the end of the
                        ' column list.
                        .Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = lngfldMSAShabuShabuGradeID
                        .Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = lngfldMSAYakinikuGradeID
                        ' Frozen and Export are separate flags with no rule between them. Both
                        ' True, both False, or either one NULL can be stored.
                        If Not blnfldProductFrozen.HasValue Then
                            .Add("@fldProductFrozen", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductFrozen", SqlDbType.Bit).Value = blnfldProductFrozen
                        End If
                        If Not blnfldProductExport.HasValue Then
                            .Add("@fldProductExport", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@fldProductExport", SqlDbType.Bit).Value = blnfldProductExport
                        End If
                        If strfldProductCustom4 Is Nothing Then
                            .Add("@fldProductCustom4", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustom4", SqlDbType.VarChar).Value = strfldProductCustom4
                        End If
                        If strfldProductCustom5 Is Nothing Then
                            .Add("@fldProductCustom5", SqlDbType.VarChar).Value = DBNull.Value
                        Else
                            .Add("@fldProductCustom5", SqlDbType.VarChar).Value = strfldProductCustom5
                        End If
                        ' ProductIsSynch and the columns after it have names without the fld
                        ' prefix, and their placeholders drop it too. A new column must use its
                        ' exact column spelling in both lists and in the Add call.
                        If Not blnProductIsSynch.HasValue Then
                            .Add("@ProductIsSynch", SqlDbType.Bit).Value = DBNull.Value
                        Else
                            .Add("@ProductIsSynch", SqlDbType.Bit).Value = blnProductIsSynch
                        End If
                        ' The label is sent as NVarChar, so any Unicode text in it survives. The
                        ' other text fields are sent as VarChar, which converts to the database
                        ' code page, and characters outside that code page are not guaranteed to
                        ' be stored as entered.
                        If strProductLabel Is Nothing Then
                            ' A label of Nothing becomes NULL, while an empty label is stored as
                            ' an empty NVarChar value.
                            .Add("@ProductLabel", SqlDbType.NVarChar).Value = DBNull.Value
                        Else
                            .Add("@ProductLabel", SqlDbType.NVarChar).Value = strProductLabel
                        End If
                        If Not decProductPrice2.HasValue Then
                            ' This is sent as Decimal rather than Money, unlike fldProductPrice.
                            ' With no precision or scale set, SqlClient takes both from the value,
                            ' so no four-place rounding happens in the parameter, and the column
                            ' type decides what is kept.
                            .Add("@ProductPrice2", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            ' Example: if the ProductPrice2 column has scale 2, a value of 19.999
                            ' reaches SQL Server with scale 3 and is rounded to 20.00 on
                            ' conversion, while 19.994 becomes 19.99. If the column has a larger
                            ' scale, the digits are kept as sent.
                            .Add("@ProductPrice2", SqlDbType.Decimal).Value = decProductPrice2
                        End If
                        If strProductPosForeColor Is Nothing Then
                            ' Char with no Size set takes its length from the value on each call.
                            ' If the column is fixed-length, shorter values come back padded with
                            ' trailing spaces, and readers comparing colour values must allow for
                            ' that.
                            .Add("@ProductPosForeColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            ' The colour text is stored as given. Nothing here checks its format
                            ' or length, so any string the caller builds reaches the column.
                            .Add("@ProductPosForeColor", SqlDbType.Char).Value = strProductPosForeColor
                        End If
                        ' Fore and back colours are independent arguments. Equal values, or one
                        ' set and the other NULL, are accepted.
                        If strProductPosBackColor Is Nothing Then
                            .Add("@ProductPosBackColor", SqlDbType.Char).Value = DBNull.Value
                        Else
                            .Add("@ProductPosBackColor", SqlDbType.Char).Value = strProductPosBackColor
                        End If
                        ' The POS sort order is not checked for duplicates here, so two products
                        ' can be stored with the same sort order value.
                        If Not intProductPosSortOrder.HasValue Then
                            .Add("@ProductPosSortOrder", SqlDbType.Int).Value = DBNull.Value
                        Else
                            .Add("@ProductPosSortOrder", SqlDbType.Int).Value = intProductPosSortOrder
                        End If
                        ' The minimum price uses the same Decimal handling as ProductPrice2. It is
                        ' stored as given and is not compared with any other price here.
                        If Not decProductMinPrice.HasValue Then
                            .Add("@ProductMinPrice", SqlDbType.Decimal).Value = DBNull.Value
                        Else
                            ' Example: a min price of 5 and a ProductPrice2 of 4 are both written
                            ' as given, leaving the minimum above the price, with no error.
                            .Add("@ProductMinPrice", SqlDbType.Decimal).Value = decProductMinPrice
                        End If


                    End With
                    ' The affected row count is not checked. A failed constraint, an over-long
                    ' string or an out-of-range number raises SqlException here, and the handler
                    ' below wraps it. Nothing is retried.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' This clause comes before the general one because VB tests Catch clauses in
                ' order, and the Exception clause would otherwise take the abort and wrap it. Here
                ' the abort is passed to the trace object, the same call the general handler
                ' makes, and it leaves with its own type.
                objperftrace.Exception(ex)
                ' A bare Throw rethrows the same exception object with its stack trace intact. The
                ' runtime would also raise a ThreadAbortException again at the end of this Catch
                ' block, so the abort carries on either way.
                Throw
            Catch ex As Exception
                ' Every other failure is logged and rethrown as ApplicationException, with the
                ' method and table in the message. The original exception stays as InnerException,
                ' so callers can still reach the SqlException and its error Number. The outer
                ' Using disposes the trace object after the throw leaves the Try.
                objperftrace.Exception(ex)
                ' Example: if ExecuteNonQuery fails with the message Timeout expired, the caller
                ' gets an ApplicationException whose message is clsDbProduct.Insert: Error
                ' inserting record to table "Product": Timeout expired. Only the text gains the
                ' prefix. The outer type is ApplicationException for every failure except a thread
                ' abort, so code that needs the kind of error must look at InnerException.
                Throw New ApplicationException( _
                               "clsDbProduct.Insert: " & _
                               "Error inserting record to table ""Product"": " & _
                               ex.Message, ex)
            End Try
        End Using
    End Sub


#End Region


End Class
