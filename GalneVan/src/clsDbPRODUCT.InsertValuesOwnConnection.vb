' Inserts one new row into the PRODUCT table from a long list of positional arguments, on a
' connection the method opens and disposes itself. The flow is fixed: build one parameterised
' INSERT statement, open a connection from g_strConnectionString, bind one parameter per column,
' execute once, then close. Nullable value-type arguments and String arguments are sent as SQL
' NULL when they are Nothing, while plain Long and Boolean arguments always send a real value. Any
' failure is passed to the trace object and rethrown, either unchanged for a thread abort or
' wrapped in an ApplicationException carrying the table name.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT

    ''' <summary>
    ''' Callers must pass every argument by position, and long runs of neighbouring parameters share
    ''' one type (many Nullable(Of Decimal), several Long grade IDs, several Strings). Two swapped
    ''' arguments of the same type still compile and quietly store each value in the other column,
    ''' so named arguments are the surest way to call or extend this method. Being Friend and
    ''' Shared, it is called on the class itself, only from inside the same assembly, and keeps no
    ''' state between calls. Nothing is returned, so the caller never learns any key the database
    ''' assigns to the new row.
    ''' </summary>
    Friend Shared Sub Insert( _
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
                            ByVal blnfldProductActive As Nullable(Of Boolean), _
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
                            ByVal decfldProductLevelWeight As Nullable(Of Decimal), _
                            ByVal decfldProductMaxLevel2 As Nullable(Of Decimal), _
                            ByVal dtfldProductLastWarning As Nullable(Of DateTime), _
                            ByVal blnfldProductTriger As Nullable(Of Boolean), _
                            ByVal blnfldProductNonInventory As Nullable(Of Boolean), _
                            ByVal dtfldProductLastPrint As Nullable(Of DateTime), _
                            ByVal strfldProductLevelDays2 As String, _
                            ByVal strfldProductLevelDays As String, _
                            ByVal decfldProductMaxLevel As Nullable(Of Decimal), _
                            ByVal decfldProductMinLevel2 As Nullable(Of Decimal), _
                            ByVal blnfldProductCounter As Nullable(Of Boolean), _
                            ByVal intfldProductShelfSize As Nullable(Of Integer), _
                            ByVal intfldProductPicked As Nullable(Of Integer), _
                            ByVal lngfldProductLocationID As Nullable(Of Long), _
                            ByVal strfldProductCustCode As String, _
                            ByVal decfldProductPackets As Nullable(Of Decimal), _
                            ByVal decfldProductPacked As Nullable(Of Decimal), _
                            ByVal strfldProductNutritionAllergens As String, _
                            ByVal strfldProductNutritionIngredients As String, _
                            ByVal decfldProductNutritionPotassium As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionSodium As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionSugars As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionCarbTotal As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionFat As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionProtein As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionEnergy As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionSize As Nullable(Of Decimal), _
                            ByVal decfldProductNutritionServes As Nullable(Of Decimal), _
                            ByVal lngfldProductCategoryID As Nullable(Of Long), _
                            ByVal decfldProductNutritionFatTotal As Nullable(Of Decimal), _
                            ByVal strfldProductCustom3 As String, _
                            ByVal strfldProductCustom2 As String, _
                            ByVal strfldProductCustom1 As String, _
                            ByVal strfldProductCustomText2 As String, _
                            ByVal strfldProductCustomText1 As String, _
                            ByVal decfldProductPackedWeight As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailCost As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice1 As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice2 As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice3 As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice4 As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice5 As Nullable(Of Decimal), _
                            ByVal decfldPriceRetailPrice6 As Nullable(Of Decimal), _
                            ByVal strfldProductRetailReadyDescription As String, _
                            ByVal strfldProductRetailReadyPackage As String, _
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
                            ByVal blnfldProductFrozen As Nullable(Of Boolean), _
                            ByVal blnfldProductExport As Nullable(Of Boolean), _
                            ByVal lngfldMSAShabuShabuGradeID As Long, _
                            ByVal lngfldMSAYakinikuGradeID As Long, _
                            ByVal blnProductIsSynch As Nullable(Of Boolean), _
                            ByVal strProductLabel As String, _
                            ByVal decProductMinPrice As Nullable(Of Decimal), _
                            ByVal decProductPrice2 As Nullable(Of Decimal), _
                            ByVal strfldProductCustom4 As String, _
                            ByVal strfldProductCustom5 As String, _
                            ByVal strProductPosForeColor As String, _
                            ByVal strProductPosBackColor As String, _
                            ByVal intProductPosSortOrder As Nullable(Of Integer))

        ' The Using block wraps the whole body, so the trace object is still in scope in both
        ' Catch blocks and is disposed when the method leaves, whether the insert succeeds or an
        ' exception propagates out.
        Using mt As New TraceObject

            ' Building the SQL text, opening the connection, binding parameters and executing all
            ' sit inside this one Try. A failure at any of these steps ends up in the same two
            ' Catch blocks below, so callers see one consistent exception shape whichever step
            ' failed.
            Try

                ' The column list and the VALUES list pair up strictly by position: the nth
                ' bracketed column receives the nth placeholder. Adding, removing or reordering a
                ' column means changing both lists in step, plus adding or removing the matching
                ' Parameters.Add call. Placeholders bind to parameters by name, not by the order
                ' of the Add calls, so each @name here must be spelled exactly as in its Add call.
                ' The square brackets only quote the identifiers. User values never enter this
                ' string; they travel only as parameters.
                Dim strSQL As String = "INSERT INTO [PRODUCT] ([fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder]) VALUES (@fldProductCode, @fldProductEANBarcode, @fldProductGeneralStatement, @fldProductDescription, @fldProductFixWeight, @fldProductMinWeight, @fldProductMaxWeight, @fldProductMSAGrade, @fldProductHungStyle, @fldMSAGrillGradeID, @fldMSACornGradeID, @fldMSARoastGradeID, @fldMSAStirFryGradeID, @fldMSASlowCookGradeID, @fldMSAThinSliceGradeID, @fldProductActive, @fldProductEnterPieces, @fldProductPrice, @fldProductUseExpiry, @fldProductTareWeight, @fldProductTypeID, @fldProductTax, @fldProductWeightBase, @fldSpecieCode, @fldProductPackage, @fldProductGrade, @fldProductAccountingCode, @fldProductMinLevel, @fldProductValue, @fldProductLevel, @fldProductPieces, @fldProductLevelWeight, @fldProductMaxLevel2, @fldProductLastWarning, @fldProductTriger, @fldProductNonInventory, @fldProductLastPrint, @fldProductLevelDays2, @fldProductLevelDays, @fldProductMaxLevel, @fldProductMinLevel2, @fldProductCounter, @fldProductShelfSize, @fldProductPicked, @fldProductLocationID, @fldProductCustCode, @fldProductPackets, @fldProductPacked, @fldProductNutritionAllergens, @fldProductNutritionIngredients, @fldProductNutritionPotassium, @fldProductNutritionSodium, @fldProductNutritionSugars, @fldProductNutritionCarbTotal, @fldProductNutritionFat, @fldProductNutritionProtein, @fldProductNutritionEnergy, @fldProductNutritionSize, @fldProductNutritionServes, @fldProductCategoryID, @fldProductNutritionFatTotal, @fldProductCustom3, @fldProductCustom2, @fldProductCustom1, @fldProductCustomText2, @fldProductCustomText1, @fldProductPackedWeight, @fldPriceRetailCost, @fldPriceRetailPrice1, @fldPriceRetailPrice2, @fldPriceRetailPrice3, @fldPriceRetailPrice4, @fldPriceRetailPrice5, @fldPriceRetailPrice6, @fldProductRetailReadyDescription, @fldProductRetailReadyPackage, @fldProductPickedTarget, @fldProductPickedTargetWeight, @fldProductRetailReadyFixWeight, @fldProductPiecesDependent, @fldPriceRetailPrice7, @fldPriceRetailPrice8, @fldPriceRetailPrice9, @fldPriceRetailPrice10, @fldProductHideReplenishment, @fldProductWarningDays, @fldProductFrozen, @fldProductExport, @fldMSAShabuShabuGradeID, @fldMSAYakinikuGradeID, @ProductIsSynch, @ProductLabel, @ProductMinPrice, @ProductPrice2, @fldProductCustom4, @fldProductCustom5, @ProductPosForeColor, @ProductPosBackColor, @ProductPosSortOrder)"

                ' Each call opens its own connection instead of borrowing one from the caller. As
                ' a result the insert commits on its own and does not join any SqlTransaction the
                ' caller holds on a different connection. With ADO.NET pooling, which is on by
                ' default, repeated calls normally reuse a pooled physical connection.
                Using sqlConnection1 As New SqlConnection(g_strConnectionString)
                    ' The connection must be open before ExecuteNonQuery runs. A bad connection
                    ' string or an unreachable server throws here, before any parameter is bound,
                    ' and that exception is wrapped by the general Catch below like any other
                    ' failure.
                    sqlConnection1.Open()

                    ' Disposing the command when this Using ends releases it before the connection
                    ' itself is closed and disposed, keeping the cleanup in inner-to-outer order.
                    Using cmd As New SqlCommand(strSQL, sqlConnection1)

                        ' CommandTimeout is counted in seconds, so the INSERT gets 5 seconds, well
                        ' below the library default of 30. If the server has not finished within
                        ' that time, for example while it waits on a lock held by another session,
                        ' SqlClient throws a timeout SqlException. The general Catch then wraps
                        ' that exception with the method and table name added in front.
                        cmd.CommandTimeout = 5
                        ' Unlike most String arguments, the product code has no Nothing check.
                        ' SqlClient treats a parameter whose Value is Nothing as not supplied, so
                        ' a Nothing code makes the whole INSERT fail rather than store NULL.
                        ' Callers therefore have to pass a real string. No Size is set, so the
                        ' parameter length is taken from the actual string length.
                        cmd.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                        ' The barcode is a plain Long, not a Nullable one, so this column can
                        ' never receive NULL through this method. A caller with no barcode passes
                        ' 0 and 0 is stored. A Long covers every BigInt value, so no overflow can
                        ' occur on the .NET side.
                        cmd.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = lngfldProductEANBarcode
                        ' Same precondition as the product code: a Nothing here leaves the
                        ' parameter without a value and the statement is rejected, so an empty
                        ' string is the only way to store "no text" through this argument.
                        cmd.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = strfldProductGeneralStatement
                        ' The description is bound without a Nothing check as well; as VarChar it
                        ' travels as non-Unicode text, and the parameter size follows the length
                        ' of the string passed.
                        cmd.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = strfldProductDescription

                        ' For a Nullable(Of T), "Is Nothing" is True exactly when HasValue is
                        ' False. The If/Else is needed because assigning Nothing to Value would
                        ' mark the parameter as not supplied and fail the command, whereas
                        ' DBNull.Value is sent as SQL NULL. Every nullable argument below follows
                        ' this same two-branch shape, and only one branch ever adds the parameter,
                        ' so no name is ever added twice.
                        If decfldProductFixWeight Is Nothing Then

                            ' The SQL money type stores values to four decimal places, so every
                            ' Money parameter in this method keeps weights, levels and nutrition
                            ' values at that precision, whatever the name of the column suggests.
                            cmd.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = DBNull.Value

                        Else

                            ' Assigning a Nullable that has a value to the Object-typed Value
                            ' property boxes the underlying Decimal, not the Nullable wrapper. For
                            ' example, 2.5D is sent as the money value 2.5000, and a value with
                            ' more than four decimal places cannot keep its extra digits in this
                            ' column.
                            cmd.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = decfldProductFixWeight

                        End If

                        ' The minimum weight is bound on its own. This method applies no check
                        ' that it is lower than the maximum weight or close to the fixed weight;
                        ' whatever the caller passes is stored as given.
                        If decfldProductMinWeight Is Nothing Then

                            cmd.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = decfldProductMinWeight

                        End If

                        ' The maximum weight follows the same rule: Nothing becomes NULL, and any
                        ' Decimal value, including zero or a negative number, is sent unchanged as
                        ' money.
                        If decfldProductMaxWeight Is Nothing Then

                            cmd.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = decfldProductMaxWeight

                        End If

                        ' SmallInt matches the .NET Short exactly (-32768 to 32767), so any value
                        ' that fits in the argument also fits the parameter and can never overflow
                        ' on the way in.
                        If shtfldProductMSAGrade Is Nothing Then

                            cmd.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = shtfldProductMSAGrade

                        End If

                        ' Only Nothing becomes NULL here. An empty string "" is not treated as
                        ' missing and is stored as an empty VarChar value. A caller that wants
                        ' NULL must pass Nothing, not String.Empty, and the same rule holds for
                        ' every String argument that has a Nothing check.
                        If strfldProductHungStyle Is Nothing Then

                            cmd.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = strfldProductHungStyle

                        End If

                        ' These six grade IDs are plain Long values with no Nothing branch, so
                        ' none of them can ever be NULL through this method. A caller with no
                        ' grade to record must pass some value, and 0 passed in is written as 0.
                        cmd.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = lngfldMSAGrillGradeID
                        cmd.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = lngfldMSACornGradeID
                        cmd.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = lngfldMSARoastGradeID
                        cmd.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = lngfldMSAStirFryGradeID
                        cmd.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = lngfldMSASlowCookGradeID
                        cmd.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = lngfldMSAThinSliceGradeID

                        ' A Nullable(Of Boolean) gives this flag three possible outcomes: Nothing
                        ' is stored as NULL, True as 1 and False as 0 in the Bit column.
                        If blnfldProductActive Is Nothing Then

                            cmd.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = blnfldProductActive

                        End If

                        ' This flag is a plain Boolean, so unlike the active flag above it is
                        ' always stored as 0 or 1 and never as NULL.
                        cmd.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = blnfldProductEnterPieces

                        ' The product price uses Money like the weights above, unlike the later
                        ' minimum price and second price, which use Decimal. The two SQL types can
                        ' accept values with different ranges and scales.
                        If decfldProductPrice Is Nothing Then

                            cmd.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = decfldProductPrice

                        End If

                        ' Like the pieces flag, the expiry flag is a non-nullable Boolean, so a
                        ' caller cannot leave it unset: False is written as 0.
                        cmd.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = blnfldProductUseExpiry

                        ' A tare weight of Nothing is stored as NULL, which is different from 0D,
                        ' which is stored as 0.0000. Code that reads this column cannot assume it
                        ' always holds a number.
                        If decfldProductTareWeight Is Nothing Then

                            cmd.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = decfldProductTareWeight

                        End If

                        ' An Integer maps directly to SQL Int, so any value of the argument fits.
                        ' Nothing becomes NULL rather than 0.
                        If intfldProductTypeID Is Nothing Then

                            cmd.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID

                        End If

                        ' The tax flag is three-state like the active flag: an unset Nullable is
                        ' stored as NULL, True as 1 and False as 0.
                        If blnfldProductTax Is Nothing Then

                            cmd.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = blnfldProductTax

                        End If

                        ' The weight-base flag follows the same three-state mapping; passing New
                        ' Nullable(Of Boolean)() and passing Nothing give the same result, a NULL
                        ' column value.
                        If blnfldProductWeightBase Is Nothing Then

                            cmd.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = blnfldProductWeightBase

                        End If

                        ' This code goes in as SmallInt like the MSA grade above, so only
                        ' Short-range values can even be passed in.
                        If shtfldSpecieCode Is Nothing Then

                            cmd.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = shtfldSpecieCode

                        End If

                        ' The package text is nullable: Nothing gives NULL, while any other
                        ' string, including an empty one, is stored as it is.
                        If strfldProductPackage Is Nothing Then

                            cmd.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = strfldProductPackage

                        End If

                        ' The grade string is stored separately from the numeric grade fields
                        ' above. This method keeps no link between the two and never checks one
                        ' against the other.
                        If strfldProductGrade Is Nothing Then

                            cmd.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = strfldProductGrade

                        End If

                        ' The accounting code follows the same Nothing-to-NULL rule. No trimming
                        ' or case change is applied before it is sent, so leading or trailing
                        ' spaces are stored as given.
                        If strfldProductAccountingCode Is Nothing Then

                            cmd.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = strfldProductAccountingCode

                        End If

                        ' The level and value fields from here on use Money, so stock quantities
                        ' are kept to four decimal places, just like prices.
                        If decfldProductMinLevel Is Nothing Then

                            cmd.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = decfldProductMinLevel

                        End If

                        ' A Nothing value gives NULL, and 0D gives an explicit zero; readers of
                        ' the row can tell the two cases apart.
                        If decfldProductValue Is Nothing Then

                            cmd.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = decfldProductValue

                        End If

                        ' Same Money mapping as the minimum level. The code sets up no relation
                        ' between the level, minimum level and maximum level arguments, and does
                        ' not check them against each other.
                        If decfldProductLevel Is Nothing Then

                            cmd.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = decfldProductLevel

                        End If

                        ' The piece count is a whole number (Int), unlike the Money-typed levels
                        ' around it, so fractional counts cannot be passed in through this
                        ' argument.
                        If intfldProductPieces Is Nothing Then

                            cmd.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = intfldProductPieces

                        End If

                        ' This weight is a Money value like the other weights, independent of the
                        ' piece count just above it.
                        If decfldProductLevelWeight Is Nothing Then

                            cmd.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = decfldProductLevelWeight

                        End If

                        ' The second maximum level is bound here, ahead of the first one, but the
                        ' order of the Add calls makes no difference because placeholders are
                        ' matched by name.
                        If decfldProductMaxLevel2 Is Nothing Then

                            cmd.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = decfldProductMaxLevel2

                        End If

                        ' SqlDbType.DateTime has a narrower range than .NET DateTime and a
                        ' precision of roughly three milliseconds. DateTime.MinValue, for
                        ' instance, lies outside the SQL range and makes the whole insert fail,
                        ' and sub-millisecond parts of a time are rounded away when stored.
                        If dtfldProductLastWarning Is Nothing Then

                            cmd.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = dtfldProductLastWarning

                        End If

                        ' This flag name is used exactly as spelled, both in the argument and in
                        ' the @fldProductTriger placeholder, and it has to stay identical in the
                        ' column list, the VALUES list and here.
                        If blnfldProductTriger Is Nothing Then

                            cmd.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = blnfldProductTriger

                        End If

                        ' The non-inventory flag follows the same three-state Bit mapping, so
                        ' NULL, 0 and 1 are all possible stored values.
                        If blnfldProductNonInventory Is Nothing Then

                            cmd.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = blnfldProductNonInventory

                        End If

                        ' The same DateTime range and precision limits apply to the last-print
                        ' time as to the last-warning time above.
                        If dtfldProductLastPrint Is Nothing Then

                            cmd.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = dtfldProductLastPrint

                        End If

                        ' The level-days values are passed as text, not as a number or a date.
                        ' Whatever string the caller builds is stored as it stands, and this
                        ' method does not parse or check it.
                        If strfldProductLevelDays2 Is Nothing Then

                            cmd.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = strfldProductLevelDays2

                        End If

                        ' The first level-days string is bound after the second one. That ordering
                        ' does no harm, since each parameter is matched only by its name.
                        If strfldProductLevelDays Is Nothing Then

                            cmd.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = strfldProductLevelDays

                        End If

                        ' The first maximum level gets the same Money mapping as the second;
                        ' Nothing gives NULL.
                        If decfldProductMaxLevel Is Nothing Then

                            cmd.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = decfldProductMaxLevel

                        End If

                        ' Together with MinLevel, MaxLevel and MaxLevel2 this completes the four
                        ' Money level bounds; none of them is compared with another before the
                        ' insert.
                        If decfldProductMinLevel2 Is Nothing Then

                            cmd.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = decfldProductMinLevel2

                        End If

                        ' The counter flag is another three-state Bit: Nothing gives NULL, True
                        ' gives 1 and False gives 0.
                        If blnfldProductCounter Is Nothing Then

                            cmd.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = blnfldProductCounter

                        End If

                        ' Shelf size is an Int. Nothing is stored as NULL and a negative number is
                        ' passed through unchanged.
                        If intfldProductShelfSize Is Nothing Then

                            cmd.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = intfldProductShelfSize

                        End If

                        ' The picked count is also an Int, kept separate from the Money-typed
                        ' packed quantities further down.
                        If intfldProductPicked Is Nothing Then

                            cmd.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = intfldProductPicked

                        End If

                        ' This location ID is a Nullable(Of Long), unlike the grade IDs, so it is
                        ' the one BigInt reference in this group that can be stored as NULL.
                        If lngfldProductLocationID Is Nothing Then

                            cmd.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID

                        End If

                        ' The customer code is an optional string: Nothing gives NULL, and any
                        ' other value is stored exactly as passed.
                        If strfldProductCustCode Is Nothing Then

                            cmd.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = strfldProductCustCode

                        End If

                        ' Packets is stored as Money rather than Int, so it can hold fractional
                        ' quantities to four decimal places, e.g. 1.5 is kept as 1.5000.
                        If decfldProductPackets Is Nothing Then

                            cmd.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = decfldProductPackets

                        End If

                        ' Packed uses the same Money mapping as packets; both are independent of
                        ' the Int-typed picked count.
                        If decfldProductPacked Is Nothing Then

                            cmd.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = decfldProductPacked

                        End If

                        ' VarChar sends the text as non-Unicode. Characters the server's code page
                        ' cannot represent may be replaced when stored, which matters for free
                        ' text such as allergens and ingredients. The label further down uses
                        ' NVarChar and keeps full Unicode text.
                        If strfldProductNutritionAllergens Is Nothing Then

                            cmd.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = strfldProductNutritionAllergens

                        End If

                        ' The ingredients text also uses VarChar with no Size set, so the
                        ' parameter length follows the string. A string longer than the column
                        ' definition is rejected by the server, and the general Catch wraps that
                        ' error.
                        If strfldProductNutritionIngredients Is Nothing Then

                            cmd.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = strfldProductNutritionIngredients

                        End If

                        ' Every nutrition quantity from here on is Money, so each one is stored to
                        ' four decimal places; a Nothing argument gives NULL, not zero.
                        If decfldProductNutritionPotassium Is Nothing Then

                            cmd.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = decfldProductNutritionPotassium

                        End If

                        ' Sodium follows the same Money mapping as the other nutrition values.
                        If decfldProductNutritionSodium Is Nothing Then

                            cmd.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = decfldProductNutritionSodium

                        End If

                        ' Sugars is another nutrition quantity; 0D and Nothing are stored
                        ' differently, as 0.0000 and as NULL.
                        If decfldProductNutritionSugars Is Nothing Then

                            cmd.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = decfldProductNutritionSugars

                        End If

                        ' Total carbohydrate is bound on its own. This method does not derive it
                        ' from, or compare it with, the sugars value.
                        If decfldProductNutritionCarbTotal Is Nothing Then

                            cmd.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = decfldProductNutritionCarbTotal

                        End If

                        ' This fat value and the separate total-fat value further down are two
                        ' independent parameters; neither is computed from the other here.
                        If decfldProductNutritionFat Is Nothing Then

                            cmd.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = decfldProductNutritionFat

                        End If

                        ' Protein uses the same nullable Money mapping.
                        If decfldProductNutritionProtein Is Nothing Then

                            cmd.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = decfldProductNutritionProtein

                        End If

                        ' The energy value gets the same treatment: Nothing gives NULL and a value
                        ' is sent as money.
                        If decfldProductNutritionEnergy Is Nothing Then

                            cmd.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = decfldProductNutritionEnergy

                        End If

                        ' The serving size is a Money value as well, so it can carry fractions to
                        ' four decimal places.
                        If decfldProductNutritionSize Is Nothing Then

                            cmd.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = decfldProductNutritionSize

                        End If

                        ' Serves is a Money field and not an integer, so a fractional value such
                        ' as 2.5 is accepted and stored as 2.5000.
                        If decfldProductNutritionServes Is Nothing Then

                            cmd.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = decfldProductNutritionServes

                        End If

                        ' The category ID is a nullable BigInt like the location ID, so a product
                        ' may be inserted with no category (NULL).
                        If lngfldProductCategoryID Is Nothing Then

                            cmd.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID

                        End If

                        ' Total fat is bound after the category ID, out of step with the other
                        ' nutrition values, which has no effect on the result because parameters
                        ' are matched by name.
                        If decfldProductNutritionFatTotal Is Nothing Then

                            cmd.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = decfldProductNutritionFatTotal

                        End If

                        ' The custom fields are bound in the order 3, 2, 1, the same order as the
                        ' column list; what counts is that each @name matches its Add call, not
                        ' the order of the calls.
                        If strfldProductCustom3 Is Nothing Then

                            cmd.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = strfldProductCustom3

                        End If

                        ' Custom field 2 follows the same optional VarChar mapping as custom field
                        ' 3.
                        If strfldProductCustom2 Is Nothing Then

                            cmd.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = strfldProductCustom2

                        End If

                        ' Custom field 1 follows the same optional VarChar mapping as the other
                        ' custom fields.
                        If strfldProductCustom1 Is Nothing Then

                            cmd.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = strfldProductCustom1

                        End If

                        ' The custom text fields use the same VarChar type as the custom fields;
                        ' Nothing gives NULL and an empty string stays empty.
                        If strfldProductCustomText2 Is Nothing Then

                            cmd.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = strfldProductCustomText2

                        End If

                        ' Custom text 1 follows the same rules as custom text 2 just above.
                        If strfldProductCustomText1 Is Nothing Then

                            cmd.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = strfldProductCustomText1

                        End If

                        ' The packed weight is Money, unlike the packed quantity, which is a count
                        ' of items stored as Money as well.
                        If decfldProductPackedWeight Is Nothing Then

                            cmd.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = decfldProductPackedWeight

                        End If

                        ' The retail cost and the retail prices below all map nullable Decimals to
                        ' Money, so each price level can be left unset (NULL) on its own.
                        If decfldPriceRetailCost Is Nothing Then

                            cmd.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = decfldPriceRetailCost

                        End If

                        ' Retail prices 1 to 6 are bound here and prices 7 to 10 further down,
                        ' matching where their columns sit in the INSERT list.
                        If decfldPriceRetailPrice1 Is Nothing Then

                            cmd.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = decfldPriceRetailPrice1

                        End If

                        ' Retail price 2 follows the same nullable Money mapping.
                        If decfldPriceRetailPrice2 Is Nothing Then

                            cmd.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = decfldPriceRetailPrice2

                        End If

                        ' Retail price 3 follows the same nullable Money mapping.
                        If decfldPriceRetailPrice3 Is Nothing Then

                            cmd.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = decfldPriceRetailPrice3

                        End If

                        ' Retail price 4 follows the same nullable Money mapping.
                        If decfldPriceRetailPrice4 Is Nothing Then

                            cmd.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = decfldPriceRetailPrice4

                        End If

                        ' Retail price 5 follows the same nullable Money mapping.
                        If decfldPriceRetailPrice5 Is Nothing Then

                            cmd.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = decfldPriceRetailPrice5

                        End If

                        ' Retail price 6 is the last of the first group of retail prices.
                        If decfldPriceRetailPrice6 Is Nothing Then

                            cmd.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = decfldPriceRetailPrice6

                        End If

                        ' The retail-ready description is a separate optional VarChar, independent
                        ' of the required description bound near the top.
                        If strfldProductRetailReadyDescription Is Nothing Then

                            cmd.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = strfldProductRetailReadyDescription

                        End If

                        ' The retail-ready package is stored apart from the general package
                        ' string, with the same Nothing-to-NULL rule.
                        If strfldProductRetailReadyPackage Is Nothing Then

                            cmd.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = strfldProductRetailReadyPackage

                        End If

                        ' The picked target is an Int count; its weight counterpart on the next
                        ' parameter is Money.
                        If intfldProductPickedTarget Is Nothing Then

                            cmd.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = intfldProductPickedTarget

                        End If

                        ' The target weight is Money, so it is stored to four decimal places.
                        If decfldProductPickedTargetWeight Is Nothing Then

                            cmd.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = decfldProductPickedTargetWeight

                        End If

                        ' The retail-ready fixed weight is independent of the fixed weight near
                        ' the top; each one is stored exactly as passed.
                        If decfldProductRetailReadyFixWeight Is Nothing Then

                            cmd.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = decfldProductRetailReadyFixWeight

                        End If

                        ' Unlike the pieces flag, which is a plain Boolean, this flag is nullable
                        ' and can therefore be stored as NULL.
                        If blnfldProductPiecesDependent Is Nothing Then

                            cmd.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = blnfldProductPiecesDependent

                        End If

                        ' Retail prices 7 to 10 come after several other columns in the SQL text.
                        ' Placing their Add calls here only mirrors that layout and has no effect
                        ' on the result.
                        If decfldPriceRetailPrice7 Is Nothing Then

                            cmd.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = decfldPriceRetailPrice7

                        End If

                        ' Retail price 8 follows the same nullable Money mapping.
                        If decfldPriceRetailPrice8 Is Nothing Then

                            cmd.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = decfldPriceRetailPrice8

                        End If

                        ' Retail price 9 follows the same nullable Money mapping.
                        If decfldPriceRetailPrice9 Is Nothing Then

                            cmd.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = decfldPriceRetailPrice9

                        End If

                        ' Retail price 10 is the last of the retail price levels; Nothing gives
                        ' NULL.
                        If decfldPriceRetailPrice10 Is Nothing Then

                            cmd.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = decfldPriceRetailPrice10

                        End If

                        ' The hide-replenishment flag is a three-state Bit like the other nullable
                        ' flags.
                        If blnfldProductHideReplenishment Is Nothing Then

                            cmd.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = blnfldProductHideReplenishment

                        End If

                        ' The warning-day count is an Int; a Nothing argument is stored as NULL
                        ' rather than 0.
                        If intfldProductWarningDays Is Nothing Then

                            cmd.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = intfldProductWarningDays

                        End If

                        ' The frozen flag follows the same three-state Bit mapping.
                        If blnfldProductFrozen Is Nothing Then

                            cmd.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = blnfldProductFrozen

                        End If

                        ' The export flag follows the same three-state Bit mapping.
                        If blnfldProductExport Is Nothing Then

                            cmd.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = blnfldProductExport

                        End If

                        ' These two grade IDs are plain Longs like the six near the top, so they
                        ' too always receive a value and can never be NULL.
                        cmd.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = lngfldMSAShabuShabuGradeID
                        cmd.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = lngfldMSAYakinikuGradeID

                        ' From here the column and placeholder names drop the fld prefix
                        ' (ProductIsSynch and so on). Each parameter name must still match its
                        ' placeholder exactly, or the insert fails because a parameter is missing.
                        If blnProductIsSynch Is Nothing Then

                            cmd.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = blnProductIsSynch

                        End If

                        ' This is the only parameter bound as NVarChar, so the label keeps any
                        ' Unicode characters that the VarChar fields above might not be able to
                        ' store.
                        If strProductLabel Is Nothing Then

                            cmd.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = strProductLabel

                        End If

                        ' The minimum price uses SqlDbType.Decimal rather than Money. Precision
                        ' and Scale are not set, so SqlClient takes them from each value it sends;
                        ' whether a value fits is then decided by the column definition.
                        If decProductMinPrice Is Nothing Then

                            cmd.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = decProductMinPrice

                        End If

                        ' The second price uses the same Decimal mapping as the minimum price,
                        ' separate from the Money-typed price near the top.
                        If decProductPrice2 Is Nothing Then

                            cmd.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = decProductPrice2

                        End If

                        ' Custom fields 4 and 5 follow the same optional VarChar mapping as custom
                        ' fields 1 to 3.
                        If strfldProductCustom4 Is Nothing Then

                            cmd.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = strfldProductCustom4

                        End If

                        ' Custom field 5 follows the same optional VarChar mapping.
                        If strfldProductCustom5 Is Nothing Then

                            cmd.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = strfldProductCustom5

                        End If

                        ' The colour strings are bound as fixed-length Char with no Size set, so
                        ' the length sent follows the string passed; how shorter values are padded
                        ' depends on the column definition.
                        If strProductPosForeColor Is Nothing Then

                            cmd.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = strProductPosForeColor

                        End If

                        ' The background colour uses the same Char mapping as the foreground
                        ' colour; Nothing gives NULL.
                        If strProductPosBackColor Is Nothing Then

                            cmd.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = strProductPosBackColor

                        End If

                        ' The sort order is an Int; Nothing is stored as NULL rather than 0, so
                        ' readers of the row must handle a missing order.
                        If intProductPosSortOrder Is Nothing Then

                            cmd.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = DBNull.Value

                        Else

                            cmd.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = intProductPosSortOrder

                        End If

                        ' ExecuteNonQuery returns the number of rows affected, which is discarded
                        ' here. If the server rejects the row, for example on a constraint or key
                        ' violation, a type mismatch or the 5-second timeout, a SqlException is
                        ' thrown and the general Catch wraps it. No row is then reported as
                        ' inserted.
                        cmd.ExecuteNonQuery()
                    End Using

                    ' Close returns the connection to the pool straight after the insert; the End
                    ' Using that follows would also close it through Dispose, so leaving the Using
                    ' by an exception still releases the connection.
                    sqlConnection1.Close()
                End Using

            Catch exThread As System.Threading.ThreadAbortException
                ' This Catch must come before the general one, because ThreadAbortException also
                ' derives from Exception and would otherwise be caught and wrapped there. The
                ' abort is handed to the trace object unchanged.
                mt.Exception(exThread)
                ' A bare Throw rethrows the same exception object with its original stack trace,
                ' so a thread abort is never turned into an ApplicationException.
                Throw
            Catch ex As Exception
                ' Every other failure, including SqlException, connection errors and parameter
                ' errors, is passed to the trace object before it is wrapped.
                mt.Exception(ex)
                ' The wrapped message puts a fixed prefix in front of the original text. For
                ' example, an inner message "Timeout expired." becomes: clsDbPRODUCT.Insert: Error
                ' inserting record to table "PRODUCT": Timeout expired. The original exception is
                ' kept as InnerException, so callers can still check for a SqlException and read
                ' its error number.
                Throw New ApplicationException("clsDbPRODUCT.Insert: Error inserting record to table ""PRODUCT"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

End Class
