' Loads rows of the Product table into a caller's DataSet as a table named "Product", using a
' SqlConnection and optional SqlTransaction supplied by the caller. Every method here selects the
' same fixed column list, and the overloads differ only in whether they add a WHERE clause and an
' ORDER BY. The WHERE clause is built from SqlParameter names, using equality or, in the Like
' variants, LIKE for string values. The ORDER BY is a caller-supplied clause checked against a
' pattern. Each method builds the SQL text, binds the caller's parameters to a SqlCommand and lets
' a SqlDataAdapter run it, so the caller's connection and transaction decide where the query
' executes. Failures go to a TraceObject created per call and are then rethrown wrapped in an
' ApplicationException, except ThreadAbortException, which is rethrown as is.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProduct

    ''' <summary>
    ''' Fills a DataSet with data from the dbo.Product table.
    ''' </summary>
    ''' <param name="dsDataSet">Dataset to be filled.</param>
    ''' <param name="scConnection">Connection to be used.</param>
    ''' <param name="stTransaction">Transaction to be used (or Nothing).</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        ' The TraceObject lives for one call and is disposed when the method leaves, normally or
        ' by an exception; the catch blocks below hand it any failure before rethrowing.
        Using otiTrace = New TraceObject()
            Try
                ' With no WHERE and no ORDER BY, every row of Product is returned in whatever
                ' order the server chooses. The column list is repeated verbatim in each method of
                ' this class, so a column change has to be made in every copy.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"
                ' Passing stTransaction makes the query run inside the caller's transaction;
                ' Nothing runs it without one. This code never opens the connection itself, and
                ' SqlDataAdapter.Fill opens a closed connection and closes it again, but a
                ' transaction already requires the connection to be open.
                Using scmSqlCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is in seconds, so a query running past 60 seconds fails with
                    ' a SqlException that the general catch below wraps.
                    scmSqlCommand.CommandTimeout = 60
                    ' The adapter takes this command as its SelectCommand, so it carries the
                    ' timeout and transaction set above; both objects are disposed by their Using
                    ' blocks as soon as Fill returns.
                    Using sdaSqlDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmSqlCommand)
                        ' Fill writes into the DataSet table named "Product" and creates it from
                        ' the result schema if it is absent. If that table already holds rows,
                        ' incoming rows are appended, unless a primary key on the table lets
                        ' matching rows be updated in place.
                        sdaSqlDataAdapter.Fill(dsDataSet, "Product")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                ' Caught ahead of the general handler so a thread abort is traced but not turned
                ' into an ApplicationException.
                otiTrace.Exception(threadEx)
                ' The bare Throw rethrows the same exception object and keeps its original stack
                ' trace.
                Throw
            Catch ex As Exception
                ' Traced before wrapping, so the trace receives the original exception rather than
                ' the ApplicationException built next.
                otiTrace.Exception(ex)
                ' Every other failure, such as a SQL error or a timeout, becomes an
                ' ApplicationException whose message puts the table text before the original
                ' message. The original is kept as InnerException, so callers can still reach the
                ' SqlException.
                Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataSet with data from the dbo.Product table.
    ''' </summary>
    ''' <param name="dsDataSet">Dataset to be filled.</param>
    ''' <param name="strOrderBy">[OrderBy] clause.</param>
    ''' <param name="scConnection">Connection to be used.</param>
    ''' <param name="stTransaction">Transaction to be used (or Nothing).</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
        Using otiTrace = New TraceObject()
            Try
                ' A Nothing clause skips this check and later becomes (SELECT NULL). Any other
                ' value, including an empty string, must match g_strOrderByListPattern, or the
                ' call fails before any SQL is sent. The check is needed because the clause is
                ' concatenated into the SQL text rather than bound as a parameter.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' This throw is inside the Try, so the general catch traces it and wraps it
                    ' again. A rejected clause x therefore reaches the caller as
                    ' "clsDbProduct.Fill: Error retrieving data from table "Product": Invalid
                    ' ORDER BY clause: x".
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                ' ORDER BY (SELECT NULL) sorts by a constant, so a missing clause still gives
                ' valid SQL without imposing an order. A clause such as "[fldProductCode] DESC"
                ' that passes the pattern is appended unchanged after ORDER BY.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scmSqlCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scmSqlCommand.CommandTimeout = 60
                    Using sdaSqlDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmSqlCommand)
                        ' This method uses the same target table name as the unsorted Fill, so
                        ' both loads land in one DataTable; sorted rows appended to a table that
                        ' already has rows follow the existing ones.
                        sdaSqlDataAdapter.Fill(dsDataSet, "Product")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                otiTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataSet with data from the dbo.Product table matching the search criteria.
    ''' </summary>
    ''' <param name="dsDataSet">Dataset to be filled.</param>
    ''' <param name="scConnection">Connection to be used.</param>
    ''' <param name="stTransaction">Transaction to be used (or Nothing).</param>
    ''' <param name="aspParams">Parameters.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using otiTrace = New TraceObject()
            Try
                Dim spParam As SqlParameter
                Dim lstrFilter As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' Each parameter becomes one condition on the column named by its ParameterName,
                ' so that name must match a Product column apart from the '@'. An empty array adds
                ' no condition and returns all rows. Passing Nothing for the array fails in this
                ' loop and comes back through the general catch.
                For Each spParam In aspParams
                    ' A leading '@' is required because the same name serves both as the SQL
                    ' placeholder and, once stripped, as the column name.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name, so "@fldProductCode" yields
                    ' "[fldProductCode] = @fldProductCode".
                    lstrFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstrFilter.Count > 0 Then
                    ' Conditions are joined with AND, so a row must satisfy every parameter. For
                    ' example, @fldSpecieCode and @fldProductActive give "WHERE [fldSpecieCode] =
                    ' @fldSpecieCode AND [fldProductActive] = @fldProductActive".
                    strSQL &= " WHERE " & Join(lstrFilter.ToArray(), " AND ")
                End If

                Using scmSqlCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scmSqlCommand.CommandTimeout = 60
                    ' Values are bound rather than concatenated, so only the column names come
                    ' from the caller's text. The caller's SqlParameter objects join this
                    ' command's collection, and SqlClient throws if any of them already belongs to
                    ' another command's collection.
                    scmSqlCommand.Parameters.AddRange(aspParams)
                    Using sdaSqlDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmSqlCommand)
                        sdaSqlDataAdapter.Fill(dsDataSet, "Product")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                otiTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataSet with data from the dbo.Product table matching the search criteria. Sorts the result.
    ''' </summary>
    ''' <param name="dsDataSet">Dataset to be filled.</param>
    ''' <param name="strOrderBy">[OrderBy] clause.</param>
    ''' <param name="scConnection">Connection to be used.</param>
    ''' <param name="stTransaction">Transaction to be used (or Nothing).</param>
    ''' <param name="aspParams">Parameters.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using otiTrace = New TraceObject()
            Try
                Dim spParam As SqlParameter
                Dim lstrFilter As New List(Of String)
                ' The SQL is built in three stages: the fixed SELECT, an optional WHERE from the
                ' parameters, then an ORDER BY that is always added.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The same equality form as Fill with parameters, with the column name taken
                    ' from the parameter name.
                    lstrFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstrFilter.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrFilter.ToArray(), " AND ")
                End If
                ' Here the clause is checked only after the parameter names, unlike the FillSort
                ' without parameters, so a call with both a bad name and a bad clause reports the
                ' name.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                ' The ORDER BY comes after any WHERE, giving for example "... WHERE
                ' [fldSpecieCode] = @fldSpecieCode ORDER BY [fldProductCode]". With no parameters
                ' and a Nothing clause, the statement ends "FROM [Product] ORDER BY (SELECT
                ' NULL)".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmSqlCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scmSqlCommand.CommandTimeout = 60
                    ' Parameters are bound only after the text is final; each WHERE placeholder
                    ' matches one of these parameters by name, because both come from the same
                    ' ParameterName.
                    scmSqlCommand.Parameters.AddRange(aspParams)
                    Using sdaSqlDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmSqlCommand)
                        sdaSqlDataAdapter.Fill(dsDataSet, "Product")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                otiTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#Region " Like clauses "

    ''' <summary>
    ''' Fills a DataSet with data from the dbo.Product table matching the search criteria.
    ''' </summary>
    ''' <param name="dsDataSet">Dataset to be filled.</param>
    ''' <param name="scConnection">Connection to be used.</param>
    ''' <param name="stTransaction">Transaction to be used (or Nothing).</param>
    ''' <param name="aspParams">Parameters, strings will be searched with LIKE.</param>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using otiTrace = New TraceObject()
            Try
                Dim spParam As SqlParameter
                Dim lstrFilter As New List(Of String)
                ' The same column list as the other methods; the only difference in this method is
                ' how string values are compared.
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                ' The name rules and the empty-array behaviour are the same as in Fill with
                ' parameters; only the comparison operator chosen per parameter differs.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType: only a .NET String gets LIKE. Numbers, dates, booleans, DBNull
                    ' and Nothing all keep equality.
                    If TypeOf spParam.Value Is String Then
                        ' LIKE treats % and _ in the value as wildcards, and the caller must
                        ' supply them. For example, "Beef%" on @fldProductDescription matches
                        ' descriptions starting with Beef, while "Beef" with no wildcard must
                        ' match the whole value.
                        lstrFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' A non-string value gets the same equality condition that Fill builds.
                        lstrFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstrFilter.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrFilter.ToArray(), " AND ")
                End If

                Using scmSqlCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scmSqlCommand.CommandTimeout = 60
                    ' The values are bound unchanged, so any wildcard characters pass through to
                    ' LIKE exactly as the caller wrote them.
                    scmSqlCommand.Parameters.AddRange(aspParams)
                    Using sdaSqlDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmSqlCommand)
                        sdaSqlDataAdapter.Fill(dsDataSet, "Product")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                otiTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills a DataSet with data from the dbo.Product table matching the search criteria. Sorts the result.
    ''' </summary>
    ''' <param name="dsDataSet">Dataset to be filled.</param>
    ''' <param name="strOrderBy">[OrderBy] clause.</param>
    ''' <param name="scConnection">Connection to be used.</param>
    ''' <param name="stTransaction">Transaction to be used (or Nothing).</param>
    ''' <param name="aspParams">Parameters, strings will be searched with LIKE.</param>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using otiTrace = New TraceObject()
            Try
                Dim spParam As SqlParameter
                Dim lstrFilter As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The split between string and other values is the same as in FillLike, and
                    ' the kinds can be mixed. For example, @fldProductDescription = "%Mince%" with
                    ' @fldProductActive = True gives "[fldProductDescription] LIKE
                    ' @fldProductDescription AND [fldProductActive] = @fldProductActive".
                    If TypeOf spParam.Value Is String Then
                        lstrFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrFilter.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstrFilter.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstrFilter.ToArray(), " AND ")
                End If
                ' As in FillSort with parameters, the clause is checked after the filter is built,
                ' and once it passes it goes into the SQL unchanged.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If
                ' A Nothing clause falls back to (SELECT NULL), so the statement always ends with
                ' an ORDER BY.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmSqlCommand As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    scmSqlCommand.CommandTimeout = 60
                    scmSqlCommand.Parameters.AddRange(aspParams)
                    Using sdaSqlDataAdapter As SqlDataAdapter = New SqlDataAdapter(scmSqlCommand)
                        ' The result goes into the same "Product" table as every other method
                        ' here, so appending and primary-key merging behave as they do in Fill.
                        sdaSqlDataAdapter.Fill(dsDataSet, "Product")
                    End Using
                End Using
            Catch threadEx As System.Threading.ThreadAbortException
                otiTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                ' As in the other methods, the wrapped exception keeps the original as
                ' InnerException, including a rejected parameter name or ORDER BY clause thrown
                ' inside this Try.
                Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region ' Like clauses

End Class
