Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosBarcodeFormats

#Region " Methods "

#Region " Generated Methods "

#Region " Fill "

	''' <summary>
	''' Populates a DataSet with records from the database matching the specified 'LIKE' criterea, using the 
	''' <see cref="System.Data.SqlClient.SqlConnection"/> object provided.
	''' </summary>
	''' <param name="dsDataSet">The DataSet to populate.</param>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="aspParams">The parameters and values used to filter records.</param>
	Friend Shared Sub FillLike( _
	 ByVal dsDataSet As DataSet, _
	 ByVal scConnection As SqlConnection, _
	 ByVal ParamArray aspParams As SqlParameter())

		' The same parameter objects are turned into the WHERE text and added to the command, so
		' each name in the clause always has a supplied value. An SqlParameter can belong to only
		' one command's collection, so these objects cannot be passed to another command
		' afterwards. Fill opens a closed connection itself and closes it again, so scConnection
		' may be closed on entry.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String
				Dim spParameter As SqlParameter
				Dim aWhere As New List(Of String)

				' SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]
				strSql = "" _
				& "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

				' Iterate through the parameters to generate the WHERE clause
				For Each spParameter In aspParams
					' The name without its '@' becomes the column name, so each parameter must be
					' named after a column of PosBarcodeFormats, such as "@ID" or "@PrefixMatch".
					' This exception is raised inside the Try, so the caller receives it wrapped
					' in a second ApplicationException.
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If
					' If it is a string parameter use a LIKE comparison otherwise use a normal equals.
					If TypeOf spParameter.Value Is String Then
						' A String value is always compared with LIKE, even without wildcards, so
						' the caller supplies any % or _ itself. For example, "@PrefixMatch" with
						' "12%" gives "[PrefixMatch] LIKE @PrefixMatch" and keeps every prefix
						' starting with 12.
						aWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
					Else
						' Every other type, DBNull included, uses '='. With ANSI_NULLS on, a
						' DBNull value gives "= NULL", which matches no rows.
						aWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
					End If
				Next

				' Conditions are combined with AND. "@ID" and "@DataFormat" give " WHERE [ID] =
				' @ID AND [DataFormat] = @DataFormat". With no parameters, every row is loaded.
				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Add the parameters
					scCommand.Parameters.AddRange(aspParams)

					' Create the DataAdapter & DataTable
					Using daAdapter As New SqlDataAdapter(scCommand)

						' Fill the DataTable
						daAdapter.Fill(dsDataSet, "PosBarcodeFormats")

					End Using

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				' ThreadAbortException is rethrown unchanged rather than wrapped, so the abort
				' keeps its type. The runtime would raise it again at the end of the catch in any
				' case.
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				' Every other failure, the parameter-name check included, reaches the caller as an
				' ApplicationException with the original as InnerException.
				Throw New ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Populates a DataSet with sorted records from the database matching the specified 'LIKE' criterea, 
	''' using the <see cref="System.Data.SqlClient.SqlConnection"/> object provided.
	''' </summary>
	''' <param name="dsDataSet">The DataSet to populate.</param>
	''' <param name="strOrderBy">The field and direction to sort by.</param>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="aspParams">The parameters and values used to filter records.</param>
	Friend Shared Sub FillLikeSort( _
	 ByVal dsDataSet As DataSet, _
	 ByVal strOrderBy As String, _
	 ByVal scConnection As SqlConnection, _
	 ByVal ParamArray aspParams As SqlParameter())

		' strOrderBy is appended verbatim after ORDER BY, so it must be valid SQL text such as
		' "[PrefixMatch] DESC".
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String
				Dim spParameter As SqlParameter
				Dim aWhere As New List(Of String)

				' SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]
				strSql = "" _
				& "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

				' Iterate through the parameters to generate the WHERE clause
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If
					' If it is a string parameter use a LIKE comparison otherwise use a normal equals.
					If TypeOf spParameter.Value Is String Then
						aWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
					Else
						aWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
					End If
				Next

				' The WHERE clause is finished before ORDER BY is appended, because SQL requires
				' that order.
				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Add the ORDER BY clause
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Add the parameters
					scCommand.Parameters.AddRange(aspParams)

					' Create the DataAdapter & DataTable
					Using daAdapter As New SqlDataAdapter(scCommand)

						' Fill the DataTable
						daAdapter.Fill(dsDataSet, "PosBarcodeFormats")

					End Using

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Populates a DataSet with a single record, specified by the table primary keys, from the database using 
	''' the <see cref="System.Data.SqlClient.SqlConnection"/> object provided.
	''' </summary>
	''' <param name="dsDataSet">The DataSet to populate.</param>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="intID">An Int32 value containing the "ID" which identifies the row.</param>
	Friend Shared Sub Fill( _
	 ByVal dsDataSet As DataSet, _
	 ByVal scConnection As SqlConnection, _
	 ByVal intID As Int32)

		' Loads at most the one row whose ID matches. An ID with no row is not an error; it simply
		' adds nothing to the data set.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String

				' SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID
				strSql = "" _
				& "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID"

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Add the parameters
					Call scCommand.Parameters.AddWithValue("@ID", intID)

					' Create the DataAdapter & DataTable
					Using daAdapter As New SqlDataAdapter(scCommand)

						' Fill the DataTable
						Call daAdapter.Fill(dsDataSet, "PosBarcodeFormats")

					End Using

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Populates a DataSet with sorted, single record, specified by the table primary keys, from the database 
	''' using the <see cref="System.Data.SqlClient.SqlConnection"/> object provided.
	''' </summary>
	''' <param name="dsDataSet">The DataSet to populate.</param>
	''' <param name="strOrderBy">The field and direction to sort by.</param>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="intID">An Int32 value containing the "ID" which identifies the row.</param>
	Friend Shared Sub FillSort( _
	 ByVal dsDataSet As DataSet, _
	 ByVal strOrderBy As String, _
	 ByVal scConnection As SqlConnection, _
	 ByVal intID As Int32)

		' strOrderBy is appended verbatim after the ID filter. With at most one row it cannot
		' change the result, but it must still be valid SQL or the query fails.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String

				' SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID ORDER BY " & strOrderBy
				strSql = "" _
				& "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Add the parameters
					Call scCommand.Parameters.AddWithValue("@ID", intID)

					' Create the DataAdapter & DataTable
					Using daAdapter As New SqlDataAdapter(scCommand)

						' Fill the DataTable
						Call daAdapter.Fill(dsDataSet, "PosBarcodeFormats")

					End Using

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Populates a DataSet with all the records from the database using the 
	''' <see cref="System.Data.SqlClient.SqlConnection"/> and <see cref="System.Data.SqlClient.SqlTransaction"/> 
	''' objects provided.
	''' </summary>
	''' <param name="dsDataSet">The DataSet to populate.</param>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="stTransaction">The SqlTransaction object to enrol the query in.</param>
	Friend Shared Sub Fill( _
	 ByVal dsDataSet As DataSet, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction)

		' Reads through stTransaction, which must belong to scConnection. A connection with a
		' pending transaction rejects commands that do not carry it. Repeated calls add rows to
		' the same "PosBarcodeFormats" table of the data set. Without a primary key on that table,
		' the rows are appended again rather than merged.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String

				' SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]
				strSql = "" _
				& "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Create the DataAdapter & DataTable
					Using daAdapter As New SqlDataAdapter(scCommand)

						' Fill the DataTable
						daAdapter.Fill(dsDataSet, "PosBarcodeFormats")

					End Using

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Populates a DataSet with all the sorted records from the database using the 
	''' <see cref="System.Data.SqlClient.SqlConnection"/> and <see cref="System.Data.SqlClient.SqlTransaction"/> 
	''' objects provided.
	''' </summary>
	''' <param name="dsDataSet">The DataSet to populate.</param>
	''' <param name="strOrderBy">The field and direction to sort by.</param>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="stTransaction">The SqlTransaction object to enrol the query in.</param>
	Friend Shared Sub FillSort( _
	 ByVal dsDataSet As DataSet, _
	 ByVal strOrderBy As String, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction)

		' Loads every row through stTransaction, sorted by the verbatim strOrderBy text, which
		' must be a valid ORDER BY list.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String

				' SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] ORDER BY " & strOrderBy
				strSql = "" _
				& "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Create the DataAdapter & DataTable
					Using daAdapter As New SqlDataAdapter(scCommand)

						' Fill the DataTable
						daAdapter.Fill(dsDataSet, "PosBarcodeFormats")

					End Using

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Populates a DataSet with records from the database matching the specified criterea, using the 
	''' <see cref="System.Data.SqlClient.SqlConnection"/> and <see cref="System.Data.SqlClient.SqlTransaction"/>
	''' objects provided.
	''' </summary>
	''' <param name="dsDataSet">The DataSet to populate.</param>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="stTransaction">The SqlTransaction object to enrol the query in.</param>
	''' <param name="aspParams">The parameters and values used to filter records.</param>
	Friend Shared Sub Fill( _
	 ByVal dsDataSet As DataSet, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction, _
	 ByVal ParamArray aspParams As SqlParameter())

		' Unlike FillLike, every parameter is compared with '=' whatever its type, so a string
		' containing '%' matches only that literal text.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String
				Dim spParameter As SqlParameter
				Dim aWhere As New List(Of String)

				' SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]
				strSql = "" _
				& "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

				' Iterate through the Parameters to generate the WHERE clause
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If
					aWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
				Next

				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Add the parameters
					scCommand.Parameters.AddRange(aspParams)

					' Create the DataAdapter & DataTable
					Using daAdapter As New SqlDataAdapter(scCommand)

						' Fill the DataTable
						daAdapter.Fill(dsDataSet, "PosBarcodeFormats")

					End Using

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Populates a DataSet with sorted records from the database matching the specified criterea, using the 
	''' <see cref="System.Data.SqlClient.SqlConnection"/> and <see cref="System.Data.SqlClient.SqlTransaction"/>
	''' objects provided.
	''' </summary>
	''' <param name="dsDataSet">The DataSet to populate.</param>
	''' <param name="strOrderBy">The field and direction to sort by.</param>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="stTransaction">The SqlTransaction object to enrol the query in.</param>
	''' <param name="aspParams">The parameters and values used to filter records.</param>
	Friend Shared Sub FillSort( _
	 ByVal dsDataSet As DataSet, _
	 ByVal strOrderBy As String, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction, _
	 ByVal ParamArray aspParams As SqlParameter())

		' Equality filters as in Fill, then the verbatim strOrderBy. The WHERE clause is completed
		' before ORDER BY is added.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String
				Dim spParameter As SqlParameter
				Dim aWhere As New List(Of String)

				' SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]
				strSql = "" _
				& "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

				' Iterate through the Parameters to generate the WHERE clause
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If
					aWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
				Next

				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Add the ORDER BY clause
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Add the parameters
					scCommand.Parameters.AddRange(aspParams)

					' Create the DataAdapter & DataTable
					Using daAdapter As New SqlDataAdapter(scCommand)

						' Fill the DataTable
						daAdapter.Fill(dsDataSet, "PosBarcodeFormats")

					End Using

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Populates a DataSet with records from the database matching the specified 'LIKE' criterea, using the 
	''' <see cref="System.Data.SqlClient.SqlConnection"/> and <see cref="System.Data.SqlClient.SqlTransaction"/>
	''' objects provided.
	''' </summary>
	''' <param name="dsDataSet">The DataSet to populate.</param>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="stTransaction">The SqlTransaction object to enrol the query in.</param>
	''' <param name="aspParams">The parameters and values used to filter records.</param>
	Friend Shared Sub FillLike( _
	 ByVal dsDataSet As DataSet, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction, _
	 ByVal ParamArray aspParams As SqlParameter())

		' Same filter rules as the connection-only FillLike. Running inside stTransaction, the
		' query sees that transaction's own uncommitted changes.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String
				Dim spParameter As SqlParameter
				Dim aWhere As New List(Of String)

				' SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]
				strSql = "" _
				& "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

				' Iterate through the parameters to generate the WHERE clause
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If
					' If it is a string parameter use a LIKE comparison otherwise use a normal equals.
					If TypeOf spParameter.Value Is String Then
						aWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
					Else
						aWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
					End If
				Next

				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Add the parameters
					scCommand.Parameters.AddRange(aspParams)

					' Create the DataAdapter & DataTable
					Using daAdapter As New SqlDataAdapter(scCommand)

						' Fill the DataTable
						daAdapter.Fill(dsDataSet, "PosBarcodeFormats")

					End Using

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Populates a DataSet with sorted records from the database matching the specified 'LIKE' criterea, using
	''' the <see cref="System.Data.SqlClient.SqlConnection"/> and <see cref="System.Data.SqlClient.SqlTransaction"/>
	''' objects provided.
	''' </summary>
	''' <param name="dsDataSet">The DataSet to populate.</param>
	''' <param name="strOrderBy">The field and direction to sort by.</param>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="stTransaction">The SqlTransaction object to enrol the query in.</param>
	''' <param name="aspParams">The parameters and values used to filter records.</param>
	Friend Shared Sub FillLikeSort( _
	 ByVal dsDataSet As DataSet, _
	 ByVal strOrderBy As String, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction, _
	 ByVal ParamArray aspParams As SqlParameter())

		' String values use LIKE and all other values use '='. The conditions are joined with AND,
		' followed by the verbatim strOrderBy.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String
				Dim spParameter As SqlParameter
				Dim aWhere As New List(Of String)

				' SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]
				strSql = "" _
				& "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats]"

				' Iterate through the parameters to generate the WHERE clause
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If
					' If it is a string parameter use a LIKE comparison otherwise use a normal equals.
					If TypeOf spParameter.Value Is String Then
						aWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
					Else
						aWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
					End If
				Next

				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Add the ORDER BY clause
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Add the parameters
					scCommand.Parameters.AddRange(aspParams)

					' Create the DataAdapter & DataTable
					Using daAdapter As New SqlDataAdapter(scCommand)

						' Fill the DataTable
						daAdapter.Fill(dsDataSet, "PosBarcodeFormats")

					End Using

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Populates a DataSet with a single record, specified by the table primary keys, from the database using 
	''' the <see cref="System.Data.SqlClient.SqlConnection"/> and <see cref="System.Data.SqlClient.SqlTransaction"/>
	''' objects provided.
	''' </summary>
	''' <param name="dsDataSet">The DataSet to populate.</param>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="stTransaction">The SqlTransaction object to enrol the query in.</param>
	''' <param name="intID">An Int32 value containing the "ID" which identifies the row.</param>
	Friend Shared Sub Fill( _
	 ByVal dsDataSet As DataSet, _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction, _
	 ByVal intID As Int32)

		' Reads the row inside stTransaction, so a row inserted or changed there but not yet
		' committed is returned as it currently stands.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String

				' SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID
				strSql = "" _
				& "SELECT [ID], [PrefixMatch], [DataFormat] FROM [PosBarcodeFormats] WHERE [ID] = @ID"

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Add the parameters
					Call scCommand.Parameters.AddWithValue("@ID", intID)

					' Create the DataAdapter & DataTable
					Using daAdapter As New SqlDataAdapter(scCommand)

						' Fill the DataTable
						Call daAdapter.Fill(dsDataSet, "PosBarcodeFormats")

					End Using

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Fill: Error retrieving data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

