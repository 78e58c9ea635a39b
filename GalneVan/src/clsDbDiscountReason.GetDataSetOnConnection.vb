' Reads rows of the [DiscountReason] table (columns fldDiscountResonID,
' fldDiscountResonDescription and fldDiscountResonActive) through a caller-supplied SqlConnection.
' The GetDataSet and GetRecord families return the rows in a clsDsDiscountReason dataset, and the
' GetDataRow family returns a single clsDrDiscountReason row and enlists the caller's transaction.
' Filter variants build their WHERE clause from the names of the SqlParameters passed in, Like
' variants use LIKE for String values, and Sort variants append a raw ORDER BY text. Every method
' traces through a TraceObject and reports failures in the same way: a thread abort is logged and
' rethrown, and any other exception is logged and wrapped in an ApplicationException.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbDiscountReason


#Region " Methods "

#Region " Read "

	''' <summary>
	'''Gets all records in table [DiscountReason] and returns them as a clsDsDiscountReason
	''' </summary>
	''' <returns>All records in table [DiscountReason]</returns>
	''' <remarks>
	'''This does not lock the table or rows, so if you modify the result set while holding it, the database may have changed in the interim.  Wrap it in a transaction if you 
	'''   want to avoid that.
	'''</remarks>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsDiscountReason
		' strOrderBy is placed into the SQL text as it is, not passed as a parameter. It must be a
		' valid ORDER BY list such as "[fldDiscountResonDescription] DESC".
		Using tmTrace As New TraceObject()
			Try
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' When strOrderBy is Nothing or empty, the query ends in "ORDER BY (SELECT NULL)".
				' SQL Server accepts this constant expression, so the statement stays valid but
				' the rows have no defined order. Every Sort variant in this class uses the same
				' fallback.
				Using scmCmd As New SqlCommand(strSql, scConnection)
					' CommandTimeout is in seconds, so 60 is twice the SqlCommand default of 30.
					' Every method here sets the same value.
					scmCmd.CommandTimeout = 60
					Using sdaDA As New SqlDataAdapter(scmCmd)
						Dim dsDs As New clsDsDiscountReason()
						' Fill opens the connection if it is closed and closes it again afterward,
						' and it leaves an already open connection open. The rows land in the
						' dataset's table named "DiscountReason", which is where callers read
						' them.
						sdaDA.Fill(dsDs, "DiscountReason")
						Return dsDs
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				' A thread abort is logged and rethrown with its own type, before the general
				' handler below can wrap it.
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				' Every other failure is logged and wrapped, with the original exception kept as
				' InnerException and its message appended. This includes the ApplicationException
				' raised for a bad parameter name.
				Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
		End Using
	End Function

	''' <summary>
	''' Gets records in table [DiscountReason] matching provided search criteria
	'''</summary>
	''' <returns>Matching records in table [DiscountReason]</returns>
	''' <remarks>
	'''This uses the provided parameters for or as the search criteria.
	'''</remarks>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
		Using tmTrace As New TraceObject()
			Try
				' Holds one condition per parameter, in the order the parameters were passed,
				' later joined with AND.
				Dim liCtr As List(Of String) = New List(Of String)()
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
				Dim parameter As SqlParameter
				For Each parameter In aspParams
					' Each parameter name must start with "@". Trim("@"c) then strips it (and any
					' trailing '@') to form the bracketed column name, so the name must match a
					' column. For example, "@fldDiscountResonActive" becomes
					' "[fldDiscountResonActive] = @fldDiscountResonActive".
					If Not parameter.ParameterName.StartsWith("@") Then
						' This is thrown inside the Try, so the caller receives it wrapped by the
						' general Catch below, with this text inside the outer message.
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
					Else
						liCtr.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
					End If
				Next

				' An empty parameter array adds no WHERE clause, so every row is returned. With
				' @fldDiscountResonID and @fldDiscountResonActive the clause is "WHERE
				' [fldDiscountResonID] = @fldDiscountResonID AND [fldDiscountResonActive] =
				' @fldDiscountResonActive".
				If liCtr.Count > 0 Then
					strSql &= " WHERE " & Join(liCtr.ToArray(), " AND ")
				End If

				Using scmCmd As New SqlCommand(strSql, scConnection)
					scmCmd.CommandTimeout = 60
					' The caller's SqlParameter objects themselves are added here, not copies.
					' ADO.NET lets a parameter belong to only one parameter collection, so the
					' same instances cannot be passed to another call unless they are first
					' removed from this command.
					scmCmd.Parameters.AddRange(aspParams)
					Using sdaDA As New SqlDataAdapter(scmCmd)
						Dim dsDs As New clsDsDiscountReason()
						sdaDA.Fill(dsDs, "DiscountReason")
						Return dsDs
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
		End Using
	End Function

	''' <summary>
	''' Gets records in table [DiscountReason] matching provided search criteria
	'''</summary>
	''' <returns>Matching records in table [DiscountReason]</returns>
	''' <remarks>
	'''This uses the provided parameters for or as the search criteria.
	'''</remarks>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
		Using tmTrace As New TraceObject()
			Try
				Dim liCtr As List(Of String) = New List(Of String)()
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
				Dim parameter As SqlParameter
				' Parameter names are checked and turned into equality conditions exactly as in
				' GetDataSet above.
				For Each parameter In aspParams
					If Not parameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
					Else
						liCtr.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
					End If
				Next

				If liCtr.Count > 0 Then
					strSql &= " WHERE " & Join(liCtr.ToArray(), " AND ")
				End If

				' ORDER BY must come after the WHERE clause in SQL, so it is appended only once
				' the conditions are in place. The empty-text fallback is the same as in the first
				' GetDataSetSort.
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmCmd As New SqlCommand(strSql, scConnection)
					scmCmd.CommandTimeout = 60
					' The parameter objects become owned by this command's collection, so each
					' call needs its own instances.
					scmCmd.Parameters.AddRange(aspParams)
					Using sdaDA As New SqlDataAdapter(scmCmd)
						Dim dsDs As New clsDsDiscountReason()
						sdaDA.Fill(dsDs, "DiscountReason")
						Return dsDs
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
		End Using
	End Function

	''' <summary>
	''' Gets records in table [DiscountReason] matching provided search criteria
	'''</summary>
	''' <returns>Matching records in table [DiscountReason]</returns>
	''' <remarks>
	'''This uses the provided parameters for or as the search criteria (string type parameters use LIKE instead of =).
	'''</remarks>
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
		Using tmTrace As New TraceObject()
			Try
				Dim liCtr As List(Of String) = New List(Of String)()
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
				Dim parameter As SqlParameter
				For Each parameter In aspParams
					If Not parameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
					Else
						' The choice depends only on the runtime type of Value. A Nothing or
						' DBNull value is not a String, so it falls to "=".
						If TypeOf parameter.Value Is String Then
							' LIKE uses whatever wildcards the caller put in the value. For
							' example, @fldDiscountResonDescription = "Cash%" matches descriptions
							' starting with Cash, while a string with no % or _ matches much like
							' equality.
							liCtr.Add("[" & parameter.ParameterName.Trim("@"c) & "] LIKE " & parameter.ParameterName)
						Else
							liCtr.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
						End If
					End If
				Next

				' As in GetDataSet, having no parameters means no WHERE clause, so all rows are
				' returned.
				If liCtr.Count > 0 Then
					strSql &= " WHERE " & Join(liCtr.ToArray(), " AND ")
				End If

				Using scmCmd As New SqlCommand(strSql, scConnection)
					scmCmd.CommandTimeout = 60
					scmCmd.Parameters.AddRange(aspParams)
					Using sdaDA As New SqlDataAdapter(scmCmd)
						Dim dsDs As New clsDsDiscountReason()
						sdaDA.Fill(dsDs, "DiscountReason")
						Return dsDs
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
		End Using
	End Function

	''' <summary>
	''' Gets records in table [DiscountReason] matching provided search criteria
	'''</summary>
	''' <returns>Matching records in table [DiscountReason]</returns>
	''' <remarks>
	'''This uses the provided parameters for or as the search criteria (string type parameters use LIKE instead of =).
	'''</remarks>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountReason
		Using tmTrace As New TraceObject()
			Try
				Dim liCtr As List(Of String) = New List(Of String)()
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
				Dim parameter As SqlParameter
				For Each parameter In aspParams
					If Not parameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
					Else
						' String values get LIKE and all others get "=", as in GetDataSetLike.
						If TypeOf parameter.Value Is String Then
							liCtr.Add("[" & parameter.ParameterName.Trim("@"c) & "] LIKE " & parameter.ParameterName)
						Else
							liCtr.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
						End If
					End If
				Next

				If liCtr.Count > 0 Then
					strSql &= " WHERE " & Join(liCtr.ToArray(), " AND ")
				End If

				' The raw sort text follows the mixed LIKE and "=" conditions. Empty text falls
				' back to (SELECT NULL).
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmCmd As New SqlCommand(strSql, scConnection)
					scmCmd.CommandTimeout = 60
					scmCmd.Parameters.AddRange(aspParams)
					Using sdaDA As New SqlDataAdapter(scmCmd)
						Dim dsDs As New clsDsDiscountReason()
						sdaDA.Fill(dsDs, "DiscountReason")
						Return dsDs
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
		End Using
	End Function

	'''<summary>
	'''This method gets a record from the [DiscountReason] by primary key and returns it as a clsDsDiscountReason.
	'''</summary>
	'''<returns>A clsDsDiscountReason</returns>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal lngfldDiscountResonID As Int64) As clsDsDiscountReason
		Using tmTrace As New TraceObject()
			Try
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID"

				Using scmCmd As New SqlCommand(strSql, scConnection)
					scmCmd.CommandTimeout = 60
					' AddWithValue takes its type from the Int64 argument, so the ID is sent as
					' bigint. When no row matches, the result is a dataset with an empty
					' DiscountReason table, not Nothing.
					scmCmd.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
					Using sdaDA As New SqlDataAdapter(scmCmd)
						Dim dsDs As New clsDsDiscountReason()
						sdaDA.Fill(dsDs, "DiscountReason")
						Return dsDs
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
		End Using
	End Function

	'''<summary>
	'''This method gets a record from the [DiscountReason] by primary key and returns it as a clsDsDiscountReason.
	'''</summary>
	'''<returns>A clsDsDiscountReason</returns>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal lngfldDiscountResonID As Int64) As clsDsDiscountReason
		Using tmTrace As New TraceObject()
			Try
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' The ID filter is parameterised, but strOrderBy is still joined in as raw text.
				' The ordering only has an effect when more than one row carries this ID.
				Using scmCmd As New SqlCommand(strSql, scConnection)
					scmCmd.CommandTimeout = 60
					scmCmd.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
					Using sdaDA As New SqlDataAdapter(scmCmd)
						Dim dsDs As New clsDsDiscountReason()
						sdaDA.Fill(dsDs, "DiscountReason")
						Return dsDs
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
		End Using
	End Function

	''' <summary>
	''' Gets a record from the [DiscountReason] by primary key.
	'''</summary>
	''' <returns>A clsDsDiscountReason</returns>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal lngfldDiscountResonID As Int64) As clsDsDiscountReason
		Using tmTrace As New TraceObject()
			Try
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID"

				Using scmCmd As New SqlCommand(strSql, scConnection)
					scmCmd.CommandTimeout = 60
					' This runs the same query as GetDataSet by ID and returns a whole dataset,
					' not a single row. Only the method name in the error message differs.
					scmCmd.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)
					Using sdaDA As New SqlDataAdapter(scmCmd)
						Dim dsDs As New clsDsDiscountReason()
						sdaDA.Fill(dsDs, "DiscountReason")
						Return dsDs
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				Throw New ApplicationException("clsDbDiscountReason.GetRecord: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
		End Using
	End Function

	''' <summary>
	''' Gets a record from the [DiscountReason] table matching provided search criteria
	'''</summary>
	''' <returns>Matching records in table [DiscountReason]</returns>
	''' <remarks>
	'''This uses the provided parameters for or as the search criteria.
	'''</remarks>
	Friend Shared Function GetRecord(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsDiscountReason
		Using tmTrace As New TraceObject()
			Try
				Dim liCtr As List(Of String) = New List(Of String)()
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
				Dim parameter As System.Data.SqlClient.SqlParameter
				' The conditions are built as in GetDataSet, and despite the method name every
				' matching row is returned.
				For Each parameter In aspParams
					If Not parameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
					Else
						liCtr.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
					End If
				Next

				If liCtr.Count > 0 Then
					strSql &= " WHERE " & Join(liCtr.ToArray(), " AND ")
				End If

				Using scmCmd As New System.Data.SqlClient.SqlCommand(strSql, scConnection)
					scmCmd.CommandTimeout = 60
					' The caller's parameters are attached to this command, so they cannot be
					' reused in another call while they still belong to it.
					scmCmd.Parameters.AddRange(aspParams)
					Using sdaDA As New System.Data.SqlClient.SqlDataAdapter(scmCmd)
						Dim dsDs As New clsDsDiscountReason()
						sdaDA.Fill(dsDs, "DiscountReason")
						Return dsDs
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				Throw New ApplicationException("clsDbDiscountReason.GetRecord: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
		End Using
	End Function

	''' <summary>
	''' Gets a record from the [DiscountReason] table matching provided search criteria
	'''</summary>
	''' <returns>Matching records in table [DiscountReason]</returns>
	''' <remarks>
	'''This uses the provided parameters for or as the search criteria (string type parameters use LIKE instead of =).
	'''</remarks>
	Friend Shared Function GetRecordLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsDiscountReason
		Using tmTrace As New TraceObject()
			Try
				Dim liCtr As List(Of String) = New List(Of String)()
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
				Dim parameter As System.Data.SqlClient.SqlParameter
				For Each parameter In aspParams
					If Not parameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
					Else
						' A String value produces LIKE and any other value produces "=". Several
						' matches can come back.
						If TypeOf parameter.Value Is String Then
							liCtr.Add("[" & parameter.ParameterName.Trim("@"c) & "] LIKE " & parameter.ParameterName)
						Else
							liCtr.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
						End If
					End If
				Next

				If liCtr.Count > 0 Then
					strSql &= " WHERE " & Join(liCtr.ToArray(), " AND ")
				End If

				Using scmCmd As New System.Data.SqlClient.SqlCommand(strSql, scConnection)
					scmCmd.CommandTimeout = 60
					scmCmd.Parameters.AddRange(aspParams)
					Using sdaDA As New System.Data.SqlClient.SqlDataAdapter(scmCmd)
						Dim dsDs As New clsDsDiscountReason()
						sdaDA.Fill(dsDs, "DiscountReason")
						Return dsDs
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				Throw New ApplicationException("clsDbDiscountReason.GetRecord: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns the first row of the whole table, or Nothing when the table is empty. The query has
	''' no ORDER BY, so which row comes first is up to the server. The transaction is attached to
	''' the command because SqlClient rejects a command without it while the connection has a
	''' pending local transaction; Nothing is passed when there is none.
	''' </summary>
	Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDbDiscountReason.clsDrDiscountReason
		Using tmTrace As New TraceObject()
			Dim drlt As clsDbDiscountReason.clsDrDiscountReason = Nothing
			Try
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

				Using scmCmd As New SqlCommand(strSql, scConnection, stTransaction)
					scmCmd.CommandTimeout = 60
					Using sdaDA As New SqlDataAdapter(scmCmd)
						' The rows are filled straight into a typed clsDtDiscountReason table
						' instead of a dataset.
						Using dtTable As New clsDbDiscountReason.clsDtDiscountReason
							sdaDA.Fill(dtTable)
							If dtTable.Rows.Count > 0 Then
								' Only the first row is kept, and any further rows are ignored.
								drlt = dtTable.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				Throw New ApplicationException("clsDbDiscountReason.GetDataRow: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
			' The return sits after End Try, so it is only reached on success. drlt stays Nothing
			' when no row was read.
			Return drlt
		End Using
	End Function

	''' <summary>
	''' Builds the "=" conditions as in GetDataSet and runs them inside the given transaction. It
	''' returns the first matching row, or Nothing when none match.
	''' </summary>
	Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbDiscountReason.clsDrDiscountReason
		Using tmTrace As New TraceObject()
			Dim drlt As clsDbDiscountReason.clsDrDiscountReason = Nothing
			Try
				Dim liCtr As List(Of String) = New List(Of String)()
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
				Dim parameter As SqlParameter
				For Each parameter In aspParams
					If Not parameter.ParameterName.StartsWith("@") Then
						' This is wrapped by the general Catch below, like every other failure in
						' this method.
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
					Else
						liCtr.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
					End If
				Next

				If liCtr.Count > 0 Then
					strSql &= " WHERE " & Join(liCtr.ToArray(), " AND ")
				End If

				' Passing stTransaction lets the read see uncommitted changes made earlier in the
				' same transaction.
				Using scmCmd As New SqlCommand(strSql, scConnection, stTransaction)
					scmCmd.CommandTimeout = 60
					scmCmd.Parameters.AddRange(aspParams)
					Using sdaDA As New SqlDataAdapter(scmCmd)
						Using dtTable As New clsDbDiscountReason.clsDtDiscountReason
							sdaDA.Fill(dtTable)
							If dtTable.Rows.Count > 0 Then
								drlt = dtTable.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				Throw New ApplicationException("clsDbDiscountReason.GetDataRow: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
			Return drlt
		End Using
	End Function

	''' <summary>
	''' Builds LIKE conditions for String values and "=" for all others, then keeps only the first
	''' matching row. Because there is no ORDER BY, that row is whichever the server returns first.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbDiscountReason.clsDrDiscountReason
		Using tmTrace As New TraceObject()
			Dim drlt As clsDbDiscountReason.clsDrDiscountReason = Nothing
			Try
				Dim liCtr As List(Of String) = New List(Of String)()
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
				Dim parameter As SqlParameter
				For Each parameter In aspParams
					If Not parameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parameter.ParameterName)
					Else
						' A DBNull or Nothing value takes the "=" branch, because only a .NET
						' String counts here.
						If TypeOf parameter.Value Is String Then
							liCtr.Add("[" & parameter.ParameterName.Trim("@"c) & "] LIKE " & parameter.ParameterName)
						Else
							liCtr.Add("[" & parameter.ParameterName.Trim("@"c) & "] = " & parameter.ParameterName)
						End If
					End If
				Next

				If liCtr.Count > 0 Then
					strSql &= " WHERE " & Join(liCtr.ToArray(), " AND ")
				End If

				' The transaction is enlisted as in the other GetDataRow overloads.
				Using scmCmd As New SqlCommand(strSql, scConnection, stTransaction)
					scmCmd.CommandTimeout = 60
					scmCmd.Parameters.AddRange(aspParams)
					Using sdaDA As New SqlDataAdapter(scmCmd)
						Using dtTable As New clsDbDiscountReason.clsDtDiscountReason
							sdaDA.Fill(dtTable)
							If dtTable.Rows.Count > 0 Then
								' Any matches after the first are dropped.
								drlt = dtTable.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				Throw New ApplicationException("clsDbDiscountReason.GetDataRow: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
			Return drlt
		End Using
	End Function

	''' <summary>
	''' Reads by ID inside the given transaction and returns that row, or Nothing when the ID is not
	''' found.
	''' </summary>
	Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldDiscountResonID As Int64) As clsDbDiscountReason.clsDrDiscountReason
		Using tmTrace As New TraceObject()
			Dim drlt As clsDbDiscountReason.clsDrDiscountReason = Nothing
			Try
				'Create the query text
				Dim strSql As String = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] WHERE [fldDiscountResonID] = @fldDiscountResonID"

				Using scmCmd As New SqlCommand(strSql, scConnection, stTransaction)
					scmCmd.CommandTimeout = 60
					' The ID is sent as bigint because AddWithValue takes its type from the Int64
					' argument.
					scmCmd.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

					Using sdaDA As New SqlDataAdapter(scmCmd)
						Using dtTable As New clsDbDiscountReason.clsDtDiscountReason
							sdaDA.Fill(dtTable)
							' Zero rows leaves drlt as Nothing. If several rows shared an ID, only
							' the first would be kept.
							If dtTable.Rows.Count > 0 Then
								drlt = dtTable.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exThreadAbort As Threading.ThreadAbortException
				tmTrace.Exception(exThreadAbort)
				Throw
			Catch exp As Exception
				tmTrace.Exception(exp)
				Throw New ApplicationException("clsDbDiscountReason.GetDataRow: Error retrieving data from table ""DiscountReason"": " & exp.Message, exp)
			End Try
			' Callers must check for Nothing before using the row.
			Return drlt
		End Using
	End Function


#End Region ' Read



#End Region ' Methods


End Class
