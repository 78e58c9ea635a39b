' Reads and updates rows of the SQL Server table [Product] through ADO.NET. Update writes
' caller-chosen columns of one row, found by fldProductCode, using a connection and transaction
' that the caller owns. It takes each SET column from a parameter name, so parameter names must
' equal column names with a leading "@". Each lookup opens its own connection from
' g_strConnectionString and fills a new clsDtProduct with the same fixed column list. It then
' returns either the first row or the whole table. Every method passes a failure to a TraceObject,
' wraps it in ApplicationException, and rethrows ThreadAbortException unchanged.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

''' -----------------------------------------------------------------------------
''' Project	 : GalneVan
''' Class	 : clsDbProduct
''' -----------------------------------------------------------------------------
Partial Public NotInheritable Class clsDbProduct

#Region "Public Subroutines"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Update a row in table "Product".
    ''' </summary>
    ''' <param name="scConnection">SqlConnection parameter</param> 
    ''' <param name="stTransaction">SqlTransaction parameter</param>
    ''' <param name="strfldProductCode">[Product].[fldProductCode], Primary Key, Type: varchar(20)</param>
    ''' <param name="aspParams">A list of fields to be updated.</param>
    ''' <remarks>
    ''' If supplying a field for updating, specify the full SQL parameter name,
    ''' including the leading "@". E.g. "@FieldName". The leading "@" character is
    ''' enforced via an exception, so that calling functions and methods must ensure
    ''' they supply parameters with the expected format.
    ''' 
    ''' E.g.
    ''' Supplying
    ''' New SqlParameter("@OrderNumber", 12345)
    ''' as a parameter to this function, will result in an SQL expression something like:
    ''' 
    ''' UPDATE [Table] SET [OrderNumber] = @OrderNumber WHERE [PrimaryKey] = @PrimaryKey
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String, ByVal ParamArray aspParams() As SqlParameter)
        ' The Using disposes the trace object whether the method returns or throws, including
        ' after the rethrows in both Catch blocks.
        Using Trace As TraceObject = New TraceObject
            Dim strSql As String
            ' Collects one "[column] = @column" fragment per supplied parameter, in the order
            ' given; these fragments become the comma-separated SET list.
            Dim astrSqlUpdates As List(Of String) = New List(Of String)

            Try
                ' Ensure fieldname parameters have the required leading "@" character.
                For Each spParam As SqlParameter In aspParams
                    ' The check runs before any SQL is built, so one bad name aborts the whole
                    ' update and nothing is sent to the server. The ApplicationException thrown
                    ' here is caught below and wrapped a second time, so its text appears at the
                    ' end of the outer message.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The column name is the parameter name with its leading "@" removed:
                    ' "@fldProductPrice" yields "[fldProductPrice] = @fldProductPrice". Because
                    ' the bracketed column comes straight from the name, a name that is not a
                    ' [Product] column fails at the server, not here. TrimStart removes every
                    ' leading "@", so "@@x" also yields "[x]".
                    astrSqlUpdates.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With two parameters "@a" and "@b" the statement reads "UPDATE [Product] SET [a]
                ' = @a, [b] = @b WHERE [fldProductCode] = @fldProductCode". With no parameters the
                ' SET list is empty and the text is not valid SQL. The server error then comes
                ' back wrapped in ApplicationException. A caller parameter named "@fldProductCode"
                ' repeats the key's parameter name, which the server rejects as a duplicate
                ' declaration.
                strSql = "UPDATE [Product] SET " & String.Join(", ", astrSqlUpdates.ToArray) & " WHERE [fldProductCode] = @fldProductCode"

                ' The command joins the caller's connection and transaction, so the caller must
                ' have opened the connection. If a transaction is active on that connection,
                ' stTransaction must be that transaction, or ADO.NET raises an error. Committing
                ' or rolling back stays with the caller.
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The key is typed VarChar explicitly and added before the caller's
                    ' parameters. Their order in the collection does not matter, because the
                    ' server matches parameters by name.
                    scCommand.Parameters.Add("@fldProductCode", SqlDbType.VarChar).Value = strfldProductCode
                    ' AddRange attaches the caller's SqlParameter objects themselves; a
                    ' SqlParameter can belong to only one parameter collection at a time.
                    scCommand.Parameters.AddRange(aspParams)
                    ' The affected-row count is discarded, so a product code that matches no row
                    ' completes without error and changes nothing.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch tae As Threading.ThreadAbortException
                ' ThreadAbortException is rethrown unwrapped so callers still see a thread abort
                ' rather than an ApplicationException. The runtime would re-raise it at the end of
                ' the Catch block in any case.
                Trace.Exception(tae)
                Throw
            Catch exp As Exception
                Trace.Exception(exp)
                ' Every other failure, including the missing-"@" check above, a SqlException or a
                ' timeout, is wrapped with the method name and original message. The original is
                ' kept as InnerException, so details such as the SQL error number survive.
                Throw New ApplicationException("clsDbProduct.Update: Error updating record in table ""Product"": " & exp.Message, exp)
            End Try
        End Using
    End Sub

#End Region

#Region "Public Functions"

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves a [Product].[clsDrProduct].
    ''' </summary>
    ''' <returns>A [Product].[clsDrProduct]</returns>
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetDataRow() As clsDbProduct.clsDrProduct
        Using Trace As TraceObject = New TraceObject
            ' Stays Nothing when the query returns no rows, so callers must check the result for
            ' Nothing.
            Dim drData As clsDbProduct.clsDrProduct = Nothing
            ' There is no WHERE clause, so the whole table is read but only the first row is kept.
            ' No ORDER BY is given, so the server decides which row comes first.
            Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

            Try

                ' Each lookup opens its own connection instead of taking the caller's. Reads here
                ' therefore run outside any transaction the caller holds for Update.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        ' Sixty seconds is the limit every command in this class uses; exceeding
                        ' it raises a SqlException that ends up wrapped below.
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            Using dtData As clsDtProduct = New clsDtProduct
                                ' The connection is already open, so Fill leaves it open. Fill
                                ' loads every row of the result into the typed table before the
                                ' first is picked.
                                sdaAdapter.Fill(dtData)

                                If dtData.Rows.Count > 0 Then
                                    ' The DataRow is converted to clsDrProduct on assignment, so
                                    ' this relies on clsDtProduct creating rows of that type.
                                    drData = dtData.Rows(0)
                                End If

                            End Using

                        End Using
                    End Using

                    ' Close is explicit here. If anything above throws, disposing the connection
                    ' at End Using closes it instead.
                    scConnection.Close()
                End Using

            Catch tae As Threading.ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch exp As Exception
                Trace.Exception(exp)
                ' Wrapping gives every failure the same ApplicationException type with
                ' "clsDbProduct.GetDataRow" in its text; the underlying exception stays in
                ' InnerException.
                Throw New ApplicationException("clsDbProduct.GetDataRow: Error retrieving data from table ""Product"": " & exp.Message, exp)
            End Try

            ' Reached only when no exception escaped; holds the first row or Nothing.
            Return drData
        End Using
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves a [Product].[clsDrProduct].
    ''' </summary>
    ''' <param name="aspParams">Parameters for the WHERE clause in the select statement. 
    ''' Leave blank for no WHERE clause.</param>
    ''' <returns>A filled [Product].[clsDrProduct]</returns>
    ''' <remarks>
    ''' The leading "@" character is enforced via an exception, so that calling functions 
    ''' and methods must ensure they supply parameters with the expected format.
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDbProduct.clsDrProduct
        Using Trace As TraceObject = New TraceObject
            ' Stays Nothing when no row matches the supplied conditions.
            Dim drData As clsDbProduct.clsDrProduct = Nothing
            ' Starts without a WHERE clause; one is appended below only when parameters are
            ' supplied.
            Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

            Try
                ' Holds one "[column] = @column" condition per parameter, later joined with AND.
                Dim lstrParams As New List(Of String)

                ' Ensure fieldname parameters have the required leading "@" character.
                For Each spParam As SqlParameter In aspParams
                    ' A bad name is rejected before any connection is opened, and is then wrapped
                    ' again by the generic Catch.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Trim removes "@" from both ends, so "@fldSpecieCode" gives "[fldSpecieCode]
                    ' = @fldSpecieCode". Because the bracketed column comes from the name, each
                    ' parameter name must be a [Product] column prefixed by "@".
                    lstrParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With no arguments the list is empty and no WHERE is added, so any row may come
                ' back. Parameters "@fldProductActive" and "@fldSpecieCode" give "WHERE
                ' [fldProductActive] = @fldProductActive AND [fldSpecieCode] = @fldSpecieCode".
                ' Conditions are always AND-ed.
                If lstrParams.Count > 0 Then
                    ' Build WHERE clause.
                    strSQL &= " WHERE " & Join(lstrParams.ToArray, " AND ")
                End If

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's parameter objects supply both names and values. Their names
                        ' must match the @-names already written into the WHERE text.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            Using dtData As clsDtProduct = New clsDtProduct
                                ' All matching rows are loaded, but only the first is returned.
                                ' With no ORDER BY, the query does not fix which of several
                                ' matches that is.
                                sdaAdapter.Fill(dtData)

                                If dtData.Rows.Count > 0 Then
                                    drData = dtData.Rows(0)
                                End If

                            End Using

                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tae As Threading.ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch exp As Exception
                Trace.Exception(exp)
                ' Same wrapping as the other lookups: the method name and original message in the
                ' outer text, the original in InnerException.
                Throw New ApplicationException("clsDbProduct.GetDataRow: Error retrieving data from table ""Product"": " & exp.Message, exp)
            End Try

            ' Returns the first matching row, or Nothing when none matched.
            Return drData
        End Using
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves a [Product].[clsDrProduct] using an SQL LIKE operator for comparing 
    ''' strings.
    ''' </summary>
    ''' <param name="aspParams">Parameters for the WHERE clause in the select statement.
    ''' The ParameterName of each parameter is always prefixed by @.
    ''' 
    ''' Example:
    ''' New SqlParameter("@fldOrderNumber", "12345")
    ''' 
    ''' The above will generate the SQL where clause:
    ''' WHERE [fldOrderNumber] LIKE @fldOrderNumber
    ''' </param>
    ''' <returns>A [Product].[clsDrProduct]</returns>
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDbProduct.clsDrProduct
        Using Trace As TraceObject = New TraceObject
            ' Stays Nothing when no row matches.
            Dim drData As clsDbProduct.clsDrProduct = Nothing
            Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

            Try
                ' Holds one condition per parameter, using LIKE or = as chosen below, later joined
                ' with AND.
                Dim lstrParams As New List(Of String)

                ' Ensure fieldname parameters have the required leading "@" character.
                For Each spParam As SqlParameter In aspParams
                    ' Names are checked before the operator is chosen, so a missing "@" fails
                    ' whatever the value's type.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The operator follows the runtime type of Value: a String gets LIKE, anything
                    ' else gets =, including Nothing and DBNull. The caller supplies any % or _
                    ' wildcards in the value. So "@fldProductDescription" with "Beef%" and
                    ' "@fldProductActive" with True give "[fldProductDescription] LIKE
                    ' @fldProductDescription AND [fldProductActive] = @fldProductActive".
                    If TypeOf spParam.Value Is String Then
                        lstrParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' As in GetDataRow, having no parameters leaves the query unfiltered.
                If lstrParams.Count > 0 Then
                    ' Build WHERE clause.
                    strSQL &= " WHERE " & Join(lstrParams.ToArray, " AND ")
                End If

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Values reach the server as given, so a string value containing % or _
                        ' acts as a pattern; no wildcard characters are escaped here.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            Using dtData As clsDtProduct = New clsDtProduct
                                sdaAdapter.Fill(dtData)

                                If dtData.Rows.Count > 0 Then
                                    ' Only the first of possibly many pattern matches is returned;
                                    ' the query fixes no order among them.
                                    drData = dtData.Rows(0)
                                End If

                            End Using

                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tae As Threading.ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch exp As Exception
                Trace.Exception(exp)
                ' The message carries the same "clsDbProduct.GetDataRow" prefix used by the
                ' GetDataRow overloads.
                Throw New ApplicationException("clsDbProduct.GetDataRow: Error retrieving data from table ""Product"": " & exp.Message, exp)
            End Try

            ' Returns the first matching row, or Nothing when none matched.
            Return drData
        End Using
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves a [Product].[clsDrProduct].
    ''' </summary>
    ''' <param name="strfldProductCode">[Product].[fldProductCode]</param>
    ''' <returns>A filled [Product].[clsDrProduct]</returns>
    ''' <remarks>Primary Key table. Returns only one row.</remarks>
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetDataRow(ByVal strfldProductCode As String) As clsDbProduct.clsDrProduct
        Using Trace As TraceObject = New TraceObject
            Dim drData As clsDbProduct.clsDrProduct = Nothing
            ' Filters on fldProductCode, the same column Update uses to identify its row, and
            ' binds the code as a parameter rather than concatenating it.
            Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode"

            Try

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the .NET String, so this value is
                        ' sent as nvarchar. Update binds the same column explicitly as VarChar.
                        scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                        Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)

                            Using dtData As clsDtProduct = New clsDtProduct
                                sdaAdapter.Fill(dtData)

                                If dtData.Rows.Count > 0 Then
                                    ' When several rows share the code, only the first is kept;
                                    ' when none do, the result stays Nothing.
                                    drData = dtData.Rows(0)
                                End If

                            End Using

                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tae As Threading.ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch exp As Exception
                Trace.Exception(exp)
                ' Wrapped like the other lookups, with the original exception as InnerException.
                Throw New ApplicationException("clsDbProduct.GetDataRow: Error retrieving data from table ""Product"": " & exp.Message, exp)
            End Try

            ' Returns the row for the code, or Nothing when the code is absent.
            Return drData
        End Using
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves a [Product].[clsDtProduct] containing all the data in the table 
    ''' "Product".
    ''' </summary>
    ''' <returns>A [Product].[clsDtProduct] object filled with data</returns>
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetDataTable() As clsDbProduct.clsDtProduct
        Using Trace As TraceObject = New TraceObject
            ' Assigned only inside the Try. Every path that skips the assignment leaves through an
            ' exception, so the Return always sees a filled table.
            Dim dtData As clsDbProduct.clsDtProduct
            Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

            Try

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        ' Sixty seconds covers loading the entire table; a larger table may need
                        ' more.
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                            ' The table is created only after the connection is open. It is not
                            ' disposed here, because it is returned and the caller takes
                            ' ownership.
                            dtData = New clsDtProduct
                            ' Loads every row of [Product] in whatever order the server returns
                            ' them; memory use grows with table size.
                            sdaAdapter.Fill(dtData)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tae As Threading.ThreadAbortException
                Trace.Exception(tae)
                Throw
            Catch exp As Exception
                Trace.Exception(exp)
                ' A failure part-way through Fill discards the table; callers get only the wrapped
                ' exception.
                Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & exp.Message, exp)
            End Try

            ' Returns the filled table, which may hold zero rows.
            Return dtData
        End Using
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Retrieves a [Product].[clsDtProduct] containing all the data in the table 
    ''' "Product".
    ''' </summary>
    ''' <returns>A [Product].[clsDtProduct] object filled with data</returns>
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDbProduct.clsDtProduct
        Using Trace As TraceObject = New TraceObject
            Dim dtData As clsDbProduct.clsDtProduct
            ' strOrderBy is appended as text because a parameter cannot name a column in ORDER BY;
            ' the check below runs before any command exists. VB's & turns Nothing into an empty
            ' string, so this line itself never throws. With "fldProductDescription DESC" the
            ' statement ends "FROM [Product] ORDER BY fldProductDescription DESC".
            Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] ORDER BY " & strOrderBy

            ' The pattern accepts only a comma-separated list of column names, each optionally
            ' bracketed or "."-qualified and optionally followed by ASC or DESC.
            ' "[fldProductDescription] ASC, fldProductCode DESC" passes; anything with a quote,
            ' semicolon, dash or parenthesis fails. An empty string fails, and Nothing makes
            ' Regex.IsMatch throw ArgumentNullException; both reach the caller wrapped in
            ' ApplicationException. Column names are not checked against [Product], so an unknown
            ' name fails at the server.
            Try
                ' Only column names, brackets, commas and sort directions are allowed in the ORDER BY clause.
                If Not Regex.IsMatch(strOrderBy, "^\s*((\[[A-Za-z0-9_]+\]|[A-Za-z0-9_]+)\.)*(\[[A-Za-z0-9_]+\]|[A-Za-z0-9_]+)(\s+(ASC|DESC))?(\s*,\s*((\[[A-Za-z0-9_]+\]|[A-Za-z0-9_]+)\.)*(\[[A-Za-z0-9_]+\]|[A-Za-z0-9_]+)(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    ' Thrown inside the Try, so the generic Catch below wraps it again. Callers
                    ' see "Invalid ORDER BY expression" inside the outer message, and nothing
                    ' reaches the server.
                    Throw New ApplicationException("Invalid ORDER BY expression: " & strOrderBy)
                End If

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    ' A connection is opened only after the sort text has passed the pattern
                    ' check.
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                            dtData = New clsDtProduct
                            ' Rows arrive in the order the ORDER BY imposes. Ties among equal sort
                            ' keys stay in server order.
                            sdaAdapter.Fill(dtData)
                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch tae As Threading.ThreadAbortException
                Trace.Exception(tae)
                ' Rethrown unchanged, as in the other methods.
                Throw
            Catch exp As Exception
                Trace.Exception(exp)
                ' Failures from the pattern check, an unknown column or a timeout all arrive here
                ' and share one wrapped message format.
                Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & exp.Message, exp)
            End Try

            ' Returns the sorted table, which may hold zero rows; the caller owns it.
            Return dtData
        End Using
    End Function

#End Region

End Class
