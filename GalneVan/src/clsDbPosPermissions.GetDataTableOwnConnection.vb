' Reads and updates rows of the PosPermissions table through ADO.NET SqlClient, returning results
' as the typed clsDrPosPermissions row, clsDtPosPermissions table or clsDsPosPermissions set.
' Every read opens its own connection from g_strConnectionString, fills a fresh typed table
' through a SqlDataAdapter and closes the connection before returning, while Update runs on a
' connection and transaction the caller already holds. Filtered reads turn each SqlParameter name
' into a condition on the column of the same name, so parameter names must match column names, and
' the Like variants switch string values to LIKE. All methods pass failures to a TraceObject and
' rethrow them, wrapping everything except thread aborts in ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPermissions

#Region " Public Methods "

	Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidPosPermissionID As Guid, ByVal ParamArray aspParams() As SqlParameter)

		Using Trace As New TraceObject()

			Dim strSQL As String

			Dim aListFields As New List(Of String)
			Try
				For Each aParam As SqlParameter In aspParams
					' The name check runs inside the Try, so its ApplicationException is caught by
					' the general handler below and reaches the caller wrapped a second time with
					' the Update prefix.
					If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					aListFields.Add("[" & aParam.ParameterName.TrimStart("@"c) & "] = " & aParam.ParameterName)
				Next aParam

				' With no parameters the SET list is empty, the statement is not valid T-SQL, and
				' the server's error comes back wrapped as an ApplicationException.
				strSQL = "UPDATE [PosPermissions] SET " & String.Join(", ", aListFields.ToArray()) & " WHERE [PosPermissionID] = @PosPermissionID"
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					' The key is typed explicitly as UniqueIdentifier rather than inferred from
					' the value.
					scCommand.Parameters.Add("@PosPermissionID", SqlDbType.UniqueIdentifier).Value = guidPosPermissionID

					' The caller's SqlParameter objects themselves are added, and a SqlParameter
					' can belong to only one parameter collection at a time.
					scCommand.Parameters.AddRange(aspParams)

					' The affected-row count is not checked, so an ID that matches no row
					' completes without error.
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				' Thread aborts are logged and rethrown unchanged, so the abort keeps propagating
				' as itself instead of being wrapped.
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				' Any other failure becomes an ApplicationException whose message carries the
				' method name and the original message, with the original kept as InnerException.
				Throw New ApplicationException("clsDbPosPermissions.Update: Error updating record in table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

		End Using

	End Sub

#End Region

#Region " GetDataRow "

	''' <summary>
	''' Reads the whole table and keeps only its first row, or Nothing when the table is empty; with
	''' no ORDER BY, which row comes first is whatever order the server returns.
	''' </summary>
	Friend Shared Function GetDataRow() As clsDrPosPermissions

		Using Trace As New TraceObject()

			Dim drFound As clsDrPosPermissions = Nothing

			Dim strSQL As String

			strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
			Try
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							Using dtDataTable As New clsDtPosPermissions()
								sdaAdapter.Fill(dtDataTable)
								If dtDataTable.Rows.Count > 0 Then
									' The cast relies on clsDtPosPermissions producing rows of
									' type clsDrPosPermissions.
									drFound = CType(dtDataTable.Rows(0), clsDrPosPermissions)
								End If
							End Using
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataRow: Error retrieving data from table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

			' Reached only when the Try completed, because every catch throws; drFound is still
			' Nothing if no row was read.
			Return drFound

		End Using

	End Function

	Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPermissions

		Using Trace As New TraceObject()

			Dim drFound As clsDrPosPermissions = Nothing

			Dim strSQL As String

			Try
				Dim aListFields As New List(Of String)
				strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				For Each aParam As SqlParameter In aspParams
					If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					' Trim strips @ from both ends of the name to get the column name placed in
					' brackets.
					aListFields.Add("[" & aParam.ParameterName.Trim("@"c) & "] = " & aParam.ParameterName)
				Next aParam

				If aListFields.Count > 0 Then
					strSQL &= " WHERE " & Join(aListFields.ToArray(), " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' The same name strings appear in the SQL text and in the collection,
						' which is what binds each value to its condition.
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							Using dtDataTable As New clsDtPosPermissions()
								sdaAdapter.Fill(dtDataTable)
								If dtDataTable.Rows.Count > 0 Then
									drFound = CType(dtDataTable.Rows(0), clsDrPosPermissions)
								End If
							End Using
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataRow: Error retrieving data from table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

			Return drFound

		End Using

	End Function

	Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPermissions

		Using Trace As New TraceObject()

			Dim drFound As clsDrPosPermissions = Nothing

			Dim strSQL As String

			Try
				Dim aListFields As New List(Of String)
				strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				For Each aParam As SqlParameter In aspParams
					If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					' The test is on the runtime type of Value, not on the parameter's SqlDbType,
					' so a String value gets LIKE whatever SqlDbType the parameter was given.
					If TypeOf aParam.Value Is String Then
						aListFields.Add("[" & aParam.ParameterName.Trim("@"c) & "] LIKE " & aParam.ParameterName)
					Else
						aListFields.Add("[" & aParam.ParameterName.Trim("@"c) & "] = " & aParam.ParameterName)
					End If
				Next aParam

				If aListFields.Count > 0 Then
					strSQL &= " WHERE " & Join(aListFields.ToArray(), " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							Using dtDataTable As New clsDtPosPermissions()
								sdaAdapter.Fill(dtDataTable)
								If dtDataTable.Rows.Count > 0 Then
									drFound = CType(dtDataTable.Rows(0), clsDrPosPermissions)
								End If
							End Using
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataRow: Error retrieving data from table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

			Return drFound

		End Using

	End Function

	''' <summary>
	''' Looks up a row by key and returns the first row read, or Nothing when no row has that ID.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal guidPosPermissionID As Guid) As clsDrPosPermissions

		Using Trace As New TraceObject()

			Dim drFound As clsDrPosPermissions = Nothing

			Dim strSQL As String

			strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID"
			Try
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						' AddWithValue infers the UniqueIdentifier type from the Guid value.
						scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							Using dtDataTable As New clsDtPosPermissions()
								sdaAdapter.Fill(dtDataTable)
								If dtDataTable.Rows.Count > 0 Then
									drFound = CType(dtDataTable.Rows(0), clsDrPosPermissions)
								End If
							End Using
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataRow: Error retrieving data from table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

			Return drFound

		End Using

	End Function

#End Region

#Region " GetDataTable "

	''' <summary>
	''' Returns every row in a new typed table; an empty source gives an empty clsDtPosPermissions,
	''' not Nothing. The table is not disposed here because it is handed to the caller.
	''' </summary>
	Friend Shared Function GetDataTable() As clsDtPosPermissions

		Using Trace As New TraceObject()

			Dim dtFound As clsDtPosPermissions

			Dim strSQL As String

			strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
			Try
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dtFound = New clsDtPosPermissions()
							sdaAdapter.Fill(dtFound)

						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

			' dtFound is assigned before Fill, and this Return is reached only when no exception
			' escaped, since each catch throws.
			Return dtFound

		End Using

	End Function

	''' <summary>
	''' strOrderBy is appended as SQL text, so it must be an ORDER BY list such as
	''' "[PermissionName] DESC".
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosPermissions

		Using Trace As New TraceObject()

			Dim dtFound As clsDtPosPermissions

			Dim strSQL As String

			' An empty or Nothing strOrderBy becomes ORDER BY (SELECT NULL): ORDER BY needs an
			' expression, and a constant subquery meets the syntax without imposing any order.
			' E.g. "" gives "... FROM [PosPermissions] ORDER BY (SELECT NULL)".
			strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]" _
				& " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
			Try
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dtFound = New clsDtPosPermissions()
							sdaAdapter.Fill(dtFound)

						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

			Return dtFound

		End Using

	End Function

	''' <summary>
	''' Returns all rows whose columns equal the named parameters, using the same name-to-column
	''' rule as the filtered GetDataRow; zero parameters return the whole table.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPermissions

		Using Trace As New TraceObject()

			Dim dtFound As clsDtPosPermissions

			Dim strSQL As String

			Try
				Dim aListFields As New List(Of String)
				strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				For Each aParam As SqlParameter In aspParams
					If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					aListFields.Add("[" & aParam.ParameterName.Trim("@"c) & "] = " & aParam.ParameterName)
				Next aParam

				If aListFields.Count > 0 Then
					strSQL &= " WHERE " & Join(aListFields.ToArray(), " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dtFound = New clsDtPosPermissions()
							sdaAdapter.Fill(dtFound)

						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

			Return dtFound

		End Using

	End Function

	''' <summary>
	''' Combines the equality filter of GetDataTable with the ORDER BY list of GetDataTableSort.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPermissions

		Using Trace As New TraceObject()

			Dim dtFound As clsDtPosPermissions

			Dim strSQL As String

			Try
				Dim aListFields As New List(Of String)
				strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				For Each aParam As SqlParameter In aspParams
					If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					aListFields.Add("[" & aParam.ParameterName.Trim("@"c) & "] = " & aParam.ParameterName)
				Next aParam

				If aListFields.Count > 0 Then
					strSQL &= " WHERE " & Join(aListFields.ToArray(), " AND ")
				End If

				' ORDER BY is appended after the WHERE clause because T-SQL requires that order;
				' e.g. strOrderBy "[PermissionName]" with @PrivilegeID gives "... WHERE
				' [PrivilegeID] = @PrivilegeID ORDER BY [PermissionName]".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dtFound = New clsDtPosPermissions()
							sdaAdapter.Fill(dtFound)

						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

			Return dtFound

		End Using

	End Function

	''' <summary>
	''' Table form of GetDataRowLike: strings match with LIKE, other values with =, and all
	''' conditions are joined by AND.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPermissions

		Using Trace As New TraceObject()

			Dim dtFound As clsDtPosPermissions

			Dim strSQL As String

			Try
				Dim aListFields As New List(Of String)
				strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				For Each aParam As SqlParameter In aspParams
					If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					If TypeOf aParam.Value Is String Then
						aListFields.Add("[" & aParam.ParameterName.Trim("@"c) & "] LIKE " & aParam.ParameterName)
					Else
						aListFields.Add("[" & aParam.ParameterName.Trim("@"c) & "] = " & aParam.ParameterName)
					End If
				Next aParam

				If aListFields.Count > 0 Then
					strSQL &= " WHERE " & Join(aListFields.ToArray(), " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dtFound = New clsDtPosPermissions()
							sdaAdapter.Fill(dtFound)

						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

			Return dtFound

		End Using

	End Function

	''' <summary>
	''' Adds the ORDER BY handling of GetDataTableSort to the LIKE filter; with no parameters and an
	''' empty strOrderBy it returns the whole table in server order.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPermissions

		Using Trace As New TraceObject()

			Dim dtFound As clsDtPosPermissions

			Dim strSQL As String

			Try
				Dim aListFields As New List(Of String)
				strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
				For Each aParam As SqlParameter In aspParams
					If Not aParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aParam.ParameterName)
					If TypeOf aParam.Value Is String Then
						aListFields.Add("[" & aParam.ParameterName.Trim("@"c) & "] LIKE " & aParam.ParameterName)
					Else
						aListFields.Add("[" & aParam.ParameterName.Trim("@"c) & "] = " & aParam.ParameterName)
					End If
				Next aParam

				If aListFields.Count > 0 Then
					strSQL &= " WHERE " & Join(aListFields.ToArray(), " AND ")
				End If

				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dtFound = New clsDtPosPermissions()
							sdaAdapter.Fill(dtFound)

						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

			Return dtFound

		End Using

	End Function

	''' <summary>
	''' Returns the rows with this key in table form, giving an empty table rather than Nothing when
	''' no row has the ID.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal guidPosPermissionID As Guid) As clsDtPosPermissions

		Using Trace As New TraceObject()

			Dim dtFound As clsDtPosPermissions

			Dim strSQL As String

			strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]" _
				& " WHERE [PosPermissionID] = @PosPermissionID"
			Try
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dtFound = New clsDtPosPermissions()
							sdaAdapter.Fill(dtFound)

						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

			Return dtFound

		End Using

	End Function

	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidPosPermissionID As Guid) As clsDtPosPermissions

		Using Trace As New TraceObject()

			Dim dtFound As clsDtPosPermissions

			Dim strSQL As String

			' The key filter is fixed here, so strOrderBy only orders the rows that share this ID.
			strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]" _
				& " WHERE [PosPermissionID] = @PosPermissionID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
			Try
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60

						scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)

						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dtFound = New clsDtPosPermissions()
							sdaAdapter.Fill(dtFound)

						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataTable: Error retrieving data from table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

			Return dtFound

		End Using

	End Function

#End Region

#Region " GetDataSet "

	''' <summary>
	''' Fills the whole table into a new typed DataSet under the table name "PosPermissions"; the
	''' adapter loads into the DataSet table of that name and creates one if the set has none.
	''' </summary>
	Friend Shared Function GetDataSet() As clsDsPosPermissions

		Using Trace As New TraceObject()

			Dim dsFound As clsDsPosPermissions

			Dim strSQL As String

			strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"
			Try
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							dsFound = New clsDsPosPermissions()
							sdaAdapter.Fill(dsFound, "PosPermissions")

						End Using
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)
				Throw

			Catch ex As Exception
				Trace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.GetDataSet: Error retrieving data from table ""PosPermissions""" & ": " & ex.Message, ex)

			End Try

			Return dsFound

		End Using

	End Function

#End Region

End Class
