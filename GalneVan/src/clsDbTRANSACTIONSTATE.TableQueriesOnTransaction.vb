Partial Public NotInheritable Class clsDbTRANSACTIONSTATE
#Region " Record Retrieval "

    ''' <summary>
    ''' This can be used with MyBase on a inherited class to find
    ''' records matching specified criteria (as name value pair parameters).
    ''' </summary>
    ''' <param name="scConnection">Connection to use to lookup record.
    ''' This is an <c>SqlClient.SqlConnection</c> instance.</param>
    ''' <param name="aspParams">Set of parameters to match with <b>AND</b>.
    ''' This is an array of <c>SqlClient.SqlParmeter</c> instances.
    ''' <example>Find with a single match:<code>
    ''' loadedRecord = GetRecordLike( _
    '''     loadedConnection, _
    '''     new SqlClient.SqlParameter("@fldDescription", "kg") _
    ''' )</code>
    ''' Find with multiple match:<code>
    ''' loadedRecord = GetRecordLike( _
    '''     loadedConnection, _
    '''     new SqlClient.SqlParameter("@fldUserName", "Peter"), _
    '''     new SqlClient.SqlParameter("@fldLastName", "Jones") _
    ''' )</code></example></param>
    ''' <return>A populated instance of type <see cref="clsDsTRANSACTIONSTATE"/> 
    ''' populated with matching records.</return>
    ''' <remarks>If no records are found then an empty <c>DataSet</c> is returned. On
    ''' error an <see cref="ApplicationException"/> is thrown.</remarks>
    Friend Shared Function GetRecordLike( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal ParamArray aspParams() As  _
            SqlClient.SqlParameter) As  _
            clsDsTRANSACTIONSTATE

        ' Left unassigned here. Every path out of the Try that skips the assignment below throws,
        ' so the Return is reached only after Fill has set it.
        Dim dsData As clsDsTRANSACTIONSTATE

        ' The trace object encloses the Try so both Catch blocks can log through it, and it is
        ' disposed after the exception leaves.
        Using LogTrace As New TraceObject

            Try
                ' One condition per parameter, joined with AND, so a row is returned only when
                ' every parameter matches.
                Dim astrWhere As New Generic.List(Of String)
                Dim strSQL As String

                ' The column list is fixed. Parameters can filter on any column of
                ' TRANSACTIONSTATE, but only these three are returned.
                strSQL = "SELECT " _
                      & "[fldTransactionStateID], " _
                      & "[fldTransactionStateDescription], " _
                      & "[fldTransactionStateActive] " _
                      & "FROM [TRANSACTIONSTATE]"

                ' Each parameter name doubles as the column name. For example,
                ' "@fldTransactionStateDescription" becomes "[fldTransactionStateDescription] LIKE
                ' @fldTransactionStateDescription", so names must match a column of
                ' TRANSACTIONSTATE.
                For Each parm As SqlClient.SqlParameter In aspParams
                    ' This throw is inside the Try, so callers receive it wrapped in the
                    ' ApplicationException built in the general Catch, with this text after the
                    ' method prefix.
                    If Not parm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing " _
                        & "leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    ' Only String values use LIKE, and no wildcards are added. The caller puts %
                    ' or _ in the value, for example "Can%" for descriptions starting with "Can".
                    ' Numbers, Booleans and other non-string values compare with =.
                    If TypeOf parm.Value Is String Then
                        ' Trim removes '@' from both ends of the name, not only from the start.
                        astrWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"}) _
                                & "] LIKE " & parm.ParameterName)
                    Else
                        astrWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"}) _
                            & "] = " & parm.ParameterName)
                    End If
                Next

                ' With no parameters there is no WHERE clause, and every row in the table is
                ' returned.
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                ' This command is given no transaction. SqlClient throws InvalidOperationException
                ' when a command without its Transaction set runs on a connection that has a
                ' pending local transaction. This overload is therefore only for connections with
                ' no open transaction.
                Using scmSelect As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' Timeout is in seconds. A slower query raises SqlException, which is logged
                    ' and rethrown as ApplicationException.
                    scmSelect.CommandTimeout = 5

                    ' The caller's own parameter objects are added, not copies. An SqlParameter
                    ' can belong to only one parameter collection at a time, so each call needs
                    ' newly created parameter instances.
                    scmSelect.Parameters.AddRange(aspParams)

                    ' If the connection is closed, Fill opens it and closes it again afterwards.
                    ' An already open connection is left open.
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        dsData = New clsDsTRANSACTIONSTATE
                        ' Rows go into the dataset table named "TRANSACTIONSTATE". Changing this
                        ' name makes Fill target or create a table with the other name.
                        sdaAdapter.Fill(dsData, "TRANSACTIONSTATE")
                    End Using
                End Using
            Catch exTortoiseCvsSucks As Threading.ThreadAbortException
                ' ThreadAbortException is logged and rethrown unchanged so the abort keeps its own
                ' type. This Catch must stay ahead of the general one, which would otherwise wrap
                ' it.
                LogTrace.Exception(exTortoiseCvsSucks)
                Throw
            Catch exError As Exception
                LogTrace.Exception(exError)
                ' Every other failure, including the '@' check above, becomes an
                ' ApplicationException. The original stays available as InnerException.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetRecord: " _
                        & "Error retrieving data from table " _
                        & """TRANSACTIONSTATE"": " & exError.Message, exError)
            End Try
        End Using

        Return dsData
    End Function

    ''' <summary>
    ''' This can be used with MyBase on a inherited class to find a single
    ''' matching record matching specified criteria (as name value pair parameters).
    ''' </summary>
    ''' <param name="scConnection">Connection to use to lookup record.
    ''' This is an <c>SqlClient.SqlConnection</c> instance.</param>
    ''' <param name="stTransaction">Transaction to use to lookup record.
    ''' This is an <c>SqlClient.SqlTransaction</c> instance.</param>
    ''' <returns>A populated data row or <c>NULL</c> if record not found.</returns>
    ''' <remarks>On error an <see cref="ApplicationException"/> is thrown.</remarks>
    Friend Overloads Shared Function GetDataRow( _
        ByVal scConnection As SqlClient.SqlConnection, _
        ByVal stTransaction As SqlClient.SqlTransaction) As clsDrTRANSACTIONSTATE

        ' Stays Nothing when the table is empty, so callers test for Nothing instead of catching
        ' an exception.
        Dim drData As clsDrTRANSACTIONSTATE = Nothing

        Using LogTrace As New TraceObject

            Try
                Dim strSQL As String

                strSQL = "SELECT " _
                      & "[fldTransactionStateID], " _
                      & "[fldTransactionStateDescription], " _
                      & "[fldTransactionStateActive] " _
                      & "FROM [TRANSACTIONSTATE]"

                ' Runs inside the caller's transaction, so rows written earlier in that
                ' transaction are visible here. The transaction must belong to scConnection, or
                ' SqlClient throws when the command executes.
                Using scmSelect As _
                        New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmSelect.CommandTimeout = 5

                    Using sdaAdapter As _
                            New SqlClient.SqlDataAdapter(scmSelect)

                        ' Only this table is disposed here. The row taken from it is what the
                        ' caller gets back.
                        Using dtData As New clsDtTRANSACTIONSTATE
                            sdaAdapter.Fill(dtData)

                            ' There is no WHERE or ORDER BY, so this is whichever row the server
                            ' sends first. When the table holds several rows, which one that is is
                            ' not defined.
                            If dtData.Rows.Count > 0 Then
                                drData = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exTortoiseCvsSucks As Threading.ThreadAbortException
                LogTrace.Exception(exTortoiseCvsSucks)
                Throw
            Catch exError As Exception
                LogTrace.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataRow: " _
                        & "Error retrieving data from table " _
                        & """TRANSACTIONSTATE"": " & exError.Message, exError)
            End Try
        End Using

        Return drData
    End Function

    ''' <summary>
    ''' This can be used with MyBase on a inherited class to find a single
    ''' matching record matching specified criteria (as name value pair parameters).
    ''' </summary>
    ''' <param name="scConnection">Connection to use to lookup record.
    ''' This is an <c>SqlClient.SqlConnection</c> instance.</param>
    ''' <param name="stTransaction">Transaction to use to lookup record.
    ''' This is an <c>SqlClient.SqlTransaction</c> instance.</param>
    ''' <param name="aspParams">Set of parameters to match with <b>AND</b>.
    ''' This is an array of <c>SqlClient.SqlParmeter</c> instances.
    ''' <example>Find with a single match:<code>
    ''' loadedData = GetDataRow( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    '''     new SqlClient.SqlParameter("@fldDescription", "kg") _
    ''' )</code>
    ''' Find with multiple match:<code>
    ''' loadedData = GetDatRow( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    '''     new SqlClient.SqlParameter("@fldUserName", "Peter"), _
    '''     new SqlClient.SqlParameter("@fldLastName", "Jones") _
    ''' )</code></example></param>
    ''' <returns>A populated data row or <c>NULL</c> if record not found.</returns>
    ''' <remarks>On error an <see cref="ApplicationException"/> is thrown.</remarks>
    Friend Overloads Shared Function GetDataRow( _
        ByVal scConnection As SqlClient.SqlConnection, _
        ByVal stTransaction As SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
         As clsDrTRANSACTIONSTATE


        ' Nothing when no row matches, as in the overload above.
        Dim dtData As clsDrTRANSACTIONSTATE = Nothing

        Using LogTrace As New TraceObject

            Try
                Dim astrWhere As New Generic.List(Of String)
                Dim strSQL As String

                strSQL = "SELECT " _
                      & "[fldTransactionStateID], " _
                      & "[fldTransactionStateDescription], " _
                      & "[fldTransactionStateActive] " _
                      & "FROM [TRANSACTIONSTATE]"

                ' Every parameter uses =, whatever its value type, unlike GetDataRowLike. A %
                ' inside a string value is matched literally here.
                For Each parm As SqlClient.SqlParameter In aspParams
                    If Not parm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing " _
                        & "leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    ' For example, "@fldTransactionStateID" gives "[fldTransactionStateID] =
                    ' @fldTransactionStateID".
                    astrWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"}) _
                            & "] = " & parm.ParameterName)
                Next

                ' No parameters means no filter, which behaves like the parameterless overload.
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                Using scmSelect As _
            New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmSelect.CommandTimeout = 5

                    ' Same rule as GetRecordLike: the parameter instances cannot be held by
                    ' another command's collection at the same time.
                    scmSelect.Parameters.AddRange(aspParams)

                    Using sdaAdapter As _
                            New SqlClient.SqlDataAdapter(scmSelect)

                        Using dsData As New clsDtTRANSACTIONSTATE
                            sdaAdapter.Fill(dsData)

                            ' Only the first matching row is returned, and further matches are
                            ' dropped without notice. With no ORDER BY, which match comes first is
                            ' not defined.
                            If dsData.Rows.Count > 0 Then
                                dtData = dsData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exTortoiseCvsSucks As Threading.ThreadAbortException
                LogTrace.Exception(exTortoiseCvsSucks)
                Throw
            Catch exError As Exception
                LogTrace.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataRow: " _
             & "Error retrieving data from table " _
             & """TRANSACTIONSTATE"": " & exError.Message, exError)
            End Try
        End Using

        Return dtData
    End Function

    ''' <summary>
    ''' This can be used with MyBase on a inherited class to find a single
    ''' matching record matching specified criteria (as name value pair parameters).
    ''' </summary>
    ''' <param name="scConnection">Connection to use to lookup record.
    ''' This is an <c>SqlClient.SqlConnection</c> instance.</param>
    ''' <param name="stTransaction">Transaction to use to lookup record.
    ''' This is an <c>SqlClient.SqlTransaction</c> instance.</param>
    ''' <param name="aspParams">Set of parameters to match with <b>AND</b>.
    ''' This is an array of <c>SqlClient.SqlParmeter</c> instances.
    ''' <example>Find with a single match:<code>
    ''' loadedData = GetDataRow( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    '''     new SqlClient.SqlParameter("@fldDescription", "kg") _
    ''' )</code>
    ''' Find with multiple match:<code>
    ''' loadedData = GetDatRow( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    '''     new SqlClient.SqlParameter("@fldUserName", "Peter"), _
    '''     new SqlClient.SqlParameter("@fldLastName", "Jones") _
    ''' )</code></example></param>
    ''' <returns>A populated data row or <c>NULL</c> if record not found.</returns>
    ''' <remarks>On error an <see cref="ApplicationException"/> is thrown.</remarks>
    Friend Overloads Shared Function GetDataRowLike( _
        ByVal scConnection As SqlClient.SqlConnection, _
        ByVal stTransaction As SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
         As clsDrTRANSACTIONSTATE


        ' Nothing when no row matches.
        Dim dtData As clsDrTRANSACTIONSTATE = Nothing

        Using LogTrace As New TraceObject

            Try
                Dim astrWhere As New Generic.List(Of String)
                Dim strSQL As String

                strSQL = "SELECT " _
                      & "[fldTransactionStateID], " _
                      & "[fldTransactionStateDescription], " _
                      & "[fldTransactionStateActive] " _
                      & "FROM [TRANSACTIONSTATE]"

                For Each parm As SqlClient.SqlParameter In aspParams
                    If Not parm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing " _
                        & "leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    ' Strings use LIKE with wildcards supplied by the caller. All other values use
                    ' =.
                    If TypeOf parm.Value Is String Then
                        astrWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"}) _
                                & "] LIKE " & parm.ParameterName)
                    Else
                        astrWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"}) _
                            & "] = " & parm.ParameterName)
                    End If
                Next

                ' No parameters means no filter, so the first row of the whole table is returned.
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                Using scmSelect As _
            New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmSelect.CommandTimeout = 5

                    ' The parameter instances cannot be held by another command's collection at
                    ' the same time.
                    scmSelect.Parameters.AddRange(aspParams)

                    Using sdaAdapter As _
                            New SqlClient.SqlDataAdapter(scmSelect)

                        Using dsData As New clsDtTRANSACTIONSTATE
                            sdaAdapter.Fill(dsData)

                            ' First match only, in no defined order.
                            If dsData.Rows.Count > 0 Then
                                dtData = dsData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exTortoiseCvsSucks As Threading.ThreadAbortException
                LogTrace.Exception(exTortoiseCvsSucks)
                Throw
            Catch exError As Exception
                LogTrace.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataRow: " _
             & "Error retrieving data from table " _
             & """TRANSACTIONSTATE"": " & exError.Message, exError)
            End Try
        End Using

        Return dtData
    End Function

    ''' <summary>
    ''' This can be used with MyBase on a inherited class to find a single
    ''' matching record matching specified criteria (as name value pair parameters).
    ''' </summary>
    ''' <param name="scConnection">Connection to use to lookup record.
    ''' This is an <c>SqlClient.SqlConnection</c> instance.</param>
    ''' <param name="stTransaction">Transaction to use to lookup record.
    ''' This is an <c>SqlClient.SqlTransaction</c> instance.</param>
    ''' <param name="lngfldTransactionStateID">Value of <c>fldTransactionStateID</c>
    ''' used to find matching record.
    ''' <example>Find with a single match:<code>
    ''' loadedData = GetDataRow( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    ''' )</code></example></param>
    ''' <returns>A populated data row or <c>NULL</c> if record not found.</returns>
    ''' <remarks>On error an <see cref="ApplicationException"/> is thrown.</remarks>
    Friend Overloads Shared Function GetDataRow( _
        ByVal scConnection As SqlClient.SqlConnection, _
        ByVal stTransaction As SqlClient.SqlTransaction, _
        ByVal lngfldTransactionStateID As Long) _
        As clsDrTRANSACTIONSTATE

        Dim drData As clsDrTRANSACTIONSTATE = Nothing

        Using LogTrace As New TraceObject

            Try
                Dim strSQL As String

                ' The ID is always sent as a parameter and never concatenated into the query text.
                strSQL = "SELECT " _
                      & "[fldTransactionStateID], " _
                      & "[fldTransactionStateDescription], " _
                      & "[fldTransactionStateActive] " _
                      & "FROM [TRANSACTIONSTATE] " _
                      & "WHERE [fldTransactionStateID] = @fldTransactionStateID"

                Using scmSelect As _
                        New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmSelect.CommandTimeout = 5

                    ' AddWithValue infers the SQL type from the Long, which maps to bigint.
                    scmSelect.Parameters.AddWithValue( _
                            "@fldTransactionStateID", lngfldTransactionStateID)

                    Using sdaAdapter As _
                            New SqlClient.SqlDataAdapter(scmSelect)

                        Using dtData As New clsDtTRANSACTIONSTATE
                            sdaAdapter.Fill(dtData)

                            ' If the ID appears in more than one row, only the first row returned
                            ' is kept.
                            If dtData.Rows.Count > 0 Then
                                drData = dtData.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch exTortoiseCvsSucks As Threading.ThreadAbortException
                LogTrace.Exception(exTortoiseCvsSucks)
                Throw
            Catch exError As Exception
                LogTrace.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataRow: " _
                        & "Error retrieving data from table " _
                        & """TRANSACTIONSTATE"": " & exError.Message, exError)
            End Try
        End Using

        Return drData
    End Function

#End Region

#Region " Table Retrieval "

    ''' <summary>
    ''' This can be used with MyBase on a inherited class to find all
    ''' records matching specified criteria (as name value pair parameters).
    ''' </summary>
    ''' <param name="scConnection">Connection to use to lookup record.
    ''' This is an <c>SqlClient.SqlConnection</c> instance.</param>
    ''' <param name="stTransaction">Transaction to use to lookup record.
    ''' This is an <c>SqlClient.SqlTransaction</c> instance.</param>
    ''' <return>A populated instance of type <see cref="clsDtTRANSACTIONSTATE"/> 
    ''' populated with matching records.</return>
    ''' <remarks>If no records are found then an empty <c>DataTable</c> is returned. On
    ''' error an <see cref="ApplicationException"/> is thrown.</remarks>
    Friend Overloads Shared Function GetDataTable( _
        ByVal scConnection As SqlClient.SqlConnection, _
        ByVal stTransaction As SqlClient.SqlTransaction) As clsDtTRANSACTIONSTATE

        ' Assigned only on the success path. Any failure throws before the Return.
        Dim dtData As clsDtTRANSACTIONSTATE

        Using LogTrace As New TraceObject

            Try
                Dim strSQL As String

                strSQL = "SELECT " _
                      & "[fldTransactionStateID], " _
                      & "[fldTransactionStateDescription], " _
                      & "[fldTransactionStateActive] " _
                      & "FROM [TRANSACTIONSTATE]"

                ' Runs inside the caller's transaction, which must belong to scConnection.
                Using scmSelect As _
                        New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmSelect.CommandTimeout = 5

                    Using sdaAdapter As _
                            New SqlClient.SqlDataAdapter(scmSelect)

                        ' The table is created inside the Using blocks but is not itself in a
                        ' Using, so it outlives them and is handed to the caller. The single-row
                        ' lookups, by contrast, dispose their table.
                        dtData = New clsDtTRANSACTIONSTATE
                        ' An empty table, not Nothing, is returned when TRANSACTIONSTATE has no
                        ' rows.
                        sdaAdapter.Fill(dtData)
                    End Using
                End Using
            Catch exTortoiseCvsSucks As Threading.ThreadAbortException
                LogTrace.Exception(exTortoiseCvsSucks)
                Throw
            Catch exError As Exception
                LogTrace.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: " _
                        & "Error retrieving data from table " _
                        & """TRANSACTIONSTATE"": " & exError.Message, exError)
            End Try
        End Using

        Return dtData
    End Function

    ''' <summary>
    ''' This can be used with MyBase on a inherited class to find all
    ''' records matching specified criteria (as name value pair parameters).
    ''' </summary>
    ''' <param name="scConnection">Connection to use to lookup record.
    ''' This is an <c>SqlClient.SqlConnection</c> instance.</param>
    ''' <param name="stTransaction">Transaction to use to lookup record.
    ''' This is an <c>SqlClient.SqlTransaction</c> instance.</param>
    ''' <param name="strOrderBy">A comma (<c>,</c>) separate list of column
    ''' names to sort by with optional <c>ASC</c> or <c>DESC</c> qualifier such as <ul>
    ''' <para>"fldUser" - To sort by the user column.</para>
    ''' <para>"fldNameLast ASC, fldNameFirst ASC" - To sort by last and then first
    ''' both ascending (lowest to highest).</para>
    ''' <para>"fldNameLast DESC, fldNameFirst DESC" - To sort by last and then first
    ''' both descending (reverse).</para>
    ''' <para>"fldNameLast DESC, fldNameFirst ASC" - To sort by last descending and then
    ''' first ascending.</para></ul></param>
    ''' <return>A populated instance of type <see cref="clsDtTRANSACTIONSTATE"/> 
    ''' populated with matching records.</return>
    ''' <remarks>If no records are found then an empty <c>DataTable</c> is returned. On
    ''' error an <see cref="ApplicationException"/> is thrown.</remarks>
    Friend Overloads Shared Function GetDataTableSort( _
        ByVal strOrderBy As String, _
        ByVal scConnection As SqlClient.SqlConnection, _
        ByVal stTransaction As SqlClient.SqlTransaction) As clsDtTRANSACTIONSTATE

        Dim dtData As clsDtTRANSACTIONSTATE

        Using LogTrace As New TraceObject

            Try
                Dim strSQL As String

                strSQL = "SELECT " _
                      & "[fldTransactionStateID], " _
                      & "[fldTransactionStateDescription], " _
                      & "[fldTransactionStateActive] " _
                      & "FROM [TRANSACTIONSTATE]"

                ' strOrderBy is appended exactly as written, for example
                ' "fldTransactionStateDescription DESC, fldTransactionStateID". It must be
                ' non-empty and name columns of TRANSACTIONSTATE. An empty string leaves a bare
                ' ORDER BY, which fails on the server and is rethrown as ApplicationException.
                strSQL &= " ORDER BY " & strOrderBy

                Using scmSelect As _
                        New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmSelect.CommandTimeout = 5

                    Using sdaAdapter As _
                            New SqlClient.SqlDataAdapter(scmSelect)

                        dtData = New clsDtTRANSACTIONSTATE
                        sdaAdapter.Fill(dtData)
                    End Using
                End Using
            Catch exTortoiseCvsSucks As Threading.ThreadAbortException
                LogTrace.Exception(exTortoiseCvsSucks)
                Throw
            Catch exError As Exception
                LogTrace.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: " _
                        & "Error retrieving data from table " _
                        & """TRANSACTIONSTATE"": " & exError.Message, exError)
            End Try
        End Using

        Return dtData
    End Function

    ''' <summary>
    ''' This can be used with MyBase on a inherited class to find all
    ''' records matching specified criteria (as name value pair parameters).
    ''' </summary>
    ''' <param name="scConnection">Connection to use to lookup record.
    ''' This is an <c>SqlClient.SqlConnection</c> instance.</param>
    ''' <param name="stTransaction">Transaction to use to lookup record.
    ''' This is an <c>SqlClient.SqlTransaction</c> instance.</param>
    ''' <param name="aspParams">Set of parameters to match with <b>AND</b>.
    ''' This is an array of <c>SqlClient.SqlParmeter</c> instances.
    ''' <example>Find with a single match:<code>
    ''' loadedData = GetDataTable( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    '''     new SqlClient.SqlParameter("@fldDescription", "kg") _
    ''' )</code>
    ''' Find with multiple match:<code>
    ''' loadedData = GetDataTable( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    '''     new SqlClient.SqlParameter("@fldUserName", "Peter"), _
    '''     new SqlClient.SqlParameter("@fldLastName", "Jones") _
    ''' )</code></example></param>
    ''' <return>A populated instance of type <see cref="clsDtTRANSACTIONSTATE"/> 
    ''' populated with matching records.</return>
    ''' <remarks>If no records are found then an empty <c>DataTable</c> is returned. On
    ''' error an <see cref="ApplicationException"/> is thrown.</remarks>
    Friend Overloads Shared Function GetDataTable( _
        ByVal scConnection As SqlClient.SqlConnection, _
        ByVal stTransaction As SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
        As clsDtTRANSACTIONSTATE

        Dim dtData As clsDtTRANSACTIONSTATE

        Using LogTrace As New TraceObject

            Try
                Dim astrWhere As New Generic.List(Of String)
                Dim strSQL As String

                strSQL = "SELECT " _
                      & "[fldTransactionStateID], " _
                      & "[fldTransactionStateDescription], " _
                      & "[fldTransactionStateActive] " _
                      & "FROM [TRANSACTIONSTATE]"

                ' Equality only, as in the parameter overload of GetDataRow. Use GetDataTableLike
                ' for pattern matches.
                For Each parm As SqlClient.SqlParameter In aspParams
                    If Not parm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing " _
                        & "leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    astrWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"}) _
                            & "] = " & parm.ParameterName)
                Next

                ' No parameters means every row is returned.
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                Using scmSelect As _
                        New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmSelect.CommandTimeout = 5

                    ' Each call needs newly created parameter instances, because one SqlParameter
                    ' cannot belong to two collections at once.
                    scmSelect.Parameters.AddRange(aspParams)

                    Using sdaAdapter As _
                            New SqlClient.SqlDataAdapter(scmSelect)

                        ' When nothing matches, the caller gets an empty table rather than
                        ' Nothing.
                        dtData = New clsDtTRANSACTIONSTATE
                        sdaAdapter.Fill(dtData)

                    End Using
                End Using
            Catch exTortoiseCvsSucks As Threading.ThreadAbortException
                LogTrace.Exception(exTortoiseCvsSucks)
                Throw
            Catch exError As Exception
                LogTrace.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: " _
                         & "Error retrieving data from table " _
                         & """TRANSACTIONSTATE"": " & exError.Message, exError)
            End Try
        End Using

        Return dtData
    End Function

    ''' <summary>
    ''' This can be used with MyBase on a inherited class to find all
    ''' records matching specified criteria (as name value pair parameters).
    ''' </summary>
    ''' <param name="scConnection">Connection to use to lookup record.
    ''' This is an <c>SqlClient.SqlConnection</c> instance.</param>
    ''' <param name="stTransaction">Transaction to use to lookup record.
    ''' This is an <c>SqlClient.SqlTransaction</c> instance.</param>
    ''' <param name="strOrderBy">A comma (<c>,</c>) separate list of column
    ''' names to sort by with optional <c>ASC</c> or <c>DESC</c> qualifier such as <ul>
    ''' <para>"fldUser" - To sort by the user column.</para>
    ''' <para>"fldNameLast ASC, fldNameFirst ASC" - To sort by last and then first
    ''' both ascending (lowest to highest).</para>
    ''' <para>"fldNameLast DESC, fldNameFirst DESC" - To sort by last and then first
    ''' both descending (reverse).</para>
    ''' <para>"fldNameLast DESC, fldNameFirst ASC" - To sort by last descending and then
    ''' first ascending.</para></ul></param>
    ''' <param name="aspParams">Set of parameters to match with <b>AND</b>.
    ''' This is an array of <c>SqlClient.SqlParmeter</c> instances.
    ''' <example>Find with a single match:<code>
    ''' loadedData = GetDataTable( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    '''     new SqlClient.SqlParameter("@fldDescription", "kg") _
    ''' )</code>
    ''' Find with multiple match:<code>
    ''' loadedData = GetDataTable( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    '''     new SqlClient.SqlParameter("@fldUserName", "Peter"), _
    '''     new SqlClient.SqlParameter("@fldLastName", "Jones") _
    ''' )</code></example></param>
    ''' <return>A populated instance of type <see cref="clsDtTRANSACTIONSTATE"/> 
    ''' populated with matching records.</return>
    ''' <remarks>If no records are found then an empty <c>DataTable</c> is returned. On
    ''' error an <see cref="ApplicationException"/> is thrown.</remarks>
    Friend Overloads Shared Function GetDataTableSort( _
        ByVal strOrderBy As String, _
        ByVal scConnection As SqlClient.SqlConnection, _
        ByVal stTransaction As SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
        As clsDtTRANSACTIONSTATE

        Dim dtData As clsDtTRANSACTIONSTATE

        Using LogTrace As New TraceObject

            Try
                Dim astrWhere As New Generic.List(Of String)
                Dim strSQL As String

                strSQL = "SELECT " _
                      & "[fldTransactionStateID], " _
                      & "[fldTransactionStateDescription], " _
                      & "[fldTransactionStateActive] " _
                      & "FROM [TRANSACTIONSTATE]"

                ' Equality only. The names become column names exactly as in the other overloads.
                For Each parm As SqlClient.SqlParameter In aspParams
                    If Not parm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing " _
                        & "leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    astrWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"}) _
                            & "] = " & parm.ParameterName)
                Next

                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                ' ORDER BY must come after WHERE in SQL, so this append has to stay after the
                ' filter is added. Example result: "... WHERE [fldTransactionStateActive] =
                ' @fldTransactionStateActive ORDER BY fldTransactionStateID".
                strSQL &= " ORDER BY " & strOrderBy

                Using scmSelect As _
                        New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmSelect.CommandTimeout = 5

                    ' The parameter instances cannot be shared with another command's collection
                    ' at the same time.
                    scmSelect.Parameters.AddRange(aspParams)

                    Using sdaAdapter As _
                            New SqlClient.SqlDataAdapter(scmSelect)

                        ' An empty table is returned when nothing matches.
                        dtData = New clsDtTRANSACTIONSTATE
                        sdaAdapter.Fill(dtData)

                    End Using
                End Using
            Catch exTortoiseCvsSucks As Threading.ThreadAbortException
                LogTrace.Exception(exTortoiseCvsSucks)
                Throw
            Catch exError As Exception
                LogTrace.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: " _
                         & "Error retrieving data from table " _
                         & """TRANSACTIONSTATE"": " & exError.Message, exError)
            End Try
        End Using

        Return dtData
    End Function

    ''' <summary>
    ''' This can be used with MyBase on a inherited class to find all
    ''' records matching specified criteria (as name value pair parameters).
    ''' </summary>
    ''' <param name="scConnection">Connection to use to lookup record.
    ''' This is an <c>SqlClient.SqlConnection</c> instance.</param>
    ''' <param name="stTransaction">Transaction to use to lookup record.
    ''' This is an <c>SqlClient.SqlTransaction</c> instance.</param>
    ''' <param name="aspParams">Set of parameters to match with <b>AND</b>.
    ''' This is an array of <c>SqlClient.SqlParmeter</c> instances.
    ''' <example>Find with a single match:<code>
    ''' loadedData = GetDataTable( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    '''     new SqlClient.SqlParameter("@fldDescription", "kg") _
    ''' )</code>
    ''' Find with multiple match:<code>
    ''' loadedData = GetDataTable( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    '''     new SqlClient.SqlParameter("@fldUserName", "Peter"), _
    '''     new SqlClient.SqlParameter("@fldLastName", "Jones") _
    ''' )</code></example></param>
    ''' <return>A populated instance of type <see cref="clsDtTRANSACTIONSTATE"/> 
    ''' populated with matching records.</return>
    ''' <remarks>If no records are found then an empty <c>DataTable</c> is returned. On
    ''' error an <see cref="ApplicationException"/> is thrown.</remarks>
    Friend Overloads Shared Function GetDataTableLike( _
        ByVal scConnection As SqlClient.SqlConnection, _
        ByVal stTransaction As SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
        As clsDtTRANSACTIONSTATE

        Dim dtData As clsDtTRANSACTIONSTATE

        Using LogTrace As New TraceObject

            Try
                Dim astrWhere As New Generic.List(Of String)
                Dim strSQL As String

                strSQL = "SELECT " _
                      & "[fldTransactionStateID], " _
                      & "[fldTransactionStateDescription], " _
                      & "[fldTransactionStateActive] " _
                      & "FROM [TRANSACTIONSTATE]"

                For Each parm As SqlClient.SqlParameter In aspParams
                    If Not parm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing " _
                        & "leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    ' String values use LIKE with wildcards supplied by the caller, for example
                    ' "%Void%". Other types use =.
                    If TypeOf parm.Value Is String Then
                        astrWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"}) _
                                & "] LIKE " & parm.ParameterName)
                    Else
                        astrWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"}) _
                             & "] = " & parm.ParameterName)
                    End If
                Next

                ' No parameters means every row is returned, unsorted.
                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                Using scmSelect As _
                        New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmSelect.CommandTimeout = 5

                    ' Each call needs newly created parameter instances.
                    scmSelect.Parameters.AddRange(aspParams)

                    Using sdaAdapter As _
                            New SqlClient.SqlDataAdapter(scmSelect)

                        ' An empty table is returned when nothing matches.
                        dtData = New clsDtTRANSACTIONSTATE
                        sdaAdapter.Fill(dtData)

                    End Using
                End Using
            Catch exTortoiseCvsSucks As Threading.ThreadAbortException
                LogTrace.Exception(exTortoiseCvsSucks)
                Throw
            Catch exError As Exception
                LogTrace.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: " _
                         & "Error retrieving data from table " _
                         & """TRANSACTIONSTATE"": " & exError.Message, exError)
            End Try
        End Using

        Return dtData
    End Function

    ''' <summary>
    ''' This can be used with MyBase on a inherited class to find all
    ''' records matching specified criteria (as name value pair parameters).
    ''' </summary>
    ''' <param name="scConnection">Connection to use to lookup record.
    ''' This is an <c>SqlClient.SqlConnection</c> instance.</param>
    ''' <param name="stTransaction">Transaction to use to lookup record.
    ''' This is an <c>SqlClient.SqlTransaction</c> instance.</param>
    ''' <param name="aspParams">Set of parameters to match with <b>AND</b>.
    ''' This is an array of <c>SqlClient.SqlParmeter</c> instances.
    ''' <example>Find with a single match:<code>
    ''' loadedData = GetDataTable( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    '''     new SqlClient.SqlParameter("@fldDescription", "kg") _
    ''' )</code>
    ''' Find with multiple match:<code>
    ''' loadedData = GetDataTable( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    '''     new SqlClient.SqlParameter("@fldUserName", "Peter"), _
    '''     new SqlClient.SqlParameter("@fldLastName", "Jones") _
    ''' )</code></example></param>
    ''' <return>A populated instance of type <see cref="clsDtTRANSACTIONSTATE"/> 
    ''' populated with matching records.</return>
    ''' <remarks>If no records are found then an empty <c>DataTable</c> is returned. On
    ''' error an <see cref="ApplicationException"/> is thrown.</remarks>
    Friend Overloads Shared Function GetDataTableLikeSort( _
        ByVal strOrderBy As String, _
        ByVal scConnection As SqlClient.SqlConnection, _
        ByVal stTransaction As SqlClient.SqlTransaction, _
        ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
        As clsDtTRANSACTIONSTATE

        Dim dtData As clsDtTRANSACTIONSTATE

        Using LogTrace As New TraceObject

            Try
                Dim astrWhere As New Generic.List(Of String)
                Dim strSQL As String

                strSQL = "SELECT " _
                      & "[fldTransactionStateID], " _
                      & "[fldTransactionStateDescription], " _
                      & "[fldTransactionStateActive] " _
                      & "FROM [TRANSACTIONSTATE]"

                For Each parm As SqlClient.SqlParameter In aspParams
                    If Not parm.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing " _
                        & "leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    ' String values use LIKE with wildcards supplied by the caller. Other types
                    ' use =.
                    If TypeOf parm.Value Is String Then
                        astrWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"}) _
                                & "] LIKE " & parm.ParameterName)
                    Else
                        astrWhere.Add("[" & parm.ParameterName.Trim(New Char() {"@"}) _
                             & "] = " & parm.ParameterName)
                    End If
                Next

                If astrWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
                End If

                ' Appended after the WHERE clause, because SQL requires that order. strOrderBy
                ' must be non-empty, or the query fails and is rethrown as ApplicationException.
                strSQL &= " ORDER BY " & strOrderBy

                Using scmSelect As _
                        New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmSelect.CommandTimeout = 5

                    ' Each call needs newly created parameter instances.
                    scmSelect.Parameters.AddRange(aspParams)

                    Using sdaAdapter As _
                            New SqlClient.SqlDataAdapter(scmSelect)

                        dtData = New clsDtTRANSACTIONSTATE
                        sdaAdapter.Fill(dtData)

                    End Using
                End Using
            Catch exTortoiseCvsSucks As Threading.ThreadAbortException
                LogTrace.Exception(exTortoiseCvsSucks)
                Throw
            Catch exError As Exception
                LogTrace.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: " _
                         & "Error retrieving data from table " _
                         & """TRANSACTIONSTATE"": " & exError.Message, exError)
            End Try
        End Using

        Return dtData
    End Function

    ''' <summary>
    ''' This can be used with MyBase on a inherited class to find all
    ''' records matching specified criteria (as name value pair parameters).
    ''' </summary>
    ''' <param name="scConnection">Connection to use to lookup record.
    ''' This is an <c>SqlClient.SqlConnection</c> instance.</param>
    ''' <param name="stTransaction">Transaction to use to lookup record.
    ''' This is an <c>SqlClient.SqlTransaction</c> instance.</param>
    ''' <param name="lngfldTransactionStateID">Value of <c>fldTransactionStateID</c>
    ''' used to find matching record.
    ''' <example>Find with a single match:<code>
    ''' loadedData = GetDataTable( _
    '''     loadedConnection, _
    '''     loadedTransaction, _
    ''' )</code></example></param>
    ''' <return>A populated instance of type <see cref="clsDtTRANSACTIONSTATE"/> 
    ''' populated with matching records.</return>
    ''' <remarks>If no records are found then an empty <c>DataTable</c> is returned. On
    ''' error an <see cref="ApplicationException"/> is thrown.</remarks>
    Friend Overloads Shared Function GetDataTable( _
        ByVal scConnection As SqlClient.SqlConnection, _
        ByVal stTransaction As SqlClient.SqlTransaction, _
        ByVal lngfldTransactionStateID As Long) _
        As clsDtTRANSACTIONSTATE

        Dim dtData As clsDtTRANSACTIONSTATE

        Using LogTrace As New TraceObject

            Try
                Dim strSQL As String

                ' The ID is sent as a parameter. The table holds every row with that ID, so it has
                ' zero rows when the ID is absent.
                strSQL = "SELECT " _
                      & "[fldTransactionStateID], " _
                      & "[fldTransactionStateDescription], " _
                      & "[fldTransactionStateActive] " _
                      & "FROM [TRANSACTIONSTATE] " _
                      & "WHERE [fldTransactionStateID] = @fldTransactionStateID"

                Using scmSelect As _
                        New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scmSelect.CommandTimeout = 5

                    ' AddWithValue infers bigint from the Long.
                    scmSelect.Parameters.AddWithValue( _
                            "@fldTransactionStateID", lngfldTransactionStateID)

                    Using sdaAdapter As _
                            New SqlClient.SqlDataAdapter(scmSelect)

                        ' Not disposed here, so the table stays usable by the caller. It is empty
                        ' rather than Nothing when the ID is not found.
                        dtData = New clsDtTRANSACTIONSTATE
                        sdaAdapter.Fill(dtData)
                    End Using
                End Using
            Catch exTortoiseCvsSucks As Threading.ThreadAbortException
                LogTrace.Exception(exTortoiseCvsSucks)
                Throw
            Catch exError As Exception
                LogTrace.Exception(exError)
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: " _
                        & "Error retrieving data from table " _
                        & """TRANSACTIONSTATE"": " & exError.Message, exError)
            End Try
        End Using

        Return dtData
    End Function

#End Region

End Class
