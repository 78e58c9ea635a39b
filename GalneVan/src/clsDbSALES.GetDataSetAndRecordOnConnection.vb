Imports System.Data.SqlClient        ' Microsoft SQL Server Data Provider

Partial Public NotInheritable Class clsDbSALES

#Region " Class and table-wide methods, functions and properties "

#Region "        GetDataTableLikeSort"

	''' <summary>Retrieve a pre-filled <c>clsDtSALES</c> object (derived from <c>System.Data.DataTable</c>) of columns and records from database table <c>"SALES"</c></summary>
	''' <param name="strOrderBy">The SQL ORDER BY clause: one or more column names, each optionally followed by ASC or DESC, delimited by commas, defining the sort order of the records to be returned. It is inserted into the SQL as given.</param>
	''' <param name="scConnection">Valid connection to the holding database.</param>
	''' <param name="aspParams">One or more custom columns (SqlParameter), whose values you wish to use in the <c>WHERE</c> clause using an "=" relational operator (String parameters are interpreted as "LIKE" search parameters, as in "fldSaleID LIKE 'ABC%'"), 
	''' and all of which must evaluate to true to pick the records to be retrieved.</param>
	''' <returns>Upon successful completion, a data table containing all columns and possibly zero records from the table. If no parameters are given, all records are retrieved.
	''' Throws an Exception on error. On error, see Exception message for additional details.</returns>
	''' <exception cref="System.ApplicationException">On data retrieval error</exception>
	''' <remarks>DataRow Substitution is NOT supported.</remarks>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDtSALES

		' The trace object is disposed on every exit path, including the two rethrows below, so
		' each call is traced once whether it succeeds or fails.
		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				' This 19-column list is repeated in every method of the class, always in the same
				' order. Change all of them together, or the tables and data sets returned by
				' different calls will differ in shape.
				strSQL = "SELECT " & _
					"[fldSaleID], " & _
					"[fldSaleDateTime], " & _
					"[fldOperatorCode], " & _
					"[fldCustomerID], " & _
					"[fldSaleMoneyReceived], " & _
					"[fldDiscountResonID], " & _
					"[fldDiscountTypeID], " & _
					"[fldSaleDiscount], " & _
					"[fldSaleInvoiceNumber], " & _
					"[fldSaleMarkDown], " & _
					"[fldSaleComputerName], " & _
					"[fldSaledHold], " & _
					"[fldSaleHoldComment], " & _
					"[fldSalesShiftID], " & _
					"[fldSaleGrandTotalEx], " & _
					"[fldSalePostcode], " & _
					"[fldSaleComplete], " & _
					"[fldSaleInTender], " & _
					"[fldSaleTaxTotal] " & _
					"FROM [SALES]"

				' Set up parameters, if there are any specified.....
				Dim sa_sqlParameter As System.Data.SqlClient.SqlParameter
				' Each parameter becomes one WHERE condition. With no parameters the list stays
				' empty, no WHERE is added, and every row of SALES is returned.
				Dim strArguments As New List(Of String)
				For Each sa_sqlParameter In aspParams
					' Names without a leading '@' are rejected before any SQL is built. This
					' exception is raised inside the Try, so the general Catch below wraps it in a
					' second ApplicationException, with this one as InnerException. A Nothing
					' entry in aspParams also fails here and is wrapped the same way.
					If Not sa_sqlParameter.ParameterName.StartsWith("@") Then _
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & sa_sqlParameter.ParameterName)
					' Only values whose runtime type is String use LIKE, so '%' and '_' in them
					' act as wildcards. Numbers, dates, booleans, DBNull and Nothing all fall
					' through to "=". A string matches exactly only when it holds no wildcard
					' characters.
					If TypeOf sa_sqlParameter.Value Is String Then
						' The column name is the parameter name with '@' trimmed. Trim strips
						' every '@' from both ends, so "@fldSalePostcode" gives "[fldSalePostcode]
						' LIKE @fldSalePostcode". The trimmed name must be a real SALES column, or
						' the server rejects the query.
						strArguments.Add("[" & sa_sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sa_sqlParameter.ParameterName)
					Else
						strArguments.Add("[" & sa_sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & sa_sqlParameter.ParameterName)
					End If

				Next
				If strArguments.Count > 0 Then
					' Conditions are ANDed in the order the parameters were passed. For example,
					' an Integer customer value and a String postcode give " WHERE [fldCustomerID]
					' = @fldCustomerID AND [fldSalePostcode] LIKE @fldSalePostcode".
					strSQL &= " WHERE " & Join(strArguments.ToArray(), " AND ")
				End If

				' ORDER BY is always appended. An empty or Nothing strOrderBy leaves a bare "
				' ORDER BY ", which the server reports as a syntax error, and that error surfaces
				' as the wrapped ApplicationException.
				strSQL &= " ORDER BY " & strOrderBy

				' The connection is only borrowed and is never disposed here. Fill opens it if it
				' is closed and closes it again afterwards; an already open connection is left
				' open. The 5 second timeout is well below the SqlClient default of 30, and a
				' slower query raises a SqlException that is wrapped below.
				Using cmdo As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					' Arguments are added just in case the command object is re-used after calling this prodedure....
					cmdo.CommandTimeout = 5
					' SqlClient lets a parameter belong to only one command's collection, and
					' disposing the command does not release it. The same SqlParameter instances
					' therefore cannot be passed to a second call; build new ones each time. A
					' parameter whose Value is Nothing rather than DBNull.Value is treated as not
					' supplied, and the query fails.
					cmdo.Parameters.AddRange(aspParams)

					' Fill matches result columns to the typed table by name. A selected column
					' the typed table lacks is added as an extra untyped column rather than
					' raising an error.
					Using adapter As New System.Data.SqlClient.SqlDataAdapter(cmdo)
						' Fill the resulting data into a DataTable...
						GetDataTableLikeSort = New clsDtSALES()
						' The result is assigned before Fill runs. If Fill throws, the function
						' leaves through the Catch, so a partly filled table is never returned.
						adapter.Fill(GetDataTableLikeSort)
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				'We have to assume this is a crash and burn type of error
				objTrace.Exception(ex)
				' A thread abort is rethrown as it is, not wrapped. This Catch must stay ahead of
				' the general one, which would otherwise take it first.
				Throw

			Catch ex As Exception
				'This is defined as unexpected, and we assume we cannot recover......
				objTrace.Exception(ex)
				' Every other failure, including the '@' check, timeouts and SQL errors, is traced
				' once and rethrown as ApplicationException with the original as InnerException.
				' Callers therefore need to catch only ApplicationException, plus thread aborts.
				Throw New System.ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)

			Finally

			End Try

		End Using
	End Function

#End Region

#Region "		GetDataTable"

	''' <summary>Retrieve a pre-filled <c>clsDtSALES</c> object (derived from <c>System.Data.DataTable</c>) of columns and records from database table <c>"SALES"</c></summary>
	''' <param name="scConnection">Valid connection to the holding database.</param>
	''' <param name="lngfldSaleID">Specifies the value of Record sale Identifier to retrieve</param>
	''' <returns>Upon successful completion, a data table containing all columns and possibly zero records from the table.
	''' Throws an Exception on error. On error, see Exception message for additional details.</returns>
	''' <exception cref="System.ApplicationException">On data retrieval error</exception>
	''' <remarks>For DataRow substitution and Parameters to function, call UpdateDataTable.</remarks>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long) As clsDtSALES

		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				' The query text is fixed; only the sale number varies, and it is passed as a
				' parameter, never concatenated.
				strSQL = "SELECT " & _
					"[fldSaleID], " & _
					"[fldSaleDateTime], " & _
					"[fldOperatorCode], " & _
					"[fldCustomerID], " & _
					"[fldSaleMoneyReceived], " & _
					"[fldDiscountResonID], " & _
					"[fldDiscountTypeID], " & _
					"[fldSaleDiscount], " & _
					"[fldSaleInvoiceNumber], " & _
					"[fldSaleMarkDown], " & _
					"[fldSaleComputerName], " & _
					"[fldSaledHold], " & _
					"[fldSaleHoldComment], " & _
					"[fldSalesShiftID], " & _
					"[fldSaleGrandTotalEx], " & _
					"[fldSalePostcode], " & _
					"[fldSaleComplete], " & _
					"[fldSaleInTender], " & _
					"[fldSaleTaxTotal] " & _
					"FROM [SALES] WHERE [fldSaleID] = @fldSaleID"

				Using cmdo As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					' Arguments are added just in case the command object is re-used after calling this prodedure....
					cmdo.CommandTimeout = 5
					' AddWithValue infers BigInt from the Long argument. When no sale has this
					' number, an empty typed table comes back; it is neither Nothing nor an error.
					cmdo.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

					Using adapter As New System.Data.SqlClient.SqlDataAdapter(cmdo)
						' Fill the resulting data into a DataTable...
						GetDataTable = New clsDtSALES()
						adapter.Fill(GetDataTable)
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				'We have to assume this is a crash and burn type of error
				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				'This is defined as unexpected, and we assume we cannot recover......
				objTrace.Exception(ex)
				' Same handling as the other methods: thread aborts pass through, and everything
				' else is traced and wrapped.
				Throw New System.ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)

			Finally

			End Try

		End Using
	End Function

