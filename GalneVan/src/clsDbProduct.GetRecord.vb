' Reads rows of the Product table, always with the same fixed column list, into the typed
' clsDsProduct DataSet, or returns a single clsDrProduct row. GetDataSet and the String overload
' of GetRecord filter on one product code. GetDataSetSort adds a caller-supplied ORDER BY once it
' passes the g_strOrderByListPattern check. The ParamArray GetRecord and GetRecordLike turn the
' names of caller-built SqlParameters into an AND-joined WHERE clause. Every method except
' GetDataRow opens and disposes its own connection from modGlobals.g_strConnectionString, and each
' one runs inside a TraceObject that is handed any exception before it is rethrown, wrapped in an
' ApplicationException unless it is a ThreadAbortException.
Imports System.Data.SqlClient
Imports System.Text

Partial Public NotInheritable Class clsDbProduct

#Region "Database Methods"

#Region "GetDataSet"

    ''' <summary>
    ''' A method to retrieve all records from the table "Product" and store in a <see cref="clsDsProduct"/> DataSet
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal strfldProductCode As String) As clsDsProduct

        ' The TraceObject spans the whole method body, so its Dispose runs on both the return path
        ' and the throw path, after any exception has been passed to its Exception method in the
        ' Catch blocks below.
        Using [to] As New modPerformance.TraceObject()

            'Initialise the return variable
            Dim dsRecords As clsDsProduct

            'Declare the SQL String
            Dim strSQL As String =
                            "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] " &
                            "WHERE [fldProductCode] = @fldProductCode"

            ' dsRecords is assigned only inside the Try, and every Catch rethrows, so the Return
            ' after End Try is reached only when Fill has run.
            Try

                ' A new connection is made for each call. The Using disposes it even when Open,
                ' the command or Fill throws, and that is the only release on the failure path
                ' because the explicit Close below is skipped then.
                Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    ' Opening explicitly means Fill finds the connection already open and leaves
                    ' it open, so closing it stays with this method rather than the adapter.
                    scConnection.Open()

                    ' CommandTimeout is in seconds, so the query may run for one minute before
                    ' failing. AddWithValue infers the SQL type from the .NET value, so a String
                    ' code becomes an nvarchar parameter, while a Nothing code leaves the
                    ' parameter unsupplied and the server rejects the query, which reaches the
                    ' caller as the ApplicationException below.
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                        'Set the Command Timeout
                        scCommand.CommandTimeout = 60

                        'Add the parameters
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                        ' The adapter is given only a select command, so it reads rows and has no
                        ' commands for writing changes back.
                        Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            'Fill the DataSet
                            dsRecords = New clsDsProduct()
                            ' Fill puts the rows into the DataSet table named "Product", adding
                            ' one if the typed set has no table of that name. A code with no match
                            ' leaves that table empty rather than returning Nothing, so callers
                            ' check the row count.
                            daAdapter.Fill(dsRecords, "Product")

                        End Using
                    End Using

                    ' On success, both this Close and the Dispose at End Using release the
                    ' connection, and releasing it twice does no harm.
                    scConnection.Close()

                End Using

            Catch tex As Threading.ThreadAbortException
                ' ThreadAbortException is caught ahead of the general handler, so it is logged and
                ' then rethrown as is instead of being wrapped like other errors.
                [to].Exception(tex)
                Throw
            Catch ex As Exception
                ' Every other failure, from a refused connection to a timeout, is logged first and
                ' then wrapped.
                [to].Exception(ex)
                ' The wrapper keeps the original as InnerException and puts the method name before
                ' its message, so a timeout reads "clsDbProduct.GetDataSet: Error retrieving data
                ' from table "Product": " followed by the SqlException text.
                Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            'Return the DataSet
            Return dsRecords

        End Using

    End Function

    ''' <summary>
    ''' Runs the same query as GetDataSet, with strOrderBy appended after ORDER BY as raw SQL text,
    ''' because a sort clause cannot be sent as a parameter. It names columns,
    ''' optionally with ASC or DESC, for example "[fldProductDescription] DESC, fldProductCode".
    ''' Nothing skips the check below and an empty string passes it; both sort in no set order.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal strfldProductCode As String) As clsDsProduct

        ' When strOrderBy is Nothing or empty, the clause becomes ORDER BY (SELECT NULL), a
        ' constant expression that SQL Server accepts where an ORDER BY with nothing after it
        ' would be a syntax error. The text is assembled before the check, but nothing is sent to
        ' the server until the check has passed.
        Using [to] As New modPerformance.TraceObject()
            'Initialise the return variable
            Dim dsRecords As clsDsProduct

            'Declare the SQL String
            Dim strSQL As String =
                            "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] " &
                            "WHERE [fldProductCode] = @fldProductCode ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

            ' The pattern check sits inside the Try, so a rejected sort is logged and then wrapped
            ' by the general Catch. For example, "fldProductCode;" reaches the caller as
            ' "clsDbProduct.GetDataSet: Error retrieving data from table "Product": Invalid sort
            ' order: fldProductCode;".
            Try

                'Only allow column names, brackets, commas and sort keywords in the ORDER BY clause
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

                ' The connection lifetime matches GetDataSet: the Using disposes it on every path,
                ' and the explicit Close is reached only on success.
                Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    scConnection.Open()

                    ' The product code is still bound as a parameter; only the sort text is joined
                    ' into the statement.
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                        'Set the Command Timeout
                        scCommand.CommandTimeout = 60

                        'Add the parameters
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                        Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            'Fill the DataSet
                            dsRecords = New clsDsProduct()
                            ' The WHERE clause still limits the result to one product code, so the
                            ' ORDER BY only orders rows that share that code.
                            daAdapter.Fill(dsRecords, "Product")

                        End Using
                    End Using

                    ' This Close is reached only on success; the Dispose at End Using covers the
                    ' failure path.
                    scConnection.Close()

                End Using

            Catch tex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unwrapped, exactly as in GetDataSet.
                [to].Exception(tex)
                Throw
            Catch ex As Exception
                ' Any failure here, including a rejected sort order, is logged before being
                ' wrapped.
                [to].Exception(ex)
                ' The message carries the GetDataSet prefix, so a log line with that prefix may
                ' have come from either GetDataSet or GetDataSetSort.
                Throw New ApplicationException("clsDbProduct.GetDataSet: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            'Return the DataSet
            Return dsRecords

        End Using

    End Function

#End Region

#Region "GetRecord"

    ''' <summary>
    ''' A method to retrieve records from the table "Product" and store in a <see cref="clsDsProduct"/> DataSet
    ''' </summary>
    Friend Shared Function GetRecord(ByVal strfldProductCode As String) As clsDsProduct

        ' This overload sends the same statement and parameter as GetDataSet and returns a DataSet
        ' of the same shape; only the method name in its error text differs. Because a single
        ' String argument binds to this overload, a call with no arguments at all goes to the
        ' ParamArray overload instead.
        Using [to] As New modPerformance.TraceObject()
            'Initialise the return variable
            Dim dsRecords As clsDsProduct

            'Declare the SQL String
            Dim strSQL As String =
                            "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] " &
                            "WHERE [fldProductCode] = @fldProductCode"

            ' As in GetDataSet, the Return below is reached only after Fill has run, because both
            ' Catch blocks rethrow.
            Try

                ' A separate connection is made and disposed for each lookup, so repeated calls do
                ' not share state.
                Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    scConnection.Open()

                    ' The code is sent as a parameter value, so quotes or brackets in it are
                    ' matched as plain characters rather than read as SQL.
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                        'Set the Command Timeout
                        scCommand.CommandTimeout = 60

                        'Add the parameters
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                        Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            'Fill the DataSet
                            dsRecords = New clsDsProduct()
                            ' An unknown code gives an empty "Product" table, never Nothing.
                            daAdapter.Fill(dsRecords, "Product")

                        End Using
                    End Using

                    ' This Close runs only on the success path; the Using still disposes the
                    ' connection when an exception skips it.
                    scConnection.Close()

                End Using

            Catch tex As Threading.ThreadAbortException
                ' Aborts pass through unwrapped so that the caller sees the original exception
                ' type.
                [to].Exception(tex)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                ' Errors from this method carry the GetRecord prefix together with the inner
                ' message.
                Throw New ApplicationException("clsDbProduct.GetRecord: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            'Return the DataSet
            Return dsRecords

        End Using

    End Function

    ''' <summary>
    ''' A method to retrieve a record from the table "Product", using the defined <paramref name="aspParams"/> SQL Parameters, and store in a <see cref="clsDsProduct"/> DataSet
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsProduct

        ' The filter is built entirely from the parameter names, so each name must be an '@'
        ' followed by an existing Product column. A column name the table lacks fails at the
        ' server and comes back wrapped.
        Using [to] As New modPerformance.TraceObject()
            'Initialise the return variable
            Dim dsRecords As clsDsProduct

            ' The WHERE clause is built inside the Try, so a bad name is logged and wrapped too.
            ' Each name, with every '@' trimmed from both ends, becomes a bracketed column
            ' compared with that same parameter: "@fldSpecieCode" gives "[fldSpecieCode] =
            ' @fldSpecieCode", and a second "@fldProductActive" appends " AND [fldProductActive] =
            ' @fldProductActive". A name without the leading '@' throws, and an empty array adds
            ' no WHERE, which returns every row.
            Try

                'Declare the SQL String
                Dim strSQL As String =
                        "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                'Add the WHERE clause, based on the passed in parameters
                'Declare an array of parameter names
                Dim astrWhereClause As New List(Of String)

                'If we have been passed and SQL parameters
                For Each spParam In aspParams

                    'Check that the SQL Parameter has the leading "@" character (a valid SQL Column name)
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'Add the parameter name to the array of WHERE clauses
                    astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next

                'If we have any WHERE clauses
                If astrWhereClause.Count > 0 Then

                    'Construct the WHERE clause
                    strSQL = strSQL & " WHERE " & Join(astrWhereClause.ToArray, " AND ")

                End If

                ' The connection is opened only after the SQL text is complete, so a rejected
                ' parameter name never opens one.
                Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    scConnection.Open()

                    ' AddRange attaches the caller's own SqlParameter objects, and an object
                    ' already held by another command's parameter collection is refused with an
                    ' exception. Because every condition uses =, a DBNull value matches no rows
                    ' under the default ANSI_NULLS setting, since column = NULL is never true.
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                        'Set the Command Timeout
                        scCommand.CommandTimeout = 60

                        'Add the parameters
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            'Fill the DataSet
                            dsRecords = New clsDsProduct()
                            ' Only rows meeting every AND-ed condition land in the "Product"
                            ' table; with no parameters, that is the whole table.
                            daAdapter.Fill(dsRecords, "Product")

                        End Using
                    End Using

                    ' Close is reached only on success; the End Using disposes the connection on
                    ' every path.
                    scConnection.Close()

                End Using

            Catch tex As Threading.ThreadAbortException
                ' A thread abort is not wrapped, so its type reaches the caller unchanged.
                [to].Exception(tex)
                Throw
            Catch ex As Exception
                ' Failures here include the missing-'@' check above as well as connection and
                ' query errors.
                [to].Exception(ex)
                ' A name such as "fldSpecieCode" surfaces as "clsDbProduct.GetRecord: Error
                ' retrieving data from table "Product": Parameter name missing leading '@'.
                ' Parameter: fldSpecieCode".
                Throw New ApplicationException("clsDbProduct.GetRecord: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            'Return the DataSet
            Return dsRecords

        End Using

    End Function

    ''' <summary>
    ''' Builds the filter the same way as the ParamArray GetRecord, except that a parameter whose
    ''' Value is a String is compared with LIKE rather than =. No wildcards are added here, so any
    ''' that are wanted must already be in the value. With no parameters, every row is returned, and
    ''' when nothing matches the table is empty.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsProduct

        ' The trace and exception handling match the other methods, so a pattern or connection
        ' failure is logged before it is rethrown.
        Using [to] As New modPerformance.TraceObject()
            'Initialise the return variable
            Dim dsRecords As clsDsProduct

            ' The clause is built inside the Try, so a name missing its '@' is logged and wrapped
            ' like a database error.
            Try

                'Declare the SQL String
                Dim strSQL As String =
                        "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                'Add the WHERE clause, based on the passed in parameters
                'Declare an array of parameter names
                Dim astrWhereClause As New List(Of String)

                'If we have been passed and SQL parameters
                For Each spParam In aspParams

                    'Check that the SQL Parameter has the leading "@" character (a valid SQL Column name)
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'Add the parameter name to the array of WHERE clauses
                    If TypeOf spParam.Value Is String Then
                        ' For example, "@fldProductDescription" with Value "Beef%" gives
                        ' "[fldProductDescription] LIKE @fldProductDescription", which matches any
                        ' description starting with Beef. A value of "Beef" with no wildcard
                        ' matches only "Beef" itself, and any '%' or '_' inside a value acts as a
                        ' wildcard.
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Any value that is not a String takes this branch and is compared with =,
                        ' such as an Integer 3 for "@fldProductTypeID", or DBNull. A Nothing value
                        ' also lands here, because TypeOf Nothing Is String is False.
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next

                'If we have any WHERE clauses
                If astrWhereClause.Count > 0 Then

                    'Construct the WHERE clause
                    strSQL = strSQL & " WHERE " & Join(astrWhereClause.ToArray, " AND ")

                End If

                ' The connection is created only after the whole WHERE clause has been built.
                Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    scConnection.Open()

                    ' As in GetRecord, the caller's SqlParameter objects are attached to this
                    ' command through AddRange.
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                        'Set the Command Timeout
                        scCommand.CommandTimeout = 60

                        'Add the parameters
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            'Fill the DataSet
                            dsRecords = New clsDsProduct()
                            ' The result holds the rows meeting every LIKE and = condition, in no
                            ' set order, because no ORDER BY is added.
                            daAdapter.Fill(dsRecords, "Product")

                        End Using
                    End Using

                    ' This Close is skipped on failure, and the Using disposes the connection
                    ' then.
                    scConnection.Close()

                End Using

            Catch tex As Threading.ThreadAbortException
                ' A thread abort is passed on unwrapped.
                [to].Exception(tex)
                Throw
            Catch ex As Exception
                [to].Exception(ex)
                ' The message uses the GetRecord prefix, so a log line with that prefix may come
                ' from either GetRecord overload or from this method.
                Throw New ApplicationException("clsDbProduct.GetRecord: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            'Return the DataSet
            Return dsRecords

        End Using

    End Function

#End Region

#Region "GetDataRow"

    ''' <summary>
    ''' A method to retrieve the first record from the table "Product" as a <see cref="clsDbProduct.clsDrProduct"/> DataRow
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As clsDrProduct

        ' Unlike the other methods, this one reads through a connection the caller owns and never
        ' closes or disposes it. With no WHERE and no ORDER BY, the first row is whichever row the
        ' server returns first, and the whole table is read in order to take it.
        Using [to] As New modPerformance.TraceObject()

            'Initialise the return variable
            Dim drProduct As clsDrProduct = Nothing

            'Declare the SQL String
            Dim strSQL As String =
                "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

            ' There is no connection handling inside the Try; errors from the caller's connection
            ' are logged and wrapped in the same way as query errors.
            Try

                ' If the caller's connection is closed, Fill opens it for the read and closes it
                ' again, so the connection is left in the state the caller handed it over.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    'Set the Command Timeout
                    scCommand.CommandTimeout = 60

                    ' The adapter only reads, and its command carries no parameters.
                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        'Fill the DataTable
                        Using dt As New clsDtProduct()
                            ' Fill loads every row of Product into the typed table, and the rows
                            ' arrive in whatever order the server returns them.
                            daAdapter.Fill(dt)
                            ' An empty table leaves drProduct as Nothing, which is what the caller
                            ' receives. Otherwise the returned row is Rows(0), which still belongs
                            ' to dt.
                            If dt.Rows.Count > 0 Then drProduct = dt.Rows(0)
                        End Using

                    End Using
                End Using

            Catch tex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unwrapped, and the caller's connection is
                ' left as it was.
                [to].Exception(tex)
                Throw
            Catch ex As Exception
                ' Any other failure, such as a timeout after the 60 seconds set above, is logged
                ' before being wrapped.
                [to].Exception(ex)
                ' The message carries the GetDataRow prefix and the inner message, with the
                ' original kept as InnerException.
                Throw New ApplicationException("clsDbProduct.GetDataRow: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            'Return the DataRow
            Return drProduct

        End Using

    End Function

#End Region

#End Region

End Class
