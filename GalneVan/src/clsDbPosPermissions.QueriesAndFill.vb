' Reads rows of the [PosPermissions] table, always the same four columns, into a typed DataTable
' or DataSet through SqlClient. Most methods run on a connection and optional transaction supplied
' by the caller, while Fill and FillSort open their own connection from g_strConnectionString. The
' criteria overloads turn each SqlParameter name into a column test and join the tests with AND.
' The Like variants switch string values to LIKE, and the Sort variants append the caller's ORDER
' BY text. Every method logs failures through a TraceObject and rethrows them wrapped in an
' ApplicationException, except a thread abort, which is rethrown unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPermissions
#Region "GetDataTable"
	''' <summary>
	''' <para>Returns the records from the table [PosPermissions] as matching a variable number of specific criteria.</para>
	''' </summary>
	''' <param name="strOrderBy">column name to order by</param>
	''' <returns>Returns a clsDtPosPermissions object.</returns>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPermissions
		' Builds the SELECT from the parameters, then fills a new clsDtPosPermissions with the
		' matching rows. scConnection may be closed, because SqlDataAdapter.Fill opens a closed
		' connection for the call and closes it again. stTransaction must be Nothing or a
		' transaction on that same connection.
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim astrParamNames As New List(Of String)

				strSql = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				For Each aspParam In aspParams
					' Each name must start with '@' because the same name serves as the
					' placeholder and, once stripped, as the column name. The exception thrown
					' here is caught by the general handler below and wrapped again, so callers
					' see it inside a second ApplicationException.
					If (aspParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					If TypeOf aspParam.Value Is String Then
						' String values are matched with LIKE so the caller can pass wildcards:
						' @PermissionName with value "Void%" yields "[PermissionName] LIKE
						' @PermissionName". Trim removes every leading and trailing '@', so
						' "@@PrivilegeID" still maps to [PrivilegeID] while the placeholder keeps
						' both signs.
						astrParamNames.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						' Any non-string value, such as a Guid or Boolean, uses equality. A DBNull
						' value also lands here and matches no row, because NULL never compares
						' equal in SQL.
						astrParamNames.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				' With no parameters the WHERE clause is left out and every row of the table comes
				' back. With @PrivilegeID and @PermissionGranted the text becomes "WHERE
				' [PrivilegeID] = @PrivilegeID AND [PermissionGranted] = @PermissionGranted".
				If (astrParamNames.Count > 0) Then
					strSql &= " WHERE " & Join(astrParamNames.ToArray, " AND ")
				End If
				' strOrderBy is placed into the SQL text as given, after the WHERE clause. It must
				' be a valid ORDER BY list such as "[PermissionName] DESC".
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				' The command runs on the caller's connection and transaction and gives up after
				' 60 seconds.
				Using sccCmd As New SqlCommand(strSql, scConnection, stTransaction)
					sccCmd.CommandTimeout = 60
					' AddRange attaches the caller's parameter objects themselves, so each
					' placeholder written into the text above finds its value. Two parameters with
					' the same name would declare the variable twice, and the server rejects the
					' batch.
					sccCmd.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(sccCmd)
						Dim dt As New clsDtPosPermissions()
						' Fill adds one typed row per result row, so a query that matches nothing
						' returns an empty table rather than Nothing.
						sdaAdapter.Fill(dt)
						Return dt
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' A thread abort is logged and rethrown as is, so it is not wrapped in an
				' ApplicationException like the other errors below.
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				' Other errors keep the original as InnerException. The prefix reads GetDataTable
				' for this method and for its overloads, so the message alone does not tell which
				' one failed.
				Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' <para>Returns the records from the table [PosPermissions] as matching a variable number of specific criteria.</para>
	''' </summary>
	''' <param name="guidPosPermissionID">Used in a WHERE clause in SQL command.</param>
	''' <returns>Returns a clsDtPosPermissions object.</returns>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPosPermissionID As System.Guid) As clsDtPosPermissions
		' Returns the rows whose [PosPermissionID] equals the given Guid as a clsDtPosPermissions.
		' A Guid that matches nothing gives an empty table, not an error.
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String

				strSql = "SELECT " & _
					"[PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
					"FROM [PosPermissions] " & _
					"WHERE [PosPermissionID] = @PosPermissionID"
				Using sccCmd As New SqlCommand(strSql, scConnection, stTransaction)
					sccCmd.CommandTimeout = 60
					' AddWithValue infers uniqueidentifier from the Guid, so the column is
					' compared as a Guid and not as text.
					sccCmd.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
					Using sdaAdapter As New SqlDataAdapter(sccCmd)
						Dim dt As New clsDtPosPermissions()
						sdaAdapter.Fill(dt)
						Return dt
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function
	''' <summary>
	''' <para>Returns the records from the table [PosPermissions] as matching a variable number of specific criteria.</para>
	''' </summary>
	''' <param name="guidPosPermissionID">Used in a WHERE clause in SQL command.</param>
	''' <returns>Returns a clsDtPosPermissions object.</returns>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPosPermissionID As System.Guid) As clsDtPosPermissions
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String

				' This is the same query as GetDataTable by id, plus an ORDER BY. An empty or
				' Nothing strOrderBy becomes ORDER BY (SELECT NULL), a sort on a constant that SQL
				' Server accepts while leaving row order undefined. Any other text is appended
				' exactly as given.
				strSql = "SELECT " & _
					"[PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
					"FROM [PosPermissions] " & _
					"WHERE [PosPermissionID] = @PosPermissionID " & _
					"ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sccCmd As New SqlCommand(strSql, scConnection, stTransaction)
					sccCmd.CommandTimeout = 60
					sccCmd.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
					Using sdaAdapter As New SqlDataAdapter(sccCmd)
						Dim dt As New clsDtPosPermissions()
						sdaAdapter.Fill(dt)
						Return dt
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function
#End Region

#Region "GetDataSet"
	''' <summary>
	''' <para>Returns the records from the table [PosPermissions] as matching a variable number of specific criteria.</para>
	''' </summary>
	''' <returns>Returns a clsDsPosPermissions object.</returns>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDsPosPermissions
		' Returns every row of the table, unfiltered and in no defined order, in a new
		' clsDsPosPermissions.
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String

				strSql = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				Using sccCmd As New SqlCommand(strSql, scConnection, stTransaction)
					sccCmd.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(sccCmd)
						Dim ds As New clsDsPosPermissions()
						' Fill with a table name puts the rows into the set's table called
						' PosPermissions, adding such a table if the set has none. Code reading
						' the result should therefore look the table up by that name.
						sdaAdapter.Fill(ds, "PosPermissions")
						Return ds
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function
	''' <summary>
	''' <para>Returns the records from the table [PosPermissions] as matching a variable number of specific criteria.</para>
	''' </summary>
	''' <returns>Returns a clsDsPosPermissions object.</returns>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDsPosPermissions
		' Works like the unfiltered GetDataSet but orders by strOrderBy, for example
		' "[PermissionName] DESC". An empty value falls back to (SELECT NULL) and gives the same
		' rows in no defined order.
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String

				strSql = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sccCmd As New SqlCommand(strSql, scConnection, stTransaction)
					sccCmd.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(sccCmd)
						Dim ds As New clsDsPosPermissions()
						sdaAdapter.Fill(ds, "PosPermissions")
						Return ds
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' <para>Returns the records from the table [PosPermissions] as matching a variable number of specific criteria.</para>
	''' </summary>
	''' <returns>Returns a clsDsPosPermissions object.</returns>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPermissions
		' Unlike the Like variants, this overload compares every parameter with equals, strings
		' included. A value such as "Void%" therefore matches only a name that literally contains
		' the percent sign.
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim astrParamNames As New List(Of String)

				strSql = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				For Each aspParam In aspParams
					If (aspParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' The column name is the parameter name without its '@' signs, so
					' @PermissionGranted filters [PermissionGranted]. A name that is not a column
					' of the table makes the server fail the query, and the caller sees that as
					' the wrapped ApplicationException.
					astrParamNames.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				If (astrParamNames.Count > 0) Then
					strSql &= " WHERE " & Join(astrParamNames.ToArray, " AND ")
				End If
				Using sccCmd As New SqlCommand(strSql, scConnection, stTransaction)
					sccCmd.CommandTimeout = 60
					sccCmd.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(sccCmd)
						Dim ds As New clsDsPosPermissions()
						sdaAdapter.Fill(ds, "PosPermissions")
						Return ds
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				' All GetDataSet overloads and variants share this message prefix.
				Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function
	''' <summary>
	''' <para>Returns the records from the table [PosPermissions] as matching a variable number of specific criteria.</para>
	''' </summary>
	''' <returns>Returns a clsDsPosPermissions object.</returns>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPermissions
		' Builds an equality filter from the parameters, then adds the caller's ORDER BY. The
		' WHERE clause has to be built first because ORDER BY must follow it in the statement.
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim astrParamNames As New List(Of String)

				strSql = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				For Each aspParam In aspParams
					If (aspParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					astrParamNames.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				If (astrParamNames.Count > 0) Then
					strSql &= " WHERE " & Join(astrParamNames.ToArray, " AND ")
				End If
				' With no parameters and an empty strOrderBy the statement is still valid: "...
				' FROM [PosPermissions] ORDER BY (SELECT NULL)".
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sccCmd As New SqlCommand(strSql, scConnection, stTransaction)
					sccCmd.CommandTimeout = 60
					sccCmd.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(sccCmd)
						Dim ds As New clsDsPosPermissions()
						sdaAdapter.Fill(ds, "PosPermissions")
						Return ds
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' <para>Returns the records from the table [PosPermissions] as matching a variable number of specific criteria.</para>
	''' </summary>
	''' <returns>Returns a clsDsPosPermissions object.</returns>
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPermissions
		' Uses the same filter rules as GetDataTableLikeSort but returns a data set and adds no
		' ORDER BY.
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim astrParamNames As New List(Of String)

				strSql = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				For Each aspParam In aspParams
					If (aspParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' Only the runtime type of Value decides between LIKE and equals. A string
					' meant for an exact match must avoid %, _ and [ or escape them, since LIKE
					' treats those as pattern characters.
					If TypeOf aspParam.Value Is String Then
						astrParamNames.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						astrParamNames.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				If (astrParamNames.Count > 0) Then
					strSql &= " WHERE " & Join(astrParamNames.ToArray, " AND ")
				End If
				Using sccCmd As New SqlCommand(strSql, scConnection, stTransaction)
					sccCmd.CommandTimeout = 60
					sccCmd.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(sccCmd)
						Dim ds As New clsDsPosPermissions()
						sdaAdapter.Fill(ds, "PosPermissions")
						Return ds
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function
	''' <summary>
	''' <para>Returns the records from the table [PosPermissions] as matching a variable number of specific criteria.</para>
	''' </summary>
	''' <returns>Returns a clsDsPosPermissions object.</returns>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPermissions
		' Combines the LIKE filtering of GetDataSetLike with the caller's ORDER BY text and
		' returns a new clsDsPosPermissions.
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim astrParamNames As New List(Of String)

				strSql = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				For Each aspParam In aspParams
					If (aspParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					If TypeOf aspParam.Value Is String Then
						astrParamNames.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						astrParamNames.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				If (astrParamNames.Count > 0) Then
					strSql &= " WHERE " & Join(astrParamNames.ToArray, " AND ")
				End If
				' With strOrderBy "[PrivilegeID], [PermissionName]" the statement ends "... WHERE
				' ... ORDER BY [PrivilegeID], [PermissionName]".
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sccCmd As New SqlCommand(strSql, scConnection, stTransaction)
					sccCmd.CommandTimeout = 60
					sccCmd.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(sccCmd)
						Dim ds As New clsDsPosPermissions()
						sdaAdapter.Fill(ds, "PosPermissions")
						Return ds
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function


	''' <summary>
	''' <para>Returns the records from the table [PosPermissions] as matching a variable number of specific criteria.</para>
	''' </summary>
	''' <param name="guidPosPermissionID">Used in a WHERE clause in SQL command.</param>
	''' <returns>Returns a clsDsPosPermissions object.</returns>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPosPermissionID As System.Guid) As clsDsPosPermissions
		' Performs the same id lookup as GetDataTable, but returns the rows in the PosPermissions
		' table of a new data set.
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String

				strSql = "SELECT " & _
					"[PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
					"FROM [PosPermissions] " & _
					"WHERE [PosPermissionID] = @PosPermissionID"
				Using sccCmd As New SqlCommand(strSql, scConnection, stTransaction)
					sccCmd.CommandTimeout = 60
					sccCmd.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
					Using sdaAdapter As New SqlDataAdapter(sccCmd)
						Dim ds As New clsDsPosPermissions()
						sdaAdapter.Fill(ds, "PosPermissions")
						Return ds
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function
#End Region

