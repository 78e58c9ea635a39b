Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCustomer

#Region " Data Retrieval Functions "

    ''' <summary>
    ''' Executes "SELECT * FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID", returning data in a clsDsCustomer object.
    ''' </summary>
    ''' <param name="lngfldCustomerID">Parameter value to be matched.</param>
    ''' <returns>Resulting clsDsCustomer object containing the retrieved data. If no rows are retrieved, the
    ''' clsDsCustomer.Customer.Rows.Count property will be zero.</returns>
    Friend Shared Function GetRecord(ByVal lngfldCustomerID As Long) As clsDsCustomer

        Using prtTracer As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim dsData As clsDsCustomer

            Try

                ' The columns are listed by name, so columns added to the table later do not
                ' change what Fill receives.
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID"

                ' This overload opens and owns its connection, built from g_strConnectionString.
                ' The overloads that take scConnection use the caller's connection instead.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Sixty seconds is twice the ADO.NET default of 30.
                        scCommand.CommandTimeout = 60

                        ' AddWithValue infers the SQL type from the Long, so the ID is sent as
                        ' bigint.
                        scCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsData = New clsDsCustomer
                            ' Naming the table "Customer" makes Fill load the rows into the data
                            ' set's Customer table. Without a name, Fill targets a table called
                            ' "Table". When nothing matches, the table is left empty instead of
                            ' the method returning Nothing.
                            sdaAdapter.Fill(DirectCast(dsData, DataSet), "Customer")
                        End Using

                    End Using
                    ' Fill leaves an already-open connection open, so it is closed here. If an
                    ' exception skips this line, End Using still closes it.
                    scConnection.Close()
                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException

                prtTracer.Exception(exThreadAbortException)
                ' Throw with no argument keeps the original abort and its stack. The runtime
                ' re-raises a ThreadAbortException at the end of the catch block anyway, so
                ' wrapping it as the catch below does would not stop the abort.
                Throw

            Catch exError As Exception

                prtTracer.Exception(exError)
                ' Every other failure comes out as an ApplicationException prefixed with the
                ' method name, with the original kept as InnerException. This includes the
                ' parameter-name check in the filtering overloads, which throws inside this Try
                ' and so gets wrapped a second time.
                Throw New System.ApplicationException("clsDbCustomer.GetRecord: Error retrieving data from table ""Customer"": " + exError.Message, exError)

            End Try

            ' This line is reached only after Fill has succeeded, because both catch blocks
            ' rethrow. dsData is therefore never returned unassigned.
            Return dsData

        End Using

    End Function

    ''' <summary>
    ''' Executes "SELECT * FROM [Customer]", returning data in a clsDsCustomer object, with optional "WHERE" clause(s).
    ''' </summary>
    ''' <param name="aspParams">Optional parameters to be used as "WHERE" clauses (using only the "=" operator) All parameter names must
    ''' match the corresponding field name with the prepended "@" symbol included. Specifying no parameters will return the entire table.</param>
    ''' <returns>Resulting clsDsCustomer object containing the retrieved data. If no rows are retrieved, the
    ''' clsDsCustomer.Customer.Rows.Count property will be zero.</returns>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsCustomer

        ' This overload matches each supplied parameter by equality against its same-named column,
        ' all joined with AND.
        Using prtTracer As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim prmData As SqlParameter
            Dim lstWHERE As New List(Of String)
            Dim dsData As clsDsCustomer

            Try

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                ' Passing Nothing as the whole array, or as one element of it, fails here with a
                ' NullReferenceException. The catch below reports it as an ApplicationException.
                For Each prmData In aspParams
                    ' The name check runs before any connection is opened, so a malformed name
                    ' costs no database round trip.
                    If Not prmData.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + prmData.ParameterName)
                    ' Trim strips '@' from both ends of the parameter name, and the result becomes
                    ' the bracketed column name. For example, "@fldCustomerCode" gives
                    ' "[fldCustomerCode] = @fldCustomerCode". A name that is not a Customer column
                    ' is therefore rejected by the server when the query runs. A DBNull value
                    ' compared with "=" matches no rows under the default ANSI_NULLS setting.
                    lstWHERE.Add("[" + prmData.ParameterName.Trim(New Char() {Chr(CInt(Asc("@")))}) + "] = " + prmData.ParameterName)
                Next

                ' With no parameters, no WHERE is added and the whole table is returned. With two
                ' parameters the result is, for example, " WHERE [fldCustomerActive] =
                ' @fldCustomerActive AND [fldCustomerCity] = @fldCustomerCity". Conditions follow
                ' argument order, and a row must satisfy all of them.
                If lstWHERE.Count > 0 Then strSQL += " WHERE " + Join(lstWHERE.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The caller's own parameter objects are attached, so the placeholder
                        ' names written into the SQL are exactly the names in the collection. An
                        ' empty array adds nothing.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsData = New clsDsCustomer
                            sdaAdapter.Fill(DirectCast(dsData, DataSet), "Customer")
                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException

                prtTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception

                prtTracer.Exception(exError)
                Throw New System.ApplicationException("clsDbCustomer.GetRecord: Error retrieving data from table ""Customer"": " + exError.Message, exError)

            End Try

            Return dsData

        End Using

    End Function

    ''' <summary>
    ''' Executes "SELECT * FROM [Customer]", returning data in a clsDsCustomer object, with "WHERE" clause(s) constructed from the aspParams parameter.
    ''' </summary>
    ''' <param name="aspParams">Optional comparison values to be used as "WHERE" clauses using the "LIKE" operator for string parameters and "="
    ''' for any other type. All parameter names must match the corresponding field name with the prepended "@" symbol included. Specifying no parameters
    ''' will return the entire table.</param>
    ''' <returns>Resulting clsDsCustomer object containing the retrieved data. If no rows are retrieved, the
    ''' clsDsCustomer.Customer.Rows.Count property will be zero.</returns>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsCustomer

        ' This overload works like the equality version, except that string values are compared
        ' with LIKE.
        Using prtTracer As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim prmData As SqlParameter
            Dim lstWHERE As New List(Of String)
            Dim dsData As clsDsCustomer

            Try

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                For Each prmData In aspParams
                    If Not prmData.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + prmData.ParameterName)
                    ' The operator is picked from the runtime type of Value, not from the
                    ' parameter's SqlDbType. A String value gets LIKE, so any % or _ in it acts as
                    ' a wildcard and the caller supplies them. Nothing, DBNull and every
                    ' non-string value fall through to "=".
                    If TypeOf prmData.Value Is String Then
                        ' For example, "@fldCustomerName" with the value "Ab%" gives
                        ' "[fldCustomerName] LIKE @fldCustomerName" and matches names starting
                        ' with "Ab". A string with no wildcards behaves like an equality test.
                        lstWHERE.Add("[" + prmData.ParameterName.Trim(New Char() {Chr(CInt(Asc("@")))}) + "] LIKE " + prmData.ParameterName)
                    Else
                        ' Non-string values, such as a Boolean for fldCustomerActive, are compared
                        ' exactly.
                        lstWHERE.Add("[" + prmData.ParameterName.Trim(New Char() {Chr(CInt(Asc("@")))}) + "] = " + prmData.ParameterName)
                    End If
                Next

                If lstWHERE.Count > 0 Then strSQL += " WHERE " + Join(lstWHERE.ToArray, " AND ")

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            dsData = New clsDsCustomer
                            sdaAdapter.Fill(DirectCast(dsData, DataSet), "Customer")
                        End Using

                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException

                prtTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception

                prtTracer.Exception(exError)
                Throw New System.ApplicationException("clsDbCustomer.GetRecord: Error retrieving data from table ""Customer"": " + exError.Message, exError)

            End Try

            Return dsData

        End Using

    End Function

    ''' <summary>
    ''' Executes "SELECT * FROM [Customer]", and returns a clsDrCustomer object containing the data from the first row of the result set.
    ''' </summary>
    ''' <param name="scConnection">Connection to use in the query.</param>
    ''' <returns>Resulting clsDrCustomer object containing the retrieved data. If no rows are retrieved, this object will be Nothing.</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrCustomer

        ' The connection belongs to the caller and is neither opened nor closed here. Fill opens a
        ' closed connection and closes it again afterwards, and it leaves an open one open. Either
        ' state works, and the connection's state is left as it was found.
        Using prtTracer As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim drData As clsDrCustomer = Nothing

            Try

                ' There is no WHERE and no ORDER BY, so which row comes back first is decided by
                ' the server.
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtData As New clsDtCustomer
                            ' Fill loads the result into the typed table by column name.
                            sdaAdapter.Fill(dtData)
                            ' Only the first row is kept. Nothing is returned when no row was
                            ' read.
                            If dtData.Rows.Count > 0 Then drData = DirectCast(dtData.Rows(0), clsDrCustomer)
                        End Using
                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException

                prtTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception

                prtTracer.Exception(exError)
                Throw New System.ApplicationException("clsDbCustomer.GetDataRow: Error retrieving data from table ""Customer"": " + exError.Message, exError)

            End Try

            Return drData

        End Using

    End Function

    ''' <summary>
    ''' Executes "SELECT * FROM [Customer]", with optional "WHERE" clause(s), and returns a clsDrCustomer object
    ''' containing the data from the first row of the result set.
    ''' </summary>
    ''' <param name="aspParams">Optional comparison values to be used as "WHERE" clauses. These comparisons are performed using the "=" operator for all
    ''' data types. All parameter names must match the corresponding field name with the prepended "@" symbol included. Specifying no parameters will return
    '''  all rows in the table.</param>
    ''' <returns>Resulting clsDrCustomer object containing the retrieved data. If no rows are retrieved, this object will be Nothing.</returns>
    ''' <remarks>If more than one row is returned by the query, only the first row is stored in the
    ''' clsDrCustomer object returned.</remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrCustomer

        ' The filter is built as in GetRecord, but the query runs on the caller's connection, and
        ' only the first matching row is returned.
        Using prtTracer As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim prmData As SqlParameter
            Dim lstWHERE As New List(Of String)
            Dim drData As clsDrCustomer = Nothing

            Try

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                For Each prmData In aspParams
                    If Not prmData.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + prmData.ParameterName)
                    lstWHERE.Add("[" + prmData.ParameterName.Trim(New Char() {Chr(CInt(Asc("@")))}) + "] = " + prmData.ParameterName)
                Next

                If lstWHERE.Count > 0 Then strSQL += " WHERE " + Join(lstWHERE.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtData As New clsDtCustomer
                            sdaAdapter.Fill(dtData)
                            ' When the filters match several rows, which one is first is up to the
                            ' server, since there is no ORDER BY.
                            If dtData.Rows.Count > 0 Then drData = DirectCast(dtData.Rows(0), clsDrCustomer)
                        End Using
                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException

                prtTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception

                prtTracer.Exception(exError)
                Throw New System.ApplicationException("clsDbCustomer.GetDataRow: Error retrieving data from table ""Customer"": " + exError.Message, exError)

            End Try

            Return drData

        End Using

    End Function

    ''' <summary>
    ''' Executes "SELECT * FROM [Customer]", with "WHERE" clause(s) constructed from the aspParams parameter, and
    ''' returns a clsDrCustomer object containing the data from the first row of the result set.
    ''' </summary>
    ''' <param name="aspParams">Optional comparison values to be used as "WHERE" clauses. These comparisons are performed using the
    ''' "LIKE" operator for string types and the "=" operator for any other type. All parameter names must match the corresponding
    ''' field name with the prepended "@" symbol included. Specifying no parameters will return  all rows in the table.</param>
    ''' <returns>Resulting clsDrCustomer object containing the retrieved data. If no rows are retrieved, this object will be Nothing.</returns>
    ''' <remarks>If more than one row is returned by the query, only the first row is stored in the
    ''' clsDrCustomer object returned.</remarks>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrCustomer

        ' This overload applies LIKE to string values and "=" to all others, then keeps only the
        ' first row.
        Using prtTracer As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim prmData As SqlParameter
            Dim lstWHERE As New List(Of String)
            Dim drData As clsDrCustomer = Nothing

            Try

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                For Each prmData In aspParams
                    If Not prmData.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + prmData.ParameterName)
                    If TypeOf prmData.Value Is String Then
                        lstWHERE.Add("[" + prmData.ParameterName.Trim(New Char() {Chr(CInt(Asc("@")))}) + "] LIKE " + prmData.ParameterName)
                    Else
                        lstWHERE.Add("[" + prmData.ParameterName.Trim(New Char() {Chr(CInt(Asc("@")))}) + "] = " + prmData.ParameterName)
                    End If
                Next

                If lstWHERE.Count > 0 Then strSQL += " WHERE " + Join(lstWHERE.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtData As New clsDtCustomer
                            sdaAdapter.Fill(dtData)
                            If dtData.Rows.Count > 0 Then drData = DirectCast(dtData.Rows(0), clsDrCustomer)
                        End Using
                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException

                prtTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception

                prtTracer.Exception(exError)
                Throw New System.ApplicationException("clsDbCustomer.GetDataRow: Error retrieving data from table ""Customer"": " + exError.Message, exError)

            End Try

            Return drData

        End Using

    End Function

    ''' <summary>
    ''' Executes "SELECT * FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID", and returns a clsDrCustomer
    ''' object containing the data from the first row of the result set.
    ''' </summary>
    ''' <param name="lngfldCustomerID">Parameter value to be matched.</param>
    ''' <returns>Resulting clsDrCustomer object containing the retrieved data. If no rows are retrieved, this object will be Nothing.</returns>
    ''' <remarks>If more than one row is returned by the query, only the first row is stored in the
    ''' clsDrCustomer object returned.</remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal lngfldCustomerID As Long) As clsDrCustomer

        ' The ID lookup runs on the caller's connection, which may be open or closed, as with the
        ' other connection-taking overloads.
        Using prtTracer As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim drData As clsDrCustomer = Nothing

            Try

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] WHERE [fldCustomerID] = @fldCustomerID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' As in GetRecord, the Long is sent as bigint.
                    scCommand.Parameters.AddWithValue("@fldCustomerID", lngfldCustomerID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtData As New clsDtCustomer
                            sdaAdapter.Fill(dtData)
                            If dtData.Rows.Count > 0 Then drData = DirectCast(dtData.Rows(0), clsDrCustomer)
                        End Using
                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException

                prtTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception

                prtTracer.Exception(exError)
                Throw New System.ApplicationException("clsDbCustomer.GetDataRow: Error retrieving data from table ""Customer"": " + exError.Message, exError)

            End Try

            Return drData

        End Using

    End Function

    ''' <summary>
    ''' Executes "SELECT * FROM [Customer]", returning data in a clsDtCustomer object.
    ''' </summary>
    ''' <param name="scConnection">Connection to use in the query.</param>
    ''' <returns>Resulting clsDtCustomer object containing the retrieved data. If no rows are retrieved, the
    ''' clsDtCustomer.Rows.Count property will be zero.</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtCustomer

        ' This returns every Customer row, unfiltered and unordered.
        Using prtTracer As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim dtData As clsDtCustomer

            Try

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' A new table is created on each call, so a successful return is never
                        ' Nothing, only empty when there are no rows.
                        dtData = New clsDtCustomer
                        sdaAdapter.Fill(dtData)
                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException

                prtTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception

                prtTracer.Exception(exError)
                Throw New System.ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " + exError.Message, exError)

            End Try

            Return dtData

        End Using

    End Function

    ''' <summary>
    ''' Executes "SELECT * FROM [Customer] ORDER BY <i>strOrderBy</i>", returning data in a clsDtCustomer object.
    ''' </summary>
    ''' <param name="scConnection">Connection to use in the query.</param>
    ''' <param name="strOrderBy">Comma-delimited list of fields to use in the ORDER BY clause. Do not include the words ORDER BY.</param>
    ''' <returns>Resulting clsDtCustomer object containing the retrieved data. If no rows are retrieved, the
    ''' clsDtCustomer.Rows.Count property will be zero.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtCustomer

        ' This overload returns the whole table, sorted by the caller-supplied text.
        Using prtTracer As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim dtData As clsDtCustomer

            Try

                ' strOrderBy is appended as SQL text rather than sent as a parameter, because
                ' ORDER BY column names cannot be parameterised. It must be a valid list such as
                ' "[fldCustomerName], [fldCustomerCode] DESC".
                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer] ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtData = New clsDtCustomer
                        sdaAdapter.Fill(dtData)
                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException

                prtTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception

                prtTracer.Exception(exError)
                Throw New System.ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " + exError.Message, exError)

            End Try

            Return dtData

        End Using

    End Function

    ''' <summary>
    ''' Executes "SELECT * FROM [Customer]", with optional "WHERE" clause(s), returning data in a clsDtCustomer object.
    ''' </summary>
    ''' <param name="scConnection">Connection to use in the query.</param>
    ''' <param name="aspParams">Optional comparison values to be used as "WHERE" clauses. These comparisons are performed using the "=" operator for all
    ''' data types. All parameter names must match the corresponding field name with the prepended "@" symbol included. Specifying no parameters
    ''' will return all rows in the table.</param>
    ''' <returns>Resulting clsDtCustomer object containing the retrieved data. If no rows are retrieved, the
    ''' clsDtCustomer.Rows.Count property will be zero.</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtCustomer

        ' This overload uses the equality filter with the caller's connection and returns the
        ' whole result table.
        Using prtTracer As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim prmData As SqlParameter
            Dim lstWHERE As New List(Of String)
            Dim dtData As clsDtCustomer

            Try

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                For Each prmData In aspParams
                    If Not prmData.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + prmData.ParameterName)
                    lstWHERE.Add("[" + prmData.ParameterName.Trim(New Char() {Chr(CInt(Asc("@")))}) + "] = " + prmData.ParameterName)
                Next

                If lstWHERE.Count > 0 Then strSQL += " WHERE " + Join(lstWHERE.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtData = New clsDtCustomer
                        sdaAdapter.Fill(dtData)
                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException

                prtTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception

                prtTracer.Exception(exError)
                Throw New System.ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " + exError.Message, exError)

            End Try

            Return dtData

        End Using

    End Function

    ''' <summary>
    ''' Executes "SELECT * FROM [Customer] ORDER BY <i>strOrderBy</i>", with optional "WHERE" clause(s), returning data in a clsDtCustomer object.
    ''' </summary>
    ''' <param name="scConnection">Connection to use in the query.</param>
    ''' <param name="strOrderBy">Comma-delimited list of fields to use in the ORDER BY clause. Do not include the words ORDER BY.</param>
    ''' <param name="aspParams">Optional comparison values to be used as "WHERE" clauses. These comparisons are performed using the "=" operator for all
    ''' data types. All parameter names must match the corresponding field name with the prepended "@" symbol included. Specifying no parameters
    ''' will return all rows in the table.</param>
    ''' <returns>Resulting clsDtCustomer object containing the retrieved data. If no rows are retrieved, the
    ''' clsDtCustomer.Rows.Count property will be zero.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtCustomer

        ' This overload uses the equality filter plus caller-supplied ordering.
        Using prtTracer As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim prmData As SqlParameter
            Dim lstWHERE As New List(Of String)
            Dim dtData As clsDtCustomer

            Try

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                For Each prmData In aspParams
                    If Not prmData.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + prmData.ParameterName)
                    lstWHERE.Add("[" + prmData.ParameterName.Trim(New Char() {Chr(CInt(Asc("@")))}) + "] = " + prmData.ParameterName)
                Next

                If lstWHERE.Count > 0 Then strSQL += " WHERE " + Join(lstWHERE.ToArray, " AND ")

                ' ORDER BY must come after WHERE in the SQL grammar, so it is appended only once
                ' the filter is in place.
                strSQL += " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' The parameters are added after the SQL text is complete. Their names must
                    ' match the placeholders built in the loop above.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtData = New clsDtCustomer
                        sdaAdapter.Fill(dtData)
                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException

                prtTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception

                prtTracer.Exception(exError)
                Throw New System.ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " + exError.Message, exError)

            End Try

            Return dtData

        End Using

    End Function

    ''' <summary>
    ''' Executes "SELECT * FROM [Customer]", with "WHERE" clause(s) constructed from the aspParams parameter, returning data in a clsDtCustomer object.
    ''' </summary>
    ''' <param name="scConnection">Connection to use in the query.</param>
    ''' <param name="aspParams">Optional comparison values to be used as "WHERE" clauses. These comparisons are performed using the "LIKE" operator
    ''' for string types and the "=" operator for any other type. All parameter names must match the corresponding field name with the prepended
    ''' "@" symbol included. Specifying no parameters will return all rows in the table.</param>
    ''' <returns>Resulting clsDtCustomer object containing the retrieved data. If no rows are retrieved, the
    ''' clsDtCustomer.Rows.Count property will be zero.</returns>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtCustomer

        ' This overload applies LIKE to string values and "=" to all others, and returns every
        ' matching row.
        Using prtTracer As New modPerformance.TraceObject()
            Dim strSQL As String
            Dim prmData As SqlParameter
            Dim lstWHERE As New List(Of String)
            Dim dtData As clsDtCustomer

            Try

                strSQL = "SELECT [fldCustomerID], [fldCustomerCode], [fldCustomerName], [fldCustomerAddress], [fldCustomerCity], [fldCustomerState], [fldCustomerPostcode], [fldCustomerTel], [fldCustomerFax], [fldCustomerEmail], [fldCustomerWeb], [fldCustomerABN], [fldCustomerContact1], [fldCustomerContact2], [fldCustomerActive], [fldCustomerPoints], [IsPosCustomer], [PosDiscountTypeID], [PosDiscountReasonID] FROM [Customer]"

                For Each prmData In aspParams
                    If Not prmData.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " + prmData.ParameterName)
                    ' As in GetRecordLike, the runtime type of Value decides the operator, and the
                    ' caller supplies any wildcards.
                    If TypeOf prmData.Value Is String Then
                        lstWHERE.Add("[" + prmData.ParameterName.Trim(New Char() {Chr(CInt(Asc("@")))}) + "] LIKE " + prmData.ParameterName)
                    Else
                        lstWHERE.Add("[" + prmData.ParameterName.Trim(New Char() {Chr(CInt(Asc("@")))}) + "] = " + prmData.ParameterName)
                    End If
                Next

                If lstWHERE.Count > 0 Then strSQL += " WHERE " + Join(lstWHERE.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtData = New clsDtCustomer
                        sdaAdapter.Fill(dtData)
                    End Using

                End Using

            Catch exThreadAbortException As System.Threading.ThreadAbortException

                prtTracer.Exception(exThreadAbortException)
                Throw

            Catch exError As Exception

                prtTracer.Exception(exError)
                Throw New System.ApplicationException("clsDbCustomer.GetDataTable: Error retrieving data from table ""Customer"": " + exError.Message, exError)

            End Try

            Return dtData

        End Using

    End Function

#End Region

End Class