#End Region

#Region " Delete "

	''' <summary>
	''' Deletes a database record, specified by the supplied "ID".
	''' </summary>
	''' <param name="intID">An Int32 value containing the "ID" which identifies the row.</param>
	Friend Overloads Shared Sub Delete(ByVal intID As Int32)

		' Opens its own connection from g_strConnectionString, so the delete commits on its own
		' and is never part of a caller's transaction. The affected-row count is discarded, so an
		' ID with no row is not an error.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String

				' DELETE FROM [PosBarcodeFormats] WHERE [ID] = @ID
				strSql = "" _
				& "DELETE FROM [PosBarcodeFormats] WHERE [ID] = @ID"

				' Create the connection object
				Using scConnection As New SqlConnection(g_strConnectionString)

					' Open the connection
					scConnection.Open()
					' Create command
					Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

						' Set command timeout
						scCommand.CommandTimeout = 60

						' Add the parameters
						Call scCommand.Parameters.AddWithValue("@ID", intID)

						' Execute the command
						Call scCommand.ExecuteNonQuery()

					End Using

					' Close the connection
					scConnection.Close()

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				' Connection and command failures, including a failed Open, reach the caller as an
				' ApplicationException with the original as InnerException.
				Throw New ApplicationException("clsDbPosBarcodeFormats.Delete: Error deleting data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Deletes records from the database matching the specified criterea.
	''' </summary>
	''' <param name="aspParams">The parameters and values used to filter records.</param>
	Friend Overloads Shared Sub Delete(ByVal ParamArray aspParams As SqlParameter())

		' Runs on its own connection and commits independently. Every parameter is an equality
		' match, and the conditions are combined with AND.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String
				Dim spParameter As SqlParameter
				Dim aWhere As New List(Of String)

				' DELETE FROM [PosBarcodeFormats]
				strSql = "" _
				& "DELETE FROM [PosBarcodeFormats]"

				' Create the connection object
				Using scConnection As New SqlConnection(g_strConnectionString)

					' Open the connection
					scConnection.Open()

					' Iterate through the parameters to generate the WHERE clause
					For Each spParameter In aspParams
						' The connection is already open when this check runs. A bad name still
						' leaves through the Using block, which closes the connection before the
						' exception is wrapped below.
						If Not spParameter.ParameterName.StartsWith("@") Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
						End If
						' Matching here is always by equality, never LIKE, whatever the value
						' type; a '%' in a string is compared literally.
						aWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
					Next

					' With no parameters the WHERE clause is left off and the statement deletes
					' every row in the table, not none.
					If aWhere.Count > 0 Then
						strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
					End If

					' Create command
					Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

						' Set command timeout
						scCommand.CommandTimeout = 60

						' Add the parameters
						Call scCommand.Parameters.AddRange(aspParams)

						' Execute the command
						Call scCommand.ExecuteNonQuery()

					End Using

					' Close the connection
					scConnection.Close()

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Delete: Error deleting data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub
	''' <summary>
	''' Deletes a database record, specified by the supplied "ID", using 
	''' the <see cref="System.Data.SqlClient.SqlConnection"/> object provided.
	''' </summary>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="intID">An Int32 value containing the "ID" which identifies the row.</param>
	Friend Overloads Shared Sub Delete( _
	 ByVal scConnection As SqlConnection, _
	 ByVal intID As Int32)

		' scConnection must already be open, because ExecuteNonQuery does not open it the way a
		' data adapter fill does. The connection is left open for the caller. If it has a pending
		' transaction, the overload taking stTransaction is needed.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String

				' DELETE FROM [PosBarcodeFormats] WHERE [ID] = @ID
				strSql = "" _
				& "DELETE FROM [PosBarcodeFormats] WHERE [ID] = @ID"

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Add the parameters
					Call scCommand.Parameters.AddWithValue("@ID", intID)

					' Execute the command
					Call scCommand.ExecuteNonQuery()

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Delete: Error deleting data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Deletes records from the database matching the specified criterea, using the 
	''' <see cref="System.Data.SqlClient.SqlConnection"/> object provided.
	''' </summary>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="aspParams">The parameters and values used to filter records.</param>
	Friend Overloads Shared Sub Delete( _
	 ByVal scConnection As SqlConnection, _
	 ByVal ParamArray aspParams As SqlParameter())

		' scConnection must already be open and is left open. Parameters become equality
		' conditions joined with AND, and the number of rows removed is not reported.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String
				Dim spParameter As SqlParameter
				Dim aWhere As New List(Of String)

				' DELETE FROM [PosBarcodeFormats]
				strSql = "" _
				& "DELETE FROM [PosBarcodeFormats]"

				' Iterate through the parameters to generate the WHERE clause
				For Each spParameter In aspParams
					' A name without '@' stops the method before any SQL runs, so nothing is
					' deleted.
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If
					aWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
				Next

				' An empty parameter list leaves off the WHERE clause, so the statement deletes
				' every row in the table.
				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Add the parameters
					Call scCommand.Parameters.AddRange(aspParams)

					' Execute the command
					Call scCommand.ExecuteNonQuery()

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Delete: Error deleting data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub
	''' <summary>
	''' Deletes a database record, specified by the supplied "ID", using the 
	''' <see cref="System.Data.SqlClient.SqlConnection"/> and <see cref="System.Data.SqlClient.SqlTransaction"/> 
	''' objects provided.
	''' </summary>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="stTransaction">The SqlTransaction object to enrol the command in.</param>
	''' <param name="intID">An Int32 value containing the "ID" which identifies the row.</param>
	Friend Overloads Shared Sub Delete( _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction, _
	 ByVal intID As Int32)

		' The delete becomes permanent only when the caller commits stTransaction; a rollback
		' restores the row. A missing ID deletes nothing and raises no error.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String

				' DELETE FROM [PosBarcodeFormats] WHERE [ID] = @ID
				strSql = "" _
				& "DELETE FROM [PosBarcodeFormats] WHERE [ID] = @ID"

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Add the parameters
					Call scCommand.Parameters.AddWithValue("@ID", intID)

					' Execute the command
					Call scCommand.ExecuteNonQuery()

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Delete: Error deleting data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Deletes records from the database matching the specified criterea, using the 
	''' <see cref="System.Data.SqlClient.SqlConnection"/> and <see cref="System.Data.SqlClient.SqlTransaction"/> 
	''' objects provided.
	''' </summary>
	''' <param name="scConnection">The SqlConnection object to use to access the database.</param>
	''' <param name="stTransaction">The SqlTransaction object to enrol the command in.</param>
	''' <param name="aspParams">The parameters and values used to filter records.</param>
	Friend Overloads Shared Sub Delete( _
	 ByVal scConnection As SqlConnection, _
	 ByVal stTransaction As SqlTransaction, _
	 ByVal ParamArray aspParams As SqlParameter())

		' Equality conditions joined with AND, executed inside stTransaction. The caller owns both
		' the connection and the transaction and decides when to commit.
		Using tpTrace As New TraceObject

			Try
				Dim strSql As String
				Dim spParameter As SqlParameter
				Dim aWhere As New List(Of String)

				' DELETE FROM [PosBarcodeFormats]
				strSql = "" _
				& "DELETE FROM [PosBarcodeFormats]"

				' Iterate through the parameters to generate the WHERE clause
				For Each spParameter In aspParams
					' A name without '@' stops the method before any SQL runs, so the transaction
					' is left unchanged; the caller still receives a wrapped ApplicationException.
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
					End If
					aWhere.Add("[" & spParameter.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParameter.ParameterName)
				Next

				' An empty parameter list leaves off the WHERE clause and deletes every row,
				' though only when the caller commits stTransaction; a rollback undoes it.
				If aWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)

					' Set command timeout
					scCommand.CommandTimeout = 60

					' Add the parameters
					Call scCommand.Parameters.AddRange(aspParams)

					' Execute the command
					Call scCommand.ExecuteNonQuery()

				End Using

			Catch thrdex As System.Threading.ThreadAbortException

				' Expected error, trace and re-throw
				tpTrace.Exception(thrdex)
				Throw

			Catch ex As Exception

				' Error
				tpTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosBarcodeFormats.Delete: Error deleting data from table ""PosBarcodeFormats"": " & ex.Message, ex)

			End Try

		End Using

	End Sub

#End Region

#End Region

#End Region

End Class
