' Reads rows of the Product table from SQL Server into a caller's DataSet, always into a DataTable
' named "Product" with one fixed column list. FillLike and FillLikeSort build a WHERE clause from
' the caller's SqlParameter objects, taking each parameter name without its "@" as the column and
' using LIKE for string values. Fill and FillSort either match one product code or read the whole
' table over a connection the caller supplies. The Sort variants append an ORDER BY that is first
' tested against g_strOrderByListPattern, with (SELECT NULL) used when no sort is given. Every
' method runs inside a TraceObject, logs failures to it, and rethrows them wrapped in
' ApplicationException, except a thread abort.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbProduct

	#Region "Public Shared Methods"

	#Region "Select Methods"

		#Region "FillLike(dsDataSet, aspParams()) and FillLikeWhereGiven(dsDataSet, strWhereClause, aspParams())"

		'---------------------------------------------------------------------
		'  Fill DataSet with records in the Product table with given parameters.
		'   Each record that matches the parameters is added to the DataSet.
		'   If no parameters are given, then all records match and are added
		'   to the DataSet.
		'---------------------------------------------------------------------
		'
		'  The Paramters:
		'  ----------------
		'   DataSet	dsDataSet		DataSet to fill with the Product records retrieved
		'   params()	aspParams		Paramaters to filter records to retrieve.
		'					Records having field values that match all given parameter values are retrieved.
		'					NOTE: For parameters with string data type LIKE is used for matching.
		'
		Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
							ParamArray aspParams() As SqlParameter)
			' The trace object encloses the whole Try, so it is still in scope in both Catch
			' blocks where the exception is passed to it. It is disposed when the method leaves,
			' whether normally or by exception.
			Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
			' Everything thrown inside this Try reaches the general Catch and is rewrapped,
			' including the ApplicationException for a bad parameter name below. Callers therefore
			' get an ApplicationException whose InnerException holds the original error.
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				' Holds one condition per parameter. They are joined with AND, so a row must
				' satisfy every one of them to be returned.
				Dim alstrWhere As List(Of String) = New List(Of String)
				' The column list is repeated word for word in all six methods of this file. A
				' column added or renamed must be changed in every copy, so the "Product"
				' DataTable keeps one schema whichever method filled it.
				strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], " _
						& "[fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], " _
						& "[fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], " _
						& "[fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], " _
						& "[fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], " _
						& "[fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], " _
						& "[fldProductTareWeight], [fldProductTypeID], [fldProductTax], " _
						& "[fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], " _
						& "[fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], " _
						& "[fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], " _
						& "[fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], " _
						& "[fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], " _
						& "[fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], " _
						& "[fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], " _
						& "[fldProductNutritionAllergens], [fldProductNutritionIngredients], " _
						& "[fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], " _
						& "[fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], " _
						& "[fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], " _
						& "[fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], " _
						& "[fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], " _
						& "[fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], " _
						& "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " _
						& "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " _
						& "[fldProductRetailReadyDescription], [fldProductPickedTarget], " _
						& "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " _
						& "[fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], " _
						& "[fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], " _
						& "[fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], " _
						& "[fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], " _
						& "[ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], " _
						& "[ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] " _
						& "FROM [Product]"

				'Create WHERE clause as ANDs between each name-value param given

				For Each spParam In aspParams
					' The parameter name also serves as the column name, so it must carry the "@"
					' prefix that SQL Server uses for parameters. A name without it is rejected
					' here, before any clause is built from it.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The runtime type of Value alone picks the operator, and Trim strips "@" from
					' both ends of the name. For example, "@fldProductDescription" with Value
					' "BEEF%" gives "[fldProductDescription] LIKE @fldProductDescription", where
					' "%" and "_" act as wildcards. Numbers, dates, booleans, Nothing and DBNull
					' all take the "=" branch.
					If TypeOf (spParam.Value) Is String Then
						' Use LIKE for name portion of Name=Value pair
						alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						' Use = for name portion of Name=Value pair
						alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				' With no parameters the list stays empty and no WHERE is added, so the query
				' returns every Product row.
				If alstrWhere.Count > 0 Then
					' Example: "@fldSpecieCode" = 3 and "@fldProductDescription" = "LAMB%" give "
					' WHERE [fldSpecieCode] = @fldSpecieCode AND [fldProductDescription] LIKE
					' @fldProductDescription", with conditions in the order the parameters were
					' passed.
					strSQL &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
				End If
				' The Using block disposes the connection even when Open or Fill throws. The
				' explicit Close further down runs only on the normal path.
				Using cnSql As SqlConnection = New SqlConnection(g_strConnectionString)

					' Because the connection is already open when Fill runs, the adapter uses it
					' as it is and does not open or close it itself.
					cnSql.Open()

					' The caller's SqlParameter objects are added to this command unchanged. A
					' parameter can belong to only one SqlParameterCollection at a time, and one
					' already held by another command is rejected with an ArgumentException.
					' Callers should therefore build fresh parameter objects for each call.
					Using cmSql As SqlCommand = New SqlCommand(strSQL, cnSql)
						' Sixty seconds, twice the SqlCommand default of 30, limits how long the
						' SELECT may run during Fill before a timeout is raised.
						cmSql.CommandTimeout = 60

						' Add params if any

						cmSql.Parameters.AddRange(aspParams)

						' Fill the data set with the records retrieved

						Using adSql As SqlDataAdapter = New SqlDataAdapter(cmSql)
							' Fill loads into the DataTable named "Product" and creates it from
							' the selected columns if the DataSet lacks it. If the table already
							' exists, rows are appended, or merged by key when it has a primary
							' key, so earlier contents are not cleared.
							adSql.Fill(dsDataSet, "Product")
						End Using
					End Using

					' Ends the connection on the success path. Dispose at End Using would close it
					' as well.
					cnSql.Close()

				End Using

			Catch threadAbortException As System.Threading.ThreadAbortException
				' A thread abort is caught first and rethrown with a bare Throw, so it is logged
				' but keeps its type. If this Catch came after the general one, the abort would be
				' turned into an ApplicationException.
				objTrace.Exception(threadAbortException)
				Throw

			Catch ex As Exception
				' Every other failure is logged here and then wrapped, whether it is a connection
				' error, an SQL error, a timeout or a bad parameter name.
				objTrace.Exception(ex)
				' The message prefix "clsDbProduct.Fill" is the same in all six methods, so the
				' stack trace, not the text, shows which one failed. Passing ex keeps the
				' SqlException details reachable through InnerException.
				Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
			End Using
		End Sub

		'---------------------------------------------------------------------
		'  See comments FillLike preceding method
		'---------------------------------------------------------------------
		'
		'  The Paramters:
		'  ----------------
		'   DataSet	dsDataSet		DataSet to fill with the Product records retrieved
		'   String	strOrderBy		SQL "ORDER BY" clause. DO NOT include the words "ORDER BY"
		'						Example: "fldProductCode"
		'   params()	aspParams		Paramaters to filter records to retrieve.
		'					Records having field values that match all given parameter values are retrieved.
		'					NOTE: For parameters with string data type LIKE is used for matching.
		'
		Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, _
							ByVal strOrderBy As String, _
							ParamArray aspParams() As SqlParameter)
			' Runs the same query and WHERE construction as FillLike, then adds an ORDER BY after
			' the WHERE so the clauses stay in the order SQL requires.
			Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
			' The ArgumentException for a rejected ORDER BY is thrown inside this Try as well, so
			' callers receive it as the InnerException of an ApplicationException, not directly.
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim alstrWhere As List(Of String) = New List(Of String)
				strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], " _
						& "[fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], " _
						& "[fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], " _
						& "[fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], " _
						& "[fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], " _
						& "[fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], " _
						& "[fldProductTareWeight], [fldProductTypeID], [fldProductTax], " _
						& "[fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], " _
						& "[fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], " _
						& "[fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], " _
						& "[fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], " _
						& "[fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], " _
						& "[fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], " _
						& "[fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], " _
						& "[fldProductNutritionAllergens], [fldProductNutritionIngredients], " _
						& "[fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], " _
						& "[fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], " _
						& "[fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], " _
						& "[fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], " _
						& "[fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], " _
						& "[fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], " _
						& "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " _
						& "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " _
						& "[fldProductRetailReadyDescription], [fldProductPickedTarget], " _
						& "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " _
						& "[fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], " _
						& "[fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], " _
						& "[fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], " _
						& "[fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], " _
						& "[ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], " _
						& "[ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] " _
						& "FROM [Product]"

				'Create WHERE clause as ANDs between each name-value param given

				For Each spParam In aspParams
					' Uses the same "@" rule as FillLike. This check runs before the ORDER BY
					' test, so a bad parameter name is reported first even when strOrderBy is also
					' invalid.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' String values again choose LIKE and all other values choose "=". The ORDER
					' BY added later does not change which rows match.
					If TypeOf (spParam.Value) Is String Then
						' Use LIKE for name portion of Name=Value pair
						alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						' Use = for name portion of Name=Value pair
						alstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				' The WHERE text has to be appended before the ORDER BY text, which is
				' concatenated further down.
				If alstrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
				End If
				' Only column names, brackets, commas and sort directions are allowed
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New System.ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
				' strOrderBy is inserted as raw SQL text. The pattern above admits only word
				' characters, brackets, dots, commas and whitespace, so "fldProductCode DESC,
				' [fldProductDescription]" passes, while quotes, semicolons, dashes and
				' parentheses are rejected.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				' SQL Server needs an expression after ORDER BY. It reads a bare integer as a
				' column position and rejects other constants, so (SELECT NULL) yields a valid
				' clause with no defined row order. Both the parameter names and strOrderBy have
				' been checked before the connection opens, so rejected input never reaches the
				' server.
				Using cnSql As SqlConnection = New SqlConnection(g_strConnectionString)

					cnSql.Open()

					Using cmSql As SqlCommand = New SqlCommand(strSQL, cnSql)
						' This timeout covers the sort as well as the filter, because both run in
						' the single SELECT that Fill executes.
						cmSql.CommandTimeout = 60

						' Add params if any

						cmSql.Parameters.AddRange(aspParams)

						' Fill the data set with the records retrieved

						Using adSql As SqlDataAdapter = New SqlDataAdapter(cmSql)
							' Rows come back in the ORDER BY sequence. The DataTable keeps that
							' sequence only for newly added rows, since rows already in "Product"
							' stay where they are.
							adSql.Fill(dsDataSet, "Product")
						End Using
					End Using

					' Ends the connection on the success path before the Using block disposes it.
					cnSql.Close()

				End Using

			Catch threadAbortException As System.Threading.ThreadAbortException
				' The abort is logged and rethrown unwrapped, the same as in FillLike.
				objTrace.Exception(threadAbortException)
				Throw

			Catch ex As Exception
				' A rejected ORDER BY ends up here too, so its "Invalid ORDER BY clause" text
				' appears after the "clsDbProduct.Fill" prefix in the wrapped message.
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
			End Using
		End Sub
		#End Region

		'---------------------------------------------------------------------
		'  Fill DataSet with records in the Product table with given parameters.
		'---------------------------------------------------------------------
		'
		'  The Paramters:
		'  ----------------
		'   DataSet	dsDataSet			DataSet to fill with the Product records retrieved
		'   String	strfldProductCode	Field Value to find the retrieve the respective record.
		'
		Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
				ByVal strfldProductCode As String)
			' Looks up one product code with a fixed, parameterised query. Unlike FillLike, the
			' match is always "=", so "%" or "_" in the code are compared literally and are not
			' wildcards.
			Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSQL As String

				' The result has zero rows for an unknown code. It can have more than one row only
				' if fldProductCode is not unique in the table.
				strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], " _
						& "[fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], " _
						& "[fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], " _
						& "[fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], " _
						& "[fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], " _
						& "[fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], " _
						& "[fldProductTareWeight], [fldProductTypeID], [fldProductTax], " _
						& "[fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], " _
						& "[fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], " _
						& "[fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], " _
						& "[fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], " _
						& "[fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], " _
						& "[fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], " _
						& "[fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], " _
						& "[fldProductNutritionAllergens], [fldProductNutritionIngredients], " _
						& "[fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], " _
						& "[fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], " _
						& "[fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], " _
						& "[fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], " _
						& "[fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], " _
						& "[fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], " _
						& "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " _
						& "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " _
						& "[fldProductRetailReadyDescription], [fldProductPickedTarget], " _
						& "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " _
						& "[fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], " _
						& "[fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], " _
						& "[fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], " _
						& "[fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], " _
						& "[ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], " _
						& "[ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] " _
						& "FROM [Product] WHERE [fldProductCode] = @fldProductCode"


				' Opens a private connection for this one read, built from the shared
				' g_strConnectionString.
				Using cnSql As SqlConnection = New SqlConnection(g_strConnectionString)

					cnSql.Open()

					Using cmSql As SqlCommand = New SqlCommand(strSQL, cnSql)
						' AddWithValue infers the SQL type from the .NET value, NVarChar for a
						' String. A code of Nothing leaves the parameter without a value, which
						' SQL Server reports as a parameter that was not supplied. That error
						' arrives here wrapped like any other.
						cmSql.CommandTimeout = 60

						' Add params to command object

						cmSql.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

						' Fill the data set with the records retrieved

						Using adSql As SqlDataAdapter = New SqlDataAdapter(cmSql)
							' The matching row, if any, is added next to whatever the "Product"
							' table of the DataSet already holds.
							adSql.Fill(dsDataSet, "Product")
						End Using
					End Using

					cnSql.Close()

				End Using

			Catch threadAbortException As System.Threading.ThreadAbortException
				' The abort is rethrown unwrapped, as in the other methods.
				objTrace.Exception(threadAbortException)
				Throw

			Catch ex As Exception
				' Errors are logged and then wrapped under the shared "clsDbProduct.Fill" message
				' prefix.
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
			End Using
		End Sub

		'---------------------------------------------------------------------
		'  See comments Fill preceding method
		'---------------------------------------------------------------------
		'
		'  The Paramters:
		'  ----------------
		'   DataSet	dsDataSet			DataSet to fill with the Product records retrieved
		'   String	strOrderBy			SQL "ORDER BY" clause. DO NOT include the words "ORDER BY"
		'						Example: "fldProductCode"
		'   String	strfldProductCode	Field Value to find the retrieve the respective record.
		'
		Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
							ByVal strOrderBy As String, _
							ByVal strfldProductCode As String)
			' Combines the single-code lookup of Fill with the ORDER BY handling of FillLikeSort.
			Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				' A strOrderBy of Nothing skips the pattern test and gives ORDER BY (SELECT NULL).
				' An empty string is still tested against the pattern first, and is replaced by
				' the same fallback only if it passes.
				Dim strSQL As String

				' Only column names, brackets, commas and sort directions are allowed
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New System.ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
				' The ORDER BY rules are the same as in FillLikeSort. Here the check runs before
				' the SQL is built.
				strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], " _
						& "[fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], " _
						& "[fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], " _
						& "[fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], " _
						& "[fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], " _
						& "[fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], " _
						& "[fldProductTareWeight], [fldProductTypeID], [fldProductTax], " _
						& "[fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], " _
						& "[fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], " _
						& "[fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], " _
						& "[fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], " _
						& "[fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], " _
						& "[fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], " _
						& "[fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], " _
						& "[fldProductNutritionAllergens], [fldProductNutritionIngredients], " _
						& "[fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], " _
						& "[fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], " _
						& "[fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], " _
						& "[fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], " _
						& "[fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], " _
						& "[fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], " _
						& "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " _
						& "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " _
						& "[fldProductRetailReadyDescription], [fldProductPickedTarget], " _
						& "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " _
						& "[fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], " _
						& "[fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], " _
						& "[fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], " _
						& "[fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], " _
						& "[ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], " _
						& "[ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] " _
						& "FROM [Product] WHERE [fldProductCode] = @fldProductCode ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' The ORDER BY only ranks rows that share the one product code. It therefore
				' changes the result only when several rows carry that code.
				Using cnSql As SqlConnection = New SqlConnection(g_strConnectionString)

					cnSql.Open()

					Using cmSql As SqlCommand = New SqlCommand(strSQL, cnSql)
						' The timeout is the same sixty seconds as in the other methods.
						cmSql.CommandTimeout = 60

						' Add params to command object

						cmSql.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

						' Fill the data set with the records retrieved

						Using adSql As SqlDataAdapter = New SqlDataAdapter(cmSql)
							' As in Fill, found rows are added to the existing "Product" table and
							' nothing is removed from it.
							adSql.Fill(dsDataSet, "Product")
						End Using
					End Using

					' Ends the connection on the success path before disposal.
					cnSql.Close()

				End Using

			Catch threadAbortException As System.Threading.ThreadAbortException
				' The abort is logged and rethrown without wrapping.
				objTrace.Exception(threadAbortException)
				Throw

			Catch ex As Exception
				' Errors are logged and then wrapped under the shared message prefix.
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
			End Using
		End Sub

		'---------------------------------------------------------------------
		'  Fill DataSet with all records in the Product table.
		'  Overloaded to allow database connection to be passed directly
		'---------------------------------------------------------------------
		'
		'  The Paramters:
		'  ----------------
		'   DataSet		dsDataSet	DataSet to fill with the Product records retrieved
		'   scConnection	SqlConnection	Connection to use to connect to the database
		'
		Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
				ByVal scConnection As SqlConnection)
			' Reads the whole table, unfiltered, over the caller's connection. This method never
			' opens, closes or disposes scConnection, so its lifetime stays with the caller.
			Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				' No WHERE clause is built here, so the query returns every Product row.
				strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], " _
						& "[fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], " _
						& "[fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], " _
						& "[fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], " _
						& "[fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], " _
						& "[fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], " _
						& "[fldProductTareWeight], [fldProductTypeID], [fldProductTax], " _
						& "[fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], " _
						& "[fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], " _
						& "[fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], " _
						& "[fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], " _
						& "[fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], " _
						& "[fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], " _
						& "[fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], " _
						& "[fldProductNutritionAllergens], [fldProductNutritionIngredients], " _
						& "[fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], " _
						& "[fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], " _
						& "[fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], " _
						& "[fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], " _
						& "[fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], " _
						& "[fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], " _
						& "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " _
						& "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " _
						& "[fldProductRetailReadyDescription], [fldProductPickedTarget], " _
						& "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " _
						& "[fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], " _
						& "[fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], " _
						& "[fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], " _
						& "[fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], " _
						& "[ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], " _
						& "[ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] " _
						& "FROM [Product]"

				' The command is only bound to scConnection. The adapter below deals with whether
				' that connection is open.
				Using cmSql As SqlCommand = New SqlCommand(strSQL, scConnection)
					' The timeout matters more here than elsewhere, since the whole table is read
					' in one SELECT.
					cmSql.CommandTimeout = 60

					' Fill the data set with the records retrieved

					Using adSql As SqlDataAdapter = New SqlDataAdapter(cmSql)
						' SqlDataAdapter.Fill opens scConnection if it is closed and closes it
						' again afterwards. A connection passed in open is left open, so several
						' calls can share it.
						adSql.Fill(dsDataSet, "Product")
					End Using
				End Using

			Catch threadAbortException As System.Threading.ThreadAbortException
				' The abort is rethrown unwrapped. The caller's connection is left in whatever
				' state the adapter left it.
				objTrace.Exception(threadAbortException)
				Throw

			Catch ex As Exception
				' A Nothing scConnection makes the adapter fail because the command has no
				' connection. That failure is logged and wrapped here like any other error.
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
			End Using
		End Sub

		'---------------------------------------------------------------------
		'  See comments Fill preceding method
		'---------------------------------------------------------------------
		'
		'  The Paramters:
		'  ----------------
		'   DataSet		dsDataSet	DataSet to fill with the Product records retrieved
		'   String		strOrderBy	SQL "ORDER BY" clause. DO NOT include the words "ORDER BY"
		'					Example: "fldProductCode"
		'   SqlConnection	scConnection	Connection to use to connect to the database
		'
		Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
				ByVal strOrderBy As String, _
				ByVal scConnection As SqlConnection)
			' Reads the whole table over the caller's connection, as the previous overload does,
			' adding the ORDER BY check used in the other Sort methods.
			Using objTrace As modPerformance.TraceObject = New modPerformance.TraceObject()
			Try
				' The ORDER BY test sits inside the Try, so a rejected value reaches the caller as
				' the InnerException of an ApplicationException.
				Dim strSQL As String
				' Only column names, brackets, commas and sort directions are allowed
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New System.ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
				' No caller parameters are involved here, so strOrderBy is the only caller text
				' concatenated into this SQL. An empty or Nothing value falls back to (SELECT
				' NULL).
				strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], " _
						& "[fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], " _
						& "[fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], " _
						& "[fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], " _
						& "[fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], " _
						& "[fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], " _
						& "[fldProductTareWeight], [fldProductTypeID], [fldProductTax], " _
						& "[fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], " _
						& "[fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], " _
						& "[fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], " _
						& "[fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], " _
						& "[fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], " _
						& "[fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], " _
						& "[fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], " _
						& "[fldProductNutritionAllergens], [fldProductNutritionIngredients], " _
						& "[fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], " _
						& "[fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], " _
						& "[fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], " _
						& "[fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], " _
						& "[fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], " _
						& "[fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], " _
						& "[fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], " _
						& "[fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], " _
						& "[fldProductRetailReadyDescription], [fldProductPickedTarget], " _
						& "[fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], " _
						& "[fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], " _
						& "[fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], " _
						& "[fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], " _
						& "[fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], " _
						& "[ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], " _
						& "[ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] " _
						& "FROM [Product] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				' The command uses scConnection without changing it. Ownership and lifetime stay
				' with the caller, as in the unsorted overload.
				Using cmSql As SqlCommand = New SqlCommand(strSQL, scConnection)
					' The timeout covers reading and sorting the whole table in one statement.
					cmSql.CommandTimeout = 60

					' Fill the data set with the records retrieved

					Using adSql As SqlDataAdapter = New SqlDataAdapter(cmSql)
						' The adapter opens scConnection itself only if it was closed, and closes
						' it only in that case. Rows are added to "Product" in sorted order after
						' any existing rows.
						adSql.Fill(dsDataSet, "Product")
					End Using
				End Using

			Catch threadAbortException As System.Threading.ThreadAbortException
				' The abort is logged and rethrown without wrapping.
				objTrace.Exception(threadAbortException)
				Throw

			Catch ex As Exception
				' Errors, including an invalid ORDER BY or a missing connection, are logged before
				' being wrapped.
				objTrace.Exception(ex)
				' The wrapped message uses the same prefix as every other method in this file. The
				' original exception stays available as InnerException.
				Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & ex.Message, ex)
			End Try
			End Using
		End Sub
	#End Region

#End Region

End Class
