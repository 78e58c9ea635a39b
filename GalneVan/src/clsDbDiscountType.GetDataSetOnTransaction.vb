Partial Public NotInheritable Class clsDbDiscountType

	'==========================================================================================
	'
	'		GET DATA TABLE - Static Function
	'
	'		USE:
	'			Dim dtDataTable As clsDtDiscountType = clsDbDiscountType.GetDataTable(...)
	'
	'		RETURNS:
	'			Data Table.
	'
	'==========================================================================================
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtDiscountType
		' Builds a filtered, sorted query from the caller's parameters. Each parameter name with
		' its '@' trimmed off becomes the column name, so names must match DiscountType columns
		' exactly. The parameter objects themselves are attached to the command, and ADO.NET
		' rejects a SqlParameter that another command's collection already holds, so pass fresh
		' parameters on each call.
		Using tmTimedLog As New TraceObject
			Try
				' Init
				Dim aslWhere As New List(Of String)	'List of WHERE parameters
				' Every query in this class selects these five columns in this order. Keep the
				' lists identical so each method returns the same columns.
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"
				Dim spParameter As SqlClient.SqlParameter
				For Each spParameter In aspParams
					' The '@' is required because the column name is made by trimming it off the
					' parameter name. This throw is caught by the general catch below and
					' rewrapped with the method prefix.
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					Else
						If TypeOf spParameter.Value Is String Then
							' String values are compared with LIKE, so the caller supplies any
							' wildcards. For example, "@fldDiscountTypeDescription" set to
							' "Staff%" gives "[fldDiscountTypeDescription] LIKE
							' @fldDiscountTypeDescription" and matches every description starting
							' with "Staff". A string with no wildcard behaves much like an
							' equality test.
							aslWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
						Else
							' Any value that is not a String, such as a Long id or a Boolean flag,
							' is matched with "=".
							aslWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
						End If
					End If
				Next

				'Add the WHERE clause if any
				If aslWhere.Count > 0 Then
					' Terms are joined with AND in the order the parameters were given. With no
					' parameters there is no WHERE clause and every row is returned.
					strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
				End If
				'Add on ORDER BY
				strSQL = strSQL & " ORDER BY " & CheckDiscountTypeOrderBy(strOrderBy)
				' Create Instance of Command Object
				Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					'	Set Command Timeout
					cmCommand.CommandTimeout = 60

					'	Add WHERE Parameters
					cmCommand.Parameters.AddRange(aspParams)

					' Create Instance of Adapter
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Create Instance of Data Table
						GetDataTableLikeSort = New clsDtDiscountType

						'Fill Data Table
						daAdapter.Fill(GetDataTableLikeSort)

					End Using ' Adapter
				End Using ' Command

			Catch exThreadAbort As Threading.ThreadAbortException
				' A thread abort is logged and rethrown as is, so it is not wrapped in
				' ApplicationException like other errors.
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				' Other errors, including the missing '@' check above, are logged and rewrapped
				' with the original exception kept as InnerException.
				Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using ' TraceObject
	End Function

	'==========================================================================================
	'
	'		GET DATA TABLE - Static Function
	'
	'		USE:
	'			Dim dtDataTable As clsDtDiscountType = clsDbDiscountType.GetDataTable(...)
	'
	'		RETURNS:
	'			Data Table.
	'
	'==========================================================================================
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldDiscountTypeID As Long) As clsDtDiscountType
		' Reads the row whose id equals lngfldDiscountTypeID. No match gives an empty table, not
		' an error. stTransaction must be the connection's open transaction, or Nothing when it
		' has none. CommandTimeout is in seconds, so each query here may run for up to 60 seconds.
		Using tmTimedLog As New TraceObject
			Try
				' Init
				Dim strSQL As String
				' The id is always passed as a parameter. AddWithValue with a Long sends it as a
				' bigint.
				strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

				' Create Instance of Command Object
				Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					'	Set Command Timeout
					cmCommand.CommandTimeout = 60

					'	Add WHERE Parameters
					cmCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)


					' Create Instance of Adapter
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Create Instance of Data Table
						GetDataTable = New clsDtDiscountType

						'Fill Data Table
						daAdapter.Fill(GetDataTable)

					End Using ' Adapter
				End Using ' Command

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using ' TraceObject
	End Function

	'==========================================================================================
	'
	'		GET DATA TABLE - Static Function
	'
	'		USE:
	'			Dim dtDataTable As clsDtDiscountType = clsDbDiscountType.GetDataTable(...)
	'
	'		RETURNS:
	'			Data Table.
	'
	'==========================================================================================
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldDiscountTypeID As Long) As clsDtDiscountType
		' Same id lookup as GetDataTable, with ORDER BY added. strOrderBy is checked by
		' CheckDiscountTypeOrderBy before it is appended.
		Using tmTimedLog As New TraceObject
			Try
				' Init
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID ORDER BY " & CheckDiscountTypeOrderBy(strOrderBy)

				' Create Instance of Command Object
				Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					'	Set Command Timeout
					cmCommand.CommandTimeout = 60

					'	Add WHERE Parameters
					cmCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)


					' Create Instance of Adapter
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Create Instance of Data Table
						GetDataTableSort = New clsDtDiscountType

						'Fill Data Table
						daAdapter.Fill(GetDataTableSort)

					End Using ' Adapter
				End Using ' Command

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using ' TraceObject
	End Function

	'==========================================================================================
	'
	'		GET DATA SET - Static Function
	'
	'		USE:
	'			Dim dsDataSet As clsDsDiscountType = clsDbDiscountType.GetDataSet(...)
	'
	'==========================================================================================
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDsDiscountType
		' Reads every row, unfiltered and unsorted, into a new data set. Fill with the name
		' "DiscountType" puts the rows in the table of that name. If the data set had no table by
		' that name, a new one would be created instead.
		Using tmTimedLog As New TraceObject
			Try
				' Init
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

				' Create Instance of Command Object
				Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					'	Set Command Timeout
					cmCommand.CommandTimeout = 60

					' Create Instance of Adapter
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Create Instance of Data Set
						GetDataSet = New clsDsDiscountType

						'Fill Data Set
						daAdapter.Fill(GetDataSet, "DiscountType")

					End Using ' Adapter
				End Using ' Command

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using	'Timer
	End Function

	'==========================================================================================
	'
	'		GET DATA SET - Static Function
	'
	'		USE:
	'			Dim dsDataSet As clsDsDiscountType = clsDbDiscountType.GetDataSet(...)
	'
	'==========================================================================================
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDsDiscountType
		' All rows, sorted by strOrderBy after it passes CheckDiscountTypeOrderBy.
		Using tmTimedLog As New TraceObject
			Try
				' Init
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType] ORDER BY " & CheckDiscountTypeOrderBy(strOrderBy)

				' Create Instance of Command Object
				Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					'	Set Command Timeout
					cmCommand.CommandTimeout = 60

					' Create Instance of Adapter
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Create Instance of Data Set
						GetDataSetSort = New clsDsDiscountType

						'Fill Data Set
						daAdapter.Fill(GetDataSetSort, "DiscountType")

					End Using ' Adapter
				End Using ' Command

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using	'Timer
	End Function

	'==========================================================================================
	'
	'		GET DATA SET - Static Function
	'
	'		USE:
	'			Dim dsDataSet As clsDsDiscountType = clsDbDiscountType.GetDataSet(...)
	'
	'==========================================================================================
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDiscountType
		' Equality-only filter: every parameter, string or not, is matched with "=". Unlike the
		' Like variants, a "%" in a string value is compared literally here.
		Using tmTimedLog As New TraceObject
			Try
				' Init
				Dim aslWhere As New List(Of String)	'List of WHERE parameters
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"
				Dim spParameter As SqlClient.SqlParameter
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					Else
						' Example: "@fldDiscountTypeActive" gives "[fldDiscountTypeActive] =
						' @fldDiscountTypeActive".
						aslWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
					End If
				Next

				'Add the WHERE clause if any
				If aslWhere.Count > 0 Then
					' With no parameters, this returns every row, the same as the unfiltered
					' GetDataSet.
					strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
				End If

				' Create Instance of Command Object
				Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					'	Set Command Timeout
					cmCommand.CommandTimeout = 60

					'	Add WHERE Parameters
					cmCommand.Parameters.AddRange(aspParams)

					' Create Instance of Adapter
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Create Instance of Data Set
						GetDataSet = New clsDsDiscountType

						'Fill Data Set
						daAdapter.Fill(GetDataSet, "DiscountType")

					End Using ' Adapter
				End Using ' Command

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using	'Timer
	End Function

	'==========================================================================================
	'
	'		GET DATA SET - Static Function
	'
	'		USE:
	'			Dim dsDataSet As clsDsDiscountType = clsDbDiscountType.GetDataSet(...)
	'
	'==========================================================================================
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDiscountType
		' Equality-only filter, as in GetDataSet with parameters, followed by the checked ORDER
		' BY.
		Using tmTimedLog As New TraceObject
			Try
				' Init
				Dim aslWhere As New List(Of String)	'List of WHERE parameters
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"
				Dim spParameter As SqlClient.SqlParameter
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					Else
						aslWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
					End If
				Next

				'Add the WHERE clause if any
				If aslWhere.Count > 0 Then
					' The WHERE clause must come before ORDER BY, so sorting is appended only
					' after the filter is complete.
					strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
				End If
				'Add on ORDER BY
				strSQL = strSQL & " ORDER BY " & CheckDiscountTypeOrderBy(strOrderBy)
				' Create Instance of Command Object
				Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					'	Set Command Timeout
					cmCommand.CommandTimeout = 60

					'	Add WHERE Parameters
					cmCommand.Parameters.AddRange(aspParams)

					' Create Instance of Adapter
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Create Instance of Data Set
						GetDataSetSort = New clsDsDiscountType

						'Fill Data Set
						daAdapter.Fill(GetDataSetSort, "DiscountType")

					End Using ' Adapter
				End Using ' Command

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using	'Timer
	End Function

	'==========================================================================================
	'
	'		GET DATA SET LIKE - Static Function
	'
	'		USE:
	'			Dim dsDataSet As clsDsDiscountType = clsDbDiscountType.GetDataSetLike(...)
	'
	'==========================================================================================
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDiscountType
		' String parameters use LIKE and all others use "="; the result is unsorted. This is the
		' data-set counterpart of GetRecordLike.
		Using tmTimedLog As New TraceObject
			Try
				' Init
				Dim aslWhere As New List(Of String)	'List of WHERE parameters
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"
				Dim spParameter As SqlClient.SqlParameter
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					Else
						If TypeOf spParameter.Value Is String Then
							' The caller's wildcards decide the match; a value of "%" matches
							' every non-null value in that column.
							aslWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
						Else
							aslWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
						End If
					End If
				Next

				'Add the WHERE clause if any
				If aslWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
				End If

				' Create Instance of Command Object
				Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					'	Set Command Timeout
					cmCommand.CommandTimeout = 60

					'	Add WHERE Parameters
					cmCommand.Parameters.AddRange(aspParams)

					' Create Instance of Adapter
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Create Instance of Data Set
						GetDataSetLike = New clsDsDiscountType

						'Fill Data Set
						daAdapter.Fill(GetDataSetLike, "DiscountType")

					End Using ' Adapter
				End Using ' Command

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using	'Timer
	End Function

	'==========================================================================================
	'
	'		GET DATA SET LIKE SORT - Static Function
	'
	'		USE:
	'			Dim dsDataSet As clsDsDiscountType = clsDbDiscountType.GetDataSetLikeSort(...)
	'
	'==========================================================================================
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDiscountType
		' LIKE filter as in GetDataSetLike, then the checked ORDER BY is applied.
		Using tmTimedLog As New TraceObject
			Try
				' Init
				Dim aslWhere As New List(Of String)	'List of WHERE parameters
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"
				Dim spParameter As SqlClient.SqlParameter
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					Else
						If TypeOf spParameter.Value Is String Then
							aslWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
						Else
							aslWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
						End If
					End If
				Next

				'Add the WHERE clause if any
				If aslWhere.Count > 0 Then
					' The WHERE clause is built before ORDER BY is appended. Reversing the order
					' would produce invalid SQL.
					strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
				End If
				'Add on ORDER BY
				strSQL = strSQL & " ORDER BY " & CheckDiscountTypeOrderBy(strOrderBy)
				' Create Instance of Command Object
				Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					'	Set Command Timeout
					cmCommand.CommandTimeout = 60

					'	Add WHERE Parameters
					cmCommand.Parameters.AddRange(aspParams)

					' Create Instance of Adapter
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Create Instance of Data Set
						GetDataSetLikeSort = New clsDsDiscountType

						'Fill Data Set
						daAdapter.Fill(GetDataSetLikeSort, "DiscountType")

					End Using ' Adapter
				End Using ' Command

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using	'Timer
	End Function

	'==========================================================================================
	'
	'		GET DATA SET - Static Function
	'
	'		USE:
	'			Dim dsDataSet As clsDsDiscountType = clsDbDiscountType.GetDataSet(...)
	'
	'==========================================================================================
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldDiscountTypeID As Long) As clsDsDiscountType
		' Id lookup returning a data set instead of a typed table. No match leaves table
		' "DiscountType" empty.
		Using tmTimedLog As New TraceObject
			Try
				' Init
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

				' Create Instance of Command Object
				Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					'	Set Command Timeout
					cmCommand.CommandTimeout = 60

					'	Add WHERE Parameters
					cmCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

					' Create Instance of Adapter
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Create Instance of Data Set
						GetDataSet = New clsDsDiscountType

						'Fill Data Set
						daAdapter.Fill(GetDataSet, "DiscountType")

					End Using ' Adapter
				End Using ' Command

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using	'Timer
	End Function

	'==========================================================================================
	'
	'		GET RECORD - Static Function
	'
	'		USE:
	'			Dim dsDataSet As clsDsDiscountType = clsDbDiscountType.GetRecord(...)
	'
	'==========================================================================================
	Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldDiscountTypeID As Long) As clsDsDiscountType
		' Id lookup into a new data set. The result holds every row with that id, and none when
		' the id is absent.
		Using tmTimedLog As New TraceObject
			Try
				' Init
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

				' Create Instance of Command Object
				Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					'	Set Command Timeout
					cmCommand.CommandTimeout = 60

					'	Add WHERE Parameters
					cmCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

					' Create Instance of Adapter
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Create Instance of Data Set
						GetRecord = New clsDsDiscountType

						'Fill Data Set
						daAdapter.Fill(GetRecord, "DiscountType")

					End Using ' Adapter
				End Using ' Command

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.GetRecord: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using	'Timer
	End Function

	'==========================================================================================
	'
	'		GET RECORD - Static Function
	'
	'		USE:
	'			Dim dsDataSet As clsDsDiscountType = clsDbDiscountType.GetRecord(...)
	'
	'==========================================================================================
	Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDiscountType
		' Equality-only filter into a new data set. Every parameter is matched with "=", whatever
		' its type.
		Using tmTimedLog As New TraceObject
			Try
				' Init
				Dim aslWhere As New List(Of String)	'List of WHERE parameters
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"
				Dim spParameter As SqlClient.SqlParameter
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					Else
						' Example: "@fldDiscountTypeID" set to 5 gives "[fldDiscountTypeID] =
						' @fldDiscountTypeID" with the value 5 sent separately.
						aslWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
					End If
				Next

				'Add the WHERE clause if any
				If aslWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
				End If

				' Create Instance of Command Object
				Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					'	Set Command Timeout
					cmCommand.CommandTimeout = 60

					'	Add WHERE Parameters
					cmCommand.Parameters.AddRange(aspParams)

					' Create Instance of Adapter
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Create Instance of Data Set
						GetRecord = New clsDsDiscountType

						'Fill Data Set
						daAdapter.Fill(GetRecord, "DiscountType")

					End Using ' Adapter
				End Using ' Command

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.GetRecord: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using	'Timer
	End Function

	'==========================================================================================
	'
	'		GET RECORD LIKE - Static Function
	'
	'		USE:
	'			Dim dsDataSet As clsDsDiscountType = clsDbDiscountType.GetRecordLike(...)
	'
	'==========================================================================================
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDiscountType
		' String parameters use LIKE and all others use "=", into a new data set without sorting.
		Using tmTimedLog As New TraceObject
			Try
				' Init
				Dim aslWhere As New List(Of String)	'List of WHERE parameters
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"
				Dim spParameter As SqlClient.SqlParameter
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					Else
						If TypeOf spParameter.Value Is String Then
							' Without a wildcard in the value, only rows whose text matches the
							' pattern as a whole are returned.
							aslWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
						Else
							aslWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
						End If
					End If
				Next

				'Add the WHERE clause if any
				If aslWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aslWhere.ToArray, " AND ")
				End If

				' Create Instance of Command Object
				Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

					'	Set Command Timeout
					cmCommand.CommandTimeout = 60

					'	Add WHERE Parameters
					cmCommand.Parameters.AddRange(aspParams)

					' Create Instance of Adapter
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Create Instance of Data Set
						GetRecordLike = New clsDsDiscountType

						'Fill Data Set
						daAdapter.Fill(GetRecordLike, "DiscountType")

					End Using ' Adapter
				End Using ' Command

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.GetRecord: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using	'Timer
	End Function

	''' <summary>
	'''   Reads all rows from table "DiscountType" and fills a Data Set.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
		' Fills the caller's data set rather than returning a new one. Rows are added to whatever
		' table "DiscountType" already holds; if that table has a primary key, matching rows are
		' refreshed instead of duplicated.
		Using tmTimedLog As New TraceObject()
			Try
				' Init
				Dim strSQL As String

				' Same five columns as the other queries, so a table already shaped by them lines
				' up by column name.
				strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

				' Opens its own connection from g_strConnectionString and uses no transaction. It
				' does not share a caller's connection or transaction the way the other methods
				' do.
				Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
					' The connection is opened here, so the adapter finds it open and leaves it
					' open until the Close and Using below.
					cnConnection.Open()

					' Create Instance of Command Object
					Using cmCommand As New SqlClient.SqlCommand(strSQL, cnConnection)
						'	Set Command Timeout
						cmCommand.CommandTimeout = 60

						'	Create Instance of Data Adapter
						Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)

							'	Fill Data Set
							daAdapter.Fill(dsDataSet, "DiscountType")

						End Using ' Adapter
					End Using ' Command

					cnConnection.Close()

				End Using ' Connection

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTimedLog.Exception(exThreadAbort)
				Throw
			Catch ex As Exception
				tmTimedLog.Exception(ex)
				Throw New ApplicationException("clsDbDiscountType.Fill: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
			End Try
		End Using	' Timer
	End Sub

	''' <summary>
	'''   Accepts only column names, brackets, commas, periods and spaces in an ORDER BY list.
	''' </summary>
	Private Shared Function CheckDiscountTypeOrderBy(ByVal strOrderBy As String) As String
		' Allows only word characters, brackets, whitespace, commas and periods. For example,
		' "[fldDiscountTypeDescription] DESC, fldDiscountTypeID" passes, while anything containing
		' ';', a quote, '(' or '-' throws. Nothing or an empty string gives (SELECT NULL), a sort in
		' no set order.
		If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
		If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
			Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
		End If
		' The text is returned unchanged once it passes; it is not rewritten or quoted.
		Return strOrderBy
	End Function

End Class
