' Reads and deletes rows of the PosSpecialProducts table as shared overloads of this partial
' class. The Fill variants select the four columns, optionally add a WHERE built from caller
' parameters and an ORDER BY, and let a SqlDataAdapter load the rows into the DataSet table named
' "PosSpecialProducts". The Delete variants build a DELETE the same way and run it with
' ExecuteNonQuery. Some Delete overloads open their own connection from g_strConnectionString; the
' others use a connection the caller supplies, sometimes inside the caller's transaction. Every
' method runs inside a modPerformance.TraceObject and reports exceptions to it. It rethrows
' ThreadAbortException unchanged and wraps any other exception in an ApplicationException.
Imports Valtatia.Logging
Imports System.Data.SqlClient
Imports Valtatia.DatabaseUpgrade

Partial Public NotInheritable Class clsDbPosSpecialProducts

	#Region "Fill - Like"
	Friend Shared Sub FillLike (dsDataSet As DataSet,
						scConnection As SqlConnection,
						ParamArray aspParams As SqlParameter())
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				Dim acParams As New List (Of String)
				Dim spParam As SqlParameter
				strQuery = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

				For Each spParam In aspParams
					' This check runs inside the Try, so the exception is caught below and reaches
					' the caller wrapped in a second ApplicationException whose message carries
					' this text.
					If  Not spParam.ParameterName.StartsWith ("@") Then
						Throw New ApplicationException ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					If  TypeOf spParam.Value Is String Then
						' Trim strips every leading and trailing '@', so "@SpecialProductQuantity"
						' yields the column "[SpecialProductQuantity]" while the untrimmed name
						' stays as the placeholder; each parameter name must therefore equal a
						' column name apart from the '@'.
						acParams.Add ("[" & spParam.ParameterName.Trim (New Char () {"@"}) & "] LIKE " & spParam.ParameterName)
					Else
						acParams.Add ("[" & spParam.ParameterName.Trim (New Char () {"@"}) & "] = " & spParam.ParameterName)
					End If
				Next

				If  acParams.Count > 0 Then
					' Conditions are joined with AND, so a row must satisfy all of them; two
					' parameters give "WHERE [A] LIKE @A AND [B] = @B".
					strQuery &= " WHERE " & Join (acParams.ToArray (), " AND ")
				End If

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection)
					' Sixty seconds replaces the SqlCommand default of 30; a query that runs
					' longer fails with a timeout, which the catch below wraps.
					scmdCommand.CommandTimeout = 60
					' The caller's SqlParameter objects themselves go into this command, and
					' ADO.NET lets a parameter belong to only one command's collection, so each
					' call needs parameter objects not already given to another command.
					scmdCommand.Parameters.AddRange (aspParams)
					Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter (scmdCommand)
						' Fill opens the connection if it is closed and closes it again
						' afterwards, leaving an already open connection open. It adds rows to the
						' "PosSpecialProducts" table, creating that table on first use. Rows
						' already present are kept, and they are refreshed by key only when the
						' table has a primary key.
						sdaAdapter.Fill (dsDataSet, "PosSpecialProducts")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				' The abort is traced and rethrown as it is, so callers see the
				' ThreadAbortException itself rather than an ordinary ApplicationException.
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				' The original exception becomes the InnerException and its message is appended,
				' so a timeout here surfaces as "clsDbPosSpecialProducts.Fill: Error retrieving
				' data from table "PosSpecialProducts": " followed by the timeout text.
				Throw New ApplicationException ("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Builds the same LIKE-or-= filter as FillLike and then appends an ORDER BY. When strOrderBy
	''' is Nothing or empty, the clause becomes ORDER BY (SELECT NULL), which SQL Server accepts and
	''' which sets no row order.
	''' </summary>
	Friend Shared Sub FillLikeSort (dsDataSet As DataSet,
							strOrderBy As String,
							scConnection As SqlConnection,
							ParamArray aspParams As SqlParameter())
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				Dim acParams As New List (Of String)
				Dim spParam As SqlParameter
				strQuery = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

				For Each spParam In aspParams
					If  Not spParam.ParameterName.StartsWith ("@") Then
						Throw New ApplicationException ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					If  TypeOf spParam.Value Is String Then
						acParams.Add ("[" & spParam.ParameterName.Trim (New Char () {"@"}) & "] LIKE " & spParam.ParameterName)
					Else
						acParams.Add ("[" & spParam.ParameterName.Trim (New Char () {"@"}) & "] = " & spParam.ParameterName)
					End If
				Next

				If  acParams.Count > 0 Then
					strQuery &= " WHERE " & Join (acParams.ToArray (), " AND ")
				End If

				' strOrderBy is appended exactly as given, with no parameter or quoting, so it
				' must be a complete ORDER BY list such as "[SpecialProductQuantity] DESC".
				strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange (aspParams)
					Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter (scmdCommand)
						sdaAdapter.Fill (dsDataSet, "PosSpecialProducts")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				' Any failure, including the '@' check above, is wrapped with the same "Fill"
				' prefix used by every Fill overload.
				Throw New ApplicationException ("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	#End Region

	#Region "Fill - Single Row"
	''' <summary>
	''' Loads the row whose SpecialProductID equals the given Guid, sent as a typed parameter rather
	''' than as text; when nothing matches, Fill adds no rows and leaves the DataSet as it was.
	''' </summary>
	Friend Shared Sub Fill (dsDataSet As DataSet,
					scConnection As SqlConnection,
					guidSpecialProductID As Guid)
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				strQuery = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID"

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection)
					scmdCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the .NET value, so the Guid is sent as
					' uniqueidentifier.
					scmdCommand.Parameters.AddWithValue ("@SpecialProductID", guidSpecialProductID)
					Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter (scmdCommand)
						sdaAdapter.Fill (dsDataSet, "PosSpecialProducts")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				Throw New ApplicationException ("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads by SpecialProductID as above, with an ORDER BY taken from strOrderBy, or ORDER BY
	''' (SELECT NULL) when strOrderBy is Nothing or empty. Any other text is placed into the
	''' statement unchanged.
	''' </summary>
	Friend Shared Sub FillSort (dsDataSet As DataSet,
					   	strOrderBy As String,
						scConnection As SqlConnection,
						guidSpecialProductID As Guid)
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				strQuery = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddWithValue ("@SpecialProductID", guidSpecialProductID)
				
					Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter (scmdCommand)
						sdaAdapter.Fill (dsDataSet, "PosSpecialProducts")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				Throw New ApplicationException ("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	#End Region

	#Region "Fill - All Rows"
	''' <summary>
	''' Loads every row of the table with no filter. The command is bound to stTransaction because
	''' SqlClient rejects a command without it while the connection has a pending local transaction;
	''' the read then sees that transaction's own uncommitted changes.
	''' </summary>
	Friend Shared Sub Fill (dsDataSet As DataSet,
				   	scConnection As SqlConnection,
					stTransaction As SqlTransaction)
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				strQuery = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60
					Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter (scmdCommand)
						sdaAdapter.Fill (dsDataSet, "PosSpecialProducts")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				Throw New ApplicationException ("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Loads all rows inside the caller's transaction, ordered by strOrderBy, or by (SELECT NULL)
	''' when strOrderBy is empty, which leaves the order to the server.
	''' </summary>
	Friend Shared Sub FillSort (dsDataSet As DataSet,
					 	strOrderBy As String,
						scConnection As SqlConnection,
						stTransaction As SqlTransaction)
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				strQuery = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60
					Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter (scmdCommand)
						sdaAdapter.Fill (dsDataSet, "PosSpecialProducts")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				Throw New ApplicationException ("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Exact-match filter inside the caller's transaction. Unlike FillLike, every parameter uses =,
	''' strings included, so a value of "AB%" matches only that literal text. An empty parameter
	''' list loads the whole table.
	''' </summary>
	Friend Shared Sub Fill (dsDataSet As DataSet,
					scConnection As SqlConnection,
					stTransaction As SqlTransaction,
					ParamArray aspParams As SqlParameter())
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				Dim acParams As New List (Of String)
				Dim spParam As SqlParameter
				strQuery = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

				For Each spParam In aspParams
					If  Not spParam.ParameterName.StartsWith ("@") Then
						Throw New ApplicationException ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					' Each column name comes from the parameter name with its '@' trimmed, so
					' "@SpecialProductSpecialID" gives "[SpecialProductSpecialID] =
					' @SpecialProductSpecialID".
					acParams.Add ("[" & spParam.ParameterName.Trim (New Char () {"@"}) & "] = " & spParam.ParameterName)
				Next

				If  acParams.Count > 0 Then
					strQuery &= " WHERE " & Join (acParams.ToArray (), " AND ")
				End If

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange (aspParams)
					Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter (scmdCommand)
						sdaAdapter.Fill (dsDataSet, "PosSpecialProducts")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				Throw New ApplicationException ("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Runs the same exact-match filter as the overload above and then adds an ORDER BY, all on the
	''' caller's transaction.
	''' </summary>
	Friend Shared Sub FillSort (dsDataSet As DataSet,
						strOrderBy As String,
						scConnection As SqlConnection,
						stTransaction As SqlTransaction,
						ParamArray aspParams As SqlParameter())
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				Dim acParams As New List (Of String)
				Dim spParam As SqlParameter
				strQuery = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

				For Each spParam In aspParams
					If  Not spParam.ParameterName.StartsWith ("@") Then
						Throw New ApplicationException ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					acParams.Add ("[" & spParam.ParameterName.Trim (New Char () {"@"}) & "] = " & spParam.ParameterName)
				Next

				If  acParams.Count > 0 Then
					strQuery &= " WHERE " & Join (acParams.ToArray (), " AND ")
				End If

				' The ORDER BY is appended only after the optional WHERE, because T-SQL requires
				' WHERE to come before ORDER BY; an empty strOrderBy gives (SELECT NULL).
				strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange (aspParams)
					Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter (scmdCommand)
						sdaAdapter.Fill (dsDataSet, "PosSpecialProducts")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				Throw New ApplicationException ("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	#End Region

	#Region "Fill - Like Using Transaction"
	''' <summary>
	''' Builds the same LIKE-or-= filter as the first FillLike, but the command is enlisted in
	''' stTransaction, so it can run while that transaction is pending and sees its uncommitted
	''' changes.
	''' </summary>
	Friend Shared Sub FillLike (dsDataSet As DataSet,
						scConnection As SqlConnection,
						stTransaction As SqlTransaction,
						ParamArray aspParams As SqlParameter())
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				Dim acParams As New List (Of String)
				Dim spParam As SqlParameter
				strQuery = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

				For Each spParam In aspParams
					If  Not spParam.ParameterName.StartsWith ("@") Then
						Throw New ApplicationException ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					If  TypeOf spParam.Value Is String Then
						acParams.Add ("[" & spParam.ParameterName.Trim (New Char () {"@"}) & "] LIKE " & spParam.ParameterName)
					Else
						acParams.Add ("[" & spParam.ParameterName.Trim (New Char () {"@"}) & "] = " & spParam.ParameterName)
					End If
				Next

				If  acParams.Count > 0 Then
					strQuery &= " WHERE " & Join (acParams.ToArray (), " AND ")
				End If

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange (aspParams)
					Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter (scmdCommand)
						sdaAdapter.Fill (dsDataSet, "PosSpecialProducts")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				Throw New ApplicationException ("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Combines the transactional LIKE-or-= filter with an ORDER BY taken from strOrderBy.
	''' </summary>
	Friend Shared Sub FillLikeSort (dsDataSet As DataSet,
							strOrderBy As String,
							scConnection As SqlConnection,
							stTransaction As SqlTransaction,
							ParamArray aspParams As SqlParameter())
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				Dim acParams As New List (Of String)
				Dim spParam As SqlParameter
				strQuery = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts]"

				For Each spParam In aspParams
					If  Not spParam.ParameterName.StartsWith ("@") Then
						Throw New ApplicationException ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					If  TypeOf spParam.Value Is String Then
						acParams.Add ("[" & spParam.ParameterName.Trim (New Char () {"@"}) & "] LIKE " & spParam.ParameterName)
					Else
						acParams.Add ("[" & spParam.ParameterName.Trim (New Char () {"@"}) & "] = " & spParam.ParameterName)
					End If
				Next

				If  acParams.Count > 0 Then
					strQuery &= " WHERE " & Join (acParams.ToArray (), " AND ")
				End If

				' An empty or Nothing strOrderBy falls back to (SELECT NULL), so the statement
				' stays valid with no sort.
				strQuery &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange (aspParams)
					Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter (scmdCommand)
						sdaAdapter.Fill (dsDataSet, "PosSpecialProducts")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				Throw New ApplicationException ("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	#End Region

	#Region "Fill - Single Row Using Transaction"
	''' <summary>
	''' Loads by SpecialProductID inside the caller's transaction, for example to re-read a row
	''' after changing it before commit.
	''' </summary>
	Friend Shared Sub Fill (dsDataSet As DataSet,
						scConnection As SqlConnection,
						stTransaction As SqlTransaction,
						guidSpecialProductID As Guid)
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				strQuery = "SELECT [SpecialProductID], [SpecialProductSpecialID], [SpecialProductProductCode], [SpecialProductQuantity] FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID"

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddWithValue ("@SpecialProductID", guidSpecialProductID)
					Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter (scmdCommand)
						sdaAdapter.Fill (dsDataSet, "PosSpecialProducts")
					End Using
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				Throw New ApplicationException ("clsDbPosSpecialProducts.Fill: Error retrieving data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	#End Region

	#Region "Delete - Single Row"
	''' <summary>
	''' Opens a private connection from g_strConnectionString and deletes the rows whose
	''' SpecialProductID equals the Guid. Because the connection belongs only to this call, the
	''' delete joins no caller transaction and commits at once. An ID with no row is not an error:
	''' ExecuteNonQuery affects zero rows, and its count is discarded.
	''' </summary>
	Friend Shared Sub Delete (guidSpecialProductID As Guid)
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				strQuery = "DELETE FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID"

				Using scnConnection As SqlConnection = New SqlConnection (g_strConnectionString)
					scnConnection.Open ()

					Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scnConnection)
						scmdCommand.CommandTimeout = 60
						scmdCommand.Parameters.AddWithValue ("@SpecialProductID", guidSpecialProductID)
						' ExecuteNonQuery requires the open connection from the line above; it
						' returns the number of rows removed, which is not used.
						scmdCommand.ExecuteNonQuery ()
					End Using

					scnConnection.Close ()
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				' Delete failures carry a "Delete" prefix and keep the original exception as
				' InnerException.
				Throw New ApplicationException ("clsDbPosSpecialProducts.Delete: Error deleting data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	#End Region

	#Region "Delete - Multiple Rows Using Parameters"

	''' <summary>
	''' Deletes every row that matches all parameters, each compared with =, on a private
	''' connection. With no parameters the statement has no WHERE and deletes every row of the
	''' table.
	''' </summary>
	Friend Shared Sub Delete (ParamArray aspParams As SqlParameter())
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				Dim acParams As New List (Of String)
				Dim spParam As SqlParameter
				strQuery = "DELETE FROM [PosSpecialProducts]"

				' The connection is opened before the parameter names are checked, so a bad name
				' fails with the connection already open; the Using block disposes it in either
				' case.
				Using scnConnection As new SqlConnection (g_strConnectionString)
					scnConnection.Open ()

					For Each spParam In aspParams
						If  Not spParam.ParameterName.StartsWith ("@") Then
							Throw New ApplicationException ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						End If

						' String values use = here as well, so wildcard characters in a value are
						' matched literally.
						acParams.Add ("[" & spParam.ParameterName.Trim (New Char () {"@"}) & "] = " & spParam.ParameterName)
					Next

					If  acParams.Count > 0 Then
						strQuery &= " WHERE " & Join (acParams.ToArray (), " AND ")
					End If

					Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scnConnection)
						scmdCommand.CommandTimeout = 60
						scmdCommand.Parameters.AddRange (aspParams)
						scmdCommand.ExecuteNonQuery ()
					End Using

					scnConnection.Close ()
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				Throw New ApplicationException ("clsDbPosSpecialProducts.Delete: Error deleting data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	#End Region

	#Region "Delete - Single Row Using Connection"

	''' <summary>
	''' Deletes by ID on a connection the caller owns. ExecuteNonQuery needs that connection already
	''' open, and this method neither opens nor closes it. If the connection has a pending local
	''' transaction, SqlClient rejects this command because it carries none; the overload taking a
	''' SqlTransaction covers that case.
	''' </summary>
	Friend Shared Sub Delete (scConnection As SqlConnection,
					 guidSpecialProductID As Guid)
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				strQuery = "DELETE FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID"

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddWithValue ("@SpecialProductID", guidSpecialProductID)
					scmdCommand.ExecuteNonQuery ()
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				Throw New ApplicationException ("clsDbPosSpecialProducts.Delete: Error deleting data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	#End Region

	#Region "Delete - Multiple Rows Using Parameters Using Connection"

	''' <summary>
	''' Deletes with the parameter filter on the caller's open connection. An empty parameter list
	''' deletes every row, and the parameter objects follow the same one-command-only rule as in the
	''' Fill overloads.
	''' </summary>
	Friend Shared Sub Delete (scConnection As SqlConnection,
						 ParamArray aspParams As SqlParameter())
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				Dim acParams As New List (Of String)
				Dim spParam As SqlParameter
				strQuery = "DELETE FROM [PosSpecialProducts]"

				For Each spParam In aspParams
					If  Not spParam.ParameterName.StartsWith ("@") Then
						Throw New ApplicationException ("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If

					acParams.Add ("[" & spParam.ParameterName.Trim (New Char () {"@"}) & "] = " & spParam.ParameterName)
				Next

				If  acParams.Count > 0 Then
					strQuery &= " WHERE " & Join (acParams.ToArray (), " AND ")
				End If

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange (aspParams)
					' The affected-row count is discarded, so the caller learns nothing about how
					' many rows matched.
					scmdCommand.ExecuteNonQuery ()
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				Throw New ApplicationException ("clsDbPosSpecialProducts.Delete: Error deleting data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	#End Region

	#Region "Delete - Single Row Using Transaction"

	''' <summary>
	''' Deletes by ID as part of the caller's transaction. The row stays deleted only if the caller
	''' commits, and a rollback restores it. The connection must be the one the transaction was
	''' started on.
	''' </summary>
	Friend Shared Sub Delete (scConnection As SqlConnection,
					 stTransaction As SqlTransaction,
					 guidSpecialProductID As Guid)
		Using toTrace As New modPerformance.TraceObject ()
			Try
				Dim strQuery As String
				strQuery = "DELETE FROM [PosSpecialProducts] WHERE [SpecialProductID] = @SpecialProductID"

				Using scmdCommand As SqlCommand = New SqlCommand (strQuery, scConnection, stTransaction)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddWithValue ("@SpecialProductID", guidSpecialProductID)
					' Locks taken by this delete are held until the caller commits or rolls back,
					' so other sessions reading the same row may wait until then.
					scmdCommand.ExecuteNonQuery ()
				End Using
			Catch exThread As Threading.ThreadAbortException
				toTrace.Exception (exThread)
				Throw
			Catch ex As Exception
				toTrace.Exception (ex)
				Throw New ApplicationException ("clsDbPosSpecialProducts.Delete: Error deleting data from table ""PosSpecialProducts"": " & ex.Message, ex)
			End Try
		End Using
	End Sub
	#End Region

End Class
