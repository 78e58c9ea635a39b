' Reads rows of the PRODUCT table over a SqlConnection supplied by the caller, and returns them
' either as clsDtPRODUCT tables or as single clsDrPRODUCT rows. Every method selects the same
' fixed column list. Each then either narrows it with a WHERE clause built from parameter names,
' filters on a fixed product code, or orders it by a checked sort expression, and fills a new
' clsDtPRODUCT through a SqlDataAdapter with a five-second command timeout. Each call runs inside
' a modPerformance.TraceObject scope, and failures go to Trace.Exception before being rethrown.
' The methods share no state, so they can be called in any order.
Imports GalneVan.modPerformance

Partial Public NotInheritable Class clsDbPRODUCT

    ''' <summary>
    ''' Returns the first PRODUCT row that matches every parameter, or Nothing when no row matches.
    ''' Each parameter name doubles as the column name, so the caller chooses the filter columns by
    ''' how it names the parameters. With no parameters there is no WHERE clause, and the first row
    ''' of the whole table comes back.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPRODUCT
        ' The trace scope wraps both the Try block and the Return, so it is disposed after the
        ' result is settled, on the normal path and on every rethrow path alike.
        Using Trace As New modPerformance.TraceObject
            ' Default method
            Dim drData As clsDrPRODUCT = Nothing
            ' drData stays Nothing unless the fill yields at least one row, which is how callers
            ' learn there was no match.
            Try
                ' Add parameters
                Dim astrParam As New List(Of String)
                Dim strSQL As String

                ' Build query
                strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                ' Example: parameters @fldProductCode = 'A1' and @fldProductActive = True give
                ' WHERE [fldProductCode] = @fldProductCode AND [fldProductActive] =
                ' @fldProductActive. Only the names enter the SQL text, never the values, which is
                ' why a name without a leading '@' is refused before any SQL is built.
                For Each param In aspParams
                    ' Check parameter
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' Trim strips '@' from both ends of the name to form the bracketed column. Two
                    ' parameters with the same name give the same clause twice and declare that
                    ' name twice in the command, which SQL Server rejects.
                    astrParam.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                ' Add where clause
                If astrParam.Count > 0 Then
                    ' Join puts AND only between clauses, so a single parameter gives one
                    ' condition with no dangling AND.
                    strSQL &= " WHERE " & Join(astrParam.ToArray, " AND ")
                End If

                ' SqlDataAdapter.Fill opens scConnection if it is closed and closes it again
                ' afterwards, and leaves an already open connection open, so callers may pass
                ' either. A query slower than the five-second CommandTimeout raises a timeout,
                ' which the general handler below wraps.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Define command timeout
                    scCommand.CommandTimeout = 5

                    ' Add parameters
                    scCommand.Parameters.AddRange(aspParams)

                    ' Declare data adapter
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Declare new datatable
                        Using dtTable As New clsDtPRODUCT
                            ' Fill data table
                            sdaAdapter.Fill(dtTable)
                            ' Only the first row is kept. The query has no ORDER BY, so when
                            ' several rows match, which one comes first is left to the server.
                            If dtTable.Rows.Count > 0 Then
                                drData = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' This handler has to stay before the general Exception handler, otherwise a
                ' thread abort would be caught there and wrapped; here it is logged and rethrown
                ' unchanged.
                Trace.Exception(exThread)
                Throw
            Catch ex As Exception
                ' Trace.Exception receives the original exception before wrapping, so the trace
                ' records the real cause rather than the wrapper.
                Trace.Exception(ex)
                ' Every other failure ends here, including the missing-'@' check above, SQL errors
                ' and timeouts. It is rethrown as an ApplicationException whose message carries
                ' the original text and whose InnerException keeps the original exception, so the
                ' '@' check's own ApplicationException ends up wrapped twice.
                Throw New ApplicationException("clsDbPRODUCT.GetDataRow: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
            ' Reached only when no exception escaped, so drData is either the first matching row
            ' or Nothing.
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Same contract as the parameter-array GetDataRow, except that string-valued parameters are
    ''' matched with LIKE, so the caller puts any wildcards inside the value itself.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPRODUCT
        Using Trace As New modPerformance.TraceObject
            ' Default method
            Dim drData As clsDrPRODUCT = Nothing
            Try
                ' Add parameters
                Dim astrParam As New List(Of String)
                Dim strSQL As String

                ' Build query
                strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                ' Example: @fldProductDescription = 'Beef%' and @fldProductTypeID = 3 give WHERE
                ' [fldProductDescription] LIKE @fldProductDescription AND [fldProductTypeID] =
                ' @fldProductTypeID.
                For Each param In aspParams
                    ' Check parameter
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' Only a value whose runtime type is String takes the LIKE branch; Nothing,
                    ' DBNull, numbers, dates and booleans all fall to equality. Inside a string
                    ' value, '%', '_' and '[' act as pattern characters, and a string with none of
                    ' them matches much as equality would.
                    If TypeOf param.Value Is String Then
                        astrParam.Add("[" & param.ParameterName.Trim("@"c) & "] LIKE " & param.ParameterName)
                    Else
                        astrParam.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                    End If
                Next
                ' Add where clause
                If astrParam.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParam.ToArray, " AND ")
                End If

                ' The values still travel as parameters, so a pattern in a value changes only
                ' which rows match, not the statement text.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Define command timeout
                    scCommand.CommandTimeout = 5

                    ' Add parameters
                    scCommand.Parameters.AddRange(aspParams)

                    ' Declare data adapter
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Declare new datatable
                        Using dtTable As New clsDtPRODUCT
                            ' Fill data table
                            sdaAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then
                                ' A pattern such as 'Beef%' may match many products, yet only the
                                ' first row the server returns is kept.
                                drData = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' Same ordering rule as in GetDataRow: the abort handler has to come before the
                ' general handler.
                Trace.Exception(exThread)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.GetDataRow: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Looks up a single product by its code using a fixed WHERE on fldProductCode, and returns
    ''' Nothing when the code does not exist.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal strfldProductCode As String) As clsDrPRODUCT
        Using Trace As New modPerformance.TraceObject
            ' Default method
            Dim drData As clsDrPRODUCT = Nothing
            Try
                Dim strSQL As String
                ' Unlike the parameter-array overloads, this SQL text is constant, and the code
                ' reaches the server only as the value of @fldProductCode.
                strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"
                ' AddWithValue infers the parameter type from the .NET String, so the code is sent
                ' as a Unicode string parameter.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Define command timeout
                    scCommand.CommandTimeout = 5

                    ' Add parameters
                    scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    ' Declare data adapter
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Declare new datatable
                        Using dtTable As New clsDtPRODUCT
                            ' Fill data table
                            sdaAdapter.Fill(dtTable)
                            ' The row-count check guards the empty result, so an unknown code
                            ' yields Nothing rather than an index error on Rows(0).
                            If dtTable.Rows.Count > 0 Then
                                drData = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                Trace.Exception(exThread)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.GetDataRow: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Loads every PRODUCT row with no filter and no ordering. The table is created here but not
    ''' disposed because it is returned, so the caller owns it; an empty PRODUCT table gives an
    ''' empty clsDtPRODUCT, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDtPRODUCT
        Using Trace As New modPerformance.TraceObject
            ' Default method
            Dim dtTable As clsDtPRODUCT
            Try

                ' All six SELECT strings in this class repeat the same column list, so adding,
                ' removing or renaming a column means editing each of them.
                Dim strSQL As String
                strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Define command timeout
                    scCommand.CommandTimeout = 5

                    ' Declare data adapter
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Declare new datatable
                        dtTable = New clsDtPRODUCT
                        ' Fill data table
                        sdaAdapter.Fill(dtTable)
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                Trace.Exception(exThread)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
            ' dtTable is assigned inside the adapter block, and every Catch rethrows, so this
            ' Return is reached only after a successful Fill.
            Return dtTable
        End Using
    End Function

    ' Data Provider: Sort string
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDtPRODUCT
        ' Loads every product ordered by strOrderBy. The expression is appended to the SQL text as
        ' given once it passes the check below, so it must be a valid ORDER BY list.
        Using Trace As New modPerformance.TraceObject
            ' Default method
            Dim dtTable As clsDtPRODUCT
            Try
                ' Allow only column names, each with an optional ASC or DESC, in the sort expression
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' A rejected expression throws before any SQL is built, and the general
                    ' handler below then wraps it in a second ApplicationException.
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                Dim strSQL As String
                ' The checked text is appended after ORDER BY exactly as given; for example,
                ' 'fldProductDescription DESC, fldProductCode' sorts by description descending,
                ' then by code. Whatever g_strOrderByListPattern accepts can reach the server
                ' here, so changing that pattern changes what this query can run.
                strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] ORDER BY " & strOrderBy
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Define command timeout
                    scCommand.CommandTimeout = 5

                    ' Declare data adapter
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Declare new datatable
                        dtTable = New clsDtPRODUCT
                        ' Fill data table
                        sdaAdapter.Fill(dtTable)
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' Abort first, general handler second, for the same reason as in the other
                ' methods.
                Trace.Exception(exThread)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using
    End Function

    ' Data Provider: Params
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPRODUCT
        ' Loads every PRODUCT row whose columns equal the given parameters. It builds the same
        ' AND-joined equality filter as the parameter-array GetDataRow but returns all matches
        ' rather than the first; with no parameters it returns the whole table, like the
        ' connection-only overload.
        Using Trace As New modPerformance.TraceObject
            ' Default method
            Dim dtTable As clsDtPRODUCT
            Try
                ' Add parameters
                Dim astrParam As New List(Of String)
                Dim strSQL As String

                ' Build query
                strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                ' There is no LIKE branch here, so a string value such as 'Beef%' is compared with
                ' = and its '%' is matched literally.
                For Each param In aspParams
                    ' Check parameter
                    If Not param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & param.ParameterName)
                    ' '@fldProductTypeID' becomes [fldProductTypeID]. A name that is only '@'
                    ' passes the check but yields an empty bracket pair, which the server rejects.
                    astrParam.Add("[" & param.ParameterName.Trim("@"c) & "] = " & param.ParameterName)
                Next
                ' Add where clause
                If astrParam.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParam.ToArray, " AND ")
                End If

                ' AddRange binds the caller's SqlParameter objects to this command's collection,
                ' and a SqlParameter can belong to only one command's collection at a time.
                ' Callers therefore need new parameter instances for each call rather than reusing
                ' the ones passed to an earlier call.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Define command timeout
                    scCommand.CommandTimeout = 5

                    ' Add parameters
                    scCommand.Parameters.AddRange(aspParams)

                    ' Declare data adapter
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Declare new datatable
                        dtTable = New clsDtPRODUCT
                        ' Fill data table
                        sdaAdapter.Fill(dtTable)
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                Trace.Exception(exThread)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' Both GetDataTable overloads use this same message prefix, so only the inner
                ' exception and stack trace show which query failed.
                Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try
            ' On success the returned table is never Nothing; a filter that matches nothing gives
            ' an empty table, whereas GetDataRow returns Nothing.
            Return dtTable
        End Using
    End Function

End Class
