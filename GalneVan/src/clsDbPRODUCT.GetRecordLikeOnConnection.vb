' Reads rows of the PRODUCT table into the typed dataset and row classes, each method building its
' own command on a connection the caller supplies. Every method selects the same fixed column list
' and differs only in how the WHERE clause is formed, whether an ORDER BY is added, and whether
' the command joins a caller's transaction. The WHERE clause is either a single bound product code
' or one condition per SqlParameter, with the column taken from the parameter's name. The dataset
' methods return every matching row in a table named "PRODUCT", while the data-row methods keep
' only the first row or return Nothing. All of them share one error path: a thread abort is traced
' and rethrown unchanged, and any other failure is traced and wrapped in an ApplicationException
' that keeps the original as its inner exception.
Option Compare Binary
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPRODUCT

	''' <summary>
	''' Returns the rows whose fldProductCode equals strfldProductCode, optionally sorted by the
	''' caller's ORDER BY text. A null or empty strOrderBy adds no ORDER BY, so row order is then
	''' whatever the server returns.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
								  ByVal scConnection As SqlConnection, _
								  ByVal strfldProductCode As String) As clsDsPRODUCT
		' The trace object spans the whole call, so it is disposed whether the method returns
		' normally or leaves through one of the rethrows.
		Using oTrace As New modPerformance.TraceObject

			' Assigned only inside the command block. If anything fails before that, both catch
			' blocks rethrow, so the Return below is reached only after a successful fill.
			Dim dsData As clsDsPRODUCT

			Try
				' The sort text is spliced into the SQL rather than passed as a parameter, so it
				' is checked first. Only a comma-separated list of column names, each plain or
				' bracketed, optionally dotted and followed by ASC or DESC, passes. For example,
				' "[fldProductDescription] DESC, fldProductCode" is accepted, but anything else,
				' such as a quote, semicolon, hyphen, parenthesis or further word, is rejected
				' before any command is built. The check runs only when the text is
				' non-empty.
				If Not String.IsNullOrEmpty(strOrderBy) AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
					' This throw sits inside the Try, so the general catch below traces it and
					' wraps it again. Callers therefore receive an ApplicationException whose
					' message repeats this text after the table prefix.
					Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
				End If
				' The product code is bound as @fldProductCode instead of being concatenated, so
				' the sort text is the only caller input that reaches the SQL string directly.
				Dim strSelect As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], " & _
				"[ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"
				If Not String.IsNullOrEmpty(strOrderBy) Then
					' Appended after the WHERE clause, where SQL requires ORDER BY to go. By this
					' point the text has already passed the pattern check above.
					strSelect &= " ORDER BY " & strOrderBy
				End If
				Using scCommand As New SqlCommand(strSelect, scConnection)
					' The limit is five seconds instead of the SqlCommand default of thirty. A
					' slower query fails with a timeout, which the general catch turns into an
					' ApplicationException.
					scCommand.CommandTimeout = 5
					' AddWithValue infers the parameter type from the .NET value, so a String is
					' sent as nvarchar. A Nothing code leaves the parameter without a value, which
					' SqlClient reports as a parameter that was not supplied.
					scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPRODUCT
                        ' Fill opens a closed connection and closes it again afterwards, but
                        ' leaves an already open connection open. When no code matches, the result
                        ' is an empty "PRODUCT" table, not Nothing.
                        sdaAdapter.Fill(dsData, "PRODUCT")
                    End Using

                End Using

            Catch exABORT As Threading.ThreadAbortException
				' The abort is traced but not wrapped, so callers see the original
				' ThreadAbortException.
				oTrace.Exception(exABORT)
				' Throw without an argument keeps the original stack trace.
				Throw
			Catch Exc As Exception
				'Error handling
                    oTrace.Exception(Exc)
				' The original exception becomes InnerException, and its message is prefixed with
				' the table name. For example, a command timeout reaches the caller as an
				' ApplicationException whose message ends with the timeout text.
				Throw New ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " & Exc.Message, Exc)
			End Try

			' Returns the filled dataset, which may hold zero rows.
			Return dsData

		End Using

	End Function

	''' <summary>
	''' Performs the same lookup by product code as GetDataSetSort, but has no sort option, so no
	''' caller text is ever added to the SQL.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
							  ByVal strfldProductCode As String) As clsDsPRODUCT
		Using oTrace As New modPerformance.TraceObject

			Dim dsData As clsDsPRODUCT

			Try
				' Every method carries its own copy of this column list. Adding or renaming a
				' PRODUCT column means changing each copy in step.
				Dim strSelect As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], " & _
				"[ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"
				Using scCommand As New SqlCommand(strSelect, scConnection)
					' Uses the same five-second limit as the other methods.
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPRODUCT
                        ' Fills the dataset's "PRODUCT" table; no match gives an empty table.
                        sdaAdapter.Fill(dsData, "PRODUCT")
                    End Using

                End Using

            Catch exABORT As Threading.ThreadAbortException
				oTrace.Exception(exABORT)
				Throw
			Catch Exc As Exception
				'Error handling
                    oTrace.Exception(Exc)
				' The inner exception keeps the SqlClient detail, such as a timeout or a missing
				' column.
				Throw New ApplicationException("clsDbPRODUCT.GetRecord: Error retrieving data from table ""PRODUCT"": " & Exc.Message, Exc)
			End Try

			Return dsData

		End Using

	End Function

	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
							  ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCT
		Using oTrace As New modPerformance.TraceObject

			Dim dsData As clsDsPRODUCT

			Try
				Dim strSelect As String
				Dim spParam As SqlParameter
				' Collects one condition per parameter, in the order the caller passed them.
				Dim listWhere As New List(Of String)

				strSelect = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
				For Each spParam In aspParams
					' Names are checked while the SQL is being built, so a bad name stops the call
					' before any query runs. The resulting exception is then wrapped by the
					' general catch.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
                    ' Trim removes '@' from both ends, so "@fldProductActive" gives the column
                    ' fldProductActive. The column name is spliced into the SQL text, while the
                    ' value stays bound through the parameter.
                    listWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next
				' With an empty parameter array the WHERE clause is omitted entirely.
				If listWhere.Count > 0 Then
					' Join is the Visual Basic string function. Two parameters produce "WHERE [a]
					' = @a AND [b] = @b".
					strSelect &= " WHERE " & Join(listWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5
					' AddRange attaches the caller's own SqlParameter objects to this command, so
					' the names used in the WHERE text resolve to exactly those values.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPRODUCT
                        ' Every matching row goes into the "PRODUCT" table of a new dataset.
                        sdaAdapter.Fill(dsData, "PRODUCT")
                    End Using

                End Using

            Catch exABORT As Threading.ThreadAbortException
				oTrace.Exception(exABORT)
				' The abort keeps its original type and stack.
				Throw
			Catch Exc As Exception
				'Error handling
                    oTrace.Exception(Exc)
				Throw New ApplicationException("clsDbPRODUCT.GetRecord: Error retrieving data from table ""PRODUCT"": " & Exc.Message, Exc)
			End Try

			' Returns the dataset, which may hold zero rows.
			Return dsData

		End Using

	End Function

	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, _
								  ByVal ParamArray aspParams() As SqlParameter) As clsDsPRODUCT
		Using oTrace As New modPerformance.TraceObject

			Dim dsData As clsDsPRODUCT

			Try
				Dim strSelect As String
				Dim spParam As SqlParameter
				' Conditions are gathered here and joined with AND below.
				Dim listWhere As New List(Of String)

				strSelect = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
				For Each spParam In aspParams
					' Name check and failure path are the same as in GetRecord.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The choice depends on the runtime type of Value, not on SqlDbType. Numbers,
					' Booleans, dates, DBNull and Nothing all fall through to "=".
					If TypeOf spParam.Value Is String Then
                        listWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
                        listWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next
				If listWhere.Count > 0 Then
					' Without parameters the whole table is returned.
					strSelect &= " WHERE " & Join(listWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSelect, scConnection)
					scCommand.CommandTimeout = 5
					' The caller's parameter objects supply the values for both the LIKE and the
					' "=" conditions.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsData = New clsDsPRODUCT
                        ' All rows matching every condition are loaded, with no limit on count.
                        sdaAdapter.Fill(dsData, "PRODUCT")
                    End Using

                End Using

            Catch exABORT As Threading.ThreadAbortException
				oTrace.Exception(exABORT)
				Throw
			Catch Exc As Exception
				'Error handling
                    oTrace.Exception(Exc)
				Throw New ApplicationException("clsDbPRODUCT.GetRecord: Error retrieving data from table ""PRODUCT"": " & Exc.Message, Exc)
			End Try

			' Returns the dataset; it is empty when nothing matches.
			Return dsData

		End Using

	End Function

	''' <summary>
	''' Reads the whole PRODUCT table inside the caller's transaction and returns only its first
	''' row, or Nothing when the table is empty. There is no ORDER BY, so which row comes first is
	''' up to the server.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
							   ByVal stTransaction As SqlTransaction) As clsDrPRODUCT
		Using oTrace As New modPerformance.TraceObject

			' Starts as Nothing, which remains the result when no rows come back.
			Dim drData As clsDrPRODUCT = Nothing

			Try
				Dim strSelect As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
				' The transaction must be passed when the connection has a pending local
				' transaction, because SqlClient rejects a command on such a connection without
				' it.
				Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
					scCommand.CommandTimeout = 5

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtData As New clsDtPRODUCT
							' Fills a standalone typed table, not a dataset, since only one row is
							' kept.
							sdaAdapter.Fill(dtData)

							' An empty table leaves drData as Nothing, so callers must test for
							' that.
							If dtData.Rows.Count > 0 Then
								' The cast relies on clsDtPRODUCT creating its rows as
								' clsDrPRODUCT. The returned row still refers to dtData through
								' its Table property after the Using block ends.
								drData = CType(dtData.Rows(0), clsDrPRODUCT)
							End If

						End Using
					End Using
				End Using

            Catch exABORT As Threading.ThreadAbortException
				oTrace.Exception(exABORT)
				' The rethrow keeps the original abort.
				Throw
			Catch Exc As Exception
				'Error handling
                    oTrace.Exception(Exc)
				' Wraps the failure with the original as its inner exception.
				Throw New ApplicationException("clsDbPRODUCT.GetDataRow: Error retrieving data from table ""PRODUCT"": " & Exc.Message, Exc)
			End Try

			Return drData

		End Using

	End Function

	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
							   ByVal stTransaction As SqlTransaction, _
							   ByVal ParamArray aspParams() As SqlParameter) As clsDrPRODUCT
		Using oTrace As New modPerformance.TraceObject

			Dim drData As clsDrPRODUCT = Nothing

			Try
				Dim strSelect As String
				Dim spParam As SqlParameter
				Dim listWhere As New List(Of String)

				strSelect = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
				For Each spParam In aspParams
					' An invalid name throws here, before any query runs, and the catch then wraps
					' it.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
                    ' Trimming '@' turns the parameter name into the bracketed column name, and
                    ' every condition uses "=".
                    listWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next
				If listWhere.Count > 0 Then
					' With no parameters this reduces to the unfiltered form of GetDataRow.
					strSelect &= " WHERE " & Join(listWhere.ToArray, " AND ")
				End If

				' The command joins the caller's transaction, so it can read rows that transaction
				' has changed but not yet committed.
				Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
					scCommand.CommandTimeout = 5
					' The caller's parameter objects supply the bound values for every condition.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtData As New clsDtPRODUCT
							sdaAdapter.Fill(dtData)

							If dtData.Rows.Count > 0 Then
								' Only the first matching row is returned; any further matches are
								' dropped.
								drData = CType(dtData.Rows(0), clsDrPRODUCT)
							End If

						End Using
					End Using
				End Using

            Catch exABORT As Threading.ThreadAbortException
				oTrace.Exception(exABORT)
				Throw
			Catch Exc As Exception
				'Error handling
                    oTrace.Exception(Exc)
				Throw New ApplicationException("clsDbPRODUCT.GetDataRow: Error retrieving data from table ""PRODUCT"": " & Exc.Message, Exc)
			End Try

			' Returns Nothing when no row matched.
			Return drData

		End Using

	End Function

End Class
