Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductSuppliers

	''' <summary>
	''' Retrieve from database into Dataset that matches SqlCommand
	''' </summary>
	''' <param name="scConnection">Connection to DB</param>
	''' <param name="stTransaction">Transaction</param>
	''' <param name="aspParams">Query parameters</param>
	''' <returns>Populated named table DataSet object</returns>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductSuppliers
		' Builds an equality filter from the parameters and returns a new data set with the
		' matching rows in table "ProductSuppliers". With no parameters every row is returned.
		' stTransaction may be Nothing, but when given it must belong to scConnection. The adapter
		' opens a closed connection for the fill and closes it again, and leaves an open one open.
		Using oTrace As New TraceObject
			Try
				Dim strCommand As String
				Dim spParam As SqlParameter
				Dim aParamList As New List(Of String)

				' Build string for command
				strCommand = "SELECT [ProductSuppliersID], " _
					& "[fldProductCode], " _
					& "[fldSupplierCode], " _
					& "[ProductSuppliersOrder], " _
					& "[ProductSuppliersCode], " _
					& "[ProductSuppliersIsActive] FROM [ProductSuppliers]"

				' Check all query parameters
				For Each spParam In aspParams
					' Every name needs the leading '@' because the column name is taken from it.
					' The exception thrown here is caught by the handler below and wrapped, so
					' callers see it inside the general retrieval error.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
							& spParam.ParameterName)
					Else
						' The name without '@' is used as the column, so "@fldSupplierCode" gives
						' "[fldSupplierCode] = @fldSupplierCode". A name that is not a column of
						' ProductSuppliers fails only when the query runs. A DBNull value produces
						' "= NULL", which matches no rows under SQL Server's default ANSI_NULLS
						' setting.
						aParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next

				' Add parameters
				If aParamList.Count > 0 Then
					' Conditions are joined with AND, so two parameters give "WHERE
					' [fldProductCode] = @fldProductCode AND [fldSupplierCode] =
					' @fldSupplierCode".
					strCommand &= " WHERE " & Join(aParamList.ToArray, " AND ")
				End If

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
					' Sixty seconds, double the SqlCommand default of 30. The caller's parameters
					' are attached to this command next. A SqlParameter can be held by only one
					' command's collection, so each call needs its own parameter objects.
					scCommand.CommandTimeout = 60

					' Add paramters to command parameter list
					scCommand.Parameters.AddRange(aspParams)

					' Create adapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

						' Create dataset
						GetDataSet = New clsDsProductSuppliers

						' Get data from database
						sdaDataAdapter.Fill(GetDataSet, "ProductSuppliers")

					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				' ThreadAbortException is caught before the general handler so that it is traced
				' and rethrown with its own type rather than wrapped. The runtime raises it again
				' at the end of any catch block anyway.
				oTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				oTrace.Exception(ex)
				' Every other failure, including a bad parameter name, reaches the caller as an
				' ApplicationException with the original exception as InnerException.
				Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Retrieve from database into Dataset that matches SqlCommand
	''' </summary>
	''' <param name="strOrderBy">Sort order</param>
	''' <param name="scConnection">Connection to DB</param>
	''' <param name="stTransaction">Transaction</param>
	''' <param name="aspParams">Query parameters</param>
	''' <returns>Populated named table DataSet object</returns>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductSuppliers
		' Uses the same filter as GetDataSet, followed by an ORDER BY clause.
		Using oTrace As New TraceObject
			Try
				Dim strCommand As String
				Dim spParam As SqlParameter
				Dim aParamList As New List(Of String)

				' Build string for command
				strCommand = "SELECT [ProductSuppliersID], " _
					& "[fldProductCode], " _
					& "[fldSupplierCode], " _
					& "[ProductSuppliersOrder], " _
					& "[ProductSuppliersCode], " _
					& "[ProductSuppliersIsActive] FROM [ProductSuppliers]"

				' Check all query parameters
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
							& spParam.ParameterName)
					Else
						aParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next

				' Add parameters
				If aParamList.Count > 0 Then
					strCommand &= " WHERE " & Join(aParamList.ToArray, " AND ")
				End If
				' ORDER BY must follow WHERE, so it is appended last. strOrderBy goes into the SQL
				' text as given and must be a valid ORDER BY list, for example
				' "[ProductSuppliersOrder], [fldSupplierCode] DESC".
				strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					' Add paramters to command parameter list
					scCommand.Parameters.AddRange(aspParams)

					' Create adapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

						' Create dataset
						GetDataSetSort = New clsDsProductSuppliers

						' Get data from database
						sdaDataAdapter.Fill(GetDataSetSort, "ProductSuppliers")

					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				oTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Retrieve from database into Dataset that matches SqlCommand
	''' </summary>
	''' <param name="scConnection">Connection to DB</param>
	''' <param name="stTransaction">Transaction</param>
	''' <param name="aspParams">Query parameters</param>
	''' <returns>Populated named table DataSet object</returns>
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductSuppliers
		' Parameters whose value is a String are matched with LIKE. All other parameters use
		' equality.
		Using oTrace As New TraceObject
			Try
				Dim strCommand As String
				Dim spParam As SqlParameter
				Dim aParamList As New List(Of String)

				' Build string for command
				strCommand = "SELECT [ProductSuppliersID], " _
					& "[fldProductCode], " _
					& "[fldSupplierCode], " _
					& "[ProductSuppliersOrder], " _
					& "[ProductSuppliersCode], " _
					& "[ProductSuppliersIsActive] FROM [ProductSuppliers]"

				' Check all query parameters
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
							& spParam.ParameterName)
					Else
						' The choice follows the runtime type of Value, not SqlDbType. The caller
						' supplies the wildcards: "@fldProductCode" with "AB%" matches codes
						' starting with "AB". The characters '_' and '[' in the value also act as
						' pattern characters.
						If TypeOf (spParam.Value) Is String Then
							aParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
						Else
							aParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
						End If
					End If
				Next

				' Add parameters
				If aParamList.Count > 0 Then
					strCommand &= " WHERE " & Join(aParamList.ToArray, " AND ")
				End If

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					' Add paramters to command parameter list
					scCommand.Parameters.AddRange(aspParams)

					' Create adapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

						' Create dataset
						GetDataSetLike = New clsDsProductSuppliers

						' Get data from database
						sdaDataAdapter.Fill(GetDataSetLike, "ProductSuppliers")

					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				oTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Retrieve from database into Dataset that matches SqlCommand
	''' </summary>
	''' <param name="strOrderBy">Sort order</param>
	''' <param name="scConnection">Connection to DB</param>
	''' <param name="stTransaction">Transaction</param>
	''' <param name="aspParams">Query parameters</param>
	''' <returns>Populated named table DataSet object</returns>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductSuppliers
		' Uses the LIKE filter of GetDataSetLike together with the ORDER BY of GetDataSetSort.
		Using oTrace As New TraceObject
			Try
				Dim strCommand As String
				Dim spParam As SqlParameter
				Dim aParamList As New List(Of String)

				' Build string for command
				strCommand = "SELECT [ProductSuppliersID], " _
					& "[fldProductCode], " _
					& "[fldSupplierCode], " _
					& "[ProductSuppliersOrder], " _
					& "[ProductSuppliersCode], " _
					& "[ProductSuppliersIsActive] FROM [ProductSuppliers]"

				' Check all query parameters
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
							& spParam.ParameterName)
					Else
						' String values use LIKE with caller-supplied wildcards. Other values,
						' including DBNull, use equality.
						If TypeOf (spParam.Value) Is String Then
							aParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
						Else
							aParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
						End If
					End If
				Next

				' Add parameters
				If aParamList.Count > 0 Then
					strCommand &= " WHERE " & Join(aParamList.ToArray, " AND ")
				End If
				' strOrderBy is inserted verbatim after the WHERE clause, so a malformed
				' list makes the query fail.
				strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					' Add paramters to command parameter list
					scCommand.Parameters.AddRange(aspParams)

					' Create adapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

						' Create dataset
						GetDataSetLikeSort = New clsDsProductSuppliers

						' Get data from database
						sdaDataAdapter.Fill(GetDataSetLikeSort, "ProductSuppliers")

					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				oTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Search data and populate DataSet
	''' </summary>
	''' <param name="scConnection">Connection to use</param>
	''' <param name="stTransaction">Transaction to use. Can be null.</param>
	''' <param name="guidProductSuppliersID">Record ID</param>
	''' <returns>Populated named table DataSet object</returns>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductSuppliersID As Guid) As clsDsProductSuppliers
		' Returns a new data set whose table holds the rows with this ID. If none match, the table
		' is empty rather than Nothing. stTransaction may be Nothing.
		Using oTrace As New TraceObject
			Try
				Dim strCommand As String

				' Sql command
				strCommand = "SELECT [ProductSuppliersID], " _
					& "[fldProductCode], " _
					& "[fldSupplierCode], " _
					& "[ProductSuppliersOrder], " _
					& "[ProductSuppliersCode], " _
					& "[ProductSuppliersIsActive] FROM [ProductSuppliers] " _
					& "WHERE [ProductSuppliersID] = @ProductSuppliersID"

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
					' The Guid is bound as a parameter, so no name check is needed here.
					scCommand.CommandTimeout = 60

					' Add paramters to command parameters
					scCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)

					' Create adapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

						' Create dataset
						GetDataSet = New clsDsProductSuppliers

						' Get data from database
						sdaDataAdapter.Fill(GetDataSet, "ProductSuppliers")

					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				oTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbProductSuppliers.GetDataSet: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Search data and populate Dataset that matches SqlCommand
	''' </summary>
	''' <param name="scConnection">Connection to use</param>
	''' <param name="stTransaction">Transaction to use. Can be null.</param>
	''' <param name="guidProductSuppliersID">Record ID</param>
	''' <returns>Populated named table DataSet object</returns>
	Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidProductSuppliersID As Guid) As clsDsProductSuppliers
		' Runs the same query as GetDataSet(Guid). The result is a whole data set, not a single
		' row, so callers read the first row of table "ProductSuppliers" and must handle an empty
		' table.
		Using oTrace As New TraceObject
			Try
				Dim strCommand As String

				' Sql command
				strCommand = "SELECT [ProductSuppliersID], " _
					& "[fldProductCode], " _
					& "[fldSupplierCode], " _
					& "[ProductSuppliersOrder], " _
					& "[ProductSuppliersCode], " _
					& "[ProductSuppliersIsActive] FROM [ProductSuppliers] " _
					& "WHERE [ProductSuppliersID] = @ProductSuppliersID"

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					' Add parameters to command parameters
					scCommand.Parameters.AddWithValue("@ProductSuppliersID", guidProductSuppliersID)

					' Create adapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

						' Create dataset
						GetRecord = New clsDsProductSuppliers

						' Get data from database
						sdaDataAdapter.Fill(GetRecord, "ProductSuppliers")

					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				oTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbProductSuppliers.GetRecord: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Retrieve from database into Dataset that matches SqlCommand
	''' </summary>
	''' <param name="scConnection">Connection to DB</param>
	''' <param name="stTransaction">Transaction</param>
	''' <param name="aspParams">Query parameters</param>
	''' <returns>Populated named table DataSet object</returns>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductSuppliers
		' Uses the same equality filter as GetDataSet with parameters. With no parameters it
		' returns every row, not one record.
		Using oTrace As New TraceObject
			Try
				Dim strCommand As String
				Dim spParam As SqlParameter
				Dim aParamList As New List(Of String)

				' Build string for command
				strCommand = "SELECT [ProductSuppliersID], " _
					& "[fldProductCode], " _
					& "[fldSupplierCode], " _
					& "[ProductSuppliersOrder], " _
					& "[ProductSuppliersCode], " _
					& "[ProductSuppliersIsActive] FROM [ProductSuppliers]"

				' Check all query parameters
				For Each spParam In aspParams
					' The leading '@' is required because the column name is taken from the
					' parameter name.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
							& spParam.ParameterName)
					Else
						aParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next

				' Add parameters
				If aParamList.Count > 0 Then
					strCommand &= " WHERE " & Join(aParamList.ToArray, " AND ")
				End If

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					' Add paramters to command parameter list
					scCommand.Parameters.AddRange(aspParams)

					' Create adapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

						' Create dataset
						GetRecord = New clsDsProductSuppliers

						' Get data from database
						sdaDataAdapter.Fill(GetRecord, "ProductSuppliers")

					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				oTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbProductSuppliers.GetRecord: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Retrieve from database into Dataset that matches SqlCommand
	''' </summary>
	''' <param name="scConnection">Connection to DB</param>
	''' <param name="stTransaction">Transaction</param>
	''' <param name="aspParams">Query parameters</param>
	''' <returns>Populated named table DataSet object</returns>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductSuppliers
		' Uses the same LIKE-or-equality rule as GetDataSetLike, chosen per parameter by the type
		' of its value.
		Using oTrace As New TraceObject
			Try
				Dim strCommand As String
				Dim spParam As SqlParameter
				Dim aParamList As New List(Of String)

				' Build string for command
				strCommand = "SELECT [ProductSuppliersID], " _
					& "[fldProductCode], " _
					& "[fldSupplierCode], " _
					& "[ProductSuppliersOrder], " _
					& "[ProductSuppliersCode], " _
					& "[ProductSuppliersIsActive] FROM [ProductSuppliers]"

				' Check all query parameters
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
							& spParam.ParameterName)
					Else
						' The test is on the value's type, so a String passed for a non-text
						' column is still compared with LIKE.
						If TypeOf (spParam.Value) Is String Then
							aParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
						Else
							aParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
						End If
					End If
				Next

				' Add parameters
				If aParamList.Count > 0 Then
					strCommand &= " WHERE " & Join(aParamList.ToArray, " AND ")
				End If

				' Create command
				Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
					scCommand.CommandTimeout = 60

					' Add paramters to command parameter list
					scCommand.Parameters.AddRange(aspParams)

					' Create adapter
					Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

						' Create dataset
						GetRecordLike = New clsDsProductSuppliers

						' Get data from database
						sdaDataAdapter.Fill(GetRecordLike, "ProductSuppliers")

					End Using
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				oTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbProductSuppliers.GetRecord: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Search data and populate DataSet
	''' </summary>
	''' <param name="dsDataSet">Empty typed DataSet object</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
		' Opens its own connection from g_strConnectionString and uses no transaction, so it runs
		' outside any transaction a caller holds. Rows go into the caller's data set, in table
		' "ProductSuppliers".
		Using oTrace As New TraceObject
			Try
				Dim strCommand As String

				' Sql command
				strCommand = "SELECT [ProductSuppliersID], " _
					& "[fldProductCode], " _
					& "[fldSupplierCode], " _
					& "[ProductSuppliersOrder], " _
					& "[ProductSuppliersCode], " _
					& "[ProductSuppliersIsActive] FROM [ProductSuppliers]"

				' Create connection
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create command
					Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
						scCommand.CommandTimeout = 60

						' Create adapter
						Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

							' Get data from database
							sdaDataAdapter.Fill(dsDataSet, "ProductSuppliers")

						End Using
					End Using
					' The Using block also closes the connection when an exception leaves early.
					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				oTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Search data and populate DataSet with sorting
	''' </summary>
	''' <param name="dsDataSet">Empty typed DataSet object</param>
	''' <param name="strOrderBy">Sort order</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
		' Loads every row into the caller's data set in the order given by strOrderBy, on its own
		' connection.
		Using oTrace As New TraceObject
			Try
				Dim strCommand As String

				' Sql command
				strCommand = "SELECT [ProductSuppliersID], " _
					& "[fldProductCode], " _
					& "[fldSupplierCode], " _
					& "[ProductSuppliersOrder], " _
					& "[ProductSuppliersCode], " _
					& "[ProductSuppliersIsActive] FROM [ProductSuppliers] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create connection
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create command
					Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
						scCommand.CommandTimeout = 60

						' Create adapter
						Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

							' Get data from database
							sdaDataAdapter.Fill(dsDataSet, "ProductSuppliers")

						End Using
					End Using
					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				oTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieve from database into Dataset that matches SqlCommand
	''' </summary>
	''' <param name="dsDataSet">Empty typed Dataset object</param>
	''' <param name="aspParams">Query parameters</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
		' Applies the equality filter of GetDataSet, but fills the caller's data set on a new
		' connection with no transaction.
		Using oTrace As New TraceObject
			Try
				Dim strCommand As String
				Dim spParam As SqlParameter
				Dim aParamList As New List(Of String)

				' Build string for command
				strCommand = "SELECT [ProductSuppliersID], " _
					& "[fldProductCode], " _
					& "[fldSupplierCode], " _
					& "[ProductSuppliersOrder], " _
					& "[ProductSuppliersCode], " _
					& "[ProductSuppliersIsActive] FROM [ProductSuppliers]"

				' Check all query parameters
				For Each spParam In aspParams
					' A name without '@' stops the fill before any connection is opened.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
							& spParam.ParameterName)
					Else
						aParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next

				' Add parameters
				If aParamList.Count > 0 Then
					strCommand &= " WHERE " & Join(aParamList.ToArray, " AND ")
				End If

				' Create connection
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create command
					Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
						scCommand.CommandTimeout = 60

						' Add paramters to command parameter list
						scCommand.Parameters.AddRange(aspParams)

						' Create adapter
						Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

							' Get data from database
							sdaDataAdapter.Fill(dsDataSet, "ProductSuppliers")

						End Using
					End Using
					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				oTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Search data and populate DataSet with sorting
	''' </summary>
	''' <param name="dsDataSet">Empty typed DataSet object</param>
	''' <param name="strOrderBy">Sort order</param>
	''' <param name="aspParams">Query parameters</param>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		' Combines the equality filter with strOrderBy and fills the caller's data set on its own
		' connection.
		Using oTrace As New TraceObject
			Try
				Dim strCommand As String
				Dim spParam As SqlParameter
				Dim aParamList As New List(Of String)

				' Build string for command
				strCommand = "SELECT [ProductSuppliersID], " _
					& "[fldProductCode], " _
					& "[fldSupplierCode], " _
					& "[ProductSuppliersOrder], " _
					& "[ProductSuppliersCode], " _
					& "[ProductSuppliersIsActive] FROM [ProductSuppliers]"

				' Check all query parameters
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
							& spParam.ParameterName)
					Else
						aParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next

				' Add parameters
				If aParamList.Count > 0 Then
					strCommand &= " WHERE " & Join(aParamList.ToArray, " AND ")
				End If
				' The ORDER BY clause is added after the optional WHERE clause, so it stays valid
				' whether or not parameters are given.
				strCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create connection
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create command
					Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
						scCommand.CommandTimeout = 60

						' Add paramters to command parameter list
						scCommand.Parameters.AddRange(aspParams)

						' Create adapter
						Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

							' Get data from database
							sdaDataAdapter.Fill(dsDataSet, "ProductSuppliers")

						End Using
					End Using
					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				oTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Retrieve from database into Dataset that matches SqlCommand
	''' </summary>
	''' <param name="dsDataSet">Empty typed Dataset object</param>
	''' <param name="aspParams">Query parameters</param>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
		' Fills the caller's data set using LIKE for String values and equality for all other
		' values, on a new connection with no transaction.
		Using oTrace As New TraceObject
			Try
				Dim strCommand As String
				Dim spParam As SqlParameter
				Dim aParamList As New List(Of String)

				' Build string for command
				strCommand = "SELECT [ProductSuppliersID], " _
					& "[fldProductCode], " _
					& "[fldSupplierCode], " _
					& "[ProductSuppliersOrder], " _
					& "[ProductSuppliersCode], " _
					& "[ProductSuppliersIsActive] FROM [ProductSuppliers]"

				' Check all query parameters
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " _
							& spParam.ParameterName)
					Else
						' An empty string value with LIKE matches only empty column values. To
						' match everything, pass "%".
						If TypeOf (spParam.Value) Is String Then
							aParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
						Else
							aParamList.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
						End If
					End If
				Next

				' Add parameters
				If aParamList.Count > 0 Then
					strCommand &= " WHERE " & Join(aParamList.ToArray, " AND ")
				End If

				' Create connection
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create command
					Using scCommand As New SqlClient.SqlCommand(strCommand, scConnection)
						scCommand.CommandTimeout = 60

						' Add paramters to command parameter list
						scCommand.Parameters.AddRange(aspParams)

						' Create adapter
						Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

							' Get data from database
							sdaDataAdapter.Fill(dsDataSet, "ProductSuppliers")

						End Using
					End Using
					scConnection.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				oTrace.Exception(exThread)
				Throw
			Catch ex As System.Exception
				oTrace.Exception(ex)
				Throw New ApplicationException("clsDbProductSuppliers.Fill: Error retrieving data from table ""ProductSuppliers"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

End Class
