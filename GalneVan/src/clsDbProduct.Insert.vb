Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProduct

#Region "Insert"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' This method inserts a record in the Product table. This method will raise an
    ''' error if such a record is already present.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Friend Shared Sub Insert(ByVal strfldProductCode As String, ByVal lngfldProductEANBarcode As Long, ByVal strfldProductGeneralStatement As String, ByVal strfldProductDescription As String, ByVal decfldProductFixWeight As System.Nullable(Of Decimal), ByVal decfldProductMinWeight As System.Nullable(Of Decimal), ByVal decfldProductMaxWeight As System.Nullable(Of Decimal), ByVal shtfldProductMSAGrade As System.Nullable(Of Int16), ByVal strfldProductHungStyle As String, ByVal lngfldMSAGrillGradeID As Long, ByVal lngfldMSACornGradeID As Long, ByVal lngfldMSARoastGradeID As Long, ByVal lngfldMSAStirFryGradeID As Long, ByVal lngfldMSASlowCookGradeID As Long, ByVal lngfldMSAThinSliceGradeID As Long, ByVal blnfldProductActive As Boolean, ByVal blnfldProductEnterPieces As Boolean, ByVal decfldProductPrice As System.Nullable(Of Decimal), ByVal blnfldProductUseExpiry As Boolean, ByVal decfldProductTareWeight As System.Nullable(Of Decimal), ByVal intfldProductTypeID As System.Nullable(Of Integer), ByVal blnfldProductTax As System.Nullable(Of Boolean), ByVal blnfldProductWeightBase As System.Nullable(Of Boolean), ByVal shtfldSpecieCode As System.Nullable(Of Int16), ByVal strfldProductPackage As String, ByVal strfldProductGrade As String, ByVal strfldProductAccountingCode As String, ByVal decfldProductMinLevel As System.Nullable(Of Decimal), ByVal decfldProductValue As System.Nullable(Of Decimal), ByVal decfldProductLevel As System.Nullable(Of Decimal), ByVal intfldProductPieces As System.Nullable(Of Integer), ByVal decfldProductMinLevel2 As System.Nullable(Of Decimal), ByVal decfldProductMaxLevel As System.Nullable(Of Decimal), ByVal strfldProductLevelDays As String, ByVal strfldProductLevelDays2 As String, ByVal dtfldProductLastPrint As System.Nullable(Of DateTime), ByVal blnfldProductTriger As System.Nullable(Of Boolean), ByVal dtfldProductLastWarning As System.Nullable(Of DateTime), ByVal decfldProductMaxLevel2 As System.Nullable(Of Decimal), ByVal decfldProductLevelWeight As System.Nullable(Of Decimal), ByVal blnfldProductCounter As System.Nullable(Of Boolean), ByVal intfldProductShelfSize As System.Nullable(Of Integer), ByVal intfldProductPicked As System.Nullable(Of Integer), ByVal lngfldProductLocationID As System.Nullable(Of Long), ByVal strfldProductCustCode As String, ByVal blnfldProductNonInventory As System.Nullable(Of Boolean), ByVal decfldProductPackets As System.Nullable(Of Decimal), ByVal decfldProductPacked As System.Nullable(Of Decimal), ByVal decfldProductPackedWeight As System.Nullable(Of Decimal), ByVal strfldProductNutritionAllergens As String, ByVal strfldProductNutritionIngredients As String, ByVal decfldProductNutritionPotassium As System.Nullable(Of Decimal), ByVal decfldProductNutritionSodium As System.Nullable(Of Decimal), ByVal decfldProductNutritionSugars As System.Nullable(Of Decimal), ByVal decfldProductNutritionCarbTotal As System.Nullable(Of Decimal), ByVal decfldProductNutritionFat As System.Nullable(Of Decimal), ByVal decfldProductNutritionFatTotal As System.Nullable(Of Decimal), ByVal decfldProductNutritionProtein As System.Nullable(Of Decimal), ByVal decfldProductNutritionEnergy As System.Nullable(Of Decimal), ByVal decfldProductNutritionSize As System.Nullable(Of Decimal), ByVal decfldProductNutritionServes As System.Nullable(Of Decimal), ByVal lngfldProductCategoryID As System.Nullable(Of Long), ByVal strfldProductCustom1 As String, ByVal strfldProductCustom2 As String, ByVal strfldProductCustom3 As String, ByVal strfldProductCustomText1 As String, ByVal strfldProductCustomText2 As String, ByVal strfldProductRetailReadyPackage As String, ByVal decfldPriceRetailCost As System.Nullable(Of Decimal), ByVal decfldPriceRetailPrice1 As System.Nullable(Of Decimal), ByVal decfldPriceRetailPrice2 As System.Nullable(Of Decimal), ByVal decfldPriceRetailPrice3 As System.Nullable(Of Decimal), ByVal decfldPriceRetailPrice4 As System.Nullable(Of Decimal), ByVal decfldPriceRetailPrice5 As System.Nullable(Of Decimal), ByVal decfldPriceRetailPrice6 As System.Nullable(Of Decimal), ByVal strfldProductRetailReadyDescription As String, ByVal intfldProductPickedTarget As System.Nullable(Of Integer), ByVal decfldProductPickedTargetWeight As System.Nullable(Of Decimal), ByVal decfldProductRetailReadyFixWeight As System.Nullable(Of Decimal), ByVal blnfldProductPiecesDependent As System.Nullable(Of Boolean), ByVal decfldPriceRetailPrice7 As System.Nullable(Of Decimal), ByVal decfldPriceRetailPrice8 As System.Nullable(Of Decimal), ByVal decfldPriceRetailPrice9 As System.Nullable(Of Decimal), ByVal decfldPriceRetailPrice10 As System.Nullable(Of Decimal), ByVal blnfldProductHideReplenishment As System.Nullable(Of Boolean), ByVal intfldProductWarningDays As System.Nullable(Of Integer), ByVal lngfldMSAShabuShabuGradeID As Long, ByVal lngfldMSAYakinikuGradeID As Long, ByVal blnfldProductFrozen As System.Nullable(Of Boolean), ByVal blnfldProductExport As System.Nullable(Of Boolean), ByVal strfldProductCustom4 As String, ByVal strfldProductCustom5 As String, ByVal blnProductIsSynch As System.Nullable(Of Boolean), ByVal strProductLabel As String, ByVal decProductPrice2 As System.Nullable(Of Decimal), ByVal strProductPosForeColor As String, ByVal strProductPosBackColor As String, ByVal intProductPosSortOrder As System.Nullable(Of Integer), ByVal decProductMinPrice As System.Nullable(Of Decimal))

        ' Inserts one Product row from 99 arguments, one per column. The trace object is disposed
        ' only after both Catch blocks have run, so a failure is passed to it while it is still
        ' open. Nothing is returned: success means no exception was thrown.
        Using poTrace As New modPerformance.TraceObject()
            ' Building the text, opening the connection, binding, executing and disposing the
            ' command all happen inside this Try, so any exception from those steps reaches one of
            ' the two Catch blocks below. Nothing is retried, so one call makes at most one insert
            ' attempt against the database.
            Try

                ' The statement text is fixed and every value travels as a parameter, so no
                ' argument text becomes part of the SQL.
                Dim strSql As String
                ' The statement is built by appending constant pieces to one string, so its text
                ' is identical on every call and only the bound values change from one insert to
                ' the next. Each piece ends with a comma and a space so that the next column name
                ' can be appended directly.
                strSql = "INSERT INTO [Product] "
                ' Square brackets quote every column name, so each is read as an identifier even
                ' if it matched a reserved word. The same bracket style has to be kept for any
                ' column added to this list.
                strSql += "([fldProductCode], "
                ' The barcode column is filled from a plain Long rather than a nullable one, so
                ' every row inserted through this method carries a barcode number, with zero when
                ' the caller had none.
                strSql += "[fldProductEANBarcode], "
                ' General statement and description are text columns whose arguments are not
                ' tested for Nothing when bound, so unlike the later text columns they cannot be
                ' set to NULL through this method.
                strSql += "[fldProductGeneralStatement], "
                strSql += "[fldProductDescription], "
                ' Fixed, minimum and maximum weight are three independent nullable money columns.
                ' A row can carry a fixed weight with no range, a range with no fixed weight, or
                ' all three NULL.
                strSql += "[fldProductFixWeight], "
                strSql += "[fldProductMinWeight], "
                strSql += "[fldProductMaxWeight], "
                ' The grade column here is smallint and nullable, unlike the grade-ID columns that
                ' follow, which are bigint and have no null form.
                strSql += "[fldProductMSAGrade], "
                strSql += "[fldProductHungStyle], "
                ' These six grade-ID columns, and the two placed much further down, are the only
                ' numeric arguments besides the barcode that have no null form, so every inserted
                ' row carries a number in each of them.
                strSql += "[fldMSAGrillGradeID], "
                strSql += "[fldMSACornGradeID], "
                strSql += "[fldMSARoastGradeID], "
                strSql += "[fldMSAStirFryGradeID], "
                strSql += "[fldMSASlowCookGradeID], "
                strSql += "[fldMSAThinSliceGradeID], "
                ' Active and enter-pieces are filled from plain Booleans, so a new row is given a
                ' definite true or false for each and never an unknown state.
                strSql += "[fldProductActive], "
                strSql += "[fldProductEnterPieces], "
                ' Price sits between the enter-pieces and use-expiry flags in both lists, so a
                ' price value appears between two bit columns when comparing positions.
                strSql += "[fldProductPrice], "
                strSql += "[fldProductUseExpiry], "
                strSql += "[fldProductTareWeight], "
                ' Type ID and specie code are nullable whole numbers of different widths: int for
                ' the type and smallint for the specie code, matching the parameter types chosen
                ' when they are bound.
                strSql += "[fldProductTypeID], "
                strSql += "[fldProductTax], "
                strSql += "[fldProductWeightBase], "
                ' The specie code is bound as smallint, so its argument type already limits it to
                ' the smallint range before it reaches the server.
                strSql += "[fldSpecieCode], "
                strSql += "[fldProductPackage], "
                strSql += "[fldProductGrade], "
                strSql += "[fldProductAccountingCode], "
                ' Stock-level columns follow: two minimum levels, two maximum levels, a current
                ' level and a level weight, all nullable money, plus two day strings stored as
                ' text. No relation between any minimum and maximum is enforced by this method.
                strSql += "[fldProductMinLevel], "
                strSql += "[fldProductValue], "
                strSql += "[fldProductLevel], "
                strSql += "[fldProductPieces], "
                strSql += "[fldProductMinLevel2], "
                strSql += "[fldProductMaxLevel], "
                strSql += "[fldProductLevelDays], "
                strSql += "[fldProductLevelDays2], "
                ' Last print and last warning are the only two date columns. Each comes from a
                ' nullable DateTime, so a caller with no date passes Nothing and the column
                ' receives NULL.
                strSql += "[fldProductLastPrint], "
                strSql += "[fldProductTriger], "
                strSql += "[fldProductLastWarning], "
                strSql += "[fldProductMaxLevel2], "
                strSql += "[fldProductLevelWeight], "
                strSql += "[fldProductCounter], "
                ' Shelf size and picked count are nullable int columns; whole numbers only, so a
                ' fractional count cannot be passed in through these arguments.
                strSql += "[fldProductShelfSize], "
                strSql += "[fldProductPicked], "
                ' Location ID is filled from a nullable Long and bound as bigint; whether the
                ' number refers to an existing location is left to the database, since this method
                ' performs no lookup.
                strSql += "[fldProductLocationID], "
                strSql += "[fldProductCustCode], "
                strSql += "[fldProductNonInventory], "
                ' Packets, packed and packed weight are all money columns, so even the counts
                ' among them can hold fractional values such as 2.5.
                strSql += "[fldProductPackets], "
                strSql += "[fldProductPacked], "
                strSql += "[fldProductPackedWeight], "
                ' Two nutrition text columns for allergens and ingredients come first, followed by
                ' ten numeric nutrition columns. Each numeric one is independently nullable money.
                strSql += "[fldProductNutritionAllergens], "
                strSql += "[fldProductNutritionIngredients], "
                strSql += "[fldProductNutritionPotassium], "
                strSql += "[fldProductNutritionSodium], "
                strSql += "[fldProductNutritionSugars], "
                strSql += "[fldProductNutritionCarbTotal], "
                strSql += "[fldProductNutritionFat], "
                strSql += "[fldProductNutritionFatTotal], "
                strSql += "[fldProductNutritionProtein], "
                strSql += "[fldProductNutritionEnergy], "
                strSql += "[fldProductNutritionSize], "
                strSql += "[fldProductNutritionServes], "
                strSql += "[fldProductCategoryID], "
                ' Custom 1 to 3 and the two custom text columns are free text bound as varchar.
                ' Custom 4 and 5 are listed much later, after the export flag, so their
                ' placeholders must be matched at that later position.
                strSql += "[fldProductCustom1], "
                strSql += "[fldProductCustom2], "
                strSql += "[fldProductCustom3], "
                strSql += "[fldProductCustomText1], "
                strSql += "[fldProductCustomText2], "
                ' The retail-ready package and retail-ready description are separated in both
                ' lists by the retail cost and six prices, so they do not sit next to each other
                ' when checking positions.
                strSql += "[fldProductRetailReadyPackage], "
                ' Retail cost and the ten retail prices are split into two runs: cost and prices 1
                ' to 6 here, prices 7 to 10 after the pieces-dependent column. All eleven are
                ' nullable money.
                strSql += "[fldPriceRetailCost], "
                strSql += "[fldPriceRetailPrice1], "
                strSql += "[fldPriceRetailPrice2], "
                strSql += "[fldPriceRetailPrice3], "
                strSql += "[fldPriceRetailPrice4], "
                strSql += "[fldPriceRetailPrice5], "
                strSql += "[fldPriceRetailPrice6], "
                strSql += "[fldProductRetailReadyDescription], "
                ' Picked target is an int count, while picked target weight next to it is money,
                ' so a whole-number target and a fractional weight target can be stored side by
                ' side.
                strSql += "[fldProductPickedTarget], "
                strSql += "[fldProductPickedTargetWeight], "
                strSql += "[fldProductRetailReadyFixWeight], "
                strSql += "[fldProductPiecesDependent], "
                ' Retail prices 7 to 10 continue the run interrupted after price 6; comparing
                ' positions here means counting past the five columns in between.
                strSql += "[fldPriceRetailPrice7], "
                strSql += "[fldPriceRetailPrice8], "
                strSql += "[fldPriceRetailPrice9], "
                strSql += "[fldPriceRetailPrice10], "
                ' Hide-replenishment is a nullable flag and warning days a nullable int, so either
                ' can be left NULL independently of the other.
                strSql += "[fldProductHideReplenishment], "
                strSql += "[fldProductWarningDays], "
                ' The last two grade IDs are placed here, apart from the first six, so the
                ' position pairing for them must be checked at this spot rather than next to the
                ' other grade columns.
                strSql += "[fldMSAShabuShabuGradeID], "
                strSql += "[fldMSAYakinikuGradeID], "
                strSql += "[fldProductFrozen], "
                strSql += "[fldProductExport], "
                strSql += "[fldProductCustom4], "
                strSql += "[fldProductCustom5], "
                ' From here to the end the column names have no fld prefix. In all 99 pairs the
                ' placeholder is simply the column name after an at sign, so these seven
                ' placeholders drop the prefix too.
                strSql += "[ProductIsSynch], "
                strSql += "[ProductLabel], "
                strSql += "[ProductPrice2], "
                strSql += "[ProductPosForeColor], "
                strSql += "[ProductPosBackColor], "
                strSql += "[ProductPosSortOrder], "
                ' The closing parenthesis ends the column list, and the trailing space keeps the
                ' VALUES keyword, appended next, apart from it.
                strSql += "[ProductMinPrice]) "
                ' Each placeholder sits at the same position as its column in the list above. With
                ' 99 columns and 99 placeholders, the first column takes @fldProductCode and the
                ' last takes @ProductMinPrice. A new column has to be added in four places
                ' together: the signature, the column list, this list and a parameter below. If
                ' the counts differ the server rejects the statement. If they match but a pair is
                ' shifted, values are silently written into the wrong columns.
                strSql += "VALUES (@fldProductCode, "
                ' Placeholders follow in the same order as the columns, one per line, so the two
                ' lists can be compared line for line to spot a missing or extra entry.
                strSql += "@fldProductEANBarcode, "
                strSql += "@fldProductGeneralStatement, "
                strSql += "@fldProductDescription, "
                strSql += "@fldProductFixWeight, "
                strSql += "@fldProductMinWeight, "
                strSql += "@fldProductMaxWeight, "
                strSql += "@fldProductMSAGrade, "
                strSql += "@fldProductHungStyle, "
                strSql += "@fldMSAGrillGradeID, "
                strSql += "@fldMSACornGradeID, "
                strSql += "@fldMSARoastGradeID, "
                strSql += "@fldMSAStirFryGradeID, "
                strSql += "@fldMSASlowCookGradeID, "
                strSql += "@fldMSAThinSliceGradeID, "
                strSql += "@fldProductActive, "
                strSql += "@fldProductEnterPieces, "
                strSql += "@fldProductPrice, "
                strSql += "@fldProductUseExpiry, "
                strSql += "@fldProductTareWeight, "
                strSql += "@fldProductTypeID, "
                strSql += "@fldProductTax, "
                strSql += "@fldProductWeightBase, "
                strSql += "@fldSpecieCode, "
                strSql += "@fldProductPackage, "
                strSql += "@fldProductGrade, "
                strSql += "@fldProductAccountingCode, "
                strSql += "@fldProductMinLevel, "
                strSql += "@fldProductValue, "
                strSql += "@fldProductLevel, "
                strSql += "@fldProductPieces, "
                strSql += "@fldProductMinLevel2, "
                strSql += "@fldProductMaxLevel, "
                strSql += "@fldProductLevelDays, "
                strSql += "@fldProductLevelDays2, "
                strSql += "@fldProductLastPrint, "
                strSql += "@fldProductTriger, "
                strSql += "@fldProductLastWarning, "
                strSql += "@fldProductMaxLevel2, "
                strSql += "@fldProductLevelWeight, "
                strSql += "@fldProductCounter, "
                strSql += "@fldProductShelfSize, "
                strSql += "@fldProductPicked, "
                strSql += "@fldProductLocationID, "
                strSql += "@fldProductCustCode, "
                strSql += "@fldProductNonInventory, "
                strSql += "@fldProductPackets, "
                strSql += "@fldProductPacked, "
                strSql += "@fldProductPackedWeight, "
                strSql += "@fldProductNutritionAllergens, "
                strSql += "@fldProductNutritionIngredients, "
                strSql += "@fldProductNutritionPotassium, "
                strSql += "@fldProductNutritionSodium, "
                strSql += "@fldProductNutritionSugars, "
                strSql += "@fldProductNutritionCarbTotal, "
                strSql += "@fldProductNutritionFat, "
                strSql += "@fldProductNutritionFatTotal, "
                strSql += "@fldProductNutritionProtein, "
                strSql += "@fldProductNutritionEnergy, "
                strSql += "@fldProductNutritionSize, "
                strSql += "@fldProductNutritionServes, "
                strSql += "@fldProductCategoryID, "
                strSql += "@fldProductCustom1, "
                strSql += "@fldProductCustom2, "
                strSql += "@fldProductCustom3, "
                strSql += "@fldProductCustomText1, "
                strSql += "@fldProductCustomText2, "
                strSql += "@fldProductRetailReadyPackage, "
                strSql += "@fldPriceRetailCost, "
                strSql += "@fldPriceRetailPrice1, "
                strSql += "@fldPriceRetailPrice2, "
                strSql += "@fldPriceRetailPrice3, "
                strSql += "@fldPriceRetailPrice4, "
                strSql += "@fldPriceRetailPrice5, "
                strSql += "@fldPriceRetailPrice6, "
                strSql += "@fldProductRetailReadyDescription, "
                strSql += "@fldProductPickedTarget, "
                strSql += "@fldProductPickedTargetWeight, "
                strSql += "@fldProductRetailReadyFixWeight, "
                strSql += "@fldProductPiecesDependent, "
                strSql += "@fldPriceRetailPrice7, "
                strSql += "@fldPriceRetailPrice8, "
                strSql += "@fldPriceRetailPrice9, "
                strSql += "@fldPriceRetailPrice10, "
                strSql += "@fldProductHideReplenishment, "
                strSql += "@fldProductWarningDays, "
                strSql += "@fldMSAShabuShabuGradeID, "
                strSql += "@fldMSAYakinikuGradeID, "
                strSql += "@fldProductFrozen, "
                strSql += "@fldProductExport, "
                strSql += "@fldProductCustom4, "
                strSql += "@fldProductCustom5, "
                strSql += "@ProductIsSynch, "
                strSql += "@ProductLabel, "
                strSql += "@ProductPrice2, "
                strSql += "@ProductPosForeColor, "
                strSql += "@ProductPosBackColor, "
                strSql += "@ProductPosSortOrder, "
                ' The last placeholder closes the VALUES list with a parenthesis and no trailing
                ' comma; a comma left here would make the statement invalid and every call would
                ' fail when it executes.
                strSql += "@ProductMinPrice)"

                ' A new connection is made from the shared connection string on every call. Using
                ' disposes it when the block ends, even if binding or execution throws.
                Using poConn As New SqlConnection(g_strConnectionString)
                    ' The connection must be open before ExecuteNonQuery runs. The connection
                    ' string is read from the shared variable at each call, so a change made
                    ' between calls is used by the next insert. If the server cannot be reached or
                    ' the login is refused, Open throws and control goes to the general Catch
                    ' before any parameter is bound.
                    poConn.Open()

                    ' The command is tied to this connection and disposed at its own End Using,
                    ' before the connection is closed. No transaction is attached to the command
                    ' here.
                    Using poCmd As New SqlCommand(strSql, poConn)
                        ' Sixty seconds instead of the SqlCommand default of thirty. A slower
                        ' insert raises a timeout, which reaches the caller as the wrapped
                        ' ApplicationException.
                        poCmd.CommandTimeout = 60

                        ' Parameters are matched to placeholders by name, not by position, so the
                        ' order of the Add calls does not matter. Each name must equal its
                        ' placeholder exactly, or the server reports an undeclared variable. Code,
                        ' general statement and description are bound without a Nothing check, so
                        ' Nothing in any of them is treated as a parameter not supplied and the
                        ' insert fails.
                        poCmd.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                        ' The barcode is bound as bigint from a Long, so it is kept as a number
                        ' and leading zeros are not stored. For example, the 13-digit code
                        ' 0012345678905 is saved as 12345678905. It has no null form: a caller
                        ' that never set it passes 0, and 0 is written.
                        poCmd.Parameters.Add("@fldProductEANBarcode", SqlDbType.BigInt).Value = lngfldProductEANBarcode
                        ' General statement is bound as varchar like the code. An empty string is
                        ' accepted and written as empty text, while Nothing stops the insert as
                        ' described above.
                        poCmd.Parameters.Add("@fldProductGeneralStatement", SqlDbType.VarChar).Value = strfldProductGeneralStatement
                        ' Description follows the same rule as the general statement: empty text
                        ' is written, Nothing is not.
                        poCmd.Parameters.Add("@fldProductDescription", SqlDbType.VarChar).Value = strfldProductDescription
                        ' Every nullable argument is tested for Nothing and bound as DBNull.Value,
                        ' which writes SQL NULL. An empty Nullable assigned straight to Value
                        ' boxes to Nothing, and SqlClient treats a parameter whose Value is
                        ' Nothing as not supplied, so the whole insert would fail. A missing
                        ' weight is therefore stored as NULL, never as zero.
                        If (decfldProductFixWeight Is Nothing) Then
                            ' Weights, prices, stock levels, packet counts and nutrition values
                            ' are all bound as money. Money keeps four decimal places, so 1.25 is
                            ' stored as given but 0.12345 cannot keep its fifth decimal. A value
                            ' beyond the money range makes the insert fail.
                            poCmd.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' A filled Nullable(Of Decimal) boxes to its plain Decimal, so the
                            ' parameter receives the number itself; for example 2.5 arrives as the
                            ' Decimal 2.5.
                            poCmd.Parameters.Add("@fldProductFixWeight", SqlDbType.Money).Value = decfldProductFixWeight
                        End If

                        ' No check ties the minimum weight to the maximum or to the fixed weight.
                        ' A minimum of 5 and a maximum of 3 are written exactly as given.
                        If (decfldProductMinWeight Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductMinWeight", SqlDbType.Money).Value = decfldProductMinWeight
                        End If

                        ' The maximum weight is handled like the minimum: Nothing becomes NULL and
                        ' any other value is written as money.
                        If (decfldProductMaxWeight Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductMaxWeight", SqlDbType.Money).Value = decfldProductMaxWeight
                        End If

                        ' Int16 maps directly to smallint, so any value the argument can hold fits
                        ' the parameter.
                        If (shtfldProductMSAGrade Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = System.DBNull.Value
                        Else
                            ' A filled Int16 boxes to Short and is sent as smallint. Negative
                            ' values are not rejected here; for example -1 is written as -1.
                            poCmd.Parameters.Add("@fldProductMSAGrade", SqlDbType.SmallInt).Value = shtfldProductMSAGrade
                        End If

                        ' For optional text, only Nothing becomes NULL. An empty string is written
                        ' as it is, so NULL and empty stay distinguishable in the table.
                        If (strfldProductHungStyle Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            ' Hung style text is sent as given. No trimming happens, so leading or
                            ' trailing spaces in the argument reach the column unchanged.
                            poCmd.Parameters.Add("@fldProductHungStyle", SqlDbType.VarChar).Value = strfldProductHungStyle
                        End If

                        ' The six grade IDs are plain Long with no null form. Whatever the caller
                        ' passes is written, including 0, and these columns never receive NULL
                        ' from this method.
                        poCmd.Parameters.Add("@fldMSAGrillGradeID", SqlDbType.BigInt).Value = lngfldMSAGrillGradeID
                        poCmd.Parameters.Add("@fldMSACornGradeID", SqlDbType.BigInt).Value = lngfldMSACornGradeID
                        poCmd.Parameters.Add("@fldMSARoastGradeID", SqlDbType.BigInt).Value = lngfldMSARoastGradeID
                        poCmd.Parameters.Add("@fldMSAStirFryGradeID", SqlDbType.BigInt).Value = lngfldMSAStirFryGradeID
                        poCmd.Parameters.Add("@fldMSASlowCookGradeID", SqlDbType.BigInt).Value = lngfldMSASlowCookGradeID
                        poCmd.Parameters.Add("@fldMSAThinSliceGradeID", SqlDbType.BigInt).Value = lngfldMSAThinSliceGradeID
                        ' Active, enter-pieces and use-expiry are plain Boolean and always write 0
                        ' or 1. The other flags further down are nullable and can be stored as
                        ' NULL.
                        poCmd.Parameters.Add("@fldProductActive", SqlDbType.Bit).Value = blnfldProductActive
                        ' Enter-pieces comes straight from a Boolean: True is sent as 1 and False
                        ' as 0.
                        poCmd.Parameters.Add("@fldProductEnterPieces", SqlDbType.Bit).Value = blnfldProductEnterPieces
                        ' Price is nullable money. Nothing stores NULL while 0 stores a real zero,
                        ' so a missing price and a zero price stay distinguishable in the table.
                        If (decfldProductPrice Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductPrice", SqlDbType.Money).Value = decfldProductPrice
                        End If

                        poCmd.Parameters.Add("@fldProductUseExpiry", SqlDbType.Bit).Value = blnfldProductUseExpiry
                        ' Tare weight follows the nullable money rule. A tare of 0.125 keeps all
                        ' three decimals because money holds four.
                        If (decfldProductTareWeight Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductTareWeight", SqlDbType.Money).Value = decfldProductTareWeight
                        End If

                        ' Nothing writes NULL here, so a zero type ID is stored as 0 and kept
                        ' distinct from an absent one.
                        If (intfldProductTypeID Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = System.DBNull.Value
                        Else
                            ' A filled Nullable(Of Integer) boxes to Integer and is sent as int,
                            ' so the whole Integer range fits the parameter.
                            poCmd.Parameters.Add("@fldProductTypeID", SqlDbType.Int).Value = intfldProductTypeID
                        End If

                        ' A nullable flag has three outcomes: Nothing writes NULL, True writes 1
                        ' and False writes 0.
                        If (blnfldProductTax Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            ' The tax flag is written from the boxed Boolean; the False case
                            ' stores 0 and stays distinct from Nothing.
                            poCmd.Parameters.Add("@fldProductTax", SqlDbType.Bit).Value = blnfldProductTax
                        End If

                        If (blnfldProductWeightBase Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            ' Weight-base follows the same three-state rule as the tax flag.
                            poCmd.Parameters.Add("@fldProductWeightBase", SqlDbType.Bit).Value = blnfldProductWeightBase
                        End If

                        If (shtfldSpecieCode Is Nothing) Then
                            poCmd.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldSpecieCode", SqlDbType.SmallInt).Value = shtfldSpecieCode
                        End If

                        ' Varchar parameters have no Size set, so the length sent follows the
                        ' string passed. Text longer than the column is not shortened here; the
                        ' server decides what happens to it.
                        If (strfldProductPackage Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            ' A very long package string produces an equally long parameter,
                            ' because no Size limits it; the server then decides what happens if
                            ' it exceeds the column.
                            poCmd.Parameters.Add("@fldProductPackage", SqlDbType.VarChar).Value = strfldProductPackage
                        End If

                        If (strfldProductGrade Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductGrade", SqlDbType.VarChar).Value = strfldProductGrade
                        End If

                        If (strfldProductAccountingCode Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            ' The accounting code is stored as text exactly as passed; this method
                            ' does not check its format or whether it exists elsewhere.
                            poCmd.Parameters.Add("@fldProductAccountingCode", SqlDbType.VarChar).Value = strfldProductAccountingCode
                        End If

                        If (decfldProductMinLevel Is Nothing) Then
                            ' Minimum level is money. With a minimum of 10 and a maximum of 50
                            ' both are written, and nothing here requires the maximum to be at
                            ' least the minimum.
                            poCmd.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductMinLevel", SqlDbType.Money).Value = decfldProductMinLevel
                        End If

                        If (decfldProductValue Is Nothing) Then
                            ' Value is money too, so an amount like 1234.5678 fits exactly and
                            ' 1234.56789 cannot keep its last digit.
                            poCmd.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductValue", SqlDbType.Money).Value = decfldProductValue
                        End If

                        If (decfldProductLevel Is Nothing) Then
                            ' The current level is money, so a fractional level such as 12.75 is
                            ' kept rather than being forced to a whole number.
                            poCmd.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductLevel", SqlDbType.Money).Value = decfldProductLevel
                        End If

                        If (intfldProductPieces Is Nothing) Then
                            ' Pieces is a nullable int. A count of 0 is stored as 0; only Nothing
                            ' gives NULL.
                            poCmd.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductPieces", SqlDbType.Int).Value = intfldProductPieces
                        End If

                        If (decfldProductMinLevel2 Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' The second minimum level is independent of the first. Either one can
                            ' be NULL while the other holds a value.
                            poCmd.Parameters.Add("@fldProductMinLevel2", SqlDbType.Money).Value = decfldProductMinLevel2
                        End If

                        If (decfldProductMaxLevel Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' The maximum level has no check against either minimum level before
                            ' it is written.
                            poCmd.Parameters.Add("@fldProductMaxLevel", SqlDbType.Money).Value = decfldProductMaxLevel
                        End If

                        If (strfldProductLevelDays Is Nothing) Then
                            ' Level-days text is stored however the caller formats it. This method
                            ' neither parses nor checks its content.
                            poCmd.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductLevelDays", SqlDbType.VarChar).Value = strfldProductLevelDays
                        End If

                        If (strfldProductLevelDays2 Is Nothing) Then
                            ' The second level-days string follows the same rule and is
                            ' independent of the first.
                            poCmd.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductLevelDays2", SqlDbType.VarChar).Value = strfldProductLevelDays2
                        End If

                        ' The datetime type has a minimum date. An uninitialised DateTime such as
                        ' DateTime.MinValue, passed as a value rather than as Nothing, lies below
                        ' it and fails the insert. Pass Nothing when there is no date.
                        If (dtfldProductLastPrint Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = System.DBNull.Value
                        Else
                            ' The value is sent as datetime, whose fractional seconds are kept
                            ' only to about three milliseconds. For example 10:15:30.1234567 is
                            ' stored as 10:15:30.123.
                            poCmd.Parameters.Add("@fldProductLastPrint", SqlDbType.DateTime).Value = dtfldProductLastPrint
                        End If

                        If (blnfldProductTriger Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            ' A filled flag is written from the boxed Boolean: True as 1, False as
                            ' 0.
                            poCmd.Parameters.Add("@fldProductTriger", SqlDbType.Bit).Value = blnfldProductTriger
                        End If

                        If (dtfldProductLastWarning Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = System.DBNull.Value
                        Else
                            ' Last warning follows the same datetime rules as last print,
                            ' including the lowest allowed date and the millisecond rounding.
                            poCmd.Parameters.Add("@fldProductLastWarning", SqlDbType.DateTime).Value = dtfldProductLastWarning
                        End If

                        If (decfldProductMaxLevel2 Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' The second maximum level is money and is not compared with the
                            ' second minimum level before the insert.
                            poCmd.Parameters.Add("@fldProductMaxLevel2", SqlDbType.Money).Value = decfldProductMaxLevel2
                        End If

                        If (decfldProductLevelWeight Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' Level weight is money, so a weight of 3.2 is kept with its decimal.
                            poCmd.Parameters.Add("@fldProductLevelWeight", SqlDbType.Money).Value = decfldProductLevelWeight
                        End If

                        If (blnfldProductCounter Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            ' The counter flag is stored from the nullable Boolean using the same
                            ' three-state rule as the other nullable flags.
                            poCmd.Parameters.Add("@fldProductCounter", SqlDbType.Bit).Value = blnfldProductCounter
                        End If

                        If (intfldProductShelfSize Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = System.DBNull.Value
                        Else
                            ' Shelf size is a nullable int. Negative numbers are not rejected here
                            ' and are written as given.
                            poCmd.Parameters.Add("@fldProductShelfSize", SqlDbType.Int).Value = intfldProductShelfSize
                        End If

                        If (intfldProductPicked Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = System.DBNull.Value
                        Else
                            ' The picked count is a nullable int. Zero is stored as 0 and kept
                            ' distinct from NULL.
                            poCmd.Parameters.Add("@fldProductPicked", SqlDbType.Int).Value = intfldProductPicked
                        End If

                        ' Location and category IDs are bound as bigint, unlike the int IDs above.
                        ' Either can be NULL.
                        If (lngfldProductLocationID Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = System.DBNull.Value
                        Else
                            ' A filled Nullable(Of Long) boxes to Long and is sent as bigint, so
                            ' any Long value is accepted by the parameter.
                            poCmd.Parameters.Add("@fldProductLocationID", SqlDbType.BigInt).Value = lngfldProductLocationID
                        End If

                        If (strfldProductCustCode Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            ' Cust code text follows the varchar rule: Nothing becomes NULL and
                            ' any other string, empty included, is written as given.
                            poCmd.Parameters.Add("@fldProductCustCode", SqlDbType.VarChar).Value = strfldProductCustCode
                        End If

                        If (blnfldProductNonInventory Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            ' The non-inventory flag is nullable, so a row can be saved with this
                            ' flag unknown.
                            poCmd.Parameters.Add("@fldProductNonInventory", SqlDbType.Bit).Value = blnfldProductNonInventory
                        End If

                        If (decfldProductPackets Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' Packets is stored as money, so a fractional number such as 2.5 is
                            ' kept rather than rounded to a whole count.
                            poCmd.Parameters.Add("@fldProductPackets", SqlDbType.Money).Value = decfldProductPackets
                        End If

                        If (decfldProductPacked Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' Packed is money like packets; a value with more than four decimals
                            ' cannot keep the extra digits.
                            poCmd.Parameters.Add("@fldProductPacked", SqlDbType.Money).Value = decfldProductPacked
                        End If

                        If (decfldProductPackedWeight Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' Packed weight is an independent money value. This method does not
                            ' derive it from packets or packed.
                            poCmd.Parameters.Add("@fldProductPackedWeight", SqlDbType.Money).Value = decfldProductPackedWeight
                        End If

                        If (strfldProductNutritionAllergens Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            ' Allergens text is sent as varchar. Characters that the column's code
                            ' page cannot represent may not survive, unlike text sent through the
                            ' nvarchar label parameter further down.
                            poCmd.Parameters.Add("@fldProductNutritionAllergens", SqlDbType.VarChar).Value = strfldProductNutritionAllergens
                        End If

                        If (strfldProductNutritionIngredients Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            ' Ingredients text follows the same varchar rule as allergens.
                            poCmd.Parameters.Add("@fldProductNutritionIngredients", SqlDbType.VarChar).Value = strfldProductNutritionIngredients
                        End If

                        ' The ten nutrition figures are independent nullable money values. If only
                        ' energy and protein are given, the other eight columns are written as
                        ' NULL.
                        If (decfldProductNutritionPotassium Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductNutritionPotassium", SqlDbType.Money).Value = decfldProductNutritionPotassium
                        End If

                        If (decfldProductNutritionSodium Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductNutritionSodium", SqlDbType.Money).Value = decfldProductNutritionSodium
                        End If

                        If (decfldProductNutritionSugars Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductNutritionSugars", SqlDbType.Money).Value = decfldProductNutritionSugars
                        End If

                        If (decfldProductNutritionCarbTotal Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' Total carbohydrate is stored as given; it is not derived from sugars
                            ' or any other value here.
                            poCmd.Parameters.Add("@fldProductNutritionCarbTotal", SqlDbType.Money).Value = decfldProductNutritionCarbTotal
                        End If

                        If (decfldProductNutritionFat Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductNutritionFat", SqlDbType.Money).Value = decfldProductNutritionFat
                        End If

                        If (decfldProductNutritionFatTotal Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' Total fat and fat are separate columns. This method writes each as
                            ' passed and does not compare them.
                            poCmd.Parameters.Add("@fldProductNutritionFatTotal", SqlDbType.Money).Value = decfldProductNutritionFatTotal
                        End If

                        If (decfldProductNutritionProtein Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductNutritionProtein", SqlDbType.Money).Value = decfldProductNutritionProtein
                        End If

                        If (decfldProductNutritionEnergy Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductNutritionEnergy", SqlDbType.Money).Value = decfldProductNutritionEnergy
                        End If

                        If (decfldProductNutritionSize Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' Serving size is money, so a size such as 150.5 keeps its decimal.
                            poCmd.Parameters.Add("@fldProductNutritionSize", SqlDbType.Money).Value = decfldProductNutritionSize
                        End If

                        If (decfldProductNutritionServes Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' Serves is also money, so a fractional serving count such as 2.5 is
                            ' accepted.
                            poCmd.Parameters.Add("@fldProductNutritionServes", SqlDbType.Money).Value = decfldProductNutritionServes
                        End If

                        If (lngfldProductCategoryID Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = System.DBNull.Value
                        Else
                            ' Category ID is nullable bigint like the location ID. Nothing stores
                            ' NULL and 0 stores 0.
                            poCmd.Parameters.Add("@fldProductCategoryID", SqlDbType.BigInt).Value = lngfldProductCategoryID
                        End If

                        If (strfldProductCustom1 Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            ' Custom text values are written as passed. Empty strings stay empty,
                            ' and only Nothing gives NULL.
                            poCmd.Parameters.Add("@fldProductCustom1", SqlDbType.VarChar).Value = strfldProductCustom1
                        End If

                        If (strfldProductCustom2 Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductCustom2", SqlDbType.VarChar).Value = strfldProductCustom2
                        End If

                        If (strfldProductCustom3 Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductCustom3", SqlDbType.VarChar).Value = strfldProductCustom3
                        End If

                        If (strfldProductCustomText1 Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductCustomText1", SqlDbType.VarChar).Value = strfldProductCustomText1
                        End If

                        If (strfldProductCustomText2 Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldProductCustomText2", SqlDbType.VarChar).Value = strfldProductCustomText2
                        End If

                        If (strfldProductRetailReadyPackage Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            ' The retail-ready package text is stored independently of the product
                            ' package text above; neither is filled from the other.
                            poCmd.Parameters.Add("@fldProductRetailReadyPackage", SqlDbType.VarChar).Value = strfldProductRetailReadyPackage
                        End If

                        If (decfldPriceRetailCost Is Nothing) Then
                            poCmd.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' Retail cost and the ten retail prices are separate nullable money
                            ' values. No ordering among them is checked, so a price below the cost
                            ' is written unchanged.
                            poCmd.Parameters.Add("@fldPriceRetailCost", SqlDbType.Money).Value = decfldPriceRetailCost
                        End If

                        If (decfldPriceRetailPrice1 Is Nothing) Then
                            poCmd.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' A retail price of 19.99 is stored as 19.9900 in money form; reading
                            ' it back gives four decimal places.
                            poCmd.Parameters.Add("@fldPriceRetailPrice1", SqlDbType.Money).Value = decfldPriceRetailPrice1
                        End If

                        If (decfldPriceRetailPrice2 Is Nothing) Then
                            poCmd.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldPriceRetailPrice2", SqlDbType.Money).Value = decfldPriceRetailPrice2
                        End If

                        If (decfldPriceRetailPrice3 Is Nothing) Then
                            poCmd.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldPriceRetailPrice3", SqlDbType.Money).Value = decfldPriceRetailPrice3
                        End If

                        If (decfldPriceRetailPrice4 Is Nothing) Then
                            poCmd.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldPriceRetailPrice4", SqlDbType.Money).Value = decfldPriceRetailPrice4
                        End If

                        If (decfldPriceRetailPrice5 Is Nothing) Then
                            poCmd.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldPriceRetailPrice5", SqlDbType.Money).Value = decfldPriceRetailPrice5
                        End If

                        If (decfldPriceRetailPrice6 Is Nothing) Then
                            poCmd.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldPriceRetailPrice6", SqlDbType.Money).Value = decfldPriceRetailPrice6
                        End If

                        If (strfldProductRetailReadyDescription Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            ' The retail-ready description is separate from the product
                            ' description. Unlike that one, it can be NULL.
                            poCmd.Parameters.Add("@fldProductRetailReadyDescription", SqlDbType.VarChar).Value = strfldProductRetailReadyDescription
                        End If

                        If (intfldProductPickedTarget Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = System.DBNull.Value
                        Else
                            ' The picked target count is a nullable int, so a target of 12 pieces
                            ' is written as 12 and a missing target as NULL.
                            poCmd.Parameters.Add("@fldProductPickedTarget", SqlDbType.Int).Value = intfldProductPickedTarget
                        End If

                        If (decfldProductPickedTargetWeight Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' Picked target weight is money and can be set while the picked target
                            ' count is NULL, or the reverse.
                            poCmd.Parameters.Add("@fldProductPickedTargetWeight", SqlDbType.Money).Value = decfldProductPickedTargetWeight
                        End If

                        If (decfldProductRetailReadyFixWeight Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' The retail-ready fixed weight is independent of the product's own
                            ' fixed weight; each has its own column and its own NULL state.
                            poCmd.Parameters.Add("@fldProductRetailReadyFixWeight", SqlDbType.Money).Value = decfldProductRetailReadyFixWeight
                        End If

                        If (blnfldProductPiecesDependent Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            ' Pieces-dependent is a nullable flag and is written without reference
                            ' to the enter-pieces flag.
                            poCmd.Parameters.Add("@fldProductPiecesDependent", SqlDbType.Bit).Value = blnfldProductPiecesDependent
                        End If

                        If (decfldPriceRetailPrice7 Is Nothing) Then
                            poCmd.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldPriceRetailPrice7", SqlDbType.Money).Value = decfldPriceRetailPrice7
                        End If

                        If (decfldPriceRetailPrice8 Is Nothing) Then
                            poCmd.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldPriceRetailPrice8", SqlDbType.Money).Value = decfldPriceRetailPrice8
                        End If

                        If (decfldPriceRetailPrice9 Is Nothing) Then
                            poCmd.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            poCmd.Parameters.Add("@fldPriceRetailPrice9", SqlDbType.Money).Value = decfldPriceRetailPrice9
                        End If

                        If (decfldPriceRetailPrice10 Is Nothing) Then
                            poCmd.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = System.DBNull.Value
                        Else
                            ' Retail price 10 ends the price run. All ten prices can be NULL
                            ' together without the insert failing.
                            poCmd.Parameters.Add("@fldPriceRetailPrice10", SqlDbType.Money).Value = decfldPriceRetailPrice10
                        End If

                        If (blnfldProductHideReplenishment Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            ' Hide-replenishment follows the three-state flag rule: NULL, 0 or 1.
                            poCmd.Parameters.Add("@fldProductHideReplenishment", SqlDbType.Bit).Value = blnfldProductHideReplenishment
                        End If

                        If (intfldProductWarningDays Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = System.DBNull.Value
                        Else
                            ' Warning days is a nullable int. Zero days is written as 0, distinct
                            ' from NULL.
                            poCmd.Parameters.Add("@fldProductWarningDays", SqlDbType.Int).Value = intfldProductWarningDays
                        End If


                        ' Like the six grade IDs above, these two are plain Long and are never
                        ' written as NULL.
                        poCmd.Parameters.Add("@fldMSAShabuShabuGradeID", SqlDbType.BigInt).Value = lngfldMSAShabuShabuGradeID
                        poCmd.Parameters.Add("@fldMSAYakinikuGradeID", SqlDbType.BigInt).Value = lngfldMSAYakinikuGradeID

                        If (blnfldProductFrozen Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            ' The frozen flag is nullable, so a row can be saved without stating
                            ' whether the product is frozen.
                            poCmd.Parameters.Add("@fldProductFrozen", SqlDbType.Bit).Value = blnfldProductFrozen
                        End If

                        If (blnfldProductExport Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            ' The export flag follows the same three-state rule and is independent
                            ' of the frozen flag.
                            poCmd.Parameters.Add("@fldProductExport", SqlDbType.Bit).Value = blnfldProductExport
                        End If


                        If (strfldProductCustom4 Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            ' Custom 4 is varchar like custom 1 to 3. Its column and placeholder
                            ' both sit late in their lists, after the export flag.
                            poCmd.Parameters.Add("@fldProductCustom4", SqlDbType.VarChar).Value = strfldProductCustom4
                        End If

                        If (strfldProductCustom5 Is Nothing) Then
                            poCmd.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = System.DBNull.Value
                        Else
                            ' Custom 5 follows the same rule as custom 4.
                            poCmd.Parameters.Add("@fldProductCustom5", SqlDbType.VarChar).Value = strfldProductCustom5
                        End If

                        ' The synch flag follows the same three-state rule as the other nullable
                        ' flags.
                        If (blnProductIsSynch Is Nothing) Then
                            poCmd.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = System.DBNull.Value
                        Else
                            ' A filled synch flag is sent as 1 or 0 from the boxed Boolean.
                            poCmd.Parameters.Add("@ProductIsSynch", SqlDbType.Bit).Value = blnProductIsSynch
                        End If

                        If (strProductLabel Is Nothing) Then
                            ' This is the only text parameter bound as nvarchar, so it is the one
                            ' value here that reaches the server as Unicode. The other text
                            ' arguments are bound as varchar.
                            poCmd.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = System.DBNull.Value
                        Else
                            ' Because this parameter is nvarchar, accented or non-Latin characters
                            ' in the label are sent unchanged; whether they are kept then depends
                            ' on the column's own type.
                            poCmd.Parameters.Add("@ProductLabel", SqlDbType.NVarChar).Value = strProductLabel
                        End If

                        If (decProductPrice2 Is Nothing) Then
                            ' Bound as decimal, unlike the money type used for the other prices.
                            ' No Precision or Scale is set, so both are taken from the value
                            ' passed.
                            poCmd.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = System.DBNull.Value
                        Else
                            ' Decimal 12.50 carries scale 2, so it is sent with precision 4 and
                            ' scale 2. The column's own precision and scale then decide how it is
                            ' stored.
                            poCmd.Parameters.Add("@ProductPrice2", SqlDbType.Decimal).Value = decProductPrice2
                        End If

                        If (strProductPosForeColor Is Nothing) Then
                            ' Both colours are bound as char with no Size set, so the length sent
                            ' follows the string passed.
                            poCmd.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = System.DBNull.Value
                        Else
                            ' A colour string such as Red is sent as three characters because no
                            ' size is fixed. The method does not check the colour's format.
                            poCmd.Parameters.Add("@ProductPosForeColor", SqlDbType.Char).Value = strProductPosForeColor
                        End If

                        If (strProductPosBackColor Is Nothing) Then
                            poCmd.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = System.DBNull.Value
                        Else
                            ' The back colour follows the same char rule as the fore colour and is
                            ' not compared with it.
                            poCmd.Parameters.Add("@ProductPosBackColor", SqlDbType.Char).Value = strProductPosBackColor
                        End If

                        If (intProductPosSortOrder Is Nothing) Then
                            poCmd.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = System.DBNull.Value
                        Else
                            ' The sort order is a nullable int. Duplicate sort orders across
                            ' products are not checked here.
                            poCmd.Parameters.Add("@ProductPosSortOrder", SqlDbType.Int).Value = intProductPosSortOrder
                        End If

                        ' Bound as decimal like ProductPrice2, not as money, with precision and
                        ' scale taken from the value.
                        If (decProductMinPrice Is Nothing) Then
                            poCmd.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = System.DBNull.Value
                        Else
                            ' Minimum price follows the same inferred-precision rule: 9.5 is sent
                            ' with precision 2 and scale 1.
                            poCmd.Parameters.Add("@ProductMinPrice", SqlDbType.Decimal).Value = decProductMinPrice
                        End If


                        ' The affected-row count is not read. No existence check is made before
                        ' the insert, so a duplicate is reported only if the table itself rejects
                        ' the row. That rejection arrives as a SqlException and leaves through the
                        ' Catch below.
                        poCmd.ExecuteNonQuery()
                    End Using

                    ' This Close runs only after a successful insert. When an exception is thrown
                    ' the line is skipped, and the surrounding Using still closes the connection
                    ' while disposing it.
                    poConn.Close()
                End Using
            Catch err As System.Threading.ThreadAbortException
                ' Thread aborts are caught first and rethrown with a bare Throw, which keeps the
                ' original type and stack. This Catch must stay above the general one: VB takes
                ' the first matching Catch, and the general one would otherwise wrap the abort in
                ' an ApplicationException.
                poTrace.Exception(err)

                Throw
            Catch err As Exception
                ' The exception goes to the trace object before wrapping, so the original error is
                ' recorded and not only the wrapper.
                poTrace.Exception(err)

                ' Every other failure is wrapped the same way, whether it comes from the
                ' connection, the timeout, a value conversion or the database. The message starts
                ' with the method and table, e.g. clsDbProduct.Insert: Error inserting record to
                ' table "Product": followed by the original text. The original exception stays
                ' available as InnerException, so callers that catch SqlException directly will
                ' not see it at the top level.
                Throw New ApplicationException(
                   "clsDbProduct.Insert: Error inserting record to table ""Product"": " & err.Message, err)
            End Try
        End Using
    End Sub

#End Region

End Class
