' Reads rows of the Access table (fldAccessID, fldAccessDescription, fldAccessActive) into a
' DataSet, deletes rows, filters rows already loaded in memory, and builds the SqlParameter
' objects these calls take. The ParamArray overloads turn each parameter's name, minus its '@',
' into a column condition joined with AND, so callers normally create parameters with the Param
' functions at the end and pass them straight in. Fill variants run on the caller's connection and
' transaction, while Delete overloads either open their own connection from g_strConnectionString
' or use the one passed. Every method rethrows ThreadAbortException unchanged and wraps any other
' failure in an ApplicationException that keeps the original as InnerException.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient
Imports GalneVan.modGlobals
Imports System.Globalization
Imports System.Reflection
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbAccess

#Region "Database Access Methods"


	#Region "Fill Queries"

	Friend Shared Sub Fill( _
				ByVal dsDataSet As DataSet, _
				ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
				ParamArray aspParams As SqlParameter() _
			)
		' The Using block disposes tcTrace on every exit path, including the rethrows below.
		Using tcTrace As New TraceObject()

			Try

				Dim lstrJoins As New List(Of String)
				Dim strSql As String, spParam As SqlParameter

				strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

				' Attach Parameters:
				For Each spParam In aspParams
					' This check sits inside the Try, so a bad name surfaces as the wrapped
					' ApplicationException below, with this message appended to the "Error
					' retrieving data" text.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The column name comes from the parameter name itself, so each parameter must
					' be named after an Access column; Trim strips the leading '@' (and any
					' trailing one).
					lstrJoins.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstrJoins.Count > 0 Then
					strSql &= " WHERE " & Join(lstrJoins.ToArray(), " AND ")
				End If

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					' Each command waits up to 60 seconds before SqlClient gives up.
					cmdCommand.CommandTimeout = 60
					' The caller's parameter objects are added themselves, and an SqlParameter
					' already held by another command's collection raises an error, so each call
					' needs fresh parameters.
					cmdCommand.Parameters.AddRange(aspParams)
					Using adAdapter As New SqlDataAdapter(cmdCommand)
						' SqlDataAdapter opens scConnection if it is closed and closes it again
						' afterwards; an already open connection is left open. Rows go into the
						' DataSet table named "Access", which Fill creates if missing. If a
						' transaction is passed, it must belong to scConnection.
						adAdapter.Fill(dsDataSet, "Access")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				' A thread abort is rethrown as is so it is not turned into an
				' ApplicationException.
				tcTrace.Exception(ex)
				Throw
			Catch ex As System.Exception
				tcTrace.Exception(ex)
				' Any other error, including the '@' check above, is wrapped with the table name,
				' and the original stays available as InnerException.
				Throw New System.ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Builds the same filter as Fill, plus an ORDER BY clause.
	''' </summary>
	Friend Shared Sub FillSort( _
				ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
				ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
				ParamArray aspParams As SqlParameter() _
			)
		Using tcTrace As New TraceObject()

			Try

				Dim lstrJoins As New List(Of String)
				Dim strSql As String, spParam As SqlParameter

				strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

				' Attach Parameters:
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstrJoins.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If lstrJoins.Count > 0 Then
					strSql &= " WHERE " & Join(lstrJoins.ToArray(), " AND ")
				End If
				' strOrderBy is appended as written, so it must be valid ORDER BY text such as
				' "[fldAccessDescription] DESC".
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					Using adAdapter As New SqlDataAdapter(cmdCommand)
						adAdapter.Fill(dsDataSet, "Access")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tcTrace.Exception(ex)
				Throw
			Catch ex As System.Exception
				tcTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Works like Fill, except that a parameter whose value is a String is compared with LIKE and
	''' every other type with =. Wildcards come from the value itself:
	''' LikeParamfldAccessDescription("ab") sends "%ab%", which matches any description containing
	''' ab. A value from ParamfldAccessDescription gets no added %, and any _ or % in it acts as a
	''' wildcard.
	''' </summary>
	Friend Shared Sub FillLike( _
				ByVal dsDataSet As DataSet, _
				ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
				ParamArray aspParams As SqlParameter() _
			)
		Using tcTrace As New TraceObject()

			Try

				Dim lstrJoins As New List(Of String)
				Dim strSql As String, spParam As SqlParameter

				strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

				' Attach Parameters:
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The test is on the runtime value, so a DBNull or Nothing value falls back to
					' =.
					If TypeOf spParam.Value Is String Then
						lstrJoins.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstrJoins.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstrJoins.Count > 0 Then
					strSql &= " WHERE " & Join(lstrJoins.ToArray(), " AND ")
				End If

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					Using adAdapter As New SqlDataAdapter(cmdCommand)
						adAdapter.Fill(dsDataSet, "Access")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tcTrace.Exception(ex)
				Throw
			Catch ex As System.Exception
				tcTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Combines FillLike's choice between LIKE and = with FillSort's ORDER BY handling; strOrderBy
	''' is appended as written here too.
	''' </summary>
	Friend Shared Sub FillLikeSort( _
				ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
				ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
				ParamArray aspParams As SqlParameter() _
			)
		Using tcTrace As New TraceObject()

			Try

				Dim lstrJoins As New List(Of String)
				Dim strSql As String, spParam As SqlParameter

				strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access]"

				' Attach Parameters:
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						lstrJoins.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						lstrJoins.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If lstrJoins.Count > 0 Then
					strSql &= " WHERE " & Join(lstrJoins.ToArray(), " AND ")
				End If
				' An empty strOrderBy gives "(SELECT NULL)", which keeps the statement valid but
				' leaves the row order undefined.
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddRange(aspParams)
					Using adAdapter As New SqlDataAdapter(cmdCommand)
						adAdapter.Fill(dsDataSet, "Access")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tcTrace.Exception(ex)
				Throw
			Catch ex As System.Exception
				tcTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	''' <summary>
	''' Loads the rows whose fldAccessID equals lngfldAccessID. AddWithValue infers BigInt from the
	''' Long, which is the same type ParamfldAccessID sets.
	''' </summary>
	Friend Shared Sub Fill( _
				ByVal dsDataSet As DataSet, _
				ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
				ByVal lngfldAccessID As Long _
			)
		Using tcTrace As New TraceObject()

			Try

				Dim strSql As String

				strSql = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] FROM [Access] WHERE [fldAccessID] = @fldAccessID"

				Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					cmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
					Using adAdapter As New SqlDataAdapter(cmdCommand)
						adAdapter.Fill(dsDataSet, "Access")
					End Using
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tcTrace.Exception(ex)
				Throw
			Catch ex As System.Exception
				tcTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbAccess.Fill: Error retrieving data from table ""Access"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

