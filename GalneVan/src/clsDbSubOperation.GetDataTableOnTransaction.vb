' Reads rows of the SubOperation table over a connection and transaction supplied by the caller,
' and returns them either as a new clsDtSubOperation table or as a new clsDsSubOperation dataset.
' Every method follows the same path: it opens a trace scope and builds a SELECT over a fixed list
' of fourteen columns. It may then add a WHERE clause and an ORDER BY, runs the query through a
' SqlDataAdapter with a 60-second timeout, and hands back the freshly filled result. Filters come
' either as a single Long ID or as SqlParameters whose names double as column names, joined with
' AND, and the Like variants switch string values to LIKE matching. Failures are reported to the
' trace object and rethrown: thread aborts unchanged, anything else wrapped in an
' ApplicationException. Calls share no state, since each one builds its own command, adapter and
' result.
Partial Public NotInheritable Class clsDbSubOperation

#Region "Retrieval"

    ''' <summary>
    ''' Fills a new instance of clsDtSubOperation
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDbSubOperation.clsDtSubOperation
        ' The trace scope wraps the whole body, so it is disposed on every exit path, normal or
        ' thrown, and only after the catch blocks have reported any exception to it.
        Using tTrace As New modPerformance.TraceObject 'Performance tracing
            ' Declared outside the Try so the Return after End Try can see it. Both Catch blocks
            ' rethrow, so the Return is reached only after Fill has run and the variable has been
            ' assigned.
            Dim dtResult As clsDbSubOperation.clsDtSubOperation
            Try
                ' The fourteen-column list is repeated verbatim in every method here. Fill matches
                ' result columns to the typed table's columns by name, so adding or renaming a
                ' column means changing each copy and the typed table together.
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes]" & _
                                " FROM [SubOperation]"
                ' The command is bound to the transaction as well as the connection, because
                ' SqlClient refuses to run a command on a connection with a pending local
                ' transaction unless that transaction is set on it. The read also sees changes
                ' made earlier in the same transaction. stTransaction must belong to scConnection.
                Using cmDbCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout is in seconds. A query that runs longer raises a SqlException,
                    ' which the general Catch below wraps like any other failure.
                    cmDbCommand.CommandTimeout = 60
                    Using daDbData As New SqlClient.SqlDataAdapter(cmDbCommand)
                        dtResult = New clsDbSubOperation.clsDtSubOperation
                        ' Fill opens a closed connection and closes it again afterwards, but
                        ' leaves an already open connection open, which is the normal case when a
                        ' transaction is in use. An empty table yields a result with zero rows,
                        ' not Nothing.
                        daDbData.Fill(dtResult)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' This Catch sits before the general one because Catch clauses are tried in order;
                ' otherwise a thread abort would be caught and wrapped as an ApplicationException.
                tTrace.Exception(ex)
                ' A bare Throw re-raises the same exception with its original stack trace.
                Throw

            Catch ex As Exception
                tTrace.Exception(ex)
                ' The original exception is kept as InnerException and its message is appended. A
                ' timeout, for example, surfaces as "clsDbSubOperation.GetDataTable: Error
                ' retrieving data from table "SubOperation": " followed by the SqlException text.
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)

            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Fills a new instance of clsDtSubOperation
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDbSubOperation.clsDtSubOperation
        Using tTrace As New modPerformance.TraceObject 'Performance tracing
            Dim dtResult As clsDbSubOperation.clsDtSubOperation
            Try
                ' When strOrderBy is Nothing or empty, the clause becomes "ORDER BY (SELECT
                ' NULL)", a constant expression SQL Server accepts, so the statement stays valid
                ' but the row order is unspecified. Passing "[fldOperatorCode],
                ' [fldSubOperationID]" instead yields "... FROM [SubOperation] ORDER BY
                ' [fldOperatorCode], [fldSubOperationID]".
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes]" & _
                                " FROM [SubOperation] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmDbCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmDbCommand.CommandTimeout = 60
                    Using daDbData As New SqlClient.SqlDataAdapter(cmDbCommand)
                        dtResult = New clsDbSubOperation.clsDtSubOperation
                        ' Rows are added to the table in the order the reader returns them, so the
                        ' ORDER BY decides the row order of dtResult.
                        daDbData.Fill(dtResult)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)

            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Fills a new instance of clsDtSubOperation
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDbSubOperation.clsDtSubOperation
        ' Filters on any number of columns, each given as a SqlParameter. An empty array adds no
        ' WHERE clause and returns every row, the same result as the two-argument overload.
        Using tTrace As New modPerformance.TraceObject 'Performance tracing
            Dim dtResult As clsDbSubOperation.clsDtSubOperation
            Try
                ' Collects one "column = @parameter" condition per parameter, to be joined with
                ' AND after the loop.
                Dim alstPredicates As List(Of String) = New List(Of String)
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes]" & _
                                " FROM [SubOperation]"

                ' Passing Nothing as the array makes For Each fail with a NullReferenceException,
                ' which the general Catch wraps.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' This exception is thrown inside the Try, so the general Catch wraps it
                    ' again. A parameter named "fldOperatorCode" ends up as
                    ' "clsDbSubOperation.GetDataTable: Error retrieving data from table
                    ' "SubOperation": Parameter name missing leading '@'. Parameter:
                    ' fldOperatorCode".
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The column name is the parameter name with '@' trimmed from both ends, so
                    ' "@fldOperatorCode" gives "[fldOperatorCode] = @fldOperatorCode". The name
                    ' must match a SubOperation column exactly, otherwise SQL Server rejects the
                    ' query with an invalid column error.
                    alstPredicates.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With "@fldOperatorCode" and "@fldSubOperationProcessed" the clause is " WHERE
                ' [fldOperatorCode] = @fldOperatorCode AND [fldSubOperationProcessed] =
                ' @fldSubOperationProcessed". Every condition must hold; there is no way to
                ' express OR.
                If (alstPredicates.Count > 0) Then strSQL &= " WHERE " & Join(alstPredicates.ToArray, " AND ")

                Using cmDbCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmDbCommand.CommandTimeout = 60
                    ' AddRange adds the caller's own objects, not copies, and SqlClient allows a
                    ' parameter to belong to only one parameter collection at a time. Each call
                    ' therefore needs SqlParameter objects that are not already attached to
                    ' another command.
                    cmDbCommand.Parameters.AddRange(aspParams)

                    Using daDbData As New SqlClient.SqlDataAdapter(cmDbCommand)
                        dtResult = New clsDbSubOperation.clsDtSubOperation
                        ' A parameter whose value is DBNull produces "= NULL", which matches no
                        ' rows under SQL Server's default ANSI_NULLS setting.
                        daDbData.Fill(dtResult)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tTrace.Exception(ex)
                ' Errors from predicate building and from the query itself are wrapped in the same
                ' way.
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)

            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Fills a new instance of clsDtSubOperation
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDbSubOperation.clsDtSubOperation
        ' Combines the equality filter of the ParamArray overload with a caller-given sort order.
        Using tTrace As New modPerformance.TraceObject 'Performance tracing
            Dim dtResult As clsDbSubOperation.clsDtSubOperation
            Try
                Dim alstPredicates As List(Of String) = New List(Of String)
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes]" & _
                                " FROM [SubOperation]"

                ' Validates and converts each parameter exactly as the unsorted overload does, so
                ' the same naming rules apply.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The trimmed name doubles as the column name; "@fldProductTypeID" yields
                    ' "[fldProductTypeID] = @fldProductTypeID".
                    alstPredicates.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters the statement goes straight from FROM to ORDER BY.
                If (alstPredicates.Count > 0) Then strSQL &= " WHERE " & Join(alstPredicates.ToArray, " AND ")
                ' The ORDER BY goes after the WHERE clause, which is required SQL clause order.
                ' strOrderBy is inserted as SQL text, so it must be a column list such
                ' as "[fldSubOperationDate] DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmDbCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmDbCommand.CommandTimeout = 60
                    ' The parameters are attached only after the SQL text is final. Their names
                    ' must match the placeholders written into the predicates above.
                    cmDbCommand.Parameters.AddRange(aspParams)

                    Using daDbData As New SqlClient.SqlDataAdapter(cmDbCommand)
                        dtResult = New clsDbSubOperation.clsDtSubOperation
                        ' The table's row order follows the ORDER BY, or is unspecified when the
                        ' "(SELECT NULL)" fallback was used.
                        daDbData.Fill(dtResult)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tTrace.Exception(ex)
                ' A bad strOrderBy fails inside SQL Server at Fill time and is reported through
                ' this wrapper.
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)

            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Fills a new instance of clsDtSubOperation
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDbSubOperation.clsDtSubOperation
        ' Like the ParamArray GetDataTable overload, except that parameters holding strings are
        ' matched with LIKE instead of =.
        Using tTrace As New modPerformance.TraceObject 'Performance tracing
            Dim dtResult As clsDbSubOperation.clsDtSubOperation
            Try
                Dim alstPredicates As List(Of String) = New List(Of String)
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes]" & _
                                " FROM [SubOperation]"

                ' Each parameter still needs a leading '@' and a name equal to a column name.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The type test is on the value, not on the parameter's SqlDbType. Nothing and
                    ' DBNull are not Strings, so they take the equality branch.
                    If TypeOf spParam.Value Is String Then
                        ' The caller supplies any wildcards. A value of "57%" for
                        ' "@fldSubOperationProductEAN" gives "[fldSubOperationProductEAN] LIKE
                        ' @fldSubOperationProductEAN" and matches values starting with 57. Because
                        ' the value is not escaped, '%' and '_' in it always act as wildcards, and
                        ' without wildcards LIKE behaves much like equality.
                        alstPredicates.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Numbers, dates, booleans and null values are compared with =.
                        alstPredicates.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' String and non-string conditions can be mixed; all are joined with AND.
                If (alstPredicates.Count > 0) Then strSQL &= " WHERE " & Join(alstPredicates.ToArray, " AND ")

                Using cmDbCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmDbCommand.CommandTimeout = 60
                    ' The parameter values are sent unchanged, so the LIKE pattern is exactly the
                    ' string the caller supplied.
                    cmDbCommand.Parameters.AddRange(aspParams)

                    Using daDbData As New SqlClient.SqlDataAdapter(cmDbCommand)
                        dtResult = New clsDbSubOperation.clsDtSubOperation
                        ' The filled table is typed identically to the one from the equality
                        ' overloads; only the WHERE operators differ.
                        daDbData.Fill(dtResult)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tTrace.Exception(ex)
                ' Errors from the LIKE variant are wrapped with the same message prefix.
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)

            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Fills a new instance of clsDtSubOperation
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDbSubOperation.clsDtSubOperation
        ' Combines the LIKE filtering of GetDataTableLike with a caller-given sort order.
        Using tTrace As New modPerformance.TraceObject 'Performance tracing
            Dim dtResult As clsDbSubOperation.clsDtSubOperation
            Try
                Dim alstPredicates As List(Of String) = New List(Of String)
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes]" & _
                                " FROM [SubOperation]"

                ' Predicate building is the same as in GetDataTableLike, so the choice between
                ' LIKE and = again depends only on the runtime type of each value.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        ' Only String values reach this branch.
                        alstPredicates.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' The equality branch also handles Nothing and DBNull values.
                        alstPredicates.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' The WHERE clause must be complete before the ORDER BY is appended.
                If (alstPredicates.Count > 0) Then strSQL &= " WHERE " & Join(alstPredicates.ToArray, " AND ")
                ' The ORDER BY goes after the WHERE clause. strOrderBy is inserted as SQL text and
                ' must be a valid ORDER BY list over SubOperation columns.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmDbCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmDbCommand.CommandTimeout = 60
                    ' The same parameter objects are attached here, so the one-collection rule
                    ' from the other ParamArray overloads applies.
                    cmDbCommand.Parameters.AddRange(aspParams)

                    Using daDbData As New SqlClient.SqlDataAdapter(cmDbCommand)
                        dtResult = New clsDbSubOperation.clsDtSubOperation
                        ' Rows arrive in the requested order.
                        daDbData.Fill(dtResult)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tTrace.Exception(ex)
                ' Failures are reported to the trace object before being wrapped.
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)

            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Fills a new instance of clsDtSubOperation
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldSubOperationID As Long) As clsDbSubOperation.clsDtSubOperation
        ' A call such as GetDataTable(conn, tran, 5L) binds here rather than to the ParamArray
        ' overload, because a Long cannot convert to SqlParameter.
        Using tTrace As New modPerformance.TraceObject 'Performance tracing
            Dim dtResult As clsDbSubOperation.clsDtSubOperation
            Try
                ' Only the parameter placeholder appears in the SQL text; the ID value itself
                ' travels separately through the parameter.
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes]" & _
                                " FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"
                Using cmDbCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmDbCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Long, giving a BigInt parameter.
                    cmDbCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
                    Using daDbData As New SqlClient.SqlDataAdapter(cmDbCommand)
                        dtResult = New clsDbSubOperation.clsDtSubOperation
                        ' An ID with no matching row yields an empty table rather than an
                        ' exception, so callers must check the row count.
                        daDbData.Fill(dtResult)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tTrace.Exception(ex)
                ' A failure here carries the same message prefix as the other GetDataTable
                ' overloads.
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)

            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Fills a new instance of clsDtSubOperation
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldSubOperationID As Long) As clsDbSubOperation.clsDtSubOperation
        ' Same ID filter as the overload above, with an ORDER BY that only orders the rows sharing
        ' that ID.
        Using tTrace As New modPerformance.TraceObject 'Performance tracing
            Dim dtResult As clsDbSubOperation.clsDtSubOperation
            Try
                ' The ID filter is fixed text, so only strOrderBy varies between calls, with the
                ' same "(SELECT NULL)" fallback when it is empty.
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes]" & _
                                " FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID" & _
                                " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmDbCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmDbCommand.CommandTimeout = 60
                    ' The placeholder name must match "@fldSubOperationID" in the SQL text above.
                    cmDbCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
                    Using daDbData As New SqlClient.SqlDataAdapter(cmDbCommand)
                        dtResult = New clsDbSubOperation.clsDtSubOperation
                        ' Fills a new table exactly as the unsorted ID overload does.
                        daDbData.Fill(dtResult)
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tTrace.Exception(ex)
                ' This method's failures use the same message prefix as GetDataTable.
                Throw New ApplicationException("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)

            End Try
            Return dtResult
        End Using
    End Function

    ''' <summary>
    ''' Fills a new instance of clsDsSubOperation
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDsSubOperation
        ' Returns a dataset instead of a bare table, with every row of SubOperation.
        Using tTrace As New modPerformance.TraceObject 'Performance tracing
            Dim dsResult As clsDsSubOperation
            Try
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes]" & _
                                " FROM [SubOperation]"
                Using cmDbCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmDbCommand.CommandTimeout = 60
                    Using daDbData As New SqlClient.SqlDataAdapter(cmDbCommand)
                        ' Each call fills a new dataset, so repeated calls never add rows to an
                        ' earlier result.
                        dsResult = New clsDsSubOperation
                        ' "SubOperation" is the source table name used for table mapping. With no
                        ' mappings, the rows go into the dataset table of that name, which Fill
                        ' creates if the typed dataset does not already define it.
                        daDbData.Fill(dsResult, "SubOperation")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tTrace.Exception(ex)
                ' The dataset methods use a GetDataSet prefix in their messages.
                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)

            End Try
            Return dsResult
        End Using
    End Function

    ''' <summary>
    ''' Fills a new instance of clsDsSubOperation
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDsSubOperation
        ' Dataset counterpart of the first GetDataTableSort, returning all rows in the order
        ' given.
        Using tTrace As New modPerformance.TraceObject 'Performance tracing
            Dim dsResult As clsDsSubOperation
            Try
                ' An empty or Nothing strOrderBy falls back to "(SELECT NULL)", which leaves the
                ' order unspecified.
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes]" & _
                                " FROM [SubOperation] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmDbCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmDbCommand.CommandTimeout = 60
                    Using daDbData As New SqlClient.SqlDataAdapter(cmDbCommand)
                        dsResult = New clsDsSubOperation
                        ' The rows land in the dataset's SubOperation table in the order the query
                        ' returns them.
                        daDbData.Fill(dsResult, "SubOperation")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)

            End Try
            Return dsResult
        End Using
    End Function

    ''' <summary>
    ''' Fills a new instance of clsDsSubOperation
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsSubOperation
        ' Dataset counterpart of the ParamArray GetDataTable: equality filters joined with AND,
        ' and no WHERE clause at all when no parameters are given.
        Using tTrace As New modPerformance.TraceObject 'Performance tracing
            Dim dsResult As clsDsSubOperation
            Try
                Dim alstPredicates As List(Of String) = New List(Of String)
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes]" & _
                                " FROM [SubOperation]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' The '@' check runs before any SQL is sent. A failure is wrapped by the
                    ' general Catch with the GetDataSet prefix.
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' "@fldSubOperationExported" becomes "[fldSubOperationExported] =
                    ' @fldSubOperationExported".
                    alstPredicates.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If (alstPredicates.Count > 0) Then strSQL &= " WHERE " & Join(alstPredicates.ToArray, " AND ")

                Using cmDbCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmDbCommand.CommandTimeout = 60
                    ' The caller's parameter objects are attached here, so they must not already
                    ' belong to another command.
                    cmDbCommand.Parameters.AddRange(aspParams)

                    Using daDbData As New SqlClient.SqlDataAdapter(cmDbCommand)
                        dsResult = New clsDsSubOperation
                        ' The filtered rows fill the dataset table named SubOperation.
                        daDbData.Fill(dsResult, "SubOperation")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)

            End Try
            Return dsResult
        End Using
    End Function

    ''' <summary>
    ''' Fills a new instance of clsDsSubOperation
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsSubOperation
        ' Dataset counterpart of the sorted ParamArray GetDataTableSort.
        Using tTrace As New modPerformance.TraceObject 'Performance tracing
            Dim dsResult As clsDsSubOperation
            Try
                Dim alstPredicates As List(Of String) = New List(Of String)
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes]" & _
                                " FROM [SubOperation]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' Parameter names are checked before anything else is added to the SQL text.
                    If Not spParam.ParameterName.StartsWith("@"c) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Each parameter must name a real column, since the trimmed name is written
                    ' into the SQL as a column name.
                    alstPredicates.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If (alstPredicates.Count > 0) Then strSQL &= " WHERE " & Join(alstPredicates.ToArray, " AND ")
                ' The ORDER BY goes after the WHERE clause. strOrderBy is inserted as SQL text and
                ' must be a valid ORDER BY list over SubOperation columns.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmDbCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmDbCommand.CommandTimeout = 60
                    ' The parameters are attached after the SQL text has been completed.
                    cmDbCommand.Parameters.AddRange(aspParams)

                    Using daDbData As New SqlClient.SqlDataAdapter(cmDbCommand)
                        dsResult = New clsDsSubOperation
                        ' The dataset table's row order follows strOrderBy, or is unspecified when
                        ' it was empty.
                        daDbData.Fill(dsResult, "SubOperation")
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                tTrace.Exception(ex)
                Throw

            Catch ex As Exception
                tTrace.Exception(ex)
                ' Wrapped failures keep the original exception as InnerException.
                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)

            End Try
            Return dsResult
        End Using
    End Function

#End Region

End Class
