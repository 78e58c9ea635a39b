' Builds and runs SELECT statements over the PosLoyaltyAppFiles table, using a connection and
' transaction that the caller supplies. It returns the rows either as a clsDtPosLoyaltyAppFiles
' table or inside a clsDsPosLoyaltyAppFiles set. A filter takes one of three forms: none, a Guid
' matched against PosLoyaltyAppFileID, or a list of SqlParameter objects. In that list each
' parameter name also gives the column, conditions are joined with AND, and the Like variants
' compare string values with LIKE. Every Sort variant passes its ORDER BY text through
' ValidateOrderBy before adding it. Every query method follows the same pattern: trace object,
' 60-second command and adapter Fill, with any failure other than a thread abort rewrapped as an
' ApplicationException.
Partial Public NotInheritable Class clsDbPosLoyaltyAppFiles

    ' -------------------------------------------------------------------------
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction) _
            As clsDtPosLoyaltyAppFiles

        ' Unfiltered read of every row, ordered by the checked sort text. The trace object is
        ' disposed on every way out of the method, including both rethrows below.
        Using objTrace As New TraceObject

            Dim dtData As clsDtPosLoyaltyAppFiles

            Try
                ' ValidateOrderBy runs inside the Try, so the caller sees a rejected sort string
                ' as an ApplicationException that wraps its ArgumentException, not as the
                ' ArgumentException itself. When strOrderBy is Nothing, the statement ends in
                ' ORDER BY (SELECT NULL).
                Dim strSQL As String = _
                    "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
                        "FROM [PosLoyaltyAppFiles]" & _
                        " ORDER BY " & ValidateOrderBy(strOrderBy)

                ' Passing stTransaction enlists the command in the caller's transaction. SqlClient
                ' requires this to be the connection's pending local transaction whenever one is
                ' open, and accepts Nothing only when none is.
                Using cmdSelect As New SqlClient.SqlCommand( _
                        strSQL, scConnection, stTransaction)

                    ' Doubles the SqlCommand default of 30 seconds. A timeout raises a
                    ' SqlException, which the general catch below wraps.
                    cmdSelect.CommandTimeout = 60  ' seconds

                    Using adData As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtData = New clsDtPosLoyaltyAppFiles
                        ' Fill opens the connection itself if it is closed and closes it again
                        ' afterwards, and leaves an already open connection open. Rows go into the
                        ' typed table created on the line above.
                        adData.Fill(dtData)
                    End Using  ' adData
                End Using  ' cmdSelect

            Catch exThreadAbort As Threading.ThreadAbortException
                ' A thread abort is traced and then rethrown unchanged with a bare Throw, which
                ' keeps its type and stack trace instead of folding it into the
                ' ApplicationException below.
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every other failure is wrapped with the table name and the original message, and
                ' the original stays reachable through InnerException. This covers SQL errors,
                ' timeouts and the ArgumentException from ValidateOrderBy.
                Throw New ApplicationException( _
                    "clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data" & _
                    " from table " & """" & "PosLoyaltyAppFiles" & """" & ": " & _
                    ex.Message, ex)

            End Try

            ' Both catch blocks end in a throw, so this line is reached only after Fill has run on
            ' a freshly assigned dtData.
            Return dtData

        End Using 'objTrace

    End Function  ' GetDataTableSort


    ' -------------------------------------------------------------------------
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDtPosLoyaltyAppFiles

        ' Filters by any set of columns through parameters the caller builds. Each parameter name,
        ' minus its '@', becomes the column it is compared against, all conditions are joined with
        ' AND, and passing no parameters returns the whole table.
        Using objTrace As New TraceObject

            Dim dtData As clsDtPosLoyaltyAppFiles

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = _
                    "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                ' Only parameter names shape the statement text. Values travel solely inside the
                ' parameter objects and are never spliced into the SQL string.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' A name without a leading '@' is rejected before any SQL runs. The throw
                    ' happens inside the Try, so the caller receives it wrapped in a second
                    ' ApplicationException by the catch below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'." & _
                            " Parameter: " & spParam.ParameterName)
                    End If  ' If Not spParam.ParameterName.StartsWith("@")

                    ' Trim removes '@' from both ends of the name, so '@FileName' yields
                    ' '[FileName] = @FileName'. The bracketed name must be a real column of
                    ' PosLoyaltyAppFiles, or the server rejects the statement when Fill runs.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & _
                        "] = " & spParam.ParameterName)
                Next  ' spParam

                If lstWhere.Count > 0 Then
                    ' Example: parameters @FileName and @PosLoyaltyAppFileID produce ' WHERE
                    ' [FileName] = @FileName AND [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID'. A
                    ' DBNull value compared with '=' matches no rows under SQL Server's default
                    ' ANSI_NULLS setting.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If  ' If lstWhere.Count > 0

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60  ' seconds
                    ' Attaching the same objects that named the columns is what binds each @name
                    ' in the WHERE text to its value. Their order in the array does not matter,
                    ' because SqlClient binds text-command parameters by name.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtData = New clsDtPosLoyaltyAppFiles
                        adData.Fill(dtData)
                    End Using  ' adData
                End Using  ' cmdSelect

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data" & _
                    " from table " & """" & "PosLoyaltyAppFiles" _
                    & """" & ": " & ex.Message, ex)
            End Try

            Return dtData

        End Using 'objTrace


    End Function  ' GetDataTable


    ' -------------------------------------------------------------------------
    Friend Shared Function GetDataTableSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDtPosLoyaltyAppFiles

        ' Applies the same parameter filter as the unsorted overload, then the checked ORDER BY. A
        ' caller passing no parameters gets every row, sorted.
        Using objTrace As New TraceObject

            Dim dtData As clsDtPosLoyaltyAppFiles

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = _
                    "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'." & _
                            " Parameter: " & spParam.ParameterName)
                    End If  ' If Not spParam.ParameterName.StartsWith("@")

                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & _
                        "] = " & spParam.ParameterName)
                Next  ' spParam

                ' An empty list adds no WHERE keyword at all, which keeps the statement valid when
                ' the ParamArray is empty.
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If  ' If lstWhere.Count > 0

                ' ORDER BY is appended only after the WHERE clause is complete, because SQL
                ' requires it to follow WHERE. Adding it before the filter loop would produce a
                ' statement that fails to parse.
                strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60  ' seconds
                    ' Every @name written into the WHERE text has its parameter in this same
                    ' array, so no placeholder is left unbound.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtData = New clsDtPosLoyaltyAppFiles
                        adData.Fill(dtData)
                    End Using  ' adData
                End Using  ' cmdSelect

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data" & _
                    " from table " & """" & "PosLoyaltyAppFiles" _
                    & """" & ": " & ex.Message, ex)
            End Try

            Return dtData

        End Using 'objTrace


    End Function  ' GetDataTableSort


    ' -------------------------------------------------------------------------
    Friend Shared Function GetDataTableLike( _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDtPosLoyaltyAppFiles

        ' Works like the parameter filter above, except that string values are compared with LIKE,
        ' so callers can put SQL wildcards such as % and _ in the value. Values that are not
        ' strings still use '='.
        Using objTrace As New TraceObject

            Dim dtData As clsDtPosLoyaltyAppFiles

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = _
                    "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'." & _
                            " Parameter: " & spParam.ParameterName)
                    End If  ' If Not spParam.ParameterName.StartsWith("@")

                    ' The test looks at the runtime type of Value, not at SqlDbType. A string
                    ' Value uses LIKE whatever type the parameter declares, while a Value of
                    ' Nothing or DBNull is not a String and takes the '=' branch.
                    If TypeOf spParam.Value Is String Then
                        ' Example: @FileName with value 'img%' yields '[FileName] LIKE @FileName',
                        ' which matches every file name that starts with img. A value with no
                        ' wildcard characters must match the whole column text.
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & _
                            "] LIKE " & spParam.ParameterName)
                    Else
                        ' Any value that is not a String, such as a Guid for PosLoyaltyAppFileID,
                        ' takes this exact-match branch.
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & _
                            "] = " & spParam.ParameterName)
                    End If  ' If TypeOf spParam.Value Is String
                Next  ' spParam

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If  ' If lstWhere.Count > 0

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60  ' seconds
                    ' Values reach the server only through these parameters, so a wildcard inside
                    ' a value is read as a pattern by LIKE and never as SQL syntax.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtData = New clsDtPosLoyaltyAppFiles
                        adData.Fill(dtData)
                    End Using  ' adData
                End Using  ' cmdSelect

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data" & _
                    " from table " & """" & "PosLoyaltyAppFiles" & _
                    """" & ": " & ex.Message, ex)
            End Try

            Return dtData

        End Using 'objTrace


    End Function  ' GetDataTableLike


    ' -------------------------------------------------------------------------
    Friend Shared Function GetDataTableLikeSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDtPosLoyaltyAppFiles

        ' Combines the LIKE-capable filter with the checked ORDER BY. The clause order is fixed as
        ' SELECT, then WHERE, then ORDER BY.
        Using objTrace As New TraceObject

            Dim dtData As clsDtPosLoyaltyAppFiles

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = _
                    "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'." & _
                            " Parameter: " & spParam.ParameterName)
                    End If  ' If Not spParam.ParameterName.StartsWith("@")

                    ' Trace: @FileName = '%.zip' plus @PosLoyaltyAppFileID holding a Guid gives
                    ' '[FileName] LIKE @FileName' and '[PosLoyaltyAppFileID] =
                    ' @PosLoyaltyAppFileID', which are joined with AND below.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & _
                            "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & _
                            "] = " & spParam.ParameterName)
                    End If  ' If TypeOf spParam.Value Is String
                Next  ' spParam

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If  ' If lstWhere.Count > 0

                ' Sort validation runs after the filter loop. When both the parameter names and
                ' the sort text are bad, the missing '@' is the error reported.
                strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60  ' seconds
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtData = New clsDtPosLoyaltyAppFiles
                        adData.Fill(dtData)
                    End Using  ' adData
                End Using  ' cmdSelect

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data" & _
                    " from table " & """" & "PosLoyaltyAppFiles" & _
                    """" & ": " & ex.Message, ex)
            End Try

            Return dtData

        End Using 'objTrace


    End Function  ' GetDataTableLikeSort


    ' -------------------------------------------------------------------------
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal guidPosLoyaltyAppFileID As System.Guid) _
            As clsDtPosLoyaltyAppFiles

        ' Reads the rows whose PosLoyaltyAppFileID equals the given Guid. When no row matches, the
        ' result is an empty table rather than Nothing, because the table is created before Fill.
        Using objTrace As New TraceObject

            Dim dtData As clsDtPosLoyaltyAppFiles

            Try
                ' The column and parameter names are fixed in this text, so, unlike the ParamArray
                ' overloads, there is no '@' check or name-to-column mapping that can fail.
                Dim strSQL As String = _
                    "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
                        "FROM [PosLoyaltyAppFiles] " & _
                        "WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"

                Using cmdSelect As New SqlClient.SqlCommand( _
                        strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60  ' seconds
                    ' AddWithValue infers the SQL type from the Guid argument, giving a
                    ' uniqueidentifier parameter that matches the single placeholder in the
                    ' statement.
                    cmdSelect.Parameters.AddWithValue("@PosLoyaltyAppFileID", _
                        guidPosLoyaltyAppFileID)

                    Using adData As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtData = New clsDtPosLoyaltyAppFiles
                        adData.Fill(dtData)
                    End Using  ' adData
                End Using  ' cmdSelect

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data" & _
                    " from table " & """" & "PosLoyaltyAppFiles" & _
                    """" & ": " & ex.Message, ex)
            End Try

            Return dtData

        End Using 'objTrace


    End Function  ' GetDataTable


    ' -------------------------------------------------------------------------
    Friend Shared Function GetDataTableSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal guidPosLoyaltyAppFileID As System.Guid) _
            As clsDtPosLoyaltyAppFiles

        ' Adds the checked ORDER BY to the Guid filter, giving 'WHERE [PosLoyaltyAppFileID] =
        ' @PosLoyaltyAppFileID ORDER BY ...' in one statement.
        Using objTrace As New TraceObject

            Dim dtData As clsDtPosLoyaltyAppFiles

            Try
                ' The sort text is validated while the string is being built, before the command
                ' is created, so a rejected sort never reaches the server.
                Dim strSQL As String = _
                    "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
                        "FROM [PosLoyaltyAppFiles] " & _
                        "WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID" & _
                        " ORDER BY " & ValidateOrderBy(strOrderBy)

                Using cmdSelect As New SqlClient.SqlCommand( _
                        strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60  ' seconds
                    cmdSelect.Parameters.AddWithValue("@PosLoyaltyAppFileID", _
                        guidPosLoyaltyAppFileID)

                    Using adData As New SqlClient.SqlDataAdapter(cmdSelect)
                        dtData = New clsDtPosLoyaltyAppFiles
                        adData.Fill(dtData)
                    End Using  ' adData
                End Using  ' cmdSelect

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data" & _
                    " from table " & """" & "PosLoyaltyAppFiles" & _
                    """" & ": " & ex.Message, ex)
            End Try

            Return dtData

        End Using 'objTrace


    End Function  ' GetDataTableSort


    ' -------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction) _
            As clsDsPosLoyaltyAppFiles

        ' Returns every row of the table inside a typed clsDsPosLoyaltyAppFiles set rather than a
        ' bare table, with no filter and no sort.
        Using objTrace As New TraceObject

            Dim setData As clsDsPosLoyaltyAppFiles

            Try
                Dim strSQL As String = _
                    "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
                        "FROM [PosLoyaltyAppFiles]"

                Using cmdSelect As New SqlClient.SqlCommand( _
                        strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60  ' seconds

                    Using adData As New SqlClient.SqlDataAdapter(cmdSelect)
                        setData = New clsDsPosLoyaltyAppFiles
                        ' Filling with a table name maps the result into the set's table called
                        ' PosLoyaltyAppFiles, and the adapter adds a table of that name if the set
                        ' lacks one. Callers read the rows from that table of the returned set.
                        adData.Fill(setData, "PosLoyaltyAppFiles")
                    End Using  ' adData
                End Using  ' cmdSelect

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' All DataSet methods use the GetDataSet prefix in their wrapped message, and all
                ' DataTable methods use GetDataTable, so the text shows which family failed but
                ' not which overload.
                Throw New ApplicationException( _
                    "clsDbPosLoyaltyAppFiles.GetDataSet: Error" & _
                    " retrieving data from table " & """" & "PosLoyaltyAppFiles" & """" & ": " & _
                    ex.Message, ex)
            End Try

            Return setData

        End Using 'objTrace


    End Function  ' GetDataSet


    ' -------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction) _
            As clsDsPosLoyaltyAppFiles

        ' Returns all rows inside a typed set, sorted by the checked ORDER BY text.
        Using objTrace As New TraceObject

            Dim setData As clsDsPosLoyaltyAppFiles

            Try
                ' With strOrderBy set to Nothing, the full statement becomes 'SELECT ... FROM
                ' [PosLoyaltyAppFiles] ORDER BY (SELECT NULL)'.
                Dim strSQL As String = _
                    "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] " & _
                        "FROM [PosLoyaltyAppFiles]" & _
                        " ORDER BY " & ValidateOrderBy(strOrderBy)

                Using cmdSelect As New SqlClient.SqlCommand( _
                        strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60  ' seconds

                    Using adData As New SqlClient.SqlDataAdapter(cmdSelect)
                        setData = New clsDsPosLoyaltyAppFiles
                        ' The set's PosLoyaltyAppFiles table receives the rows in the order the
                        ' server returned them, so the sort survives into the set.
                        adData.Fill(setData, "PosLoyaltyAppFiles")
                    End Using  ' adData
                End Using  ' cmdSelect

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbPosLoyaltyAppFiles.GetDataSet: Error" & _
                    " retrieving data from table " & """" & "PosLoyaltyAppFiles" & """" & ": " & _
                    ex.Message, ex)
            End Try

            Return setData

        End Using 'objTrace


    End Function  ' GetDataSetSort


    ' -------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDsPosLoyaltyAppFiles

        ' Typed-set counterpart of the parameter-filtered GetDataTable. It applies the same '@'
        ' check, the same column mapping and the same AND join, and places the rows in the set's
        ' PosLoyaltyAppFiles table.
        Using objTrace As New TraceObject

            Dim setData As clsDsPosLoyaltyAppFiles

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = _
                    "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'." & _
                            " Parameter: " & spParam.ParameterName)
                    End If  ' If Not spParam.ParameterName.StartsWith("@")

                    ' The bracketed column name is the only part of a parameter that enters the
                    ' SQL text.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & _
                        "] = " & spParam.ParameterName)
                Next  ' spParam

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If  ' If lstWhere.Count > 0

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60  ' seconds
                    ' Parameters are attached after the statement text is final, so every @name in
                    ' the WHERE clause must have its object in this same array.
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlClient.SqlDataAdapter(cmdSelect)
                        setData = New clsDsPosLoyaltyAppFiles
                        adData.Fill(setData, "PosLoyaltyAppFiles")
                    End Using  ' adData
                End Using  ' cmdSelect

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbPosLoyaltyAppFiles.GetDataSet: Error" & _
                    " retrieving data from table " & """" & "PosLoyaltyAppFiles" & """" & ": " & _
                    ex.Message, ex)
            End Try

            Return setData

        End Using 'objTrace


    End Function  ' GetDataSet


    ' -------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDsPosLoyaltyAppFiles

        ' Applies the parameter filter, then ORDER BY, and returns the rows in a typed set. With
        ' no parameters the statement matches the one GetDataSetSort builds without a ParamArray.
        Using objTrace As New TraceObject

            Dim setData As clsDsPosLoyaltyAppFiles

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = _
                    "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'." & _
                            " Parameter: " & spParam.ParameterName)
                    End If  ' If Not spParam.ParameterName.StartsWith("@")

                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & _
                        "] = " & spParam.ParameterName)
                Next  ' spParam

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If  ' If lstWhere.Count > 0

                ' Trace: @FileName = 'a.bin' and a sort text the pattern accepts, such as
                ' FileName, give '... WHERE [FileName] = @FileName ORDER BY FileName'.
                strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60  ' seconds
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlClient.SqlDataAdapter(cmdSelect)
                        setData = New clsDsPosLoyaltyAppFiles
                        adData.Fill(setData, "PosLoyaltyAppFiles")
                    End Using  ' adData
                End Using  ' cmdSelect

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbPosLoyaltyAppFiles.GetDataSet: Error" & _
                    " retrieving data from table " & """" & "PosLoyaltyAppFiles" & """" & ": " & _
                    ex.Message, ex)
            End Try

            Return setData

        End Using 'objTrace


    End Function  ' GetDataSetSort


    ' -------------------------------------------------------------------------
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDsPosLoyaltyAppFiles

        ' Typed-set version of GetDataTableLike: string values are compared with LIKE and all
        ' other values with '='.
        Using objTrace As New TraceObject

            Dim setData As clsDsPosLoyaltyAppFiles

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = _
                    "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'." & _
                            " Parameter: " & spParam.ParameterName)
                    End If  ' If Not spParam.ParameterName.StartsWith("@")

                    ' Wildcard characters in a string value are not escaped here. A literal % or _
                    ' in a file name must be escaped by the caller, for example as [%] or [_].
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & _
                            "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & _
                            "] = " & spParam.ParameterName)
                    End If  ' If TypeOf spParam.Value Is String
                Next  ' spParam

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If  ' If lstWhere.Count > 0

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60  ' seconds
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlClient.SqlDataAdapter(cmdSelect)
                        setData = New clsDsPosLoyaltyAppFiles
                        adData.Fill(setData, "PosLoyaltyAppFiles")
                    End Using  ' adData
                End Using  ' cmdSelect

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException( _
                     "clsDbPosLoyaltyAppFiles.GetDataSet: Error" & _
                     " retrieving data from table " & """" & "PosLoyaltyAppFiles" & """" & ": " & _
                     ex.Message, ex)
            End Try

            Return setData

        End Using 'objTrace


    End Function  ' GetDataSetLike


    ' -------------------------------------------------------------------------
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
            ByVal scConnection As SqlClient.SqlConnection, _
            ByVal stTransaction As SqlClient.SqlTransaction, _
            ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
            As clsDsPosLoyaltyAppFiles

        ' Combines the LIKE-capable filter with the checked ORDER BY and returns the rows in a
        ' typed set. This is the most general query in the class.
        Using objTrace As New TraceObject

            Dim setData As clsDsPosLoyaltyAppFiles

            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String = _
                    "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'." & _
                            " Parameter: " & spParam.ParameterName)
                    End If  ' If Not spParam.ParameterName.StartsWith("@")

                    ' The choice between LIKE and '=' is made per parameter, so one call can mix
                    ' pattern matches on text columns with exact matches on the others.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & _
                            "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & _
                            "] = " & spParam.ParameterName)
                    End If  ' If TypeOf spParam.Value Is String
                Next  ' spParam

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If  ' If lstWhere.Count > 0

                ' Sort validation again runs after the filter loop and inside the Try, so either
                ' kind of bad input reaches the caller as an ApplicationException.
                strSQL &= " ORDER BY " & ValidateOrderBy(strOrderBy)

                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    cmdSelect.CommandTimeout = 60  ' seconds
                    cmdSelect.Parameters.AddRange(aspParams)

                    Using adData As New SqlClient.SqlDataAdapter(cmdSelect)
                        setData = New clsDsPosLoyaltyAppFiles
                        adData.Fill(setData, "PosLoyaltyAppFiles")
                    End Using  ' adData
                End Using  ' cmdSelect

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbPosLoyaltyAppFiles.GetDataSet: Error" & _
                    " retrieving data from table " & """" & "PosLoyaltyAppFiles" & """" & ": " & _
                    ex.Message, ex)
            End Try

            Return setData

        End Using 'objTrace


    End Function  ' GetDataSetLikeSort


    ' -------------------------------------------------------------------------
    Private Shared Function ValidateOrderBy(ByVal strOrderBy As String) As String

        ' Checks and normalises the sort text that every Sort method splices into its statement.
        ' Nothing skips the pattern test, while any other string, empty included, must match
        ' g_strOrderByListPattern or an ArgumentException is thrown. Whatever the pattern accepts
        ' goes into the statement unchanged, so the pattern alone decides what callers can place
        ' after ORDER BY.
        If strOrderBy IsNot Nothing AndAlso _
                Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' The rejected text is echoed in this message, and the callers' catch blocks copy it
            ' into their ApplicationException message as well.
            Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
        End If  ' If strOrderBy IsNot Nothing ...

        ' With no sort text, a constant sort key keeps the statement valid and leaves the row
        ' order unspecified.
        If strOrderBy Is Nothing OrElse strOrderBy.Trim().Length = 0 Then
            ' Reached for Nothing, and for empty or all-whitespace text only when the pattern
            ' accepted it. An accepted '   ', for instance, becomes ORDER BY (SELECT NULL) in the
            ' caller's statement.
            Return "(SELECT NULL)"
        End If  ' If strOrderBy Is Nothing ...

        ' Other accepted text is returned as given, with no trimming, quoting or bracketing added.
        Return strOrderBy

    End Function  ' ValidateOrderBy


End Class  ' clsDbPosLoyaltyAppFiles
