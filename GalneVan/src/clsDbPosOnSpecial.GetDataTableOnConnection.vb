' Reads rows of the PosOnSpecial table over a SqlConnection supplied by the caller, always
' selecting the same seven columns. Each method builds one SELECT statement. Depending on the
' method, it adds a filter built from caller parameters (equality, or LIKE for string values), a
' filter on ID, and/or an ORDER BY taken from caller text. A SqlDataAdapter then fills a new typed
' table (clsDtPosOnSpecial) or typed data set (clsDsPosOnSpecial), which is returned. No method
' here opens or closes the connection: Fill opens a closed connection for the read and closes it
' again, and leaves an already open one open. Each method runs inside a modPerformance.TraceObject
' and reports any failure to it; every error except a thread abort is rethrown as an
' ApplicationException that keeps the original as its inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosOnSpecial

#Region " GetDataTable routines "

	''' <summary>
	''' Returns every row of the table, with no filter and no ORDER BY, so row order is whatever the
	''' server produces; an empty table gives an empty clsDtPosOnSpecial, not Nothing.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosOnSpecial

		' The trace object spans the whole call, so it is disposed whether the method returns or
		' throws, and in the failure path Exception is called on it before that disposal.
		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Const strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
				Using scmdDb As New SqlCommand(strSQL, scConnection)
					' Sixty seconds, twice the SqlCommand default of 30, before the read gives up
					' with a timeout error that the general Catch wraps.
					scmdDb.CommandTimeout = 60

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dtResults = New clsDtPosOnSpecial
						' Fill matches result columns to the typed table's columns by name; the
						' adapter and command are disposed on return, but dtResults is not, so the
						' caller owns it.
						sdaDb.Fill(dtResults)

						Return dtResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				' A thread abort is reported and rethrown as itself, so callers see the abort
				' rather than an ApplicationException; the runtime would re-raise it at the end of
				' the Catch in any case.
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				' Any other failure, such as a SqlException or a timeout, becomes an
				' ApplicationException whose message puts the table name before the original text.
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Same read as the unfiltered overload, plus an ORDER BY from strOrderBy. When strOrderBy is
	''' Nothing or empty, "(SELECT NULL)" takes its place: SQL Server needs an expression after
	''' ORDER BY, and this constant one leaves the order unspecified.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosOnSpecial

		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Const strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] ORDER BY "
				' strOrderBy goes in as SQL text and must be an ORDER BY list.
				Using scmdDb As New SqlCommand(strSQL & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection)
					scmdDb.CommandTimeout = 60

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dtResults = New clsDtPosOnSpecial
						sdaDb.Fill(dtResults)

						Return dtResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDtPosOnSpecial

		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Dim astrConditions As New List(Of String)

				' Construct SQL
				Dim strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"

				' Create WHERE condition based on parameters
				For Each cmdParam In aspParams
					' This throw happens inside the Try, so the caller gets it wrapped by the
					' general Catch, with the "Error retrieving data" prefix before this message.
					If Not cmdParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & cmdParam.ParameterName)
					' Trim removes '@' from both ends, so "@DateStart" names the column
					' [DateStart]. The column text comes straight from the name, so it must match
					' a real column of PosOnSpecial or the server rejects the query.
					astrConditions.Add("[" & cmdParam.ParameterName.Trim("@"c) & "] = " & cmdParam.ParameterName)
				Next

				' Add condition to SQL statement if required
				If astrConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrConditions.ToArray, " AND ")

				Using scmdDb As New SqlCommand(strSQL, scConnection)
					scmdDb.CommandTimeout = 60
					' The same objects supply the values for the placeholders written into the
					' WHERE text. A SqlParameter already held by one command's collection cannot
					' be added to another, so passing the same instances to a second call fails.
					scmdDb.Parameters.AddRange(aspParams)

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dtResults = New clsDtPosOnSpecial
						sdaDb.Fill(dtResults)

						Return dtResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDtPosOnSpecial

		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Dim astrConditions As New List(Of String)

				' Construct SQL
				Dim strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"

				' Create WHERE condition based on parameters
				For Each cmdParam In aspParams
					If Not cmdParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & cmdParam.ParameterName)
					' Conditions are later joined only with AND, so a row must satisfy every
					' parameter; this overload cannot express OR.
					astrConditions.Add("[" & cmdParam.ParameterName.Trim("@"c) & "] = " & cmdParam.ParameterName)
				Next

				' Add condition to SQL statement if required
				If astrConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrConditions.ToArray, " AND ")

				' Appended last, as raw SQL text after any WHERE clause. strOrderBy must be a
				' valid ORDER BY list, such as "[DateStart] DESC".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdDb As New SqlCommand(strSQL, scConnection)
					scmdDb.CommandTimeout = 60
					scmdDb.Parameters.AddRange(aspParams)

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dtResults = New clsDtPosOnSpecial
						sdaDb.Fill(dtResults)

						Return dtResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDtPosOnSpecial

		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Dim astrConditions As New List(Of String)

				' Construct SQL
				Dim strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"

				' Create WHERE condition based on parameters
				For Each cmdParam In aspParams
					If Not cmdParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & cmdParam.ParameterName)
					' The test is on the runtime type of Value, not on SqlDbType, so a string
					' value given for a date or number column also gets LIKE.
					If TypeOf cmdParam.Value Is String Then
						astrConditions.Add("[" & cmdParam.ParameterName.Trim("@"c) & "] LIKE " & cmdParam.ParameterName)
					Else
						' A Nothing or DBNull value also lands here, and "= NULL" matches no rows
						' under the default ANSI_NULLS setting.
						astrConditions.Add("[" & cmdParam.ParameterName.Trim("@"c) & "] = " & cmdParam.ParameterName)
					End If
				Next

				' Add condition to SQL statement if required
				If astrConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrConditions.ToArray, " AND ")

				Using scmdDb As New SqlCommand(strSQL, scConnection)
					scmdDb.CommandTimeout = 60
					scmdDb.Parameters.AddRange(aspParams)

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dtResults = New clsDtPosOnSpecial
						sdaDb.Fill(dtResults)

						Return dtResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDtPosOnSpecial

		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Dim astrConditions As New List(Of String)

				' Construct SQL
				Dim strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"

				' Create WHERE condition based on parameters
				For Each cmdParam In aspParams
					If Not cmdParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & cmdParam.ParameterName)
					If TypeOf cmdParam.Value Is String Then
						astrConditions.Add("[" & cmdParam.ParameterName.Trim("@"c) & "] LIKE " & cmdParam.ParameterName)
					Else
						astrConditions.Add("[" & cmdParam.ParameterName.Trim("@"c) & "] = " & cmdParam.ParameterName)
					End If
				Next

				' Add condition to SQL statement if required
				If astrConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrConditions.ToArray, " AND ")

				' ORDER BY must follow WHERE, so it is appended only once every condition is in;
				' strOrderBy is raw SQL text here too, not a parameter.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdDb As New SqlCommand(strSQL, scConnection)
					scmdDb.CommandTimeout = 60
					scmdDb.Parameters.AddRange(aspParams)

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dtResults = New clsDtPosOnSpecial
						sdaDb.Fill(dtResults)

						Return dtResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Reads rows whose ID equals intID; the table comes back empty when none match. Passing an
	''' Integer as the second argument binds here rather than to the ParamArray overload, since an
	''' Integer is not a SqlParameter.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal intID As Integer) As clsDtPosOnSpecial

		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Const strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] WHERE [ID] = @ID"
				Using scmdDb As New SqlCommand(strSQL, scConnection)
					scmdDb.CommandTimeout = 60
					' AddWithValue infers SqlDbType.Int from the Integer, so the value is sent
					' typed rather than as text.
					scmdDb.Parameters.AddWithValue("@ID", intID)

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dtResults = New clsDtPosOnSpecial
						sdaDb.Fill(dtResults)

						Return dtResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' ID filter with the caller's ordering; the order matters only when more than one row carries
	''' that ID.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intID As Integer) As clsDtPosOnSpecial

		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Const strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] WHERE [ID] = @ID ORDER BY "
				' The constant already ends in "ORDER BY ", so strOrderBy must hold only the list
				' of sort expressions.
				Using scmdDb As New SqlCommand(strSQL & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection)
					scmdDb.CommandTimeout = 60
					scmdDb.Parameters.AddWithValue("@ID", intID)

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dtResults = New clsDtPosOnSpecial
						sdaDb.Fill(dtResults)

						Return dtResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

