' Reads rows of the [Customer] table into typed containers, selecting the same nineteen columns in
' every query. Each method builds a SELECT and may narrow it by a customer ID or by
' caller-supplied SqlParameters and may add a sort. It then runs the query through a
' SqlDataAdapter into a new clsDsCustomer (table "Customer") or a clsDtCustomer. Most methods run
' on a connection and transaction the caller passes in and never commit or roll back. Fill and
' FillSort instead open their own connection from g_strConnectionString and load into a DataSet
' the caller owns. Every method passes any exception to a modPerformance.TraceObject, rethrows
' thread aborts unchanged, and wraps all other errors in an ApplicationException that keeps the
' original as InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCustomer

	''' <summary>
	''' Returns the rows for one customer ID as a typed table, in the order given. strOrderBy is
	''' appended as text straight after "ORDER BY ", so it must be a valid sort list such
	''' as "[fldCustomerName] ASC".
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, lngfldCustomerID As Long) As clsDtCustomer

		' The trace object spans the whole query and is disposed only after the catch blocks have
		' run, so it is still live when each exception is handed to it.
		Using clsTrace As New modPerformance.TraceObject
			Try
				' The constant ends in "ORDER BY " so that the sort text appended below completes
				' it, and the ID filter already sits before the sort, as SQL requires.
				Const strSql As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID ORDER BY "

				' When no sort list is given, "(SELECT NULL)" fills the ORDER BY slot, because SQL
				' Server rejects a bare constant there but accepts a subquery, and sorting on a
				' null leaves the row order unspecified. For example, Nothing gives "... ORDER BY
				' (SELECT NULL)", while "[fldCustomerName] DESC" gives "... ORDER BY
				' [fldCustomerName] DESC".
				Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection, stTransaction)
					' The timeout is in seconds; a query that runs longer fails with a
					' SqlException, which the general catch below wraps.
					scCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Long, so the ID travels as a
					' bigint parameter bound to @fldCustomerID rather than as text spliced into
					' the query.
					scCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

					Using sdaDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
						Dim dtDataTable As clsDtCustomer = New clsDtCustomer
						' Rows load straight into the typed table, and no match yields an empty
						' table rather than Nothing. When a transaction is passed, it must belong
						' to scConnection, or SqlCommand refuses to run.
						sdaDataAdapter.Fill(dtDataTable)

						Return dtDataTable
					End Using

				End Using

			Catch ex1 As Threading.ThreadAbortException
				' A thread abort is traced and rethrown as it is, so callers see the abort itself
				' rather than the ApplicationException wrapper used for every other failure.
				clsTrace.Exception(ex1)
				Throw

			Catch ex As Exception
				clsTrace.Exception(ex)
				' Other failures are traced and then wrapped. The message carries the table name
				' and the original text, and the original exception stays reachable as
				' InnerException.
				Throw New ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table " & Chr(34) & "Customer" & Chr(34) & ": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Returns every row of [Customer], read inside the caller's transaction, in no set order, as a
	''' fresh clsDsCustomer whose "Customer" table holds the rows.
	''' </summary>
	Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As clsDsCustomer

		Using clsTrace As New modPerformance.TraceObject
			Try
				Const strSql As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

				Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
						Dim dsDataSet As clsDsCustomer = New clsDsCustomer
						' The name "Customer" steers the rows into the dataset's table of that
						' name. Because the dataset was just created, that table starts empty and
						' nothing is merged.
						sdaDataAdapter.Fill(dsDataSet, "Customer")

						Return dsDataSet
					End Using

				End Using

			Catch ex1 As Threading.ThreadAbortException
				clsTrace.Exception(ex1)
				Throw

			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table " & Chr(34) & "Customer" & Chr(34) & ": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Works as the unfiltered GetDataSet but sorted by strOrderBy, which is appended raw after
	''' ORDER BY; an empty or Nothing value falls back to the unordered (SELECT NULL) form.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As clsDsCustomer

		Using clsTrace As New modPerformance.TraceObject
			Try
				Const strSql As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] ORDER BY "

				Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
						Dim dsDataSet As clsDsCustomer = New clsDsCustomer
						sdaDataAdapter.Fill(dsDataSet, "Customer")

						Return dsDataSet
					End Using

				End Using

			Catch ex1 As Threading.ThreadAbortException
				clsTrace.Exception(ex1)
				Throw

			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table " & Chr(34) & "Customer" & Chr(34) & ": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Filters [Customer] by equality on each supplied parameter, joining the conditions with AND.
	''' Each parameter's name, less its '@', is taken as the column to compare, so every name must
	''' match a real column.
	''' </summary>
	Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsCustomer

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim spParam As SqlClient.SqlParameter
				Dim asWhere As New List(Of String)
				Dim strSql As String

				strSql = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

				For Each spParam In aspParams
					' The check runs before any SQL is sent, so a badly named parameter stops the
					' call without a query. Because the throw sits inside the Try, it reaches the
					' caller wrapped by the general catch and traced.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Trim strips '@' from both ends, so "@fldCustomerCity" becomes
					' "[fldCustomerCity] = @fldCustomerCity": the column comes from the
					' parameter's name and the compared value from the parameter itself.
					asWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				' With no parameters the list is empty and no WHERE is added, so the whole table
				' comes back. Two parameters, @fldCustomerState and @fldCustomerActive, give "
				' WHERE [fldCustomerState] = @fldCustomerState AND [fldCustomerActive] =
				' @fldCustomerActive".
				If asWhere.Count > 0 Then strSql &= " WHERE " & Join(asWhere.ToArray, " AND ")

				Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The parameter objects named in the WHERE text are attached here, so every
					' placeholder built above has a value when the adapter runs the command.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
						Dim dsDataSet As clsDsCustomer = New clsDsCustomer
						sdaDataAdapter.Fill(dsDataSet, "Customer")

						Return dsDataSet
					End Using

				End Using

			Catch ex1 As Threading.ThreadAbortException
				clsTrace.Exception(ex1)
				Throw

			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table " & Chr(34) & "Customer" & Chr(34) & ": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Combines the parameter-driven WHERE of GetDataSet with a caller-supplied sort, reading
	''' inside the caller's transaction.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsCustomer

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim spParam As SqlClient.SqlParameter
				Dim asWhere As New List(Of String)
				Dim strSql As String

				strSql = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				If asWhere.Count > 0 Then strSql &= " WHERE " & Join(asWhere.ToArray, " AND ")
				' The ORDER BY has to follow the WHERE, so it is appended only after the filter is
				' complete; an empty or Nothing sort again becomes (SELECT NULL).
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
						Dim dsDataSet As clsDsCustomer = New clsDsCustomer
						sdaDataAdapter.Fill(dsDataSet, "Customer")

						Return dsDataSet
					End Using

				End Using

			Catch ex1 As Threading.ThreadAbortException
				clsTrace.Exception(ex1)
				Throw

			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table " & Chr(34) & "Customer" & Chr(34) & ": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Works like the parameter-driven GetDataSet, except that parameters holding strings are
	''' matched with LIKE, so the caller puts any wildcards into the value itself.
	''' </summary>
	Friend Shared Function GetDataSetLike(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsCustomer

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim spParam As SqlClient.SqlParameter
				Dim asWhere As New List(Of String)
				Dim strSql As String

				strSql = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The choice follows the runtime type of Value. A String such as "Smi%" gives
					' "[fldCustomerName] LIKE @fldCustomerName" and matches names starting "Smi",
					' while a Boolean or number keeps "=". The '%' and '_' characters inside a
					' String value act as wildcards.
					If TypeOf spParam.Value Is String _
								Then asWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName) _
								Else asWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				If asWhere.Count > 0 Then strSql &= " WHERE " & Join(asWhere.ToArray, " AND ")

				Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
						Dim dsDataSet As clsDsCustomer = New clsDsCustomer
						sdaDataAdapter.Fill(dsDataSet, "Customer")

						Return dsDataSet
					End Using

				End Using

			Catch ex1 As Threading.ThreadAbortException
				clsTrace.Exception(ex1)
				Throw

			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table " & Chr(34) & "Customer" & Chr(34) & ": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Combines the LIKE-for-strings filter of GetDataSetLike with the sort handling of
	''' GetDataSetSort.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsCustomer

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim spParam As SqlClient.SqlParameter
				Dim asWhere As New List(Of String)
				Dim strSql As String

				strSql = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String _
								Then asWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName) _
								Else asWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				If asWhere.Count > 0 Then strSql &= " WHERE " & Join(asWhere.ToArray, " AND ")
				' The sort text goes after the finished WHERE clause, with the same (SELECT NULL)
				' fallback when strOrderBy is empty or Nothing.
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
						Dim dsDataSet As clsDsCustomer = New clsDsCustomer
						sdaDataAdapter.Fill(dsDataSet, "Customer")

						Return dsDataSet
					End Using

				End Using

			Catch ex1 As Threading.ThreadAbortException
				clsTrace.Exception(ex1)
				Throw

			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table " & Chr(34) & "Customer" & Chr(34) & ": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Returns the rows whose fldCustomerID equals the given ID as a clsDsCustomer. With no match,
	''' the dataset's Customer table is empty rather than the result being Nothing.
	''' </summary>
	Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, lngfldCustomerID As Long) As clsDsCustomer

		Using clsTrace As New modPerformance.TraceObject
			Try
				Const strSql As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID"

				Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' The name passed here must match the @fldCustomerID placeholder in the
					' constant, or the query fails for a missing parameter.
					scCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

					Using sdaDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
						Dim dsDataSet As clsDsCustomer = New clsDsCustomer
						sdaDataAdapter.Fill(dsDataSet, "Customer")

						Return dsDataSet
					End Using

				End Using

			Catch ex1 As Threading.ThreadAbortException
				clsTrace.Exception(ex1)
				Throw

			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbCustomer.GetDataSet: Error retrieving data from table " & Chr(34) & "Customer" & Chr(34) & ": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Runs the same ID query as the ID overload of GetDataSet and returns its result the same way;
	''' only the wording of the wrapped error message differs.
	''' </summary>
	Friend Shared Function GetRecord(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, lngfldCustomerID As Long) As clsDsCustomer

		Using clsTrace As New modPerformance.TraceObject
			Try
				Const strSql As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID"

				Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

					Using sdaDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
						Dim dsDataSet As clsDsCustomer = New clsDsCustomer
						sdaDataAdapter.Fill(dsDataSet, "Customer")

						Return dsDataSet
					End Using

				End Using

			Catch ex1 As Threading.ThreadAbortException
				clsTrace.Exception(ex1)
				Throw

			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbCustomer.GetRecord: Error retrieving data from table " & Chr(34) & "Customer" & Chr(34) & ": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Uses the same name-to-column equality filter as the parameter-driven GetDataSet. Nothing
	''' limits the result to one row, so a caller wanting a single record must pass parameters that
	''' pick out one.
	''' </summary>
	Friend Shared Function GetRecord(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsCustomer

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim spParam As SqlClient.SqlParameter
				Dim asWhere As New List(Of String)
				Dim strSql As String

				strSql = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' For example, a single parameter "@fldCustomerCode" produces " WHERE
					' [fldCustomerCode] = @fldCustomerCode".
					asWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				If asWhere.Count > 0 Then strSql &= " WHERE " & Join(asWhere.ToArray, " AND ")

				Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
						Dim dsDataSet As clsDsCustomer = New clsDsCustomer
						sdaDataAdapter.Fill(dsDataSet, "Customer")

						Return dsDataSet
					End Using

				End Using

			Catch ex1 As Threading.ThreadAbortException
				clsTrace.Exception(ex1)
				Throw

			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbCustomer.GetRecord: Error retrieving data from table " & Chr(34) & "Customer" & Chr(34) & ": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Uses the same LIKE-for-strings, equality-otherwise filter as GetDataSetLike and returns
	''' every matching row, not only the first.
	''' </summary>
	Friend Shared Function GetRecordLike(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter()) As clsDsCustomer

		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim spParam As SqlClient.SqlParameter
				Dim asWhere As New List(Of String)
				Dim strSql As String

				strSql = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String _
								Then asWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName) _
								Else asWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				If asWhere.Count > 0 Then strSql &= " WHERE " & Join(asWhere.ToArray, " AND ")

				Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
						Dim dsDataSet As clsDsCustomer = New clsDsCustomer
						sdaDataAdapter.Fill(dsDataSet, "Customer")

						Return dsDataSet
					End Using

				End Using

			Catch ex1 As Threading.ThreadAbortException
				clsTrace.Exception(ex1)
				Throw

			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbCustomer.GetRecord: Error retrieving data from table " & Chr(34) & "Customer" & Chr(34) & ": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Loads all Customer rows into a DataSet the caller owns, over a connection this method opens
	''' and closes itself, so the query runs outside any transaction the caller may hold.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet)

		Using clsTrace As New modPerformance.TraceObject
			Try
				Const strSql As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

				' The connection string is read from g_strConnectionString at call time, and the
				' Using disposes the connection even when opening or filling fails.
				Using scConnection As SqlClient.SqlConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql, scConnection)
						scCommand.CommandTimeout = 60
						Using sdaDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
							' Rows go into the caller's table named "Customer", which is created
							' if absent. Rows already there stay; when that table has a primary
							' key, incoming rows with matching keys refresh the existing ones
							' instead of being added again.
							sdaDataAdapter.Fill(dsDataSet, "Customer")
						End Using

					End Using
					scConnection.Close()
				End Using

				Exit Sub

			Catch ex1 As Threading.ThreadAbortException
				clsTrace.Exception(ex1)
				Throw

			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table " & Chr(34) & "Customer" & Chr(34) & ": " & ex.Message, ex)
			End Try
		End Using

	End Sub

	''' <summary>
	''' As Fill, with the rows sorted by strOrderBy.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String)

		Using clsTrace As New modPerformance.TraceObject
			Try
				Const strSql As String = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] ORDER BY "

				Using scConnection As SqlClient.SqlConnection = New SqlConnection(g_strConnectionString)
					scConnection.Open()
					' As in the other sort methods, strOrderBy is appended raw, with (SELECT NULL)
					' when it is empty. The sorted order is the order rows are added, and rows
					' already in the caller's table keep their places.
					Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSql & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection)
						scCommand.CommandTimeout = 60
						Using sdaDataAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(scCommand)
							sdaDataAdapter.Fill(dsDataSet, "Customer")
						End Using

					End Using
					scConnection.Close()
				End Using

				Exit Sub

			Catch ex1 As Threading.ThreadAbortException
				clsTrace.Exception(ex1)
				Throw

			Catch ex As Exception
				clsTrace.Exception(ex)
				' Failures are wrapped with the same table name and original message as in Fill,
				' keeping the source exception as InnerException.
				Throw New ApplicationException("clsDbCustomer.Fill: Error retrieving data from table " & Chr(34) & "Customer" & Chr(34) & ": " & ex.Message, ex)
			End Try
		End Using

	End Sub
End Class
