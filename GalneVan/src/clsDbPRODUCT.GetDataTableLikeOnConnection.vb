' Reads rows of the PRODUCT table over a SqlConnection supplied by the caller, into either a typed
' table (clsDtPRODUCT) or a typed set (clsDsPRODUCT). Every method follows the same path: build
' the SELECT text, optionally add a WHERE built from parameter names and an ORDER BY checked
' against g_strOrderByListPattern, attach the values as SqlParameters, and let a SqlDataAdapter
' fill a new container. Each call runs inside a TraceObject that is handed any exception, which is
' then rethrown; all exceptions except thread aborts are first wrapped in an ApplicationException.
' The six SELECT strings carry the same column list, so a column change has to be made in all of
' them.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions


Partial Public NotInheritable Class clsDbPRODUCT


#Region "GetDataTable"


	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPRODUCT
		' Opened before Try so that it stays live through both catch blocks, which report to it,
		' and it is disposed on every exit from the method.
		Using _traceOBJ As New TraceObject()
			Dim _dtPRODUCT As clsDtPRODUCT

			Try

				' Collects one condition per parameter. They are later joined with AND, so a row
				' must satisfy all of them.
				Dim lstWhere As New List(Of String)
				' The columns are listed one by one rather than with *, so the returned table has
				' exactly these columns in this order.
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
				' These same SqlParameter objects are added to the command further down, so values
				' travel as parameters and only names reach the SQL text. ADO.NET lets a parameter
				' sit in only one collection at a time, so each call needs parameter objects that
				' are not already attached to another command.
				For Each _par As SqlParameter In aspParams
					' One name serves as both the column and the SQL placeholder, and a
					' placeholder needs the '@'. The throw is inside Try, so the caller receives
					' it wrapped by the general handler below.
					If Not _par.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _par.ParameterName)
					Else
						' Trim strips '@' from both ends, so "@fldProductCode" becomes the column
						' [fldProductCode], compared with the placeholder @fldProductCode. The
						' column name is taken straight from the parameter name, so callers must
						' pass real PRODUCT column names. An unknown name fails only when the
						' server runs the query.
						lstWhere.Add("[" & _par.ParameterName.Trim(New Char() {"@"c}) & "] = " & _par.ParameterName)
					End If
				Next

				' add where clause if need be

				If lstWhere.Count > 0 Then
					' Two parameters, @fldSpecieCode and @fldProductActive, give " WHERE
					' [fldSpecieCode] = @fldSpecieCode AND [fldProductActive] =
					' @fldProductActive". With none, the clause is left off.
					strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				' do order by.

				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
					Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
				End If
				' The sort text is pasted into the SQL rather than passed as a parameter, which is
				' why the check above runs first. Only a comma-separated list of column names, each
				' plain or bracketed, optionally dotted and followed by ASC or DESC, gets through.
				' "[fldProductDescription] DESC, fldProductCode" passes, and anything with a quote,
				' semicolon, hyphen, parenthesis or further word is rejected.
				strSQL = strSQL & " ORDER BY " & strOrderBy

				' create command.

				Using cmSELECT As New SqlCommand(strSQL, scConnection)
					' set command time out to 5 seconds.

					cmSELECT.CommandTimeout = 5

					' pass back select parameters, if any.

					cmSELECT.Parameters.AddRange(aspParams)

					' create data adapter.

					Using daPRODUCT As New SqlDataAdapter(cmSELECT)
						' create and fill data table.

						_dtPRODUCT = New clsDtPRODUCT
						' Fill opens the connection if it is closed and closes it again
						' afterwards, but leaves an already open connection open, so scConnection
						' stays the caller's to manage. A query that matches nothing gives an
						' empty table, not Nothing.
						daPRODUCT.Fill(_dtPRODUCT)
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' A thread abort is logged and rethrown as it is, not wrapped, so it keeps its own
				' type while the thread unwinds.
				_traceOBJ.Exception(ex)
				Throw
			Catch ex As Exception
				_traceOBJ.Exception(ex)
				' Everything else is wrapped with the table name, and the original is kept as
				' InnerException; this includes the method's own checks on names and sort text.
				' For example, a missing '@' reaches the caller as "clsDbPRODUCT.GetDataTable:
				' Error retrieving data from table "PRODUCT": Parameter name missing leading '@'.
				' Parameter: fldProductCode". All five table-returning methods use this same
				' prefix, so the message alone does not tell them apart.
				Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
			End Try

			' Reached only when Fill succeeded, because every failure path throws. The TraceObject
			' is disposed after the return value has been taken.
			Return _dtPRODUCT
		End Using
	End Function

	''' <summary>
	''' Works like GetDataTableSort but without sorting, and with string-valued parameters matched
	''' by pattern instead of equality. No ORDER BY is added, so rows arrive in whatever order the
	''' server returns them.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPRODUCT
		Using _traceOBJ As New TraceObject()
			Dim _dtPRODUCT As clsDtPRODUCT

			Try

				Dim lstWhere As New List(Of String)
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
				For Each _par As SqlParameter In aspParams
					If Not _par.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _par.ParameterName)
					Else
						' The operator is chosen by the runtime type of Value, not by SqlDbType: a
						' String gives LIKE, while a number, date, Boolean, DBNull or Nothing
						' gives =. For example, @fldProductDescription = "Beef%" finds every
						' description starting with Beef, and @fldProductTypeID = 3 finds type 3
						' exactly.
						If TypeOf (_par.Value) Is String Then
							' No wildcards are added here, so the caller puts % or _ into the
							' value itself. A string with no wildcard characters behaves much like
							' an equality test.
							lstWhere.Add("[" & _par.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & _par.ParameterName)
						Else
							lstWhere.Add("[" & _par.ParameterName.Trim(New Char() {"@"c}) & "] = " & _par.ParameterName)
						End If
					End If
				Next

				' add where clause if need be

				If lstWhere.Count > 0 Then
					' With @fldProductDescription = "Lamb%" and @fldProductActive = True, the text
					' becomes "... WHERE [fldProductDescription] LIKE @fldProductDescription AND
					' [fldProductActive] = @fldProductActive".
					strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				' create command.

				Using cmSELECT As New SqlCommand(strSQL, scConnection)
					' set command time out to 5 seconds.

					cmSELECT.CommandTimeout = 5

					' pass back select parameters, if any.

					cmSELECT.Parameters.AddRange(aspParams)

					' create data adapter.

					Using daPRODUCT As New SqlDataAdapter(cmSELECT)
						' create and fill data table.

						_dtPRODUCT = New clsDtPRODUCT
						' Each call fills a new clsDtPRODUCT, so the returned table is never
						' shared with an earlier call.
						daPRODUCT.Fill(_dtPRODUCT)
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				_traceOBJ.Exception(ex)
				Throw
			Catch ex As Exception
				_traceOBJ.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
			End Try

			Return _dtPRODUCT
		End Using
	End Function

	''' <summary>
	''' Combines the pattern filter of GetDataTableLike with the checked ORDER BY of
	''' GetDataTableSort. The WHERE text is built first because the sort has to follow it in the
	''' statement.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPRODUCT
		Using _traceOBJ As New TraceObject()
			Dim _dtPRODUCT As clsDtPRODUCT

			Try

				Dim lstWhere As New List(Of String)
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"
				' Parameters are examined in array order, so the first bad name stops the call
				' before the statement is complete.
				For Each _par As SqlParameter In aspParams
					If Not _par.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & _par.ParameterName)
					Else
						' The value's type alone decides the operator. A code stored in Value as
						' the string "100" is compared with LIKE, while the number 100 would use
						' =, so the type the caller puts in Value changes the query.
						If TypeOf (_par.Value) Is String Then
							lstWhere.Add("[" & _par.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & _par.ParameterName)
						Else
							lstWhere.Add("[" & _par.ParameterName.Trim(New Char() {"@"c}) & "] = " & _par.ParameterName)
						End If
					End If
				Next

				' add where clause if need be

				If lstWhere.Count > 0 Then
					strSQL = strSQL & " WHERE " & Join(lstWhere.ToArray, " AND ")
				End If

				' do order by.

				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
					' Rejected sort text never reaches the command. It is thrown here and
					' rewrapped by the general handler with the table-name prefix.
					Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
				End If
				' Appended after the WHERE. With "fldProductCode ASC" and one string parameter,
				' the statement ends "... WHERE [fldProductDescription] LIKE
				' @fldProductDescription ORDER BY fldProductCode ASC".
				strSQL = strSQL & " ORDER BY " & strOrderBy

				' create command.

				Using cmSELECT As New SqlCommand(strSQL, scConnection)
					' set command time out to 5 seconds.

					cmSELECT.CommandTimeout = 5

					' pass back select parameters, if any.

					cmSELECT.Parameters.AddRange(aspParams)

					' create data adapter.

					Using daPRODUCT As New SqlDataAdapter(cmSELECT)
						' create and fill data table.

						_dtPRODUCT = New clsDtPRODUCT
						daPRODUCT.Fill(_dtPRODUCT)
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				_traceOBJ.Exception(ex)
				Throw
			Catch ex As Exception
				_traceOBJ.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
			End Try

			Return _dtPRODUCT
		End Using
	End Function

	''' <summary>
	''' Fetches the rows whose fldProductCode equals strfldProductCode, using a fixed statement with
	''' one parameter. The result is a table rather than a single row, so a code that is not present
	''' gives an empty table and the caller has to check Rows.Count.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal strfldProductCode As String) As clsDtPRODUCT
		Using _traceOBJ As New TraceObject()
			Dim _dtPRODUCT As clsDtPRODUCT

			Try

				' The WHERE is written into the literal, so only the code itself is sent
				' separately. AddWithValue below infers the parameter's type from the .NET String,
				' so the code goes to the server as Unicode text.
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode"

				' create command.

				Using cmSELECT As New SqlCommand(strSQL, scConnection)
					' set command time out to 5 seconds.

					cmSELECT.CommandTimeout = 5

					' pass back select parameters, if any.

					cmSELECT.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

					' create data adapter.

					Using daPRODUCT As New SqlDataAdapter(cmSELECT)
						' create and fill data table.

						_dtPRODUCT = New clsDtPRODUCT
						' The connection is handled by Fill in the same way as in the other
						' methods: a closed connection is opened and closed again, and an open one
						' is left open.
						daPRODUCT.Fill(_dtPRODUCT)
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				_traceOBJ.Exception(ex)
				Throw
			Catch ex As Exception
				_traceOBJ.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
			End Try

			Return _dtPRODUCT
		End Using
	End Function

	''' <summary>
	''' The same lookup as GetDataTable, with a sort added. The filter is on a single code, so the
	''' sort only matters when several rows share that code. Passing a String as the third argument
	''' selects this overload. With no third argument the call binds to the ParamArray overload
	''' instead and returns the whole table.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal strfldProductCode As String) As clsDtPRODUCT
		Using _traceOBJ As New TraceObject()
			Dim _dtPRODUCT As clsDtPRODUCT

			Try

				' Here the sort text is checked before the SQL is built, whereas the other sorted
				' method checks it after the WHERE. The caller sees the same wrapped
				' ApplicationException either way.
				If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
					Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
				End If
				' The checked sort text is concatenated to the end of the literal. For example,
				' "fldProductDescription DESC" gives "... WHERE [fldProductCode] = @fldProductCode
				' ORDER BY fldProductDescription DESC".
				Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT] WHERE [fldProductCode] = @fldProductCode ORDER BY " & strOrderBy

				' create command.

				Using cmSELECT As New SqlCommand(strSQL, scConnection)
					' set command time out to 5 seconds.

					cmSELECT.CommandTimeout = 5

					' pass back select parameters, if any.

					cmSELECT.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

					' create data adapter.

					Using daPRODUCT As New SqlDataAdapter(cmSELECT)
						' create and fill data table.

						_dtPRODUCT = New clsDtPRODUCT
						daPRODUCT.Fill(_dtPRODUCT)
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				_traceOBJ.Exception(ex)
				Throw
			Catch ex As Exception
				_traceOBJ.Exception(ex)
				Throw New ApplicationException("clsDbPRODUCT.GetDataTable: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
			End Try

			Return _dtPRODUCT
		End Using
	End Function


#End Region

#Region "GetDataSet"


	''' <summary>
	''' Loads the entire PRODUCT table, unfiltered and unsorted, into a new typed data set. No
	''' parameters are involved, so the amount read depends only on the table's size, yet it runs
	''' under the same command timeout as the filtered reads.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPRODUCT
		Using _traceOBJ As New TraceObject()
			Dim _dsPRODUCT As clsDsPRODUCT

			Try

				Dim strSQL As String = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductLevelWeight], [fldProductMaxLevel2], [fldProductLastWarning], [fldProductTriger], [fldProductNonInventory], [fldProductLastPrint], [fldProductLevelDays2], [fldProductLevelDays], [fldProductMaxLevel], [fldProductMinLevel2], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductPackets], [fldProductPacked], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductNutritionFatTotal], [fldProductCustom3], [fldProductCustom2], [fldProductCustom1], [fldProductCustomText2], [fldProductCustomText1], [fldProductPackedWeight], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductRetailReadyPackage], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldProductFrozen], [fldProductExport], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [ProductIsSynch], [ProductLabel], [ProductMinPrice], [ProductPrice2], [fldProductCustom4], [fldProductCustom5], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder] FROM [PRODUCT]"

				' create command.

				Using cmSELECT As New SqlCommand(strSQL, scConnection)
					' set command time out to 5 seconds.

					cmSELECT.CommandTimeout = 5

					' create data adapter.

					Using daPRODUCT As New SqlDataAdapter(cmSELECT)
						' create data set.

						_dsPRODUCT = New clsDsPRODUCT
						' The second argument names the DataTable to fill. Rows go into the set's
						' table called "PRODUCT", which the adapter creates if the set has no
						' table of that name, so callers read the rows through that name.
						daPRODUCT.Fill(_dsPRODUCT, "PRODUCT")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				_traceOBJ.Exception(ex)
				Throw
			Catch ex As Exception
				_traceOBJ.Exception(ex)
				' The prefix here says GetDataSet, so failures from this method can be told apart
				' from the GetDataTable family in logs.
				Throw New ApplicationException("clsDbPRODUCT.GetDataSet: Error retrieving data from table ""PRODUCT"": " & ex.Message, ex)
			End Try

			' Returned only after a successful Fill; the data set holds the single PRODUCT table
			' filled above.
			Return _dsPRODUCT
		End Using
	End Function


#End Region

End Class