#End Region

#Region "		GetDataTableSort - SortByColumnName unique(int)"

	''' <summary>Retrieve a pre-filled <c>clsDtSALES</c> object (derived from <c>System.Data.DataTable</c>) of columns and records from database table <c>"SALES"</c></summary>
	''' <param name="strOrderBy">The SQL ORDER BY clause: one or more column names, each optionally followed by ASC or DESC, delimited by commas, defining the sort order of the records to be returned. It is inserted into the SQL as given.</param>
	''' <param name="scConnection">Valid connection to the holding database.</param>
	''' <param name="lngfldSaleID">Specifies the value of Record sale Identifier to retrieve</param>
	''' <returns>Upon successful completion, a data table containing all columns and possibly zero records from the table.
	''' Throws an Exception on error. On error, see Exception message for additional details.</returns>
	''' <exception cref="System.ApplicationException">On data retrieval error</exception>
	''' <remarks>DataRow Substitution and Parameters are NOT supported.</remarks>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long) As clsDtSALES

		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				' ORDER BY follows the single-ID WHERE clause. All returned rows share that
				' fldSaleID, so the sort only matters when several rows carry it. An empty
				' strOrderBy again produces a syntax error.
				strSQL = "SELECT " & _
					"[fldSaleID], " & _
					"[fldSaleDateTime], " & _
					"[fldOperatorCode], " & _
					"[fldCustomerID], " & _
					"[fldSaleMoneyReceived], " & _
					"[fldDiscountResonID], " & _
					"[fldDiscountTypeID], " & _
					"[fldSaleDiscount], " & _
					"[fldSaleInvoiceNumber], " & _
					"[fldSaleMarkDown], " & _
					"[fldSaleComputerName], " & _
					"[fldSaledHold], " & _
					"[fldSaleHoldComment], " & _
					"[fldSalesShiftID], " & _
					"[fldSaleGrandTotalEx], " & _
					"[fldSalePostcode], " & _
					"[fldSaleComplete], " & _
					"[fldSaleInTender], " & _
					"[fldSaleTaxTotal] " & _
					"FROM [SALES] WHERE [fldSaleID] = @fldSaleID" & _
					" ORDER BY " & strOrderBy


				Using cmdo As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					' Arguments are added just in case the command object is re-used after calling this prodedure....
					cmdo.CommandTimeout = 5
					' The parameter name must match "@fldSaleID" in the query text exactly, or the
					' server reports it as undeclared.
					cmdo.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

					Using adapter As New System.Data.SqlClient.SqlDataAdapter(cmdo)
						' Fill the resulting data into a DataTable...
						GetDataTableSort = New clsDtSALES()
						adapter.Fill(GetDataTableSort)
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				'We have to assume this is a crash and burn type of error
				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				'This is defined as unexpected, and we assume we cannot recover......
				objTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbSALES.GetDataTable: Error retrieving data from table ""SALES"": " & ex.Message, ex)

			Finally

			End Try

		End Using
	End Function

