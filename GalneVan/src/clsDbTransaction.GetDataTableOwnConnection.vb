' Reads rows of the Transaction table through SqlClient, with each method opening and disposing
' its own connection built from g_strConnectionString. Every method selects the same fixed column
' list. It may add a WHERE clause, built either from SqlParameter names or from a single
' fldTransactionID value, and may append an ORDER BY. It then fills either a clsDtTransaction
' table or the "Transaction" table of a new clsDsTransaction. In the ParamArray methods each
' parameter's name becomes a column filter: plain equality, or LIKE for string values in the Like
' variants. Failures are passed to a TraceObject and rethrown as ApplicationException, except
' thread aborts, which are rethrown unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTransaction

#Region " Select data "

#Region " Get data table "

#Region " Get the union of multiple rows "

	''' <summary>
	''' Get the union of multiple rows or an empty table if no rows are found.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtTransaction
		' The trace object is created outside the Try so both Catch blocks can reach it. It is
		' disposed when the method leaves, whether it returns a table or throws.
		Using objTraceObject As New TraceObject
			Try

				'
				' Make sql
				'
				Dim strSql As String = _
					"SELECT " & _
						"[fldTransactionID], " & _
						"[fldProductCode], " & _
						"[fldGradeCode], " & _
						"[fldTransactionFresh], " & _
						"[fldPackageCode], " & _
						"[fldTransactionDateTime], " & _
						"[fldTransactionExpiryOffset], " & _
						"[fldTransactionExpiryDate], " & _
						"[fldTransactionPieces], " & _
						"[fldTransactionNetWeight], " & _
						"[fldTransactionExport], " & _
						"[fldOperatorCode], " & _
						"[fldTransactionCarton], " & _
						"[fldProductEAN], " & _
						"[fldTransactionStateID], " & _
						"[fldTransactionSold], " & _
						"[fldTransactionPC], " & _
						"[fldBatchID], " & _
						"[fldTrasnactionMark], " & _
						"[fldTrasnactionNote], " & _
						"[fldTransactionSupplier], " & _
						"[fldTransactionPrice], " & _
						"[fldTransactionCustomer], " & _
						"[fldTransactionTareWeight], " & _
						"[fldExternalSerial], " & _
                        "[fldIsProcessed], " & _
                        "[fldTransactionActualWeight] " & _
					"FROM [Transaction]"

				' Each filter comes from the parameter's name alone, and the value never enters
				' the SQL text; it is bound later through the parameter. Example: a parameter
				' named "@fldBatchID" yields "[fldBatchID] = @fldBatchID", so every name must be a
				' Transaction column prefixed with '@'.
				Dim lststrAndFilterParts As New List(Of String)
				For Each sp As SqlParameter In aspParams
					' The name doubles as the SQL placeholder, so it must start with '@'. This
					' exception is raised inside the Try, so the caller receives it wrapped again
					' by the general Catch's ApplicationException.
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' Trim strips '@' from both ends of the name to get the column, while the
					' untrimmed name stays as the placeholder, so the SQL text and the bound
					' parameter always agree.
					lststrAndFilterParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next
				' With no parameters there is no WHERE clause and the whole table comes back. With
				' several, they are joined by AND, so every one must match. strOrderBy is appended
				' as written and must be a list such as "[fldTransactionDateTime] DESC".
				If lststrAndFilterParts.Count > 0 Then strSql &= " WHERE " & Join(lststrAndFilterParts.ToArray, " AND ")

				' Add order by list
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'
				' Execute and fill table
				'
				Using cn As New SqlConnection(g_strConnectionString)

					' The connection is opened explicitly. SqlDataAdapter.Fill leaves an already
					' open connection open, and the enclosing Using closes and disposes it when
					' the method returns or throws.
					cn.Open()

					' The SQL refers to every parameter by name, so all of aspParams are added to
					' this command. A SqlParameter can belong to only one command's collection, so
					' callers should pass new parameter objects on each call rather than ones
					' already given to another query.
					Using cmd As New SqlCommand(strSql, cn)

						' CommandTimeout is in seconds, so a query running longer than one minute
						' fails with a SqlException, which the general Catch wraps.
						cmd.CommandTimeout = 60

						' Add the parameters
						cmd.Parameters.AddRange(aspParams)

						' Fill table
						Using da As New SqlDataAdapter(cmd)
							' A new typed table is created on every call. When no row matches,
							' Fill adds nothing and the caller gets an empty table, not Nothing.
							Dim dataTable As New clsDtTransaction()
							da.Fill(dataTable)
							' Returning from inside the nested Using blocks disposes the adapter,
							' the command and the connection, in that order.
							Return dataTable
						End Using

					End Using

					cn.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				' ThreadAbortException is caught on its own so it is logged and rethrown as it is.
				' The runtime raises it again at the end of any catch, and the general Catch below
				' would otherwise wrap it in an ApplicationException.
				objTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Any other failure reaches here: a wrong column name, invalid ORDER BY text, a
				' connection or timeout error, or the '@' check above. It is passed to the trace
				' object and rethrown with the original as InnerException and its message
				' appended.
				objTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Filters like GetDataTableSort's ParamArray overload, but string values are matched with LIKE
	''' and no ORDER BY is added, so rows come back in whatever order the server returns them.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtTransaction
		Using objTraceObject As New TraceObject
			Try

				'
				' Make sql
				'
				Dim strSql As String = _
					"SELECT " & _
						"[fldTransactionID], " & _
						"[fldProductCode], " & _
						"[fldGradeCode], " & _
						"[fldTransactionFresh], " & _
						"[fldPackageCode], " & _
						"[fldTransactionDateTime], " & _
						"[fldTransactionExpiryOffset], " & _
						"[fldTransactionExpiryDate], " & _
						"[fldTransactionPieces], " & _
						"[fldTransactionNetWeight], " & _
						"[fldTransactionExport], " & _
						"[fldOperatorCode], " & _
						"[fldTransactionCarton], " & _
						"[fldProductEAN], " & _
						"[fldTransactionStateID], " & _
						"[fldTransactionSold], " & _
						"[fldTransactionPC], " & _
						"[fldBatchID], " & _
						"[fldTrasnactionMark], " & _
						"[fldTrasnactionNote], " & _
						"[fldTransactionSupplier], " & _
						"[fldTransactionPrice], " & _
						"[fldTransactionCustomer], " & _
						"[fldTransactionTareWeight], " & _
						"[fldExternalSerial], " & _
                        "[fldIsProcessed], " & _
                        "[fldTransactionActualWeight] " & _
					"FROM [Transaction]"

				' Worked example: "@fldProductCode" = "AB%" and "@fldTransactionStateID" = 2 give
				' "WHERE [fldProductCode] LIKE @fldProductCode AND [fldTransactionStateID] =
				' @fldTransactionStateID". Only the operator depends on the value.
				Dim lststrAndFilterParts As New List(Of String)
				For Each sp As SqlParameter In aspParams
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' The operator follows the runtime type of Value. Only a String gets LIKE, so
					' any % or _ it contains acts as a wildcard rather than literal text. Numbers,
					' dates and DBNull.Value get =, and under SQL Server's default ANSI_NULLS
					' setting a comparison with a null value matches no row.
					If TypeOf sp.Value Is String Then
						lststrAndFilterParts.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
					Else
						lststrAndFilterParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				' With no parameters no WHERE is added and the whole table is read. With several,
				' every condition must hold.
				If lststrAndFilterParts.Count > 0 Then strSql &= " WHERE " & Join(lststrAndFilterParts.ToArray, " AND ")


				'
				' Execute and fill table
				'
				Using cn As New SqlConnection(g_strConnectionString)

					' As in the other methods, the connection is opened before the adapter runs
					' and is closed by its Using block on return or error.
					cn.Open()

					Using cmd As New SqlCommand(strSql, cn)

						' The same one-minute limit applies here. A leading-wildcard pattern such
						' as "%X" may take longer to run than an equality filter.
						cmd.CommandTimeout = 60

						' Add the parameters
						cmd.Parameters.AddRange(aspParams)

						' Fill table
						Using da As New SqlDataAdapter(cmd)
							Dim dataTable As New clsDtTransaction()
							' Fill matches the returned columns to the typed table's columns by
							' name. If no row passes the filters, the table stays empty.
							da.Fill(dataTable)
							Return dataTable
						End Using

					End Using

					cn.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				' Logged and rethrown unchanged, for the same reason as in GetDataTableSort.
				objTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				objTraceObject.Exception(ex)
				' Wrapping keeps the original exception as InnerException, so a caller can still
				' inspect the SqlException behind it.
				Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Combines the LIKE filtering of GetDataTableLike with a caller-supplied ORDER BY list.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtTransaction
		' Builds the WHERE clause exactly as GetDataTableLike does, then always appends an ORDER
		' BY.
		Using objTraceObject As New TraceObject
			Try

				'
				' Make sql
				'
				Dim strSql As String = _
					"SELECT " & _
						"[fldTransactionID], " & _
						"[fldProductCode], " & _
						"[fldGradeCode], " & _
						"[fldTransactionFresh], " & _
						"[fldPackageCode], " & _
						"[fldTransactionDateTime], " & _
						"[fldTransactionExpiryOffset], " & _
						"[fldTransactionExpiryDate], " & _
						"[fldTransactionPieces], " & _
						"[fldTransactionNetWeight], " & _
						"[fldTransactionExport], " & _
						"[fldOperatorCode], " & _
						"[fldTransactionCarton], " & _
						"[fldProductEAN], " & _
						"[fldTransactionStateID], " & _
						"[fldTransactionSold], " & _
						"[fldTransactionPC], " & _
						"[fldBatchID], " & _
						"[fldTrasnactionMark], " & _
						"[fldTrasnactionNote], " & _
						"[fldTransactionSupplier], " & _
						"[fldTransactionPrice], " & _
						"[fldTransactionCustomer], " & _
						"[fldTransactionTareWeight], " & _
						"[fldExternalSerial], " & _
                        "[fldIsProcessed], " & _
                        "[fldTransactionActualWeight] " & _
					"FROM [Transaction]"

				Dim lststrAndFilterParts As New List(Of String)
				For Each sp As SqlParameter In aspParams
					' The '@' check runs for every parameter before any SQL is sent, so one bad
					' name fails the whole call without reaching the database.
					If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' Worked example: "@fldProductEAN" = "123%" with strOrderBy
					' "[fldTransactionDateTime] DESC" gives "... WHERE [fldProductEAN] LIKE
					' @fldProductEAN ORDER BY [fldTransactionDateTime] DESC".
					If TypeOf sp.Value Is String Then
						lststrAndFilterParts.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
					Else
						lststrAndFilterParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				' ORDER BY is appended even when strOrderBy is Nothing or empty. In that case it
				' gets (SELECT NULL), which keeps the statement valid without imposing any order.
				If lststrAndFilterParts.Count > 0 Then strSql &= " WHERE " & Join(lststrAndFilterParts.ToArray, " AND ")

				' Add order by list
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'
				' Execute and fill table
				'
				Using cn As New SqlConnection(g_strConnectionString)

					' Each call opens its own connection, so calls share no state and can run one
					' after another without reset.
					cn.Open()

					Using cmd As New SqlCommand(strSql, cn)

						cmd.CommandTimeout = 60

						' Add the parameters
						cmd.Parameters.AddRange(aspParams)

						' Fill table
						Using da As New SqlDataAdapter(cmd)
							Dim dataTable As New clsDtTransaction()
							' Sorting is done by the server, so the typed table's rows keep the
							' ORDER BY sequence in which Fill reads them.
							da.Fill(dataTable)
							Return dataTable
						End Using

					End Using

					cn.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				' Logged and rethrown unchanged, so a thread abort is not turned into an
				' ApplicationException.
				objTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				objTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

#Region " Get table for single row "

	''' <summary>
	''' Get table for the primary key or empty table if not found.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal lngfldTransactionID As Long) As clsDtTransaction
		' The filter is fixed to fldTransactionID and the key arrives as a Long, so no name check
		' is needed. The query text is the same on every call.
		Using objTraceObject As New TraceObject
			Try

				'
				' Make sql
				'
				Dim strSql As String = _
					"SELECT " & _
						"[fldTransactionID], " & _
						"[fldProductCode], " & _
						"[fldGradeCode], " & _
						"[fldTransactionFresh], " & _
						"[fldPackageCode], " & _
						"[fldTransactionDateTime], " & _
						"[fldTransactionExpiryOffset], " & _
						"[fldTransactionExpiryDate], " & _
						"[fldTransactionPieces], " & _
						"[fldTransactionNetWeight], " & _
						"[fldTransactionExport], " & _
						"[fldOperatorCode], " & _
						"[fldTransactionCarton], " & _
						"[fldProductEAN], " & _
						"[fldTransactionStateID], " & _
						"[fldTransactionSold], " & _
						"[fldTransactionPC], " & _
						"[fldBatchID], " & _
						"[fldTrasnactionMark], " & _
						"[fldTrasnactionNote], " & _
						"[fldTransactionSupplier], " & _
						"[fldTransactionPrice], " & _
						"[fldTransactionCustomer], " & _
						"[fldTransactionTareWeight], " & _
						"[fldExternalSerial], " & _
                        "[fldIsProcessed], " & _
                        "[fldTransactionActualWeight] " & _
					"FROM [Transaction]" & _
					" WHERE [fldTransactionID] = @fldTransactionID"

				'
				' Execute and fill table
				'
				Using cn As New SqlConnection(g_strConnectionString)

					cn.Open()

					' AddWithValue infers the SQL type from the Long argument and sends it as
					' bigint. For example, 42 binds @fldTransactionID to 42, and the table holds
					' the rows with that ID, or none.
					Using cmd As New SqlCommand(strSql, cn)

						cmd.CommandTimeout = 60

						' Add the parameters
						cmd.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

						' Fill table
						Using da As New SqlDataAdapter(cmd)
							Dim dataTable As New clsDtTransaction()
							' Fill adds whatever rows the query returns. An ID absent from the
							' table yields an empty table rather than an exception.
							da.Fill(dataTable)
							Return dataTable
						End Using

					End Using

					cn.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				objTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				' Failures are logged and wrapped exactly as in the ParamArray methods.
				objTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Get table for the primary key or empty table if not found.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal lngfldTransactionID As Long) As clsDtTransaction
		' Passing a Long binds to this primary key overload rather than the ParamArray one.
		' strOrderBy must still be a valid ORDER BY list, or the query fails.
		Using objTraceObject As New TraceObject
			' The order applies only among rows that share the one fldTransactionID. An empty
			' strOrderBy falls back to (SELECT NULL), as in the other sorting methods.
			Try

				'
				' Make sql
				'
				Dim strSql As String = _
					"SELECT " & _
						"[fldTransactionID], " & _
						"[fldProductCode], " & _
						"[fldGradeCode], " & _
						"[fldTransactionFresh], " & _
						"[fldPackageCode], " & _
						"[fldTransactionDateTime], " & _
						"[fldTransactionExpiryOffset], " & _
						"[fldTransactionExpiryDate], " & _
						"[fldTransactionPieces], " & _
						"[fldTransactionNetWeight], " & _
						"[fldTransactionExport], " & _
						"[fldOperatorCode], " & _
						"[fldTransactionCarton], " & _
						"[fldProductEAN], " & _
						"[fldTransactionStateID], " & _
						"[fldTransactionSold], " & _
						"[fldTransactionPC], " & _
						"[fldBatchID], " & _
						"[fldTrasnactionMark], " & _
						"[fldTrasnactionNote], " & _
						"[fldTransactionSupplier], " & _
						"[fldTransactionPrice], " & _
						"[fldTransactionCustomer], " & _
						"[fldTransactionTareWeight], " & _
						"[fldExternalSerial], " & _
                        "[fldIsProcessed], " & _
                        "[fldTransactionActualWeight] " & _
					"FROM [Transaction]" & _
					" WHERE [fldTransactionID] = @fldTransactionID" & _
					" ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'
				' Execute and fill table
				'
				Using cn As New SqlConnection(g_strConnectionString)

					cn.Open()

					Using cmd As New SqlCommand(strSql, cn)

						cmd.CommandTimeout = 60

						' Add the parameters
						cmd.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

						' Fill table
						Using da As New SqlDataAdapter(cmd)
							Dim dataTable As New clsDtTransaction()
							' The sort is done by the server before the rows reach Fill, so the
							' table keeps that order.
							da.Fill(dataTable)
							Return dataTable
						End Using

					End Using

					cn.Close()

				End Using

			Catch ex As Threading.ThreadAbortException
				' Thread aborts pass through unwrapped, as in every method here.
				objTraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				objTraceObject.Exception(ex)
				Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

#End Region

#Region " Get dataset "

#Region " Get the complete table "

    ''' <summary>
    ''' Get the complete table or empty table if table is empty.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsTransaction
        ' A call with no arguments binds to this overload rather than the ParamArray one, because
        ' Visual Basic prefers a non-ParamArray match. Both would send the same unfiltered query.
        Using objTraceObject As New TraceObject
            Try

                '
                ' Make sql
                '
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldExternalSerial], " & _
                        "[fldIsProcessed], " & _
                        "[fldTransactionActualWeight] " & _
                    "FROM [Transaction]"

                '
                ' Execute and fill table
                '
                Using cn As New SqlConnection(g_strConnectionString)

                    ' With no WHERE or ORDER BY, every row of Transaction is read into memory in
                    ' one call, and the time limit below covers the whole read.
                    cn.Open()

                    Using cmd As New SqlCommand(strSql, cn)

                        cmd.CommandTimeout = 60

                        Using da As New SqlDataAdapter(cmd)
                            Dim dataSet As New clsDsTransaction()
                            ' Passing "Transaction" to Fill puts the rows into the DataSet table
                            ' of that name. It uses the table clsDsTransaction already defines if
                            ' there is one, and creates it otherwise. Any other tables in the new
                            ' set stay empty.
                            da.Fill(dataSet, "Transaction")
                            Return dataSet
                        End Using

                    End Using

                    cn.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                ' The message names the table, and the inner exception keeps the server's error.
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get the complete table or empty table if table is empty.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsTransaction
        ' Same full-table read as GetDataSet, with the caller's ORDER BY or the (SELECT NULL)
        ' fallback appended.
        Using objTraceObject As New TraceObject
            Try

                '
                ' Make sql
                '
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldExternalSerial], " & _
                        "[fldIsProcessed], " & _
                        "[fldTransactionActualWeight] " & _
                    "FROM [Transaction]"

                ' Add order by list
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '
                ' Execute and fill table
                '
                Using cn As New SqlConnection(g_strConnectionString)

                    cn.Open()

                    Using cmd As New SqlCommand(strSql, cn)

                        cmd.CommandTimeout = 60

                        Using da As New SqlDataAdapter(cmd)
                            Dim dataSet As New clsDsTransaction()
                            ' The rows land in the "Transaction" table in the server's sort order,
                            ' inside a new clsDsTransaction for each call.
                            da.Fill(dataSet, "Transaction")
                            Return dataSet
                        End Using

                    End Using

                    cn.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                ' Invalid ORDER BY text surfaces here as a wrapped SqlException.
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region " Get the union of multiple tables "

    ''' <summary>
    ''' Equality-only filtering built from parameter names, like GetDataTableSort without the ORDER
    ''' BY, but the rows are returned inside a clsDsTransaction instead of a bare table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsTransaction
        Using objTraceObject As New TraceObject
            Try

                '
                ' Make sql
                '
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldExternalSerial], " & _
                        "[fldIsProcessed], " & _
                        "[fldTransactionActualWeight] " & _
                    "FROM [Transaction]"

                ' One "[column] = @column" condition per parameter. Conditions are joined by AND,
                ' so adding a parameter can only narrow the result.
                Dim lststrAndFilterParts As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    ' A name such as "fldBatchID" without '@' stops the call here, and the general
                    ' Catch wraps the error.
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    lststrAndFilterParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                ' An empty aspParams leaves no WHERE clause, so the result matches the
                ' parameterless GetDataSet.
                If lststrAndFilterParts.Count > 0 Then strSql &= " WHERE " & Join(lststrAndFilterParts.ToArray, " AND ")


                '
                ' Execute and fill table
                '
                Using cn As New SqlConnection(g_strConnectionString)

                    cn.Open()

                    Using cmd As New SqlCommand(strSql, cn)

                        cmd.CommandTimeout = 60

                        ' Add the parameters
                        cmd.Parameters.AddRange(aspParams)

                        ' Fill table
                        Using da As New SqlDataAdapter(cmd)
                            Dim dataSet As New clsDsTransaction()
                            ' The filtered rows fill the "Transaction" table of the new set. If
                            ' nothing matches, that table is empty.
                            da.Fill(dataSet, "Transaction")
                            Return dataSet
                        End Using

                    End Using

                    cn.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                ' All errors other than thread aborts reach the caller as ApplicationException.
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Exact matches only, joined by AND, then sorted by strOrderBy, which must be an
    ''' ORDER BY list.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsTransaction
        ' The filter is built exactly as in GetDataSet with parameters, then an ORDER BY is always
        ' appended.
        Using objTraceObject As New TraceObject
            Try

                '
                ' Make sql
                '
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldExternalSerial], " & _
                        "[fldIsProcessed], " & _
                        "[fldTransactionActualWeight] " & _
                    "FROM [Transaction]"

                Dim lststrAndFilterParts As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' String values are compared with = here, so % and _ count as literal
                    ' characters rather than wildcards.
                    lststrAndFilterParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next
                ' Example: "@fldOperatorCode" = 7 with strOrderBy "[fldTransactionID]" gives "...
                ' WHERE [fldOperatorCode] = @fldOperatorCode ORDER BY [fldTransactionID]".
                If lststrAndFilterParts.Count > 0 Then strSql &= " WHERE " & Join(lststrAndFilterParts.ToArray, " AND ")

                ' Add order by list
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '
                ' Execute and fill table
                '
                Using cn As New SqlConnection(g_strConnectionString)

                    cn.Open()

                    Using cmd As New SqlCommand(strSql, cn)

                        cmd.CommandTimeout = 60

                        ' Add the parameters
                        cmd.Parameters.AddRange(aspParams)

                        ' Fill table
                        Using da As New SqlDataAdapter(cmd)
                            Dim dataSet As New clsDsTransaction()
                            ' Rows fill the "Transaction" table in the ORDER BY sequence returned
                            ' by the server.
                            da.Fill(dataSet, "Transaction")
                            Return dataSet
                        End Using

                    End Using

                    cn.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' DataSet counterpart of GetDataTableLike. String-valued parameters match with LIKE, others
    ''' with =, all joined by AND and not sorted.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsTransaction
        Using objTraceObject As New TraceObject
            Try

                '
                ' Make sql
                '
                Dim strSql As String = _
                    "SELECT " & _
                        "[fldTransactionID], " & _
                        "[fldProductCode], " & _
                        "[fldGradeCode], " & _
                        "[fldTransactionFresh], " & _
                        "[fldPackageCode], " & _
                        "[fldTransactionDateTime], " & _
                        "[fldTransactionExpiryOffset], " & _
                        "[fldTransactionExpiryDate], " & _
                        "[fldTransactionPieces], " & _
                        "[fldTransactionNetWeight], " & _
                        "[fldTransactionExport], " & _
                        "[fldOperatorCode], " & _
                        "[fldTransactionCarton], " & _
                        "[fldProductEAN], " & _
                        "[fldTransactionStateID], " & _
                        "[fldTransactionSold], " & _
                        "[fldTransactionPC], " & _
                        "[fldBatchID], " & _
                        "[fldTrasnactionMark], " & _
                        "[fldTrasnactionNote], " & _
                        "[fldTransactionSupplier], " & _
                        "[fldTransactionPrice], " & _
                        "[fldTransactionCustomer], " & _
                        "[fldTransactionTareWeight], " & _
                        "[fldExternalSerial], " & _
                        "[fldIsProcessed], " & _
                        "[fldTransactionActualWeight] " & _
                    "FROM [Transaction]"

                Dim lststrAndFilterParts As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If sp.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' Only the value's runtime type decides the operator. A number passed as a
                    ' string, such as "7", gets LIKE rather than =.
                    If TypeOf sp.Value Is String Then
                        lststrAndFilterParts.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        lststrAndFilterParts.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next
                ' As elsewhere, no parameters means no WHERE clause and every row of the table.
                If lststrAndFilterParts.Count > 0 Then strSql &= " WHERE " & Join(lststrAndFilterParts.ToArray, " AND ")


                '
                ' Execute and fill table
                '
                Using cn As New SqlConnection(g_strConnectionString)

                    cn.Open()

                    Using cmd As New SqlCommand(strSql, cn)

                        cmd.CommandTimeout = 60

                        ' Add the parameters
                        cmd.Parameters.AddRange(aspParams)

                        ' Fill table
                        Using da As New SqlDataAdapter(cmd)
                            Dim dataSet As New clsDsTransaction()
                            ' The matched rows go into the "Transaction" table of a new
                            ' clsDsTransaction, empty when the patterns match nothing.
                            da.Fill(dataSet, "Transaction")
                            Return dataSet
                        End Using

                    End Using

                    cn.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                objTraceObject.Exception(ex)
                Throw
            Catch ex As Exception
                objTraceObject.Exception(ex)
                ' The original exception is kept as InnerException when the error is wrapped.
                Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#End Region


#End Region

End Class
