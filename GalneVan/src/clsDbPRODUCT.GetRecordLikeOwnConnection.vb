' Reads rows of the PRODUCT table into the typed clsDsPRODUCT dataset or into a single typed
' clsDrPRODUCT row. Every method builds a SELECT over the same fixed column list and loads the
' result through a SqlDataAdapter with a five-second command timeout; all but GetDataRow can
' filter through SqlParameter objects. The first four readers open their own connection from
' g_strConnectionString and dispose it before returning, while GetDataRow runs on a connection the
' caller supplies. Each call is wrapped in a modPerformance.TraceObject, which is handed any
' exception before it is rethrown. Failures other than a thread abort reach the caller as an
' ApplicationException that carries the original as its inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPRODUCT

    ' *********************************************************************************************
    ' * procedureName: GetDataSet
    ' * description: Retrieves records from the PRODUCT Table and returns a strongly-typed Dataset.
    ' *********************************************************************************************
    Friend Shared Function GetDataSet(ByVal strfldProductCode As String) As clsDsPRODUCT

        ' The trace object spans the whole call, including the Return, so it is disposed only
        ' after the dataset has been produced or the exception has left the method.
        Using mytrace As New modPerformance.TraceObject()

            ' Left unassigned here on purpose: the Return at the end is reached only after Fill
            ' has run, because both Catch blocks finish by throwing.
            Dim dsDataSet As clsDsPRODUCT

            ' Opening the connection, executing and filling all sit inside this Try, so a failed
            ' Open, a timeout or an unknown column all reach the same two handlers.
            Try

                ' Prepare the TSQL Command 
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"

                ' A connection is created for each call and disposed by the Using even when Open
                ' or Fill throws, so no connection outlives this method.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open the Connection
                    scConnection.Open()

                    ' Initialise a Sql Command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Initialise the Sql Command Timeout
                        scCommand.CommandTimeout = 5

                        ' Add Parameters
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                        ' Initialise a DataAdapter object
                        Using daDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            ' A new dataset for each call keeps rows from earlier calls out of
                            ' this result.
                            dsDataSet = New clsDsPRODUCT()
                            ' Rows go to the dataset's PRODUCT table; a code that matches nothing
                            ' still returns the dataset, with that table empty rather than
                            ' Nothing. A Nothing product code leaves the parameter without a
                            ' value, so SQL Server rejects the statement as missing
                            ' @fldProductCode and the error comes back wrapped.
                            daDataAdapter.Fill(dsDataSet, "PRODUCT")
                        End Using
                    End Using

                    ' Close the connection
                    scConnection.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' The abort is still reported to the trace before it propagates.
                mytrace.Exception(exThread)
                ' Rethrown unchanged so a thread abort keeps its own type and stack instead of
                ' being turned into an ApplicationException by the general handler below.
                Throw
            Catch ex As Exception
                ' Every other failure, such as a SqlException from the five-second timeout, is
                ' reported to the trace first.
                mytrace.Exception(ex)
                ' The new message is the method prefix followed by the original message, and the
                ' original exception stays available as InnerException for callers that need its
                ' details.
                Throw New ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

            ' Return the typed DataSet
            Return dsDataSet
        End Using
    End Function

    ' *********************************************************************************************
    ' * procedureName: GetDataSetSort
    ' * description: Retrieves records from the PRODUCT Table and returns a strongly-typed Dataset.
    ' *********************************************************************************************
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal strfldProductCode As String) As clsDsPRODUCT

        ' Same query and flow as GetDataSet, with strOrderBy appended as the ORDER BY text, so the
        ' set of rows matches GetDataSet and only their order differs.
        Using mytrace As New modPerformance.TraceObject()

            Dim dsDataSet As clsDsPRODUCT

            ' The sort check sits inside this Try, so its ApplicationException is caught by the
            ' general handler and rethrown wrapped: for a rejected value S the caller sees the
            ' retrieval-error prefix followed by "Invalid sort expression: S", with the check's
            ' exception as InnerException.
            Try

                ' Only allow a list of column names, each with an optional ASC or DESC, in the sort expression
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)

                ' Prepare the TSQL Command 
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode ORDER BY " & strOrderBy

                ' The sort text is spliced into the statement rather than bound, because ORDER BY
                ' needs column names and SQL parameters can only supply values; the pattern check
                ' above is the only limit on that text. With strOrderBy = "fldProductDescription
                ' DESC", and if the pattern accepts it, the statement ends in "= @fldProductCode
                ' ORDER BY fldProductDescription DESC".
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open the Connection
                    scConnection.Open()

                    ' Initialise a Sql Command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Initialise the Sql Command Timeout
                        scCommand.CommandTimeout = 5

                        ' Add Parameters
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                        ' Initialise a DataAdapter object
                        Using daDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            ' A fresh dataset per call, as in GetDataSet.
                            dsDataSet = New clsDsPRODUCT()
                            ' Fill adds rows in the order the reader returns them, so the PRODUCT
                            ' table keeps the ORDER BY sequence.
                            daDataAdapter.Fill(dsDataSet, "PRODUCT")
                        End Using
                    End Using

                    ' Close the connection
                    scConnection.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' The abort goes to the trace like any other failure.
                mytrace.Exception(exThread)
                ' Rethrown unwrapped, keeping the ThreadAbortException type for the caller.
                Throw
            Catch ex As Exception
                mytrace.Exception(ex)
                ' Any other failure, including the sort-expression rejection above, leaves as an
                ' ApplicationException with the original as InnerException.
                Throw New ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

            ' Return the typed DataSet
            Return dsDataSet
        End Using
    End Function

    ' *********************************************************************************************
    ' * procedureName: GetRecord
    ' * description: Retrieves records from the PRODUCT Table and returns a strongly-typed Dataset.
    ' *********************************************************************************************
    Friend Shared Function GetRecord(ByVal strfldProductCode As String) As clsDsPRODUCT

        ' This overload runs the same statement as GetDataSet, returning every row whose
        ' fldProductCode equals the argument in a new typed dataset.
        Using mytrace As New modPerformance.TraceObject()

            Dim dsDataSet As clsDsPRODUCT

            Try

                ' Prepare the TSQL Command 
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"

                ' Opened explicitly before Fill; an adapter leaves an already-open connection
                ' open, so the Close below and the end of the Using are what shut it.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open the Connection
                    scConnection.Open()

                    ' Initialise a Sql Command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Initialise the Sql Command Timeout
                        scCommand.CommandTimeout = 5

                        ' Add Parameters
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                        ' Initialise a DataAdapter object
                        Using daDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dsDataSet = New clsDsPRODUCT()
                            ' No match gives an empty PRODUCT table, not Nothing.
                            daDataAdapter.Fill(dsDataSet, "PRODUCT")
                        End Using
                    End Using

                    ' Close the connection
                    scConnection.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                mytrace.Exception(exThread)
                ' Rethrown as is, so the abort is not wrapped.
                Throw
            Catch ex As Exception
                mytrace.Exception(ex)
                ' Both GetRecord overloads use the same prefix, so the message alone does not say
                ' which overload failed; the inner exception does.
                Throw New ApplicationException("clsDbPRODUCT.GetRecord: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

            ' Return the typed DataSet
            Return dsDataSet
        End Using
    End Function

    ' *********************************************************************************************
    ' * procedureName GetRecord
    ' * description: Retrieves records from a parameterised query and returns a strongly typed 
    ' *               Data Set.
    ' *********************************************************************************************
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPRODUCT

        ' Builds its WHERE clause from the parameters themselves: each parameter name without its
        ' '@' is taken as a PRODUCT column and compared for equality with that same parameter.
        Using mytrace As New modPerformance.TraceObject()

            Dim dsDataSet As clsDsPRODUCT

            Try
                ' Prepare the Where Clause
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                ' One condition per parameter, kept in the order the caller passed them.
                Dim arrWhere As New List(Of String)

                ' Prepare the TSQL Command 
                strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                ' With no parameters the loop adds nothing and the query returns the whole PRODUCT
                ' table. A Nothing element in the array throws a NullReferenceException on
                ' ParameterName, which surfaces wrapped.
                For Each spParam In aspParams
                    ' The '@' is required because the name serves both as the placeholder in the
                    ' SQL text and, stripped, as the column name; a name such as "fldSpecieCode"
                    ' is rejected here, before any connection is opened.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim removes '@' from both ends, so "@fldSpecieCode" gives "[fldSpecieCode]
                    ' = @fldSpecieCode". The column part is whatever the caller wrote, so a name
                    ' that is not a PRODUCT column fails at execution as an invalid column and
                    ' comes back wrapped.
                    arrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Conditions are joined with AND, so @fldSpecieCode and @fldProductActive give "
                ' WHERE [fldSpecieCode] = @fldSpecieCode AND [fldProductActive] =
                ' @fldProductActive" and a row must match every value; a DBNull value compared
                ' with "=" matches no rows under SQL Server's default null handling.
                If arrWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(arrWhere.ToArray, " AND ")

                ' Inside this connection the caller's own SqlParameter objects are added to the
                ' command. A parameter can belong to only one command's collection and stays there
                ' after that command is disposed, so each call needs newly created parameters;
                ' passing one reused from an earlier call makes AddRange throw, and that error is
                ' wrapped like any other.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open the Connection
                    scConnection.Open()

                    ' Initialise a Sql Command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        ' Initialise the Sql Command Timeout
                        scCommand.CommandTimeout = 5

                        ' Add Parameters
                        scCommand.Parameters.AddRange(aspParams)

                        ' Initialise a DataAdapter object
                        Using daDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            ' A new dataset per call, filled only with rows that satisfy every
                            ' condition.
                            dsDataSet = New clsDsPRODUCT()
                            daDataAdapter.Fill(dsDataSet, "PRODUCT")
                        End Using
                    End Using

                    ' Close the connection
                    scConnection.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                mytrace.Exception(exThread)
                ' Thread aborts bypass the wrapping below.
                Throw
            Catch ex As Exception
                mytrace.Exception(ex)
                ' Other failures, including the missing '@' check above, come back as an
                ' ApplicationException with the original inside.
                Throw New ApplicationException("clsDbPRODUCT.GetRecord: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

            ' Return the typed DataSet
            Return dsDataSet
        End Using
    End Function

    ' *********************************************************************************************
    ' * procedureName GetRecordLike
    ' * description: Retrieves records from a parameterised query and returns a strongly typed Data 
    ' *               Set. If the value is a String, then a LIKE comparison is used.
    ' *********************************************************************************************
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPRODUCT

        ' Works like the ParamArray GetRecord except that the comparison chosen for each condition
        ' depends on the parameter's runtime value.
        Using mytrace As New modPerformance.TraceObject()

            Dim dsDataSet As clsDsPRODUCT

            Try
                ' Prepare the Where Clause
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim arrWhere As New List(Of String)

                ' Prepare the TSQL Command 
                strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
                ' Parameters are checked and turned into conditions in the order given, with the
                ' same '@' rule as GetRecord.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only a value whose runtime type is String takes LIKE; Integer, Boolean,
                    ' DateTime, DBNull and Nothing values all take '=', since TypeOf Nothing Is
                    ' String is False.
                    If TypeOf spParam.Value Is String Then
                        ' The caller supplies any wildcards inside the value: with
                        ' @fldProductDescription set to "Beef%" this condition matches
                        ' descriptions starting with Beef, while a value with no % or _ behaves as
                        ' an exact match. Literal %, _ or [ in a search value act as pattern
                        ' characters unless the caller escapes them.
                        arrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values keep the equality test used by GetRecord.
                        arrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Mixed parameters still combine with AND: @fldProductDescription = "%Lamb%" and
                ' @fldProductActive = True give "[fldProductDescription] LIKE
                ' @fldProductDescription AND [fldProductActive] = @fldProductActive".
                If arrWhere.Count > 0 Then strSQL = strSQL & " WHERE " & Join(arrWhere.ToArray, " AND ")

                ' Same per-call connection and the same parameter-ownership rule as the ParamArray
                ' GetRecord.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Open the Connection
                    scConnection.Open()

                    ' Initialise a Sql Command object
                    Using scCommand As New SqlCommand(strSQL, scConnection)

                        ' Initialise the Sql Command Timeout
                        scCommand.CommandTimeout = 5

                        ' Add Parameters
                        scCommand.Parameters.AddRange(aspParams)

                        ' Initialise a DataAdapter object
                        Using daDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            dsDataSet = New clsDsPRODUCT()
                            ' A string value of "%" matches every non-null value in its column, so
                            ' that condition filters out only nulls.
                            daDataAdapter.Fill(dsDataSet, "PRODUCT")
                        End Using
                    End Using

                    ' Close the connection
                    scConnection.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                mytrace.Exception(exThread)
                Throw
            Catch ex As Exception
                mytrace.Exception(ex)
                ' Wrapped with the GetRecord prefix, like both GetRecord overloads.
                Throw New ApplicationException("clsDbPRODUCT.GetRecord: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

            ' Return the typed DataSet
            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row the server yields from an unfiltered, unordered SELECT of PRODUCT on
    ''' the caller's connection, or Nothing when the table is empty; without ORDER BY, which row
    ''' comes first is not fixed. The method neither opens nor closes scConnection itself: if it is
    ''' closed, Fill opens it and closes it again, and if it is open it stays open for the caller.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As clsDbPRODUCT.clsDrPRODUCT

        Using mytrace As New modPerformance.TraceObject()
            ' Starts as Nothing so an empty table returns Nothing instead of failing on Rows(0).
            Dim drDataRow As clsDrPRODUCT = Nothing

            ' No connection is created here, so nothing in this Try disposes scConnection; its
            ' lifetime stays with the caller.
            Try
                ' Prepare the TSQL Command 
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

                ' Initialise a Sql Command object
                Using scCommand As New SqlCommand(strSQL, scConnection)

                    ' Initialise the Sql Command Timeout
                    scCommand.CommandTimeout = 5

                    ' Initialise a DataAdapter object
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        ' Initialise a typed DataTable object
                        Using dtDataTable As New clsDbPRODUCT.clsDtPRODUCT()
                            ' Fill the DataTable
                            daDataAdapter.Fill(dtDataTable)
                            ' Retrieve the first DataRow
                            If dtDataTable.Rows.Count > 0 Then drDataRow = CType(dtDataTable.Rows(0), clsDbPRODUCT.clsDrPRODUCT)
                        End Using
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' Aborts are traced and passed on unwrapped.
                mytrace.Exception(exThread)
                Throw
            Catch ex As Exception
                ' Failures on the supplied connection, such as a timeout or a connection that
                ' cannot be opened, are traced here.
                mytrace.Exception(ex)
                ' Wrapped with the GetDataRow prefix and the original kept as InnerException.
                Throw New ApplicationException("clsDbPRODUCT.GetDataRow: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
            End Try

            ' Nothing when PRODUCT had no rows; otherwise the typed row cast from the first row of
            ' the filled clsDtPRODUCT.
            Return drDataRow
        End Using
    End Function

End Class
