' Reads rows of the PosKitItem table, always selecting the same thirteen columns, either into a
' new clsDsPosKitItem or into a dataset the caller supplies. The Get methods run on a connection
' and transaction the caller passes and return a new typed dataset. The Fill methods open their
' own connection from g_strConnectionString and load the caller's dataset. Most methods build
' their WHERE clause from SqlParameter names: each name without its @ is used as a column,
' conditions are joined with AND, the Like variants test String values with LIKE, and the Sort
' variants add a caller-written ORDER BY. Any failure is passed to the method's TraceObject and
' rethrown as an ApplicationException wrapping the original, except ThreadAbortException, which is
' rethrown as it is.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPosKitItem
	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Get typed DataSet, sorted
	''' </summary>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosKitItem
		' The trace object spans the whole call, so both Catch blocks can report to it before End
		' Using disposes it.
		Using o As New modPerformance.TraceObject
			Try
				' Prepare SQL command and list to store query args
				Dim Sql As String
				Dim strSqlWhere As New List(Of String) From {}

				Sql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				' Each parameter becomes one condition, and its name is placed in brackets as the
				' column to test, so the name minus its @ must match a PosKitItem column. An empty
				' ParamArray adds no condition and returns every row. Passing Nothing instead of
				' an array makes For Each throw, and the general Catch wraps that error.
				For Each pParam As SqlParameter In aspParams
					' This check runs before any SQL is sent. The ApplicationException thrown here
					' is caught by the general Catch below and comes back wrapped inside a second
					' ApplicationException.
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						' Example: a parameter named @PosKitID gives [PosKitID] = @PosKitID. Trim
						' strips @ from both ends of the name.
						strSqlWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next
				' Add WHERE clause if required
				If strSqlWhere.Count > 0 Then
					' Conditions are joined only with AND, so every one must hold. With @PosKitID
					' and @ProductGrade the clause reads WHERE [PosKitID] = @PosKitID AND
					' [ProductGrade] = @ProductGrade.
					Sql = Sql & " WHERE " & Join(strSqlWhere.ToArray(), " AND ")
				End If
				' ORDER BY has to follow the WHERE clause. strOrderBy goes into the SQL exactly as
				' written, so it must be a valid sort list such as "[ProductCode], [PosKitItemQty]
				' DESC".
				Sql = Sql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Execute query
				Using cmdToExecute As SqlCommand = New SqlCommand(Sql, scConnection, stTransaction)
					' Allows 60 seconds for the query. When that runs out, SqlClient raises a
					' timeout error, which lands in the general Catch.
					cmdToExecute.CommandTimeout = 60
					' The same objects that named the columns now supply the values. SqlClient
					' lets a parameter belong to only one command's collection at a time, so each
					' call needs new SqlParameter objects rather than ones handed to an earlier
					' call.
					cmdToExecute.Parameters.AddRange(aspParams)
					' SqlDataAdapter.Fill opens the connection if it is closed and closes it again
					' afterwards, and it leaves an open connection open. A non-Nothing
					' stTransaction must belong to scConnection.
					Using daExecute As New SqlDataAdapter(cmdToExecute)
						' A new dataset is made for each call, so nothing from an earlier query
						' carries over. When no row matches, its PosKitItem table is empty rather
						' than the result being Nothing.
						Dim dsDataSet As New clsDsPosKitItem
						daExecute.Fill(dsDataSet, "PosKitItem")
						' Returning inside both Using blocks still disposes the adapter and the
						' command, but not the dataset, which now belongs to the caller.
						Return dsDataSet
					End Using   ' using data adaptor
				End Using   ' using command
			Catch ThreadAbortExcept As Threading.ThreadAbortException
				' A thread abort is reported and then rethrown as it is, so it is never turned
				' into an ApplicationException.
				o.Exception(ThreadAbortExcept)
				Throw
			Catch ex As Exception
				' Every other failure is reported here, including the @ check, an unknown column
				' name or a bad sort list.
				o.Exception(ex)
				' The caller always receives an ApplicationException; the original message is
				' appended to its text and the original exception is kept as InnerException.
				Throw New System.ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Get typed DataSet, string values matched with LIKE
	''' </summary>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosKitItem
		Using o As New modPerformance.TraceObject
			Try
				' Prepare SQL command and list to store query args
				Dim Sql As String
				Dim strSqlWhere As New List(Of String) From {}

				Sql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				' Same @ check and column-from-name rule as GetDataSetSort. Only the choice of
				' comparison differs.
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						' TypeOf ... Is String is False for Nothing and for DBNull.Value, so those
						' take the = branch. Only a real String value is matched with LIKE.
						If TypeOf pParam.Value Is String Then
							' The caller puts any wildcards in the value. @ProductCode = "AB%"
							' matches codes that start with AB, while "AB" with no wildcard
							' behaves like an exact match.
							strSqlWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
						Else
							strSqlWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
						End If
					End If
				Next
				' Add WHERE clause if required
				If strSqlWhere.Count > 0 Then
					' With @PosKitID holding a Guid and @ProductCode = "AB%", the clause reads
					' WHERE [PosKitID] = @PosKitID AND [ProductCode] LIKE @ProductCode. No ORDER
					' BY is added, so row order is left to SQL Server.
					Sql = Sql & " WHERE " & Join(strSqlWhere.ToArray(), " AND ")
				End If

				' Execute query
				Using cmdToExecute As SqlCommand = New SqlCommand(Sql, scConnection, stTransaction)
					cmdToExecute.CommandTimeout = 60
					' Values are still sent as parameters, so a % or _ inside the value acts as a
					' LIKE wildcard but never changes the SQL text.
					cmdToExecute.Parameters.AddRange(aspParams)
					Using daExecute As New SqlDataAdapter(cmdToExecute)
						Dim dsDataSet As New clsDsPosKitItem
						daExecute.Fill(dsDataSet, "PosKitItem")
						Return dsDataSet
					End Using   ' using data adaptor
				End Using   ' using command
			Catch ThreadAbortExcept As Threading.ThreadAbortException
				o.Exception(ThreadAbortExcept)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Get typed DataSet, string values matched with LIKE, sorted
	''' </summary>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosKitItem
		' Combines the LIKE filtering of GetDataSetLike with the sorting of GetDataSetSort, on the
		' caller's connection and transaction.
		Using o As New modPerformance.TraceObject
			Try
				' Prepare SQL command and list to store query args
				Dim Sql As String
				Dim strSqlWhere As New List(Of String) From {}

				Sql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						' A String value uses LIKE and any other value uses =, exactly as in
						' GetDataSetLike.
						If TypeOf pParam.Value Is String Then
							strSqlWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
						Else
							strSqlWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
						End If
					End If
				Next
				' Add WHERE clause if required
				If strSqlWhere.Count > 0 Then
					Sql = Sql & " WHERE " & Join(strSqlWhere.ToArray(), " AND ")
				End If
				' strOrderBy is inserted as written. Nothing or "" gives ORDER BY (SELECT NULL),
				' which SQL Server accepts as an ORDER BY that imposes no particular order, so the
				' statement stays valid without a sort.
				Sql = Sql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Execute query
				Using cmdToExecute As SqlCommand = New SqlCommand(Sql, scConnection, stTransaction)
					cmdToExecute.CommandTimeout = 60
					cmdToExecute.Parameters.AddRange(aspParams)
					' Fill runs on the caller's connection and inside stTransaction, so rows that
					' transaction has already changed are read as it sees them.
					Using daExecute As New SqlDataAdapter(cmdToExecute)
						Dim dsDataSet As New clsDsPosKitItem
						daExecute.Fill(dsDataSet, "PosKitItem")
						Return dsDataSet
					End Using   ' using data adaptor
				End Using   ' using command
			Catch ThreadAbortExcept As Threading.ThreadAbortException
				o.Exception(ThreadAbortExcept)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Get typed DataSet
	''' </summary>
	''' <param name="guidPosKitItemID">PosKitItemID value</param>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPosKitItemID As System.Guid) As clsDsPosKitItem
		Using o As New modPerformance.TraceObject
			Try
				' A fixed key lookup. The only filter is the PosKitItemID passed in, so this
				' method needs no parameter-name check.
				Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					cmdToExecute.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Guid, giving uniqueidentifier.
					' Guid.Empty is sent as an ordinary value, not as NULL.
					cmdToExecute.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)
					Using daExecute As New SqlDataAdapter(cmdToExecute)
						Dim dsDataSet As New clsDsPosKitItem
						' The PosKitItem table holds the row with that ID, or no rows when none
						' matches.
						daExecute.Fill(dsDataSet, "PosKitItem")
						Return dsDataSet
					End Using   ' using data adaptor
				End Using   ' using command
			Catch ThreadAbortExcept As Threading.ThreadAbortException
				o.Exception(ThreadAbortExcept)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKitItem.GetDataSet: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Return a single record object
	''' </summary>
	''' <param name="guidPosKitItemID">PosKitItemID value</param>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidPosKitItemID As System.Guid) As clsDsPosKitItem
		Using o As New modPerformance.TraceObject
			Try
				' Same statement and result as GetDataSet with a Guid; only the method name in the
				' error text differs. The result is a dataset holding the row, not a separate
				' record object.
				Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] WHERE [PosKitItemID] = @PosKitItemID"
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					cmdToExecute.CommandTimeout = 60
					' Sent as a typed parameter, never spliced into the SQL text.
					cmdToExecute.Parameters.AddWithValue("@PosKitItemID", guidPosKitItemID)
					Using daExecute As New SqlDataAdapter(cmdToExecute)
						Dim dsDataSet As New clsDsPosKitItem
						daExecute.Fill(dsDataSet, "PosKitItem")
						Return dsDataSet
					End Using   ' using data adaptor
				End Using   ' using command
			Catch ThreadAbortExcept As Threading.ThreadAbortException
				o.Exception(ThreadAbortExcept)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				' The message names GetRecord, so a failure here can be told apart from one in
				' GetDataSet.
				Throw New System.ApplicationException("clsDbPosKitItem.GetRecord: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Return a single record object
	''' </summary>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosKitItem
		' Filters exactly like GetDataSetSort, with every condition using =, but adds no ORDER BY.
		Using o As New modPerformance.TraceObject
			Try
				' Prepare SQL command and list to store query args
				Dim Sql As String
				Dim strSqlWhere As New List(Of String) From {}

				Sql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				' Nothing here limits the result to one row. When the parameters do not pin down a
				' single PosKitItemID, every matching row comes back, in no defined order.
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						' Example: @ProductCode = "AB1" and @PosKitItemIsActive = True give
						' [ProductCode] = @ProductCode AND [PosKitItemIsActive] =
						' @PosKitItemIsActive.
						strSqlWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next
				' Add WHERE clause if required
				If strSqlWhere.Count > 0 Then
					Sql = Sql & " WHERE " & Join(strSqlWhere.ToArray(), " AND ")
				End If

				' Execute query
				Using cmdToExecute As SqlCommand = New SqlCommand(Sql, scConnection, stTransaction)
					cmdToExecute.CommandTimeout = 60
					cmdToExecute.Parameters.AddRange(aspParams)
					Using daExecute As New SqlDataAdapter(cmdToExecute)
						Dim dsDataSet As New clsDsPosKitItem
						daExecute.Fill(dsDataSet, "PosKitItem")
						Return dsDataSet
					End Using   ' using data adaptor
				End Using   ' using command
			Catch ThreadAbortExcept As Threading.ThreadAbortException
				o.Exception(ThreadAbortExcept)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKitItem.GetRecord: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Return a single record object
	''' </summary>
	''' -----------------------------------------------------------------------------
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosKitItem
		' The LIKE form of GetRecord: String values use LIKE, and any other value, including
		' Nothing, uses =.
		Using o As New modPerformance.TraceObject
			Try
				' Prepare SQL command and list to store query args
				Dim Sql As String
				Dim strSqlWhere As New List(Of String) From {}

				Sql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						' A pattern such as "%" matches every non-null value in that column. The
						' result can therefore hold many rows even though it is named as a single
						' record.
						If TypeOf pParam.Value Is String Then
							strSqlWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
						Else
							strSqlWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
						End If
					End If
				Next
				' Add WHERE clause if required
				If strSqlWhere.Count > 0 Then
					' With no parameters the statement has no WHERE clause, so the whole table is
					' returned.
					Sql = Sql & " WHERE " & Join(strSqlWhere.ToArray(), " AND ")
				End If

				' Execute query
				Using cmdToExecute As SqlCommand = New SqlCommand(Sql, scConnection, stTransaction)
					cmdToExecute.CommandTimeout = 60
					cmdToExecute.Parameters.AddRange(aspParams)
					Using daExecute As New SqlDataAdapter(cmdToExecute)
						Dim dsDataSet As New clsDsPosKitItem
						daExecute.Fill(dsDataSet, "PosKitItem")
						Return dsDataSet
					End Using   ' using data adaptor
				End Using   ' using command
			Catch ThreadAbortExcept As Threading.ThreadAbortException
				o.Exception(ThreadAbortExcept)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKitItem.GetRecord: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Fill typed DataSet without any "where" clause
	''' </summary>
	''' <param name="dsDataSet">Typed dataset</param>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet)
		' Unlike the Get methods, the Fill methods take no connection or transaction. Each call
		' opens and closes its own connection.
		Using o As New modPerformance.TraceObject
			Try
				' No filter and no sort: every row of PosKitItem is read, in whatever order SQL
				' Server returns.
				Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"
				' The connection comes from the shared g_strConnectionString, so this read runs
				' outside any transaction a caller may hold open elsewhere.
				Using cnExecute As New SqlConnection(g_strConnectionString)
					cnExecute.Open()
					Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, cnExecute)
						cmdToExecute.CommandTimeout = 60
						Using daExecute As New SqlDataAdapter(cmdToExecute)
							' Rows go into the caller's dataset under the table name PosKitItem,
							' and Fill creates that table if it is missing. Rows already there
							' remain. When the table has a primary key, incoming rows with a key
							' already present refresh those rows instead of being added again.
							daExecute.Fill(dsDataSet, "PosKitItem")
						End Using ' using data adaptor
					End Using ' using command
					' End Using would dispose the connection anyway, and it also does so when Fill
					' throws and this line is skipped.
					cnExecute.Close()
				End Using ' using connection
			Catch ThreadAbortExcept As Threading.ThreadAbortException
				o.Exception(ThreadAbortExcept)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				' Wraps the failure the same way as the Get methods, with the original exception
				' as InnerException.
				Throw New System.ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Fill typed DataSet without any "where" clause
	''' </summary>
	''' <param name="dsDataSet">Typed dataset</param>
	''' <param name="strOrderBy">Sort filter</param>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String)
		' The same full-table read as Fill, with a caller-chosen sort.
		Using o As New modPerformance.TraceObject
			Try
				' strOrderBy goes in as written, for example "[PosKitID], [PosKitItemQty] DESC".
				' Nothing or "" gives ORDER BY (SELECT NULL), as in GetDataSetLikeSort.
				Dim strSQL As String = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using cnExecute As New SqlConnection(g_strConnectionString)
					cnExecute.Open()
					Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, cnExecute)
						cmdToExecute.CommandTimeout = 60
						Using daExecute As New SqlDataAdapter(cmdToExecute)
							' Rows are added in the order the query returns them.
							daExecute.Fill(dsDataSet, "PosKitItem")
						End Using ' using data adaptor
					End Using ' using command
					cnExecute.Close()
				End Using ' using connection
			Catch ThreadAbortExcept As Threading.ThreadAbortException
				o.Exception(ThreadAbortExcept)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Fill typed DataSet
	''' </summary>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' Filters with = conditions built from the parameter names, then fills the caller's
		' dataset on a connection of its own.
		Using o As New modPerformance.TraceObject
			Try

				' Prepare SQL command and list to store query args
				Dim Sql As String
				Dim strSqlWhere As New List(Of String) From {}

				Sql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				' The @ check and the WHERE text are done before a connection exists, so a bad
				' parameter name fails without touching the database.
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						strSqlWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next
				' Add WHERE clause if required
				If strSqlWhere.Count > 0 Then
					' Example: @PosKitID alone gives WHERE [PosKitID] = @PosKitID, which loads the
					' items of one kit.
					Sql = Sql & " WHERE " & Join(strSqlWhere.ToArray(), " AND ")
				End If

				' Execute query
				Using cnExecute As New SqlConnection(g_strConnectionString)
					' Opened only after the SQL text is complete, so the connection is held just
					' for the query itself.
					cnExecute.Open()
					Using cmdToExecute As SqlCommand = New SqlCommand(Sql, cnExecute)
						cmdToExecute.CommandTimeout = 60
						' The objects join this command's collection, so the same rule as in
						' GetDataSetSort applies: use new SqlParameter objects for each call.
						cmdToExecute.Parameters.AddRange(aspParams)
						Using daExecute As New SqlDataAdapter(cmdToExecute)
							' Matching rows are merged into any rows the dataset already holds,
							' under the same primary-key rule as Fill without parameters.
							daExecute.Fill(dsDataSet, "PosKitItem")
						End Using ' using data adaptor
					End Using ' using command
					cnExecute.Close()
				End Using ' using connection
			Catch ThreadAbortExcept As Threading.ThreadAbortException
				o.Exception(ThreadAbortExcept)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Fill typed DataSet
	''' </summary>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' Applies the same = filter as Fill with parameters, then the ORDER BY handling of
		' FillSort.
		Using o As New modPerformance.TraceObject
			Try

				' Prepare SQL command and list to store query args
				Dim Sql As String
				Dim strSqlWhere As New List(Of String) From {}

				Sql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				' Each name minus its @ must be a PosKitItem column, and every condition uses =,
				' even for String values.
				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						strSqlWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
					End If
				Next
				' Add WHERE clause if required
				If strSqlWhere.Count > 0 Then
					' With @PosKitID and strOrderBy = "[ProductCode]", the statement ends WHERE
					' [PosKitID] = @PosKitID ORDER BY [ProductCode].
					Sql = Sql & " WHERE " & Join(strSqlWhere.ToArray(), " AND ")
				End If
				' strOrderBy must be a valid sort list, exactly as in GetDataSetSort.
				Sql = Sql & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Execute query
				Using cnExecute As New SqlConnection(g_strConnectionString)
					cnExecute.Open()
					Using cmdToExecute As SqlCommand = New SqlCommand(Sql, cnExecute)
						cmdToExecute.CommandTimeout = 60
						' The caller's values are bound here; strOrderBy above is plain SQL text,
						' not a parameter.
						cmdToExecute.Parameters.AddRange(aspParams)
						Using daExecute As New SqlDataAdapter(cmdToExecute)
							' The rows are loaded in sorted order into the caller's dataset.
							daExecute.Fill(dsDataSet, "PosKitItem")
						End Using ' using data adaptor
					End Using ' using command
					cnExecute.Close()
				End Using ' using connection
			Catch ThreadAbortExcept As Threading.ThreadAbortException
				o.Exception(ThreadAbortExcept)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				Throw New System.ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' -----------------------------------------------------------------------------
	''' <summary>
	''' Fill typed DataSet
	''' </summary>
	''' -----------------------------------------------------------------------------
	Friend Shared Sub FillLike(ByVal dsDataSet As System.Data.DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
		' The LIKE variant of Fill: it loads the caller's dataset on its own connection and adds
		' no ORDER BY.
		Using o As New modPerformance.TraceObject
			Try

				' Prepare SQL command and list to store query args
				Dim Sql As String
				Dim strSqlWhere As New List(Of String) From {}

				Sql = "SELECT [PosKitItemID], [PosKitID], [ProductCode], [ProductCategoryID], [ProductTypeID], [ProductLocationID], [ProductGrade], [PosKitItemQty], [PosKitItemTolerance], [PosKitItmeAllowInterchange], [PosKitItemIsActive], [PosKitItemCreated], [PosKitItemModified] FROM [PosKitItem]"

				For Each pParam As SqlParameter In aspParams
					If Not pParam.ParameterName.StartsWith("@") Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & pParam.ParameterName)
					Else
						' A String value is tested with LIKE and any other value with =, as in
						' GetDataSetLike; Nothing and DBNull.Value take the = branch.
						If TypeOf pParam.Value Is String Then
							' Example: @ProductCode = "%X" gives [ProductCode] LIKE @ProductCode
							' and matches codes ending in X.
							strSqlWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] LIKE " & pParam.ParameterName)
						Else
							strSqlWhere.Add("[" & pParam.ParameterName.Trim("@"c) & "] = " & pParam.ParameterName)
						End If
					End If
				Next
				' Add WHERE clause if required
				If strSqlWhere.Count > 0 Then
					Sql = Sql & " WHERE " & Join(strSqlWhere.ToArray(), " AND ")
				End If

				' Execute query
				Using cnExecute As New SqlConnection(g_strConnectionString)
					' Opened only after every parameter has passed the @ check.
					cnExecute.Open()
					Using cmdToExecute As SqlCommand = New SqlCommand(Sql, cnExecute)
						cmdToExecute.CommandTimeout = 60
						cmdToExecute.Parameters.AddRange(aspParams)
						Using daExecute As New SqlDataAdapter(cmdToExecute)
							' Rows are added to the caller's PosKitItem table, so repeated calls
							' with different patterns accumulate rows unless a primary key merges
							' them.
							daExecute.Fill(dsDataSet, "PosKitItem")
						End Using ' using data adaptor
					End Using ' using command
					cnExecute.Close()
				End Using ' using connection
			Catch ThreadAbortExcept As Threading.ThreadAbortException
				o.Exception(ThreadAbortExcept)
				Throw
			Catch ex As Exception
				o.Exception(ex)
				' Reported and wrapped like every other failure in these methods, with the
				' original exception kept as InnerException.
				Throw New System.ApplicationException("clsDbPosKitItem.Fill: Error retrieving data from table ""PosKitItem"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

End Class
