Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosMarkdownBarcodes

#Region "SELECT"

    ''' <summary>
    ''' Returns a matching record from the table PosMarkdownBarcodes based on the specified ID value.
    ''' </summary>
    ''' <param name="strOrderBy">A String containing a comma-separated requests list of database field names to sort by.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="intID">The value to search for in the ID column.</param>
    ''' <returns>A clsDtPosMarkdownBarcodes object with the requested data if a match is found.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, intID As Integer) As clsDtPosMarkdownBarcodes
        ' The Using block disposes the trace object on every exit path, including the
        ' rethrows.
        Using atoApp As New TraceObject
            Dim dtGetDataTable As clsDtPosMarkdownBarcodes
            Try
                '=====================================================
                'Construct query
                '=====================================================
                Dim strSelect As String
                ' Only word characters, square brackets, whitespace, commas and dots may
                ' appear. A list like "[Barcode] DESC, ID" passes, while anything holding a
                ' quote, semicolon, parenthesis or hyphen is refused. The text is still
                ' spliced into the SQL verbatim, so every name in it must be a real column of
                ' this table or the server rejects the query.
                ' Nothing
                ' makes Regex.IsMatch throw. In each case the caller gets the
                ' ApplicationException built by the general catch below.
                If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' This is thrown inside the Try, so the general catch wraps it again.
                    ' Callers see "Error retrieving data..." followed by this message, with
                    ' this exception as InnerException.
                    Throw New System.ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes] " _
                    & "WHERE [ID] = @ID " _
                    & "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '=====================================================
                'Run query
                '=====================================================
                Using SqlCmd As New SqlCommand(strSelect, scConnection)
                    ' Sixty seconds, twice SqlCommand's 30-second default; a slower query
                    ' fails and is wrapped below.
                    SqlCmd.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.Int from the Integer argument.
                    SqlCmd.Parameters.AddWithValue("@ID", intID)
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        dtGetDataTable = New clsDtPosMarkdownBarcodes
                        ' Fill opens scConnection if it is closed and closes it again
                        ' afterwards; an already open connection is left open. This command
                        ' carries no transaction, so SqlClient throws if scConnection has a
                        ' pending local transaction. GetDataRow takes stTransaction for that
                        ' case.
                        SqlDap.Fill(dtGetDataTable)
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Logged and rethrown unwrapped, so a thread abort is never turned into an
                ' ApplicationException. This catch must stay ahead of the System.Exception
                ' catch, which would otherwise take it.
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                ' Every other failure, including SqlException, command timeouts and the
                ' sort-order check above, is logged and wrapped in one ApplicationException
                ' with the original as InnerException.
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetDataTable: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            ' Both catches rethrow, so this line runs only after Fill succeeded and
            ' dtGetDataTable is always assigned here. When no record has this ID, an empty
            ' table is returned rather than an error.
            Return dtGetDataTable
        End Using ' Trace
    End Function

    ''' <summary>
    ''' Returns all records from the table PosMarkdownBarcodes.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <returns>A clsDsPosMarkdownBarcodes object with the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Function GetDataSet(scConnection As SqlConnection) As clsDsPosMarkdownBarcodes
        Using atoApp As New TraceObject
            Dim dsGetDataSet As clsDsPosMarkdownBarcodes
            Try
                '=====================================================
                'Construct query
                '=====================================================
                Dim strSelect As String
                ' No WHERE clause: the whole table is read into memory.
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes]"

                '=====================================================
                'Run query
                '=====================================================
                Using SqlCmd As New SqlCommand(strSelect, scConnection)
                    SqlCmd.CommandTimeout = 60
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        dsGetDataSet = New clsDsPosMarkdownBarcodes
                        ' The table name routes the rows into the typed data set's
                        ' PosMarkdownBarcodes table. Under any name the data set does not
                        ' already hold, Fill would create a separate, untyped table instead.
                        SqlDap.Fill(dsGetDataSet, "PosMarkdownBarcodes")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return dsGetDataSet
        End Using ' Trace
    End Function

    ''' <summary>
    ''' Returns all records from the table PosMarkdownBarcodes, sorted by the specified fields.
    ''' </summary>
    ''' <param name="strOrderBy">A String containing a comma-separated requests list of database field names to sort by.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <returns>A clsDsPosMarkdownBarcodes object with the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection) As clsDsPosMarkdownBarcodes
        Using atoApp As New TraceObject
            Dim dsGetDataSet As clsDsPosMarkdownBarcodes
            Try
                '=====================================================
                'Construct query
                '=====================================================
                Dim strSelect As String
                ' Same character rule as GetDataTableSort; a Nothing sort string
                ' ends in the wrapped ApplicationException.
                If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New System.ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes] " _
                    & "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '=====================================================
                'Run query
                '=====================================================
                Using SqlCmd As New SqlCommand(strSelect, scConnection)
                    SqlCmd.CommandTimeout = 60
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        dsGetDataSet = New clsDsPosMarkdownBarcodes
                        SqlDap.Fill(dsGetDataSet, "PosMarkdownBarcodes")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return dsGetDataSet
        End Using ' Trace
    End Function

    ''' <summary>
    ''' Returns all records matching the values in the table PosMarkdownBarcodes.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="aspParams">An array containing SqlParameter objects, each with a field for parameters to search for.</param>
    ''' <returns>A clsDsPosMarkdownBarcodes object with the requested data if a match is found.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsPosMarkdownBarcodes
        Using atoApp As New TraceObject
            Dim dsGetDataSet As clsDsPosMarkdownBarcodes
            Try
                '=====================================================
                'Construct query
                '=====================================================
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes]"

                '=====================================================
                'Build WHERE clause of query
                '=====================================================
                For Each spParam In aspParams
                    ' A null element in aspParams fails here with NullReferenceException,
                    ' which is wrapped like any other error.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The parameter name doubles as the column name: "@Barcode" becomes
                    ' "[Barcode] = @Barcode". Trim removes '@' from both ends, and the name
                    ' goes into the SQL with only brackets around it, so it must match a
                    ' column exactly. Conditions are joined with AND, so a row must satisfy
                    ' all of them.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                ' With no parameters no WHERE clause is added and every row in the table is
                ' returned.
                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                '=====================================================
                'Run query
                '=====================================================
                Using SqlCmd As New SqlCommand(strSelect, scConnection)
                    SqlCmd.CommandTimeout = 60
                    ' The same SqlParameter objects named in the WHERE clause are attached
                    ' here, so each placeholder gets its value. A SqlParameter can belong to
                    ' only one command's collection at a time, so passing the same instances
                    ' to another call throws ArgumentException unless they are removed first.
                    SqlCmd.Parameters.AddRange(aspParams)
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        dsGetDataSet = New clsDsPosMarkdownBarcodes
                        SqlDap.Fill(dsGetDataSet, "PosMarkdownBarcodes")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return dsGetDataSet
        End Using ' Trace
    End Function

    ''' <summary>
    ''' Returns all records matching the values in the table PosMarkdownBarcodes, sorted by the specified fields.
    ''' </summary>
    ''' <param name="strOrderBy">A String containing a comma-separated requests list of database field names to sort by.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="aspParams">An array containing SqlParameter objects, each with a field for parameters to search for.</param>
    ''' <returns>A clsDsPosMarkdownBarcodes object with the requested data if a match is found.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsPosMarkdownBarcodes
        Using atoApp As New TraceObject
            Dim dsGetDataSet As clsDsPosMarkdownBarcodes
            Try
                '=====================================================
                'Construct query
                '=====================================================
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes]"

                '=====================================================
                'Build WHERE clause of query
                '=====================================================
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New System.ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' ORDER BY is appended only after the WHERE clause, because SQL requires that
                ' order; the two blocks can't be swapped. The sort text obeys the same
                ' character rule as in GetDataTableSort.
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '=====================================================
                'Run query
                '=====================================================
                Using SqlCmd As New SqlCommand(strSelect, scConnection)
                    SqlCmd.CommandTimeout = 60
                    SqlCmd.Parameters.AddRange(aspParams)
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        dsGetDataSet = New clsDsPosMarkdownBarcodes
                        SqlDap.Fill(dsGetDataSet, "PosMarkdownBarcodes")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return dsGetDataSet
        End Using ' Trace
    End Function

    ''' <summary>
    ''' Return all records matching the values in the table PosMarkdownBarcodes.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="aspParams">An array containing SqlParameter objects, each with a field for parameters to search for.</param>
    ''' <returns>A clsDsPosMarkdownBarcodes object with the requested data if a match is found.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsPosMarkdownBarcodes
        Using atoApp As New TraceObject
            Dim dsGetDataSet As clsDsPosMarkdownBarcodes
            Try
                '=====================================================
                'Construct query
                '=====================================================
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes]"

                '=====================================================
                'Build WHERE clause of query
                '=====================================================
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values are compared with LIKE, so callers supply their own % and
                    ' _ wildcards; a string without wildcards matches only the whole value.
                    ' Every other type falls back to equality. Example: @Barcode = "123%" and
                    ' @Enabled = True give " WHERE [Barcode] LIKE @Barcode AND [Enabled] =
                    ' @Enabled".
                    If TypeOf (spParam.Value) Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        ' A DBNull value lands here as "= @x". Under the server's default
                        ' ANSI_NULLS setting a comparison with NULL is never true, so such a
                        ' term matches no row.
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                '=====================================================
                'Run query
                '=====================================================
                Using SqlCmd As New SqlCommand(strSelect, scConnection)
                    SqlCmd.CommandTimeout = 60
                    ' The parameters named in the WHERE clause are attached so each
                    ' placeholder has a value. The single-collection rule in GetDataSet
                    ' applies: the same instances can't be passed to a second call unless they
                    ' are removed first.
                    SqlCmd.Parameters.AddRange(aspParams)
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        dsGetDataSet = New clsDsPosMarkdownBarcodes
                        SqlDap.Fill(dsGetDataSet, "PosMarkdownBarcodes")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return dsGetDataSet
        End Using ' Trace
    End Function

    ''' <summary>
    ''' Return all records matching the values in the table PosMarkdownBarcodes.
    ''' </summary>
    ''' <param name="strOrderBy">A String containing a comma-separated requests list of database field names to sort by.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="aspParams">An array containing SqlParameter objects, each with a field for parameters to search for.</param>
    ''' <returns>A clsDsPosMarkdownBarcodes object with the requested data if a match is found.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsPosMarkdownBarcodes
        Using atoApp As New TraceObject
            Dim dsGetDataSet As clsDsPosMarkdownBarcodes
            Try
                '=====================================================
                'Construct query
                '=====================================================
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes]"

                '=====================================================
                'Build WHERE clause of query
                '=====================================================
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same split as GetDataSetLike: strings use LIKE with caller-supplied
                    ' wildcards, and everything else uses equality.
                    If TypeOf (spParam.Value) Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New System.ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                ' Same ordering rule as GetDataSetSort: WHERE first, then the checked ORDER BY
                ' text.
                strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '=====================================================
                'Run query
                '=====================================================
                Using SqlCmd As New SqlCommand(strSelect, scConnection)
                    SqlCmd.CommandTimeout = 60
                    SqlCmd.Parameters.AddRange(aspParams)
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        dsGetDataSet = New clsDsPosMarkdownBarcodes
                        SqlDap.Fill(dsGetDataSet, "PosMarkdownBarcodes")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return dsGetDataSet
        End Using ' Trace
    End Function

    ''' <summary>
    ''' Returns a matching record from the table PosMarkdownBarcodes based on the specified ID value.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="intID">The value to search for in the ID column.</param>
    ''' <returns>A clsDsPosMarkdownBarcodes object with the requested data if a match is found.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, intID As Integer) As clsDsPosMarkdownBarcodes
        Using atoApp As New TraceObject
            Dim dsGetDataSet As clsDsPosMarkdownBarcodes
            Try
                '=====================================================
                'Construct query
                '=====================================================
                Dim strSelect As String
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes] " _
                    & "WHERE [ID] = @ID"

                '=====================================================
                'Run query
                '=====================================================
                Using SqlCmd As New SqlCommand(strSelect, scConnection)
                    SqlCmd.CommandTimeout = 60
                    ' An ID with no record yields an empty table in the data set, not an
                    ' error.
                    SqlCmd.Parameters.AddWithValue("@ID", intID)
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        dsGetDataSet = New clsDsPosMarkdownBarcodes
                        SqlDap.Fill(dsGetDataSet, "PosMarkdownBarcodes")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return dsGetDataSet
        End Using ' Trace
    End Function

    ''' <summary>
    ''' Returns a matching record from the table PosMarkdownBarcodes based on the specified ID value.
    ''' </summary>
    ''' <param name="strOrderBy">A String containing a comma-separated requests list of database field names to sort by.</param>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="intID">The value to search for in the ID column.</param>
    ''' <returns>A clsDsPosMarkdownBarcodes object with the requested data if a match is found.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, intID As Integer) As clsDsPosMarkdownBarcodes
        Using atoApp As New TraceObject
            Dim dsGetDataSet As clsDsPosMarkdownBarcodes
            Try
                '=====================================================
                'Construct query
                '=====================================================
                Dim strSelect As String
                ' Checked before the query text is built. An empty string fails on the server,
                ' and Nothing fails in Regex.IsMatch; both surface as the wrapped
                ' ApplicationException.
                If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New System.ApplicationException("Invalid sort order: " & strOrderBy)
                End If
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes] " _
                    & "WHERE [ID] = @ID " _
                    & "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '=====================================================
                'Run query
                '=====================================================
                Using SqlCmd As New SqlCommand(strSelect, scConnection)
                    SqlCmd.CommandTimeout = 60
                    ' Integer parameter, as in the unsorted lookup; no match gives an empty
                    ' table.
                    SqlCmd.Parameters.AddWithValue("@ID", intID)
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        dsGetDataSet = New clsDsPosMarkdownBarcodes
                        SqlDap.Fill(dsGetDataSet, "PosMarkdownBarcodes")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetDataSet: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return dsGetDataSet
        End Using ' Trace
    End Function

    ''' <summary>
    ''' Returns a matching record from the table PosMarkdownBarcodes based on the specified ID value.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="intID">The value to search for in the ID column.</param>
    ''' <returns>A clsDsPosMarkdownBarcodes object with the requested data if a match is found.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    ''' <remarks>
    ''' Note that this function returns DataSets for compatability with older code.
    ''' For new code, use the GetDataRow function.
    ''' </remarks>
    Friend Shared Function GetRecord(scConnection As SqlConnection, intID As Integer) As clsDsPosMarkdownBarcodes
        Using atoApp As New TraceObject
            Dim dsGetDataSet As clsDsPosMarkdownBarcodes
            Try
                '=====================================================
                'Construct query
                '=====================================================
                Dim strSelect As String
                ' Same query and result as GetDataSet(scConnection, intID); only the wrapped
                ' error message differs.
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes] " _
                    & "WHERE [ID] = @ID"

                '=====================================================
                'Run query
                '=====================================================
                Using SqlCmd As New SqlCommand(strSelect, scConnection)
                    SqlCmd.CommandTimeout = 60
                    SqlCmd.Parameters.AddWithValue("@ID", intID)
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        dsGetDataSet = New clsDsPosMarkdownBarcodes
                        SqlDap.Fill(dsGetDataSet, "PosMarkdownBarcodes")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetRecord: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return dsGetDataSet
        End Using ' Trace
    End Function

    ''' <summary>
    ''' Returns the records matching the values in the table PosMarkdownBarcodes.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="aspParams">An array containing SqlParameter objects, each with a field for parameters to search for.</param>
    ''' <returns>A clsDsPosMarkdownBarcodes object with the requested data if a match is found.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    ''' <remarks>
    ''' Note that this function returns DataSets for compatability with older code.
    ''' For new code, use the GetDataRow function.
    ''' </remarks>
    Friend Shared Function GetRecord(scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsPosMarkdownBarcodes
        Using atoApp As New TraceObject
            Dim dsGetDataSet As clsDsPosMarkdownBarcodes
            Try
                '=====================================================
                'Construct query
                '=====================================================
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                ' Equality-only filter built the same way as GetDataSet with parameters; no
                ' parameters returns every row.
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes]"

                '=====================================================
                'Build WHERE clause of query
                '=====================================================
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                '=====================================================
                'Run query
                '=====================================================
                Using SqlCmd As New SqlCommand(strSelect, scConnection)
                    SqlCmd.CommandTimeout = 60
                    SqlCmd.Parameters.AddRange(aspParams)
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        dsGetDataSet = New clsDsPosMarkdownBarcodes
                        SqlDap.Fill(dsGetDataSet, "PosMarkdownBarcodes")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetRecord: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return dsGetDataSet
        End Using ' Trace
    End Function

    ''' <summary>
    ''' Returns all records matching the values in the table PosMarkdownBarcodes.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="aspParams">An array containing SqlParameter objects, each with a field for parameters to search for.</param>
    ''' <returns>A clsDsPosMarkdownBarcodes object with the requested data if a match is found.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    ''' <remarks>
    ''' Note that this function returns DataSets for compatability with older code.
    ''' For new code, use the GetDataRow function.
    ''' </remarks>
    Friend Shared Function GetRecordLike(scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDsPosMarkdownBarcodes
        Using atoApp As New TraceObject
            Dim dsGetDataSet As clsDsPosMarkdownBarcodes
            Try
                '=====================================================
                'Construct query
                '=====================================================
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                ' Same LIKE and equality rules as GetDataSetLike; no parameters returns every
                ' row.
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes]"

                '=====================================================
                'Build WHERE clause of query
                '=====================================================
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Strings use LIKE and every other type uses equality. A DBNull value
                    ' therefore becomes an equality term that matches no row.
                    If TypeOf (spParam.Value) Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                '=====================================================
                'Run query
                '=====================================================
                Using SqlCmd As New SqlCommand(strSelect, scConnection)
                    SqlCmd.CommandTimeout = 60
                    SqlCmd.Parameters.AddRange(aspParams)
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        dsGetDataSet = New clsDsPosMarkdownBarcodes
                        SqlDap.Fill(dsGetDataSet, "PosMarkdownBarcodes")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetRecord: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return dsGetDataSet
        End Using ' Trace
    End Function

    ''' <summary>
    ''' Gets a DataRow from the given table
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="stTransaction">The SqlTransaction to use. Specify null if not using a database transaction.</param>
    ''' <returns>A clsDrPosMarkdownBarcodes object for the first record found, or null otherwise.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDrPosMarkdownBarcodes
        Using atoApp As New TraceObject
            Dim drGetRecord As clsDrPosMarkdownBarcodes = Nothing
            Try
                Dim strSelect As String
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes]"
                ' stTransaction must be the transaction pending on scConnection, if there is
                ' one; Nothing is accepted when none is open.
                Using SqlCmd As New SqlCommand(strSelect, scConnection, stTransaction)
                    SqlCmd.CommandTimeout = 60
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        Using dtGetRecord As New clsDtPosMarkdownBarcodes
                            ' The whole table is read to return one row.
                            SqlDap.Fill(dtGetRecord)
                            ' Without ORDER BY the server returns rows in no guaranteed order,
                            ' so which record counts as first can differ between calls. An
                            ' empty table leaves drGetRecord as Nothing.
                            If dtGetRecord.Rows.Count > 0 Then
                                'We found a record: return it to the user:
                                drGetRecord = dtGetRecord.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetDataRow: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return drGetRecord
        End Using ' Trace
    End Function

    ''' <summary>
    ''' Gets a DataRow from the given table, matching the conditions imposed in aspParams
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection to use.</param>
    ''' <param name="stTransaction">The SqlTransaction to use. Specify null if not using a database transaction.</param>
    ''' <param name="aspParams">Field and Value combinations to use as search terms.</param>
    ''' <returns>A clsDrPosMarkdownBarcodes object for the first matching record found, or null otherwise.</returns>
    ''' <exception cref="System.ApplicationException">Thrown if any error occurs.</exception>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDrPosMarkdownBarcodes
        Using atoApp As New TraceObject
            Dim drGetRecord As clsDrPosMarkdownBarcodes = Nothing
            Try
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSelect = "SELECT [ID], [Barcode], [Amount], [Enabled] " _
                    & "FROM [PosMarkdownBarcodes]"
                ' Only equality is built here; string values are not treated as patterns,
                ' unlike the Like overloads.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' The transaction applies only to this command; the parameters follow the same
                ' naming rules as the other overloads.
                Using SqlCmd As New SqlCommand(strSelect, scConnection, stTransaction)
                    SqlCmd.CommandTimeout = 60
                    SqlCmd.Parameters.AddRange(aspParams)
                    Using SqlDap As New SqlDataAdapter(SqlCmd)
                        Using dtGetRecord As New clsDtPosMarkdownBarcodes
                            SqlDap.Fill(dtGetRecord)
                            ' With several matches the row returned is whichever the server
                            ' sends first, which is not guaranteed without ORDER BY. With no
                            ' parameters this is an arbitrary row of the whole table, and with
                            ' no match the result is Nothing.
                            If dtGetRecord.Rows.Count > 0 Then
                                'We found a record: return it to the user:
                                drGetRecord = dtGetRecord.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                atoApp.Exception(ex)
                Throw
            Catch ex As System.Exception
                atoApp.Exception(ex)
                Throw New System.ApplicationException("clsDbPosMarkdownBarcodes.GetDataRow: Error retrieving data from table ""PosMarkdownBarcodes"": " & ex.Message, ex)
            End Try
            Return drGetRecord
        End Using ' Trace
    End Function

#End Region

End Class
