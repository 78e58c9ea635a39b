' Reads rows of the SQL Server Product table into clsDtProduct tables, or into a single
' clsDrProduct row, over a connection and optional transaction that the caller supplies. Each
' method builds a SELECT text with a fixed column list. Some then add a WHERE clause built from
' the names of the caller's SqlParameter objects, or an ORDER BY clause checked against
' g_strOrderByListPattern. The query then runs through a SqlDataAdapter with a 60-second timeout.
' Every method works inside a TraceObject scope and passes any exception to it.
' ThreadAbortException is rethrown unchanged and every other failure is wrapped in an
' ApplicationException; the methods share no state between calls.
Option Strict On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbProduct

#Region "Data Access Methods"

    ' ---------------------------------------------------------------------------
    '    GetDataRowLike
    ' ---------------------------------------------------------------------------
    ''' <summary>
    ''' Gets the table row which corresponds to the specified params
    ''' </summary>
    ''' <param name="scConnection">An open connection to a SQL Server database</param>
    ''' <param name="aspParams">Array of SqlParameter objects based on the database table columns. Each parameter must start with leading '@'</param>
    ''' <returns>A data row corresponding to the specified paramters. Nothing if no row found</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrProduct

        ' tc is the outermost scope, so it is disposed only after the Try block and the Return
        ' have run, including on both rethrow paths.
        Using tc As New TraceObject
            ' Stays Nothing unless the query yields a row; every failure is rethrown, so a Nothing
            ' result means no row matched.
            Dim retval As clsDrProduct = Nothing

            Try
                Dim strSelect As String
                Dim spParam As SqlParameter

                ' Collects one condition string per parameter, joined later into the WHERE clause.
                Dim col As New List(Of String)
                ' No WHERE clause yet; conditions are appended below from the parameters. Each
                ' method here repeats this column list, so a column added to the table has to be
                ' added to every SELECT string to appear in all results.
                strSelect = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' Parameter names double as column names, so each name must be '@' followed by an
                ' exact Product column name. Passing no parameters gives an empty array and no
                ' WHERE clause. Passing an explicit Nothing array makes For Each throw, and the
                ' general Catch below wraps that error.
                For Each spParam In aspParams
                    ' ParamName.Trim("@") below removes the leading '@' from the param name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' Raised inside the Try, so the caller receives it wrapped in another
                        ' ApplicationException by the general Catch, with this one as
                        ' InnerException; no SQL has been sent yet.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values are matched with LIKE, so SQL wildcards in them take effect:
                    ' Value "AB%" on @fldProductCode gives [fldProductCode] LIKE @fldProductCode
                    ' and matches every code starting with AB. Any other value type, DBNull
                    ' included, gets an equality test instead.
                    If TypeOf spParam.Value Is String Then
                        ' Trim removes '@' from both ends of the name, so "@fldProductDescription"
                        ' becomes the bracketed column [fldProductDescription], while the
                        ' untouched name stays on the right as the value placeholder.
                        col.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        col.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' With a non-string @fldSpecieCode and a string @fldProductDescription, this
                ' appends: WHERE [fldSpecieCode] = @fldSpecieCode AND [fldProductDescription] LIKE
                ' @fldProductDescription. With no parameters nothing is appended and every row
                ' qualifies.
                If col.Count > 0 Then strSelect &= " WHERE " & Join(col.ToArray, " AND ")

                ' The transaction goes on the command because SqlClient refuses to run a command
                ' on a connection with a pending local transaction unless the command carries that
                ' transaction; stTransaction can be Nothing when the connection has none.
                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    ' The timeout is in seconds; a slower query raises a SqlException, which the
                    ' general Catch wraps.
                    scCommand.CommandTimeout = 60

                    ' The same SqlParameter objects that produced the WHERE text are attached, so
                    ' their names match the placeholders. A SqlParameter can belong to only one
                    ' SqlParameterCollection at a time, so these objects now belong to this
                    ' command.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Fill leaves a connection that was already open still open after it runs.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Fill adds one row per match to this typed table. The query has no ORDER
                        ' BY, so when several rows match (through LIKE patterns or no parameters
                        ' at all), SQL Server decides which row comes first and is returned.
                        Using dt As New clsDtProduct
                            ' Get matching data from database
                            sdaAdapter.Fill(dt)

                            ' We expect zero or one row
                            If 0 < dt.Rows.Count Then
                                ' Use the first row
                                retval = DirectCast(dt.Rows(0), clsDrProduct)
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is caught separately so it is not wrapped; it is only
                ' handed to tc.
                tc.Exception(ex)
                ' Throw without an argument rethrows the same exception with its original stack
                ' trace.
                Throw
            Catch ex As Exception
                ' Every other failure, the parameter name check and SQL errors alike, reaches tc
                ' before being wrapped.
                tc.Exception(ex)
                ' The original exception is kept as InnerException and its message is appended, so
                ' callers get one ApplicationException type for every failure here.
                Throw New ApplicationException("clsDbProduct.GetDataRow: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            ' Either the first fetched row or Nothing when no row matched.
            Return retval
        End Using
    End Function

    ' ---------------------------------------------------------------------------
    '    GetDataRow
    ' ---------------------------------------------------------------------------
    ''' <summary>
    ''' Gets the table row which matches the specified primary key
    ''' </summary>
    ''' <param name="scConnection">An open connection to a SQL Server database</param>
    ''' <param name="strfldProductCode">The primary key of the row to get</param>
    ''' <returns>A data row matching the specified primary key. Nothing if no matching row found</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strfldProductCode As String) As clsDrProduct

        Using tc As New TraceObject
            ' Stays Nothing when no product has this code.
            Dim retval As clsDrProduct = Nothing

            Try
                Dim strSelect As String

                ' The code is compared with =, not LIKE, so '%' or '_' in strfldProductCode are
                ' matched literally.
                strSelect = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode"

                ' Same transaction and connection handling as GetDataRowLike.
                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the .NET String, so the code is sent
                    ' as an nvarchar parameter.
                    scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Same fill-then-take-first-row steps as GetDataRowLike; the table is
                        ' created just for this lookup.
                        Using dt As New clsDtProduct
                            ' Get matching data from database
                            sdaAdapter.Fill(dt)

                            ' We expect zero or one row
                            If 0 < dt.Rows.Count Then
                                ' Use the first row
                                retval = DirectCast(dt.Rows(0), clsDrProduct)
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                ' The wrapped message names the method and table so the source can be picked out
                ' in logs.
                Throw New ApplicationException("clsDbProduct.GetDataRow: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            Return retval
        End Using
    End Function

    ' ---------------------------------------------------------------------------
    '    GetDataTable
    ' ---------------------------------------------------------------------------
    ''' <summary>
    ''' Gets all rows from the table 
    ''' </summary>
    ''' <param name="scConnection">An open connection to a SQL Server database</param>
    ''' <returns>A data table containing all the rows from the table or an empty table</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtProduct

        Using tc As New TraceObject
            ' Assigned only inside the Try; every Catch path throws, so Return is reached only
            ' after Fill has run.
            Dim retval As clsDtProduct
            Try
                Dim strSelect As String
                ' No WHERE and no ORDER BY: every Product row, in whatever order SQL Server
                ' returns them.
                strSelect = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' A fresh table is created per call, so the caller owns the result; an
                        ' empty Product table yields an empty table, never Nothing.
                        retval = New clsDtProduct
                        ' The table is new, so after Fill it holds only this query's rows.
                        sdaAdapter.Fill(retval)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                ' Wrapped like the other methods; ThreadAbortException never reaches this Catch
                ' because the earlier one handles it.
                Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            ' Return table with retrieved data. Will be empty if nothing matches
            Return retval
        End Using
    End Function

    ' ---------------------------------------------------------------------------
    '    GetDataTableSort
    ' ---------------------------------------------------------------------------
    ''' <summary>
    ''' Get table rows in sorted order
    ''' </summary>
    ''' <param name="strOrderBy">Sort order (a list of column names)</param>
    ''' <param name="scConnection">An open connection to a SQL Server database</param>
    ''' <returns>A data table containing all the rows from the table or an empty table</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtProduct

        Using tc As New TraceObject
            Dim retval As clsDtProduct
            Try
                Dim strSelect As String

                ' Only column names, brackets, commas and sort keywords are allowed in the sort order
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' The general Catch below catches this ArgumentException, so callers see an
                    ' ApplicationException wrapping it. A Nothing value skips the check, while an
                    ' empty string is still tested against the pattern.
                    Throw New ArgumentException("Invalid sort order: " & strOrderBy)
                End If

                ' strOrderBy is concatenated straight into the SQL text, which is why it is
                ' checked above. A Nothing or empty value becomes ORDER BY (SELECT NULL), a sort
                ' expression SQL Server accepts that imposes no order. This keeps the statement
                ' valid, e.g. Nothing gives "... FROM [Product] ORDER BY (SELECT NULL)".
                strSelect = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' No parameters are added; the sort text is the only input that reaches this
                ' query.
                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        retval = New clsDtProduct
                        ' Fill adds rows in the order the reader returns them, so the table keeps
                        ' the ORDER BY sequence.
                        sdaAdapter.Fill(retval)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                ' Every failure except ThreadAbortException, the rejected sort order included,
                ' leaves through this wrap.
                Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try

            ' Return table with retrieved data. Will be empty if nothing matches
            Return retval
        End Using
    End Function

    ' ---------------------------------------------------------------------------
    '    GetDataTable
    ' ---------------------------------------------------------------------------
    ''' <summary>
    ''' Gets the table rows which correspond to the specified params
    ''' </summary>
    ''' <param name="scConnection">An open connection to a SQL Server database</param>
    ''' <param name="aspParams">Array of SqlParameter objects based on the database table columns. Each parameter must start with leading '@'</param>
    ''' <returns>A data table of records corresponding to the specified params.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtProduct

        Using tc As New TraceObject
            Dim retval As clsDtProduct
            Try
                Dim strSelect As String
                Dim spParam As SqlParameter

                ' Conditions for the WHERE clause, one per parameter.
                Dim col As New List(Of String)
                strSelect = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' Same name rule as GetDataRowLike: '@' plus a column name; a bad name stops the
                ' call before any SQL runs.
                For Each spParam In aspParams
                    ' ParamName.Trim("@") below removes the leading '@' from the param name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Always equality, even for strings, so Value "AB%" matches only a code
                    ' literally equal to AB%. GetDataRowLike is the method here that applies LIKE,
                    ' and it returns just the first row.
                    col.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' No parameters leaves the query unfiltered, so the ParamArray form returns all
                ' rows too. A call with only a connection and a transaction binds to the
                ' parameterless GetDataTable overload, because VB prefers the candidate without
                ' ParamArray expansion.
                If col.Count > 0 Then strSelect &= " WHERE " & Join(col.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' Attaching the same objects keeps every @name in the WHERE text backed by a
                    ' parameter with a value.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' A new table per call; an empty table, not Nothing, comes back when no
                        ' row matches.
                        retval = New clsDtProduct
                        sdaAdapter.Fill(retval)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                ' The name check's ApplicationException is wrapped again here, so InnerException
                ' carries the specific message.
                Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & ex.Message, ex)

            End Try

            ' Return table with retrieved data. Will be empty if nothing matches
            Return retval
        End Using
    End Function

    ' ---------------------------------------------------------------------------
    '    GetDataTableSort
    ' ---------------------------------------------------------------------------
    ''' <summary>
    ''' Gets the table rows which correspond to the specified params, in sorted order
    ''' </summary>
    ''' <param name="strOrderBy">Sort order (a list of column names)</param>
    ''' <param name="scConnection">An open connection to a SQL Server database</param>
    ''' <param name="aspParams">Array of SqlParameter objects based on the database table columns. Each parameter must start with leading '@'</param>
    ''' <returns>A data table of records corresponding to the specified params.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtProduct

        Using tc As New TraceObject
            Dim retval As clsDtProduct
            Try
                Dim strSelect As String
                Dim spParam As SqlParameter

                Dim col As New List(Of String)
                strSelect = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' Builds the WHERE conditions exactly as the filtered GetDataTable does, with
                ' equality only.
                For Each spParam In aspParams
                    ' ParamName.Trim("@") below removes the leading '@' from the param name
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' "@fldProductActive" becomes "[fldProductActive] = @fldProductActive".
                    col.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' WHERE has to come before ORDER BY in the statement, so the filter is appended
                ' first and the sort clause after.
                If col.Count > 0 Then strSelect &= " WHERE " & Join(col.ToArray, " AND ")

                ' Only column names, brackets, commas and sort keywords are allowed in the sort order
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' Parameter names are checked before the sort order, so when both are invalid
                    ' the parameter error is the one reported; both end up wrapped by the general
                    ' Catch.
                    Throw New ArgumentException("Invalid sort order: " & strOrderBy)
                End If

                ' Example: strOrderBy Nothing with parameter @fldProductActive gives "... FROM
                ' [Product] WHERE [fldProductActive] = @fldProductActive ORDER BY (SELECT NULL)".
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The parameters are attached only after the full text, including ORDER BY,
                    ' has passed both checks.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        retval = New clsDtProduct
                        ' Rows arrive already filtered and sorted by SQL Server; the table keeps
                        ' that order.
                        sdaAdapter.Fill(retval)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tc.Exception(ex)
                Throw
            Catch ex As Exception
                tc.Exception(ex)
                ' Same wrapping as the other methods; the caller sees the failing step only
                ' through InnerException.
                Throw New ApplicationException("clsDbProduct.GetDataTable: Error retrieving data from table ""Product"": " & ex.Message, ex)

            End Try

            ' Return table with retrieved data. Will be empty if nothing matches
            Return retval
        End Using
    End Function
#End Region

End Class