#End Region

#Region "		GetDataSet"

	''' <summary>
	''' <para>Retrieve a pre-filled <c>clsDsSALES</c> object (derived from <c>System.Data.DataSet</c>) of columns and records from database table <c>"SALES"</c></para>
	''' </summary>
	''' <param name="scConnection">Valid connection to the holding database.</param>
	''' <returns>Upon successful completion, a data set containing data table <c>"SALES"</c>  containing all columns and possibly zero records from the table.
	''' Throws an Exception on error. On error, see Exception message for additional details.</returns>
	''' <exception cref="System.ApplicationException">On data retrieval error</exception>
	''' <remarks>For DataRow substitution and Parameters to function, call UpdateDataSet.</remarks>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsSALES

		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				' There is no WHERE clause, so every SALES row is read into memory in one call and
				' must arrive within the 5 second timeout.
				strSQL = "SELECT " & _
					"[fldSaleID], " & _
					"[fldSaleDateTime], " & _
					"[fldOperatorCode], " & _
					"[fldCustomerID], " & _
					"[fldSaleMoneyReceived], " & _
					"[fldDiscountResonID], " & _
					"[fldDiscountTypeID], " & _
					"[fldSaleDiscount], " & _
					"[fldSaleInvoiceNumber], " & _
					"[fldSaleMarkDown], " & _
					"[fldSaleComputerName], " & _
					"[fldSaledHold], " & _
					"[fldSaleHoldComment], " & _
					"[fldSalesShiftID], " & _
					"[fldSaleGrandTotalEx], " & _
					"[fldSalePostcode], " & _
					"[fldSaleComplete], " & _
					"[fldSaleInTender], " & _
					"[fldSaleTaxTotal] " & _
					"FROM [SALES]"

				Using cmdo As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					' Arguments are added just in case the command object is re-used after calling this prodedure....
					cmdo.CommandTimeout = 5
					Using adapter As New System.Data.SqlClient.SqlDataAdapter(cmdo)
						' Fill the resulting data into a DataSet...
						GetDataSet = New clsDsSALES
						' Rows go into the data set table named "SALES". Code reading the returned
						' set must look the table up by that name, so the name here and in the
						' typed data set must stay identical.
						adapter.Fill(GetDataSet, "SALES")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				'We have to assume this is a crash and burn type of error
				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				'This is defined as unexpected, and we assume we cannot recover......
				objTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)

			Finally

			End Try

		End Using
	End Function

#End Region

