Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPayments

	''' <summary>
	''' Returns strongly typed data set containing records from table Payments
	''' which match the specified like criteria and orders the records according to
	''' the specified sort criteria in the strOrderBy parameter.
	''' </summary>
	''' <param name="strOrderBy">Specifies order of records e.g. "Field1, Field2 DESC"</param>
	''' <param name="aspParams">Like comparison sql parameters</param>
	''' <returns>clsDsPayments</returns>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPayments
		' mpt is disposed when the method exits and sees every exception before it leaves the
		' method.
		Using mpt As New modPerformance.TraceObject
			Dim ds As clsDsPayments
			Try
				' Build the select statement, including all like parameters in the where clause.
				Dim alstrWhere As New List(Of String)
				Dim strSelect As String = _
				 "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' Only String values are compared with LIKE, so "%" and "_" in them act as
					' wildcards. For example, "Card%" matches both "Card" and "Cardholder". Any
					' other value type, such as a Boolean for fldPaymentActive, is compared with
					' "=".
					If TypeOf sp.Value Is String Then
						' The parameter name doubles as the column name: "@fldPaymentDescription"
						' filters on [fldPaymentDescription]. Trim removes "@" from both ends, so
						' the rest of the name must be an existing column, or SQL Server rejects
						' the query.
						alstrWhere.Add("[" & sp.ParameterName.Trim(New [Char]() {"@"c}) & "] LIKE " & sp.ParameterName)
					Else
						alstrWhere.Add("[" & sp.ParameterName.Trim(New [Char]() {"@"c}) & "] = " & sp.ParameterName)
					End If
				Next

				' With no parameters there is no WHERE clause, and every row in Payments is
				' returned. Conditions are joined with AND, so a row must satisfy every parameter.
				If alstrWhere.Count > 0 Then strSelect &= " WHERE " & Join(alstrWhere.ToArray, " AND ")
				' The sort text is appended to the SQL without quoting. Only comma-separated names
				' made of letters, digits, underscores, dots and brackets pass, each optionally
				' followed by ASC or DESC. "fldPaymentDescription, fldPaymentID DESC" passes. A
				' null or empty order, a semicolon, a quote or parentheses throw.
				If Not Regex.IsMatch(If(strOrderBy, ""), "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then _
				 Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				strSelect &= " ORDER BY " & strOrderBy

				' Retrieve data from database
				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cm As New SqlCommand(strSelect, cn)
						' Sixty seconds, double the SqlCommand default of 30.
						cm.CommandTimeout = 60
						' A SqlParameter can belong to only one command's parameter collection.
						' Callers must pass new parameter instances on each call, because reusing
						' the ones from an earlier call throws.
						cm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(cm)
							ds = New clsDsPayments
							' Naming the source table puts the rows into the data set's Payments
							' table. Without the name, the adapter would add a new table called
							' Table.
							da.Fill(ds, "Payments")
						End Using
					End Using
					cn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				' The invalid-sort ApplicationException is raised inside this Try as well. Callers
				' therefore receive it wrapped here, with this message prefix and the original as
				' InnerException.
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function

	'''-----------------------------------------------------------------------------------------------------------------
	''' <summary>
	''' Returns strongly typed data set containing records from table Payments
	''' </summary>
	''' <param name="lngfldPaymentID">fldPaymentID</param>
	''' <returns>clsDsPayments</returns>
	Friend Shared Function GetDataSet(ByVal lngfldPaymentID As Long) As clsDsPayments
		Using mpt As New modPerformance.TraceObject
			Dim ds As clsDsPayments
			Try
				' Build the select statement, including all columns..
				Dim strSelect As String = _
				 "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"

				' Retrieve data from database
				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cm As New SqlCommand(strSelect, cn)
						cm.CommandTimeout = 60
						' AddWithValue infers the type from the Long, so the ID is sent as bigint.
						cm.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
						Using da As New SqlDataAdapter(cm)
							ds = New clsDsPayments
							da.Fill(ds, "Payments")
						End Using
					End Using
					cn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function
	'''-----------------------------------------------------------------------------------------------------------------
	''' <summary>
	''' Returns strongly typed data set containing records from table Payments
	''' </summary>
	''' <param name="strOrderBy">Specifies order of records e.g. "Field1, Field2 DESC"</param>
	''' <param name="lngfldPaymentID">fldPaymentID</param>
	''' <returns>clsDsPayments</returns>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal lngfldPaymentID As Long) As clsDsPayments
		Using mpt As New modPerformance.TraceObject
			Dim ds As clsDsPayments
			Try
				If Not Regex.IsMatch(If(strOrderBy, ""), "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then _
				 Throw New ApplicationException("Invalid sort order: " & strOrderBy)

				' Build the select statement, including all columns..
				Dim strSelect As String = _
				 "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID" & _
				 " ORDER BY " & strOrderBy

				' Retrieve data from database
				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cm As New SqlCommand(strSelect, cn)
						cm.CommandTimeout = 60
						cm.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
						Using da As New SqlDataAdapter(cm)
							ds = New clsDsPayments
							da.Fill(ds, "Payments")
						End Using
					End Using
					cn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function

	''' <summary>
	''' Same query and result as GetDataSet(Long): a data set holding the matching rows, empty when
	''' no row has this ID.
	''' </summary>
	Friend Shared Function GetRecord(ByVal lngfldPaymentID As Long) As clsDsPayments
		Using mpt As New modPerformance.TraceObject
			Dim ds As clsDsPayments
			Try
				' Build the select statement, including all columns.
				Dim strSelect As String = _
				 "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"

				' Retrieve data from database
				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cm As New SqlCommand(strSelect, cn)
						cm.CommandTimeout = 60
						cm.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
						Using da As New SqlDataAdapter(cm)
							ds = New clsDsPayments
							da.Fill(ds, "Payments")
						End Using
					End Using
					cn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetRecord: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function
	''' <summary>
	''' Returns strongly typed data set containing records from table Payments
	''' which match the specified parameter criteria. This overload allows the 
	''' caller to specify zero or more search conditions for any fields in the 
	''' query using sql parameters.
	''' </summary>
	''' <param name="aspParams">Sql parameters used in the where clause.</param>
	''' <returns>clsDsPayments</returns>
	Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPayments
		Using mpt As New modPerformance.TraceObject
			Dim ds As clsDsPayments
			Try
				' Build the select statement, including all parameters specified in the parameters array.
				Dim alstrWhere As New List(Of String)
				Dim strSelect As String =
					"SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"

				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' Every type is matched exactly, strings included, so wildcards have no effect
					' here. GetRecordLike handles patterns.
					alstrWhere.Add("[" & sp.ParameterName.Trim(New [Char]() {"@"c}) & "] = " & sp.ParameterName)
				Next
				If alstrWhere.Count > 0 Then strSelect &= " WHERE " & Join(alstrWhere.ToArray, " AND ")

				' Retrieve data from database
				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cm As New SqlCommand(strSelect, cn)
						cm.CommandTimeout = 60
						cm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(cm)
							ds = New clsDsPayments
							da.Fill(ds, "Payments")
						End Using
					End Using
					cn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetRecord: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function
	''' <summary>
	''' Returns strongly typed data set containing records from table Payments
	''' that match the specified like criteria for all appropriate parameters.
	''' </summary>
	''' <param name="aspParams">Like comparison sql parameters</param>
	''' <returns>clsDsPayments</returns>
	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPayments
		Using mpt As New modPerformance.TraceObject
			Dim ds As clsDsPayments
			Try
				' Build the select statement, including all parameters specified in the parameters array.
				Dim alstrWhere As New List(Of String)
				Dim strSelect As String =
					"SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"

				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					If TypeOf sp.Value Is String Then
						alstrWhere.Add("[" & sp.ParameterName.Trim(New [Char]() {"@"c}) & "] LIKE " & sp.ParameterName)
					Else
						' A DBNull value produces "= @name", which matches no rows while
						' ANSI_NULLS is on. NULL columns cannot be found this way.
						alstrWhere.Add("[" & sp.ParameterName.Trim(New [Char]() {"@"c}) & "] = " & sp.ParameterName)
					End If
				Next
				If alstrWhere.Count > 0 Then strSelect &= " WHERE " & Join(alstrWhere.ToArray, " AND ")

				' Retrieve data from database
				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()
					Using cm As New SqlCommand(strSelect, cn)
						cm.CommandTimeout = 60
						cm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(cm)
							ds = New clsDsPayments
							da.Fill(ds, "Payments")
						End Using
					End Using
					cn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetRecord: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function

	''' <summary>
	''' Returns the first row of the whole table, or Nothing when the table is empty. With no ORDER
	''' BY, the database decides which row comes first. The caller owns scConnection, and it is not
	''' disposed here.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPayments
		Using mpt As New modPerformance.TraceObject
			Dim rtn As clsDrPayments = Nothing
			Try
				' Build the select statement, including all columns.
				Dim strSelect As String = _
				 "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"

				' Retrieve data from database
				Using cm As New SqlCommand(strSelect, scConnection)
					cm.CommandTimeout = 60
					Using da As New SqlDataAdapter(cm)
						Using dt As clsDtPayments = New clsDtPayments
							' Fill opens scConnection if it is closed and closes it again
							' afterwards. An already open connection is left open.
							da.Fill(dt)
							' An empty result gives Nothing rather than an exception.
							If dt.Rows.Count > 0 Then rtn = dt.Rows(0)
						End Using
					End Using
				End Using		' Using cm As New SqlCommand(strSelect, scConnection)
			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataRow: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return rtn
		End Using
	End Function
	''' <summary>
	''' Returns the first strongly typed table record from table Payments
	''' which matches the specfied criteria. This overload allows the
	''' caller to specify zero or more search conditions for any field using
	''' sql parameters.
	''' </summary>
	''' <param name="aspParams">Sql parameters used in the where clause.</param>
	''' <returns>clsDrPayments</returns>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPayments
		Using mpt As New modPerformance.TraceObject
			Dim rtn As clsDrPayments = Nothing
			Try
				' Build the select statement, including all parameters specified in the parameters array.
				Dim alstrWhere As New List(Of String)
				Dim strSelect As String =
				"SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"

				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					alstrWhere.Add("[" & sp.ParameterName.Trim(New [Char]() {"@"c}) & "] = " & sp.ParameterName)
				Next
				If alstrWhere.Count > 0 Then strSelect &= " WHERE " & Join(alstrWhere.ToArray, " AND ")

				' Retrieve data from database
				Using cm As New SqlCommand(strSelect, scConnection)
					cm.CommandTimeout = 60
					cm.Parameters.AddRange(aspParams)
					Using da As New SqlDataAdapter(cm)
						Using dt As clsDtPayments = New clsDtPayments
							da.Fill(dt)
							' Only the first matching row is returned. Without ORDER BY, which one
							' that is when several match is up to the database.
							If dt.Rows.Count > 0 Then rtn = dt.Rows(0)
						End Using
					End Using
				End Using		' Using cm As New SqlCommand(strSelect, scConnection)

			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataRow: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return rtn
		End Using

	End Function
	''' <summary>
	''' Returns the first strongly typed table record from table Payments
	''' which matches the specfied like criteria for all specified parameters.
	''' </summary>
	''' <param name="aspParams">Like comparison sql parameters</param>
	''' <returns>clsDrPayments</returns>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPayments
		Using mpt As New modPerformance.TraceObject
			Dim rtn As clsDrPayments = Nothing
			Try
				' Build the select statement, including all parameters specified in the parameters array.
				Dim alstrWhere As New List(Of String)
				Dim strSelect As String =
				 "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					If TypeOf sp.Value Is String Then
						alstrWhere.Add("[" & sp.ParameterName.Trim(New [Char]() {"@"c}) & "] LIKE " & sp.ParameterName)
					Else
						alstrWhere.Add("[" & sp.ParameterName.Trim(New [Char]() {"@"c}) & "] = " & sp.ParameterName)
					End If
				Next
				If alstrWhere.Count > 0 Then strSelect &= " WHERE " & Join(alstrWhere.ToArray, " AND ")

				' Retrieve data from database
				Using cm As New SqlCommand(strSelect, scConnection)
					cm.CommandTimeout = 60
					cm.Parameters.AddRange(aspParams)
					Using da As New SqlDataAdapter(cm)
						Using dt As clsDtPayments = New clsDtPayments
							da.Fill(dt)
							' A LIKE pattern can match many rows, but only the first one returned
							' comes back.
							If dt.Rows.Count > 0 Then rtn = dt.Rows(0)
						End Using
					End Using
				End Using		' Using cm As New SqlCommand(strSelect, scConnection)

			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataRow: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return rtn
		End Using
	End Function

	''' <summary>
	''' Looks up by ID on the caller's connection and returns the matching row, or Nothing when none
	''' exists.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal lngfldPaymentID As Long) As clsDrPayments
		Using mpt As New modPerformance.TraceObject
			Dim rtn As clsDrPayments = Nothing
			Try
				' Build the select statement, including all columns.
				Dim strSelect As String = _
				 "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"

				' Retrieve data from database
				Using cm As New SqlCommand(strSelect, scConnection)
					cm.CommandTimeout = 60
					cm.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
					Using da As New SqlDataAdapter(cm)
						Using dt As clsDtPayments = New clsDtPayments
							da.Fill(dt)
							If dt.Rows.Count > 0 Then rtn = dt.Rows(0)
						End Using
					End Using
				End Using		' Using cm As New SqlCommand(strSelect, scConnection)
			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataRow: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return rtn
		End Using
	End Function

	''' <summary>
	''' Returns every row of Payments, unsorted, in a new table. The caller's connection is left in
	''' the state Fill found it.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPayments
		Using mpt As New modPerformance.TraceObject
			Dim dt As clsDtPayments
			Try
				' Build the select statement, including all columns.
				Dim strSelect As String = _
				 "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"

				' Retrieve data from database
				Using cm As New SqlCommand(strSelect, scConnection)
					cm.CommandTimeout = 60
					Using da As New SqlDataAdapter(cm)
						dt = New clsDtPayments
						da.Fill(dt)
					End Using
				End Using		' Using cm As New SqlCommand(strSelect, scConnection)
			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dt
		End Using
	End Function
	'''-----------------------------------------------------------------------------------------------------------------
	''' <summary>
	''' Returns strongly typed data table containing records from table Payments
	''' </summary>
	''' <param name="strOrderBy">Specifies order of records e.g. "Field1, Field2 DESC"</param>
	''' <returns>clsDtPayments</returns>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPayments
		Using mpt As New modPerformance.TraceObject
			Dim dt As clsDtPayments
			Try
				' A null or empty order is rejected, so a caller wanting unsorted rows must use
				' GetDataTable instead.
				If Not Regex.IsMatch(If(strOrderBy, ""), "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then _
				 Throw New ApplicationException("Invalid sort order: " & strOrderBy)

				' Build the select statement, including all columns.
				Dim strSelect As String = _
				 "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]" & _
				 " ORDER BY " & strOrderBy

				' Retrieve data from database
				Using cm As New SqlCommand(strSelect, scConnection)
					cm.CommandTimeout = 60
					Using da As New SqlDataAdapter(cm)
						dt = New clsDtPayments
						da.Fill(dt)
					End Using
				End Using		' Using cm As New SqlCommand(strSelect, scConnection)
			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dt
		End Using
	End Function

	''' <summary>
	''' Filters by exact match on the caller's connection. Each parameter name without "@" selects
	''' the column, and all conditions must hold.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPayments
		Using mpt As New modPerformance.TraceObject
			Dim dt As clsDtPayments
			Try
				' Build the select statement, including all parameters specified in the parameters array.
				Dim alstrWhere As New List(Of String)
				Dim strSelect As String =
				  "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					alstrWhere.Add("[" & sp.ParameterName.Trim(New [Char]() {"@"c}) & "] = " & sp.ParameterName)
				Next
				If alstrWhere.Count > 0 Then strSelect &= " WHERE " & Join(alstrWhere.ToArray, " AND ")

				' Retrieve data from database
				Using cm As New SqlCommand(strSelect, scConnection)
					cm.CommandTimeout = 60
					cm.Parameters.AddRange(aspParams)
					Using da As New SqlDataAdapter(cm)
						dt = New clsDtPayments
						da.Fill(dt)
					End Using
				End Using		' Using cm As New SqlCommand(strSelect, scConnection)
			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dt
		End Using
	End Function
	''' <summary>
	''' Returns strongly typed data table containing records from table Payments
	''' which match the specified parameter criteria. Records are sorted according
	''' to the strOrderBy parameter.
	''' </summary>
	''' <param name="strOrderBy">Specifies order of records e.g. "Field1, Field2 DESC"</param>
	''' <param name="aspParams">Sql parameters used in the where clause.</param>
	''' <returns>clsDtPayments</returns>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPayments
		Using mpt As New modPerformance.TraceObject
			Dim dt As clsDtPayments
			Try
				' Build the select statement, including all parameters specified in the parameters array.
				Dim alstrWhere As New List(Of String)
				Dim strSelect As String =
				 "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					alstrWhere.Add("[" & sp.ParameterName.Trim(New [Char]() {"@"c}) & "] = " & sp.ParameterName)
				Next
				If alstrWhere.Count > 0 Then strSelect &= " WHERE " & Join(alstrWhere.ToArray, " AND ")

				' Checked after the WHERE clause is built but before any database call, so a
				' rejected order never reaches the server.
				If Not Regex.IsMatch(If(strOrderBy, ""), "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then _
				 Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				strSelect &= " ORDER BY " & strOrderBy

				' Retrieve data from database
				Using cm As New SqlCommand(strSelect, scConnection)
					cm.CommandTimeout = 60
					cm.Parameters.AddRange(aspParams)
					Using da As New SqlDataAdapter(cm)
						dt = New clsDtPayments
						da.Fill(dt)
					End Using
				End Using		' Using cm As New SqlCommand(strSelect, scConnection)
			Catch ex As Threading.ThreadAbortException
				mpt.Exception(ex)
				Throw
			Catch ex As Exception
				mpt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try
			Return dt
		End Using
	End Function

End Class
