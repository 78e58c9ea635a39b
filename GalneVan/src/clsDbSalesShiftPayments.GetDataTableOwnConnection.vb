' Reads rows of the SalesShiftPayments table, always the same six columns, into a
' clsDtSalesShiftPayments table or a clsDsSalesShiftPayments data set. Rows can be filtered by
' equality or LIKE tests built from SqlParameter names, ordered by a caller-supplied ORDER BY
' list, or looked up by the fldSalesShiftID and fldPaymentID pair. Every method opens its own
' SqlConnection from g_strConnectionString, runs one SELECT through a SqlDataAdapter and disposes
' the connection, command and adapter before returning, so the result is disconnected and no
' connection state is shared between calls. Each call runs inside a modPerformance.TraceObject
' that is handed any exception. A thread abort is rethrown as it is, and every other failure,
' including a bad parameter name, is rethrown as an ApplicationException whose inner exception is
' the original. The methods need no particular call order.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesShiftPayments

#Region " Data Access Methods "

    ''' <summary>
    ''' Gets a data table of all SalesShiftPayments.
    ''' </summary>
    ''' <param name="strOrderBy">The field to order by.</param>
    ''' <returns>A clsDtSalesShiftPayments filled with sorted data.</returns>
    ''' <exception cref="ApplicationException">Thrown if an error occurs rethrown with a more friendly message.</exception>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDbSalesShiftPayments.clsDtSalesShiftPayments

        ' The trace object spans the whole call, including both catch blocks, and is disposed when
        ' the function returns or throws.
        Using traceObject = New modPerformance.TraceObject()
            ' Everything from opening the connection to filling the table sits inside this Try, so
            ' a failure at any step goes through the catch blocks below.
            Try
                ' strOrderBy is appended verbatim and must be a valid ORDER BY list such as
                ' "[fldSalesShiftID], [fldPaymentID]".
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' A new connection is built from the global connection string on each call, and
                ' the Using disposes it on every exit path, including the Return below and any
                ' exception.
                Using SQLconn As New SqlConnection(g_strConnectionString)
                    ' Opened before Fill runs; when the adapter finds its connection already open
                    ' it uses it and leaves it open, and the Using still closes it.
                    SQLconn.Open()

                    ' The SQL text always ends in an ORDER BY. With an empty or Nothing strOrderBy
                    ' it ends in ORDER BY (SELECT NULL), a constant expression that keeps the
                    ' statement valid in SQL Server without imposing any row order.
                    Using cmdSelect As New SqlCommand(strSQL, SQLconn)
                        ' Sixty seconds instead of the SqlCommand default of thirty, giving an
                        ' unfiltered read of the whole table longer before a timeout exception is
                        ' raised.
                        cmdSelect.CommandTimeout = 60

                        ' The command becomes the adapter's SelectCommand; no insert, update or
                        ' delete commands are set, so the adapter here only reads.
                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            Dim dtSalesShiftPayments As New clsDtSalesShiftPayments()
                            ' Fill adds one row per result row; an empty table in the database
                            ' gives an empty table here, not Nothing.
                            adpSelect.Fill(dtSalesShiftPayments)
                            ' Returning from inside the Using blocks disposes the adapter, command
                            ' and connection, in that order, before the caller gets the table.
                            Return dtSalesShiftPayments
                        End Using
                    End Using

                    SQLconn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' Caught ahead of the general handler, so a thread abort is traced and rethrown
                ' unchanged instead of being wrapped in an ApplicationException.
                traceObject.Exception(exThread)
                ' A bare Throw keeps the original exception object and its stack trace.
                Throw
            Catch ex As Exception
                ' Traced before wrapping, so the trace object receives the original exception type
                ' rather than the ApplicationException.
                traceObject.Exception(ex)
                ' The original message is appended to a fixed prefix, and ex is kept as
                ' InnerException so callers can still inspect, for example, a SqlException's error
                ' number.
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a data table of all SalesShiftPayments.
    ''' </summary>
    ''' <param name="aspParams">The parameters to select by as an array of SqlParameter.</param>
    ''' <returns>A clsDtSalesShiftPayments filled with data</returns>
    ''' <exception cref="ApplicationException">Thrown if an error occurs rethrown with a more friendly message.</exception>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDbSalesShiftPayments.clsDtSalesShiftPayments

        Using traceObject = New modPerformance.TraceObject()
            Try
                ' Collects one condition per parameter; they are joined with AND, so a row must
                ' satisfy every parameter to be returned.
                Dim liststrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                ' With no arguments the ParamArray is an empty array, the loop does nothing and
                ' the query returns the whole table unfiltered.
                For Each spParamater As SqlParameter In aspParams
                    ' The parameter name also serves as the column name, so it must be written as
                    ' it appears in SQL, leading '@' included.
                    If Not spParamater.ParameterName.StartsWith("@") Then
                        ' Thrown inside the Try, so the caller receives it wrapped by the general
                        ' handler below, with this text after the error prefix.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamater.ParameterName)
                    End If
                    ' Trim strips the '@' to get the column name, so "@fldPaymentID" yields
                    ' "[fldPaymentID] = @fldPaymentID". A name that is not a column of the table
                    ' fails only when SQL Server runs the statement, as an invalid column error.
                    liststrConditions.Add("[" & spParamater.ParameterName.Trim("@"c) & "] = " & spParamater.ParameterName)
                Next
                If liststrConditions.Count > 0 Then
                    ' Example: parameters "@fldSalesShiftID" and "@fldPaymentID" give " WHERE
                    ' [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID". A
                    ' parameter whose Value is DBNull produces "= NULL", which under SQL Server's
                    ' default ANSI_NULLS setting matches no row.
                    strSQL &= " WHERE " & Join(liststrConditions.ToArray, " AND ")
                End If

                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using cmdSelect As New SqlCommand(strSQL, SQLconn)
                        cmdSelect.CommandTimeout = 60
                        ' The same SqlParameter objects named in the WHERE text are attached here,
                        ' so every @name in the text has its value. ADO.NET lets a SqlParameter
                        ' belong to only one parameter collection, so callers must pass new
                        ' parameter objects on each call.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            Dim dtSalesShiftPayments As New clsDtSalesShiftPayments()
                            ' When no row satisfies all the conditions, the returned table is
                            ' empty.
                            adpSelect.Fill(dtSalesShiftPayments)
                            Return dtSalesShiftPayments
                        End Using
                    End Using

                    SQLconn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                traceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                ' A missing '@' and a database error both reach the caller as
                ' ApplicationException; the inner exception tells them apart.
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a data table of all SalesShiftPayments.
    ''' </summary>
    ''' <param name="strOrderBy">The field to order by.</param>
    ''' <param name="aspParams">The parameters to select by as an array of SqlParameter.</param>
    ''' <returns>A clsDtSalesShiftPayments filled with data</returns>
    ''' <exception cref="ApplicationException">Thrown if an error occurs rethrown with a more friendly message.</exception>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDbSalesShiftPayments.clsDtSalesShiftPayments

        Using traceObject = New modPerformance.TraceObject()
            Try
                ' Builds the same AND-joined equality filter as the unsorted overload; only the
                ' trailing ORDER BY differs. A call with just an order string binds to the
                ' single-argument GetDataTableSort instead, which produces the same SQL.
                Dim liststrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParamater As SqlParameter In aspParams
                    If Not spParamater.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamater.ParameterName)
                    End If
                    liststrConditions.Add("[" & spParamater.ParameterName.Trim("@"c) & "] = " & spParamater.ParameterName)
                Next
                ' Example: strOrderBy "[fldPaymentID] DESC" with one parameter "@fldSalesShiftID"
                ' gives "... FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID
                ' ORDER BY [fldPaymentID] DESC".
                If liststrConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(liststrConditions.ToArray, " AND ")
                End If
                ' strOrderBy is appended verbatim after the WHERE clause, so it must be a valid
                ' ORDER BY list such as "[fldPaymentID] DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using cmdSelect As New SqlCommand(strSQL, SQLconn)
                        cmdSelect.CommandTimeout = 60
                        ' The conditions and the parameter collection come from the same array, so
                        ' each @name in the WHERE text has a matching parameter when Fill runs.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            Dim dtSalesShiftPayments As New clsDtSalesShiftPayments()
                            ' SQL Server does the sorting, so rows are added to the table already
                            ' in strOrderBy order.
                            adpSelect.Fill(dtSalesShiftPayments)
                            Return dtSalesShiftPayments
                        End Using
                    End Using

                    SQLconn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                traceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                ' When strOrderBy names a column that does not exist, the SqlException from Fill
                ' ends up as the inner exception here.
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a data table of all SalesShiftPayments where the parameters are similar to the field values.
    ''' </summary>
    ''' <param name="aspParams">The parameters to select by as an array of SqlParameter.</param>
    ''' <returns>A clsDtSalesShiftPayments filled with data</returns>
    ''' <exception cref="ApplicationException">Thrown if an error occurs rethrown with a more friendly message.</exception>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDbSalesShiftPayments.clsDtSalesShiftPayments

        Using traceObject = New modPerformance.TraceObject()
            Try
                ' Each parameter becomes either a LIKE test or an equality test depending on the
                ' runtime type of its Value; all tests are joined with AND.
                Dim liststrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParamater As SqlParameter In aspParams
                    If Not spParamater.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamater.ParameterName)
                    End If
                    ' Only a String Value gets LIKE, so wildcards must be in the value itself:
                    ' "%cash%" matches any text containing cash, while a string with no % or _
                    ' acts close to an exact match. A Value of Nothing or DBNull is not a String
                    ' and takes the equality branch.
                    If TypeOf (spParamater.Value) Is String Then
                        liststrConditions.Add("[" & spParamater.ParameterName.Trim("@"c) & "] LIKE " & spParamater.ParameterName)
                    Else
                        ' Numbers, dates and other non-string values are compared with =, as in
                        ' GetDataTable; for example "@fldSalesShiftID" holding 7 gives
                        ' "[fldSalesShiftID] = @fldSalesShiftID".
                        liststrConditions.Add("[" & spParamater.ParameterName.Trim("@"c) & "] = " & spParamater.ParameterName)
                    End If
                Next
                If liststrConditions.Count > 0 Then
                    ' Example: a String-valued "@fldSalesShiftPaymentCollected" and an Int64
                    ' "@fldPaymentID" give " WHERE [fldSalesShiftPaymentCollected] LIKE
                    ' @fldSalesShiftPaymentCollected AND [fldPaymentID] = @fldPaymentID".
                    strSQL &= " WHERE " & Join(liststrConditions.ToArray, " AND ")
                End If

                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using cmdSelect As New SqlCommand(strSQL, SQLconn)
                        cmdSelect.CommandTimeout = 60
                        ' Parameters are sent as given, so any wildcard characters travel inside
                        ' the parameter values, not the SQL text.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            Dim dtSalesShiftPayments As New clsDtSalesShiftPayments()
                            ' Fill returns every row that passes all the LIKE and equality tests;
                            ' with no parameters, the whole table.
                            adpSelect.Fill(dtSalesShiftPayments)
                            Return dtSalesShiftPayments
                        End Using
                    End Using

                    SQLconn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                traceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a data table of all SalesShiftPayments where the parameters are similar to the field values.
    ''' </summary>
    ''' <param name="strOrderBy">The field to order by.</param>
    ''' <param name="aspParams">The parameters to select by as an array of SqlParameter.</param>
    ''' <returns>A clsDtSalesShiftPayments filled with data</returns>
    ''' <exception cref="ApplicationException">Thrown if an error occurs rethrown with a more friendly message.</exception>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDbSalesShiftPayments.clsDtSalesShiftPayments

        Using traceObject = New modPerformance.TraceObject()
            Try
                ' Same LIKE-or-equality filter as GetDataTableLike, followed by the caller's ORDER
                ' BY.
                Dim liststrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParamater As SqlParameter In aspParams
                    If Not spParamater.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamater.ParameterName)
                    End If
                    ' The choice is made per parameter, so one call can mix LIKE tests on strings
                    ' with equality tests on keys.
                    If TypeOf (spParamater.Value) Is String Then
                        liststrConditions.Add("[" & spParamater.ParameterName.Trim("@"c) & "] LIKE " & spParamater.ParameterName)
                    Else
                        liststrConditions.Add("[" & spParamater.ParameterName.Trim("@"c) & "] = " & spParamater.ParameterName)
                    End If
                Next
                If liststrConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(liststrConditions.ToArray, " AND ")
                End If
                ' Appended verbatim after the WHERE clause.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using cmdSelect As New SqlCommand(strSQL, SQLconn)
                        cmdSelect.CommandTimeout = 60
                        ' Every @name produced by the loop above comes from this same array, so
                        ' the text and the collection stay paired.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            Dim dtSalesShiftPayments As New clsDtSalesShiftPayments()
                            ' Example: strOrderBy "[fldSalesShiftPaymentAmount] DESC" adds the
                            ' matched rows from the highest amount down.
                            adpSelect.Fill(dtSalesShiftPayments)
                            Return dtSalesShiftPayments
                        End Using
                    End Using

                    SQLconn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                traceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                ' Any failure, including a missing '@' or an invalid ORDER BY list, reaches the
                ' caller as an ApplicationException.
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a clsDtSalesShiftPayments of data based on it's indexed fields.
    ''' </summary>
    ''' <param name="lngfldSalesShiftID">A Long containing the field fldSalesShiftID.</param>
    ''' <param name="lngfldPaymentID">A Long containing the field fldPaymentID.</param>
    ''' <returns>A clsDtSalesShiftPayments filled with data</returns>
    ''' <exception cref="ApplicationException">Thrown if an error occurs rethrown with a more friendly message.</exception>
    Friend Shared Function GetDataTable(ByVal lngfldSalesShiftID As Int64, ByVal lngfldPaymentID As Int64) As clsDbSalesShiftPayments.clsDtSalesShiftPayments

        Using traceObject = New modPerformance.TraceObject()
            Try
                ' Both key columns are fixed in the SQL text and only their values vary, so no
                ' column names come from the caller here.
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID"

                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using cmdSelect As New SqlCommand(strSQL, SQLconn)
                        cmdSelect.CommandTimeout = 60
                        ' AddWithValue infers the type from the Int64 argument, so both values are
                        ' sent as BigInt.
                        cmdSelect.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                        cmdSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            Dim dtSalesShiftPayments As New clsDtSalesShiftPayments()
                            ' The table is empty when no row has this fldSalesShiftID and
                            ' fldPaymentID pair, so callers must check the row count rather than
                            ' expect Nothing.
                            adpSelect.Fill(dtSalesShiftPayments)
                            Return dtSalesShiftPayments
                        End Using
                    End Using

                    SQLconn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                traceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                ' Includes connection and timeout failures; the key values do not appear in the
                ' message.
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a clsDtSalesShiftPayments of data based on it's indexed fields.
    ''' </summary>
    ''' <param name="strOrderBy">The field to order by.</param>
    ''' <param name="lngfldSalesShiftID">A Long containing the field fldSalesShiftID.</param>
    ''' <param name="lngfldPaymentID">A Long containing the field fldPaymentID.</param>
    ''' <returns>A clsDtSalesShiftPayments filled with data</returns>
    ''' <exception cref="ApplicationException">Thrown if an error occurs rethrown with a more friendly message.</exception>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal lngfldSalesShiftID As Int64, ByVal lngfldPaymentID As Int64) As clsDbSalesShiftPayments.clsDtSalesShiftPayments

        Using traceObject = New modPerformance.TraceObject()
            Try
                ' strOrderBy follows the key filter verbatim and must be a valid ORDER BY list.
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] WHERE [fldSalesShiftID] = @fldSalesShiftID AND [fldPaymentID] = @fldPaymentID" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using cmdSelect As New SqlCommand(strSQL, SQLconn)
                        cmdSelect.CommandTimeout = 60
                        ' Two Int64 arguments after the order string select this overload, so such
                        ' a call always uses the fixed key filter rather than the ParamArray form.
                        cmdSelect.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
                        cmdSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            Dim dtSalesShiftPayments As New clsDtSalesShiftPayments()
                            ' The ORDER BY only changes anything when more than one row shares the
                            ' key pair.
                            adpSelect.Fill(dtSalesShiftPayments)
                            Return dtSalesShiftPayments
                        End Using
                    End Using

                    SQLconn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                traceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataTable: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region " DataSet Access Methods "

    ''' <summary>
    ''' Gets a dataset of SalesShiftPayments.
    ''' </summary>
    ''' <returns>A SalesShiftPayments dataset filled with data.</returns>
    ''' <exception cref="ApplicationException">Thrown if an error occurs rethrown with a more friendly message.</exception>
    Friend Shared Function GetDataSet() As clsDsSalesShiftPayments

        Using traceObject = New modPerformance.TraceObject()
            Try
                ' No WHERE and no ORDER BY: every row of the table, in whatever order SQL Server
                ' returns it.
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using cmdSelect As New SqlCommand(strSQL, SQLconn)
                        cmdSelect.CommandTimeout = 60

                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            ' A new data set on each call, so rows from earlier calls are never
                            ' merged in.
                            Dim dsSalesShiftPayments As New clsDsSalesShiftPayments
                            ' With the table name argument, Fill puts the rows in the data set's
                            ' table named "SalesShiftPayments", creating that table if the data
                            ' set does not already contain it; callers read the rows under that
                            ' name.
                            adpSelect.Fill(dsSalesShiftPayments, "SalesShiftPayments")
                            Return dsSalesShiftPayments
                        End Using
                    End Using

                    SQLconn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                traceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                ' The data-set methods use a GetDataSet prefix, but their wrapping is the same as
                ' in the table methods.
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a dataset of SalesShiftPayments.
    ''' </summary>
    ''' <param name="strOrderBy">The field to order by.</param>
    ''' <returns>A SalesShiftPayments dataset filled with data.</returns>
    ''' <exception cref="ApplicationException">Thrown if an error occurs rethrown with a more friendly message.</exception>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsSalesShiftPayments

        Using traceObject = New modPerformance.TraceObject()
            Try
                ' strOrderBy is appended verbatim and must be a valid ORDER BY list.
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using cmdSelect As New SqlCommand(strSQL, SQLconn)
                        ' Same sixty-second limit as every other query here.
                        cmdSelect.CommandTimeout = 60

                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            Dim dsSalesShiftPayments As New clsDsSalesShiftPayments
                            ' SQL Server sorts before Fill, so the rows in the
                            ' "SalesShiftPayments" table appear in strOrderBy order; the data set
                            ' itself does no sorting.
                            adpSelect.Fill(dsSalesShiftPayments, "SalesShiftPayments")
                            Return dsSalesShiftPayments
                        End Using
                    End Using

                    SQLconn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                traceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a dataset of SalesShiftPayments.
    ''' </summary>
    ''' <param name="aspParams">The parameters to select by as an array of SqlParameter.</param>
    ''' <returns>A SalesShiftPayments dataset filled with data</returns>
    ''' <exception cref="ApplicationException">Thrown if an error occurs rethrown with a more friendly message.</exception>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesShiftPayments

        Using traceObject = New modPerformance.TraceObject()
            Try
                ' Same equality filter as the ParamArray GetDataTable; only the container of the
                ' result differs.
                Dim liststrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                ' A call with no arguments binds to the parameterless GetDataSet, which runs the
                ' same unfiltered SELECT.
                For Each spParamater As SqlParameter In aspParams
                    If Not spParamater.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamater.ParameterName)
                    End If
                    ' Example: "@fldSalesShiftID" holding 12 adds "[fldSalesShiftID] =
                    ' @fldSalesShiftID", so only rows whose fldSalesShiftID is 12 land in the data
                    ' set.
                    liststrConditions.Add("[" & spParamater.ParameterName.Trim("@"c) & "] = " & spParamater.ParameterName)
                Next
                If liststrConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(liststrConditions.ToArray, " AND ")
                End If

                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using cmdSelect As New SqlCommand(strSQL, SQLconn)
                        cmdSelect.CommandTimeout = 60
                        ' Once added here, the parameter objects belong to this command's
                        ' collection and cannot be added to another command.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            Dim dsSalesShiftPayments As New clsDsSalesShiftPayments
                            ' Rows matching every condition go into the "SalesShiftPayments" table
                            ' of the new data set.
                            adpSelect.Fill(dsSalesShiftPayments, "SalesShiftPayments")
                            Return dsSalesShiftPayments
                        End Using
                    End Using

                    SQLconn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                traceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a dataset of SalesShiftPayments.
    ''' </summary>
    ''' <param name="strOrderBy">The field to order by.</param>
    ''' <param name="aspParams">The parameters to select by as an array of SqlParameter.</param>
    ''' <returns>A SalesShiftPayments dataset filled with data</returns>
    ''' <exception cref="ApplicationException">Thrown if an error occurs rethrown with a more friendly message.</exception>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesShiftPayments

        Using traceObject = New modPerformance.TraceObject()
            Try
                Dim liststrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParamater As SqlParameter In aspParams
                    If Not spParamater.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamater.ParameterName)
                    End If
                    ' Equality only; the LIKE variants are GetDataSetLike and the table-returning
                    ' GetDataTableLike and GetDataTableLikeSort.
                    liststrConditions.Add("[" & spParamater.ParameterName.Trim("@"c) & "] = " & spParamater.ParameterName)
                Next
                If liststrConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(liststrConditions.ToArray, " AND ")
                End If
                ' Appended verbatim after the WHERE clause.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using cmdSelect As New SqlCommand(strSQL, SQLconn)
                        cmdSelect.CommandTimeout = 60
                        ' Parameters are attached after the SQL text, including the ORDER BY, is
                        ' complete.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            Dim dsSalesShiftPayments As New clsDsSalesShiftPayments
                            ' Example: strOrderBy "[fldSalesShiftID], [fldPaymentID]" with one
                            ' "@fldPaymentID" parameter fills the table with that payment's rows,
                            ' sorted by fldSalesShiftID.
                            adpSelect.Fill(dsSalesShiftPayments, "SalesShiftPayments")
                            Return dsSalesShiftPayments
                        End Using
                    End Using

                    SQLconn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                traceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a dataset of SalesShiftPayments where the parameters are similar to the field values.
    ''' </summary>
    ''' <param name="aspParams">The parameters to select by as an array of SqlParameter.</param>
    ''' <returns>A SalesShiftPayments dataset filled with data</returns>
    ''' <exception cref="ApplicationException">Thrown if an error occurs rethrown with a more friendly message.</exception>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsSalesShiftPayments

        Using traceObject = New modPerformance.TraceObject()
            Try
                Dim liststrConditions As New List(Of String)
                Dim strSQL As String = "SELECT [fldSalesShiftID], [fldPaymentID], [fldSalesShiftPaymentAmount], [fldSalesShiftPaymentDiffrence], [fldSalesShiftCountedAmount], [fldSalesShiftPaymentCollected] FROM [SalesShiftPayments]"

                For Each spParamater As SqlParameter In aspParams
                    If Not spParamater.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParamater.ParameterName)
                    End If
                    ' The test looks at the value's type, not the column's, so a string such as
                    ' "1%" passed for a key column is still compared with LIKE.
                    If TypeOf (spParamater.Value) Is String Then
                        liststrConditions.Add("[" & spParamater.ParameterName.Trim("@"c) & "] LIKE " & spParamater.ParameterName)
                    Else
                        liststrConditions.Add("[" & spParamater.ParameterName.Trim("@"c) & "] = " & spParamater.ParameterName)
                    End If
                Next
                If liststrConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(liststrConditions.ToArray, " AND ")
                End If

                Using SQLconn As New SqlConnection(g_strConnectionString)
                    SQLconn.Open()

                    Using cmdSelect As New SqlCommand(strSQL, SQLconn)
                        cmdSelect.CommandTimeout = 60
                        ' Wildcards stay inside the parameter values; nothing from them enters the
                        ' SQL text.
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adpSelect As New SqlDataAdapter(cmdSelect)
                            Dim dsSalesShiftPayments As New clsDsSalesShiftPayments
                            ' Rows passing every LIKE and equality test go into the
                            ' "SalesShiftPayments" table of a new data set; with no parameters,
                            ' every row.
                            adpSelect.Fill(dsSalesShiftPayments, "SalesShiftPayments")
                            Return dsSalesShiftPayments
                        End Using
                    End Using

                    SQLconn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                traceObject.Exception(exThread)
                Throw
            Catch ex As Exception
                traceObject.Exception(ex)
                ' As in every method here, the original exception is kept as InnerException
                ' beneath the friendlier message.
                Throw New ApplicationException("clsDbSalesShiftPayments.GetDataSet: Error retrieving data from table ""SalesShiftPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class
