' Reads rows of the Transaction table into DataSets, with every method selecting the same fixed
' column list, so a column change must be repeated in each one. The Get functions run on a
' connection and optional transaction supplied by the caller and return a new clsDsTransaction.
' The Fill subs open their own connection from g_strConnectionString and load rows into a DataSet
' the caller passes in. Filters come from SqlParameter objects whose names double as column names;
' the Like variants match string values with LIKE, and the Sort variants append an ORDER BY. Each
' method runs inside a TraceObject that is given any exception before it propagates.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbTransaction
#Region "SELECT"

	'*******************************************************************************
	'CLASS: clsDbTransaction
	'
	'PURPOSE:
	'Select Methods for the Transaction Table

	'*   strOrderBy
	'*   scConnection
	'*   stTransaction
	'*       A valid transaction object or Nothing if not transaction is required
	'*   aspParams

	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransaction
		' The TraceObject is disposed when the method leaves, whether it returns or throws, and
		' the catch blocks below hand exceptions to it first.
		Using tmr As New TraceObject()

			' The '@' check below throws inside this Try, so its ApplicationException is caught by
			' the general handler and reaches the caller wrapped in a second ApplicationException.
			Try
				' Get select query
				Dim strSQL As String
				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
							"[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
							"[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
							"[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

				' Add the where clause
				Dim aryWhere As New Generic.List(Of String)
				' Each parameter name doubles as the column name, so "@fldBatchID" filters column
				' [fldBatchID]; a name that is not a column of the table makes the query fail when
				' it runs.
				For Each p In aspParams
					' The '@' prefix is required because the same name is used both as the SQL
					' placeholder and, with the prefix removed, as the column name.
					If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
					' Trim("@") strips '@' from both ends of the name, giving for example
					' "[fldProductCode] = @fldProductCode".
					aryWhere.Add("[" & p.ParameterName.Trim("@") & "] = " & p.ParameterName)
				Next
				' Clauses are joined with AND, so all conditions must hold; for two parameters
				' "@fldProductCode" and "@fldGradeCode" this appends " WHERE [fldProductCode] =
				' @fldProductCode AND [fldGradeCode] = @fldGradeCode". With no parameters no WHERE
				' is added and the whole table is read.
				If aryWhere.Count > 0 Then strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")

				' The order clause is appended as given, after any WHERE. It must be a complete
				' expression such as "[fldTransactionDateTime] DESC".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create the Command and DataAdapter
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					'****************************************************
					' Increase timeout from 30s to 60s for large data sets
					'****************************************************
					cmdToExecute.CommandTimeout = 60	'60 second timeout
					' The parameter objects themselves are attached, so their values bind to the
					' placeholders built above. ADO.NET rejects a SqlParameter that already
					' belongs to another command's collection, so callers should pass fresh
					' parameter objects on each call.
					cmdToExecute.Parameters.AddRange(aspParams)

					' Fill the DataSet.
					Using adapter As New SqlDataAdapter(cmdToExecute)
						' Fill the DataSet.
						GetDataSetSort = New clsDsTransaction()
						' The rows go into the table named "Transaction" of the new dataset. Fill
						' opens the connection if it is closed and closes it again afterwards, and
						' it leaves an already open connection open.
						adapter.Fill(GetDataSetSort, "Transaction")
					End Using	' adapter
				End Using	' cmdToExecute
			Catch ex As Threading.ThreadAbortException
				' A thread abort is logged and then rethrown with Throw alone, so the caller sees
				' the original ThreadAbortException rather than a wrapped one.
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				' Every other failure, including SQL errors and timeouts, is logged and then
				' rethrown as an ApplicationException whose message carries the original text and
				' whose InnerException keeps the original exception.
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function	' GetDataSetSort

	''' <summary>
	''' Same as the sorted equality query, except that any parameter whose value is a String is
	''' compared with LIKE, and no ORDER BY is added, so the row order is whatever the server
	''' returns.
	''' </summary>
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransaction
		Using tmr As New TraceObject()

			Try
				' Get select query
				Dim strSQL As String
				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
							"[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
							"[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
							"[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

				' Add the where clause
				Dim aryWhere As New Generic.List(Of String)
				For Each p In aspParams
					If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
					' The test uses the runtime type of Value, so a numeric or date parameter, or
					' one holding DBNull, takes the equality branch even when its column is text.
					If TypeOf p.Value Is String Then
						' LIKE only does partial matching when the value holds wildcards; "%ABC%"
						' finds any value containing ABC, while "ABC" without wildcards behaves
						' like an equality test.
						aryWhere.Add("[" & p.ParameterName.Trim("@") & "] LIKE " & p.ParameterName)
					Else
						aryWhere.Add("[" & p.ParameterName.Trim("@") & "] = " & p.ParameterName)
					End If
				Next
				' Mixed clauses join with AND; a string "@fldProductCode" and an integer
				' "@fldBatchID" give " WHERE [fldProductCode] LIKE @fldProductCode AND
				' [fldBatchID] = @fldBatchID".
				If aryWhere.Count > 0 Then strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")

				' Create the Command and DataAdapter
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					'****************************************************
					' Increase timeout from 30s to 60s for large data sets
					'****************************************************
					cmdToExecute.CommandTimeout = 60	'60 second timeout
					' The values are bound as parameters, so wildcard characters inside a string
					' value act as LIKE patterns rather than being added to the SQL text.
					cmdToExecute.Parameters.AddRange(aspParams)

					' Fill the DataSet.
					Using adapter As New SqlDataAdapter(cmdToExecute)
						' Fill the DataSet.
						GetDataSetLike = New clsDsTransaction()
						' The caller gets a new typed dataset, and when nothing matches its
						' "Transaction" table is simply empty.
						adapter.Fill(GetDataSetLike, "Transaction")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function	' GetDataSetLike

	''' <summary>
	''' Combines the LIKE rule for string-valued parameters with a caller-supplied ORDER BY
	''' expression that is appended after the WHERE clause.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransaction
		Using tmr As New TraceObject()

			Try
				' Get select query
				Dim strSQL As String
				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
							"[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
							"[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
							"[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

				' Add the where clause
				Dim aryWhere As New Generic.List(Of String)
				For Each p In aspParams
					If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
					' As in GetDataSetLike, the choice between LIKE and = is made per parameter
					' from the runtime type of its value.
					If TypeOf p.Value Is String Then
						aryWhere.Add("[" & p.ParameterName.Trim("@") & "] LIKE " & p.ParameterName)
					Else
						aryWhere.Add("[" & p.ParameterName.Trim("@") & "] = " & p.ParameterName)
					End If
				Next
				If aryWhere.Count > 0 Then strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")

				' Sorting must come after the WHERE clause, so this append has to stay below it.
				' strOrderBy is used as given.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create the Command and DataAdapter
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					'****************************************************
					' Increase timeout from 30s to 60s for large data sets
					'****************************************************
					cmdToExecute.CommandTimeout = 60	'60 second timeout
					' The parameters are attached after the SQL text is complete; their names must
					' match the placeholders built in the loop above.
					cmdToExecute.Parameters.AddRange(aspParams)

					' Fill the DataSet.
					Using adapter As New SqlDataAdapter(cmdToExecute)
						' Fill the DataSet.
						GetDataSetLikeSort = New clsDsTransaction()
						' With an empty strOrderBy the ORDER BY (SELECT NULL) form keeps the
						' statement valid but imposes no particular row order.
						adapter.Fill(GetDataSetLikeSort, "Transaction")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function	' GetDataSetLikeSort

	'*   Primary Key Overload
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
				ByVal lngfldTransactionID As Int64) As clsDsTransaction
		' Selects the row whose fldTransactionID equals the given number, using a fixed WHERE
		' clause and a single bound parameter.
		Using tmr As New TraceObject()

			Try
				' Get select query
				Dim strSQL As String
				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
							"[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
							"[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
							"[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] " & _
							"FROM [Transaction] " & _
							"WHERE [fldTransactionID] = @fldTransactionID"

				' Create the Command and DataAdapter
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					'****************************************************
					' Increase timeout from 30s to 60s for large data sets
					'****************************************************
					cmdToExecute.CommandTimeout = 60	'60 second timeout
					' AddWithValue infers the SQL type from the Int64 argument, which maps to
					' bigint.
					cmdToExecute.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

					' Fill the DataSet.
					Using adapter As New SqlDataAdapter(cmdToExecute)
						' Fill the DataSet.
						GetDataSet = New clsDsTransaction()
						' With no matching ID the returned dataset's "Transaction" table has zero
						' rows; a caller should check the row count rather than assume one row
						' exists.
						adapter.Fill(GetDataSet, "Transaction")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function	' GetDataSet

	''' <summary>
	''' Runs the same query as the primary-key GetDataSet overload and differs from it only in the
	''' method name used in its error message.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
				ByVal lngfldTransactionID As Int64) As clsDsTransaction
		Using tmr As New TraceObject()

			Try
				' Get select query
				Dim strSQL As String
				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
							"[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
							"[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
							"[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] " & _
							"FROM [Transaction] " & _
							"WHERE [fldTransactionID] = @fldTransactionID"

				' Create the Command and DataAdapter
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					'****************************************************
					' Increase timeout from 30s to 60s for large data sets
					'****************************************************
					cmdToExecute.CommandTimeout = 60	'60 second timeout
					' The ID is bound as a parameter rather than written into the SQL text.
					cmdToExecute.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

					' Fill the DataSet.
					Using adapter As New SqlDataAdapter(cmdToExecute)
						' Fill the DataSet.
						GetRecord = New clsDsTransaction()
						adapter.Fill(GetRecord, "Transaction")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetRecord: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function	' GetRecord

	' Get a single record from the table based on provided parameters
	Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlParameter) As clsDsTransaction
		Using tmr As New TraceObject()

			Try
				' Get select query
				Dim strSQL As String
				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
							"[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
							"[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
							"[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
				' Builds an equality WHERE from the parameters in the same way as GetDataSetSort,
				' but adds no ORDER BY.
				Dim aryWhere As New Generic.List(Of String)
				For Each p In aspParams
					If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
					' Each parameter name becomes "[column] = @name" once Trim removes the
					' surrounding '@'.
					aryWhere.Add("[" & p.ParameterName.Trim("@") & "] = " & p.ParameterName)
				Next
				' Nothing restricts the result to one row: every row matching all conditions is
				' returned, and with no parameters the whole table is.
				If aryWhere.Count > 0 Then strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")

				' Create the Command and DataAdapter
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					'****************************************************
					' Increase timeout from 30s to 60s for large data sets
					'****************************************************
					cmdToExecute.CommandTimeout = 60	'60 second timeout
					' Each parameter object joins this command's collection, so the same objects
					' cannot be attached to another command while they belong to this one.
					cmdToExecute.Parameters.AddRange(aspParams)

					' Fill the DataSet.
					Using adapter As New SqlDataAdapter(cmdToExecute)
						' Fill the DataSet.
						GetRecord = New clsDsTransaction()
						' The result is a new clsDsTransaction holding zero or more rows in its
						' "Transaction" table.
						adapter.Fill(GetRecord, "Transaction")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetRecord: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function	' GetRecord

	''' <summary>
	''' Works like GetRecord with parameters, but compares String values with LIKE, so more than one
	''' row can match a single pattern.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
			ByVal ParamArray aspParams() As SqlParameter) As clsDsTransaction
		Using tmr As New TraceObject()

			Try
				' Get select query
				Dim strSQL As String
				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
							"[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
							"[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
							"[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
				Dim aryWhere As New Generic.List(Of String)
				For Each p In aspParams
					If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
					' Only String values switch to LIKE; every other value type, including DBNull,
					' uses equality.
					If TypeOf p.Value Is String Then
						aryWhere.Add("[" & p.ParameterName.Trim("@") & "] LIKE " & p.ParameterName)
					Else
						aryWhere.Add("[" & p.ParameterName.Trim("@") & "] = " & p.ParameterName)
					End If
				Next
				If aryWhere.Count > 0 Then strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")

				' Create the Command and DataAdapter
				Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
					'****************************************************
					' Increase timeout from 30s to 60s for large data sets
					'****************************************************
					cmdToExecute.CommandTimeout = 60	'60 second timeout
					cmdToExecute.Parameters.AddRange(aspParams)

					' Fill the DataSet.
					Using adapter As New SqlDataAdapter(cmdToExecute)
						' Fill the DataSet.
						GetRecordLike = New clsDsTransaction()
						' As elsewhere, Fill uses the caller's connection and any transaction it
						' carries, and leaves the connection in the open or closed state it had
						' before.
						adapter.Fill(GetRecordLike, "Transaction")
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetRecord: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Function	' GetRecordLike

	''' <summary>
	''' Loads every row of the table into the caller's DataSet on a connection the method opens and
	''' disposes itself, so no caller transaction takes part.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
		Using tmr As New TraceObject()

			Try
				' Get select query
				Dim strSQL As String
				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
							"[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
							"[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
							"[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"

				' Create the Connection, Command and DataAdapter
				Using conToSqlDatabase As SqlConnection = New SqlConnection(g_strConnectionString)
					' The connection is opened here and reused by the adapter, and the Using block
					' disposes it even if the fill fails before Close is reached.
					conToSqlDatabase.Open()
					' Create the Command and DataAdapter
					Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, conToSqlDatabase)
						'****************************************************
						' Increase timeout from 30s to 60s for large data sets
						'****************************************************
						cmdToExecute.CommandTimeout = 60	'60 second timeout
						' Fill the DataSet.
						Using adapter As New SqlDataAdapter(cmdToExecute)
							' Fill the DataSet.
							adapter.Fill(dsDataSet, "Transaction")
						End Using
					End Using
					' Rows are added to the caller's "Transaction" table, or to a new table of
					' that name if none exists; when that table has a primary key, rows with
					' matching keys are updated instead of duplicated.
					conToSqlDatabase.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Sub	' Fill

	' Fill the dataset, sorted by the given order clause.
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
		' Loads the whole table, ordered by strOrderBy, into the caller's DataSet using a
		' connection of its own.
		Using tmr As New TraceObject()

			Try
				' Get select query
				Dim strSQL As String
				' The trailing space after [Transaction] is what separates the table name from
				' ORDER BY; an empty order string becomes "ORDER BY (SELECT NULL)", which gives no
				' defined order.
				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
							"[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
							"[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
							"[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] " & _
							"ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create the Connection, Command and DataAdapter
				Using conToSqlDatabase As SqlConnection = New SqlConnection(g_strConnectionString)
					' Opened explicitly, so the adapter finds it open and leaves closing to the
					' Close call and the Using block below.
					conToSqlDatabase.Open()
					' Create the Command and DataAdapter
					Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, conToSqlDatabase)
						'****************************************************
						' Increase timeout from 30s to 60s for large data sets
						'****************************************************
						cmdToExecute.CommandTimeout = 60	'60 second timeout
						' Fill the DataSet.
						Using adapter As New SqlDataAdapter(cmdToExecute)
							' Fill the DataSet.
							adapter.Fill(dsDataSet, "Transaction")
						End Using
					End Using
					conToSqlDatabase.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Sub	' FillSort

	' Fill the dataset.  The where clause is constructed from the list of parameters provided
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
		' Loads into the caller's DataSet only the rows whose columns equal all the given
		' parameter values, with no ORDER BY.
		Using tmr As New TraceObject()

			Try
				' Get select query
				Dim strSQL As String
				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
							"[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
							"[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
							"[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
				' Add the where clause
				Dim aryWhere As New Generic.List(Of String)
				' Loops over the parameters as in GetDataSetSort, so each name must begin with '@'
				' and must name a column once the '@' is removed.
				For Each p In aspParams
					If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
					aryWhere.Add("[" & p.ParameterName.Trim("@") & "] = " & p.ParameterName)
				Next
				If aryWhere.Count > 0 Then strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")

				' Create the Connection, Command and DataAdapter
				Using conToSqlDatabase As SqlConnection = New SqlConnection(g_strConnectionString)
					conToSqlDatabase.Open()
					' Create the Command and DataAdapter
					Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, conToSqlDatabase)
						'****************************************************
						' Increase timeout from 30s to 60s for large data sets
						'****************************************************
						cmdToExecute.CommandTimeout = 60	'60 second timeout
						' The parameters are attached after the WHERE text exists, so each
						' placeholder there has a matching bound value.
						cmdToExecute.Parameters.AddRange(aspParams)
						' Fill the DataSet.
						Using adapter As New SqlDataAdapter(cmdToExecute)
							' Fill the DataSet.
							adapter.Fill(dsDataSet, "Transaction")
						End Using
					End Using
					' With no parameters the query has no WHERE and every row of the table is
					' added to dsDataSet.
					conToSqlDatabase.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Sub	' Fill 

	''' <summary>
	''' Equality filter plus ORDER BY on a connection the method opens itself, combining the
	''' overloaded Fill above with the unfiltered FillSort.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		Using tmr As New TraceObject()

			Try
				' Get select query
				Dim strSQL As String
				strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
							"[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], " & _
							"[fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
							"[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
				' Add the where clause
				Dim aryWhere As New Generic.List(Of String)
				For Each p In aspParams
					If Not p.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
					aryWhere.Add("[" & p.ParameterName.Trim("@") & "] = " & p.ParameterName)
				Next
				If aryWhere.Count > 0 Then strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")

				' ORDER BY is added after any WHERE, because SQL requires that order; with two
				' parameters and order "[fldTransactionDateTime] DESC" the text ends "WHERE
				' [fldProductCode] = @fldProductCode AND [fldGradeCode] = @fldGradeCode ORDER BY
				' [fldTransactionDateTime] DESC".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create the Connection, Command and DataAdapter
				Using conToSqlDatabase As SqlConnection = New SqlConnection(g_strConnectionString)
					conToSqlDatabase.Open()
					' Create the Command and DataAdapter
					Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, conToSqlDatabase)
						'****************************************************
						' Increase timeout from 30s to 60s for large data sets
						'****************************************************
						cmdToExecute.CommandTimeout = 60	'60 second timeout
						' Binds the caller's parameter objects to the placeholders; the ORDER BY
						' text is not parameterised and runs exactly as given.
						cmdToExecute.Parameters.AddRange(aspParams)
						' Fill the DataSet.
						Using adapter As New SqlDataAdapter(cmdToExecute)
							' Fill the DataSet.
							adapter.Fill(dsDataSet, "Transaction")
						End Using
					End Using
					' Closes the connection on the normal path; on failure the Using block
					' disposes it before the catch handlers run.
					conToSqlDatabase.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				' The caller receives an ApplicationException whose InnerException holds the
				' original failure, and any rows loaded before the failure remain in dsDataSet.
				Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try

		End Using
	End Sub	' FillSort
#End Region	' SELECT

End Class	' clsDbTransaction
