Partial Public NotInheritable Class clsDbProductAdditional
	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="aspParams">SqlParameters to add to this call</param>
	Friend Shared Sub Fill(dsDataSet As System.Data.DataSet, ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
		' Builds the WHERE clause from the parameters themselves. Each parameter's name without
		' its '@' is taken as the column to match, and all conditions must hold. With no
		' parameters every row of the table is loaded. The trace object spans the whole body,
		' catch blocks included, so failures are recorded on it before it is disposed.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				' Every overload in this class selects this same column list into the same table
				' name. A change here has to be made in all of them, or the DataTable's columns
				' will differ depending on which overload filled it first.
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

				Dim astrWheres As New List(Of String)

				For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
					' Names are checked before any connection is opened, so a bad name fails
					' without touching the database. The throw sits inside the Try, so it reaches
					' the caller wrapped by the general catch below.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' For example "@ProductCode" gives "[ProductCode] = @ProductCode". Trim strips
					' '@' from both ends of the name, and what remains must be a column of
					' ProductAdditional or the server rejects the query.
					astrWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' Two parameters "@ProductCode" and "@VehicleID" give "WHERE [ProductCode] =
				' @ProductCode AND [VehicleID] = @VehicleID".
				If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray, " AND ")

				' A fresh connection is opened from g_strConnectionString for this call only. The
				' Using block disposes it even when Fill throws.
				Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
						' Sixty seconds, twice the SqlCommand default of thirty.
						cmSQL.CommandTimeout = 60
						' AddRange attaches the caller's own SqlParameter objects to this command.
						' A SqlParameter can belong to only one parameter collection at a time, so
						' the same instances cannot be added to another command while they are
						' attached to this one.
						cmSQL.Parameters.AddRange(aspParams)
						Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
							' If the DataSet already holds a "ProductAdditional" table, the rows
							' are appended to it. Unless that table has a primary key, loading
							' twice yields every row twice.
							daAdapter.Fill(dsDataSet, "ProductAdditional")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				' Every overload uses the same "Fill" prefix in this message, so the inner
				' exception's stack trace shows which one failed.
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="aspParams">SqlParameters to add to this call</param>
	Friend Shared Sub FillSort(dsDataSet As System.Data.DataSet, strOrderBy As String, ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
		' Same filtering as the parameter overload of Fill, followed by an ORDER BY.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

				Dim astrWheres As New List(Of String)

				For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					astrWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray, " AND ")

				' strOrderBy is appended as given, after the WHERE clause. It must be a complete
				' ORDER BY list such as "[ProductCode], [ProductLogDateTime] DESC".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
						cmSQL.CommandTimeout = 60
						cmSQL.Parameters.AddRange(aspParams)
						Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
							daAdapter.Fill(dsDataSet, "ProductAdditional")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="aspParams">SqlParameters to add to this call</param>
	Friend Shared Sub FillLike(dsDataSet As System.Data.DataSet, ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
		' Like Fill, but string values are matched as patterns. No wildcards are added here, so
		' the caller puts them in the value, for example "AB%" for codes starting with AB.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

				Dim astrWheres As New List(Of String)

				For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Only String values switch to LIKE. Numbers, Guids and dates keep exact
					' matching. A DBNull value is not a String and gets "=", which under SQL's
					' NULL rules matches no rows.
					If TypeOf spParam.Value Is String Then
						astrWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						astrWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray, " AND ")

				Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
						cmSQL.CommandTimeout = 60
						cmSQL.Parameters.AddRange(aspParams)
						Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
							daAdapter.Fill(dsDataSet, "ProductAdditional")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="aspParams">SqlParameters to add to this call</param>
	Friend Shared Sub FillLikeSort(dsDataSet As System.Data.DataSet, strOrderBy As String, ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
		' Combines FillLike's pattern matching with FillSort's ORDER BY. String values are
		' patterns the caller supplies with their own wildcards.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

				Dim astrWheres As New List(Of String)

				For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' As in FillLike, only String values use LIKE, and a DBNull value falls
					' through to "=".
					If TypeOf spParam.Value Is String Then
						astrWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						astrWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray, " AND ")

				' strOrderBy is appended as given and must be a complete ORDER BY list.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
						cmSQL.CommandTimeout = 60
						cmSQL.Parameters.AddRange(aspParams)
						Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
							daAdapter.Fill(dsDataSet, "ProductAdditional")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="guidProductAdditionalID">Value to search for</param>
	Friend Shared Sub Fill(dsDataSet As System.Data.DataSet, guidProductAdditionalID As Guid)
		' Loads the rows whose ProductAdditionalID equals the given value.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID"

				Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
						cmSQL.CommandTimeout = 60
						' AddWithValue infers the SQL type from the Guid, so the parameter is sent
						' as uniqueidentifier.
						cmSQL.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

						Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
							daAdapter.Fill(dsDataSet, "ProductAdditional")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="guidProductAdditionalID">Value to search for</param>
	Friend Shared Sub FillSort(dsDataSet As System.Data.DataSet, strOrderBy As String, guidProductAdditionalID As Guid)
		' Same as the Guid overload of Fill, with strOrderBy appended after the WHERE clause as
		' given.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
						cmSQL.CommandTimeout = 60
						cmSQL.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

						Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
							daAdapter.Fill(dsDataSet, "ProductAdditional")
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="scConnection">Active SQL Connection to run the SQL Commands on</param>
	Friend Shared Sub Fill(dsDataSet As System.Data.DataSet, scConnection As System.Data.SqlClient.SqlConnection)
		' Loads the whole table on the caller's connection. The connection is not opened, closed
		' or disposed here, so the caller keeps ownership of it.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

				Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					cmSQL.CommandTimeout = 60
					Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
						' DataAdapter.Fill opens a closed connection for the call and closes it
						' again, and leaves an already open one open. Several fills can therefore
						' share one connection the caller opened.
						daAdapter.Fill(dsDataSet, "ProductAdditional")
					End Using
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="scConnection">Active SQL Connection to run the SQL Commands on</param>
	Friend Shared Sub FillSort(dsDataSet As System.Data.DataSet, strOrderBy As String, scConnection As System.Data.SqlClient.SqlConnection)
		' Loads the whole table sorted by strOrderBy on the caller's connection. ORDER BY follows
		' FROM directly because there is no WHERE clause.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					cmSQL.CommandTimeout = 60
					Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
						daAdapter.Fill(dsDataSet, "ProductAdditional")
					End Using
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="scConnection">Active SQL Connection to run the SQL Commands on</param>
	''' <param name="aspParams">SqlParameters to add to this call</param>
	Friend Shared Sub Fill(dsDataSet As System.Data.DataSet, scConnection As System.Data.SqlClient.SqlConnection, ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
		' Parameter-filtered load on the caller's connection. The WHERE clause is built the same
		' way as in the overload that opens its own connection, and the connection is left as the
		' caller passed it.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

				Dim astrWheres As New List(Of String)

				For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					astrWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray, " AND ")

				Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					cmSQL.CommandTimeout = 60
					' These parameter objects become attached to this command, as in the other
					' overloads.
					cmSQL.Parameters.AddRange(aspParams)
					Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
						daAdapter.Fill(dsDataSet, "ProductAdditional")
					End Using
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="scConnection">Active SQL Connection to run the SQL Commands on</param>
	''' <param name="aspParams">SqlParameters to add to this call</param>
	Friend Shared Sub FillSort(dsDataSet As System.Data.DataSet, strOrderBy As String, scConnection As System.Data.SqlClient.SqlConnection, ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
		' Parameter-filtered, sorted load on the caller's connection. The ORDER BY is appended
		' after the WHERE clause.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

				Dim astrWheres As New List(Of String)

				For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					astrWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray, " AND ")

				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					cmSQL.CommandTimeout = 60
					cmSQL.Parameters.AddRange(aspParams)
					Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
						daAdapter.Fill(dsDataSet, "ProductAdditional")
					End Using
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="scConnection">Active SQL Connection to run the SQL Commands on</param>
	''' <param name="aspParams">SqlParameters to add to this call</param>
	Friend Shared Sub FillLike(dsDataSet As System.Data.DataSet, scConnection As System.Data.SqlClient.SqlConnection, ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
		' Pattern-matching load on the caller's connection. String values must carry their own
		' wildcards.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

				Dim astrWheres As New List(Of String)

				For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Only String values use LIKE. Other types, DBNull included, are compared with
					' "=".
					If TypeOf spParam.Value Is String Then
						astrWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						astrWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray, " AND ")

				Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					cmSQL.CommandTimeout = 60
					cmSQL.Parameters.AddRange(aspParams)
					Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
						daAdapter.Fill(dsDataSet, "ProductAdditional")
					End Using
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="scConnection">Active SQL Connection to run the SQL Commands on</param>
	''' <param name="aspParams">SqlParameters to add to this call</param>
	Friend Shared Sub FillLikeSort(dsDataSet As System.Data.DataSet, strOrderBy As String, scConnection As System.Data.SqlClient.SqlConnection, ParamArray aspParams() As System.Data.SqlClient.SqlParameter)
		' Pattern-matching, sorted load on the caller's connection.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

				Dim astrWheres As New List(Of String)

				For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					If TypeOf spParam.Value Is String Then
						astrWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						astrWheres.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If astrWheres.Count > 0 Then strSQL &= " WHERE " & Join(astrWheres.ToArray, " AND ")

				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					cmSQL.CommandTimeout = 60
					cmSQL.Parameters.AddRange(aspParams)
					Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
						daAdapter.Fill(dsDataSet, "ProductAdditional")
					End Using
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="scConnection">Active SQL Connection to run the SQL Commands on</param>
	''' <param name="guidProductAdditionalID">Value to search for</param>
	Friend Shared Sub Fill(dsDataSet As System.Data.DataSet, scConnection As System.Data.SqlClient.SqlConnection, guidProductAdditionalID As Guid)
		' Guid lookup on the caller's connection, which is neither opened nor closed here.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID"

				Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					cmSQL.CommandTimeout = 60
					cmSQL.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

					Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
						daAdapter.Fill(dsDataSet, "ProductAdditional")
					End Using
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Fills a passed DataSet object with a DataTable of the table name "ProductAdditional"
	''' </summary>
	''' <param name="dsDataSet">DataSet that will hold the data</param>
	''' <param name="scConnection">Active SQL Connection to run the SQL Commands on</param>
	''' <param name="guidProductAdditionalID">Value to search for</param>
	Friend Shared Sub FillSort(dsDataSet As System.Data.DataSet, strOrderBy As String, scConnection As System.Data.SqlClient.SqlConnection, guidProductAdditionalID As Guid)
		' Guid lookup with strOrderBy appended as given, on the caller's connection.
		Using tpTracePoint As New modPerformance.TraceObject()
			Try
				Dim strSQL As String = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmSQL As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
					cmSQL.CommandTimeout = 60
					cmSQL.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)

					Using daAdapter As New System.Data.SqlClient.SqlDataAdapter(cmSQL)
						daAdapter.Fill(dsDataSet, "ProductAdditional")
					End Using
				End Using
			Catch err As Threading.ThreadAbortException
				tpTracePoint.Exception(err)
				Throw
			Catch err As Exception
				tpTracePoint.Exception(err)
				Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & err.Message, err)
			End Try
		End Using
	End Sub

End Class
