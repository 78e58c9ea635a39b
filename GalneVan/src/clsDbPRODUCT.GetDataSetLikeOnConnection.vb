' Reads rows of the PRODUCT table into a new clsDsPRODUCT typed dataset, with one method for each
' mix of filter and sort: none, equality on named parameters, LIKE for string-valued parameters, a
' single product code, and an optional caller-supplied ORDER BY list. Every query method builds
' the same fixed column list, then appends a WHERE clause made from the SqlParameter names, then
' an ORDER BY list that CheckOrderByClause has accepted, and runs it with a five second timeout on
' the caller's connection. SqlDataAdapter.Fill opens that connection if it is closed and closes it
' again afterwards; an open connection is left open. Each failure except a thread abort is
' reported to the TraceObject and rethrown as an ApplicationException that wraps the original
' error.
Imports System.Data.SqlTypes
Imports System.Text.RegularExpressions
Partial Public NotInheritable Class clsDbPRODUCT

    ''' <summary>
    ''' Returns every PRODUCT row, sorted by strOrderBy, with no filter. The sort text cannot be
    ''' sent as a SqlParameter, so it is concatenated into the SQL. That makes the
    ''' CheckOrderByClause call below a precondition of building the string, and it must stay ahead
    ''' of the command's creation.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection) As clsDsPRODUCT

        ' Performance Stopwatch
        Using ptoMethodPerformance As New TraceObject()
            ' The ORDER BY check sits inside this Try. Its ArgumentException therefore reaches
            ' callers wrapped in the ApplicationException built in the general catch, not on its
            ' own.
            Try

                ' Only plain column lists may be used for sorting
                CheckOrderByClause(strOrderBy)

                ' Prepare the SQL SELECT statement
                Dim strSQL As String = "SELECT [fldProductCode], " _
                    + "[fldProductEANBarcode], " _
                    + "[fldProductGeneralStatement], " _
                    + "[fldProductDescription], " _
                    + "[fldProductFixWeight], " _
                    + "[fldProductMinWeight], " _
                    + "[fldProductMaxWeight], " _
                    + "[fldProductMSAGrade], " _
                    + "[fldProductHungStyle], " _
                    + "[fldMSAGrillGradeID], " _
                    + "[fldMSACornGradeID], " _
                    + "[fldMSARoastGradeID], " _
                    + "[fldMSAStirFryGradeID], " _
                    + "[fldMSASlowCookGradeID], " _
                    + "[fldMSAThinSliceGradeID], " _
                    + "[fldProductActive], " _
                    + "[fldProductEnterPieces], " _
                    + "[fldProductPrice], " _
                    + "[fldProductUseExpiry], " _
                    + "[fldProductTareWeight], " _
                    + "[fldProductTypeID], " _
                    + "[fldProductTax], " _
                    + "[fldProductWeightBase], " _
                    + "[fldSpecieCode], " _
                    + "[fldProductPackage], " _
                    + "[fldProductGrade], " _
                    + "[fldProductAccountingCode], " _
                    + "[fldProductMinLevel], " _
                    + "[fldProductValue], " _
                    + "[fldProductLevel], " _
                    + "[fldProductPieces], " _
                    + "[fldProductLevelWeight], " _
                    + "[fldProductMaxLevel2], " _
                    + "[fldProductLastWarning], " _
                    + "[fldProductTriger], " _
                    + "[fldProductNonInventory], " _
                    + "[fldProductLastPrint], " _
                    + "[fldProductLevelDays2], " _
                    + "[fldProductLevelDays], " _
                    + "[fldProductMaxLevel], " _
                    + "[fldProductMinLevel2], " _
                    + "[fldProductCounter], " _
                    + "[fldProductShelfSize], " _
                    + "[fldProductPicked], " _
                    + "[fldProductLocationID], " _
                    + "[fldProductCustCode], " _
                    + "[fldProductPackets], " _
                    + "[fldProductPacked], " _
                    + "[fldProductNutritionAllergens], " _
                    + "[fldProductNutritionIngredients], " _
                    + "[fldProductNutritionPotassium], " _
                    + "[fldProductNutritionSodium], " _
                    + "[fldProductNutritionSugars], " _
                    + "[fldProductNutritionCarbTotal], " _
                    + "[fldProductNutritionFat], " _
                    + "[fldProductNutritionProtein], " _
                    + "[fldProductNutritionEnergy], " _
                    + "[fldProductNutritionSize], " _
                    + "[fldProductNutritionServes], " _
                    + "[fldProductCategoryID], " _
                    + "[fldProductNutritionFatTotal], " _
                    + "[fldProductCustom3], " _
                    + "[fldProductCustom2], " _
                    + "[fldProductCustom1], " _
                    + "[fldProductCustomText2], " _
                    + "[fldProductCustomText1], " _
                    + "[fldProductPackedWeight], " _
                    + "[fldPriceRetailCost], " _
                    + "[fldPriceRetailPrice1], " _
                    + "[fldPriceRetailPrice2], " _
                    + "[fldPriceRetailPrice3], " _
                    + "[fldPriceRetailPrice4], " _
                    + "[fldPriceRetailPrice5], " _
                    + "[fldPriceRetailPrice6], " _
                    + "[fldProductRetailReadyDescription], " _
                    + "[fldProductRetailReadyPackage], " _
                    + "[fldProductPickedTarget], " _
                    + "[fldProductPickedTargetWeight], " _
                    + "[fldProductRetailReadyFixWeight], " _
                    + "[fldProductPiecesDependent], " _
                    + "[fldPriceRetailPrice7], " _
                    + "[fldPriceRetailPrice8], " _
                    + "[fldPriceRetailPrice9], " _
                    + "[fldPriceRetailPrice10], " _
                    + "[fldProductHideReplenishment], " _
                    + "[fldProductWarningDays], " _
                    + "[fldProductFrozen], " _
                    + "[fldProductExport], " _
                    + "[fldMSAShabuShabuGradeID], " _
                    + "[fldMSAYakinikuGradeID], " _
                    + "[ProductIsSynch], " _
                    + "[ProductLabel], " _
                    + "[ProductMinPrice], " _
                    + "[ProductPrice2], " _
                    + "[fldProductCustom4], " _
                    + "[fldProductCustom5], " _
                    + "[ProductPosForeColor], " _
                    + "[ProductPosBackColor], " _
                    + "[ProductPosSortOrder] " _
                    + "FROM [PRODUCT] ORDER BY " + strOrderBy
                ' Initialise the command object.
                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)

                    ' Wrap the select command in an SqlDataAdapter, ready to fill the table in the dataset
                    cmdToExecute.CommandTimeout = 5
                    ' The adapter uses cmdToExecute as its SelectCommand, so the timeout and the
                    ' connection set on the command apply to Fill. Both Using blocks dispose the
                    ' adapter and the command before the dataset reaches the caller, while the
                    ' dataset itself stays undisposed.
                    Using adpToFill As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)

                        ' Fill the PRODUCT table in the TypedDataSet
                        Dim ds As New clsDsPRODUCT
                        ' Fill adds one row to the dataset's "PRODUCT" table for each returned
                        ' row, matching columns by name. Its row count is ignored. When no rows
                        ' match, the method still returns a dataset, only with an empty PRODUCT
                        ' table, and never Nothing.
                        adpToFill.Fill(ds, "PRODUCT")

                        ' Return the dataset
                        Return ds

                    End Using ' adpToFill

                End Using ' cmdToExecute

            Catch exThreadAbort As Threading.ThreadAbortException
                ' This catch comes before the general one so that a thread abort is passed to the
                ' trace object but never wrapped in an ApplicationException. The runtime raises a
                ' ThreadAbortException again at the end of any catch block in any case.
                ptoMethodPerformance.Exception(exThreadAbort)
                ' Throw without an operand rethrows the same exception object with its original
                ' stack trace.
                Throw

            Catch excError As Exception

                ' Re-throw the error
                ptoMethodPerformance.Exception(excError)
                ' Every failure inside the Try ends up here: a SqlException from the five second
                ' timeout, an unknown column named in the sort text, a closed or broken
                ' connection, or the ArgumentException from CheckOrderByClause. The original
                ' exception stays available as InnerException. All six query methods in this file
                ' use the same "clsDbPRODUCT.GetDataSet" prefix, so only the inner stack trace
                ' shows which method failed.
                Throw New System.ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " + excError.Message, excError)

            Finally

            End Try
        End Using

    End Function

    ' This function retrieves PRODUCT table data for the given parameters.
    Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPRODUCT

        ' Performance Stopwatch
        Using ptoMethodPerformance As New TraceObject()
            ' Everything from the parameter-name check to Fill runs inside this Try. The
            ' ApplicationException thrown for a name without '@' is itself caught by the general
            ' catch below and comes out nested inside a second ApplicationException.
            Try

                ' Prepare the SQL SELECT statement
                Dim strSQL As String = "SELECT [fldProductCode], " _
                    + "[fldProductEANBarcode], " _
                    + "[fldProductGeneralStatement], " _
                    + "[fldProductDescription], " _
                    + "[fldProductFixWeight], " _
                    + "[fldProductMinWeight], " _
                    + "[fldProductMaxWeight], " _
                    + "[fldProductMSAGrade], " _
                    + "[fldProductHungStyle], " _
                    + "[fldMSAGrillGradeID], " _
                    + "[fldMSACornGradeID], " _
                    + "[fldMSARoastGradeID], " _
                    + "[fldMSAStirFryGradeID], " _
                    + "[fldMSASlowCookGradeID], " _
                    + "[fldMSAThinSliceGradeID], " _
                    + "[fldProductActive], " _
                    + "[fldProductEnterPieces], " _
                    + "[fldProductPrice], " _
                    + "[fldProductUseExpiry], " _
                    + "[fldProductTareWeight], " _
                    + "[fldProductTypeID], " _
                    + "[fldProductTax], " _
                    + "[fldProductWeightBase], " _
                    + "[fldSpecieCode], " _
                    + "[fldProductPackage], " _
                    + "[fldProductGrade], " _
                    + "[fldProductAccountingCode], " _
                    + "[fldProductMinLevel], " _
                    + "[fldProductValue], " _
                    + "[fldProductLevel], " _
                    + "[fldProductPieces], " _
                    + "[fldProductLevelWeight], " _
                    + "[fldProductMaxLevel2], " _
                    + "[fldProductLastWarning], " _
                    + "[fldProductTriger], " _
                    + "[fldProductNonInventory], " _
                    + "[fldProductLastPrint], " _
                    + "[fldProductLevelDays2], " _
                    + "[fldProductLevelDays], " _
                    + "[fldProductMaxLevel], " _
                    + "[fldProductMinLevel2], " _
                    + "[fldProductCounter], " _
                    + "[fldProductShelfSize], " _
                    + "[fldProductPicked], " _
                    + "[fldProductLocationID], " _
                    + "[fldProductCustCode], " _
                    + "[fldProductPackets], " _
                    + "[fldProductPacked], " _
                    + "[fldProductNutritionAllergens], " _
                    + "[fldProductNutritionIngredients], " _
                    + "[fldProductNutritionPotassium], " _
                    + "[fldProductNutritionSodium], " _
                    + "[fldProductNutritionSugars], " _
                    + "[fldProductNutritionCarbTotal], " _
                    + "[fldProductNutritionFat], " _
                    + "[fldProductNutritionProtein], " _
                    + "[fldProductNutritionEnergy], " _
                    + "[fldProductNutritionSize], " _
                    + "[fldProductNutritionServes], " _
                    + "[fldProductCategoryID], " _
                    + "[fldProductNutritionFatTotal], " _
                    + "[fldProductCustom3], " _
                    + "[fldProductCustom2], " _
                    + "[fldProductCustom1], " _
                    + "[fldProductCustomText2], " _
                    + "[fldProductCustomText1], " _
                    + "[fldProductPackedWeight], " _
                    + "[fldPriceRetailCost], " _
                    + "[fldPriceRetailPrice1], " _
                    + "[fldPriceRetailPrice2], " _
                    + "[fldPriceRetailPrice3], " _
                    + "[fldPriceRetailPrice4], " _
                    + "[fldPriceRetailPrice5], " _
                    + "[fldPriceRetailPrice6], " _
                    + "[fldProductRetailReadyDescription], " _
                    + "[fldProductRetailReadyPackage], " _
                    + "[fldProductPickedTarget], " _
                    + "[fldProductPickedTargetWeight], " _
                    + "[fldProductRetailReadyFixWeight], " _
                    + "[fldProductPiecesDependent], " _
                    + "[fldPriceRetailPrice7], " _
                    + "[fldPriceRetailPrice8], " _
                    + "[fldPriceRetailPrice9], " _
                    + "[fldPriceRetailPrice10], " _
                    + "[fldProductHideReplenishment], " _
                    + "[fldProductWarningDays], " _
                    + "[fldProductFrozen], " _
                    + "[fldProductExport], " _
                    + "[fldMSAShabuShabuGradeID], " _
                    + "[fldMSAYakinikuGradeID], " _
                    + "[ProductIsSynch], " _
                    + "[ProductLabel], " _
                    + "[ProductMinPrice], " _
                    + "[ProductPrice2], " _
                    + "[fldProductCustom4], " _
                    + "[fldProductCustom5], " _
                    + "[ProductPosForeColor], " _
                    + "[ProductPosBackColor], " _
                    + "[ProductPosSortOrder] " _
                        + "FROM [PRODUCT]"

                ' Define a collection for the WHERE clauses
                Dim lstWhereClauses As New List(Of String)

                ' Add each parameter to the WHERE clause and correctly to the SqlCommand
                For Each spCurrent As SqlClient.SqlParameter In aspParams

                    ' If a parameter isn't named correctly, cancel here
                    If Not spCurrent.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + spCurrent.ParameterName)

                    ' Add the WHERE clause parameters
                    lstWhereClauses.Add("[" + spCurrent.ParameterName.Trim(New Char() {"@"c}) + "] = " + spCurrent.ParameterName)

                Next ' spCurrent

                ' Add the WHERE clauses into the SQL
                If lstWhereClauses.Count > 0 Then
                    ' Join is the Visual Basic string function. For parameters named
                    ' "@fldSpecieCode" and "@fldProductActive" the loop gives "[fldSpecieCode] =
                    ' @fldSpecieCode" and "[fldProductActive] = @fldProductActive", and this line
                    ' appends " WHERE [fldSpecieCode] = @fldSpecieCode AND [fldProductActive] =
                    ' @fldProductActive". Trim removes '@' from both ends of the name, so the
                    ' column part never contains '@'. Because a parameter's name is also its
                    ' column name, filtering on a column that is not in PRODUCT fails on the
                    ' server.
                    strSQL &= " WHERE " + Join(lstWhereClauses.ToArray, " AND ")
                End If

                ' Initialise the command object.
                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)

                    ' Add parameters
                    cmdToExecute.CommandTimeout = 5
                    ' The same SqlParameter objects the caller passed are added, so the names in
                    ' the SQL text and in the collection always agree. An empty ParamArray adds
                    ' nothing, and the query then returns the whole table. Passing Nothing as the
                    ' array fails earlier, in the For Each loop, and reaches the general catch.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Wrap the select command in an SqlDataAdapter, ready to fill the table in the dataset
                    Using adpToFill As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)

                        ' Fill the PRODUCT table in the TypedDataSet
                        Dim ds As New clsDsPRODUCT
                        ' Each filter is joined with AND, so a row must satisfy all of them to be
                        ' loaded. If nothing matches, an empty PRODUCT table comes back rather
                        ' than an error. A parameter whose Value is DBNull gives "[col] = NULL",
                        ' which matches no rows under the default ANSI_NULLS setting.
                        adpToFill.Fill(ds, "PRODUCT")

                        ' Return the dataset
                        Return ds

                    End Using ' adpToFill

                End Using ' cmdToExecute

            Catch exThreadAbort As Threading.ThreadAbortException
                ' Handled in the same way as in the other methods: the abort goes to the trace
                ' object but is not wrapped, so the caller sees the ThreadAbortException itself.
                ptoMethodPerformance.Exception(exThreadAbort)
                ' Rethrows the original abort with its stack trace unchanged.
                Throw

            Catch excError As Exception

                ' Re-throw the error
                ptoMethodPerformance.Exception(excError)
                ' Wraps parameter-name errors, SQL errors and timeouts alike. A bad parameter name
                ' therefore shows up here as an ApplicationException whose InnerException is
                ' another ApplicationException that carries the offending name.
                Throw New System.ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " + excError.Message, excError)

            Finally
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Combines the equality filter of GetDataSet(connection, parameters) with the sort of
    ''' GetDataSetSort. Unlike the sort-only overload, this one validates strOrderBy only after the
    ''' WHERE clauses are built. A bad parameter name is therefore reported before a bad sort list,
    ''' and either one stops the method before any command exists.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPRODUCT

        ' Performance Stopwatch
        Using ptoMethodPerformance As New TraceObject()
            ' Parameter-name failures, ORDER BY rejection and database errors all raise inside
            ' this Try. Only a thread abort leaves the method unwrapped.
            Try

                ' Prepare the SQL SELECT statement
                Dim strSQL As String = "SELECT [fldProductCode], " _
                    + "[fldProductEANBarcode], " _
                    + "[fldProductGeneralStatement], " _
                    + "[fldProductDescription], " _
                    + "[fldProductFixWeight], " _
                    + "[fldProductMinWeight], " _
                    + "[fldProductMaxWeight], " _
                    + "[fldProductMSAGrade], " _
                    + "[fldProductHungStyle], " _
                    + "[fldMSAGrillGradeID], " _
                    + "[fldMSACornGradeID], " _
                    + "[fldMSARoastGradeID], " _
                    + "[fldMSAStirFryGradeID], " _
                    + "[fldMSASlowCookGradeID], " _
                    + "[fldMSAThinSliceGradeID], " _
                    + "[fldProductActive], " _
                    + "[fldProductEnterPieces], " _
                    + "[fldProductPrice], " _
                    + "[fldProductUseExpiry], " _
                    + "[fldProductTareWeight], " _
                    + "[fldProductTypeID], " _
                    + "[fldProductTax], " _
                    + "[fldProductWeightBase], " _
                    + "[fldSpecieCode], " _
                    + "[fldProductPackage], " _
                    + "[fldProductGrade], " _
                    + "[fldProductAccountingCode], " _
                    + "[fldProductMinLevel], " _
                    + "[fldProductValue], " _
                    + "[fldProductLevel], " _
                    + "[fldProductPieces], " _
                    + "[fldProductLevelWeight], " _
                    + "[fldProductMaxLevel2], " _
                    + "[fldProductLastWarning], " _
                    + "[fldProductTriger], " _
                    + "[fldProductNonInventory], " _
                    + "[fldProductLastPrint], " _
                    + "[fldProductLevelDays2], " _
                    + "[fldProductLevelDays], " _
                    + "[fldProductMaxLevel], " _
                    + "[fldProductMinLevel2], " _
                    + "[fldProductCounter], " _
                    + "[fldProductShelfSize], " _
                    + "[fldProductPicked], " _
                    + "[fldProductLocationID], " _
                    + "[fldProductCustCode], " _
                    + "[fldProductPackets], " _
                    + "[fldProductPacked], " _
                    + "[fldProductNutritionAllergens], " _
                    + "[fldProductNutritionIngredients], " _
                    + "[fldProductNutritionPotassium], " _
                    + "[fldProductNutritionSodium], " _
                    + "[fldProductNutritionSugars], " _
                    + "[fldProductNutritionCarbTotal], " _
                    + "[fldProductNutritionFat], " _
                    + "[fldProductNutritionProtein], " _
                    + "[fldProductNutritionEnergy], " _
                    + "[fldProductNutritionSize], " _
                    + "[fldProductNutritionServes], " _
                    + "[fldProductCategoryID], " _
                    + "[fldProductNutritionFatTotal], " _
                    + "[fldProductCustom3], " _
                    + "[fldProductCustom2], " _
                    + "[fldProductCustom1], " _
                    + "[fldProductCustomText2], " _
                    + "[fldProductCustomText1], " _
                    + "[fldProductPackedWeight], " _
                    + "[fldPriceRetailCost], " _
                    + "[fldPriceRetailPrice1], " _
                    + "[fldPriceRetailPrice2], " _
                    + "[fldPriceRetailPrice3], " _
                    + "[fldPriceRetailPrice4], " _
                    + "[fldPriceRetailPrice5], " _
                    + "[fldPriceRetailPrice6], " _
                    + "[fldProductRetailReadyDescription], " _
                    + "[fldProductRetailReadyPackage], " _
                    + "[fldProductPickedTarget], " _
                    + "[fldProductPickedTargetWeight], " _
                    + "[fldProductRetailReadyFixWeight], " _
                    + "[fldProductPiecesDependent], " _
                    + "[fldPriceRetailPrice7], " _
                    + "[fldPriceRetailPrice8], " _
                    + "[fldPriceRetailPrice9], " _
                    + "[fldPriceRetailPrice10], " _
                    + "[fldProductHideReplenishment], " _
                    + "[fldProductWarningDays], " _
                    + "[fldProductFrozen], " _
                    + "[fldProductExport], " _
                    + "[fldMSAShabuShabuGradeID], " _
                    + "[fldMSAYakinikuGradeID], " _
                    + "[ProductIsSynch], " _
                    + "[ProductLabel], " _
                    + "[ProductMinPrice], " _
                    + "[ProductPrice2], " _
                    + "[fldProductCustom4], " _
                    + "[fldProductCustom5], " _
                    + "[ProductPosForeColor], " _
                    + "[ProductPosBackColor], " _
                    + "[ProductPosSortOrder] " _
                        + "FROM [PRODUCT]"

                ' Define a collection for the WHERE clauses
                Dim lstWhereClauses As New List(Of String)

                ' Add each parameter to the WHERE clause and correctly to the SqlCommand
                For Each spCurrent As SqlClient.SqlParameter In aspParams

                    ' If a parameter isn't named correctly, cancel here
                    If Not spCurrent.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + spCurrent.ParameterName)

                    ' Add the WHERE clause parameters
                    lstWhereClauses.Add("[" + spCurrent.ParameterName.Trim(New Char() {"@"c}) + "] = " + spCurrent.ParameterName)

                Next ' spCurrent

                ' Add the WHERE clauses into the SQL
                If lstWhereClauses.Count > 0 Then
                    ' Produces one "[name] = @name" condition for each parameter, joined with AND.
                    ' Example: a single parameter "@fldProductCategoryID" gives " WHERE
                    ' [fldProductCategoryID] = @fldProductCategoryID". With no parameters the
                    ' WHERE clause is left out, and the sort then applies to the whole table.
                    strSQL &= " WHERE " + Join(lstWhereClauses.ToArray, " AND ")
                End If

                ' Add the ORDER BY clause
                CheckOrderByClause(strOrderBy)
                ' ORDER BY has to follow WHERE in the SQL grammar, so this append must stay after
                ' the WHERE block. Example: strOrderBy "[fldProductDescription] DESC" makes the
                ' statement end in "... WHERE [fldSpecieCode] = @fldSpecieCode ORDER BY
                ' [fldProductDescription] DESC". The text reaching this line has already passed
                ' CheckOrderByClause.
                strSQL += " ORDER BY " + strOrderBy

                ' Initialise the command object.
                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)

                    ' Add parameters
                    cmdToExecute.CommandTimeout = 5
                    ' The parameters are bound only after the full text is built. Values never
                    ' enter the SQL string; only the names do.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Wrap the select command in an SqlDataAdapter, ready to fill the table in the dataset
                    Using adpToFill As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)

                        ' Fill the PRODUCT table in the TypedDataSet
                        Dim ds As New clsDsPRODUCT
                        ' Rows arrive in the order set by strOrderBy and are added to the PRODUCT
                        ' table in that order. An empty result still yields a dataset with an
                        ' empty table.
                        adpToFill.Fill(ds, "PRODUCT")

                        ' Return the dataset
                        Return ds

                    End Using ' adpToFill

                End Using ' cmdToExecute

            Catch exThreadAbort As Threading.ThreadAbortException
                ' The abort is passed to the trace object and skips the ApplicationException
                ' wrapping below.
                ptoMethodPerformance.Exception(exThreadAbort)
                ' Rethrows the abort itself, keeping its stack trace.
                Throw

            Catch excError As Exception

                ' Re-throw the error
                ptoMethodPerformance.Exception(excError)
                ' Wraps an ArgumentException from CheckOrderByClause, a nested
                ' ApplicationException for a parameter name without '@', or any SqlException, and
                ' keeps each as the InnerException.
                Throw New System.ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " + excError.Message, excError)

            Finally

            End Try
        End Using

    End Function

    ' This function retrieves PRODUCT table data for the given parameters.
    Friend Shared Function GetDataSetLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPRODUCT

        ' Performance Stopwatch
        Using ptoMethodPerformance As New TraceObject()
            ' Behaves like GetDataSet(connection, parameters), except that string-valued
            ' parameters become LIKE comparisons. All validation and execution errors raised
            ' inside this Try are wrapped by the general catch.
            Try

                ' Prepare the SQL SELECT statement
                Dim strSQL As String = "SELECT [fldProductCode], " _
                    + "[fldProductEANBarcode], " _
                    + "[fldProductGeneralStatement], " _
                    + "[fldProductDescription], " _
                    + "[fldProductFixWeight], " _
                    + "[fldProductMinWeight], " _
                    + "[fldProductMaxWeight], " _
                    + "[fldProductMSAGrade], " _
                    + "[fldProductHungStyle], " _
                    + "[fldMSAGrillGradeID], " _
                    + "[fldMSACornGradeID], " _
                    + "[fldMSARoastGradeID], " _
                    + "[fldMSAStirFryGradeID], " _
                    + "[fldMSASlowCookGradeID], " _
                    + "[fldMSAThinSliceGradeID], " _
                    + "[fldProductActive], " _
                    + "[fldProductEnterPieces], " _
                    + "[fldProductPrice], " _
                    + "[fldProductUseExpiry], " _
                    + "[fldProductTareWeight], " _
                    + "[fldProductTypeID], " _
                    + "[fldProductTax], " _
                    + "[fldProductWeightBase], " _
                    + "[fldSpecieCode], " _
                    + "[fldProductPackage], " _
                    + "[fldProductGrade], " _
                    + "[fldProductAccountingCode], " _
                    + "[fldProductMinLevel], " _
                    + "[fldProductValue], " _
                    + "[fldProductLevel], " _
                    + "[fldProductPieces], " _
                    + "[fldProductLevelWeight], " _
                    + "[fldProductMaxLevel2], " _
                    + "[fldProductLastWarning], " _
                    + "[fldProductTriger], " _
                    + "[fldProductNonInventory], " _
                    + "[fldProductLastPrint], " _
                    + "[fldProductLevelDays2], " _
                    + "[fldProductLevelDays], " _
                    + "[fldProductMaxLevel], " _
                    + "[fldProductMinLevel2], " _
                    + "[fldProductCounter], " _
                    + "[fldProductShelfSize], " _
                    + "[fldProductPicked], " _
                    + "[fldProductLocationID], " _
                    + "[fldProductCustCode], " _
                    + "[fldProductPackets], " _
                    + "[fldProductPacked], " _
                    + "[fldProductNutritionAllergens], " _
                    + "[fldProductNutritionIngredients], " _
                    + "[fldProductNutritionPotassium], " _
                    + "[fldProductNutritionSodium], " _
                    + "[fldProductNutritionSugars], " _
                    + "[fldProductNutritionCarbTotal], " _
                    + "[fldProductNutritionFat], " _
                    + "[fldProductNutritionProtein], " _
                    + "[fldProductNutritionEnergy], " _
                    + "[fldProductNutritionSize], " _
                    + "[fldProductNutritionServes], " _
                    + "[fldProductCategoryID], " _
                    + "[fldProductNutritionFatTotal], " _
                    + "[fldProductCustom3], " _
                    + "[fldProductCustom2], " _
                    + "[fldProductCustom1], " _
                    + "[fldProductCustomText2], " _
                    + "[fldProductCustomText1], " _
                    + "[fldProductPackedWeight], " _
                    + "[fldPriceRetailCost], " _
                    + "[fldPriceRetailPrice1], " _
                    + "[fldPriceRetailPrice2], " _
                    + "[fldPriceRetailPrice3], " _
                    + "[fldPriceRetailPrice4], " _
                    + "[fldPriceRetailPrice5], " _
                    + "[fldPriceRetailPrice6], " _
                    + "[fldProductRetailReadyDescription], " _
                    + "[fldProductRetailReadyPackage], " _
                    + "[fldProductPickedTarget], " _
                    + "[fldProductPickedTargetWeight], " _
                    + "[fldProductRetailReadyFixWeight], " _
                    + "[fldProductPiecesDependent], " _
                    + "[fldPriceRetailPrice7], " _
                    + "[fldPriceRetailPrice8], " _
                    + "[fldPriceRetailPrice9], " _
                    + "[fldPriceRetailPrice10], " _
                    + "[fldProductHideReplenishment], " _
                    + "[fldProductWarningDays], " _
                    + "[fldProductFrozen], " _
                    + "[fldProductExport], " _
                    + "[fldMSAShabuShabuGradeID], " _
                    + "[fldMSAYakinikuGradeID], " _
                    + "[ProductIsSynch], " _
                    + "[ProductLabel], " _
                    + "[ProductMinPrice], " _
                    + "[ProductPrice2], " _
                    + "[fldProductCustom4], " _
                    + "[fldProductCustom5], " _
                    + "[ProductPosForeColor], " _
                    + "[ProductPosBackColor], " _
                    + "[ProductPosSortOrder] " _
                        + "FROM [PRODUCT]"

                ' Define a collection for the WHERE clauses
                Dim lstWhereClauses As New List(Of String)

                ' Add each parameter to the WHERE clause and correctly to the SqlCommand
                For Each spCurrent As SqlClient.SqlParameter In aspParams

                    ' If a parameter isn't named correctly, cancel here
                    If Not spCurrent.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + spCurrent.ParameterName)

                    ' Add the WHERE clause parameters
                    If (TypeOf spCurrent.Value Is String) Then
                        ' The choice rests on the runtime type of Value, not on SqlDbType. The
                        ' value is bound as given, so the caller supplies any wildcards. Example:
                        ' "@fldProductDescription" with Value "%BEEF%" gives
                        ' "[fldProductDescription] LIKE @fldProductDescription" and matches any
                        ' description containing BEEF. A value with no '%' or '_' behaves close to
                        ' equality, while a literal '_' or '%' in the value is still read as a
                        ' wildcard.
                        lstWhereClauses.Add("[" + spCurrent.ParameterName.Trim(New Char() {"@"c}) + "] LIKE " + spCurrent.ParameterName)
                    Else
                        ' A value that is not a System.String uses equality. This covers numbers,
                        ' Booleans, dates and DBNull, and also a SqlString from
                        ' System.Data.SqlTypes, because it is a different type. A parameter with
                        ' SqlDbType NVarChar but Value Nothing therefore gets "=" as well.
                        lstWhereClauses.Add("[" + spCurrent.ParameterName.Trim(New Char() {"@"c}) + "] = " + spCurrent.ParameterName)
                    End If
                Next ' spCurrent

                ' Add the WHERE clauses into the SQL
                If lstWhereClauses.Count > 0 Then
                    ' LIKE and equality conditions are mixed freely and joined with AND. Example:
                    ' "@fldProductCode" = "AB%" with "@fldProductActive" = True gives " WHERE
                    ' [fldProductCode] LIKE @fldProductCode AND [fldProductActive] =
                    ' @fldProductActive".
                    strSQL &= " WHERE " + Join(lstWhereClauses.ToArray, " AND ")
                End If

                ' Initialise the command object.
                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)

                    ' Add parameters
                    cmdToExecute.CommandTimeout = 5
                    ' The parameters are bound unchanged after the text is built. The LIKE pattern
                    ' travels as a parameter value and is never spliced into the SQL.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Wrap the select command in an SqlDataAdapter, ready to fill the table in the dataset
                    Using adpToFill As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)

                        ' Fill the PRODUCT table in the TypedDataSet
                        Dim ds As New clsDsPRODUCT
                        ' Fills the PRODUCT table with every row that matches all the conditions.
                        ' When none match, the table is empty; the dataset is never Nothing.
                        adpToFill.Fill(ds, "PRODUCT")

                        ' Return the dataset
                        Return ds

                    End Using ' adpToFill

                End Using ' cmdToExecute

            Catch exThreadAbort As Threading.ThreadAbortException
                ' As in the other methods, the abort is passed to the trace object and is not
                ' wrapped.
                ptoMethodPerformance.Exception(exThreadAbort)
                ' Rethrows the same abort with its original stack trace.
                Throw

            Catch excError As Exception

                ' Re-throw the error
                ptoMethodPerformance.Exception(excError)
                ' Any SQL error, timeout or parameter-name failure reaches the caller as an
                ' ApplicationException with the original as InnerException, under the same message
                ' prefix the other methods use.
                Throw New System.ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " + excError.Message, excError)

            Finally
            End Try
        End Using

    End Function

    ''' <summary>
    ''' The LIKE-capable filter of GetDataSetLike followed by a checked ORDER BY. The statement is
    ''' assembled in the order SELECT list, WHERE, then ORDER BY, and strOrderBy must pass
    ''' CheckOrderByClause before the text becomes a command.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsPRODUCT

        ' Performance Stopwatch
        Using ptoMethodPerformance As New TraceObject()
            ' The parameter-name check, the ORDER BY check and the database call all raise inside
            ' this Try, so all three surface in the same wrapped form.
            Try

                ' Prepare the SQL SELECT statement
                Dim strSQL As String = "SELECT [fldProductCode], " _
                    + "[fldProductEANBarcode], " _
                    + "[fldProductGeneralStatement], " _
                    + "[fldProductDescription], " _
                    + "[fldProductFixWeight], " _
                    + "[fldProductMinWeight], " _
                    + "[fldProductMaxWeight], " _
                    + "[fldProductMSAGrade], " _
                    + "[fldProductHungStyle], " _
                    + "[fldMSAGrillGradeID], " _
                    + "[fldMSACornGradeID], " _
                    + "[fldMSARoastGradeID], " _
                    + "[fldMSAStirFryGradeID], " _
                    + "[fldMSASlowCookGradeID], " _
                    + "[fldMSAThinSliceGradeID], " _
                    + "[fldProductActive], " _
                    + "[fldProductEnterPieces], " _
                    + "[fldProductPrice], " _
                    + "[fldProductUseExpiry], " _
                    + "[fldProductTareWeight], " _
                    + "[fldProductTypeID], " _
                    + "[fldProductTax], " _
                    + "[fldProductWeightBase], " _
                    + "[fldSpecieCode], " _
                    + "[fldProductPackage], " _
                    + "[fldProductGrade], " _
                    + "[fldProductAccountingCode], " _
                    + "[fldProductMinLevel], " _
                    + "[fldProductValue], " _
                    + "[fldProductLevel], " _
                    + "[fldProductPieces], " _
                    + "[fldProductLevelWeight], " _
                    + "[fldProductMaxLevel2], " _
                    + "[fldProductLastWarning], " _
                    + "[fldProductTriger], " _
                    + "[fldProductNonInventory], " _
                    + "[fldProductLastPrint], " _
                    + "[fldProductLevelDays2], " _
                    + "[fldProductLevelDays], " _
                    + "[fldProductMaxLevel], " _
                    + "[fldProductMinLevel2], " _
                    + "[fldProductCounter], " _
                    + "[fldProductShelfSize], " _
                    + "[fldProductPicked], " _
                    + "[fldProductLocationID], " _
                    + "[fldProductCustCode], " _
                    + "[fldProductPackets], " _
                    + "[fldProductPacked], " _
                    + "[fldProductNutritionAllergens], " _
                    + "[fldProductNutritionIngredients], " _
                    + "[fldProductNutritionPotassium], " _
                    + "[fldProductNutritionSodium], " _
                    + "[fldProductNutritionSugars], " _
                    + "[fldProductNutritionCarbTotal], " _
                    + "[fldProductNutritionFat], " _
                    + "[fldProductNutritionProtein], " _
                    + "[fldProductNutritionEnergy], " _
                    + "[fldProductNutritionSize], " _
                    + "[fldProductNutritionServes], " _
                    + "[fldProductCategoryID], " _
                    + "[fldProductNutritionFatTotal], " _
                    + "[fldProductCustom3], " _
                    + "[fldProductCustom2], " _
                    + "[fldProductCustom1], " _
                    + "[fldProductCustomText2], " _
                    + "[fldProductCustomText1], " _
                    + "[fldProductPackedWeight], " _
                    + "[fldPriceRetailCost], " _
                    + "[fldPriceRetailPrice1], " _
                    + "[fldPriceRetailPrice2], " _
                    + "[fldPriceRetailPrice3], " _
                    + "[fldPriceRetailPrice4], " _
                    + "[fldPriceRetailPrice5], " _
                    + "[fldPriceRetailPrice6], " _
                    + "[fldProductRetailReadyDescription], " _
                    + "[fldProductRetailReadyPackage], " _
                    + "[fldProductPickedTarget], " _
                    + "[fldProductPickedTargetWeight], " _
                    + "[fldProductRetailReadyFixWeight], " _
                    + "[fldProductPiecesDependent], " _
                    + "[fldPriceRetailPrice7], " _
                    + "[fldPriceRetailPrice8], " _
                    + "[fldPriceRetailPrice9], " _
                    + "[fldPriceRetailPrice10], " _
                    + "[fldProductHideReplenishment], " _
                    + "[fldProductWarningDays], " _
                    + "[fldProductFrozen], " _
                    + "[fldProductExport], " _
                    + "[fldMSAShabuShabuGradeID], " _
                    + "[fldMSAYakinikuGradeID], " _
                    + "[ProductIsSynch], " _
                    + "[ProductLabel], " _
                    + "[ProductMinPrice], " _
                    + "[ProductPrice2], " _
                    + "[fldProductCustom4], " _
                    + "[fldProductCustom5], " _
                    + "[ProductPosForeColor], " _
                    + "[ProductPosBackColor], " _
                    + "[ProductPosSortOrder] " _
                        + "FROM [PRODUCT]"

                ' Define a collection for the WHERE clauses
                Dim lstWhereClauses As New List(Of String)

                ' Add each parameter to the WHERE clause and correctly to the SqlCommand
                For Each spCurrent As SqlClient.SqlParameter In aspParams

                    ' If a parameter isn't named correctly, cancel here
                    If Not spCurrent.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + spCurrent.ParameterName)

                    ' Add the WHERE clause parameters
                    If (TypeOf spCurrent.Value Is String) Then
                        ' A String value gives LIKE. Example: "@fldProductDescription" with Value
                        ' "Lamb%" matches descriptions beginning with Lamb. Wildcards come only
                        ' from the value the caller supplies.
                        lstWhereClauses.Add("[" + spCurrent.ParameterName.Trim(New Char() {"@"c}) + "] LIKE " + spCurrent.ParameterName)
                    Else
                        ' Non-String values, including DBNull, Nothing and SqlTypes values, give
                        ' equality. A DBNull value therefore matches no rows under the default
                        ' ANSI_NULLS setting.
                        lstWhereClauses.Add("[" + spCurrent.ParameterName.Trim(New Char() {"@"c}) + "] = " + spCurrent.ParameterName)
                    End If
                Next ' spCurrent

                ' Add the WHERE clauses into the SQL
                If lstWhereClauses.Count > 0 Then
                    ' The conditions are joined with AND, so each added parameter narrows the
                    ' result. With no parameters the WHERE clause is left out and every row is
                    ' sorted and returned.
                    strSQL &= " WHERE " + Join(lstWhereClauses.ToArray, " AND ")
                End If

                ' Add the ORDER BY clause
                CheckOrderByClause(strOrderBy)
                ' The check runs before the append, because the sort text is placed in the SQL
                ' verbatim. Example: "fldProductDescription ASC, [fldProductCode]" passes and
                ' yields "... ORDER BY fldProductDescription ASC, [fldProductCode]".
                strSQL += " ORDER BY " + strOrderBy

                ' Initialise the command object.
                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)

                    ' Add parameters
                    cmdToExecute.CommandTimeout = 5
                    ' Binds the caller's parameter objects under the names already used in the
                    ' WHERE text. An empty array binds nothing.
                    cmdToExecute.Parameters.AddRange(aspParams)

                    ' Wrap the select command in an SqlDataAdapter, ready to fill the table in the dataset
                    Using adpToFill As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)

                        ' Fill the PRODUCT table in the TypedDataSet
                        Dim ds As New clsDsPRODUCT
                        ' Loads the sorted, filtered rows into the PRODUCT table of a new typed
                        ' dataset. The adapter and the command are disposed before the dataset is
                        ' returned.
                        adpToFill.Fill(ds, "PRODUCT")

                        ' Return the dataset
                        Return ds

                    End Using ' adpToFill

                End Using ' cmdToExecute

            Catch exThreadAbort As Threading.ThreadAbortException
                ' The abort goes to the trace object and is not wrapped by the general catch that
                ' follows.
                ptoMethodPerformance.Exception(exThreadAbort)
                ' Rethrows the same abort object unchanged.
                Throw

            Catch excError As Exception

                ' Re-throw the error
                ptoMethodPerformance.Exception(excError)
                ' Wraps sort-list rejections, bad parameter names and SQL failures in one
                ' ApplicationException type with the original kept as InnerException.
                Throw New System.ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " + excError.Message, excError)

            Finally

            End Try
        End Using

    End Function

    ' This function retrieves PRODUCT table data for the given parameters.
    Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal strfldProductCode As System.String) As clsDsPRODUCT

        ' Performance Stopwatch
        Using ptoMethodPerformance As New TraceObject()
            ' Loads the rows whose fldProductCode equals strfldProductCode. An unknown code gives
            ' an empty PRODUCT table, not an exception. Errors raised while binding or executing
            ' are wrapped by the general catch.
            Try

                ' Prepare the SQL SELECT statement
                Dim strSQL As String = "SELECT [fldProductCode], " _
                    + "[fldProductEANBarcode], " _
                    + "[fldProductGeneralStatement], " _
                    + "[fldProductDescription], " _
                    + "[fldProductFixWeight], " _
                    + "[fldProductMinWeight], " _
                    + "[fldProductMaxWeight], " _
                    + "[fldProductMSAGrade], " _
                    + "[fldProductHungStyle], " _
                    + "[fldMSAGrillGradeID], " _
                    + "[fldMSACornGradeID], " _
                    + "[fldMSARoastGradeID], " _
                    + "[fldMSAStirFryGradeID], " _
                    + "[fldMSASlowCookGradeID], " _
                    + "[fldMSAThinSliceGradeID], " _
                    + "[fldProductActive], " _
                    + "[fldProductEnterPieces], " _
                    + "[fldProductPrice], " _
                    + "[fldProductUseExpiry], " _
                    + "[fldProductTareWeight], " _
                    + "[fldProductTypeID], " _
                    + "[fldProductTax], " _
                    + "[fldProductWeightBase], " _
                    + "[fldSpecieCode], " _
                    + "[fldProductPackage], " _
                    + "[fldProductGrade], " _
                    + "[fldProductAccountingCode], " _
                    + "[fldProductMinLevel], " _
                    + "[fldProductValue], " _
                    + "[fldProductLevel], " _
                    + "[fldProductPieces], " _
                    + "[fldProductLevelWeight], " _
                    + "[fldProductMaxLevel2], " _
                    + "[fldProductLastWarning], " _
                    + "[fldProductTriger], " _
                    + "[fldProductNonInventory], " _
                    + "[fldProductLastPrint], " _
                    + "[fldProductLevelDays2], " _
                    + "[fldProductLevelDays], " _
                    + "[fldProductMaxLevel], " _
                    + "[fldProductMinLevel2], " _
                    + "[fldProductCounter], " _
                    + "[fldProductShelfSize], " _
                    + "[fldProductPicked], " _
                    + "[fldProductLocationID], " _
                    + "[fldProductCustCode], " _
                    + "[fldProductPackets], " _
                    + "[fldProductPacked], " _
                    + "[fldProductNutritionAllergens], " _
                    + "[fldProductNutritionIngredients], " _
                    + "[fldProductNutritionPotassium], " _
                    + "[fldProductNutritionSodium], " _
                    + "[fldProductNutritionSugars], " _
                    + "[fldProductNutritionCarbTotal], " _
                    + "[fldProductNutritionFat], " _
                    + "[fldProductNutritionProtein], " _
                    + "[fldProductNutritionEnergy], " _
                    + "[fldProductNutritionSize], " _
                    + "[fldProductNutritionServes], " _
                    + "[fldProductCategoryID], " _
                    + "[fldProductNutritionFatTotal], " _
                    + "[fldProductCustom3], " _
                    + "[fldProductCustom2], " _
                    + "[fldProductCustom1], " _
                    + "[fldProductCustomText2], " _
                    + "[fldProductCustomText1], " _
                    + "[fldProductPackedWeight], " _
                    + "[fldPriceRetailCost], " _
                    + "[fldPriceRetailPrice1], " _
                    + "[fldPriceRetailPrice2], " _
                    + "[fldPriceRetailPrice3], " _
                    + "[fldPriceRetailPrice4], " _
                    + "[fldPriceRetailPrice5], " _
                    + "[fldPriceRetailPrice6], " _
                    + "[fldProductRetailReadyDescription], " _
                    + "[fldProductRetailReadyPackage], " _
                    + "[fldProductPickedTarget], " _
                    + "[fldProductPickedTargetWeight], " _
                    + "[fldProductRetailReadyFixWeight], " _
                    + "[fldProductPiecesDependent], " _
                    + "[fldPriceRetailPrice7], " _
                    + "[fldPriceRetailPrice8], " _
                    + "[fldPriceRetailPrice9], " _
                    + "[fldPriceRetailPrice10], " _
                    + "[fldProductHideReplenishment], " _
                    + "[fldProductWarningDays], " _
                    + "[fldProductFrozen], " _
                    + "[fldProductExport], " _
                    + "[fldMSAShabuShabuGradeID], " _
                    + "[fldMSAYakinikuGradeID], " _
                    + "[ProductIsSynch], " _
                    + "[ProductLabel], " _
                    + "[ProductMinPrice], " _
                    + "[ProductPrice2], " _
                    + "[fldProductCustom4], " _
                    + "[fldProductCustom5], " _
                    + "[ProductPosForeColor], " _
                    + "[ProductPosBackColor], " _
                    + "[ProductPosSortOrder] " _
                        + "FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"

                ' Initialise the command object.
                Using cmdToExecute As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)

                    ' Add parameters
                    cmdToExecute.CommandTimeout = 5
                    ' AddWithValue infers the parameter type from the String value. If
                    ' strfldProductCode is Nothing, the parameter is left without a value,
                    ' execution fails, and the failure arrives at the general catch as a wrapped
                    ' ApplicationException.
                    cmdToExecute.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    ' Wrap the select command in an SqlDataAdapter, ready to fill the table in the dataset
                    Using adpToFill As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmdToExecute)

                        ' Fill the PRODUCT table in the TypedDataSet
                        Dim ds As New clsDsPRODUCT
                        ' Fills the PRODUCT table with the rows for that code. How many rows that
                        ' is depends on the table's constraints, not on this method.
                        adpToFill.Fill(ds, "PRODUCT")

                        ' Return the dataset
                        Return ds

                    End Using ' adpToFill

                End Using ' cmdToExecute

            Catch exThreadAbort As Threading.ThreadAbortException
                ' A thread abort is passed to the trace object and is not wrapped.
                ptoMethodPerformance.Exception(exThreadAbort)
                ' Rethrows the abort with its stack trace.
                Throw

            Catch excError As Exception

                ' Re-throw the error
                ptoMethodPerformance.Exception(excError)
                ' A missing code value, a timeout after five seconds or any SqlException is
                ' wrapped here, with the original error kept as InnerException.
                Throw New System.ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " + excError.Message, excError)

            Finally

            End Try
        End Using

    End Function

    ' Accepts only column names, brackets, dots, commas and ASC/DESC words in an ORDER BY list
    Private Shared Sub CheckOrderByClause(ByVal strOrderBy As String)
        ' Nothing and the empty string are both rejected, the empty string because the pattern
        ' needs at least one column name. Each name is plain or bracketed, optionally dotted and
        ' followed by ASC or DESC, and no other word passes. "[fldProductCode] DESC,
        ' fldProductDescription" passes, while "fldProductCode;" or "LEN(fldProductCode)" fail.
        ' Column names are not checked against the table here, so an unknown column still fails
        ' on the server.
        If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then
            ' The rejected text is placed in the message; for Nothing the message simply ends
            ' after the colon. Every caller in this file runs this check inside its Try, so this
            ' ArgumentException reaches the callers' callers as the InnerException of an
            ' ApplicationException.
            Throw New System.ArgumentException("Invalid ORDER BY clause: " + strOrderBy)
        End If
    End Sub

End Class
