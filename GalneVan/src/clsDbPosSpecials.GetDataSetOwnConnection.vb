' Reads rows of the PosSpecials table (SpecialID, SpecialName, SpecialTotal, SpecialEnabled) into
' a typed dataset, a typed data table or a single typed data row. The filtered overloads turn the
' name of each SqlParameter into a WHERE condition on the column of the same name and join the
' conditions with AND. The Like variants compare string values with LIKE, and the Sort variants
' append a caller-supplied ORDER BY. The GetDataSet and GetRecord families open and dispose their
' own connection from g_strConnectionString, whereas GetDataRow and GetDataTable run on a
' connection the caller passes in. Every method hands caught exceptions to a TraceObject, rethrows
' thread aborts unchanged, and wraps all other exceptions in an ApplicationException that carries
' a method name.
#Region "Imports"

Imports System.Data.SqlClient

#End Region ' Imports

Partial Public NotInheritable Class clsDbPosSpecials

#Region "Methods"

#Region "GetDataSet"

#Region "General"

	''' <summary>
	''' Get the dataset of specials.
	''' </summary>
	''' <param name="aspParams">The parameters.</param>
	Friend Shared Function GetDataSet( _
	 ByVal ParamArray aspParams() As SqlParameter _
	 ) As clsDsPosSpecials
		' Every exception caught below is passed to toThis.Exception before it leaves the method,
		' and the Using keeps the trace object alive for the whole call, including the Return.
		Using toThis As New modPerformance.TraceObject
			Dim dsReturnValue As clsDsPosSpecials
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strParamPairs As New List(Of String)

				' The column list is fixed, so the filter built below can only narrow the rows and
				' never changes which columns the dataset receives.
				strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

				' Each parameter becomes one equality condition on the column that shares its
				' name. For example, @SpecialName and @SpecialEnabled give [SpecialName] =
				' @SpecialName AND [SpecialEnabled] = @SpecialEnabled. An empty array adds
				' nothing, so the whole table is read.
				For Each spParam In aspParams
					' This check runs inside the Try, so its ApplicationException is caught below
					' and wrapped a second time with the table error prefix.
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Trim removes '@' from both ends of the name, so the bracketed text must be a
					' real column name, or SQL Server rejects the query when it runs.
					strParamPairs.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam

				' Joining with AND means every condition must hold, so an OR cannot be expressed
				' through these parameters.
				If 0 < strParamPairs.Count Then strSQL &= " WHERE " & Join(strParamPairs.ToArray, " AND ")

				' This method owns the connection. It is opened from g_strConnectionString and
				' disposed at End Using whether Fill succeeds or throws.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						' Allows 60 seconds instead of the ADO.NET default of 30.
						scCommand.CommandTimeout = 60
						' The caller's SqlParameter objects go into this command's collection
						' themselves. ADO.NET refuses to add a parameter that another command's
						' collection already holds, so each call needs fresh parameter objects.
						scCommand.Parameters.AddRange(aspParams)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsReturnValue = New clsDsPosSpecials

							' Rows are loaded into the dataset table named PosSpecials. When
							' nothing matches, that table is left empty and the method still
							' returns a dataset.
							sdaAdapter.Fill(dsReturnValue, "PosSpecials")
						End Using ' sdaAdapter
					End Using ' scCommand

					scConnection.Close()
				End Using ' scConnection
			Catch exThreadAbort As Threading.ThreadAbortException
				' A thread abort is logged and rethrown unchanged, so callers see the abort itself
				' rather than an ApplicationException wrapper.
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				' Any other failure, including the parameter name check above, is wrapped with the
				' original kept as InnerException. Callers that catch SqlException directly will
				' not see it at this level.
				Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			' This line is reached only when the Try completed, so dsReturnValue is always
			' assigned here.
			Return dsReturnValue
		End Using ' toThis
	End Function

	''' <summary>
	''' Get the dataset of specials.
	''' </summary>
	''' <param name="strOrderBy">The field ordering of the dataset.</param>
	''' <param name="aspParams">The parameters.</param>
	Friend Shared Function GetDataSetSort( _
	 ByVal strOrderBy As String _
	 , ByVal ParamArray aspParams() As SqlParameter _
	 ) As clsDsPosSpecials
		Using toThis As New modPerformance.TraceObject
			Dim dsReturnValue As clsDsPosSpecials
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strParamPairs As New List(Of String)

				strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

				' Builds the same AND-joined equality filter as GetDataSet, so any WHERE clause
				' always comes before the ORDER BY added next.
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					strParamPairs.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam

				' With no parameters the text reads SELECT ... FROM [PosSpecials] ORDER BY ..., so
				' the sort then applies to the whole table.
				If 0 < strParamPairs.Count Then strSQL &= " WHERE " & Join(strParamPairs.ToArray, " AND ")

				' strOrderBy is appended exactly as written, so it must be a valid column list
				' such as "[SpecialName] DESC".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Connection handling, timeout, parameter ownership and error wrapping match
				' GetDataSet; only the sort clause differs.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsReturnValue = New clsDsPosSpecials

							sdaAdapter.Fill(dsReturnValue, "PosSpecials")
						End Using ' sdaAdapter
					End Using ' scCommand

					scConnection.Close()
				End Using ' scConnection
			Catch exThreadAbort As Threading.ThreadAbortException
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			Return dsReturnValue
		End Using ' toThis
	End Function

#Region "Like"

	''' <summary>
	''' Get the dataset of specials.
	''' </summary>
	''' <param name="aspParams">The parameters.</param>
	Friend Shared Function GetDataSetLike( _
	 ByVal ParamArray aspParams() As SqlParameter _
	 ) As clsDsPosSpecials
		Using toThis As New modPerformance.TraceObject
			Dim dsReturnValue As clsDsPosSpecials
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strParamPairs As New List(Of String)

				strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

				' Builds the filter like GetDataSet, except that the operator for each column
				' depends on the runtime type of the parameter's value.
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' A String value selects LIKE and any other value selects =. For example,
					' @SpecialName = 'Lunch%' gives [SpecialName] LIKE @SpecialName, while
					' @SpecialEnabled = True gives [SpecialEnabled] = @SpecialEnabled. No
					' wildcards are added here, so a string without % or _ acts as a whole-value
					' match. A value of Nothing or DBNull is not a String and falls through to =.
					If TypeOf (spParam.Value) Is String Then _
						strParamPairs.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName) _
							Else strParamPairs.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam

				If 0 < strParamPairs.Count Then strSQL &= " WHERE " & Join(strParamPairs.ToArray, " AND ")

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsReturnValue = New clsDsPosSpecials

							' Rows load exactly as in GetDataSet; only the comparison operator for
							' string-valued parameters differs.
							sdaAdapter.Fill(dsReturnValue, "PosSpecials")
						End Using ' sdaAdapter
					End Using ' scCommand

					scConnection.Close()
				End Using ' scConnection
			Catch exThreadAbort As Threading.ThreadAbortException
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			Return dsReturnValue
		End Using ' toThis
	End Function

	''' <summary>
	''' Get the dataset of specials.
	''' </summary>
	''' <param name="strOrderBy">The field ordering of the dataset.</param>
	''' <param name="aspParams">The parameters.</param>
	Friend Shared Function GetDataSetLikeSort( _
	 ByVal strOrderBy As String _
	 , ByVal ParamArray aspParams() As SqlParameter _
	 ) As clsDsPosSpecials
		Using toThis As New modPerformance.TraceObject
			Dim dsReturnValue As clsDsPosSpecials
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strParamPairs As New List(Of String)

				strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Uses the same operator choice as GetDataSetLike: string values use LIKE and
					' all other values use =.
					If TypeOf (spParam.Value) Is String Then _
						strParamPairs.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName) _
							Else strParamPairs.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam

				If 0 < strParamPairs.Count Then strSQL &= " WHERE " & Join(strParamPairs.ToArray, " AND ")

				' An empty or Nothing strOrderBy yields ORDER BY (SELECT NULL), which SQL Server
				' accepts but which fixes no row order. Callers that need a stable order must name
				' columns.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsReturnValue = New clsDsPosSpecials

							sdaAdapter.Fill(dsReturnValue, "PosSpecials")
						End Using ' sdaAdapter
					End Using ' scCommand

					scConnection.Close()
				End Using ' scConnection
			Catch exThreadAbort As Threading.ThreadAbortException
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			Return dsReturnValue
		End Using ' toThis
	End Function

