' Writes one CUSTOMER row, found by fldCustomerID, through six Update overloads that share one
' pattern: build a parameterized UPDATE, bind values, run ExecuteNonQuery with a 5-second timeout.
' The first three open and close their own connection from g_strConnectionString. The last three
' run on a connection the caller passes in and must already have opened, and they never close it.
' Each pair supplies the values in one of three ways: as typed arguments that map Nothing or an
' empty nullable to DBNull, as a clsDrCUSTOMER row indexed by the FieldName constants, or as a
' caller-chosen set of SqlParameters whose names become the SET list. Every overload logs failures
' to its TraceObject and lets ThreadAbortException pass through unchanged. Any other exception is
' rethrown as an ApplicationException that carries the original message and keeps the original as
' the inner exception.
Option Strict On
Option Explicit On

Imports System.Threading

Partial Public NotInheritable Class clsDbCUSTOMER

#Region "Field Names"

#End Region

        ''' <summary>
        ''' Updates a record in the CUSTOMER table.
        ''' </summary>
	Friend Shared Sub Update( _
		lngfldCustomerID As Int64, _
		ByVal strfldCustomerCode As String, _
		ByVal strfldCustomerName As String, _
		ByVal strfldCustomerAddress As String, _
		ByVal strfldCustomerCity As String, _
		ByVal strfldCustomerState As String, _
		ByVal strfldCustomerPostcode As String, _
		ByVal strfldCustomerTel As String, _
		ByVal strfldCustomerFax As String, _
		ByVal strfldCustomerEmail As String, _
		ByVal strfldCustomerWeb As String, _
		ByVal strfldCustomerABN As String, _
		ByVal strfldCustomerContact1 As String, _
		ByVal strfldCustomerContact2 As String, _
		ByVal blnfldCustomerActive As Boolean?, _
		ByVal lngfldCustomerPoints As Int64? _
	)
		' The TraceObject wraps the whole call so that both catch blocks can report to it before
		' the exception leaves the method. Disposing it at End Using happens on success and on
		' failure alike.
		Using objPerformanceTraceObject As New TraceObject

			' Everything that touches the database sits inside this Try, so a failure to connect,
			' a timeout or a SQL error all take the same logging and wrapping path.
			Try

				' All fifteen data columns are always written, so a column whose argument is
				' Nothing is set to NULL rather than left unchanged. Only fldCustomerID appears in
				' the WHERE clause and it is never assigned.
				Dim strSQL As String = "UPDATE [CUSTOMER] SET [fldCustomerCode] = @fldCustomerCode, [fldCustomerName] = @fldCustomerName, [fldCustomerAddress] = @fldCustomerAddress, [fldCustomerCity] = @fldCustomerCity, [fldCustomerState] = @fldCustomerState, [fldCustomerPostcode] = @fldCustomerPostcode, [fldCustomerTel] = @fldCustomerTel, [fldCustomerFax] = @fldCustomerFax, [fldCustomerEmail] = @fldCustomerEmail, [fldCustomerWeb] = @fldCustomerWeb, [fldCustomerABN] = @fldCustomerABN, [fldCustomerContact1] = @fldCustomerContact1, [fldCustomerContact2] = @fldCustomerContact2, [fldCustomerActive] = @fldCustomerActive, [fldCustomerPoints] = @fldCustomerPoints WHERE [fldCustomerID] = @fldCustomerID"
				' A new connection is made per call from the shared connection string. The Using
				' disposes it even when an exception skips the explicit Close further down.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						' CommandTimeout is in seconds, so a statement that waits longer than 5
						' seconds, for example on a locked row, fails with a timeout and ends up
						' in the general catch.
						scCommand.CommandTimeout = 5
						' The key is bound as BigInt to match the Int64 argument. Parameters are
						' matched by name, so the order of the Add calls does not have to follow
						' the order in the SQL text.
						scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
						' Code and Name are assigned without the Nothing check that the optional
						' columns below get. The value the caller passes is bound as it stands.
						scCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
						scCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
						' For each optional text column, Nothing is turned into DBNull.Value so
						' that the column is written as SQL NULL. An empty string is not Nothing
						' and is stored as an empty string, not NULL.
						If strfldCustomerAddress Is Nothing Then
							scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
						End If
						If strfldCustomerCity Is Nothing Then
							scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
						End If
						If strfldCustomerState Is Nothing Then
							scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
						End If
						If strfldCustomerPostcode Is Nothing Then
							scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
						End If
						If strfldCustomerTel Is Nothing Then
							scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
						End If
						If strfldCustomerFax Is Nothing Then
							scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
						End If
						If strfldCustomerEmail Is Nothing Then
							scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
						End If
						If strfldCustomerWeb Is Nothing Then
							scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
						End If
						If strfldCustomerABN Is Nothing Then
							scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
						End If
						If strfldCustomerContact1 Is Nothing Then
							scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
						End If
						If strfldCustomerContact2 Is Nothing Then
							scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
						End If
						' The nullable flag has three cases: no value becomes NULL, and True or
						' False become a bit of 1 or 0.
						If Not blnfldCustomerActive.HasValue Then
							scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
						Else
							' When HasValue is True, the Boolean? is boxed as its underlying
							' Boolean, so the parameter gets a plain True or False.
							scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
						End If
						' Points follows the same three-way rule as the active flag: an empty
						' Int64? becomes NULL, and anything else is bound as a BigInt, including 0
						' and negative values.
						If Not lngfldCustomerPoints.HasValue Then
							scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
						Else
							scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
						End If
						' The affected-row count is not read. An ID that matches no row therefore
						' updates nothing and still returns normally.
						scCommand.ExecuteNonQuery()
					End Using
					' The explicit Close runs only on the success path. If the command fails, the
					' enclosing Using is what releases the connection.
					scConnection.Close()
				End Using

			Catch objException As ThreadAbortException
				' A thread abort is logged and then rethrown as itself, so it is not wrapped and
				' callers still see a ThreadAbortException. This catch must stay ahead of the
				' general Exception catch, or the general one would take it first.
				objPerformanceTraceObject.Exception(objException)
				Throw
			Catch objException As Exception
				objPerformanceTraceObject.Exception(objException)
				' Wrapping prefixes the message with the method and table name, while the inner
				' exception keeps the original stack and the SqlException details.
				Throw New ApplicationException("clsDbCUSTOMER.Update: Error updating record in table ""CUSTOMER"": " & objException.Message, objException)
			End Try
		End Using
	End Sub ' Update

        ''' <summary>
        ''' Updates a record in the CUSTOMER table.
        ''' </summary>
	Friend Shared Sub Update( _
		ByVal drRow As clsDbCUSTOMER.clsDrCUSTOMER _
	)
		' This overload behaves like the typed one, but takes every value, including the key, from
		' a row object instead of from separate arguments.
		Using objPerformanceTraceObject As New TraceObject

			Try

				' The same full-row statement is used, so every column is overwritten with
				' whatever the row holds for it.
				Dim strSQL As String = "UPDATE [CUSTOMER] SET [fldCustomerCode] = @fldCustomerCode, [fldCustomerName] = @fldCustomerName, [fldCustomerAddress] = @fldCustomerAddress, [fldCustomerCity] = @fldCustomerCity, [fldCustomerState] = @fldCustomerState, [fldCustomerPostcode] = @fldCustomerPostcode, [fldCustomerTel] = @fldCustomerTel, [fldCustomerFax] = @fldCustomerFax, [fldCustomerEmail] = @fldCustomerEmail, [fldCustomerWeb] = @fldCustomerWeb, [fldCustomerABN] = @fldCustomerABN, [fldCustomerContact1] = @fldCustomerContact1, [fldCustomerContact2] = @fldCustomerContact2, [fldCustomerActive] = @fldCustomerActive, [fldCustomerPoints] = @fldCustomerPoints WHERE [fldCustomerID] = @fldCustomerID"
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5
						' Each value is read from the row through its FieldName constant and
						' assigned directly. There is no Nothing-to-DBNull mapping here, so the
						' row's own stored values decide what is sent for NULL columns.
						scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerID)
						scCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerCode)
						scCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerName)
						scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerAddress)
						scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerCity)
						scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerState)
						scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerPostcode)
						scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerTel)
						scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerFax)
						scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerEmail)
						scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerWeb)
						scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerABN)
						scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerContact1)
						scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerContact2)
						' The Bit and BigInt types are fixed on these parameters, and the row's
						' boxed values are converted to those types when the command runs.
						scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerActive)
						scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerPoints)
						' As in the typed overload, zero affected rows is not treated as an error.
						scCommand.ExecuteNonQuery()
					End Using
					' The connection is closed here only when the update succeeds. On failure, the
					' Using disposes it.
					scConnection.Close()
				End Using

			Catch objException As ThreadAbortException
				' The abort is logged and rethrown unwrapped, the same as in the other overloads.
				objPerformanceTraceObject.Exception(objException)
				Throw
			Catch objException As Exception
				' Errors from reading the row, such as an unknown field name, fall into this catch
				' as well and are wrapped the same way as database errors.
				objPerformanceTraceObject.Exception(objException)
				Throw New ApplicationException("clsDbCUSTOMER.Update: Error updating record in table ""CUSTOMER"": " & objException.Message, objException)
			End Try
		End Using
	End Sub ' Update

        ''' <summary>
        ''' Updates a record in the CUSTOMER table.
        ''' </summary>
        ''' <param name="aspParams">Parameters whose names (with leading "@") are the columns to set.</param>
	Friend Shared Sub Update( _
		lngfldCustomerID As Int64, _
		ParamArray aspParams() As SqlClient.SqlParameter _
	)
		' This overload updates only the columns the caller names, which leaves every other column
		' of the row untouched.
		Using objPerformanceTraceObject As New TraceObject
			Dim strSQL As String
			' aList gathers one "[column] = @column" fragment per parameter, in the order the
			' parameters were passed.
			Dim aList As New List(Of String)

			Try

				' The column list comes entirely from the parameter names, so each name after the
				' '@' has to be an actual CUSTOMER column.
				For Each objParam As SqlClient.SqlParameter In (aspParams)
					' A name without the leading '@' is rejected before any connection is opened.
					' The ApplicationException thrown here is caught below and wrapped a second
					' time.
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					' For example, a parameter named "@fldCustomerTel" produces "[fldCustomerTel]
					' = @fldCustomerTel". The column name is the parameter name with its leading
					' '@' removed.
					aList.Add("[" & objParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & objParam.ParameterName)
				Next
				' Given "@fldCustomerTel" and "@fldCustomerPoints", the result is "UPDATE
				' [CUSTOMER] SET [fldCustomerTel] = @fldCustomerTel, [fldCustomerPoints] =
				' @fldCustomerPoints WHERE [fldCustomerID] = @fldCustomerID".
				strSQL = "UPDATE [CUSTOMER] SET " & String.Join(", ", aList.ToArray) & " WHERE [fldCustomerID] = @fldCustomerID"
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5
						' The key parameter is added by this method, so callers supply only the
						' columns to set. The WHERE clause refers to it by this exact name.
						scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
						' The caller's SqlParameter objects are attached to this command's
						' collection as they are, with the type, size and value each one already
						' carries.
						scCommand.Parameters.AddRange(aspParams)
						' The statement runs once on the command assembled above. The affected-row
						' count is ignored, as in the other overloads.
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using

			Catch objException As ThreadAbortException
				' The same trace-and-rethrow handling as the other overloads, so a thread abort
				' keeps its own type.
				objPerformanceTraceObject.Exception(objException)
				Throw
			Catch objException As Exception
				objPerformanceTraceObject.Exception(objException)
				' This wrapping also applies to the missing-'@' exception thrown above, so that
				' message appears nested inside the Update message.
				Throw New ApplicationException("clsDbCUSTOMER.Update: Error updating record in table ""CUSTOMER"": " & objException.Message, objException)
			End Try
		End Using
	End Sub ' Update

        ''' <summary>
        ''' Updates a record in the CUSTOMER table.
        ''' </summary>
	Friend Shared Sub Update( _
		ByVal scConnection As SqlClient.SqlConnection, _
		lngfldCustomerID As Int64, _
		ByVal strfldCustomerCode As String, _
		ByVal strfldCustomerName As String, _
		ByVal strfldCustomerAddress As String, _
		ByVal strfldCustomerCity As String, _
		ByVal strfldCustomerState As String, _
		ByVal strfldCustomerPostcode As String, _
		ByVal strfldCustomerTel As String, _
		ByVal strfldCustomerFax As String, _
		ByVal strfldCustomerEmail As String, _
		ByVal strfldCustomerWeb As String, _
		ByVal strfldCustomerABN As String, _
		ByVal strfldCustomerContact1 As String, _
		ByVal strfldCustomerContact2 As String, _
		ByVal blnfldCustomerActive As Boolean?, _
		ByVal lngfldCustomerPoints As Int64? _
	)
		' This overload mirrors the first typed overload, except that the caller owns the
		' connection: it must already be open, and the method never opens, closes or disposes it.
		Using objPerformanceTraceObject As New TraceObject

			Try

				Dim strSQL As String = "UPDATE [CUSTOMER] SET [fldCustomerCode] = @fldCustomerCode, [fldCustomerName] = @fldCustomerName, [fldCustomerAddress] = @fldCustomerAddress, [fldCustomerCity] = @fldCustomerCity, [fldCustomerState] = @fldCustomerState, [fldCustomerPostcode] = @fldCustomerPostcode, [fldCustomerTel] = @fldCustomerTel, [fldCustomerFax] = @fldCustomerFax, [fldCustomerEmail] = @fldCustomerEmail, [fldCustomerWeb] = @fldCustomerWeb, [fldCustomerABN] = @fldCustomerABN, [fldCustomerContact1] = @fldCustomerContact1, [fldCustomerContact2] = @fldCustomerContact2, [fldCustomerActive] = @fldCustomerActive, [fldCustomerPoints] = @fldCustomerPoints WHERE [fldCustomerID] = @fldCustomerID"
				' The command is bound to the caller's connection, and only the command is
				' disposed here. The connection stays open after the call for whatever the caller
				' runs next.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5
					' The key and all column values are bound exactly as in the overload that
					' opens its own connection.
					scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
					scCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = strfldCustomerCode
					scCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = strfldCustomerName
					' Nothing becomes DBNull.Value for each optional text column, and an empty
					' string is kept as an empty string.
					If strfldCustomerAddress Is Nothing Then
						scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = strfldCustomerAddress
					End If
					If strfldCustomerCity Is Nothing Then
						scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = strfldCustomerCity
					End If
					If strfldCustomerState Is Nothing Then
						scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = strfldCustomerState
					End If
					If strfldCustomerPostcode Is Nothing Then
						scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = strfldCustomerPostcode
					End If
					If strfldCustomerTel Is Nothing Then
						scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = strfldCustomerTel
					End If
					If strfldCustomerFax Is Nothing Then
						scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = strfldCustomerFax
					End If
					If strfldCustomerEmail Is Nothing Then
						scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = strfldCustomerEmail
					End If
					If strfldCustomerWeb Is Nothing Then
						scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = strfldCustomerWeb
					End If
					If strfldCustomerABN Is Nothing Then
						scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = strfldCustomerABN
					End If
					If strfldCustomerContact1 Is Nothing Then
						scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = strfldCustomerContact1
					End If
					If strfldCustomerContact2 Is Nothing Then
						scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = strfldCustomerContact2
					End If
					' An empty Boolean? is written as NULL, and a present value as 1 or 0.
					If Not blnfldCustomerActive.HasValue Then
						scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = blnfldCustomerActive
					End If
					If Not lngfldCustomerPoints.HasValue Then
						scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = DBNull.Value
					Else
						scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = lngfldCustomerPoints
					End If
					' There is no Close after this statement, because the connection belongs to
					' the caller.
					scCommand.ExecuteNonQuery()
				End Using

			Catch objException As ThreadAbortException
				' The abort is logged and rethrown unchanged. The caller's connection is left in
				' whatever state the failure put it in.
				objPerformanceTraceObject.Exception(objException)
				Throw
			Catch objException As Exception
				' Any other error is wrapped with the same message format as the overloads that
				' manage their own connection.
				objPerformanceTraceObject.Exception(objException)
				Throw New ApplicationException("clsDbCUSTOMER.Update: Error updating record in table ""CUSTOMER"": " & objException.Message, objException)
			End Try
		End Using
	End Sub ' Update

        ''' <summary>
        ''' Updates a record in the CUSTOMER table.
        ''' </summary>
	Friend Shared Sub Update( _
		ByVal scConnection As SqlClient.SqlConnection, _
		ByVal drRow As clsDbCUSTOMER.clsDrCUSTOMER _
	)
		' This overload writes a whole row from a row object, on a connection the caller has
		' already opened and remains responsible for.
		Using objPerformanceTraceObject As New TraceObject

			Try

				Dim strSQL As String = "UPDATE [CUSTOMER] SET [fldCustomerCode] = @fldCustomerCode, [fldCustomerName] = @fldCustomerName, [fldCustomerAddress] = @fldCustomerAddress, [fldCustomerCity] = @fldCustomerCity, [fldCustomerState] = @fldCustomerState, [fldCustomerPostcode] = @fldCustomerPostcode, [fldCustomerTel] = @fldCustomerTel, [fldCustomerFax] = @fldCustomerFax, [fldCustomerEmail] = @fldCustomerEmail, [fldCustomerWeb] = @fldCustomerWeb, [fldCustomerABN] = @fldCustomerABN, [fldCustomerContact1] = @fldCustomerContact1, [fldCustomerContact2] = @fldCustomerContact2, [fldCustomerActive] = @fldCustomerActive, [fldCustomerPoints] = @fldCustomerPoints WHERE [fldCustomerID] = @fldCustomerID"
				' Only the command is created and disposed here. The connection passed in is used
				' as it is.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5
					' Values, including the key, are read from the row by FieldName constant and
					' passed through without Nothing-to-DBNull mapping, the same as in the row
					' overload that opens its own connection.
					scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerID)
					scCommand.Parameters.Add("@fldCustomerCode", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerCode)
					scCommand.Parameters.Add("@fldCustomerName", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerName)
					scCommand.Parameters.Add("@fldCustomerAddress", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerAddress)
					scCommand.Parameters.Add("@fldCustomerCity", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerCity)
					scCommand.Parameters.Add("@fldCustomerState", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerState)
					scCommand.Parameters.Add("@fldCustomerPostcode", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerPostcode)
					scCommand.Parameters.Add("@fldCustomerTel", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerTel)
					scCommand.Parameters.Add("@fldCustomerFax", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerFax)
					scCommand.Parameters.Add("@fldCustomerEmail", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerEmail)
					scCommand.Parameters.Add("@fldCustomerWeb", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerWeb)
					scCommand.Parameters.Add("@fldCustomerABN", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerABN)
					scCommand.Parameters.Add("@fldCustomerContact1", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerContact1)
					scCommand.Parameters.Add("@fldCustomerContact2", SqlDbType.VarChar).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerContact2)
					scCommand.Parameters.Add("@fldCustomerActive", SqlDbType.Bit).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerActive)
					scCommand.Parameters.Add("@fldCustomerPoints", SqlDbType.BigInt).Value = drRow(clsDbCUSTOMER.FieldNamefldCustomerPoints)
					' All fifteen columns are overwritten, and a key with no matching row affects
					' zero rows without raising an error.
					scCommand.ExecuteNonQuery()
				End Using

			Catch objException As ThreadAbortException
				' The thread abort is logged and rethrown unwrapped. The connection is not
				' touched.
				objPerformanceTraceObject.Exception(objException)
				Throw
			Catch objException As Exception
				' Failures from reading the row or running the command are wrapped the same way.
				objPerformanceTraceObject.Exception(objException)
				Throw New ApplicationException("clsDbCUSTOMER.Update: Error updating record in table ""CUSTOMER"": " & objException.Message, objException)
			End Try
		End Using
	End Sub ' Update

        ''' <summary>
        ''' Updates a record in the CUSTOMER table.
        ''' </summary>
        ''' <param name="aspParams">Parameters whose names (with leading "@") are the columns to set.</param>
	Friend Shared Sub Update( _
		ByVal scConnection As SqlClient.SqlConnection, _
		lngfldCustomerID As Int64, _
		ParamArray aspParams() As SqlClient.SqlParameter _
	)
		' This is a partial-column update on a connection the caller supplies, which must already
		' be open. The method does not close it.
		Using objPerformanceTraceObject As New TraceObject
			Dim strSQL As String
			Dim aList As New List(Of String)

			Try

				' Parameter names drive the SET list here too, each one mapped to the column of
				' the same name without its '@'.
				For Each objParam As SqlClient.SqlParameter In (aspParams)
					If Not objParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
					End If
					' For example, "@fldCustomerActive" becomes "[fldCustomerActive] =
					' @fldCustomerActive", and the fragments keep the order in which the
					' parameters were passed.
					aList.Add("[" & objParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & objParam.ParameterName)
				Next
				' The fragments are joined with ", " and followed by the fixed key condition, so
				' fldCustomerID always chooses the row.
				strSQL = "UPDATE [CUSTOMER] SET " & String.Join(", ", aList.ToArray) & " WHERE [fldCustomerID] = @fldCustomerID"
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5
					' The key parameter is added by this method under the name that the WHERE
					' clause refers to.
					scCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
					' The caller's parameter objects join this command's collection carrying their
					' own types and values.
					scCommand.Parameters.AddRange(aspParams)
					' The statement runs on the caller's connection, and the affected-row count is
					' ignored.
					scCommand.ExecuteNonQuery()
				End Using

			Catch objException As ThreadAbortException
				' The abort is traced and rethrown as itself.
				objPerformanceTraceObject.Exception(objException)
				Throw
			Catch objException As Exception
				' A missing '@' and a database error both end up here and are wrapped in the same
				' Update message.
				objPerformanceTraceObject.Exception(objException)
				Throw New ApplicationException("clsDbCUSTOMER.Update: Error updating record in table ""CUSTOMER"": " & objException.Message, objException)
			End Try
		End Using
	End Sub ' Update

End Class ' clsDbCUSTOMER
