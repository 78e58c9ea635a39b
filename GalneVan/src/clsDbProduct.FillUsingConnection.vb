' Loads rows from the Product table into the caller's DataSet under the table name "Product",
' using a SqlConnection the caller supplies and keeps. Six shared routines follow one pattern:
' they build a SELECT over a fixed column list, optionally add a WHERE clause and an ORDER BY, run
' it through a SqlDataAdapter with a 60-second timeout, and wrap any failure in an
' ApplicationException. The ParamArray overloads turn each SqlParameter into one condition on the
' column of the same name, joined with AND, and the Like variants use LIKE for string values. The
' overloads that take a product code filter on fldProductCode alone. Every routine holds a trace
' object for its whole run and reports exceptions to it before rethrowing.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProduct

#Region " Fill "

	''' <summary>Fill Product table</summary>
	''' <remarks>Creates a 'SELECT' query and fills the "dsDataSet.Product" table with any resuts</remarks>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		' The query is built from the parameters themselves, so each parameter's name must be its
		' column name with a leading '@'. Calling with no parameters returns every row of Product.
		' The trace object covers the whole call and is disposed even when an exception escapes,
		' while scConnection is never disposed here.
		Using oTrace As New modPerformance.TraceObject
			Try
				Dim strSQL As String
				' Holds one condition per parameter. It stays empty when the ParamArray gets no
				' arguments, and then the query has no WHERE clause.
				Dim aWhereClauses As New List(Of String)

				' Start with SELECT clause
				strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

				' Add any WHERE clauses
				For Each spParam As SqlParameter In aspParams
					' A name without '@' is rejected before any SQL runs, and a Nothing name fails
					' here on StartsWith instead. Both exceptions are caught by the general
					' handler below and rewrapped, so callers see this text appended to the
					' generic retrieval message.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Trim removes '@' from both ends to give the column name. For example,
					' '@fldSpecieCode' becomes '[fldSpecieCode] = @fldSpecieCode', and the
					' placeholder keeps the parameter's own name so the value binds to it.
					aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aWhereClauses.Count > 0 Then
					' Two parameters, @fldProductActive and @fldProductTypeID, give ' WHERE
					' [fldProductActive] = @fldProductActive AND [fldProductTypeID] =
					' @fldProductTypeID'. Every condition must hold, and there is no OR form.
					strSQL &= " WHERE " & Join(aWhereClauses.ToArray, " AND ")
				End If

				' Create command
				Using oCommand As New SqlCommand(strSQL, scConnection)
					' Allows sixty seconds instead of the SqlCommand default of 30. After that a
					' timeout exception is raised and wrapped by the handler below.
					oCommand.CommandTimeout = 60
					' The adapter opens the connection if it is closed and closes it again
					' afterwards, and it leaves an already-open connection open. Rows are added to
					' any existing "Product" table rather than replacing it, so refilling without
					' clearing first can duplicate rows unless that table has a primary key.
					oCommand.Parameters.AddRange(aspParams)

					' Create Adaptor
					Using oAdaptor As New SqlDataAdapter(oCommand)
						' Fill table
						Call oAdaptor.Fill(dsDataSet, "Product")
					End Using
				End Using
			Catch oEx As Threading.ThreadAbortException
				' A thread abort is logged and rethrown unchanged, so the handler below never
				' turns it into an ApplicationException.
				oTrace.Exception(oEx)
				Throw

			Catch oEx As Exception
				' Every other error is logged and then wrapped with the original kept as
				' InnerException. This includes the '@' check above and SQL or connection errors,
				' so callers only need to catch ApplicationException.
				oTrace.Exception(oEx)
				Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & oEx.Message, oEx)
			End Try
		End Using
	End Sub

	''' <summary>Fill Product table sorted</summary>
	''' <remarks>Creates a 'SELECT' query and fills the "dsDataSet.Product" table with any resuts</remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		' Builds the same equality filter as the ParamArray Fill and then adds an ORDER BY.
		' strOrderBy is inserted as raw SQL text, not as a parameter, so it must already be a
		' valid sort list such as '[fldProductDescription] DESC'.
		Using oTrace As New modPerformance.TraceObject
			Try
				Dim strSQL As String
				Dim aWhereClauses As New List(Of String)

				' Start with SELECT clause
				strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

				' Add any WHERE clauses
				For Each spParam As SqlParameter In aspParams
					' Applies the same '@' rule as Fill, and a failure here is wrapped by the
					' general handler.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Uses equality only, whatever the value type. FillLikeSort is the sorted
					' variant that switches strings to LIKE.
					aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aWhereClauses.Count > 0 Then
					' The ORDER BY is appended after this, so it always ends the statement. With a
					' null or empty strOrderBy it becomes 'ORDER BY (SELECT NULL)', which SQL
					' Server accepts as a sort expression but which imposes no particular row
					' order.
					strSQL &= " WHERE " & Join(aWhereClauses.ToArray, " AND ")
				End If

				' Add order by clause
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create command
				Using oCommand As New SqlCommand(strSQL, scConnection)
					oCommand.CommandTimeout = 60
					' Only the filter parameters are attached, since the ORDER BY text has no
					' placeholders. The caller's own SqlParameter objects join this command's
					' collection, and ADO.NET refuses to add a parameter that another command's
					' collection still holds.
					oCommand.Parameters.AddRange(aspParams)

					' Create Adaptor
					Using oAdaptor As New SqlDataAdapter(oCommand)
						' Fill table
						Call oAdaptor.Fill(dsDataSet, "Product")
					End Using
				End Using
			Catch oEx As Threading.ThreadAbortException
				oTrace.Exception(oEx)
				Throw

			Catch oEx As Exception
				oTrace.Exception(oEx)
				' The wrapped message names clsDbProduct.Fill, the same text every routine here
				' uses.
				Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & oEx.Message, oEx)
			End Try
		End Using
	End Sub

	''' <summary>Fill Product table</summary>
	''' <remarks>Creates a 'SELECT' query and fills the "dsDataSet.Product" table with any resuts</remarks>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		' Works like the ParamArray Fill, except that string-valued parameters compare with LIKE,
		' so callers put the wildcards in the value. A value of 'STEAK%' for
		' @fldProductDescription matches descriptions that start with STEAK, and a value with no
		' wildcard acts as a plain match.
		Using oTrace As New modPerformance.TraceObject
			Try
				Dim strSQL As String
				Dim aWhereClauses As New List(Of String)

				' Start with SELECT clause
				strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

				' Add any WHERE clauses
				For Each spParam As SqlParameter In aspParams
					' Applies the same leading '@' requirement as the other ParamArray overloads.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The choice depends on the runtime type of Value, not on SqlDbType. A Nothing
					' or DBNull value, a number or a Boolean takes the equality branch, while a
					' String value gets LIKE even if the parameter's SqlDbType is numeric.
					If TypeOf spParam.Value Is String Then
						' For example, @fldProductCode with Value 'AB%' produces '[fldProductCode]
						' LIKE @fldProductCode', so the pattern itself travels as the parameter
						' value.
						aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						' Non-string values keep the exact-match form used by Fill.
						aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aWhereClauses.Count > 0 Then
					' LIKE and equality conditions can mix and are all ANDed. For example, a
					' description pattern plus @fldProductActive gives rows that match the pattern
					' and have that active value.
					strSQL &= " WHERE " & Join(aWhereClauses.ToArray, " AND ")
				End If

				' Create command
				Using oCommand As New SqlCommand(strSQL, scConnection)
					oCommand.CommandTimeout = 60
					' Parameters are attached exactly as given, including the wildcard characters
					' inside string values.
					oCommand.Parameters.AddRange(aspParams)

					' Create Adaptor
					Using oAdaptor As New SqlDataAdapter(oCommand)
						' Fill table
						Call oAdaptor.Fill(dsDataSet, "Product")
					End Using
				End Using
			Catch oEx As Threading.ThreadAbortException
				oTrace.Exception(oEx)
				Throw

			Catch oEx As Exception
				oTrace.Exception(oEx)
				Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & oEx.Message, oEx)
			End Try
		End Using
	End Sub

	''' <summary>Fill Product table sorted</summary>
	''' <remarks>Creates a 'SELECT' query and fills the "dsDataSet.Product" table with any resuts</remarks>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		' Combines FillLike's type-dependent LIKE or equality filter with FillSort's ORDER BY
		' handling. With the same parameters it adds the same rows as FillLike, and only their
		' order differs.
		Using oTrace As New modPerformance.TraceObject
			Try
				Dim strSQL As String
				Dim aWhereClauses As New List(Of String)

				' Start with SELECT clause
				strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]"

				' Add any WHERE clauses
				For Each spParam As SqlParameter In aspParams
					' A name without '@' aborts the whole fill before the query runs.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' String values become LIKE patterns, and every other value type is compared
					' with '='.
					If TypeOf spParam.Value Is String Then
						aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aWhereClauses.Count > 0 Then
					' The WHERE clause must come before the ORDER BY appended next, which is why
					' the sort text is added only after this join.
					strSQL &= " WHERE " & Join(aWhereClauses.ToArray, " AND ")
				End If

				' Add order by clause
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create command
				Using oCommand As New SqlCommand(strSQL, scConnection)
					' Uses the same sixty-second limit as the other routines, and the sort clause
					' is part of the timed query.
					oCommand.CommandTimeout = 60
					oCommand.Parameters.AddRange(aspParams)

					' Create Adaptor
					Using oAdaptor As New SqlDataAdapter(oCommand)
						' Fill table
						Call oAdaptor.Fill(dsDataSet, "Product")
					End Using
				End Using
			Catch oEx As Threading.ThreadAbortException
				oTrace.Exception(oEx)
				Throw

			Catch oEx As Exception
				oTrace.Exception(oEx)
				' The failure is logged and wrapped the same way as in the other routines, with
				' the original as InnerException.
				Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & oEx.Message, oEx)
			End Try
		End Using
	End Sub

	''' <summary>Fill Product table row</summary>
	''' <remarks>Creates a 'SELECT' query and fills the "dsDataSet.Product" table with a row matching the primary key</remarks>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal strfldProductCode As String)
		' Uses a fixed single-condition query and inspects no parameter names. Passing a String as
		' the third argument selects this overload, while SqlParameter arguments select the
		' ParamArray one. When no product has the given code, no rows are added and no error is
		' raised.
		Using oTrace As New modPerformance.TraceObject
			Try
				' The SQL is one literal, and the only varying part is the bound value of
				' @fldProductCode.
				Dim strSQL As String

				' Start with SELECT clause
				strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode"

				' Create command
				Using oCommand As New SqlCommand(strSQL, scConnection)
					oCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the .NET String, so the code is sent
					' as an nvarchar parameter matched against fldProductCode.
					oCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

					' Create Adaptor
					Using oAdaptor As New SqlDataAdapter(oCommand)
						' Fill table
						Call oAdaptor.Fill(dsDataSet, "Product")
					End Using
				End Using
			Catch oEx As Threading.ThreadAbortException
				oTrace.Exception(oEx)
				Throw

			Catch oEx As Exception
				oTrace.Exception(oEx)
				' Non-abort errors are wrapped like those of the ParamArray overloads, so callers
				' handle both overloads the same way.
				Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & oEx.Message, oEx)
			End Try
		End Using
	End Sub

	''' <summary>Fill Product table row sorted</summary>
	''' <remarks>Creates a 'SELECT' query and fills the "dsDataSet.Product" table with a row matching the primary key</remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal strfldProductCode As String)
		' Uses the same single-code filter as the code-based Fill, with the sort appended inline
		' to the literal. The ordering applies only among rows that match that code, and an empty
		' strOrderBy falls back to '(SELECT NULL)'.
		Using oTrace As New modPerformance.TraceObject
			Try
				' The SQL has the WHERE clause fixed first and the caller's raw sort text last, so
				' strOrderBy must not include its own ORDER BY keyword.
				Dim strSQL As String

				' Start with SELECT clause
				strSQL = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product] WHERE [fldProductCode] = @fldProductCode ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create command
				Using oCommand As New SqlCommand(strSQL, scConnection)
					oCommand.CommandTimeout = 60
					' The code is bound by name to the one placeholder in the literal, and the
					' sort text takes no parameter.
					oCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

					' Create Adaptor
					Using oAdaptor As New SqlDataAdapter(oCommand)
						' Fill table
						Call oAdaptor.Fill(dsDataSet, "Product")
					End Using
				End Using
			Catch oEx As Threading.ThreadAbortException
				' The abort is logged and rethrown unwrapped, as in the other routines.
				oTrace.Exception(oEx)
				Throw

			Catch oEx As Exception
				oTrace.Exception(oEx)
				' The message and wrapping are the same as in the code-based Fill, so a failure
				' here looks identical to one there.
				Throw New ApplicationException("clsDbProduct.Fill: Error retrieving data from table ""Product"": " & oEx.Message, oEx)
			End Try
		End Using
	End Sub


#End Region

End Class