#Region "GetRecord"
	''' <summary>
	''' <para>Returns the records from the table [PosPermissions] as matching a variable number of specific criteria.</para>
	''' </summary>
	''' <param name="guidPosPermissionID">Used in a WHERE clause in SQL command.</param>
	''' <returns>Returns a clsDsPosPermissions object.</returns>
	Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPosPermissionID As System.Guid) As clsDsPosPermissions
		' Returns a data set, not a single row. It holds every row whose [PosPermissionID] equals
		' the Guid, possibly none, so callers must check the row count before reading the first
		' row.
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String

				strSql = "SELECT " & _
					"[PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] " & _
					"FROM [PosPermissions] " & _
					"WHERE [PosPermissionID] = @PosPermissionID"
				Using sccCmd As New SqlCommand(strSql, scConnection, stTransaction)
					sccCmd.CommandTimeout = 60
					sccCmd.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
					Using sdaAdapter As New SqlDataAdapter(sccCmd)
						Dim ds As New clsDsPosPermissions()
						sdaAdapter.Fill(ds, "PosPermissions")
						Return ds
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				' Errors from both GetRecord overloads and from GetRecordLike carry this GetRecord
				' prefix.
				Throw New ApplicationException("clsDbPosPermissions.GetRecord: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function
	''' <summary>
	''' <para>Returns the records from the table [PosPermissions] as matching a variable number of specific criteria.</para>
	''' </summary>
	''' <returns>Returns a clsDsPosPermissions object.</returns>
	Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPermissions
		' Matches every parameter with equals, as GetDataSet with parameters does. An empty
		' parameter list returns the whole table.
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim astrParamNames As New List(Of String)

				strSql = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				For Each aspParam In aspParams
					If (aspParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					astrParamNames.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
				Next
				If (astrParamNames.Count > 0) Then
					strSql &= " WHERE " & Join(astrParamNames.ToArray, " AND ")
				End If
				Using sccCmd As New SqlCommand(strSql, scConnection, stTransaction)
					sccCmd.CommandTimeout = 60
					sccCmd.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(sccCmd)
						Dim ds As New clsDsPosPermissions()
						sdaAdapter.Fill(ds, "PosPermissions")
						Return ds
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetRecord: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function
	''' <summary>
	''' <para>Returns the records from the table [PosPermissions] as matching a variable number of specific criteria.</para>
	''' </summary>
	''' <returns>Returns a clsDsPosPermissions object.</returns>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPermissions
		' Uses LIKE for string values and equals for the rest, with no ordering. The rows land in
		' the PosPermissions table of a new data set.
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String
				Dim aspParam As SqlParameter
				Dim astrParamNames As New List(Of String)

				strSql = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				For Each aspParam In aspParams
					If (aspParam.ParameterName.StartsWith("@") = False) Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					If TypeOf aspParam.Value Is String Then
						astrParamNames.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
					Else
						astrParamNames.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
					End If
				Next
				If (astrParamNames.Count > 0) Then
					strSql &= " WHERE " & Join(astrParamNames.ToArray, " AND ")
				End If
				Using sccCmd As New SqlCommand(strSql, scConnection, stTransaction)
					sccCmd.CommandTimeout = 60
					sccCmd.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(sccCmd)
						Dim ds As New clsDsPosPermissions()
						sdaAdapter.Fill(ds, "PosPermissions")
						Return ds
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetRecord: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function
#End Region

#Region "Fill"
	''' <summary>
	''' Loads every row into dsDataSet, which the caller supplies and keeps. Rows are appended to an
	''' existing PosPermissions table, so a second call adds the rows again unless that table has a
	''' primary key, in which case matching rows are refreshed instead.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String

				strSql = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				' Opens its own connection from g_strConnectionString, so the read runs outside
				' any transaction the caller holds on another connection. The Using block disposes
				' the connection even when Fill throws.
				Using sccConn As New SqlClient.SqlConnection(g_strConnectionString)
					sccConn.Open()
					Using sccCmd As New SqlClient.SqlCommand(strSql, sccConn)
						sccCmd.CommandTimeout = 60
						Using sdaAdapter As New SqlClient.SqlDataAdapter(sccCmd)
							sdaAdapter.Fill(dsDataSet, "PosPermissions")
						End Using
					End Using
					sccConn.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Fill: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Works like Fill but ordered. Its parameters come data set first, then strOrderBy, the
	''' reverse of the other Sort methods, where strOrderBy comes first.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
		Using tmrTrace As New TraceObject
			Try
				Dim strSql As String

				' An empty strOrderBy gives the same rows as Fill. Otherwise the text goes into
				' the statement unchanged, so a column name with spaces must be bracketed by the
				' caller.
				strSql = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sccConn As New SqlClient.SqlConnection(g_strConnectionString)
					sccConn.Open()
					Using sccCmd As New SqlClient.SqlCommand(strSql, sccConn)
						sccCmd.CommandTimeout = 60
						Using sdaAdapter As New SqlClient.SqlDataAdapter(sccCmd)
							sdaAdapter.Fill(dsDataSet, "PosPermissions")
						End Using
					End Using
					sccConn.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmrTrace.Exception(ex)
				Throw
			Catch ex As Exception
				tmrTrace.Exception(ex)
				' The message prefix reads Fill for FillSort as well, so log text does not
				' separate the two.
				Throw New ApplicationException("clsDbPosPermissions.Fill: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
#End Region

End Class