#Region "		GetDataSetSort - SortByColumnName unique(int)"

	''' <summary>
	''' <para>Retrieve a pre-filled <c>clsDsSALES</c> object (derived from <c>System.Data.DataSet</c>) of columns and records from database table <c>"SALES"</c></para>
	''' </summary>
	''' <param name="strOrderBy">The SQL ORDER BY clause: one or more column names, each optionally followed by ASC or DESC, delimited by commas, defining the sort order of the records to be returned. It is inserted into the SQL as given.</param>
	''' <param name="scConnection">Valid connection to the holding database.</param>
	''' <returns>Upon successful completion, a data set containing data table <c>"SALES"</c> containing all columns and possibly zero records from the table.
	''' Throws an Exception on error. On error, see Exception message for additional details.</returns>
	''' <exception cref="System.ApplicationException">On data retrieval error</exception>
	''' <remarks>DataRow Substitution and Parameters are NOT supported.</remarks>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsSALES

		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				' Unfiltered like GetDataSet, but sorted by strOrderBy, which must be non-empty.
				strSQL = "SELECT " & _
					"[fldSaleID], " & _
					"[fldSaleDateTime], " & _
					"[fldOperatorCode], " & _
					"[fldCustomerID], " & _
					"[fldSaleMoneyReceived], " & _
					"[fldDiscountResonID], " & _
					"[fldDiscountTypeID], " & _
					"[fldSaleDiscount], " & _
					"[fldSaleInvoiceNumber], " & _
					"[fldSaleMarkDown], " & _
					"[fldSaleComputerName], " & _
					"[fldSaledHold], " & _
					"[fldSaleHoldComment], " & _
					"[fldSalesShiftID], " & _
					"[fldSaleGrandTotalEx], " & _
					"[fldSalePostcode], " & _
					"[fldSaleComplete], " & _
					"[fldSaleInTender], " & _
					"[fldSaleTaxTotal] " & _
					"FROM [SALES]" & _
					" ORDER BY " & strOrderBy


				Using cmdo As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					' Arguments are added just in case the command object is re-used after calling this prodedure....
					cmdo.CommandTimeout = 5
					Using adapter As New System.Data.SqlClient.SqlDataAdapter(cmdo)
						' Fill the resulting data into a DataSet...
						GetDataSetSort = New clsDsSALES
						adapter.Fill(GetDataSetSort, "SALES")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				'We have to assume this is a crash and burn type of error
				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				'This is defined as unexpected, and we assume we cannot recover......
				objTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)

			Finally

			End Try

		End Using
	End Function

#End Region

#Region "		GetDataSet - with AND ed parameters"

	''' <summary>Retrieve a pre-filled <c>clsDsSALES</c> object (derived from <c>System.Data.DataSet</c>) of columns and records from database table <c>"SALES"</c></summary>
	''' <param name="scConnection">Valid connection to the holding database.</param>
	''' <param name="aspParams">One or more custom columns (SqlParameter), whose values you wish to use in the <c>WHERE</c> clause using an "=" relational operator, 
	''' and all of which must evaluate to true to pick the records to be retrieved. Two Examples, you can specify as many custom columns as you wish;
	''' <code>New System.Data.SqlClient.SqlParameter("@ColumnName", ColumnValue), _
	''' New System.Data.SqlClient.SqlParameter("@AnotherColumnName" AnotherColumnValue)</code></param>
	''' <returns>Upon successful completion, a data set containing data table <c>"SALES"</c> containing all columns and zero or more records from the table.
	''' Throws an Exception on error. On error, see Exception message for additional details.</returns>
	''' <exception cref="System.ApplicationException">On data retrieval error</exception>
	''' <remarks>For DataRow substitution and Parameters to function, call UpdateDataTable.</remarks>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsSALES

		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				strSQL = "SELECT " & _
					"[fldSaleID], " & _
					"[fldSaleDateTime], " & _
					"[fldOperatorCode], " & _
					"[fldCustomerID], " & _
					"[fldSaleMoneyReceived], " & _
					"[fldDiscountResonID], " & _
					"[fldDiscountTypeID], " & _
					"[fldSaleDiscount], " & _
					"[fldSaleInvoiceNumber], " & _
					"[fldSaleMarkDown], " & _
					"[fldSaleComputerName], " & _
					"[fldSaledHold], " & _
					"[fldSaleHoldComment], " & _
					"[fldSalesShiftID], " & _
					"[fldSaleGrandTotalEx], " & _
					"[fldSalePostcode], " & _
					"[fldSaleComplete], " & _
					"[fldSaleInTender], " & _
					"[fldSaleTaxTotal] " & _
					"FROM [SALES]"

				' Set up parameters, if there are any specified.....
				Dim sa_sqlParameter As System.Data.SqlClient.SqlParameter
				' Unlike the LIKE variants, this method compares every value with "=", including
				' strings.
				Dim strArguments As New List(Of String)
				For Each sa_sqlParameter In aspParams
					If Not sa_sqlParameter.ParameterName.StartsWith("@") _
						Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & sa_sqlParameter.ParameterName)
					' A String value containing '%' is compared literally here. Use GetDataSetLike
					' when wildcards should apply.
					strArguments.Add("[" & sa_sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & sa_sqlParameter.ParameterName)

				Next
				' With no parameters this returns the whole table, the same as the parameterless
				' GetDataSet.
				If strArguments.Count > 0 Then strSQL &= " WHERE " & Join(strArguments.ToArray(), " AND ")

				Using cmdo As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					' Arguments are added just in case the command object is re-used after calling this prodedure....
					cmdo.CommandTimeout = 5

					' add parameters.....
					cmdo.Parameters.AddRange(aspParams)

					Using adapter As New System.Data.SqlClient.SqlDataAdapter(cmdo)
						' Fill the resulting data into a DataSet...
						GetDataSet = New clsDsSALES()
						adapter.Fill(GetDataSet, "SALES")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				'We have to assume this is a crash and burn type of error
				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				'This is defined as unexpected, and we assume we cannot recover......
				objTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)

			Finally

			End Try

		End Using
	End Function

	''' <summary>
	''' <para>Retrieve a pre-filled <c>clsDsSALES</c> object (derived from <c>System.Data.DataSet</c>) of columns and records from database table <c>"SALES"</c></para>
	''' </summary>
	''' <param name="strOrderBy">The SQL ORDER BY clause: one or more column names, each optionally followed by ASC or DESC, delimited by commas, defining the sort order of the records to be returned. It is inserted into the SQL as given.</param>
	''' <param name="scConnection">Valid connection to the holding database.</param>
	''' <param name="aspParams">One or more custom columns (SqlParameter), whose values you wish to use in the <c>WHERE</c> clause using an "=" relational operator, 
	''' and all of which must evaluate to true to pick the records to be retrieved. Two Examples, you can specify as many custom columns as you wish;
	''' <code>New System.Data.SqlClient.SqlParameter("@ColumnName", ColumnValue), _
	''' New System.Data.SqlClient.SqlParameter("@AnotherColumnName" AnotherColumnValue)</code></param>
	''' <returns>Upon successful completion, a data set containing data table <c>"SALES"</c>  containing all columns and zero or more records from the table.
	''' Throws an Exception on error. On error, see Exception message for additional details.</returns>
	''' <exception cref="System.ApplicationException">On data retrieval error</exception>
	''' <remarks>For DataRow substitution and Parameters to function, call UpdateDataSet.</remarks>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsSALES

		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				strSQL = "SELECT " & _
					"[fldSaleID], " & _
					"[fldSaleDateTime], " & _
					"[fldOperatorCode], " & _
					"[fldCustomerID], " & _
					"[fldSaleMoneyReceived], " & _
					"[fldDiscountResonID], " & _
					"[fldDiscountTypeID], " & _
					"[fldSaleDiscount], " & _
					"[fldSaleInvoiceNumber], " & _
					"[fldSaleMarkDown], " & _
					"[fldSaleComputerName], " & _
					"[fldSaledHold], " & _
					"[fldSaleHoldComment], " & _
					"[fldSalesShiftID], " & _
					"[fldSaleGrandTotalEx], " & _
					"[fldSalePostcode], " & _
					"[fldSaleComplete], " & _
					"[fldSaleInTender], " & _
					"[fldSaleTaxTotal] " & _
					"FROM [SALES]"

				' Set up parameters, if there are any specified.....
				Dim sa_sqlParameter As System.Data.SqlClient.SqlParameter
				' Same exact-match filter as GetDataSet with parameters, followed by the sort
				' below.
				Dim strArguments As New List(Of String)
				For Each sa_sqlParameter In aspParams
					If Not sa_sqlParameter.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & sa_sqlParameter.ParameterName)
					' Strings are compared with "=" here as well, so '%' and '_' have no special
					' meaning.
					strArguments.Add("[" & sa_sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & sa_sqlParameter.ParameterName)

				Next
				If strArguments.Count > 0 Then
					strSQL &= " WHERE " & Join(strArguments.ToArray(), " AND ")
				End If

				' This is appended after the optional WHERE, so the clause order is always SELECT,
				' WHERE, ORDER BY. An empty strOrderBy fails even when filters are present.
				strSQL &= " ORDER BY " & strOrderBy


				Using cmdo As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					' Arguments are added just in case the command object is re-used after calling this prodedure....
					cmdo.CommandTimeout = 5
					' add parameters.....
					cmdo.Parameters.AddRange(aspParams)

					Using adapter As New System.Data.SqlClient.SqlDataAdapter(cmdo)
						' Fill the resulting data into a DataSet...
						GetDataSetSort = New clsDsSALES
						adapter.Fill(GetDataSetSort, "SALES")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				'We have to assume this is a crash and burn type of error
				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				'This is defined as unexpected, and we assume we cannot recover......
				objTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)

			Finally

			End Try

		End Using
	End Function

	''' <summary>Retrieve a pre-filled <c>clsDsSALES</c> object (derived from <c>System.Data.DataSet</c>) of columns and records from database table <c>"SALES"</c></summary>
	''' <param name="scConnection">Valid connection to the holding database.</param>
	''' <param name="aspParams">One or more custom columns (SqlParameter), whose values you wish to use in the <c>WHERE</c> clause using an "=" relational operator (String parameters are interpreted as "LIKE" search parameters, as in "fldSaleID LIKE 'ABC%'"), 
	''' and all of which must evaluate to true to pick the records to be retrieved. Two Examples, you can specify as many custom columns as you wish;
	''' <code>New System.Data.SqlClient.SqlParameter("@ColumnName", ColumnValue), _
	''' New System.Data.SqlClient.SqlParameter("@AnotherColumnName" AnotherColumnValue)</code></param>
	''' <returns>Upon successful completion, a data set containing data table <c>"SALES"</c> containing all columns and possibly zero records from the table.
	''' Throws an Exception on error. On error, see Exception message for additional details.</returns>
	''' <exception cref="System.ApplicationException">On data retrieval error</exception>
	''' <remarks>For DataRow substitution and Parameters to function, call UpdateDataTable.</remarks>
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsSALES

		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				strSQL = "SELECT " & _
					"[fldSaleID], " & _
					"[fldSaleDateTime], " & _
					"[fldOperatorCode], " & _
					"[fldCustomerID], " & _
					"[fldSaleMoneyReceived], " & _
					"[fldDiscountResonID], " & _
					"[fldDiscountTypeID], " & _
					"[fldSaleDiscount], " & _
					"[fldSaleInvoiceNumber], " & _
					"[fldSaleMarkDown], " & _
					"[fldSaleComputerName], " & _
					"[fldSaledHold], " & _
					"[fldSaleHoldComment], " & _
					"[fldSalesShiftID], " & _
					"[fldSaleGrandTotalEx], " & _
					"[fldSalePostcode], " & _
					"[fldSaleComplete], " & _
					"[fldSaleInTender], " & _
					"[fldSaleTaxTotal] " & _
					"FROM [SALES]"

				' Set up parameters, if there are any specified.....
				Dim sa_sqlParameter As System.Data.SqlClient.SqlParameter
				Dim strArguments As New List(Of String)
				For Each sa_sqlParameter In aspParams
					If Not sa_sqlParameter.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & sa_sqlParameter.ParameterName)
					' The same String-to-LIKE rule as GetDataTableLikeSort applies. Only the
					' result type differs: here it is a data set holding table "SALES".
					If TypeOf sa_sqlParameter.Value Is String Then
						strArguments.Add("[" & sa_sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sa_sqlParameter.ParameterName)
					Else
						strArguments.Add("[" & sa_sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & sa_sqlParameter.ParameterName)
					End If

				Next
				' With no parameters every row is returned, so an empty call matches the whole
				' table rather than nothing.
				If strArguments.Count > 0 Then strSQL &= " WHERE " & Join(strArguments.ToArray(), " AND ")

				Using cmdo As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					' Arguments are added just in case the command object is re-used after calling this prodedure....
					cmdo.CommandTimeout = 5

					' add parameters.....
					cmdo.Parameters.AddRange(aspParams)

					Using adapter As New System.Data.SqlClient.SqlDataAdapter(cmdo)
						' Fill the resulting data into a DataSet...
						GetDataSetLike = New clsDsSALES()
						adapter.Fill(GetDataSetLike, "SALES")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				'We have to assume this is a crash and burn type of error
				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				'This is defined as unexpected, and we assume we cannot recover......
				objTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)

			Finally

			End Try

		End Using
	End Function

	''' <summary>Retrieve a pre-filled <c>clsDsSALES</c> object (derived from <c>System.Data.DataSet</c>) of columns and records from database table <c>"SALES"</c></summary>
	''' <param name="strOrderBy">The SQL ORDER BY clause: one or more column names, each optionally followed by ASC or DESC, delimited by commas, defining the sort order of the records to be returned. It is inserted into the SQL as given.</param>
	''' <param name="scConnection">Valid connection to the holding database.</param>
	''' <param name="aspParams">One or more custom columns (SqlParameter), whose values you wish to use in the <c>WHERE</c> clause using an "=" relational operator (String parameters are interpreted as "LIKE" search parameters, as in "fldSaleID LIKE 'ABC%'"), 
	''' and all of which must evaluate to true to pick the records to be retrieved. Two Examples, you can specify as many custom columns as you wish;
	''' <code>New System.Data.SqlClient.SqlParameter("@ColumnName", ColumnValue), _
	''' New System.Data.SqlClient.SqlParameter("@AnotherColumnName" AnotherColumnValue)</code></param>
	''' <returns>Upon successful completion, a data set containing data table <c>"SALES"</c>  containing all columns and zero or more records from the table.
	''' Throws an Exception on error. On error, see Exception message for additional details.</returns>
	''' <exception cref="System.ApplicationException">On data retrieval error</exception>
	''' <remarks>For DataRow substitution and Parameters to function, call UpdateDataSet.</remarks>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsSALES

		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				strSQL = "SELECT " & _
					"[fldSaleID], " & _
					"[fldSaleDateTime], " & _
					"[fldOperatorCode], " & _
					"[fldCustomerID], " & _
					"[fldSaleMoneyReceived], " & _
					"[fldDiscountResonID], " & _
					"[fldDiscountTypeID], " & _
					"[fldSaleDiscount], " & _
					"[fldSaleInvoiceNumber], " & _
					"[fldSaleMarkDown], " & _
					"[fldSaleComputerName], " & _
					"[fldSaledHold], " & _
					"[fldSaleHoldComment], " & _
					"[fldSalesShiftID], " & _
					"[fldSaleGrandTotalEx], " & _
					"[fldSalePostcode], " & _
					"[fldSaleComplete], " & _
					"[fldSaleInTender], " & _
					"[fldSaleTaxTotal] " & _
					"FROM [SALES]"

				' Set up parameters, if there are any specified.....
				Dim sa_sqlParameter As System.Data.SqlClient.SqlParameter
				Dim strArguments As New List(Of String)
				For Each sa_sqlParameter In aspParams
					If Not sa_sqlParameter.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & sa_sqlParameter.ParameterName)
					' String values become LIKE patterns and all others use "=", exactly as in
					' GetDataSetLike.
					If TypeOf sa_sqlParameter.Value Is String Then
						strArguments.Add("[" & sa_sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sa_sqlParameter.ParameterName)
					Else
						strArguments.Add("[" & sa_sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & sa_sqlParameter.ParameterName)
					End If

				Next
				If strArguments.Count > 0 Then
					strSQL &= " WHERE " & Join(strArguments.ToArray(), " AND ")
				End If

				' The sort is applied after the LIKE filter, so ordering affects only the matching
				' rows.
				strSQL &= " ORDER BY " & strOrderBy


				Using cmdo As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					' Arguments are added just in case the command object is re-used after calling this prodedure....
					cmdo.CommandTimeout = 5
					' add parameters.....
					cmdo.Parameters.AddRange(aspParams)

					Using adapter As New System.Data.SqlClient.SqlDataAdapter(cmdo)
						' Fill the resulting data into a DataSet...
						GetDataSetLikeSort = New clsDsSALES
						adapter.Fill(GetDataSetLikeSort, "SALES")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				'We have to assume this is a crash and burn type of error
				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				'This is defined as unexpected, and we assume we cannot recover......
				objTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)

			Finally

			End Try

		End Using
	End Function

#End Region

#Region "		GetDataSet - with primary keys"

	''' <summary>
	''' <para>Retrieve a pre-filled <c>clsDsSALES</c> object (derived from <c>System.Data.DataSet</c>)  of columns and records from database table <c>"SALES"</c></para>
	''' </summary>
	''' <param name="scConnection">Valid connection to the holding database.</param>
	''' <param name="lngfldSaleID">Specifies the value of Record sale Identifier to retrieve</param>
	''' <returns>Upon successful completion, a data set containing data table <c>"SALES"</c> containing all columns and possibly zero records from the table.
	''' Throws an Exception on error. On error, see Exception message for additional details.</returns>
	''' <exception cref="System.ApplicationException">On data retrieval error</exception>
	''' <remarks>For DataRow substitution and Parameters to function, call UpdateDataSet.</remarks>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long) As clsDsSALES

		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				strSQL = "SELECT " & _
					"[fldSaleID], " & _
					"[fldSaleDateTime], " & _
					"[fldOperatorCode], " & _
					"[fldCustomerID], " & _
					"[fldSaleMoneyReceived], " & _
					"[fldDiscountResonID], " & _
					"[fldDiscountTypeID], " & _
					"[fldSaleDiscount], " & _
					"[fldSaleInvoiceNumber], " & _
					"[fldSaleMarkDown], " & _
					"[fldSaleComputerName], " & _
					"[fldSaledHold], " & _
					"[fldSaleHoldComment], " & _
					"[fldSalesShiftID], " & _
					"[fldSaleGrandTotalEx], " & _
					"[fldSalePostcode], " & _
					"[fldSaleComplete], " & _
					"[fldSaleInTender], " & _
					"[fldSaleTaxTotal] " & _
					"FROM [SALES] WHERE [fldSaleID] = @fldSaleID"

				Using cmdo As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					' Arguments are added just in case the command object is re-used after calling this prodedure....
					cmdo.CommandTimeout = 5
					' This is the same single-row lookup as GetDataTable, but the rows are placed
					' in table "SALES" of a typed data set.
					cmdo.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

					Using adapter As New System.Data.SqlClient.SqlDataAdapter(cmdo)
						' Fill the resulting data into a DataSet...
						GetDataSet = New clsDsSALES
						adapter.Fill(GetDataSet, "SALES")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				'We have to assume this is a crash and burn type of error
				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				'This is defined as unexpected, and we assume we cannot recover......
				objTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)

			Finally

			End Try

		End Using
	End Function

	''' <summary>
	''' <para>Retrieve a pre-filled <c>clsDsSALES</c> object (derived from <c>System.Data.DataSet</c>) of columns and records from database table <c>"SALES"</c></para>
	''' </summary>
	''' <param name="strOrderBy">The SQL ORDER BY clause: one or more column names, each optionally followed by ASC or DESC, delimited by commas, defining the sort order of the records to be returned. It is inserted into the SQL as given.</param>
	''' <param name="scConnection">Valid connection to the holding database.</param>
	''' <param name="lngfldSaleID">Specifies the value of Record sale Identifier to retrieve</param>
	''' <returns>Upon successful completion, a data set containing data table <c>"SALES"</c>  containing all columns and possibly zero records from the table.
	''' Throws an Exception on error. On error, see Exception message for additional details.</returns>
	''' <exception cref="System.ApplicationException">On data retrieval error</exception>
	''' <remarks>For DataRow substitution and Parameters to function, call UpdateDataSet.</remarks>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long) As clsDsSALES

		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				' The ORDER BY from strOrderBy follows the fixed WHERE on fldSaleID, which is the
				' same as GetDataTableSort but returns a data set.
				strSQL = "SELECT " & _
					"[fldSaleID], " & _
					"[fldSaleDateTime], " & _
					"[fldOperatorCode], " & _
					"[fldCustomerID], " & _
					"[fldSaleMoneyReceived], " & _
					"[fldDiscountResonID], " & _
					"[fldDiscountTypeID], " & _
					"[fldSaleDiscount], " & _
					"[fldSaleInvoiceNumber], " & _
					"[fldSaleMarkDown], " & _
					"[fldSaleComputerName], " & _
					"[fldSaledHold], " & _
					"[fldSaleHoldComment], " & _
					"[fldSalesShiftID], " & _
					"[fldSaleGrandTotalEx], " & _
					"[fldSalePostcode], " & _
					"[fldSaleComplete], " & _
					"[fldSaleInTender], " & _
					"[fldSaleTaxTotal] " & _
					"FROM [SALES] WHERE [fldSaleID] = @fldSaleID" & _
					" ORDER BY " & strOrderBy


				Using cmdo As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					' Arguments are added just in case the command object is re-used after calling this prodedure....
					cmdo.CommandTimeout = 5
					' The Long argument is sent as BigInt. A sale number with no match gives a
					' data set whose SALES table is empty.
					cmdo.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

					Using adapter As New System.Data.SqlClient.SqlDataAdapter(cmdo)
						' Fill the resulting data into a DataSet...
						GetDataSetSort = New clsDsSALES
						adapter.Fill(GetDataSetSort, "SALES")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				'We have to assume this is a crash and burn type of error
				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				'This is defined as unexpected, and we assume we cannot recover......
				objTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbSALES.GetDataSet: Error retrieving data from table ""SALES"": " & ex.Message, ex)

			Finally

			End Try

		End Using
	End Function