#End Region ' Like

#End Region ' General

#Region "PK"

	''' <summary>
	''' Get the dataset of specials.
	''' </summary>
	''' <param name="guidSpecialID">The SpecialID part of the primary key of the search record.</param>
	Friend Shared Function GetDataSet( _
	 ByVal guidSpecialID As Guid _
	 ) As clsDsPosSpecials
		Using toThis As New modPerformance.TraceObject
			Dim dsReturnValue As clsDsPosSpecials
			Try
				Dim strSQL As String

				' Fixed query on the key column only. The Guid is bound as a parameter rather than
				' concatenated into the text, and a Guid with no matching row leaves the
				' PosSpecials table empty.
				strSQL = _
				 "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
				 "FROM [PosSpecials] " & _
				 "WHERE [SpecialID] = @SpecialID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' AddWithValue infers a uniqueidentifier parameter from the Guid type. Its
						' name must match the @SpecialID used in the WHERE text above.
						scCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsReturnValue = New clsDsPosSpecials

							sdaAdapter.Fill(dsReturnValue, "PosSpecials")
						End Using ' sdaAdapter
					End Using ' scCommand

					scConnection.Close()
				End Using ' scConnection
			Catch exThreadAbort As Threading.ThreadAbortException
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			Return dsReturnValue
		End Using ' toThis
	End Function

	''' <summary>
	''' Get the dataset of specials.
	''' </summary>
	''' <param name="strOrderBy">The field ordering of the dataset.</param>
	''' <param name="guidSpecialID">The SpecialID part of the primary key of the search record.</param>
	Friend Shared Function GetDataSetSort( _
	 ByVal strOrderBy As String _
	 , ByVal guidSpecialID As Guid _
	 ) As clsDsPosSpecials
		Using toThis As New modPerformance.TraceObject
			Dim dsReturnValue As clsDsPosSpecials
			Try
				Dim strSQL As String

				' The WHERE text ends with a space so that ORDER BY can follow directly. A call
				' with a Guid argument binds to this overload, since the ParamArray overload
				' accepts only SqlParameter values.
				strSQL = _
				 "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
				 "FROM [PosSpecials] " & _
				 "WHERE [SpecialID] = @SpecialID " & _
				 "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsReturnValue = New clsDsPosSpecials

							sdaAdapter.Fill(dsReturnValue, "PosSpecials")
						End Using ' sdaAdapter
					End Using ' scCommand

					scConnection.Close()
				End Using ' scConnection
			Catch exThreadAbort As Threading.ThreadAbortException
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			Return dsReturnValue
		End Using ' toThis
	End Function

#End Region ' PK

#End Region ' GetDataSet

#Region "GetRecord"

	''' <summary>
	''' Get the dataset of the search record.
	''' </summary>
	''' <param name="guidSpecialID">The SpecialID part of the primary key of the search record.</param>
	Friend Shared Function GetRecord( _
	 ByVal guidSpecialID As Guid _
	 ) As clsDsPosSpecials
		Using toThis As New modPerformance.TraceObject
			Dim dsReturnValue As clsDsPosSpecials
			Try
				Dim strSQL As String

				' Builds the same query, parameter and connection handling as the GetDataSet
				' overload that takes a Guid. Only the method name in the wrapped error message
				' differs.
				strSQL = _
				 "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
				 "FROM [PosSpecials] " & _
				 "WHERE [SpecialID] = @SpecialID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsReturnValue = New clsDsPosSpecials

							sdaAdapter.Fill(dsReturnValue, "PosSpecials")
						End Using ' sdaAdapter
					End Using ' scCommand

					scConnection.Close()
				End Using ' scConnection
			Catch exThreadAbort As Threading.ThreadAbortException
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				Throw New ApplicationException("clsDbPosSpecials.GetRecord: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			Return dsReturnValue
		End Using ' toThis
	End Function

	''' <summary>
	''' Get the dataset of the search record.
	''' </summary>
	''' <param name="aspParams">The parameters of the search record.</param>
	Friend Shared Function GetRecord( _
	 ByVal ParamArray aspParams() As SqlParameter _
	 ) As clsDsPosSpecials
		Using toThis As New modPerformance.TraceObject
			Dim dsReturnValue As clsDsPosSpecials
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strParamPairs As New List(Of String)

				strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

				' Uses the equality filter from GetDataSet. Nothing limits the result to one row,
				' so every matching row is loaded into the dataset.
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					strParamPairs.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam

				If 0 < strParamPairs.Count Then strSQL &= " WHERE " & Join(strParamPairs.ToArray, " AND ")

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsReturnValue = New clsDsPosSpecials

							sdaAdapter.Fill(dsReturnValue, "PosSpecials")
						End Using ' sdaAdapter
					End Using ' scCommand

					scConnection.Close()
				End Using ' scConnection
			Catch exThreadAbort As Threading.ThreadAbortException
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				Throw New ApplicationException("clsDbPosSpecials.GetRecord: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			Return dsReturnValue
		End Using ' toThis
	End Function

#End Region ' GetRecord

#Region "GetRecordLike"

	''' <summary>
	''' Get the dataset of the search record.
	''' </summary>
	''' <param name="aspParams">The parameters of the search record.</param>
	Friend Shared Function GetRecordLike( _
	 ByVal ParamArray aspParams() As SqlParameter _
	 ) As clsDsPosSpecials
		Using toThis As New modPerformance.TraceObject
			Dim dsReturnValue As clsDsPosSpecials
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strParamPairs As New List(Of String)

				strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Applies the same LIKE-or-equals rule as GetDataSetLike. A pattern such as
					' 'A%' can match many rows, and all of them are returned.
					If TypeOf (spParam.Value) Is String Then _
						strParamPairs.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName) _
							Else strParamPairs.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam

				If 0 < strParamPairs.Count Then strSQL &= " WHERE " & Join(strParamPairs.ToArray, " AND ")

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsReturnValue = New clsDsPosSpecials

							sdaAdapter.Fill(dsReturnValue, "PosSpecials")
						End Using ' sdaAdapter
					End Using ' scCommand

					scConnection.Close()
				End Using ' scConnection
			Catch exThreadAbort As Threading.ThreadAbortException
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				Throw New ApplicationException("clsDbPosSpecials.GetRecord: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			Return dsReturnValue
		End Using ' toThis
	End Function

#End Region ' GetRecordLike

#Region "GetDataRow"

#Region "PK"

	''' <summary>
	''' Gets the datarow of the search record.
	''' </summary>
	''' <param name="scConnection">The SqlConnection.</param>
	''' <param name="guidSpecialID">The SpecialID part of the primary key of the search record.</param>
	Friend Shared Function GetDataRow( _
	 ByVal scConnection As SqlConnection _
	 , ByVal guidSpecialID As Guid _
	 ) As clsDrPosSpecials
		Using toThis As New modPerformance.TraceObject
			Dim drReturnValue As clsDrPosSpecials = Nothing
			Try
				Dim strSQL As String

				strSQL = _
				 "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] " & _
				 "FROM [PosSpecials] " & _
				 "WHERE [SpecialID] = @SpecialID"

				' Runs on the caller's connection and never disposes it. If the connection is
				' closed, Fill opens it for this query and closes it again; if it is already open,
				' it stays open.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtReturnValue As New clsDtPosSpecials
							' Without a table name, Fill loads the rows straight into the typed
							' data table.
							sdaAdapter.Fill(dtReturnValue)
							' When no row matches, drReturnValue stays Nothing, so callers must
							' test for Nothing rather than expect an exception.
							If 0 < dtReturnValue.Rows.Count Then
								drReturnValue = dtReturnValue.Rows(0)
							End If ' 0 < dtReturnValue.Rows.Count
						End Using ' dtReturnValue
					End Using ' sdaAdapter
				End Using ' scCommand
			Catch exThreadAbort As Threading.ThreadAbortException
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				Throw New ApplicationException("clsDbPosSpecials.GetDataRow: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			Return drReturnValue
		End Using ' toThis
	End Function

#End Region ' PK

	''' <summary>
	''' Gets the first datarow of specials.
	''' </summary>
	''' <param name="scConnection">The SqlConnection.</param>
	Friend Shared Function GetDataRow( _
	 ByVal scConnection As SqlConnection _
	 ) As clsDrPosSpecials
		Using toThis As New modPerformance.TraceObject
			Dim drReturnValue As clsDrPosSpecials = Nothing
			Try
				Dim strSQL As String

				' There is no filter and no ORDER BY, so the row returned is whichever one SQL
				' Server yields first, which can differ between calls. An empty table gives
				' Nothing.
				strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtReturnValue As New clsDtPosSpecials
							sdaAdapter.Fill(dtReturnValue)
							If 0 < dtReturnValue.Rows.Count Then
								drReturnValue = dtReturnValue.Rows(0)
							End If ' 0 < dtReturnValue.Rows.Count
						End Using ' dtReturnValue
					End Using ' sdaAdapter
				End Using ' scCommand
			Catch exThreadAbort As Threading.ThreadAbortException
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				Throw New ApplicationException("clsDbPosSpecials.GetDataRow: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			Return drReturnValue
		End Using ' toThis
	End Function

	''' <summary>
	''' Gets the datarow of the search record.
	''' </summary>
	''' <param name="scConnection">The SqlConnection.</param>
	''' <param name="aspParams">The parameters of the search record.</param>
	Friend Shared Function GetDataRow( _
	 ByVal scConnection As SqlConnection _
	 , ByVal ParamArray aspParams() As SqlParameter _
	 ) As clsDrPosSpecials
		Using toThis As New modPerformance.TraceObject
			Dim drReturnValue As clsDrPosSpecials = Nothing
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strParamPairs As New List(Of String)

				strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

				' Builds the equality filter as in GetDataSet. When several rows match, only the
				' first one read is kept and the rest are discarded.
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					strParamPairs.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam

				If 0 < strParamPairs.Count Then strSQL &= " WHERE " & Join(strParamPairs.ToArray, " AND ")

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' These parameters join this command's collection, so the same objects cannot
					' be passed to another command afterwards.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtReturnValue As New clsDtPosSpecials
							sdaAdapter.Fill(dtReturnValue)
							If 0 < dtReturnValue.Rows.Count Then
								drReturnValue = dtReturnValue.Rows(0)
							End If ' 0 < dtReturnValue.Rows.Count
						End Using ' dtReturnValue
					End Using ' sdaAdapter
				End Using ' scCommand
			Catch exThreadAbort As Threading.ThreadAbortException
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				Throw New ApplicationException("clsDbPosSpecials.GetDataRow: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			Return drReturnValue
		End Using ' toThis
	End Function

#Region "Like"

	''' <summary>
	''' Gets the datarow of the search record.
	''' </summary>
	''' <param name="scConnection">The SqlConnection.</param>
	''' <param name="aspParams">The parameters of the search record.</param>
	Friend Shared Function GetDataRowLike( _
	 ByVal scConnection As SqlConnection _
	 , ByVal ParamArray aspParams() As SqlParameter _
	 ) As clsDrPosSpecials
		Using toThis As New modPerformance.TraceObject
			Dim drReturnValue As clsDrPosSpecials = Nothing
			Try
				Dim strSQL As String
				Dim spParam As SqlParameter
				Dim strParamPairs As New List(Of String)

				strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' String values compare with LIKE and others with =, as in GetDataSetLike. A
					' pattern such as 'Lunch%' may match many rows, but only the first one read is
					' returned.
					If TypeOf (spParam.Value) Is String Then _
						strParamPairs.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName) _
							Else strParamPairs.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam

				If 0 < strParamPairs.Count Then strSQL &= " WHERE " & Join(strParamPairs.ToArray, " AND ")

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtReturnValue As New clsDtPosSpecials
							sdaAdapter.Fill(dtReturnValue)
							If 0 < dtReturnValue.Rows.Count Then
								drReturnValue = dtReturnValue.Rows(0)
							End If ' 0 < dtReturnValue.Rows.Count
						End Using ' dtReturnValue
					End Using ' sdaAdapter
				End Using ' scCommand
			Catch exThreadAbort As Threading.ThreadAbortException
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				Throw New ApplicationException("clsDbPosSpecials.GetDataRow: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			Return drReturnValue
		End Using ' toThis
	End Function

#End Region ' Like

#End Region ' GetDataRow

#Region "GetDataTable"

	''' <summary>
	''' Gets the datatable of specials.
	''' </summary>
	''' <param name="scConnection">The SqlConnection.</param>
	Friend Shared Function GetDataTable( _
	 ByVal scConnection As SqlConnection _
	 ) As clsDtPosSpecials
		Using toThis As New modPerformance.TraceObject
			Dim dtReturnValue As clsDtPosSpecials
			Try
				Dim strSQL As String

				' Reads the whole table with no filter or sort, on the caller's connection as in
				' GetDataRow. Fill opens and closes that connection only if it arrives closed.
				strSQL = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60

					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dtReturnValue = New clsDtPosSpecials

						' A new table is created on every call, so an empty PosSpecials table
						' gives an empty data table rather than Nothing.
						sdaAdapter.Fill(dtReturnValue)
					End Using ' sdaAdapter
				End Using ' scCommand
			Catch exThreadAbort As Threading.ThreadAbortException
				toThis.Exception(exThreadAbort)
				Throw
			Catch exError As Exception
				toThis.Exception(exError)
				Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & exError.Message, exError)
			End Try

			' This line is reached only when the Try completed, since every failure above leaves
			' by Throw, so dtReturnValue is always assigned here.
			Return dtReturnValue
		End Using ' toThis
	End Function

#End Region ' GetDataTable

#End Region ' Methods

End Class ' clsDbPosSpecials
