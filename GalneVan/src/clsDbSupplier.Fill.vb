Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbSupplier

    ' Select
    ' Fill - Returns the values to populate a DataSet using the default SQL statement
    ' FillSort - Returns the values to populate a DataSet using the default SQL statement ordered by a user-defined <strOrderBy>
    ' Fill - Returns the values to populate a DataSet using user-defined named parameters for SQL equality comparision (where x = y)
    ' FillSort - Returns the values to populate a DataSet using user-defined named parameters for SQL equality comparision (where x = y) ordered by a user-defined <strOrderBy>
    ' FillLike - Returns the values to populate a DataSet using user-defined named parameters, compared with LIKE for string values
    ' FillLikeSort - Returns the values to populate a DataSet using user-defined named parameters, compared with LIKE for string values, ordered by a user-defined <strOrderBy>

    ' FillSort - Returns the values to populate a DataSet using the default SQL statement ordered by a user-defined sort expression.
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

        ' The trace object spans the whole call, so it is disposed whether the query succeeds or
        ' one of the catch blocks below rethrows.
        Using objTrace As TraceObject = New TraceObject()

            Try

                Dim strSelect As String
                ' SupplierOrderBy runs while the string is built, before any connection is opened,
                ' so a rejected sort expression throws without a database round trip. The same
                ' sixteen-column list is repeated in every query in this file, so a column change
                ' has to be made in each one.
                strSelect = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier] ORDER BY " + SupplierOrderBy(strOrderBy)

                ' This overload owns its connection: it is created from g_strConnectionString and
                ' disposed at End Using, even when the fill throws.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)

                    ' SqlDataAdapter.Fill would open and close a closed connection by itself.
                    ' Opening it here makes a connection failure surface before the command is
                    ' built, and the connection stays under this method's control.
                    scConnection.Open()

                    Using cmdSelect As SqlCommand = New SqlCommand(strSelect, scConnection)
                        ' The timeout is in seconds, twice the SqlCommand default of 30. A query
                        ' running longer raises a SqlException, which the general catch below
                        ' wraps.
                        cmdSelect.CommandTimeout = 60

                        ' The adapter fills a table named Supplier and creates it if the DataSet
                        ' has none. Rows are added to an existing table, so repeated calls on the
                        ' same DataSet accumulate rows unless that table has a primary key, in
                        ' which case matching rows are refreshed instead.
                        Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdSelect)

                            ' Fill the based data set.
                            daAdapter.Fill(dsDataSet, "Supplier")

                        End Using
                    End Using

                    ' Only the success path reaches this Close; on an exception, the Dispose at
                    ' End Using closes the connection.
                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                ' ThreadAbortException is caught ahead of the general handler so it is traced and
                ' rethrown unchanged rather than wrapped in an ApplicationException. The runtime
                ' would re-raise it at the end of any catch block anyway.
                objTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                ' Any other failure is wrapped in a new ApplicationException that appends the
                ' inner message and keeps the original as InnerException. This includes SQL errors
                ' and the ApplicationException from SupplierOrderBy. The message text is the same
                ' in every overload here, so the stack trace of the inner exception shows which
                ' one failed.
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Fill - Returns the values to populate a DataSet using user-defined named parameters for SQL equality comparision (where x = y).
    ' Parameter names must start with "@" and match the column names.
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

        ' Same flow as the parameterless Fill, except that the WHERE clause is generated from the
        ' caller's parameters before the connection is opened.
        Using objTrace As TraceObject = New TraceObject()

            Try
                Dim spParam As SqlParameter
                ' Holds one condition per parameter; they are later joined with AND, so each
                ' parameter narrows the result further.
                Dim lstNameEqualsNameParams As List(Of String) = New List(Of String)

                ' SELECT
                Dim strSelect As String
                strSelect = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                ' WHERE
                For Each spParam In aspParams
                    ' The parameter name serves both as the column name and as the placeholder, so
                    ' a name without the leading @ could not produce a working condition. The
                    ' exception is thrown inside the Try, so the caller receives it wrapped by the
                    ' general catch below.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    ' Trim removes @ from both ends, and what remains must be a column of
                    ' Supplier. For example, "@fldSupplierCity" becomes "[fldSupplierCity] =
                    ' @fldSupplierCity". The name is not checked against the select list, so a
                    ' name that is not a column fails only when the server runs the query.
                    lstNameEqualsNameParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)

                Next

                ' A call with no parameters gets an empty ParamArray, so no WHERE is added and
                ' every row is returned. Two parameters, @fldSupplierState and @fldSupplierActive,
                ' give " WHERE [fldSupplierState] = @fldSupplierState AND [fldSupplierActive] =
                ' @fldSupplierActive".
                If lstNameEqualsNameParams.Count > 0 Then
                    strSelect = strSelect & " WHERE " + Join(lstNameEqualsNameParams.ToArray, " AND ")
                End If

                ' SELECT + FROM + WHERE
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using cmdSelect As SqlCommand = New SqlCommand(strSelect, scConnection)
                        cmdSelect.CommandTimeout = 60

                        ' The caller's own SqlParameter objects are added, so their values reach
                        ' the server as typed parameters and never as SQL text. An SqlParameter
                        ' can belong to only one parameter collection, so an instance already
                        ' attached to another command is rejected here.
                        cmdSelect.Parameters.AddRange(aspParams)

                        Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdSelect)

                            ' Fill the DataSet.
                            daAdapter.Fill(dsDataSet, "Supplier")

                        End Using
                    End Using

                    ' Reached only on success; an exception leaves through the Using, whose
                    ' Dispose closes the connection.
                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' Traced and rethrown as is, so callers see the abort itself rather than an
                ' ApplicationException.
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)

            End Try

        End Using

    End Sub

    ' FillSort - Returns the values to populate a DataSet using user-defined named parameters for SQL equality comparision (where x = y) ordered by a user-defined sort expression.
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        ' Combines the parameter filter of Fill with the validated ordering of the parameterless
        ' FillSort; the WHERE clause must be appended before ORDER BY.
        Using objTrace As TraceObject = New TraceObject()

            Try
                Dim spParam As SqlParameter
                Dim lstNameEqualsNameParams As List(Of String) = New List(Of String)

                ' SELECT
                Dim strSelect As String
                strSelect = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                ' WHERE
                For Each spParam In aspParams
                    ' Parameters are checked in argument order, and the first bad name stops the
                    ' loop before any SQL is sent.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    ' Each condition compares a column with a placeholder of the same name. For
                    ' example, "@fldSupplierCode" gives "[fldSupplierCode] = @fldSupplierCode",
                    ' and the value is bound only when the command runs.
                    lstNameEqualsNameParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)

                Next

                ' The WHERE is appended only when conditions exist, and the ORDER BY follows it.
                ' For example, one parameter @fldSupplierState with sort "fldSupplierName DESC"
                ' gives "... FROM [Supplier] WHERE [fldSupplierState] = @fldSupplierState ORDER BY
                ' fldSupplierName DESC".
                If lstNameEqualsNameParams.Count > 0 Then
                    strSelect = strSelect & " WHERE " + Join(lstNameEqualsNameParams.ToArray, " AND ")
                End If

                ' ORDER BY
                strSelect = strSelect & " ORDER BY " + SupplierOrderBy(strOrderBy)

                ' SELECT + FROM + WHERE + ORDER BY
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)

                    ' The sort expression was validated while the string was built, so an invalid
                    ' one never costs a connection.
                    scConnection.Open()

                    Using cmdSelect As SqlCommand = New SqlCommand(strSelect, scConnection)
                        cmdSelect.CommandTimeout = 60

                        ' Parameters are matched to placeholders by name, so the order of the
                        ' caller's arguments has no effect on the query.
                        cmdSelect.Parameters.AddRange(aspParams)

                        Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdSelect)

                            ' Fill the based data set.
                            daAdapter.Fill(dsDataSet, "Supplier")

                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' Kept apart from the general handler so that a thread abort is not disguised as a
                ' data error.
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' A bad parameter name, a rejected sort expression and a server error all arrive
                ' here and leave as one ApplicationException wrapping the original.
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)

            End Try
        End Using
    End Sub

    ' FillLike - Returns the values to populate a DataSet using user-defined named parameters; string values are compared with LIKE, all others with equality.
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

        ' Builds its condition like Fill, except that the operator is chosen per parameter from
        ' the runtime type of the parameter's Value.
        Using objTrace As TraceObject = New TraceObject()

            Try
                Dim spParam As SqlParameter
                Dim lstNameEqualsNameParams As List(Of String) = New List(Of String)

                ' SELECT
                Dim strSelect As String
                strSelect = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                ' WHERE
                For Each spParam In aspParams
                    ' The same leading-@ rule as the equality overloads; it is checked before the
                    ' operator is chosen.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    ' Only a Value that is actually a String gets LIKE, so the caller supplies %
                    ' or _ wildcards for partial matches. For example, a Value of "Mel%" for
                    ' @fldSupplierCity matches cities beginning with "Mel", while a Value without
                    ' wildcards matches only the whole text.
                    If (TypeOf spParam.Value Is String) Then
                        lstNameEqualsNameParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        ' Numbers, dates, Booleans, Nothing and DBNull.Value are not Strings, so
                        ' they fall through to "=". The test reads Value and not SqlDbType, so a
                        ' parameter typed as a string but holding a non-String value also gets
                        ' "=".
                        lstNameEqualsNameParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next

                ' Operators can be mixed. For example, @fldSupplierName = "Ab%" and
                ' @fldSupplierActive = True give " WHERE [fldSupplierName] LIKE @fldSupplierName
                ' AND [fldSupplierActive] = @fldSupplierActive".
                If lstNameEqualsNameParams.Count > 0 Then
                    strSelect = strSelect & " WHERE " + Join(lstNameEqualsNameParams.ToArray, " AND ")
                End If

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    ' SELECT + FROM + WHERE
                    Using cmdSelect As SqlCommand = New SqlCommand(strSelect, scConnection)
                        cmdSelect.CommandTimeout = 60

                        ' The Value that chose the operator is the value sent, so changing a
                        ' parameter's Value type between building and running would not update the
                        ' operator; here the two steps are back to back.
                        cmdSelect.Parameters.AddRange(aspParams)

                        Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdSelect)

                            ' Fill the based data set.
                            daAdapter.Fill(dsDataSet, "Supplier")

                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)

            End Try
        End Using

    End Sub

    ' FillLikeSort - Returns the values to populate a DataSet using user-defined named parameters (LIKE for string values) ordered by a user-defined sort expression.
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        ' The LIKE-or-equality filter of FillLike followed by a validated ORDER BY; the order of
        ' those two appends matters for valid SQL.
        Using objTrace As TraceObject = New TraceObject()

            Try
                Dim spParam As SqlParameter
                Dim lstNameEqualsNameParams As List(Of String) = New List(Of String)

                ' SELECT
                Dim strSelect As String
                strSelect = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                ' WHERE
                For Each spParam In aspParams
                    ' Checked before anything is appended, so a bad name leaves strSelect unused
                    ' and nothing reaches the server.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    ' A String Value selects LIKE. For example, "@fldSupplierEmail" with Value
                    ' "%@%" gives "[fldSupplierEmail] LIKE @fldSupplierEmail".
                    If (TypeOf spParam.Value Is String) Then
                        lstNameEqualsNameParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        ' Any Value that is not a String, including a null Value, is compared with
                        ' "=".
                        lstNameEqualsNameParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next

                If lstNameEqualsNameParams.Count > 0 Then
                    ' When aspParams is empty, the query becomes the full table ordered by
                    ' strOrderBy, the same as the parameterless FillSort.
                    strSelect = strSelect & " WHERE " + Join(lstNameEqualsNameParams.ToArray, " AND ")
                End If

                ' ORDER BY
                strSelect = strSelect & " ORDER BY " + SupplierOrderBy(strOrderBy)

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    ' SELECT + FROM + WHERE + ORDER BY
                    Using cmdSelect As SqlCommand = New SqlCommand(strSelect, scConnection)
                        cmdSelect.CommandTimeout = 60

                        ' The caller's parameter instances join this command's collection, so they
                        ' cannot then be added to a different command.
                        cmdSelect.Parameters.AddRange(aspParams)

                        Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdSelect)

                            ' Fill the based data set.
                            daAdapter.Fill(dsDataSet, "Supplier")

                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Fill - Returns the supplier with the given primary key (fldSupplierCode).
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal strfldSupplierCode As String)

        ' A lookup by supplier code with fixed SQL; no clause is built at run time.
        Using objTrace As TraceObject = New TraceObject()

            Try

                Dim strSelect As String
                ' The WHERE is fixed on fldSupplierCode, so only the value varies between calls.
                strSelect = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier] WHERE [fldSupplierCode] = @fldSupplierCode"

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using cmdSelect As SqlCommand = New SqlCommand(strSelect, scConnection)
                        cmdSelect.CommandTimeout = 60

                        ' AddWithValue infers the SQL type from the String argument, and the code
                        ' is bound as a parameter rather than concatenated. When no supplier has
                        ' this code, the fill adds no rows and does not throw.
                        cmdSelect.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

                        Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdSelect)

                            ' Fill the DataSet.
                            daAdapter.Fill(dsDataSet, "Supplier")

                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                objTrace.Exception(exThreadAbort)
                ' Rethrown unchanged, bypassing the wrapping in the next handler.
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)

            End Try
        End Using
    End Sub

    ' FillSort - Returns the supplier with the given primary key (fldSupplierCode) ordered by a user-defined sort expression.
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal strfldSupplierCode As String)

        ' The key lookup of the previous Fill plus a validated ORDER BY; the sort applies only to
        ' the rows the code matches.
        Using objTrace As TraceObject = New TraceObject()

            Try

                Dim strSelect As String
                ' SupplierOrderBy validates strOrderBy before the connection opens; the code
                ' itself stays a bound parameter.
                strSelect = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier] WHERE [fldSupplierCode] = @fldSupplierCode ORDER BY " + SupplierOrderBy(strOrderBy)

                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using cmdSelect As SqlCommand = New SqlCommand(strSelect, scConnection)
                        cmdSelect.CommandTimeout = 60

                        ' The placeholder name matches the one in strSelect exactly, because
                        ' SqlClient binds parameters by name.
                        cmdSelect.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

                        Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdSelect)

                            ' Fill the DataSet.
                            daAdapter.Fill(dsDataSet, "Supplier")

                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                objTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)

            End Try
        End Using
    End Sub

    ' FillSort - Returns the values to populate a DataSet using the default SQL statement ordered by a user-defined sort expression, on an open connection.
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)

        ' Uses a connection supplied by the caller, so several fills can share one connection
        ' instead of each opening its own.
        Using objTrace As TraceObject = New TraceObject()

            Try

                Dim strSelect As String
                ' The same validated ordering as the first FillSort; only the connection handling
                ' differs.
                strSelect = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier] ORDER BY " + SupplierOrderBy(strOrderBy)

                ' This method neither opens, closes nor disposes scConnection, so the caller keeps
                ' ownership. If the connection is closed, SqlDataAdapter.Fill opens it for the
                ' fill and closes it again; if it is open, it stays open.
                Using cmdSelect As SqlCommand = New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60

                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdSelect)

                        ' Fill the based data set.
                        daAdapter.Fill(dsDataSet, "Supplier")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                objTrace.Exception(exThreadAbort)
                ' The abort passes through unchanged, and the caller's connection is left as it
                ' was.
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                ' The caller's connection is not closed here on failure; the caller disposes it.
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Fill - Returns the values to populate a DataSet using the default SQL statement, on an open connection.
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)

        ' The full-table query of the parameterless Fill, run on the caller's connection with no
        ' filter and no ordering.
        Using objTrace As TraceObject = New TraceObject()

            Try

                Dim strSelect As String
                strSelect = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                ' The command is disposed at End Using, but the connection it used belongs to the
                ' caller and is left as it was.
                Using cmdSelect As SqlCommand = New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60

                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdSelect)

                        ' Fill the based data set.
                        daAdapter.Fill(dsDataSet, "Supplier")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                objTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)

            End Try
        End Using
    End Sub

    ' Fill - Returns the values to populate a DataSet using user-defined named parameters for SQL equality comparision (where x = y), on an open connection.
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' The equality filter of the second Fill, run on the caller's connection without opening
        ' or closing it.
        Using objTrace As TraceObject = New TraceObject()

            Try
                Dim spParam As SqlParameter
                Dim lstNameEqualsNameParams As List(Of String) = New List(Of String)

                ' SELECT
                Dim strSelect As String
                strSelect = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                ' WHERE
                For Each spParam In aspParams
                    ' A name without @ throws here, before the caller's connection is used at all.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    ' With Trim, a name such as "@fldSupplierTerms" yields the column
                    ' "[fldSupplierTerms]", and the placeholder keeps the @.
                    lstNameEqualsNameParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                Next

                If lstNameEqualsNameParams.Count > 0 Then
                    ' The conditions are joined with AND. For example, three parameters give
                    ' "WHERE a = @a AND b = @b AND c = @c" in argument order.
                    strSelect = strSelect & " WHERE " + Join(lstNameEqualsNameParams.ToArray, " AND ")
                End If

                ' SELECT + FROM + WHERE
                Using cmdSelect As SqlCommand = New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' The parameters become part of this command's collection and are sent with
                    ' their own types and values.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdSelect)

                        ' Fill the DataSet.
                        daAdapter.Fill(dsDataSet, "Supplier")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)

            End Try

        End Using

    End Sub

    ' FillSort - Returns the values to populate a DataSet using user-defined named parameters for SQL equality comparision (where x = y) ordered by a user-defined sort expression, on an open connection.
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' The filter and validated ordering of the second FillSort, on the caller's connection.
        Using objTrace As TraceObject = New TraceObject()

            Try
                Dim spParam As SqlParameter
                Dim lstNameEqualsNameParams As List(Of String) = New List(Of String)

                ' SELECT
                Dim strSelect As String
                strSelect = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                ' WHERE
                For Each spParam In aspParams
                    ' This validation and the sort validation both run before the caller's
                    ' connection is touched.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    lstNameEqualsNameParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                Next

                If lstNameEqualsNameParams.Count > 0 Then
                    ' The WHERE is added before the ORDER BY is appended, so the order of the
                    ' clauses is valid SQL.
                    strSelect = strSelect & " WHERE " + Join(lstNameEqualsNameParams.ToArray, " AND ")
                End If

                ' ORDER BY
                strSelect = strSelect & " ORDER BY " + SupplierOrderBy(strOrderBy)

                ' SELECT + FROM + WHERE + ORDER BY
                Using cmdSelect As SqlCommand = New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' AddRange runs after the text is complete; each placeholder in the WHERE has
                    ' a parameter of the same name.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdSelect)

                        ' Fill the based data set.
                        daAdapter.Fill(dsDataSet, "Supplier")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)

            End Try
        End Using
    End Sub

    ' FillLike - Returns the values to populate a DataSet using user-defined named parameters (LIKE for string values), on an open connection.
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' The per-parameter LIKE-or-equality filter of FillLike, run on the caller's connection.
        Using objTrace As TraceObject = New TraceObject()

            Try
                Dim spParam As SqlParameter
                Dim lstNameEqualsNameParams As List(Of String) = New List(Of String)

                ' SELECT
                Dim strSelect As String
                strSelect = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                ' WHERE
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    ' The operator follows the runtime type of Value. For example, "Ab%" gives
                    ' LIKE with a prefix match, and 5 or True gives "=".
                    If (TypeOf spParam.Value Is String) Then
                        lstNameEqualsNameParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        lstNameEqualsNameParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next

                If lstNameEqualsNameParams.Count > 0 Then
                    ' With no parameters, all rows are returned, with no WHERE and no ordering.
                    strSelect = strSelect & " WHERE " + Join(lstNameEqualsNameParams.ToArray, " AND ")
                End If

                ' SELECT + FROM + WHERE
                Using cmdSelect As SqlCommand = New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' The Value that chose LIKE or "=" is the same object sent to the server as
                    ' the parameter value.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdSelect)

                        ' Fill the based data set.
                        daAdapter.Fill(dsDataSet, "Supplier")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)

            End Try

        End Using

    End Sub

    ' FillLikeSort - Returns the values to populate a DataSet using user-defined named parameters (LIKE for string values) ordered by a user-defined sort expression, on an open connection.
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' The LIKE filter plus validated ordering of FillLikeSort, on the caller's connection; it
        ' neither opens nor closes that connection.
        Using objTrace As TraceObject = New TraceObject()

            Try
                Dim spParam As SqlParameter
                Dim lstNameEqualsNameParams As List(Of String) = New List(Of String)

                ' SELECT
                Dim strSelect As String
                strSelect = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"

                ' WHERE
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    ' A String Value gets LIKE; anything else, including a null Value, gets "=".
                    If (TypeOf spParam.Value Is String) Then
                        lstNameEqualsNameParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] LIKE " + spParam.ParameterName)
                    Else
                        lstNameEqualsNameParams.Add("[" + spParam.ParameterName.Trim("@"c) + "] = " + spParam.ParameterName)
                    End If
                Next

                If lstNameEqualsNameParams.Count > 0 Then
                    ' The AND-joined conditions come before the ORDER BY appended next. For
                    ' example, "WHERE [fldSupplierName] LIKE @fldSupplierName ORDER BY
                    ' fldSupplierName".
                    strSelect = strSelect & " WHERE " + Join(lstNameEqualsNameParams.ToArray, " AND ")
                End If

                ' ORDER BY
                strSelect = strSelect & " ORDER BY " + SupplierOrderBy(strOrderBy)

                ' SELECT + FROM + WHERE + ORDER BY
                Using cmdSelect As SqlCommand = New SqlCommand(strSelect, scConnection)
                    cmdSelect.CommandTimeout = 60

                    ' Each instance joins this command's collection, so it must not already belong
                    ' to another command.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using daAdapter As SqlDataAdapter = New SqlDataAdapter(cmdSelect)

                        ' Fill the based data set.
                        daAdapter.Fill(dsDataSet, "Supplier")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' Thread aborts keep their own type, while every other failure is wrapped by the
                ' next handler.
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSupplier.Fill: Error retrieving data from table ""Supplier"": " + ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Each sort term may carry an optional Supplier table qualifier, with or without brackets,
    ''' then an optionally bracketed name of word characters captured in group 1, then an optional
    ''' ASC or DESC. The pattern is anchored at both ends, and IgnoreCase covers the qualifier and
    ''' the direction. For example, "[Supplier].[fldSupplierName] desc" matches with group 1 =
    ''' "fldSupplierName", while a term containing parentheses, quotes or a second statement fails.
    ''' </summary>
    Private Shared ReadOnly s_rxSortTerm As Regex = New Regex("^\s*(?:\[?Supplier\]?\.)?\[?(\w+)\]?(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase)

    ' Returns the sort expression when every comma-separated term names a supplier column, optionally followed by ASC or DESC.
    Private Shared Function SupplierOrderBy(ByVal strOrderBy As String) As String
        ' Each comma-separated term is checked on its own. An empty string or a trailing comma
        ' yields an empty term, which fails \w+ and throws. A Nothing strOrderBy fails in Split;
        ' in both cases the calling method wraps the error.
        For Each strTerm As String In strOrderBy.Split(","c)
            Dim mtTerm As Match = s_rxSortTerm.Match(strTerm)
            ' OrElse reads Groups(1) only after a successful match. The captured name must then
            ' equal an entry of s_astrSortColumns, ignoring case, so "FLDSUPPLIERNAME asc" passes
            ' when fldSupplierName is listed.
            If Not mtTerm.Success OrElse Not Array.Exists(s_astrSortColumns, Function(strColumn) String.Equals(strColumn, mtTerm.Groups(1).Value, StringComparison.OrdinalIgnoreCase)) Then
                Throw New ApplicationException("Invalid sort expression: " + strOrderBy)
            End If
        Next
        ' The input is returned exactly as passed, not rebuilt from the matches. For example, "
        ' fldSupplierName DESC , fldSupplierCode" goes into the SQL with its spaces, and only
        ' after every term has passed.
        Return strOrderBy
    End Function

End Class