#End Region

#Region "		GetRecord methods"

	''' <summary>
	''' <para>Retrieve a pre-filled <c>clsDsSALES</c> object (derived from <c>System.Data.DataSet</c>) of columns and records from database table <c>"SALES"</c></para>
	''' </summary>
	''' <param name="scConnection">Valid connection to the holding database.</param>
	''' <param name="lngfldSaleID">Specifies the value of Record sale Identifier to retrieve</param>
	''' <returns>Upon successful completion, a data set containing data table <c>"SALES"</c> containing all columns and possibly zero records from the table.
	''' Throws an Exception on error. On error, see Exception message for additional details.</returns>
	''' <exception cref="System.ApplicationException">On data retrieval error</exception>
	''' <remarks>For DataRow substitution and Parameters to function, call UpdateDataSet.</remarks>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long) As clsDsSALES

		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				strSQL = "SELECT " & _
					"[fldSaleID], " & _
					"[fldSaleDateTime], " & _
					"[fldOperatorCode], " & _
					"[fldCustomerID], " & _
					"[fldSaleMoneyReceived], " & _
					"[fldDiscountResonID], " & _
					"[fldDiscountTypeID], " & _
					"[fldSaleDiscount], " & _
					"[fldSaleInvoiceNumber], " & _
					"[fldSaleMarkDown], " & _
					"[fldSaleComputerName], " & _
					"[fldSaledHold], " & _
					"[fldSaleHoldComment], " & _
					"[fldSalesShiftID], " & _
					"[fldSaleGrandTotalEx], " & _
					"[fldSalePostcode], " & _
					"[fldSaleComplete], " & _
					"[fldSaleInTender], " & _
					"[fldSaleTaxTotal] " & _
					"FROM [SALES] WHERE [fldSaleID] = @fldSaleID"

				Using cmdo As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					' Arguments are added just in case the command object is re-used after calling this prodedure....
					cmdo.CommandTimeout = 5
					' The query and result are the same as GetDataSet with a sale number; only the
					' error text names GetRecord. The caller receives a data set, not a single
					' row.
					cmdo.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)

					Using adapter As New System.Data.SqlClient.SqlDataAdapter(cmdo)
						' Fill the resulting data into a DataSet...
						GetRecord = New clsDsSALES
						adapter.Fill(GetRecord, "SALES")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				'We have to assume this is a crash and burn type of error
				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				'This is defined as unexpected, and we assume we cannot recover......
				objTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbSALES.GetRecord: Error retrieving data from table ""SALES"": " & ex.Message, ex)

			Finally

			End Try

		End Using
	End Function

	''' <summary>Retrieve a pre-filled <c>clsDsSALES</c> object (derived from <c>System.Data.DataSet</c>) of columns and records from database table <c>"SALES"</c></summary>
	''' <param name="scConnection">Valid connection to the holding database.</param>
	''' <param name="aspParams">One or more custom columns (SqlParameter), whose values you wish to use in the <c>WHERE</c> clause using an "=" relational operator, 
	''' and all of which must evaluate to true to pick the records to be retrieved. Two Examples, you can specify as many custom columns as you wish;
	''' <code>New System.Data.SqlClient.SqlParameter("@ColumnName", ColumnValue), _
	''' New System.Data.SqlClient.SqlParameter("@AnotherColumnName" AnotherColumnValue)</code></param>
	''' <returns>Upon successful completion, a data set containing data table <c>"SALES"</c> containing all columns and possibly zero records from the table.
	''' Throws an Exception on error. On error, see Exception message for additional details.</returns>
	''' <exception cref="System.ApplicationException">On data retrieval error</exception>
	''' <remarks>For DataRow substitution and Parameters to function, call UpdateDataSet.</remarks>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsSALES

		Using objTrace As New modPerformance.TraceObject()
			Try
				Dim strSQL As String
				strSQL = "SELECT " & _
					"[fldSaleID], " & _
					"[fldSaleDateTime], " & _
					"[fldOperatorCode], " & _
					"[fldCustomerID], " & _
					"[fldSaleMoneyReceived], " & _
					"[fldDiscountResonID], " & _
					"[fldDiscountTypeID], " & _
					"[fldSaleDiscount], " & _
					"[fldSaleInvoiceNumber], " & _
					"[fldSaleMarkDown], " & _
					"[fldSaleComputerName], " & _
					"[fldSaledHold], " & _
					"[fldSaleHoldComment], " & _
					"[fldSalesShiftID], " & _
					"[fldSaleGrandTotalEx], " & _
					"[fldSalePostcode], " & _
					"[fldSaleComplete], " & _
					"[fldSaleInTender], " & _
					"[fldSaleTaxTotal] " & _
					"FROM [SALES]"

				' Set up parameters, if there are any specified.....
				Dim sa_sqlParameter As System.Data.SqlClient.SqlParameter
				Dim strArguments As New List(Of String)
				For Each sa_sqlParameter In aspParams
					If Not sa_sqlParameter.ParameterName.StartsWith("@") _
						Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & sa_sqlParameter.ParameterName)
					' Exact "=" matching for every value type, as in GetDataSet with parameters.
					' String wildcards are not interpreted.
					strArguments.Add("[" & sa_sqlParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & sa_sqlParameter.ParameterName)

				Next
				' With no parameters this returns every SALES row, despite the method being named
				' for a single record.
				If strArguments.Count > 0 Then strSQL &= " WHERE " & Join(strArguments.ToArray(), " AND ")

				Using cmdo As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					' Arguments are added just in case the command object is re-used after calling this prodedure....
					cmdo.CommandTimeout = 5

					' add parameters.....
					cmdo.Parameters.AddRange(aspParams)

					Using adapter As New System.Data.SqlClient.SqlDataAdapter(cmdo)
						' Fill the resulting data into a DataSet...
						GetRecord = New clsDsSALES()
						adapter.Fill(GetRecord, "SALES")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				'We have to assume this is a crash and burn type of error
				objTrace.Exception(ex)
				Throw

			Catch ex As Exception
				'This is defined as unexpected, and we assume we cannot recover......
				objTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbSALES.GetRecord: Error retrieving data from table ""SALES"": " & ex.Message, ex)

			Finally

			End Try

		End Using
	End Function

#End Region

#End Region

End Class