#End Region

	#Region "Delete Queries"

	''' <summary>
	''' Runs on its own connection with no transaction, so the delete takes effect at once and is
	''' not part of any transaction the caller holds. Deleting an id that does not exist raises no
	''' error, because the row count from ExecuteNonQuery is discarded.
	''' </summary>
	Friend Shared Sub Delete( _
				ByVal lngfldAccessID As Long _
			)
		Using tcTrace As New TraceObject()

			Try

				Dim strSql As String

				strSql = "DELETE FROM [Access] WHERE [fldAccessID] = @fldAccessID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdCommand As New SqlCommand(strSql, scConnection)
						cmdCommand.CommandTimeout = 60
						cmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
						cmdCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				tcTrace.Exception(ex)
				Throw
			Catch ex As System.Exception
				tcTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbAccess.Delete: Error deleting data from table ""Access"": " & ex.Message, ex)
			End Try

		End Using
	End Sub

	Friend Shared Sub Delete( _
				ParamArray aspParams As SqlParameter() _
			)
		Using tcTrace As New TraceObject()

			Try

				Dim lstrJoins As New List(Of String)
				Dim strSql As String, spParam As SqlParameter

				strSql = "DELETE FROM [Access]"

        ' The connection is opened before the filter is built, so a bad parameter name is thrown
        ' from inside this Using block, which still closes the connection.
        Using scConnection As New SqlConnection(g_strConnectionString)
          scConnection.Open()
          ' Attach Parameters:
          For Each spParam In aspParams
            If Not spParam.ParameterName.StartsWith("@") Then
              Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
            End If
            lstrJoins.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
          Next
          ' With no parameters no WHERE clause is added, so the statement removes every row of
          ' Access.
          If lstrJoins.Count > 0 Then
            strSql &= " WHERE " & Join(lstrJoins.ToArray(), " AND ")
          End If

          Using cmdCommand As New SqlCommand(strSql, scConnection)
            cmdCommand.CommandTimeout = 60
            cmdCommand.Parameters.AddRange(aspParams)
            cmdCommand.ExecuteNonQuery()
          End Using
          scConnection.Close()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        tcTrace.Exception(ex)
        Throw
      Catch ex As System.Exception
        tcTrace.Exception(ex)
        Throw New System.ApplicationException("clsDbAccess.Delete: Error deleting data from table ""Access"": " & ex.Message, ex)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Uses the caller's connection, which must already be open because ExecuteNonQuery does not open
  ''' it. No transaction is set on the command, so if scConnection has a pending local transaction
  ''' SqlClient rejects the command, and the overload that takes stTransaction is needed instead.
  ''' </summary>
  Friend Shared Sub Delete( _
        ByVal scConnection As SqlConnection, _
        ByVal lngfldAccessID As Long _
      )
    Using tcTrace As New TraceObject()

      Try

        Dim strSql As String

        strSql = "DELETE FROM [Access] WHERE [fldAccessID] = @fldAccessID"

        Using cmdCommand As New SqlCommand(strSql, scConnection)
          cmdCommand.CommandTimeout = 60
          cmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
          cmdCommand.ExecuteNonQuery()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        tcTrace.Exception(ex)
        Throw
      Catch ex As System.Exception
        tcTrace.Exception(ex)
        Throw New System.ApplicationException("clsDbAccess.Delete: Error deleting data from table ""Access"": " & ex.Message, ex)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Same as the connection-only key delete, but filters by the given parameters; passing none
  ''' deletes every row.
  ''' </summary>
  Friend Shared Sub Delete( _
        ByVal scConnection As SqlConnection, _
        ParamArray aspParams As SqlParameter() _
      )
    Using tcTrace As New TraceObject()

      Try

        Dim lstrJoins As New List(Of String)
        Dim strSql As String, spParam As SqlParameter

        strSql = "DELETE FROM [Access]"

        ' Attach Parameters:
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          lstrJoins.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If lstrJoins.Count > 0 Then
          strSql &= " WHERE " & Join(lstrJoins.ToArray(), " AND ")
        End If

        Using cmdCommand As New SqlCommand(strSql, scConnection)
          cmdCommand.CommandTimeout = 60
          cmdCommand.Parameters.AddRange(aspParams)
          cmdCommand.ExecuteNonQuery()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        tcTrace.Exception(ex)
        Throw
      Catch ex As System.Exception
        tcTrace.Exception(ex)
        Throw New System.ApplicationException("clsDbAccess.Delete: Error deleting data from table ""Access"": " & ex.Message, ex)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Deletes inside the caller's transaction, so the row stays deleted only if the caller commits;
  ''' stTransaction must belong to scConnection.
  ''' </summary>
  Friend Shared Sub Delete( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ByVal lngfldAccessID As Long _
      )
    Using tcTrace As New TraceObject()

      Try

        Dim strSql As String

        strSql = "DELETE FROM [Access] WHERE [fldAccessID] = @fldAccessID"

        Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 60
          cmdCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
          cmdCommand.ExecuteNonQuery()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        tcTrace.Exception(ex)
        Throw
      Catch ex As System.Exception
        tcTrace.Exception(ex)
        Throw New System.ApplicationException("clsDbAccess.Delete: Error deleting data from table ""Access"": " & ex.Message, ex)
      End Try

    End Using
  End Sub

  ''' <summary>
  ''' Filtered delete inside the caller's transaction; passing no parameters removes every row once
  ''' the caller commits.
  ''' </summary>
  Friend Shared Sub Delete( _
        ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, _
        ParamArray aspParams As SqlParameter() _
      )
    Using tcTrace As New TraceObject()

      Try

        Dim lstrJoins As New List(Of String)
        Dim strSql As String, spParam As SqlParameter

        strSql = "DELETE FROM [Access]"

        ' Attach Parameters:
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
          End If
          lstrJoins.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
        Next
        If lstrJoins.Count > 0 Then
          strSql &= " WHERE " & Join(lstrJoins.ToArray(), " AND ")
        End If

        Using cmdCommand As New SqlCommand(strSql, scConnection, stTransaction)
          cmdCommand.CommandTimeout = 60
          cmdCommand.Parameters.AddRange(aspParams)
          cmdCommand.ExecuteNonQuery()
        End Using

      Catch ex As System.Threading.ThreadAbortException
        tcTrace.Exception(ex)
        Throw
      Catch ex As System.Exception
        tcTrace.Exception(ex)
        Throw New System.ApplicationException("clsDbAccess.Delete: Error deleting data from table ""Access"": " & ex.Message, ex)
      End Try

    End Using
  End Sub

  #End Region

  #Region "Select By Query"

	Friend Shared Function LookupDataRowFromTable( _
				ByVal dtTable As clsDtAccess, _
				ParamArray aspParams As SqlParameter() _
			) As clsDrAccess
		Using tcTrace As New TraceObject()

			Dim lstrFilters As New List(Of String)
			Dim spParam As SqlParameter

			Try

				' Build and Execute "Select" Method
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						' Single quotes are doubled so the value stays one string literal in the
						' filter expression.
						lstrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is Boolean Then
						' Checked before IsNumeric, which also accepts Boolean values; CStr gives
						' True or False, which the filter syntax reads as Boolean literals.
						lstrFilters.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
					ElseIf TypeOf spParam.Value Is DateTime Then
						' Filter expressions take dates between # signs; the invariant culture
						' keeps the month/day order and separators fixed whatever the thread
						' culture is.
						lstrFilters.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						' Invariant formatting keeps '.' as the decimal separator, so 1.5 stays
						' 1.5 rather than 1,5. Strings are tested first, so a numeric-looking
						' string is still quoted.
						lstrFilters.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is Guid Then
						lstrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
					Else
						' Reached for any other type, including the DBNull from
						' ParamfldAccessActive(Nothing); a Nothing value fails on GetType instead.
						' Both end up in the wrapped exception below.
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next
				' Select returns an empty array, not Nothing, when no row matches; both cases give
				' Nothing below.
				Dim rVal() As clsDrAccess = CType(dtTable.Select(String.Join(" AND ", lstrFilters.ToArray())), clsDrAccess())

				If rVal Is Nothing OrElse rVal.Length = 0 Then
					Return Nothing
				Else
					Return rVal(0)
				End If

			Catch ex As System.Threading.ThreadAbortException
				'Do not trace codeaborts. - User closed or codereset
				Throw
			Catch ex As System.Exception
				tcTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbAccess.LookupDataRowFromTable: Error filtering data in table ""Access"": " & ex.Message, ex)
			End Try

		End Using
	End Function

	''' <summary>
	''' Builds the same filter as LookupDataRowFromTable, but copies every matching row into a new
	''' clsDtAccess. ImportRow copies values and row state, so the result is separate from dtTable,
	''' and edits to it do not reach the source table. No match gives an empty table rather than
	''' Nothing.
	''' </summary>
	Friend Shared Function LookupDataTableFromTable( _
				ByVal dtTable As clsDtAccess, _
				ParamArray aspParams As SqlParameter() _
			) As clsDtAccess
		Using tcTrace As New TraceObject()

			Dim lstrFilters As New List(Of String)
			Dim spParam As SqlParameter, drFoundRows() As clsDrAccess, drFoundRow As clsDrAccess

			Try

				Dim dtTempTable As New clsDtAccess
				' Build and Execute "Select" Method
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						lstrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
					ElseIf TypeOf spParam.Value Is Boolean Then
						lstrFilters.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
					ElseIf TypeOf spParam.Value Is DateTime Then
						lstrFilters.Add(String.Format(CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
					ElseIf IsNumeric(spParam.Value) Then
						lstrFilters.Add(String.Format(CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
					ElseIf TypeOf spParam.Value Is Guid Then
						lstrFilters.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString() & "'")
					Else
						Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
					End If
				Next
				drFoundRows = CType(dtTable.Select(String.Join(" AND ", lstrFilters.ToArray())), clsDrAccess())
				If drFoundRows IsNot Nothing Then
					For Each drFoundRow In drFoundRows
						dtTempTable.ImportRow(drFoundRow)
					Next

				End If
				Return dtTempTable

			Catch ex As System.Threading.ThreadAbortException
				'Do not trace codeaborts. - User closed or codereset
				Throw
			Catch ex As System.Exception
				tcTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbAccess.LookupDataTableFromTable: Error filtering data in table ""Access"": " & ex.Message, ex)
			End Try

		End Using
	End Function

  #End Region

  #Region "Parameters"

	''' <summary>
	''' The parameter names here match the column names, which lets the ParamArray methods above
	''' derive the column from the parameter name.
	''' </summary>
	Friend Shared Function ParamfldAccessID(ByVal lngfldAccessID As Long) As SqlParameter
		Return New SqlParameter() With {.ParameterName = "@fldAccessID", .SqlDbType = SqlDbType.BigInt, .Value = lngfldAccessID}
	End Function

	Friend Shared Function ParamfldAccessDescription(ByVal strfldAccessDescription As String) As SqlParameter
		Return New SqlParameter() With {.ParameterName = "@fldAccessDescription", .SqlDbType = SqlDbType.VarChar, .Value = strfldAccessDescription}
	End Function

	Friend Shared Function LikeParamfldAccessDescription(ByVal strfldAccessDescription As String) As SqlParameter
		' Escapes [ first and then % and _, so the brackets added for the latter are not escaped
		' again, then wraps the text in % for a contains match: "5%_x" becomes "%5[%][_]x%". A
		' Nothing argument fails on Replace.
		Return New SqlParameter() With {.ParameterName = "@fldAccessDescription", .SqlDbType = SqlDbType.VarChar, .Value = "%" & strfldAccessDescription.Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
	End Function

	Friend Shared Function ParamfldAccessActive(ByVal blnfldAccessActive As Nullable(Of Boolean)) As SqlParameter
		Dim spParam As New SqlParameter()
		spParam.ParameterName = "@fldAccessActive"
		spParam.SqlDbType = SqlDbType.Bit
		' Nothing becomes DBNull.Value, which SqlClient sends as SQL NULL.
		If Not blnfldAccessActive.HasValue Then
			spParam.Value = DBNull.Value
		Else
			spParam.Value = blnfldAccessActive
		End If
		Return spParam
	End Function

  #End Region

#End Region

End Class
