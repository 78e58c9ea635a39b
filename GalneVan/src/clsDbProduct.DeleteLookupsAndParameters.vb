' Reads and deletes rows of the SQL Server [Product] table, filters typed Product tables already
' loaded in memory, and builds typed SqlParameter objects for single columns. The parameter
' builders feed the other methods: a parameter's name without its '@' becomes the column name. The
' Delete overloads turn each parameter into an "[col] = @col" term joined with AND, while the
' lookups turn each one into a DataTable.Select term with the value written inline. Delete
' overloads without a connection argument open and dispose their own connection from
' g_strConnectionString; the others run on the caller's connection and, when given, its
' transaction. Every method with a Try block traces through a modPerformance.TraceObject and
' rethrows failures as an ApplicationException prefixed with the method name, except
' ThreadAbortException, which passes through unwrapped.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbProduct
	Inherits Object

	''' <summary>
	''' Loads the [Product] rows whose fldProductCode equals the given code into the DataTable named
	''' "Product" in dsDataSet, adding them to that table or creating it if the set has none. The
	''' caller owns scConnection and stTransaction and must open, commit and dispose them. Because
	''' the command is bound to the transaction, the read sees that transaction's uncommitted
	''' changes.
	''' </summary>
	Friend Shared Sub Fill( _
			ByVal dsDataSet As DataSet,
			ByVal scConnection As SqlClient.SqlConnection,
			ByVal stTransaction As SqlClient.SqlTransaction,
			ByVal strfldProductCode As String)

		Using clsTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String
				' The column list is explicit, so a column added to [Product] only reaches the
				' filled table once it is listed here; the code travels as a parameter, never as
				' SQL text.
				strSql = "SELECT [fldProductCode], [fldProductEANBarcode], [fldProductGeneralStatement], [fldProductDescription], [fldProductFixWeight], [fldProductMinWeight], [fldProductMaxWeight], [fldProductMSAGrade], [fldProductHungStyle], [fldMSAGrillGradeID], [fldMSACornGradeID], [fldMSARoastGradeID], [fldMSAStirFryGradeID], [fldMSASlowCookGradeID], [fldMSAThinSliceGradeID], [fldProductActive], [fldProductEnterPieces], [fldProductPrice], [fldProductUseExpiry], [fldProductTareWeight], [fldProductTypeID], [fldProductTax], [fldProductWeightBase], [fldSpecieCode], [fldProductPackage], [fldProductGrade], [fldProductAccountingCode], [fldProductMinLevel], [fldProductValue], [fldProductLevel], [fldProductPieces], [fldProductMinLevel2], [fldProductMaxLevel], [fldProductLevelDays], [fldProductLevelDays2], [fldProductLastPrint], [fldProductTriger], [fldProductLastWarning], [fldProductMaxLevel2], [fldProductLevelWeight], [fldProductCounter], [fldProductShelfSize], [fldProductPicked], [fldProductLocationID], [fldProductCustCode], [fldProductNonInventory], [fldProductPackets], [fldProductPacked], [fldProductPackedWeight], [fldProductNutritionAllergens], [fldProductNutritionIngredients], [fldProductNutritionPotassium], [fldProductNutritionSodium], [fldProductNutritionSugars], [fldProductNutritionCarbTotal], [fldProductNutritionFat], [fldProductNutritionFatTotal], [fldProductNutritionProtein], [fldProductNutritionEnergy], [fldProductNutritionSize], [fldProductNutritionServes], [fldProductCategoryID], [fldProductCustom1], [fldProductCustom2], [fldProductCustom3], [fldProductCustomText1], [fldProductCustomText2], [fldProductRetailReadyPackage], [fldPriceRetailCost], [fldPriceRetailPrice1], [fldPriceRetailPrice2], [fldPriceRetailPrice3], [fldPriceRetailPrice4], [fldPriceRetailPrice5], [fldPriceRetailPrice6], [fldProductRetailReadyDescription], [fldProductPickedTarget], [fldProductPickedTargetWeight], [fldProductRetailReadyFixWeight], [fldProductPiecesDependent], [fldPriceRetailPrice7], [fldPriceRetailPrice8], [fldPriceRetailPrice9], [fldPriceRetailPrice10], [fldProductHideReplenishment], [fldProductWarningDays], [fldMSAShabuShabuGradeID], [fldMSAYakinikuGradeID], [fldProductFrozen], [fldProductExport], [fldProductCustom4], [fldProductCustom5], [ProductIsSynch], [ProductLabel], [ProductPrice2], [ProductPosForeColor], [ProductPosBackColor], [ProductPosSortOrder], [ProductMinPrice] FROM [Product]" & _
					" WHERE [fldProductCode] = @fldProductCode"

				' Binding stTransaction is required when the connection has a pending local
				' transaction, because SqlClient rejects a command on that connection that lacks
				' it.
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					' Sixty seconds, raised from the SqlCommand default of thirty.
					scCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the .NET value, so a String is sent as
					' NVarChar, unlike the VarChar that ParamfldProductCode sets.
					scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
						' SqlDataAdapter.Fill opens and closes the connection only if it was
						' closed; an open connection, which a transaction needs, is left open for
						' the caller.
						sdaDataAdapter.Fill(dsDataSet, "Product")
					End Using	' sdaDataAdapter		' Dispose
				End Using	' scCommand			' Dispose
			Catch exError As Threading.ThreadAbortException
				' Thread aborts are traced and then rethrown with a bare Throw, keeping the
				' original type and stack instead of wrapping them.
				clsTrace.Exception(exError)
				Throw
			Catch exError As Exception
				clsTrace.Exception(exError)
				' Every other failure is wrapped with the method name and the original message,
				' and the original exception stays available as InnerException, for example to
				' read SqlException details.
				Throw New ApplicationException("clsDbProduct.Fill: " & _
						"Error retrieving data from table ""Product"": " & _
						exError.Message, exError)
			End Try
		End Using	' clsTrace		' Dispose
	End Sub

	''' <summary>
	''' Deletes every [Product] row whose fldProductCode equals the code, on a connection this
	''' method opens itself, so the delete commits on its own and cannot join a caller's
	''' transaction. Zero matching rows is not an error, because the affected-row count from
	''' ExecuteNonQuery is discarded.
	''' </summary>
	Friend Shared Sub Delete(ByVal strfldProductCode As String)
		Using clsTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String
				strSql = "DELETE FROM [Product]" & _
					" WHERE [fldProductCode] = @fldProductCode"

				' Using disposes the connection even when ExecuteNonQuery throws, so the
				' connection is released before the exception is wrapped below.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

						scCommand.ExecuteNonQuery()
					End Using	' scCommand			' Dispose

					scConnection.Close()
				End Using	' scConnection		' Dispose
			Catch exError As Threading.ThreadAbortException
				clsTrace.Exception(exError)
				Throw
			Catch exError As Exception
				clsTrace.Exception(exError)
				Throw New ApplicationException("clsDbProduct.Delete: " & _
						"Error deleting data from table ""Product"": " & _
						exError.Message, exError)
			End Try
		End Using	' clsTrace		' Dispose
	End Sub

	Friend Shared Sub Delete(ParamArray aspParams() As SqlClient.SqlParameter)
		Using clsTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String
				Dim aryWhere As New List(Of String)
				Dim pParameter As SqlClient.SqlParameter

				strSql = "DELETE FROM [Product]"

				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					For Each pParameter In aspParams
						' This check runs before any SQL is sent. Its ApplicationException is
						' caught below and wrapped again, so its text appears after the
						' "clsDbProduct.Delete:" prefix.
						If Not pParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)

						' Trim("@"c) strips '@' from both ends and the rest goes inside brackets
						' unchanged, so a parameter name must spell the column exactly as the
						' table does.
						aryWhere.Add("[" & pParameter.ParameterName.Trim("@"c) & "] = " & pParameter.ParameterName)
					Next

					If aryWhere.Count > 0 Then
						' The terms are ANDed, so a row is deleted only when it matches every
						' parameter.
						strSql = strSql & " WHERE " & Join(aryWhere.ToArray(), " AND ")
					End If

					Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						' The caller's own SqlParameter objects are attached, carrying the
						' SqlDbType and value their builders set.
						scCommand.Parameters.AddRange(aspParams)

						scCommand.ExecuteNonQuery()
					End Using	' scCommand			' Dispose

					scConnection.Close()
				End Using	' scConnection		' Dispose
			Catch exError As Threading.ThreadAbortException
				clsTrace.Exception(exError)
				Throw
			Catch exError As Exception
				clsTrace.Exception(exError)
				Throw New ApplicationException("clsDbProduct.Delete: " & _
						"Error deleting data from table ""Product"": " & _
						exError.Message, exError)
			End Try
		End Using	' clsTrace		' Dispose
	End Sub

	''' <summary>
	''' Single-code delete on the caller's connection, which must already be open. Because no
	''' transaction is passed, this overload cannot run while that connection has a pending local
	''' transaction.
	''' </summary>
	Friend Shared Sub Delete( _
			ByVal scConnection As SqlClient.SqlConnection,
			ByVal strfldProductCode As String)

		Using clsTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String
				strSql = "DELETE FROM [Product]" & _
					" WHERE [fldProductCode] = @fldProductCode"

				' The connection is not closed here; the caller keeps ownership of it.
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

					scCommand.ExecuteNonQuery()
				End Using	' scCommand			' Dispose
			Catch exError As Threading.ThreadAbortException
				clsTrace.Exception(exError)
				Throw
			Catch exError As Exception
				clsTrace.Exception(exError)
				Throw New ApplicationException("clsDbProduct.Delete: " & _
						"Error deleting data from table ""Product"": " & _
						exError.Message, exError)
			End Try
		End Using	' clsTrace		' Dispose
	End Sub

	''' <summary>
	''' Parameter-built delete on the caller's open connection without a transaction. WHERE
	''' building, the '@' check and the no-parameter case behave exactly as in the overload that
	''' opens its own connection.
	''' </summary>
	Friend Shared Sub Delete( _
			ByVal scConnection As SqlClient.SqlConnection,
			ParamArray aspParams() As SqlClient.SqlParameter)

		Using clsTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String
				Dim aryWhere As New List(Of String)
				Dim pParameter As SqlClient.SqlParameter

				strSql = "DELETE FROM [Product]"

				' All parameters are checked and turned into terms before the command is created,
				' so a bad name stops the call before any SQL reaches the server.
				For Each pParameter In aspParams
					If Not pParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)

					aryWhere.Add("[" & pParameter.ParameterName.Trim("@"c) & "] = " & pParameter.ParameterName)
				Next

				If aryWhere.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aryWhere.ToArray(), " AND ")
				End If

				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					scCommand.ExecuteNonQuery()
				End Using	' scCommand			' Dispose
			Catch exError As Threading.ThreadAbortException
				clsTrace.Exception(exError)
				Throw
			Catch exError As Exception
				clsTrace.Exception(exError)
				Throw New ApplicationException("clsDbProduct.Delete: " & _
						"Error deleting data from table ""Product"": " & _
						exError.Message, exError)
			End Try
		End Using	' clsTrace		' Dispose
	End Sub

	''' <summary>
	''' Single-code delete inside the caller's transaction, so the delete is undone if the caller
	''' rolls back. The caller still commits the transaction and disposes both objects.
	''' </summary>
	Friend Shared Sub Delete( _
			ByVal scConnection As SqlClient.SqlConnection,
			ByVal stTransaction As SqlClient.SqlTransaction,
			ByVal strfldProductCode As String)

		Using clsTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String
				strSql = "DELETE FROM [Product]" & _
					" WHERE [fldProductCode] = @fldProductCode"

				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@fldProductCode", strfldProductCode)

					scCommand.ExecuteNonQuery()
				End Using	' scCommand			' Dispose
			Catch exError As Threading.ThreadAbortException
				clsTrace.Exception(exError)
				Throw
			Catch exError As Exception
				clsTrace.Exception(exError)
				Throw New ApplicationException("clsDbProduct.Delete: " & _
						"Error deleting data from table ""Product"": " & _
						exError.Message, exError)
			End Try
		End Using	' clsTrace		' Dispose
	End Sub

	''' <summary>
	''' Parameter-built delete inside the caller's transaction. With no parameters it deletes every
	''' row, but only as part of that transaction, so a rollback restores them.
	''' </summary>
	Friend Shared Sub Delete( _
			ByVal scConnection As SqlClient.SqlConnection,
			ByVal stTransaction As SqlClient.SqlTransaction,
			ParamArray aspParams() As SqlClient.SqlParameter)

		Using clsTrace As New modPerformance.TraceObject()
			Try
				Dim strSql As String
				Dim aryWhere As New List(Of String)
				Dim pParameter As SqlClient.SqlParameter

				strSql = "DELETE FROM [Product]"

				For Each pParameter In aspParams
					If Not pParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)

					aryWhere.Add("[" & pParameter.ParameterName.Trim("@"c) & "] = " & pParameter.ParameterName)
				Next

				If aryWhere.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aryWhere.ToArray(), " AND ")
				End If

				' Connection and transaction must belong together; SqlClient raises an error if
				' the transaction was started on a different connection.
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					scCommand.ExecuteNonQuery()
				End Using	' scCommand			' Dispose
			Catch exError As Threading.ThreadAbortException
				clsTrace.Exception(exError)
				Throw
			Catch exError As Exception
				clsTrace.Exception(exError)
				Throw New ApplicationException("clsDbProduct.Delete: " & _
						"Error deleting data from table ""Product"": " & _
						exError.Message, exError)
			End Try
		End Using	' clsTrace		' Dispose
	End Sub

	''' <summary>
	''' Searches an already-loaded typed Product table in memory, not the database, and returns the
	''' first row that Select yields, or Nothing when none match. Each parameter becomes a
	''' DataTable.Select term with its value written into the filter text; the SqlDbType is not
	''' used. With no parameters the filter is empty, so the first row of a non-empty table is
	''' returned.
	''' </summary>
	Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDbProduct.clsDtProduct, ParamArray aspParams() As SqlClient.SqlParameter) As clsDbProduct.clsDrProduct
		Using clsTrace As New modPerformance.TraceObject()
			Dim aryWhere As New List(Of String)
			Dim pParameter As SqlClient.SqlParameter

			Try
				For Each pParameter In aspParams
					' Unlike Delete, the column is taken with Substring(1), which drops only the
					' first character, and it is not bracketed, so column names must be plain
					' identifiers here.
					If Not pParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)

					' String is tested first because IsNumeric is also True for numeric text such
					' as "123", which must stay a quoted string comparison.
					If TypeOf pParameter.Value Is String Then
						' Single quotes are doubled for the filter syntax. Example: the value
						' O'Neil becomes fldProductDescription = 'O''Neil'.
						aryWhere.Add(pParameter.ParameterName.Substring(1) & " = '" & CType(pParameter.Value, String).Replace("'", "''") & "'")
					ElseIf TypeOf pParameter.Value Is Boolean Then
						' Converting the Boolean to String gives "True" or "False", which the
						' filter parser reads as Boolean literals.
						aryWhere.Add(pParameter.ParameterName.Substring(1) & " = " & CType(CType(pParameter.Value, Boolean), String))
					ElseIf TypeOf pParameter.Value Is Date Then
						' Dates go into the filter's #...# literal in invariant month-first form
						' with seven fractional digits, so the current culture cannot change how
						' the literal is read.
						aryWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, pParameter.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", pParameter.Value))
					ElseIf IsNumeric(pParameter.Value) Then
						' Invariant number format keeps '.' as the decimal separator. Example:
						' 12.5 is written as 12.5, not 12,5 as under a comma-decimal culture.
						aryWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, pParameter.ParameterName.Substring(1) & " = {0}", pParameter.Value))
					ElseIf TypeOf pParameter.Value Is Guid Then
						' Guids are compared through their quoted text form.
						aryWhere.Add(pParameter.ParameterName.Substring(1) & " = '" & CType(pParameter.Value, Guid).ToString & "'")
					Else
						' Any other type ends here, including the DBNull.Value that the nullable
						' builders set when no value is given. The catch below wraps this error
						' like any other.
						Throw New ApplicationException("Cannot select by data type '" & pParameter.Value.GetType.ToString & "' on field [" & pParameter.ParameterName.Substring(1) & "]")
					End If
				Next

				' The cast relies on dtTable's Select returning an array whose element type is
				' clsDrProduct.
				Dim adrFound() As clsDbProduct.clsDrProduct = DirectCast(dtTable.Select(String.Join(" AND ", aryWhere.ToArray())), clsDbProduct.clsDrProduct())
				If adrFound Is Nothing OrElse adrFound.Length = 0 Then
					Return Nothing
				Else
					' Only the first match is returned; further matches are ignored without error.
					Return adrFound(0)
				End If
			Catch exError As Threading.ThreadAbortException
				' Unlike the database methods, thread aborts here are rethrown without being
				' traced.
				Throw
			Catch exError As Exception
				clsTrace.Exception(exError)
				Throw New ApplicationException("clsDbProduct.LookupDataRowFromTable: " & _
						"Error filtering data in table ""Product"": " & _
						exError.Message, exError)
			End Try
		End Using	' clsTrace		' Dispose
	End Function

	''' <summary>
	''' Builds the same filter as LookupDataRowFromTable, but copies every matching row into a new
	''' clsDtProduct. ImportRow copies the values and row state, so changes to the result leave
	''' dtTable untouched. No match gives an empty table, not Nothing.
	''' </summary>
	Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDbProduct.clsDtProduct, ParamArray aspParams() As SqlClient.SqlParameter) As clsDbProduct.clsDtProduct
		Using clsTrace As New modPerformance.TraceObject()
			Dim aryWhere As New List(Of String)
			Dim pParameter As SqlClient.SqlParameter

			Try
				' Created before the filter is built, so this is the table returned even when
				' nothing matches.
				Dim dtReturn As New clsDbProduct.clsDtProduct

				For Each pParameter In aspParams
					If Not pParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pParameter.ParameterName)

					If TypeOf pParameter.Value Is String Then
						aryWhere.Add(pParameter.ParameterName.Substring(1) & " = '" & CType(pParameter.Value, String).Replace("'", "''") & "'")
					ElseIf TypeOf pParameter.Value Is Boolean Then
						aryWhere.Add(pParameter.ParameterName.Substring(1) & " = " & CType(CType(pParameter.Value, Boolean), String))
					ElseIf TypeOf pParameter.Value Is Date Then
						aryWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, pParameter.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", pParameter.Value))
					ElseIf IsNumeric(pParameter.Value) Then
						aryWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, pParameter.ParameterName.Substring(1) & " = {0}", pParameter.Value))
					ElseIf TypeOf pParameter.Value Is Guid Then
						aryWhere.Add(pParameter.ParameterName.Substring(1) & " = '" & CType(pParameter.Value, Guid).ToString & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & pParameter.Value.GetType.ToString & "' on field [" & pParameter.ParameterName.Substring(1) & "]")
					End If
				Next

				Dim adrFound() As clsDbProduct.clsDrProduct = DirectCast(dtTable.Select(String.Join(" AND ", aryWhere.ToArray())), clsDbProduct.clsDrProduct())
				If Not adrFound Is Nothing Then
					Dim drLoop As clsDbProduct.clsDrProduct

					For Each drLoop In adrFound
						' ImportRow copies each row rather than moving it, so the matched rows
						' stay in dtTable.
						dtReturn.ImportRow(drLoop)
					Next
				End If

				Return dtReturn
			Catch exError As Threading.ThreadAbortException
				Throw
			Catch exError As Exception
				clsTrace.Exception(exError)
				Throw New ApplicationException("clsDbProduct.LookupDataTableFromTable: " & _
						"Error filtering data in table ""Product"": " & _
						exError.Message, exError)
			End Try
		End Using	' clsTrace		' Dispose
	End Function

	''' <summary>
	''' Exact-match parameter for the product code, typed VarChar. Its name is also the column that
	''' Delete and the lookups derive from it.
	''' </summary>
	Friend Overloads Shared Function ParamfldProductCode( _
			ByVal strfldProductCode As String) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductCode"
		pParameter.SqlDbType = System.Data.SqlDbType.VarChar
		pParameter.Value = strfldProductCode

		Return pParameter
	End Function

	''' <summary>
	''' Uses the same parameter name as the exact builder, so Delete and the lookups derive the same
	''' column from it; only the value differs.
	''' </summary>
	Friend Overloads Shared Function LikeParamfldProductCode( _
			ByVal strfldProductCode As String) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductCode"
		pParameter.SqlDbType = System.Data.SqlDbType.VarChar
		' Escapes the LIKE wildcards with SQL Server bracket syntax and wraps the text in '%' to
		' make a contains pattern. '[' is replaced first so the brackets added for '%' and '_' are
		' not escaped a second time. Example: 10%_off becomes %10[%][_]off%.
		pParameter.Value = "%" & strfldProductCode.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

		Return pParameter
	End Function

	''' <summary>
	''' Long maps to BigInt. The value is always set, so this builder has no NULL form.
	''' </summary>
	Friend Overloads Shared Function ParamfldProductEANBarcode( _
			ByVal lngfldProductEANBarcode As Long) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductEANBarcode"
		pParameter.SqlDbType = System.Data.SqlDbType.BigInt
		pParameter.Value = lngfldProductEANBarcode

		Return pParameter
	End Function

	Friend Overloads Shared Function ParamfldProductGeneralStatement( _
			ByVal strfldProductGeneralStatement As String) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductGeneralStatement"
		pParameter.SqlDbType = System.Data.SqlDbType.VarChar
		pParameter.Value = strfldProductGeneralStatement

		Return pParameter
	End Function

	Friend Overloads Shared Function LikeParamfldProductGeneralStatement( _
			ByVal strfldProductGeneralStatement As String) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductGeneralStatement"
		pParameter.SqlDbType = System.Data.SqlDbType.VarChar
		pParameter.Value = "%" & strfldProductGeneralStatement.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

		Return pParameter
	End Function

	Friend Overloads Shared Function ParamfldProductDescription( _
			ByVal strfldProductDescription As String) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductDescription"
		pParameter.SqlDbType = System.Data.SqlDbType.VarChar
		pParameter.Value = strfldProductDescription

		Return pParameter
	End Function

	Friend Overloads Shared Function LikeParamfldProductDescription( _
			ByVal strfldProductDescription As String) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductDescription"
		pParameter.SqlDbType = System.Data.SqlDbType.VarChar
		pParameter.Value = "%" & strfldProductDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

		Return pParameter
	End Function

	''' <summary>
	''' Sends DBNull.Value when no value is given. Money holds at most four decimal places, so a
	''' weight with more digits is not stored exactly.
	''' </summary>
	Friend Overloads Shared Function ParamfldProductFixWeight( _
			ByVal decfldProductFixWeight As System.Nullable(Of Decimal)) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductFixWeight"
		pParameter.SqlDbType = System.Data.SqlDbType.Money

		' An empty Nullable boxes to Nothing, which SqlClient treats as a parameter that was not
		' supplied rather than as NULL, so DBNull.Value is set explicitly.
		If decfldProductFixWeight.HasValue = False Then
			pParameter.Value = System.DBNull.Value
		Else
			pParameter.Value = decfldProductFixWeight
		End If

		Return pParameter
	End Function

	Friend Overloads Shared Function ParamfldProductMinWeight( _
			ByVal decfldProductMinWeight As System.Nullable(Of Decimal)) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductMinWeight"
		pParameter.SqlDbType = System.Data.SqlDbType.Money

		If decfldProductMinWeight.HasValue = False Then
			pParameter.Value = System.DBNull.Value
		Else
			pParameter.Value = decfldProductMinWeight
		End If

		Return pParameter
	End Function

	Friend Overloads Shared Function ParamfldProductMaxWeight( _
			ByVal decfldProductMaxWeight As System.Nullable(Of Decimal)) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductMaxWeight"
		pParameter.SqlDbType = System.Data.SqlDbType.Money

		If decfldProductMaxWeight.HasValue = False Then
			pParameter.Value = System.DBNull.Value
		Else
			pParameter.Value = decfldProductMaxWeight
		End If

		Return pParameter
	End Function

	''' <summary>
	''' Short maps to SmallInt, whose range of -32768 to 32767 matches Short, so any value fits.
	''' </summary>
	Friend Overloads Shared Function ParamfldProductMSAGrade( _
			ByVal shtfldProductMSAGrade As System.Nullable(Of Short)) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductMSAGrade"
		pParameter.SqlDbType = System.Data.SqlDbType.SmallInt

		If shtfldProductMSAGrade.HasValue = False Then
			pParameter.Value = System.DBNull.Value
		Else
			pParameter.Value = shtfldProductMSAGrade
		End If

		Return pParameter
	End Function

	Friend Overloads Shared Function ParamfldProductHungStyle( _
			ByVal strfldProductHungStyle As String) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductHungStyle"
		pParameter.SqlDbType = System.Data.SqlDbType.VarChar
		If strfldProductHungStyle Is Nothing Then
			' Why would they pass a DBNull into this sub?  It's easier for me just
			' to add the capability so I don't have to worry about it.  If they pass
			' nothing, convert it to DBNull.Value.
			pParameter.Value = System.DBNull.Value
		Else
			pParameter.Value = strfldProductHungStyle
		End If

		Return pParameter
	End Function

	Friend Overloads Shared Function LikeParamfldProductHungStyle( _
			ByVal strfldProductHungStyle As String) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductHungStyle"
		pParameter.SqlDbType = System.Data.SqlDbType.VarChar
		' Unlike ParamfldProductHungStyle, this builder has no Nothing check, so a Nothing
		' argument throws NullReferenceException at the first Replace.
		pParameter.Value = "%" & strfldProductHungStyle.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"

		Return pParameter
	End Function

	''' <summary>
	''' Each MSA grade ID builder takes a plain Long, so unlike fldProductMSAGrade these builders
	''' cannot send NULL.
	''' </summary>
	Friend Overloads Shared Function ParamfldMSAGrillGradeID( _
			ByVal lngfldMSAGrillGradeID As Long) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldMSAGrillGradeID"
		pParameter.SqlDbType = System.Data.SqlDbType.BigInt
		pParameter.Value = lngfldMSAGrillGradeID

		Return pParameter
	End Function

	Friend Overloads Shared Function ParamfldMSACornGradeID( _
			ByVal lngfldMSACornGradeID As Long) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldMSACornGradeID"
		pParameter.SqlDbType = System.Data.SqlDbType.BigInt
		pParameter.Value = lngfldMSACornGradeID

		Return pParameter
	End Function

	Friend Overloads Shared Function ParamfldMSARoastGradeID( _
			ByVal lngfldMSARoastGradeID As Long) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldMSARoastGradeID"
		pParameter.SqlDbType = System.Data.SqlDbType.BigInt
		pParameter.Value = lngfldMSARoastGradeID

		Return pParameter
	End Function

	Friend Overloads Shared Function ParamfldMSAStirFryGradeID( _
			ByVal lngfldMSAStirFryGradeID As Long) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldMSAStirFryGradeID"
		pParameter.SqlDbType = System.Data.SqlDbType.BigInt
		pParameter.Value = lngfldMSAStirFryGradeID

		Return pParameter
	End Function

	Friend Overloads Shared Function ParamfldMSASlowCookGradeID( _
			ByVal lngfldMSASlowCookGradeID As Long) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldMSASlowCookGradeID"
		pParameter.SqlDbType = System.Data.SqlDbType.BigInt
		pParameter.Value = lngfldMSASlowCookGradeID

		Return pParameter
	End Function

	Friend Overloads Shared Function ParamfldMSAThinSliceGradeID( _
			ByVal lngfldMSAThinSliceGradeID As Long) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldMSAThinSliceGradeID"
		pParameter.SqlDbType = System.Data.SqlDbType.BigInt
		pParameter.Value = lngfldMSAThinSliceGradeID

		Return pParameter
	End Function

	''' <summary>
	''' Bit stores True as 1 and False as 0, while the lookups write the same value as the text True
	''' or False in the filter.
	''' </summary>
	Friend Overloads Shared Function ParamfldProductActive( _
			ByVal blnfldProductActive As Boolean) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductActive"
		pParameter.SqlDbType = System.Data.SqlDbType.Bit
		pParameter.Value = blnfldProductActive

		Return pParameter
	End Function

	Friend Overloads Shared Function ParamfldProductEnterPieces( _
			ByVal blnfldProductEnterPieces As Boolean) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductEnterPieces"
		pParameter.SqlDbType = System.Data.SqlDbType.Bit
		pParameter.Value = blnfldProductEnterPieces

		Return pParameter
	End Function

	''' <summary>
	''' Same NULL handling and four-decimal Money type as the weight builders.
	''' </summary>
	Friend Overloads Shared Function ParamfldProductPrice( _
			ByVal decfldProductPrice As System.Nullable(Of Decimal)) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductPrice"
		pParameter.SqlDbType = System.Data.SqlDbType.Money

		If decfldProductPrice.HasValue = False Then
			pParameter.Value = System.DBNull.Value
		Else
			pParameter.Value = decfldProductPrice
		End If

		Return pParameter
	End Function

	Friend Overloads Shared Function ParamfldProductUseExpiry( _
			ByVal blnfldProductUseExpiry As Boolean) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductUseExpiry"
		pParameter.SqlDbType = System.Data.SqlDbType.Bit
		pParameter.Value = blnfldProductUseExpiry

		Return pParameter
	End Function

	Friend Overloads Shared Function ParamfldProductTareWeight( _
			ByVal decfldProductTareWeight As System.Nullable(Of Decimal)) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductTareWeight"
		pParameter.SqlDbType = System.Data.SqlDbType.Money

		If decfldProductTareWeight.HasValue = False Then
			pParameter.Value = System.DBNull.Value
		Else
			pParameter.Value = decfldProductTareWeight
		End If

		Return pParameter
	End Function

	''' <summary>
	''' When no value is given the parameter holds DBNull.Value, which the lookups reject as an
	''' unsupported type, so an in-memory lookup cannot search for a missing type ID.
	''' </summary>
	Friend Overloads Shared Function ParamfldProductTypeID( _
			ByVal intfldProductTypeID As System.Nullable(Of Integer)) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductTypeID"
		pParameter.SqlDbType = System.Data.SqlDbType.Int

		If intfldProductTypeID.HasValue = False Then
			pParameter.Value = System.DBNull.Value
		Else
			pParameter.Value = intfldProductTypeID
		End If

		Return pParameter
	End Function

	''' <summary>
	''' The nullable Boolean gives Bit a third state, NULL, unlike ParamfldProductActive. In a
	''' Delete term a NULL value never equals a stored NULL under the default ANSI_NULLS setting, so
	''' such a term matches no rows.
	''' </summary>
	Friend Overloads Shared Function ParamfldProductTax( _
			ByVal blnfldProductTax As System.Nullable(Of Boolean)) _
			As SqlClient.SqlParameter
		Dim pParameter As New SqlClient.SqlParameter

		pParameter.ParameterName = "@fldProductTax"
		pParameter.SqlDbType = System.Data.SqlDbType.Bit

		If blnfldProductTax.HasValue = False Then
			pParameter.Value = System.DBNull.Value
		Else
			pParameter.Value = blnfldProductTax
		End If

		Return pParameter
	End Function

End Class