#End Region

#Region " GetDataSet routines "

	''' <summary>
	''' Same query as the unfiltered GetDataTable, but the rows go into a new clsDsPosOnSpecial for
	''' callers that need a data set rather than a bare table.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosOnSpecial

		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Const strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
				Using scmdDb As New SqlCommand(strSQL, scConnection)
					scmdDb.CommandTimeout = 60

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dsResults = New clsDsPosOnSpecial
						' Fill writes into the data set table named "PosOnSpecial", creating it if
						' the data set has none by that name; every method in this region uses
						' that name, so callers find the rows in the same place.
						sdaDb.Fill(dsResults, "PosOnSpecial")

						Return dsResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				' The prefix names GetDataSet, so failures from this region can be told apart from
				' the GetDataTable ones.
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Unfiltered read with the caller's ordering, returned as a data set; an empty strOrderBy
	''' again falls back to (SELECT NULL).
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsPosOnSpecial

		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Const strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] ORDER BY "
				Using scmdDb As New SqlCommand(strSQL & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection)
					scmdDb.CommandTimeout = 60

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dsResults = New clsDsPosOnSpecial
						sdaDb.Fill(dsResults, "PosOnSpecial")

						Return dsResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsPosOnSpecial

		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Dim astrConditions As New List(Of String)

				' Construct SQL
				Dim strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"

				' Create WHERE condition based on parameters
				For Each cmdParam In aspParams
					If Not cmdParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & cmdParam.ParameterName)
					' One condition per parameter, in the order the parameters were passed; that
					' order decides only the text of the WHERE clause, not the result.
					astrConditions.Add("[" & cmdParam.ParameterName.Trim("@"c) & "] = " & cmdParam.ParameterName)
				Next

				' Add condition to SQL statement if required
				If astrConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrConditions.ToArray, " AND ")

				Using scmdDb As New SqlCommand(strSQL, scConnection)
					scmdDb.CommandTimeout = 60
					scmdDb.Parameters.AddRange(aspParams)

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dsResults = New clsDsPosOnSpecial
						sdaDb.Fill(dsResults, "PosOnSpecial")

						Return dsResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Parameter filter, then the caller's ordering, returned as a data set.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsPosOnSpecial

		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Dim astrConditions As New List(Of String)

				' Construct SQL
				Dim strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"

				' Create WHERE condition based on parameters
				For Each cmdParam In aspParams
					If Not cmdParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & cmdParam.ParameterName)
					astrConditions.Add("[" & cmdParam.ParameterName.Trim("@"c) & "] = " & cmdParam.ParameterName)
				Next

				' Add condition to SQL statement if required
				If astrConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrConditions.ToArray, " AND ")

				' (SELECT NULL) keeps the statement valid when no order is given, without imposing
				' one.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdDb As New SqlCommand(strSQL, scConnection)
					scmdDb.CommandTimeout = 60
					scmdDb.Parameters.AddRange(aspParams)

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dsResults = New clsDsPosOnSpecial
						sdaDb.Fill(dsResults, "PosOnSpecial")

						Return dsResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' LIKE for string values and = for all others, as in GetDataTableLike, with the rows placed in
	''' the data set table.
	''' </summary>
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsPosOnSpecial

		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Dim astrConditions As New List(Of String)

				' Construct SQL
				Dim strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"

				' Create WHERE condition based on parameters
				For Each cmdParam In aspParams
					If Not cmdParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & cmdParam.ParameterName)
					If TypeOf cmdParam.Value Is String Then
						' %, _ and [ in a string value are LIKE pattern characters, so a value
						' containing them can match more than its literal text.
						astrConditions.Add("[" & cmdParam.ParameterName.Trim("@"c) & "] LIKE " & cmdParam.ParameterName)
					Else
						astrConditions.Add("[" & cmdParam.ParameterName.Trim("@"c) & "] = " & cmdParam.ParameterName)
					End If
				Next

				' Add condition to SQL statement if required
				If astrConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrConditions.ToArray, " AND ")

				Using scmdDb As New SqlCommand(strSQL, scConnection)
					scmdDb.CommandTimeout = 60
					scmdDb.Parameters.AddRange(aspParams)

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dsResults = New clsDsPosOnSpecial
						sdaDb.Fill(dsResults, "PosOnSpecial")

						Return dsResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

	''' <summary>
	''' Combines the LIKE/equality filter, the caller's ordering and a data set result; with no
	''' parameters and an empty strOrderBy it returns every row in unspecified order.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter()) As clsDsPosOnSpecial

		Using objPerfTrace As New modPerformance.TraceObject
			Try
				Dim astrConditions As New List(Of String)

				' Construct SQL
				Dim strSQL = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"

				' Create WHERE condition based on parameters
				For Each cmdParam In aspParams
					If Not cmdParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & cmdParam.ParameterName)
					If TypeOf cmdParam.Value Is String Then
						astrConditions.Add("[" & cmdParam.ParameterName.Trim("@"c) & "] LIKE " & cmdParam.ParameterName)
					Else
						astrConditions.Add("[" & cmdParam.ParameterName.Trim("@"c) & "] = " & cmdParam.ParameterName)
					End If
				Next

				' Add condition to SQL statement if required
				If astrConditions.Count > 0 Then strSQL &= " WHERE " & Join(astrConditions.ToArray, " AND ")

				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdDb As New SqlCommand(strSQL, scConnection)
					scmdDb.CommandTimeout = 60
					scmdDb.Parameters.AddRange(aspParams)

					Using sdaDb As New SqlDataAdapter(scmdDb)
						Dim dsResults = New clsDsPosOnSpecial
						' Each call creates a new data set, so results from earlier calls are
						' never merged into this one.
						sdaDb.Fill(dsResults, "PosOnSpecial")

						Return dsResults
					End Using
				End Using
			Catch tex As System.Threading.ThreadAbortException
				objPerfTrace.Exception(tex)
				Throw
			Catch ex As Exception
				objPerfTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
			End Try
		End Using

	End Function

#End Region

End Class
