Partial Public NotInheritable Class clsDbPAYMENTS

#Region "Public Methods & Functions"

    ''' <summary>
    ''' Fill DataSet and order the rows by the given sort order
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="strOrderBy">Sort order. This forms the ORDER BY in the SQL</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldPaymentID As Long)

        ' Opens and disposes its own connection from g_strConnectionString, so it cannot join a
        ' caller's transaction. The overloads below take the connection from the caller instead.
        ' Because fldPaymentID is matched exactly, the ORDER BY here only matters if several rows
        ' share the same ID.
        Using objTimer As New TraceObject
            Try
                Dim strSelect As String
                ' strOrderBy is added to the SQL text as it is, not as a parameter, so it must be
                ' a complete sort list such as "[fldPaymentDescription] DESC". An empty string
                ' leaves "ORDER BY" with nothing after it. The query then fails and the caller
                ' gets the wrapped ApplicationException below.
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID ORDER BY " & strOrderBy
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection)
                        ' Five seconds is well under the ADO.NET default of 30. A slow server
                        ' raises a timeout SqlException, which is wrapped below like any other
                        ' failure.
                        scSelect.CommandTimeout = 5
                        ' AddWithValue infers the SQL type from the Long, so the ID is sent as
                        ' bigint.
                        scSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                            ' Rows go into a DataTable named "PAYMENTS", which is created if it is
                            ' missing. If the table already exists, rows are appended to it, or
                            ' merged by primary key when one is defined. Callers that want only
                            ' fresh rows must clear it first. No match adds zero rows and does not
                            ' raise an error.
                            sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' This catch must stay before the general one, otherwise a thread abort would be
                ' wrapped and reported as a data error. The abort is logged and rethrown
                ' unchanged.
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                ' Every other failure is logged and wrapped, and the original exception is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' FillSort

    ''' <summary>
    ''' Fill DataSet with all rows
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection)

        ' The adapter opens scConnection if it is closed and closes it again afterwards. A
        ' connection that is already open is left open. If the connection has a pending
        ' transaction, SqlCommand refuses to run without it, so use the overload that takes
        ' stTransaction.
        Using objTimer As New TraceObject
            Try
                Dim strSelect As String
                ' There is no WHERE clause, so this returns every payment method, active or not.
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection)
                    scSelect.CommandTimeout = 5
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' Fill

    ''' <summary>
    ''' Fill DataSet and order the rows by the given sort order
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="strOrderBy">Sort order. This forms the ORDER BY in the SQL</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection)

        Using objTimer As New TraceObject
            Try
                Dim strSelect As String
                ' strOrderBy is added unparameterised and must be a complete, valid sort list. An
                ' empty value makes the statement invalid.
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] ORDER BY " & strOrderBy
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection)
                    scSelect.CommandTimeout = 5
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' FillSort

    ''' <summary>
    ''' Fill DataSet and match columns against a value
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Each parameter becomes one equality test on the column with the same name, and the tests
        ' are joined with AND. For example, @fldPaymentActive and @fldPaymentProcess give "...
        ' FROM [PAYMENTS] WHERE [fldPaymentActive] = @fldPaymentActive AND [fldPaymentProcess] =
        ' @fldPaymentProcess". With no parameters the WHERE is left out and all rows are returned.
        Using objTimer As New TraceObject
            Try
                ' build the SQL SELECT statement
                Dim alWhereStrings As New List(Of String)
                Dim strSelect As String
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spCurrent As SqlClient.SqlParameter In aspParams
                    ' The parameter name supplies both the column and the placeholder, so it must
                    ' start with "@" and otherwise match a PAYMENTS column exactly. This throw is
                    ' inside the Try, so the caller receives it wrapped in a second
                    ' ApplicationException.
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' Trim removes "@" from both ends of the name, so "@fldPaymentID" becomes
                    ' "[fldPaymentID]".
                    alWhereStrings.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                Next
                ' WHERE is added only when at least one condition exists, because "WHERE" with
                ' nothing after it would be invalid.
                If alWhereStrings.Count > 0 Then strSelect &= " WHERE " & Join(alWhereStrings.ToArray, " AND ")
                ' Execute sql
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection)
                    scSelect.CommandTimeout = 5
                    ' A SqlParameter can belong to only one command's collection. Passing
                    ' parameters that are still attached to another command makes AddRange throw.
                    scSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' Fill

    ''' <summary>
    ''' Fill DataSet and order the rows by the given sort order
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="strOrderBy">Sort order. This forms the ORDER BY in the SQL</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' This builds the same AND-joined equality tests as Fill with parameters, then appends the
        ' sort. With no parameters it returns all rows, sorted.
        Using objTimer As New TraceObject
            Try
                ' build the SQL SELECT statement
                Dim alWhereStrings As New List(Of String)
                Dim strSelect As String
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spCurrent As SqlClient.SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    alWhereStrings.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                Next
                If alWhereStrings.Count > 0 Then strSelect &= " WHERE " & Join(alWhereStrings.ToArray, " AND ")
                ' ORDER BY must follow the WHERE clause, so it is added only after all the
                ' conditions are built.
                strSelect &= " ORDER BY " & strOrderBy
                ' Execute sql
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection)
                    scSelect.CommandTimeout = 5
                    ' The parameters must not still belong to another command, or AddRange throws.
                    scSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' FillSort

    ''' <summary>
    ''' Fill DataSet and match string(s) like value(s)
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Builds the same AND-joined conditions as Fill, but string values are matched with LIKE
        ' instead of "=".
        Using objTimer As New TraceObject
            Try
                ' build the SQL SELECT statement
                Dim alWhereStrings As New List(Of String)
                Dim strSelect As String
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spCurrent As SqlClient.SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' Only String values get LIKE, so the caller supplies the wildcards, for
                    ' example "Card%" for descriptions that start with "Card". A string without %
                    ' or _ matches much like an equality test. Numbers, booleans and DBNull fall
                    ' through to "=". A DBNull compared with "=" matches no rows under SQL
                    ' Server's default ANSI_NULLS setting.
                    If TypeOf (spCurrent.Value) Is String Then
                        alWhereStrings.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        alWhereStrings.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                ' With no parameters there is no WHERE, and every row is returned.
                If alWhereStrings.Count > 0 Then strSelect &= " WHERE " & Join(alWhereStrings.ToArray, " AND ")
                ' Execute sql
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection)
                    scSelect.CommandTimeout = 5
                    scSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' FillLike

    ''' <summary>
    ''' Fill DataSet and match string(s) like value(s) and order by sort order specified
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="strOrderBy">Sort order. This forms the ORDER BY in the SQL</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' This is FillLike with a sort added. String values use LIKE and all other values use "=".
        Using objTimer As New TraceObject
            Try
                ' build the SQL SELECT statement
                Dim alWhereStrings As New List(Of String)
                Dim strSelect As String
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spCurrent As SqlClient.SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' The check is on the runtime type of Value, so a numeric value passed as
                    ' text, such as "1", is matched with LIKE rather than "=".
                    If TypeOf (spCurrent.Value) Is String Then
                        alWhereStrings.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        alWhereStrings.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                If alWhereStrings.Count > 0 Then strSelect &= " WHERE " & Join(alWhereStrings.ToArray, " AND ")
                ' strOrderBy is appended after the conditions, unparameterised, and must not be
                ' empty.
                strSelect &= " ORDER BY " & strOrderBy
                ' Execute sql
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection)
                    scSelect.CommandTimeout = 5
                    scSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' FillLikeSort

    ''' <summary>
    ''' Fill DataSet with the row matching the primary key
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldPaymentID As Long)

        ' With an exact match on fldPaymentID this adds at most one row when the ID is unique, and
        ' none when it is not found.
        Using objTimer As New TraceObject
            Try
                Dim strSelect As String
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection)
                    scSelect.CommandTimeout = 5
                    ' The ID is sent as a bigint parameter, so no value formatting reaches the SQL
                    ' text.
                    scSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' Fill

    ''' <summary>
    ''' Fill DataSet and order the rows by the given sort order
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="strOrderBy">Sort order. This forms the ORDER BY in the SQL</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldPaymentID As Long)

        ' This is the same single-ID query as Fill, but on the caller's connection and with
        ' strOrderBy appended.
        Using objTimer As New TraceObject
            Try
                Dim strSelect As String
                ' strOrderBy goes into the SQL text as it is and must be a valid, non-empty sort
                ' list.
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID ORDER BY " & strOrderBy
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection)
                    scSelect.CommandTimeout = 5
                    scSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' FillSort

    ''' <summary>
    ''' Fill DataSet with all rows
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    ''' <param name="stTransaction">The SqlTransaction object to use for database connection. If this is Nothing, the database access is outside a transaction.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)

        ' stTransaction may be Nothing, and the command then runs outside a transaction. When
        ' stTransaction is supplied it must belong to scConnection, or SqlCommand throws
        ' InvalidOperationException when the query runs. If the connection has a transaction open,
        ' it must be passed here so the read can run on that connection.
        Using objTimer As New TraceObject
            Try
                Dim strSelect As String
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                ' Passing the transaction lets this read see rows that the same transaction has
                ' changed but not yet committed.
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scSelect.CommandTimeout = 5
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' Fill

    ''' <summary>
    ''' Fill DataSet and order the rows by the given sort order
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="strOrderBy">Sort order. This forms the ORDER BY in the SQL</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    ''' <param name="stTransaction">The SqlTransaction object to use for database connection. If this is Nothing, the database access is outside a transaction.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)

        Using objTimer As New TraceObject
            Try
                Dim strSelect As String
                ' strOrderBy is unparameterised and must be a valid, non-empty sort list.
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] ORDER BY " & strOrderBy
                ' The command is enlisted in stTransaction, which may be Nothing.
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scSelect.CommandTimeout = 5
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' FillSort

    ''' <summary>
    ''' Fill DataSet and match columns against a value
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    ''' <param name="stTransaction">The SqlTransaction object to use for database connection. If this is Nothing, the database access is outside a transaction.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Builds the same AND-joined equality tests as the non-transactional Fill, but runs inside
        ' stTransaction. Parameter names must be "@" plus an exact column name.
        Using objTimer As New TraceObject
            Try
                ' build the SQL SELECT statement
                Dim alWhereStrings As New List(Of String)
                Dim strSelect As String
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spCurrent As SqlClient.SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        ' This throw is inside the Try, so it reaches the caller wrapped in a
                        ' second ApplicationException.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    alWhereStrings.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                Next
                If alWhereStrings.Count > 0 Then strSelect &= " WHERE " & Join(alWhereStrings.ToArray, " AND ")
                ' Execute sql
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scSelect.CommandTimeout = 5
                    scSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' Fill

    ''' <summary>
    ''' Fill DataSet and order the rows by the given sort order
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="strOrderBy">Sort order. This forms the ORDER BY in the SQL</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    ''' <param name="stTransaction">The SqlTransaction object to use for database connection. If this is Nothing, the database access is outside a transaction.</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Builds AND-joined equality tests inside stTransaction and then sorts the result. With no
        ' parameters it returns all rows, sorted.
        Using objTimer As New TraceObject
            Try
                ' build the SQL SELECT statement
                Dim alWhereStrings As New List(Of String)
                Dim strSelect As String
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spCurrent As SqlClient.SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    alWhereStrings.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                Next
                If alWhereStrings.Count > 0 Then strSelect &= " WHERE " & Join(alWhereStrings.ToArray, " AND ")
                ' ORDER BY must follow the conditions, and strOrderBy must be a valid, non-empty
                ' sort list.
                strSelect &= " ORDER BY " & strOrderBy
                ' Execute sql
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scSelect.CommandTimeout = 5
                    scSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' FillSort

    ''' <summary>
    ''' Fill DataSet and match string(s) like value(s)
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    ''' <param name="stTransaction">The SqlTransaction object to use for database connection. If this is Nothing, the database access is outside a transaction.</param>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' String values use LIKE and need caller-supplied wildcards. Other values use "=". The
        ' query runs inside stTransaction when one is given.
        Using objTimer As New TraceObject
            Try
                ' build the SQL SELECT statement
                Dim alWhereStrings As New List(Of String)
                Dim strSelect As String
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spCurrent As SqlClient.SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' A DBNull or Nothing value is not a String, so it gets "=" and matches no
                    ' rows under default ANSI_NULLS.
                    If TypeOf (spCurrent.Value) Is String Then
                        alWhereStrings.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        alWhereStrings.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                If alWhereStrings.Count > 0 Then strSelect &= " WHERE " & Join(alWhereStrings.ToArray, " AND ")
                ' Execute sql
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scSelect.CommandTimeout = 5
                    scSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' FillLike

    ''' <summary>
    ''' Fill DataSet and match string(s) like value(s)
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="strOrderBy">Sort order. This forms the ORDER BY in the SQL</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    ''' <param name="stTransaction">The SqlTransaction object to use for database connection. If this is Nothing, the database access is outside a transaction.</param>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' The transactional version of FillLike with a sort appended. String values use LIKE,
        ' other values use "=", and the conditions are joined with AND.
        Using objTimer As New TraceObject
            Try
                ' build the SQL SELECT statement
                Dim alWhereStrings As New List(Of String)
                Dim strSelect As String
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS]"
                For Each spCurrent As SqlClient.SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    If TypeOf (spCurrent.Value) Is String Then
                        alWhereStrings.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        alWhereStrings.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                If alWhereStrings.Count > 0 Then strSelect &= " WHERE " & Join(alWhereStrings.ToArray, " AND ")
                ' This comes after the WHERE clause. strOrderBy is inserted into the SQL as it is.
                strSelect &= " ORDER BY " & strOrderBy
                ' Execute sql
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scSelect.CommandTimeout = 5
                    scSelect.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' FillLikeSort

    ''' <summary>
    ''' Fill DataSet with the row matching the primary key
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill. Must not be Nothing.</param>
    ''' <param name="scConnection">The SqlConnection object to use for database connection.</param>
    ''' <param name="stTransaction">The SqlTransaction object to use for database connection. If this is Nothing, the database access is outside a transaction.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldPaymentID As Long)

        ' Single-ID lookup inside stTransaction. It adds no row when the ID is not found, and the
        ' caller must check the row count.
        Using objTimer As New TraceObject
            Try
                Dim strSelect As String
                strSelect = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess] FROM [PAYMENTS] WHERE [fldPaymentID] = @fldPaymentID"
                Using scSelect As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
                    scSelect.CommandTimeout = 5
                    ' The ID is sent as a bigint parameter, inferred from the Long.
                    scSelect.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scSelect)
                        sdaAdapter.Fill(dsDataSet, "PAYMENTS")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTimer.Exception(ex)
                Throw
            Catch ex As Exception
                ' Something went wrong. Log and throw more appropriate error
                objTimer.Exception(ex)
                Throw New ApplicationException("clsDbPAYMENTS.Fill: Error retrieving data from table ""PAYMENTS"": " & ex.Message, ex)
            End Try
        End Using

    End Sub   ' Fill

#End Region


End Class
