Option Explicit On
Option Strict On
Imports System.Reflection
Imports System.Globalization

Partial Public NotInheritable Class clsDbPosPermissions

	' Table mapping class. This class provides direct access to the table as well as methods to load and save data
	Partial Public Class clsDtPosPermissions
		Inherits TypedTableBase(Of clsDrPosPermissions)

		' DataColumn member variables
		Private m_dcPosPermissionID As DataColumn
		Private m_dcPrivilegeID As DataColumn
		Private m_dcPermissionName As DataColumn
		Private m_dcPermissionGranted As DataColumn

		Public Sub New()
			' This name matches the table name that every Fill call loads into.
			Me.TableName = "PosPermissions"
			Me.BeginInit()
			Me.InitClass()
			Me.EndInit()
		End Sub

#Region " Data Save Events "
		Public Event PosPermissionsRowChanging As PosPermissionsRowChangeEventHandler
		Public Event PosPermissionsRowChanged As PosPermissionsRowChangeEventHandler
		Public Event PosPermissionsRowDeleting As PosPermissionsRowChangeEventHandler
		Public Event PosPermissionsRowDeleted As PosPermissionsRowChangeEventHandler

#End Region
	End Class

#Region " Fill method "
	''' <summary>
	''' Fill a data set with selected records
	''' </summary>
	''' <param name="dsDataSet">Data set to fill</param>
	''' <param name="scConnection">SqlConnection object to connect to the database</param>
	''' <param name="stTransaction">SqlTransaction object if this operation is part of a transaction</param>
	''' <param name="aspParams">One or more SqlParameter objects to filter the result</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter)
		Using toTrace As New TraceObject()
			Try
				Dim strSQL As String
				Dim asWhere As New List(Of String)

				' Each filter parameter's name, minus the '@', is used as the column name, so
				' "@PrivilegeID" becomes "[PrivilegeID] = @PrivilegeID". Several parameters are
				' joined with AND, and with none the whole table loads.
				strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"

				' Add parameters to the query
				For Each spParam As SqlClient.SqlParameter In aspParams
					' Check that the parameter is correctly named
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Assume it's an = expression
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Add the parameters to the query
				If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					' Commands may run up to 60 seconds, instead of the 30-second default, before
					' timing out.
					scCommand.CommandTimeout = 60
					' A SqlParameter can belong to only one command's collection, so the objects
					' passed in cannot be added to a second command afterwards.
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						' Rows go into the dataset table named "PosPermissions", which is created
						' if it is absent. An existing table gains the new rows, or has them
						' merged where it has a primary key. The adapter opens a closed connection
						' and closes it again. When stTransaction is given, the connection must
						' already be open and own that transaction.
						sdaAdapter.Fill(dsDataSet, "PosPermissions")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				' A thread abort is traced and rethrown unwrapped. This handler comes first
				' because the general handler below would otherwise wrap it.
				toTrace.Exception(ex)
				Throw
			Catch ex As Exception
				toTrace.Exception(ex)
				' Any other failure is rethrown as an ApplicationException with the original kept
				' as InnerException, so callers see one exception type.
				Throw New ApplicationException("clsDbPosPermissions.Fill: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fill a data set with selected records
	''' </summary>
	''' <param name="dsDataSet">Data set to fill</param>
	''' <param name="strOrderBy">Expression to sort the records by</param>
	''' <param name="scConnection">SqlConnection object to connect to the database</param>
	''' <param name="stTransaction">SqlTransaction object if this operation is part of a transaction</param>
	''' <param name="aspParams">One or more SqlParameter objects to filter the result</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter)
		Using toTrace As New TraceObject()
			Try
				Dim strSQL As String
				Dim asWhere As New List(Of String)

				' Column names come from the parameter names, as in Fill. With no parameters every
				' row loads, in the given order.
				strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"

				' Add parameters to the query
				For Each spParam As SqlClient.SqlParameter In aspParams
					' Check that the parameter is correctly named
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Assume it's an = expression
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Add the parameters to the query
				If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")

				' Add the ORDER BY clause
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' strOrderBy is appended as written, not passed as a parameter, so it must be a
				' valid ORDER BY list such as "[PermissionName] DESC".
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "PosPermissions")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				toTrace.Exception(ex)
				Throw
			Catch ex As Exception
				toTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Fill: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fill a data set with selected records
	''' </summary>
	''' <param name="dsDataSet">Data set to fill</param>
	''' <param name="scConnection">SqlConnection object to connect to the database</param>
	''' <param name="stTransaction">SqlTransaction object if this operation is part of a transaction</param>
	''' <param name="aspParams">One or more SqlParameter objects to filter the result</param>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter)
		Using toTrace As New TraceObject()
			Try
				Dim strSQL As String
				Dim asWhere As New List(Of String)

				' String values are compared with LIKE, so the caller supplies any wildcards. A
				' value from ParamPermissionName gets no % added and must match the whole column.
				' LikeParamPermissionName wraps the value in %. Non-string values, such as Guid
				' and Boolean, still use =.
				strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"

				' Add parameters to the query
				For Each spParam As SqlClient.SqlParameter In aspParams
					' Check that the parameter is correctly named
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Are we looking for a text value?
					If TypeOf spParam.Value Is String Then
						' Yes - assume it's a LIKE expression
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						' No - for other types assume it's an = expression
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				' Add the parameters to the query
				If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "PosPermissions")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				toTrace.Exception(ex)
				Throw
			Catch ex As Exception
				toTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Fill: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fill a data set with selected records
	''' </summary>
	''' <param name="dsDataSet">Data set to fill</param>
	''' <param name="strOrderBy">Expression to sort the records by</param>
	''' <param name="scConnection">SqlConnection object to connect to the database</param>
	''' <param name="stTransaction">SqlTransaction object if this operation is part of a transaction</param>
	''' <param name="aspParams">One or more SqlParameter objects to filter the result</param>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter)
		Using toTrace As New TraceObject()
			Try
				Dim strSQL As String
				Dim asWhere As New List(Of String)

				' String values are compared with LIKE and other types with =, the same as in
				' FillLike. Wildcards come only from the parameter value.
				strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions]"

				' Add parameters to the query
				For Each spParam As SqlClient.SqlParameter In aspParams
					' Check that the parameter is correctly named
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Are we looking for a text value?
					If TypeOf spParam.Value Is String Then
						' Yes - assume it's a LIKE expression
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						' No - for other types assume it's an = expression
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next

				' Add the parameters to the query
				If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")

				' Add the ORDER BY clause
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' strOrderBy is appended as written, so it must be a valid ORDER BY list.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)

					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "PosPermissions")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				toTrace.Exception(ex)
				Throw
			Catch ex As Exception
				toTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Fill: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fill a data set with a single record
	''' </summary>
	''' <param name="dsDataSet">Data set to fill</param>
	''' <param name="scConnection">SqlConnection object to connect to the database</param>
	''' <param name="stTransaction">SqlTransaction object if this operation is part of a transaction</param>
	''' <param name="guidPosPermissionID">Identifies the record to load</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPosPermissionID As Guid)
		Using toTrace As New TraceObject()
			Try
				Dim strSQL As String
				' A missing id adds no row and raises no error.
				strSQL = "SELECT [PosPermissionID], [PrivilegeID], [PermissionName], [PermissionGranted] FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)

					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "PosPermissions")
					End Using
				End Using

			Catch ex As Threading.ThreadAbortException
				toTrace.Exception(ex)
				Throw
			Catch ex As Exception
				toTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Fill: Error retrieving data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
#End Region

#Region " Delete method "
	''' <summary>
	''' Delete a record
	''' </summary>
	''' <param name="guidPosPermissionID">Identifies the record to delete</param>
	Friend Shared Sub Delete(ByVal guidPosPermissionID As Guid)
		Using toTrace As New TraceObject()
			Try
				Dim strSQL As String
				strSQL = "DELETE FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID"

				' This overload opens its own connection from g_strConnectionString, so the delete
				' stands on its own and is not part of any transaction the caller holds.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				toTrace.Exception(ex)
				Throw
			Catch ex As Exception
				toTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Delete: Error deleting data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Delete one or more records
	''' </summary>
	''' <param name="aspParams">One or more SqlParameter objects to delete records</param>
	Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		Using toTrace As New TraceObject()
			Try
				Dim strSQL As String
				Dim asWhere As New List(Of String)

				strSQL = "DELETE FROM [PosPermissions]"

				' This overload opens its own connection from g_strConnectionString, so the delete
				' stands on its own and is not part of any transaction the caller holds.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Add parameters to the query
					For Each spParam As SqlClient.SqlParameter In aspParams
						' Check that the parameter is correctly named
						If Not spParam.ParameterName.StartsWith("@") Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						End If

						' Assume it's an = expression
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					Next

					' Add the parameters to the query
					If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")

					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						' With no parameters there is no WHERE clause, so this statement deletes
						' every row in PosPermissions.
						scCommand.ExecuteNonQuery()
					End Using

					scConnection.Close()
				End Using

			Catch ex As Threading.ThreadAbortException
				toTrace.Exception(ex)
				Throw
			Catch ex As Exception
				toTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Delete: Error deleting data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Delete a record
	''' </summary>
	''' <param name="scConnection">SqlConnection object to connect to the database</param>
	''' <param name="guidPosPermissionID">Identifies the record to delete</param>
	Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal guidPosPermissionID As Guid)
		Using toTrace As New TraceObject()
			Try
				Dim strSQL As String
				strSQL = "DELETE FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID"

				' The connection must already be open. If it has a pending local transaction,
				' SqlClient refuses a command that has no transaction set, so in that case use the
				' overload that takes stTransaction.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException
				toTrace.Exception(ex)
				Throw
			Catch ex As Exception
				toTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Delete: Error deleting data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Delete one or more records
	''' </summary>
	''' <param name="scConnection">SqlConnection object to connect to the database</param>
	''' <param name="aspParams">One or more SqlParameter objects to delete records</param>
	Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		Using toTrace As New TraceObject()
			Try
				Dim strSQL As String
				Dim asWhere As New List(Of String)

				strSQL = "DELETE FROM [PosPermissions]"

				' Add parameters to the query
				For Each spParam As SqlClient.SqlParameter In aspParams
					' Check that the parameter is correctly named
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Assume it's an = expression
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Add the parameters to the query
				If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")

				' The connection must already be open. If it has a pending local transaction,
				' SqlClient refuses a command that has no transaction set, so in that case use the
				' overload that takes stTransaction.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					' With no parameters there is no WHERE clause, so this statement deletes every
					' row in PosPermissions.
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException
				toTrace.Exception(ex)
				Throw
			Catch ex As Exception
				toTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Delete: Error deleting data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Delete a record
	''' </summary>
	''' <param name="scConnection">SqlConnection object to connect to the database</param>
	''' <param name="stTransaction">SqlTransaction object if this operation is part of a transaction</param>
	''' <param name="guidPosPermissionID">Identifies the record to delete</param>
	Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPosPermissionID As Guid)
		Using toTrace As New TraceObject()
			Try
				Dim strSQL As String
				strSQL = "DELETE FROM [PosPermissions] WHERE [PosPermissionID] = @PosPermissionID"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PosPermissionID", guidPosPermissionID)
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException
				toTrace.Exception(ex)
				Throw
			Catch ex As Exception
				toTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Delete: Error deleting data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Delete one or more records
	''' </summary>
	''' <param name="scConnection">SqlConnection object to connect to the database</param>
	''' <param name="stTransaction">SqlTransaction object if this operation is part of a transaction</param>
	''' <param name="aspParams">One or more SqlParameter objects to delete records</param>
	Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		Using toTrace As New TraceObject()
			Try
				Dim strSQL As String
				Dim asWhere As New List(Of String)

				strSQL = "DELETE FROM [PosPermissions]"

				' Add parameters to the query
				For Each spParam As SqlClient.SqlParameter In aspParams
					' Check that the parameter is correctly named
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Assume it's an = expression
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Add the parameters to the query
				If asWhere.Count > 0 Then strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					' With no parameters there is no WHERE clause, so this statement deletes every
					' row in PosPermissions.
					scCommand.ExecuteNonQuery()
				End Using

			Catch ex As Threading.ThreadAbortException
				toTrace.Exception(ex)
				Throw
			Catch ex As Exception
				toTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.Delete: Error deleting data from table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region

#Region " LookupDataRowFromTable method "
	''' <summary>
	''' Lookup a row from within a table
	''' </summary>
	''' <param name="dtTable">Table containing the row</param>
	''' <param name="aspParams">One or more SqlParameter objects to filter the row</param>
	''' <returns>clsDrPosPermissions</returns>
	Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtPosPermissions, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPosPermissions
		' This builds a DataTable.Select expression, not SQL, and searches rows already loaded.
		' Column names appear without brackets. Text is quoted with single quotes doubled, so
		' "O'Brien" becomes 'O''Brien'. Numbers and dates use the invariant culture, so a decimal
		' prints as 1.5 and a date prints as month/day/year between # marks. The String test comes
		' before IsNumeric so that a text value such as "12" stays quoted. A Nothing or DBNull
		' value matches no branch and ends in an exception.
		Using toTrace As New TraceObject()
			Dim asWhere As New List(Of String)
			Try
				' Add parameters to the query
				For Each spParam As SqlClient.SqlParameter In aspParams
					' Check that the parameter is correctly named
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Are we working with text?
					If TypeOf spParam.Value Is String Then
						' Yes - add quotes, and double up any single quotes
						asWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")

					ElseIf TypeOf spParam.Value Is Boolean Then
						' Yes - add true or false suffix
						asWhere.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))

					ElseIf TypeOf spParam.Value Is DateTime Then
						' Yes - add date delimiters and format the date appropriately
						asWhere.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))

					ElseIf IsNumeric(spParam.Value) Then
						' Yes - format the number appropriately
						asWhere.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))

					ElseIf TypeOf spParam.Value Is Guid Then
						' Yes - add quotes
						asWhere.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")

					Else
						' No - this is not a type we can handle
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next

				' With no parameters the filter is empty and Select returns every row.
				Dim adrResult() As clsDrPosPermissions = CType(dtTable.Select(String.Join(" AND ", asWhere.ToArray)), clsDrPosPermissions())

				' When several rows match, only the first is returned. No match gives Nothing
				' rather than an exception.
				If (adrResult Is Nothing OrElse adrResult.Length = 0) Then
					Return Nothing
				Else
					Return adrResult(0)
				End If

			Catch ex As Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				toTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.LookupDataRowFromTable: Error filtering data in table ""PosPermissions"": " & ex.Message, ex)
			End Try
		End Using
	End Function
#End Region

#Region " LookupDataTableFromTable method "
	''' <summary>
	''' Lookup rows from within a table to put into a new table
	''' </summary>
	''' <param name="dtTable">Table containing the row</param>
	''' <param name="aspParams">One or more SqlParameter objects to filter the row</param>
	''' <returns>clsDtPosPermissions</returns>
	Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtPosPermissions, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtPosPermissions
		' This uses the same filter rules as LookupDataRowFromTable, including the type order and
		' the failure on Nothing or DBNull values.
		Using toTrace As New TraceObject()
			Dim spParam As SqlClient.SqlParameter
			Dim asWhere As New List(Of String)
			Dim adrResult() As clsDrPosPermissions
			Dim drSelect As clsDrPosPermissions
			Dim dtResult As clsDtPosPermissions

			Try
				' The resulting table
				dtResult = New clsDtPosPermissions

				' Add parameters to the query
				For Each spParam In aspParams
					' Check that the parameter is correctly named
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Are we working with text?
					If TypeOf spParam.Value Is String Then
						' Yes - add quotes, and double up any single quotes
						asWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")

					ElseIf TypeOf spParam.Value Is Boolean Then
						' Yes - add true or false suffix
						asWhere.Add(spParam.ParameterName.Substring(1) & " = " & CBool(spParam.Value))

					ElseIf TypeOf spParam.Value Is DateTime Then
						' Yes - add date delimiters and format the date appropriately
						asWhere.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))

					ElseIf IsNumeric(spParam.Value) Then
						' Yes - format the number appropriately
						asWhere.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))

					ElseIf TypeOf spParam.Value Is Guid Then
						' Yes - add quotes
						asWhere.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")

					Else
						' No - this is not a type we can handle
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next

				adrResult = CType(dtTable.Select(String.Join(" AND ", asWhere.ToArray)), clsDrPosPermissions())

				If Not (adrResult Is Nothing) Then
					For Each drSelect In adrResult
						' ImportRow copies each match, with its values and row state, into the new
						' table and leaves dtTable unchanged.
						dtResult.ImportRow(drSelect)
					Next
				End If

			Catch ex As Threading.ThreadAbortException
				Throw
			Catch ex As Exception
				toTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPermissions.LookupDataTableFromTable: Error filtering data in table ""PosPermissions"": " & ex.Message, ex)
			End Try

			' No match returns an empty table, never Nothing.
			Return dtResult
		End Using
	End Function
#End Region

#Region " Create parameter methods "

	''' <summary>
	''' Each parameter name is its column name with a leading '@'. The Fill, Delete and Lookup
	''' methods rely on this to build their filters.
	''' </summary>
	Friend Shared Function ParamPosPermissionID(ByVal guidPosPermissionID As Guid) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter() With {.ParameterName = "@PosPermissionID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidPosPermissionID}
	End Function

	Friend Shared Function ParamPrivilegeID(ByVal guidPrivilegeID As Guid) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter() With {.ParameterName = "@PrivilegeID", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidPrivilegeID}
	End Function

	Friend Shared Function ParamPermissionName(ByVal strPermissionName As String) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter() With {.ParameterName = "@PermissionName", .SqlDbType = SqlDbType.VarChar, .Value = strPermissionName}
	End Function

	Friend Shared Function LikeParamPermissionName(ByVal strPermissionName As String) As SqlClient.SqlParameter
		' The name is wrapped in % for a contains-match. Any [, % or _ it already holds is bracketed
		' so it matches literally, so "50%" becomes "%50[%]%". A Nothing name fails at
		' Replace.
		Return New SqlClient.SqlParameter() With {.ParameterName = "@PermissionName", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strPermissionName.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function

	Friend Shared Function ParamPermissionGranted(ByVal blnPermissionGranted As Boolean) As SqlClient.SqlParameter
		Return New SqlClient.SqlParameter() With {.ParameterName = "@PermissionGranted", .SqlDbType = SqlDbType.Bit, .Value = blnPermissionGranted}
	End Function

#End Region

End Class
