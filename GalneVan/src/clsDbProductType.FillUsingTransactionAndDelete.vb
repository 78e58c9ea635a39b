Option Explicit On

Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic

Partial Public NotInheritable Class clsDbProductType

	''' <summary>
	''' Fills the dataset with the columns in the "ProductType" table.
	''' </summary>
	''' <param name="dsDataSet">The DataSet into which the data will be filled.</param>
	''' <param name="strOrderBy">The fields and order in which the data will be sorted.</param>
	''' <param name="scConnection">The <c>SqlConnection</c> object that will be used. It MUST already be open.</param>
	''' <param name="intfldProductTypeID">The criterion for selecting the data.</param>
	''' <remarks>
	''' Data is inserted into the table according to the <paramref name="strOrderBy"/> parameter.
	''' This is a SQL command matching what appears after the "ORDER BY" expression in a SQL statement.
	''' </remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intfldProductTypeID As Integer)

		' Reads the rows with the given fldProductTypeID, sorted by strOrderBy, which is appended
		' as SQL text. No transaction is attached; if scConnection has a pending local
		' transaction, ADO.NET refuses to run the command.
		Using objProfiler As New TraceObject

			' Every command in this class uses a 60 second timeout, double the ADO.NET default of
			' 30 seconds.
			Try
				' Create the query as string
				Dim strSQL1 As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Initialise the command object with the SQL string
				Using scCommand As New SqlCommand(strSQL1, scConnection)

					' Set the time out of the command
					scCommand.CommandTimeout = 60

					' Add parameters to the command object
					scCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

					' Open a data adapter and fill the data set with the data from the table
					Using daDataAdapter As New SqlDataAdapter(scCommand)
						' Fill adds to the DataSet's ProductType table, creating it if absent.
						' Rows already there are kept, so repeated calls accumulate rows unless a
						' primary key lets the adapter refresh matching rows.
						daDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using
			Catch ex1 As Threading.ThreadAbortException
				' ThreadAbortException is logged and rethrown as is, so the handler below does not
				' wrap it into an ApplicationException.
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				' Every other failure surfaces as ApplicationException, with the original
				' exception kept as InnerException.
				Throw New ApplicationException("clsDbProductType.Fill: Error retrieving data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Fills the dataset with the columns in the "ProductType" table.
	''' </summary>
	''' <param name="dsDataSet">The DataSet into which the data will be filled.</param>
	''' <param name="scConnection">The <c>SqlConnection</c> object that will be used. It MUST already be open.</param>
	''' <param name="stTransaction">The <c>SqlTransaction</c> object that will be used. Pass Nothing if there is no transaction to attach.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		' Reads every row of ProductType, attached to stTransaction when one is given.
		Using objProfiler As New TraceObject

			Try
				' Create the query as string
				Dim strSQL1 As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"

				' Initialise the command object with the SQL string
				Using scCommand As New SqlCommand(strSQL1, scConnection, stTransaction)

					' Set the time out of the command
					scCommand.CommandTimeout = 60

					' Open a data adapter and fill the data set with the data from the table
					Using daDataAdapter As New SqlDataAdapter(scCommand)
						daDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using
			Catch ex1 As Threading.ThreadAbortException
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				Throw New ApplicationException("clsDbProductType.Fill: Error retrieving data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Fills the dataset with the columns in the "ProductType" table.
	''' </summary>
	''' <param name="dsDataSet">The DataSet into which the data will be filled.</param>
	''' <param name="strOrderBy">The fields and order in which the data will be sorted.</param>
	''' <param name="scConnection">The <c>SqlConnection</c> object that will be used. It MUST already be open.</param>
	''' <param name="stTransaction">The <c>SqlTransaction</c> object that will be used. Pass Nothing if there is no transaction to attach.</param>
	''' <remarks>
	''' Data is inserted into the table according to the <paramref name="strOrderBy"/> parameter.
	''' This is a SQL command matching what appears after the "ORDER BY" expression in a SQL statement.
	''' </remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

		' Reads every row of ProductType sorted by strOrderBy, which is appended as SQL text and
		' must be a valid ORDER BY list.
		Using objProfiler As New TraceObject

			Try
				' Create the query as string
				Dim strSQL1 As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Initialise the command object with the SQL string
				Using scCommand As New SqlCommand(strSQL1, scConnection, stTransaction)

					' Set the time out of the command
					scCommand.CommandTimeout = 60

					' Open a data adapter and fill the data set with the data from the table
					Using daDataAdapter As New SqlDataAdapter(scCommand)
						daDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using
			Catch ex1 As Threading.ThreadAbortException
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				Throw New ApplicationException("clsDbProductType.Fill: Error retrieving data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Fills the dataset with the columns in the "ProductType" table.
	''' </summary>
	''' <param name="dsDataSet">The DataSet into which the data will be filled.</param>
	''' <param name="scConnection">The <c>SqlConnection</c> object that will be used. It MUST already be open.</param>
	''' <param name="stTransaction">The <c>SqlTransaction</c> object that will be used. Pass Nothing if there is no transaction to attach.</param>
	''' <param name="aspParams">An array of <c>SqlParameter</c> objects containing the field names and values to filter by.</param>
	''' <remarks>
	''' This method fills rows where ALL the specified fields are equal to the values specified.
	''' Only fields that are included in the parameters are checked. If a field is not specified,
	''' then rows are returned regardless of the field's value.
	''' </remarks>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())

		Using objProfiler As New TraceObject

			Try
				Dim strSQL As String
				Dim astrWhere As New List(Of String)

				' Create the query as string
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"

				' Build a list of parameters for the WHERE clause...
				For Each spParam As SqlParameter In aspParams

					' Check that parameter names are valid
					If Not spParam.ParameterName.StartsWith("@") Then
						' Each parameter name doubles as the column name: @fldProductTypeActive
						' yields "[fldProductTypeActive] = @fldProductTypeActive". The name must
						' therefore match a real column of ProductType, or the server rejects the
						' query. This exception is raised inside the Try, so the caller receives
						' it wrapped in a second ApplicationException.
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
					End If

					' Add the parameter to the WHERE clause
					astrWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
				Next

				' Build the complete query string
				If astrWhere.Count > 0 Then
					' Conditions are joined with AND, so a row must match every parameter. With no
					' parameters no WHERE clause is added and every row of ProductType is read.
					strSQL += " WHERE " + Join(astrWhere.ToArray(), " AND ")
				End If

				' Initialise the command object with the SQL string
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

					' Set the time out of the command
					scCommand.CommandTimeout = 60

					' Add parameters to the command object
					scCommand.Parameters.AddRange(aspParams)

					' Open a data adapter and fill the data set with the data from the table
					Using daDataAdapter As New SqlDataAdapter(scCommand)
						' AddRange above ties each SqlParameter in aspParams to this command's
						' parameter collection. A parameter can belong to only one collection, so
						' callers must create new SqlParameter objects for each call rather than
						' reusing them.
						daDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using
			Catch ex1 As Threading.ThreadAbortException
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				Throw New ApplicationException("clsDbProductType.Fill: Error retrieving data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Fills the dataset with the columns in the "ProductType" table.
	''' </summary>
	''' <param name="dsDataSet">The DataSet into which the data will be filled.</param>
	''' <param name="strOrderBy">The fields and order in which the data will be sorted.</param>
	''' <param name="scConnection">The <c>SqlConnection</c> object that will be used. It MUST already be open.</param>
	''' <param name="stTransaction">The <c>SqlTransaction</c> object that will be used. Pass Nothing if there is no transaction to attach.</param>
	''' <param name="aspParams">An array of <c>SqlParameter</c> objects containing the field names and values to filter by.</param>
	''' <remarks>
	''' Data is inserted into the table according to the <paramref name="strOrderBy"/> parameter.
	''' This is a SQL command matching what appears after the "ORDER BY" expression in a SQL statement.
	'''
	''' This method fills rows where ALL the specified fields are equal to the values specified.
	''' Only fields that are included in the parameters are checked. If a field is not specified,
	''' then rows are returned regardless of the field's value.
	''' </remarks>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())

		Using objProfiler As New TraceObject

			Try
				Dim strSQL As String
				Dim astrWhere As New List(Of String)

				' Create the query as string
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"

				' Build a list of parameters for the WHERE clause...
				For Each spParam As SqlParameter In aspParams

					' Check that parameter names are valid
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
					End If

					' Add the parameter to the WHERE clause
					astrWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
				Next

				' Build the complete query string
				If astrWhere.Count > 0 Then
					strSQL += " WHERE " + Join(astrWhere.ToArray(), " AND ")
				End If

				' strOrderBy is appended as SQL text after the WHERE clause, not passed as a
				' parameter, so it must itself be a valid ORDER BY list of ProductType columns.
				strSQL += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Initialise the command object with the SQL string
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

					' Set the time out of the command
					scCommand.CommandTimeout = 60

					' Add parameters to the command object
					scCommand.Parameters.AddRange(aspParams)

					' Open a data adapter and fill the data set with the data from the table
					Using daDataAdapter As New SqlDataAdapter(scCommand)
						daDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using
			Catch ex1 As Threading.ThreadAbortException
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				Throw New ApplicationException("clsDbProductType.Fill: Error retrieving data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Fills the dataset with the columns in the "ProductType" table.
	''' </summary>
	''' <param name="dsDataSet">The DataSet into which the data will be filled.</param>
	''' <param name="scConnection">The <c>SqlConnection</c> object that will be used. It MUST already be open.</param>
	''' <param name="stTransaction">The <c>SqlTransaction</c> object that will be used. Pass Nothing if there is no transaction to attach.</param>
	''' <param name="aspParams">An array of <c>SqlParameter</c> objects containing the field names and values to filter by. Full SQL wildcards may be used.</param>
	''' <remarks>
	''' This method fills rows using the standard SQL "LIKE" statement
	''' for each string field specified in the parameters. Non-string fields are checked
	''' for equality.
	''' </remarks>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())

		Using objProfiler As New TraceObject

			Try
				Dim strSQL As String
				Dim astrWhere As New List(Of String)

				' Create the query as string
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"

				' Build a list of parameters for the WHERE clause...
				For Each spParam As SqlParameter In aspParams

					' Check that parameter names are valid
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
					End If

					' Add the parameter to the WHERE clause
					If TypeOf spParam.Value Is String Then
						' String values are compared with LIKE, so % and _ inside the value act as
						' wildcards; a value of "Sub%" for @fldProductTypeDescription matches
						' every description starting with Sub.
						astrWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
					Else
						' Values of every other type, including numbers and Booleans, are compared
						' with equality.
						astrWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
					End If
				Next

				' Build the complete query string
				If astrWhere.Count > 0 Then
					strSQL += " WHERE " + Join(astrWhere.ToArray(), " AND ")
				End If

				' Initialise the command object with the SQL string
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

					' Set the time out of the command
					scCommand.CommandTimeout = 60

					' Add parameters to the command object
					scCommand.Parameters.AddRange(aspParams)

					' Open a data adapter and fill the data set with the data from the table
					Using daDataAdapter As New SqlDataAdapter(scCommand)
						daDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using
			Catch ex1 As Threading.ThreadAbortException
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				Throw New ApplicationException("clsDbProductType.Fill: Error retrieving data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Fills the dataset with the columns in the "ProductType" table.
	''' </summary>
	''' <param name="dsDataSet">The DataSet into which the data will be filled.</param>
	''' <param name="strOrderBy">The fields and order in which the data will be sorted.</param>
	''' <param name="scConnection">The <c>SqlConnection</c> object that will be used. It MUST already be open.</param>
	''' <param name="stTransaction">The <c>SqlTransaction</c> object that will be used. Pass Nothing if there is no transaction to attach.</param>
	''' <param name="aspParams">An array of <c>SqlParameter</c> objects containing the field names and values to filter by. Full SQL wildcards may be used.</param>
	''' <remarks>
	''' Data is inserted into the table according to the <paramref name="strOrderBy"/> parameter.
	''' This is a SQL command matching what appears after the "ORDER BY" expression in a SQL statement.
	'''
	''' This method fills rows using the standard SQL "LIKE" statement
	''' for each string field specified in the parameters. Non-string fields are checked
	''' for equality.
	''' </remarks>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())

		Using objProfiler As New TraceObject

			Try
				Dim strSQL As String
				Dim astrWhere As New List(Of String)

				' Create the query as string
				strSQL = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"

				' Build a list of parameters for the WHERE clause...
				For Each spParam As SqlParameter In aspParams

					' Check that parameter names are valid
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
					End If

					' Add the parameter to the WHERE clause
					If TypeOf spParam.Value Is String Then
						astrWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
					Else
						astrWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
					End If
				Next

				' Build the complete query string
				If astrWhere.Count > 0 Then
					strSQL += " WHERE " + Join(astrWhere.ToArray(), " AND ")
				End If

				' strOrderBy is appended as SQL text after the WHERE clause, not passed as a
				' parameter, so it must itself be a valid ORDER BY list of ProductType columns,
				' for example "[fldProductTypeOrder], [fldProductTypeDescription]".
				strSQL += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Initialise the command object with the SQL string
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

					' Set the time out of the command
					scCommand.CommandTimeout = 60

					' Add parameters to the command object
					scCommand.Parameters.AddRange(aspParams)

					' Open a data adapter and fill the data set with the data from the table
					Using daDataAdapter As New SqlDataAdapter(scCommand)
						daDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using
			Catch ex1 As Threading.ThreadAbortException
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				Throw New ApplicationException("clsDbProductType.Fill: Error retrieving data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Fills the dataset with the columns in the "ProductType" table.
	''' </summary>
	''' <param name="dsDataSet">The DataSet into which the data will be filled.</param>
	''' <param name="scConnection">The <c>SqlConnection</c> object that will be used. It MUST already be open.</param>
	''' <param name="stTransaction">The <c>SqlTransaction</c> object that will be used. Pass Nothing if there is no transaction to attach.</param>
	''' <param name="intfldProductTypeID">The criterion for selecting the data.</param>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intfldProductTypeID As Integer)

		' Reads the rows whose fldProductTypeID equals the given value. An unknown ID fills no
		' rows and raises no error.
		Using objProfiler As New TraceObject

			Try
				' Create the query as string
				Dim strSQL1 As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID"

				' Initialise the command object with the SQL string
				Using scCommand As New SqlCommand(strSQL1, scConnection, stTransaction)

					' Set the time out of the command
					scCommand.CommandTimeout = 60

					' Add parameters to the command object
					scCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

					' Open a data adapter and fill the data set with the data from the table
					Using daDataAdapter As New SqlDataAdapter(scCommand)
						daDataAdapter.Fill(dsDataSet, "ProductType")
					End Using
				End Using
			Catch ex1 As Threading.ThreadAbortException
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				Throw New ApplicationException("clsDbProductType.Fill: Error retrieving data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Delete a row from the ProductType table.
	''' </summary>
	''' <param name="intfldProductTypeID">The criterion for selecting which data to be deleted.</param>
	''' <remarks>
	''' It is recommended that <c>Delete(SqlConnection, SqlTransaction, Integer)</c> be used instead of <c>Delete(Integer)</c>.
	''' This variant creates a new instance of an SqlConnection everytime the method is called, which can limit performance if using this in a series of unspecified other database operations.
	''' </remarks>
	Friend Overloads Shared Sub Delete(ByVal intfldProductTypeID As Integer)

		Using objProfiler As New TraceObject

			Try
				' Create the delete SQL query
				Dim strSQL1 As String = "DELETE FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID"
				' This overload opens its own connection from g_strConnectionString, so the delete
				' commits on its own and is not part of any caller's transaction.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Initialise the command object with the SQL string
					Using scCommand As New SqlCommand(strSQL1, scConnection)

						' Set the time out of the command
						scCommand.CommandTimeout = 60

						' Add parameters to the command object
						scCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

						' Execute the SQL query
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch ex1 As Threading.ThreadAbortException
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				Throw New ApplicationException("clsDbProductType.Delete: Error deleting data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Delete a row from the ProductType table.
	''' </summary>
	''' <remarks>
	''' It is recommended that <c>Delete(SqlConnection, SqlTransaction, Integer)</c> be used instead of <c>Delete(Integer)</c>.
	''' This variant creates a new instance of an SqlConnection everytime the method is called, which can limit performance if using this in a series of unspecified other database operations.
	''' </remarks>
	Friend Overloads Shared Sub Delete(ByVal ParamArray aspParams As SqlParameter())

		Using objProfiler As New TraceObject

			Try
				Dim strSQL As String
				Dim astrWhere As New List(Of String)

				' Create the delete SQL query
				strSQL = "DELETE FROM [ProductType]"

				' Build a list of parameters for the WHERE clause...
				Using scConnection As New SqlConnection(g_strConnectionString)
					' The connection is opened before the parameter names are checked; if a check
					' throws, the Using block still closes it.
					scConnection.Open()

					For Each spParam As SqlParameter In aspParams

						' Check that parameter names are valid
						If Not spParam.ParameterName.StartsWith("@") Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
						End If

						' Add the parameter to the WHERE clause
						astrWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
					Next

					' Build the complete query string
					If astrWhere.Count > 0 Then
						' With no parameters no WHERE clause is added, so the statement deletes
						' every row in ProductType.
						strSQL += " WHERE " + Join(astrWhere.ToArray(), " AND ")
					End If

					' Initialise the command object with the SQL string
					Using scCommand As New SqlCommand(strSQL, scConnection)

						' Set the time out of the command
						scCommand.CommandTimeout = 60

						' Add parameters to the command object
						scCommand.Parameters.AddRange(aspParams)

						' Execute the SQL query
						scCommand.ExecuteNonQuery()
					End Using
					scConnection.Close()
				End Using
			Catch ex1 As Threading.ThreadAbortException
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				Throw New ApplicationException("clsDbProductType.Delete: Error deleting data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Delete a row from the ProductType table.
	''' </summary>
	''' <param name="scConnection">The <c>SqlConnection</c> object that will be used. It MUST already be open.</param>
	''' <param name="intfldProductTypeID">The criterion for selecting which data to be deleted.</param>
	Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal intfldProductTypeID As Integer)

		' No transaction is attached; if scConnection has a pending local transaction, ADO.NET
		' rejects the command, so the overload taking stTransaction must be used then. An ID that
		' matches no row deletes nothing and raises no error.
		Using objProfiler As New TraceObject

			Try
				' Create the delete SQL query
				Dim strSQL1 As String = "DELETE FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID"

				' Initialise the command object with the SQL string
				Using scCommand As New SqlCommand(strSQL1, scConnection)

					' Set the time out of the command
					scCommand.CommandTimeout = 60

					' Add parameters to the command object
					scCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

					' Execute the SQL query
					scCommand.ExecuteNonQuery()
				End Using
			Catch ex1 As Threading.ThreadAbortException
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				Throw New ApplicationException("clsDbProductType.Delete: Error deleting data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Delete a row from the ProductType table.
	''' </summary>
	''' <param name="scConnection">The <c>SqlConnection</c> object that will be used. It MUST already be open.</param>
	''' <remarks>
	''' Only fields passed as parameters are checked.
	''' Unspecified fields are not checked for any value.
	''' </remarks>
	Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())

		' No transaction is attached; if scConnection has a pending local transaction, ADO.NET
		' rejects the command, so the overload taking stTransaction must be used then.
		Using objProfiler As New TraceObject

			Try
				Dim strSQL As String
				Dim astrWhere As New List(Of String)

				' Create the delete SQL query
				strSQL = "DELETE FROM [ProductType]"

				' Build a list of parameters for the WHERE clause...
				For Each spParam As SqlParameter In aspParams

					' Check that parameter names are valid
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
					End If

					' Add the parameter to the WHERE clause
					astrWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
				Next

				' Build the complete query string
				If astrWhere.Count > 0 Then
					' With no parameters no WHERE clause is added, so the statement deletes every
					' row in ProductType.
					strSQL += " WHERE " + Join(astrWhere.ToArray(), " AND ")
				End If

				' Initialise the command object with the SQL string
				Using scCommand As New SqlCommand(strSQL, scConnection)

					' Set the time out of the command
					scCommand.CommandTimeout = 60

					' Add parameters to the command object
					scCommand.Parameters.AddRange(aspParams)

					' Execute the SQL query
					scCommand.ExecuteNonQuery()
				End Using
			Catch ex1 As Threading.ThreadAbortException
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				Throw New ApplicationException("clsDbProductType.Delete: Error deleting data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Delete a row from the ProductType table.
	''' </summary>
	''' <param name="scConnection">The <c>SqlConnection</c> object that will be used. It MUST already be open.</param>
	''' <param name="stTransaction">The <c>SqlTransaction</c> object that will be used. Pass Nothing if there is no transaction to attach.</param>
	''' <param name="intfldProductTypeID">The criterion for selecting which data to be deleted.</param>
	Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intfldProductTypeID As Integer)

		' Deletes every row with this fldProductTypeID; if none matches, nothing is deleted and no
		' error is raised, since the affected row count is not checked.
		Using objProfiler As New TraceObject

			Try
				' Create the delete SQL query
				Dim strSQL1 As String = "DELETE FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID"

				' Initialise the command object with the SQL string
				Using scCommand As New SqlCommand(strSQL1, scConnection, stTransaction)

					' Set the time out of the command
					scCommand.CommandTimeout = 60

					' Add parameters to the command object
					scCommand.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)

					' Execute the SQL query
					scCommand.ExecuteNonQuery()
				End Using
			Catch ex1 As Threading.ThreadAbortException
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				Throw New ApplicationException("clsDbProductType.Delete: Error deleting data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub

	''' <summary>
	''' Delete a row from the ProductType table.
	''' </summary>
	''' <param name="scConnection">The <c>SqlConnection</c> object that will be used. It MUST already be open.</param>
	''' <param name="stTransaction">The <c>SqlTransaction</c> object that will be used. Pass Nothing if there is no transaction to attach.</param>
	''' <remarks>
	''' Only fields passed as parameters are checked.
	''' Unspecified fields are not checked for any value.
	''' </remarks>
	Friend Overloads Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter())

		Using objProfiler As New TraceObject

			Try
				Dim strSQL As String
				Dim astrWhere As New List(Of String)

				' Create the delete SQL query
				strSQL = "DELETE FROM [ProductType]"

				' Build a list of parameters for the WHERE clause...
				For Each spParam As SqlParameter In aspParams

					' Check that parameter names are valid
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
					End If

					' Add the parameter to the WHERE clause
					astrWhere.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
				Next

				' Build the complete query string
				If astrWhere.Count > 0 Then
					' With no parameters no WHERE clause is added, so the statement deletes every
					' row in ProductType.
					strSQL += " WHERE " + Join(astrWhere.ToArray(), " AND ")
				End If

				' Initialise the command object with the SQL string
				Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)

					' Set the time out of the command
					scCommand.CommandTimeout = 60

					' Add parameters to the command object
					scCommand.Parameters.AddRange(aspParams)

					' Execute the SQL query
					scCommand.ExecuteNonQuery()
				End Using
			Catch ex1 As Threading.ThreadAbortException
				objProfiler.Exception(ex1)
				Throw
			Catch ex As Exception
				objProfiler.Exception(ex)
				Throw New ApplicationException("clsDbProductType.Delete: Error deleting data from table ""ProductType"": " + ex.Message, ex)
			End Try

		End Using

	End Sub


    ''' <summary>
    ''' Lookup a datarow from a ProductType datatable in memory
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtProductType, ByVal ParamArray aspParams As SqlParameter()) As clsDrProductType

        ' Filters rows already held in dtTable without any database access; the parameters only
        ' supply names and values and are never sent to the server.
        Using objProfiler As New TraceObject

            Dim astrWhere As New List(Of String)

            Try

                ' Build a list of parameters for the WHERE clause...
                For Each spParam As SqlParameter In aspParams

                    ' Check that parameter names are valid
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If

                    ' Add the parameter to the WHERE clause
                    If TypeOf spParam.Value Is String Then

                        ' DataTable.Select takes a filter expression, not T-SQL, so string values
                        ' are written inline in single quotes with any quote doubled; for example
                        ' O'Neil becomes 'O''Neil'. Column names are not bracketed here, and
                        ' Substring(1) drops only the leading "@".
                        astrWhere.Add(spParam.ParameterName.Substring(1) + " = '" + CStr(spParam.Value).Replace("'", "''") + "'")

                    ElseIf TypeOf spParam.Value Is Boolean Then

                        ' CStr of a Boolean gives True or False, which the Select expression
                        ' syntax reads as Boolean literals.
                        astrWhere.Add(spParam.ParameterName.Substring(1) + " = " + CStr(CBool(spParam.Value)))

                    ElseIf TypeOf spParam.Value Is DateTime Then

                        ' Select expressions delimit dates with #. Formatting with the invariant
                        ' culture keeps the order of month and day and the separators independent
                        ' of the machine's regional settings.
                        astrWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) + " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))

                    ElseIf IsNumeric(spParam.Value) Then

                        ' Invariant formatting keeps the decimal point as ".", so 2.5 is written
                        ' as 2.5 rather than 2,5 on cultures that use a comma. The String test
                        ' runs first, so a numeric-looking string such as "12" is still compared
                        ' as quoted text.
                        astrWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) + " = {0}", spParam.Value))

                    ElseIf TypeOf spParam.Value Is Guid Then

                        ' A Guid is written in quotes in its standard hyphenated string form.
                        astrWhere.Add(spParam.ParameterName.Substring(1) + " = '" + spParam.Value.ToString + "'")
                    Else
                        ' Any other type throws here, including DBNull. A parameter whose Value is
                        ' Nothing fails on GetType with a NullReferenceException, which the
                        ' handler below also wraps.
                        Throw New ApplicationException("Cannot select by data type '" + spParam.Value.GetType.ToString + "' on field [" + spParam.ParameterName.Substring(1) + "]")
                    End If
                Next

                ' do the query and return the first datarow
                Dim adrRows() As clsDrProductType = dtTable.Select(String.Join(" AND ", astrWhere.ToArray))

                ' With no parameters the filter is empty and Select returns every row, so the
                ' first row of the table comes back. When several rows match, only the first in
                ' the order Select returns them is used; Nothing means no row matched.
                If adrRows Is Nothing OrElse adrRows.Length = 0 Then
                    Return Nothing
                Else
                    Return adrRows(0)
                End If

            Catch ex1 As Threading.ThreadAbortException
                ' Unlike the other methods, ThreadAbortException is rethrown here without being
                ' logged.
                Throw
            Catch ex As Exception
                objProfiler.Exception(ex)
                Throw New ApplicationException("clsDbProductType.LookupDataRowFromTable: Error filtering data in table ""ProductType"": " + ex.Message, ex)
            End Try

        End Using

    End Function

End Class
