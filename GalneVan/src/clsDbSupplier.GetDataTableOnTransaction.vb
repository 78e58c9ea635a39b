' Reads rows from the Supplier table into typed supplier data objects, building each SELECT from
' one fixed column list plus an optional WHERE and ORDER BY. Filters arrive as SqlParameters whose
' names double as column names, so "@fldSupplierCity" yields "[fldSupplierCity] =
' @fldSupplierCity", and several filters are joined with AND; the Like variants switch
' string-valued filters to LIKE. GetRecord and GetRecordLike fill a data set on the given
' connection with no transaction, while every other method runs its command inside the caller's
' transaction and returns either a filled table or that table's first row. Each method hands a
' failure to its trace object and rethrows it wrapped in an ApplicationException with a
' class-and-method label, except thread aborts, which pass through unwrapped.
Imports System.Data.SqlClient
Imports GalneVan.modPerformance

Partial Public NotInheritable Class clsDbSupplier

#Region "Get"
    ''' <summary>
    ''' Returns a data set whose "Supplier" table holds every row matching all the given parameters,
    ''' or every row in the table when no parameters are passed. The command is given no
    ''' transaction, so it suits a connection that has no open transaction; the transaction-aware
    ''' overloads below cover the other case.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsSupplier
        ' The trace object wraps the whole body, so the Return inside the Try still passes through
        ' its disposal at End Using, and both Catch blocks can report to it before rethrowing.
        Using tmrTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim asNames As New List(Of String)
                Dim sptParam As SqlParameter
                Dim dsReturn As clsDsSupplier

                ' This column list is repeated verbatim in every method here, so a column added to
                ' or removed from Supplier has to be changed in each copy to keep all results the
                ' same shape.
                strQuery = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                For Each sptParam In aspParams
                    ' This check throws inside the Try, so the generic Catch below wraps it a
                    ' second time, and the caller sees "clsDbSupplier.GetRecord: Error retrieving
                    ' data from table ""Supplier"": Parameter name missing leading '@'..." with
                    ' the original as the inner exception.
                    If Not sptParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sptParam.ParameterName)
                    ' The parameter name minus its '@' becomes the bracketed column name, so the
                    ' text after '@' must be an actual Supplier column or SQL Server rejects the
                    ' query. For "@fldSupplierState" this adds "[fldSupplierState] =
                    ' @fldSupplierState". Trim removes '@' from both ends, not only the front.
                    asNames.Add("[" & sptParam.ParameterName.Trim("@"c) & "] = " & sptParam.ParameterName)
                Next
                ' With no parameters the list stays empty and the WHERE clause is omitted
                ' entirely, which returns the whole table. Two parameters, "@fldSupplierActive"
                ' and "@fldSupplierState", give "WHERE [fldSupplierActive] = @fldSupplierActive
                ' AND [fldSupplierState] = @fldSupplierState".
                If asNames.Count > 0 Then strQuery = strQuery & " WHERE " & Join(asNames.ToArray, " AND ")

                Using cmdCommand = New SqlCommand(strQuery, scConnection)
                    ' CommandTimeout is in seconds, so a query running longer than a minute fails
                    ' with a timeout exception that the Catch below wraps.
                    cmdCommand.CommandTimeout = 60

                    ' The caller's own parameter objects are placed in this command's collection.
                    ' ADO.NET lets a SqlParameter belong to only one collection at a time, so
                    ' callers should build fresh parameter objects for each call rather than
                    ' reusing ones already handed to another command.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adp = New SqlDataAdapter(cmdCommand)
                        dsReturn = New clsDsSupplier
                        ' Fill opens the connection if it is closed and returns it to its prior
                        ' state afterwards, and it loads the rows into the data set under the
                        ' table name "Supplier".
                        adp.Fill(dsReturn, "Supplier")
                    End Using
                End Using

                ' Only reached when Fill succeeded; on any exception the caller gets an exception
                ' and no data set.
                Return dsReturn

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                ' A bare Throw keeps the abort's original stack and type, so callers see the abort
                ' itself instead of an ApplicationException.
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                ' Every other failure, including SQL errors, timeouts and the '@' check above, is
                ' wrapped with this prefix and message while the original stays available as the
                ' inner exception.
                Throw New ApplicationException("clsDbSupplier.GetRecord: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same as GetRecord, except that filters whose value is a String use LIKE, so wildcards in the
    ''' value are honoured; nothing is appended to the value, so the caller supplies any '%' or '_'
    ''' it needs.
    ''' </summary>
    Friend Shared Function GetRecordLike(scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsSupplier
        Using tmrTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim asNames As New List(Of String)
                Dim sptParam As SqlParameter
                Dim dsReturn As clsDsSupplier

                strQuery = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                For Each sptParam In aspParams
                    If Not sptParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sptParam.ParameterName)
                    ' The choice depends on the runtime type of Value. A value of Nothing or
                    ' DBNull is not a String and falls through to "=".
                    If TypeOf sptParam.Value Is String Then
                        ' For "@fldSupplierName" with value "North%" this adds "[fldSupplierName]
                        ' LIKE @fldSupplierName", matching names that begin with "North". A string
                        ' with no wildcard behaves like an equality test.
                        asNames.Add("[" & sptParam.ParameterName.Trim("@"c) & "] LIKE " & sptParam.ParameterName)
                    Else
                        ' Non-string values such as a Boolean for fldSupplierActive keep plain
                        ' equality, so one call can mix pattern and exact filters, all joined with
                        ' AND.
                        asNames.Add("[" & sptParam.ParameterName.Trim("@"c) & "] = " & sptParam.ParameterName)
                    End If
                Next
                If asNames.Count > 0 Then strQuery = strQuery & " WHERE " & Join(asNames.ToArray, " AND ")

                Using cmdCommand = New SqlCommand(strQuery, scConnection)
                    cmdCommand.CommandTimeout = 60

                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adp = New SqlDataAdapter(cmdCommand)
                        dsReturn = New clsDsSupplier
                        adp.Fill(dsReturn, "Supplier")
                    End Using
                End Using

                Return dsReturn

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                ' The message carries the GetRecord label, so this method's failures read the same
                ' as GetRecord's in logs.
                Throw New ApplicationException("clsDbSupplier.GetRecord: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row of the whole Supplier table as read within the given transaction, or
    ''' Nothing when the table is empty. With no ORDER BY, SQL gives no guarantee which row comes
    ''' first.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDrSupplier
        Using tmrTrace As New TraceObject
            Dim drReturn As clsDrSupplier = Nothing
            Try
                Dim strQuery As String

                strQuery = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                ' Passing the transaction ties the command to the caller's unit of work, so it
                ' sees uncommitted changes made in that transaction.
                Using scmCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtTable As New clsDtSupplier
                            ' Fill loads every row of the table even though only the first one is
                            ' returned.
                            sdaAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                ' DirectCast requires the table type to produce rows of
                                ' clsDrSupplier; any other row type throws InvalidCastException,
                                ' which is wrapped like other errors.
                                drReturn = DirectCast(dtTable.Rows(0), clsDrSupplier)
                            End If
                        End Using
                    End Using
                End Using

                ' drReturn starts as Nothing, so an empty result returns Nothing instead of
                ' throwing, and callers must check for it.
                Return drReturn

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Filtered form of GetDataRow: builds the same AND-joined equality WHERE as GetRecord, runs it
    ''' in the caller's transaction, and returns the first matching row or Nothing. With no
    ''' parameters it behaves like the overload above.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDrSupplier
        Using tmrTrace As New TraceObject
            Dim drReturn As clsDrSupplier = Nothing
            Try
                Dim strQuery As String
                Dim asNames As New List(Of String)
                Dim sptParam As SqlParameter

                strQuery = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                For Each sptParam In aspParams
                    If Not sptParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sptParam.ParameterName)
                    asNames.Add("[" & sptParam.ParameterName.Trim("@"c) & "] = " & sptParam.ParameterName)
                Next
                If asNames.Count > 0 Then strQuery = strQuery & " WHERE " & Join(asNames.ToArray, " AND ")

                Using scmCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtTable As New clsDtSupplier
                            sdaAdapter.Fill(dtTable)

                            ' When several rows match, only the first is kept and the rest are
                            ' discarded without any signal, so the filters should identify at most
                            ' one row if the choice matters.
                            If dtTable.Rows.Count > 0 Then
                                drReturn = DirectCast(dtTable.Rows(0), clsDrSupplier)
                            End If
                        End Using
                    End Using
                End Using

                Return drReturn

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Transaction-bound first-row lookup using the LIKE rule for string values, so a pattern such
    ''' as "North%" returns just one of possibly many matching suppliers, chosen by whatever order
    ''' the server returns.
    ''' </summary>
    Friend Shared Function GetDataRowLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDrSupplier
        Using tmrTrace As New TraceObject
            Dim drReturn As clsDrSupplier = Nothing
            Try
                Dim strQuery As String
                Dim asNames As New List(Of String)
                Dim sptParam As SqlParameter

                strQuery = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                For Each sptParam In aspParams
                    If Not sptParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sptParam.ParameterName)
                    ' Same type test as GetRecordLike: only String values become LIKE comparisons;
                    ' Nothing, DBNull and non-string values use "=".
                    If TypeOf sptParam.Value Is String Then
                        asNames.Add("[" & sptParam.ParameterName.Trim("@"c) & "] LIKE " & sptParam.ParameterName)
                    Else
                        asNames.Add("[" & sptParam.ParameterName.Trim("@"c) & "] = " & sptParam.ParameterName)
                    End If
                Next
                If asNames.Count > 0 Then strQuery = strQuery & " WHERE " & Join(asNames.ToArray, " AND ")

                Using scmCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtTable As New clsDtSupplier
                            sdaAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                drReturn = DirectCast(dtTable.Rows(0), clsDrSupplier)
                            End If
                        End Using
                    End Using
                End Using

                Return drReturn

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                ' The message reuses the GetDataRow label.
                Throw New ApplicationException("clsDbSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Looks up one supplier by code inside the caller's transaction; the WHERE clause is fixed, so
    ''' no parameter-name checking is needed.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, strfldSupplierCode As String) As clsDrSupplier
        Using tmrTrace As New TraceObject
            Dim drReturn As clsDrSupplier = Nothing
            Try
                Dim strQuery As String

                strQuery = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier] WHERE [fldSupplierCode] = @fldSupplierCode"

                Using scmCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the .NET String. If strfldSupplierCode
                    ' is Nothing the parameter has no value, which SQL Server reports as a
                    ' parameter not supplied, surfacing as the wrapped exception below.
                    scmCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtTable As New clsDtSupplier
                            sdaAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                ' Returns Nothing when no supplier has this code, so an unknown
                                ' code is not treated as an error.
                                drReturn = DirectCast(dtTable.Rows(0), clsDrSupplier)
                            End If
                        End Using
                    End Using
                End Using

                Return drReturn

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the entire Supplier table within the caller's transaction into a new typed table.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtSupplier
        Using tmrTrace As New TraceObject
            Try
                Dim strQuery As String

                strQuery = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                Using scmCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataTable = New clsDtSupplier
                        ' The result is assigned to the function's own name instead of a local,
                        ' and the Function ends without an explicit Return, so this filled table
                        ' is what callers receive.
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' strOrderBy is placed after ORDER BY exactly as written, so it must be a valid ordering list
    ''' for this table, for example "[fldSupplierName] DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtSupplier
        Using tmrTrace As New TraceObject
            Try
                Dim strQuery As String

                ' strOrderBy is inserted as SQL text, not as a parameter. When it is Nothing or
                ' empty, "(SELECT NULL)" keeps the ORDER BY clause valid while imposing no
                ' particular order.
                strQuery = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scmCommand As New SqlCommand(strQuery, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        GetDataTableSort = New clsDtSupplier
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                ' The message carries the GetDataTable label, not GetDataTableSort.
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every row matching all the given parameters, compared with "=" and joined by AND,
    ''' inside the caller's transaction; with no parameters it returns the whole table, like the
    ''' overload above.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtSupplier
        Using tmrTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim asNames As New List(Of String)
                Dim sptParam As SqlParameter

                strQuery = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                For Each sptParam In aspParams
                    If Not sptParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sptParam.ParameterName)
                    asNames.Add("[" & sptParam.ParameterName.Trim("@"c) & "] = " & sptParam.ParameterName)
                Next
                If asNames.Count > 0 Then strQuery = strQuery & " WHERE " & Join(asNames.ToArray, " AND ")

                Using cmdCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60

                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adp = New SqlDataAdapter(cmdCommand)
                        GetDataTable = New clsDtSupplier
                        adp.Fill(GetDataTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter of GetDataTable with the ordering of GetDataTableSort,
    ''' including the "(SELECT NULL)" fallback for an empty strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtSupplier
        Using tmrTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim asNames As New List(Of String)
                Dim sptParam As SqlParameter

                strQuery = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                For Each sptParam In aspParams
                    If Not sptParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sptParam.ParameterName)
                    asNames.Add("[" & sptParam.ParameterName.Trim("@"c) & "] = " & sptParam.ParameterName)
                Next
                If asNames.Count > 0 Then strQuery = strQuery & " WHERE " & Join(asNames.ToArray, " AND ")
                ' The ORDER BY must be appended after the optional WHERE, as SQL requires that
                ' order; with no parameters the query goes straight from FROM [Supplier] to ORDER
                ' BY.
                strQuery = strQuery & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60

                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adp = New SqlDataAdapter(cmdCommand)
                        GetDataTableSort = New clsDtSupplier
                        adp.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every matching row inside the caller's transaction, comparing string-valued
    ''' parameters with LIKE and all others with "=", joined by AND.
    ''' </summary>
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtSupplier
        Using tmrTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim asNames As New List(Of String)
                Dim sptParam As SqlParameter

                strQuery = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                For Each sptParam In aspParams
                    If Not sptParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sptParam.ParameterName)
                    ' Only the value's runtime type decides LIKE or "=", so a numeric code passed
                    ' as a String is still compared with LIKE.
                    If TypeOf sptParam.Value Is String Then
                        asNames.Add("[" & sptParam.ParameterName.Trim("@"c) & "] LIKE " & sptParam.ParameterName)
                    Else
                        asNames.Add("[" & sptParam.ParameterName.Trim("@"c) & "] = " & sptParam.ParameterName)
                    End If
                Next
                If asNames.Count > 0 Then strQuery = strQuery & " WHERE " & Join(asNames.ToArray, " AND ")

                Using cmdCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60

                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adp = New SqlDataAdapter(cmdCommand)
                        GetDataTableLike = New clsDtSupplier
                        adp.Fill(GetDataTableLike)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtSupplier
        Using tmrTrace As New TraceObject
            Try
                Dim strQuery As String
                Dim asNames As New List(Of String)
                Dim sptParam As SqlParameter

                strQuery = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                For Each sptParam In aspParams
                    If Not sptParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sptParam.ParameterName)
                    If TypeOf sptParam.Value Is String Then
                        asNames.Add("[" & sptParam.ParameterName.Trim("@"c) & "] LIKE " & sptParam.ParameterName)
                    Else
                        asNames.Add("[" & sptParam.ParameterName.Trim("@"c) & "] = " & sptParam.ParameterName)
                    End If
                Next
                If asNames.Count > 0 Then strQuery = strQuery & " WHERE " & Join(asNames.ToArray, " AND ")
                ' strOrderBy is appended as written, so a value such as "[fldSupplierName] DESC"
                ' gives a descending sort, and text that is not a valid ordering list makes the
                ' whole query fail.
                strQuery = strQuery & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdCommand = New SqlCommand(strQuery, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60

                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adp = New SqlDataAdapter(cmdCommand)
                        GetDataTableLikeSort = New clsDtSupplier
                        adp.Fill(GetDataTableLikeSort)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                tmrTrace.Exception(ex)
                Throw
            Catch ex As Exception
                tmrTrace.Exception(ex)
                ' Failures here also carry the GetDataTable label and keep the original exception
                ' as the inner exception.
                Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class
