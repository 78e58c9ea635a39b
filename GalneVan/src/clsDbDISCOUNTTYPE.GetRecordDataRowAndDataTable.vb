Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbDISCOUNTTYPE

#Region " Methods "

    ' *******************************************************************************************************************
    ' GetDataSetSort()
    '
    ' Retrieve data from the source (i.e. a database) and place into a strongly typed DataSet. Returns a reference to 
    ' the DataSet.
    '
    ' Arguments: strOrderBy         - SQL ORDER BY clause, without the actual words "ORDER BY" (note: if you want to ORDER 
    '                                 BY just one field you can just pass in the field name).
    '            scConnection       - Connection object
    '            lngfldDiscountTypeID -  
    ' *******************************************************************************************************************
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldDiscountTypeID As Long) As clsDsDISCOUNTTYPE
        ' Returns only the rows whose fldDiscountTypeID equals lngfldDiscountTypeID, sorted by
        ' strOrderBy. The query runs with no transaction, so it cannot be used on a connection
        ' that has a pending local transaction; SqlClient rejects such a command. If the
        ' connection is closed, Fill opens it and closes it again afterwards; if it is open, Fill
        ' leaves it open. The command gives up after 5 seconds, and that timeout surfaces as the
        ' wrapped ApplicationException below.
        Using objTrace As New TraceObject
            ' Only assigned inside the Try, and every failure path throws, so the Return below
            ' never sees an unassigned value.
            Dim dsDISCOUNTTYPE As clsDsDISCOUNTTYPE                      ' DataSet that will hold the data

            ' Attempt to retrieve from data source
            Try
                Dim strSQL As String                               ' SQL string

                ' Only allow column names, brackets, sort modifiers and commas in the sort clause
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then
                    ' strOrderBy is pasted into the SQL text, so only a comma-separated list of
                    ' column names, each plain or bracketed, optionally dotted and followed by ASC
                    ' or DESC, gets through. "[fldDiscountTypeDescription] DESC, [fldDiscountTypeID]"
                    ' passes, while anything else, such as a quote, semicolon, dash, parenthesis or
                    ' further word, fails. An empty string also fails because the pattern needs at
                    ' least one column name, and Nothing makes IsMatch throw. Both cases end up as
                    ' the wrapped ApplicationException below, not as this ArgumentException.
                    Throw New ArgumentException("Invalid sort order: " & strOrderBy)
                End If

                ' SQL string
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] " &
                         "FROM [DISCOUNTTYPE] " &
                         "WHERE [fldDiscountTypeID] = @fldDiscountTypeID " &
                         "ORDER BY " & strOrderBy

                ' Using...
                ' command to retrieve data from the database
                Using scCommand = New SqlCommand(strSQL, scConnection)

                    ' Set the command time out.
                    scCommand.CommandTimeout = 5

                    ' Build parameter
                    scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                    ' ... attach the command to the adapter
                    Using daDISCOUNTTYPE As New SqlDataAdapter(scCommand)

                        ' ... create a DataSet object
                        dsDISCOUNTTYPE = New clsDsDISCOUNTTYPE

                        ' ... and open the contents of the table into the DataSet object, using the adapter
                        daDISCOUNTTYPE.Fill(dsDISCOUNTTYPE, "DISCOUNTTYPE")
                    End Using
                End Using

            Catch thredEx As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown unchanged, keeping its type. The general
                ' handler below would otherwise wrap it in an ApplicationException.
                objTrace.Exception(thredEx)   ' Trace the Thread.Abort and pass it on
                Throw

            Catch excError As Exception
                ' Exception: trace, build user friendly message and throw
                objTrace.Exception(excError)
                ' Every other failure, including the sort-clause check and SQL errors, reaches the
                ' caller as an ApplicationException. The original exception is kept as
                ' InnerException and its message is appended.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & excError.Message, excError)
            End Try

            ' Return the results
            Return dsDISCOUNTTYPE

        End Using

    End Function


    ' *******************************************************************************************************************
    ' GetRecord()
    '
    ' Retrieve data from the source (i.e. a database) and place into a strongly typed DataSet. Returns a reference to 
    ' the DataSet.
    '
    ' Arguments: scConnection       - Connection object
    '            lngfldDiscountTypeID -  
    ' *******************************************************************************************************************
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldDiscountTypeID As Long) As clsDsDISCOUNTTYPE
        ' Fetches the rows for one fldDiscountTypeID, with no sort and no transaction argument.
        ' The result is a DataSet whose table may be empty when no row matches; an empty table is
        ' not an error.
        Using objTrace As New TraceObject
            Dim dsDISCOUNTTYPE As clsDsDISCOUNTTYPE                      ' DataSet that will hold the data

            ' Attempt to retrieve from data source
            Try
                Dim strSQL As String                               ' SQL string

                ' SQL string
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] " &
                         "FROM [DISCOUNTTYPE] " &
                         "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                ' Using...
                ' command to retrieve data from the database
                Using scCommand = New SqlCommand(strSQL, scConnection)

                    ' Set the command time out.
                    scCommand.CommandTimeout = 5

                    ' Build parameter
                    scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                    ' ... attach the command to the adapter
                    Using daDISCOUNTTYPE As New SqlDataAdapter(scCommand)

                        ' ... create a DataSet object
                        dsDISCOUNTTYPE = New clsDsDISCOUNTTYPE

                        ' ... and open the contents of the table into the DataSet object, using the adapter
                        daDISCOUNTTYPE.Fill(dsDISCOUNTTYPE, "DISCOUNTTYPE")
                    End Using
                End Using

            Catch thredEx As Threading.ThreadAbortException
                objTrace.Exception(thredEx)   ' Trace the Thread.Abort and pass it on
                Throw

            Catch excError As Exception
                ' Exception: trace, build user friendly message and throw
                objTrace.Exception(excError)
                ' The wrapping prefix names GetRecord, so a traced message identifies which lookup
                ' failed but not which overload.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetRecord: Error retrieving data from table ""DISCOUNTTYPE"": " & excError.Message, excError)
            End Try

            ' Return the results
            Return dsDISCOUNTTYPE

        End Using

    End Function


    ' *******************************************************************************************************************
    ' GetRecord(by parameters)
    '
    ' Retrieve data from the source (i.e. a database) and place into a strongly typed DataSet. Returns a reference to 
    ' the DataSet.
    '
    ' Argument strings are built in the following format: -
    ' OrderBy   Text format build as "ColumnName1 Modifier, ColumnName2 Modifier" where Modifier is DESC (descending) or ASC (ascending), 
    '           for example this will sort in ascending order for ID column, and for Name column in descending order:
    '           strOrderBy = "[ID] ASC, [Name] DESC"
    ' Params    SqlParameter format build as "ColumnName1 = @ParameterName1 AND ColumnName2 = @ParameterName2...", 
    '           for example this will filter on a specific ID and name
    '           strFilterBy = "[ID] = @ID AND [Name] = @Name"
    '           It is then followed by the values for each @ParameterName like this
    '           sqlCommand.Parameters.AddWithValue("@ParameterName", ParameterValue) 
    ' *******************************************************************************************************************
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTTYPE
        ' Builds an equality filter from the parameters themselves. Each parameter name, minus its
        ' "@", must be a DISCOUNTTYPE column name, so "@fldDiscountTypeActive" filters on
        ' [fldDiscountTypeActive]. Conditions are ANDed in the order given, and there is no ORDER
        ' BY.
        Using objTrace As New TraceObject
            Dim dsDISCOUNTTYPE As clsDsDISCOUNTTYPE                      ' DataSet that will hold the data

            ' Attempt to retrieve from data source
            Try
                Dim strSQL As String                                    ' SQL string
                ' For example "@fldDiscountTypeID" yields "[fldDiscountTypeID] =
                ' @fldDiscountTypeID", so the same name serves as both column and placeholder.
                Dim liParams As New Generic.List(Of String)             ' List of filter parameter strings - each item is a filter pair (e.g. "[ID]=@ID").
                Dim pPara As SqlParameter

                ' Start off the SQL
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] " &
                         "FROM [DISCOUNTTYPE]"

                ' Build to filter string
                For Each pPara In aspParams

                    ' Check for "@"
                    If Not pPara.ParameterName.StartsWith("@") Then
                        ' The leading "@" is required because the name is used as the SQL
                        ' placeholder as well as the column. Trim("@"c) strips every "@" from both
                        ' ends, so "@@fldDiscountTypeID" still maps to [fldDiscountTypeID]. A name
                        ' that matches no column gets through here and fails at the server
                        ' instead.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pPara.ParameterName)
                    End If

                    ' Add the filter
                    liParams.Add("[" & pPara.ParameterName.Trim("@"c) & "] = " & pPara.ParameterName)
                Next

                ' With no parameters no WHERE is added and every row of DISCOUNTTYPE is returned.
                ' A parameter whose Value is DBNull produces "= @name", which matches no rows
                ' under the default ANSI_NULLS setting.
                If liParams.Count > 0 Then
                    ' For two parameters the result is " WHERE [fldDiscountTypeActive] =
                    ' @fldDiscountTypeActive AND [fldDiscountTypePercentage] =
                    ' @fldDiscountTypePercentage".
                    strSQL &= " WHERE " & Join(liParams.ToArray, " AND ")
                End If

                ' The caller's SqlParameter objects are attached to this command as they are. A
                ' SqlParameter can belong to only one SqlParameterCollection at a time, so passing
                ' the same objects into another call raises an error that is wrapped below.
                Using scCommand = New SqlCommand(strSQL, scConnection)

                    ' Set the command time out.
                    scCommand.CommandTimeout = 5

                    ' Add the params (easy for SQL, because it deals with both the filter and values)
                    scCommand.Parameters.AddRange(aspParams)

                    ' Do database retrieval
                    Using daDISCOUNTTYPE As New SqlDataAdapter(scCommand)
                        ' Fill(DataSet, "DISCOUNTTYPE") fills the DataSet table of that name. If
                        ' the typed DataSet had no table by that name, Fill would add a new
                        ' untyped one instead.
                        dsDISCOUNTTYPE = New clsDsDISCOUNTTYPE
                        daDISCOUNTTYPE.Fill(dsDISCOUNTTYPE, "DISCOUNTTYPE")
                    End Using
                End Using

            Catch thredEx As Threading.ThreadAbortException
                objTrace.Exception(thredEx)   ' Trace the Thread.Abort and pass it on
                Throw

            Catch excError As Exception
                ' Exception: trace, build user friendly message and throw
                objTrace.Exception(excError)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetRecord: Error retrieving data from table ""DISCOUNTTYPE"": " & excError.Message, excError)
            End Try

            ' Return the results
            Return dsDISCOUNTTYPE

        End Using

    End Function


    ' *******************************************************************************************************************
    ' GetRecordLike(by parameters)
    '
    ' Retrieve data from the source (i.e. a database) and place into a strongly typed DataSet. Returns a reference to 
    ' the DataSet.
    '
    ' Argument strings are built in the following format: -
    ' OrderBy   Text format build as "ColumnName1 Modifier, ColumnName2 Modifier" where Modifier is DESC (descending) or ASC (ascending), 
    '           for example this will sort in ascending order for ID column, and for Name column in descending order:
    '           strOrderBy = "[ID] ASC, [Name] DESC"
    ' Params    SqlParameter format build as "ColumnName1 = @ParameterName1 AND ColumnName2 = @ParameterName2...", 
    '           for example this will filter on a specific ID and name
    '           strFilterBy = "[ID] = @ID AND [Name] LIKE @Name"
    '           It is then followed by the values for each @ParameterName like this
    '           sqlCommand.Parameters.AddWithValue("@ParameterName", ParameterValue) 
    ' *******************************************************************************************************************
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTTYPE
        ' Same as the parameter GetRecord, except that string values are matched with LIKE. Every
        ' other value type is still matched with "=".
        Using objTrace As New TraceObject
            Dim dsDISCOUNTTYPE As clsDsDISCOUNTTYPE                      ' DataSet that will hold the data

            ' Attempt to retrieve from data source
            Try
                Dim strSQL As String                                    ' SQL string
                Dim liParams As New Generic.List(Of String)             ' List of filter parameter strings - each item is a filter pair (e.g. "[ID]=@ID").
                Dim pPara As SqlParameter

                ' Start off the SQL
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] " &
                         "FROM [DISCOUNTTYPE]"

                ' Build to filter string
                For Each pPara In aspParams

                    ' Check for "@"
                    If Not pPara.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pPara.ParameterName)
                    End If

                    ' Check for a string parameter (which could use LIKE)
                    If TypeOf pPara.Value Is String Then
                        ' The caller supplies any wildcards in the value itself. Value "%off%"
                        ' matches every description containing "off", while a value with no % or _
                        ' matches like equality.
                        liParams.Add("[" & pPara.ParameterName.Trim("@"c) & "] LIKE " & pPara.ParameterName)
                    Else
                        ' Numbers, booleans, DBNull and Nothing are not Strings, so they get an
                        ' exact comparison. DBNull matches no rows under the default ANSI_NULLS.
                        liParams.Add("[" & pPara.ParameterName.Trim("@"c) & "] = " & pPara.ParameterName)
                    End If
                Next

                ' With no parameters this returns the whole table, the same as the exact-match
                ' version.
                If liParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(liParams.ToArray, " AND ")
                End If

                Using scCommand = New SqlCommand(strSQL, scConnection)

                    ' Set the command time out.
                    scCommand.CommandTimeout = 5

                    ' Add the params (easy for SQL, because it deals with both the filter and values)
                    scCommand.Parameters.AddRange(aspParams)

                    ' Do database retrieval
                    Using daDISCOUNTTYPE As New SqlDataAdapter(scCommand)
                        dsDISCOUNTTYPE = New clsDsDISCOUNTTYPE
                        daDISCOUNTTYPE.Fill(dsDISCOUNTTYPE, "DISCOUNTTYPE")
                    End Using
                End Using

            Catch thredEx As Threading.ThreadAbortException
                objTrace.Exception(thredEx)   ' Trace the Thread.Abort and pass it on
                Throw

            Catch excError As Exception
                ' Exception: trace, build user friendly message and throw
                objTrace.Exception(excError)
                ' The prefix says GetRecord although this is GetRecordLike, so traced messages do
                ' not tell the two apart.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetRecord: Error retrieving data from table ""DISCOUNTTYPE"": " & excError.Message, excError)
            End Try

            ' Return the results
            Return dsDISCOUNTTYPE

        End Using

    End Function


    ' *******************************************************************************************************************
    ' GetDataRow()
    '
    ' Retrieve data from the source (i.e. a database) and place into a strongly typed Datarow. Returns a reference to the
    ' Datarow.
    ' *******************************************************************************************************************
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE
        ' Reads the whole table with no filter and returns just its first row, or Nothing when the
        ' table is empty. stTransaction may be Nothing. When the connection has a pending local
        ' transaction it must be passed here, because SqlClient rejects commands on that
        ' connection that lack it.
        Using objTrace As New TraceObject
            ' Nothing is the result when no row comes back, so callers must test for it before
            ' use.
            Dim drDISCOUNTTYPE As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE = Nothing     ' DataRow that will hold the resultant data


            ' Attempt to retrieve from data source
            Try
                Dim strSQL As String                                           ' SQL string

                ' SQL string
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] " &
                         "FROM [DISCOUNTTYPE]"

                ' Using ...
                ' ... command wrapper
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command time out.
                    scCommand.CommandTimeout = 5

                    ' ... attach the command to the adapter
                    Using daDISCOUNTTYPE As New SqlDataAdapter(scCommand)

                        ' ... create a DataTable object
                        Using dtDISCOUNTTYPE As New clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE()

                            ' ... and open the contents of the table into the DataTable object, using the adapter
                            daDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)

                            ' Note: it's presumed you are doing a single record retrieval here and so you
                            ' only retrieve 1 record into the Datarow object, otherwise you have to
                            ' carry on processing via a DataTable (the caller will need to add code to do that).
                            If dtDISCOUNTTYPE.Rows.Count > 0 Then
                                ' Only Rows(0) is kept and any further rows are dropped. The query
                                ' has no ORDER BY, so which row comes first is up to the server.
                                drDISCOUNTTYPE = CType(dtDISCOUNTTYPE.Rows(0), clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE)
                            End If
                        End Using
                    End Using
                End Using
            Catch thredEx As Threading.ThreadAbortException
                objTrace.Exception(thredEx)   ' Trace the Thread.Abort and pass it on
                Throw

            Catch excError As Exception
                ' Exception: trace, build user friendly message and throw
                objTrace.Exception(excError)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataRow: Error retrieving data from table ""DISCOUNTTYPE"": " & excError.Message, excError)
            End Try

            ' Return the results
            Return drDISCOUNTTYPE

        End Using

    End Function

    ' *******************************************************************************************************************
    ' GetDataRow(By Parameter)
    '
    ' Retrieve data from the source (i.e. a database) and place into a strongly typed Datarow. Returns a reference to the
    ' Datarow.
    ' *******************************************************************************************************************
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE
        ' Exact-match filter built from the parameter names, as in GetRecord, but run inside
        ' stTransaction and returning only the first matching row, or Nothing when none match.
        ' Calling with no parameters binds to the two-argument overload above.
        Using objTrace As New TraceObject
            Dim drDISCOUNTTYPE As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE = Nothing     ' DataRow that will hold the resultant data


            ' Attempt to retrieve from data source
            Try
                Dim strSQL As String                                           ' SQL string
                ' Each item is one "[column] = @column" condition, later joined with AND.
                Dim liParams As New Generic.List(Of String)             ' List of filter parameter strings - each item is a filter pair (e.g. "[ID]=@ID").
                Dim pPara As SqlParameter

                ' Start off the SQL
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] " &
                         "FROM [DISCOUNTTYPE]"

                ' Build to filter string
                For Each pPara In aspParams

                    ' Check for "@"
                    If Not pPara.ParameterName.StartsWith("@") Then
                        ' A missing "@" is caught before any SQL runs, so the whole call fails
                        ' rather than silently skipping that filter.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pPara.ParameterName)
                    End If

                    ' Add the filter
                    liParams.Add("[" & pPara.ParameterName.Trim("@"c) & "] = " & pPara.ParameterName)
                Next

                ' No parameters means no WHERE, so the first row of the whole table comes back.
                If liParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(liParams.ToArray, " AND ")
                End If

                ' Using ...
                ' ... command wrapper
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command time out.
                    scCommand.CommandTimeout = 5

                    ' Add the params (easy for SQL, because it deals with both the filter and values)
                    scCommand.Parameters.AddRange(aspParams)

                    ' ... attach the command to the adapter
                    Using daDISCOUNTTYPE As New SqlDataAdapter(scCommand)

                        ' ... create a DataTable object
                        Using dtDISCOUNTTYPE As New clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE()

                            ' ... and open the contents of the table into the DataTable object, using the adapter
                            daDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)

                            ' Note: it's presumed you are doing a single record retrieval here and so you
                            ' only retrieve 1 record into the Datarow object, otherwise you have to
                            ' carry on processing via a DataTable (the caller will need to add code to do that).
                            If dtDISCOUNTTYPE.Rows.Count > 0 Then
                                ' With several matches only the first is kept, and without an
                                ' ORDER BY their order is not fixed.
                                drDISCOUNTTYPE = CType(dtDISCOUNTTYPE.Rows(0), clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE)
                            End If
                        End Using
                    End Using
                End Using
            Catch thredEx As Threading.ThreadAbortException
                objTrace.Exception(thredEx)   ' Trace the Thread.Abort and pass it on
                Throw

            Catch excError As Exception
                ' Exception: trace, build user friendly message and throw
                objTrace.Exception(excError)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataRow: Error retrieving data from table ""DISCOUNTTYPE"": " & excError.Message, excError)
            End Try

            ' Return the results
            Return drDISCOUNTTYPE

        End Using

    End Function

    ' *******************************************************************************************************************
    ' GetDataRowLike(By Parameter)
    '
    ' Retrieve data from the source (i.e. a database) and place into a strongly typed Datarow. Returns a reference to the
    ' Datarow.
    ' *******************************************************************************************************************
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE
        ' LIKE variant of the single-row lookup, run inside stTransaction. A pattern such as "%"
        ' can match many rows, and only the first of them is returned.
        Using objTrace As New TraceObject
            Dim drDISCOUNTTYPE As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE = Nothing     ' DataRow that will hold the resultant data


            ' Attempt to retrieve from data source
            Try
                Dim strSQL As String                                           ' SQL string
                Dim liParams As New Generic.List(Of String)             ' List of filter parameter strings - each item is a filter pair (e.g. "[ID]=@ID").
                Dim pPara As SqlParameter

                ' Start off the SQL
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] " &
                         "FROM [DISCOUNTTYPE]"

                ' Build to filter string
                For Each pPara In aspParams

                    ' Check for "@"
                    If Not pPara.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pPara.ParameterName)
                    End If

                    ' Check for a string parameter (which could use LIKE)
                    If TypeOf pPara.Value Is String Then
                        ' String values become LIKE comparisons, so "%" and "_" in the value act
                        ' as wildcards.
                        liParams.Add("[" & pPara.ParameterName.Trim("@"c) & "] LIKE " & pPara.ParameterName)
                    Else
                        ' Non-string values, including DBNull, get "=".
                        liParams.Add("[" & pPara.ParameterName.Trim("@"c) & "] = " & pPara.ParameterName)
                    End If
                Next

                If liParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(liParams.ToArray, " AND ")
                End If

                ' Using ...
                ' ... command wrapper
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command time out.
                    scCommand.CommandTimeout = 5

                    ' Add the params (easy for SQL, because it deals with both the filter and values)
                    scCommand.Parameters.AddRange(aspParams)

                    ' ... attach the command to the adapter
                    Using daDISCOUNTTYPE As New SqlDataAdapter(scCommand)

                        ' ... create a DataTable object
                        Using dtDISCOUNTTYPE As New clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE()

                            ' ... and open the contents of the table into the DataTable object, using the adapter
                            daDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)

                            ' Note: it's presumed you are doing a single record retrieval here and so you
                            ' only retrieve 1 record into the Datarow object, otherwise you have to
                            ' carry on processing via a DataTable (the caller will need to add code to do that).
                            If dtDISCOUNTTYPE.Rows.Count > 0 Then
                                ' Unordered again, so with a broad pattern the row returned may
                                ' differ between calls.
                                drDISCOUNTTYPE = CType(dtDISCOUNTTYPE.Rows(0), clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE)
                            End If
                        End Using
                    End Using
                End Using
            Catch thredEx As Threading.ThreadAbortException
                objTrace.Exception(thredEx)   ' Trace the Thread.Abort and pass it on
                Throw

            Catch excError As Exception
                ' Exception: trace, build user friendly message and throw
                objTrace.Exception(excError)
                ' The prefix names GetDataRow for this LIKE variant too.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataRow: Error retrieving data from table ""DISCOUNTTYPE"": " & excError.Message, excError)
            End Try

            ' Return the results
            Return drDISCOUNTTYPE

        End Using

    End Function

    ' *******************************************************************************************************************
    ' GetDataRow() - Allows Transactions to be used.
    '
    ' Retrieve data from the source (i.e. a database) and place into a strongly typed Datarow. Returns a reference to the
    ' Datarow.
    ' *******************************************************************************************************************
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldDiscountTypeID As Long) As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE
        ' Single-row lookup by fldDiscountTypeID inside stTransaction. It returns Nothing when no
        ' row has that ID. The Long is passed through AddWithValue, which infers a bigint
        ' parameter.
        Using objTrace As New TraceObject
            Dim drDISCOUNTTYPE As clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE = Nothing      ' DataRow that will hold the resultant data

            ' Attempt to retrieve from data source
            Try
                Dim strSQL As String                                           ' SQL string

                ' SQL string
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] " &
                         "FROM [DISCOUNTTYPE] " &
                         "WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                ' Using ...
                ' ... command wrapper
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command time out.
                    scCommand.CommandTimeout = 5

                    ' Build parameter
                    scCommand.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)

                    ' ... attach the command to the adapter
                    Using daDISCOUNTTYPE As New SqlDataAdapter(scCommand)

                        ' ... create a DataTable object
                        Using dtDISCOUNTTYPE As New clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE()

                            ' ... and open the contents of the table into the DataTable object, using the adapter
                            daDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)

                            ' Note: it's presumed you are doing a single record retrieval here and so you
                            ' only retrieve 1 record into the Datarow object, otherwise you have to
                            ' carry on processing via a DataTable (the caller will need to add code to do that).
                            If dtDISCOUNTTYPE.Rows.Count > 0 Then
                                ' If several rows share the ID, only the first is returned.
                                drDISCOUNTTYPE = CType(dtDISCOUNTTYPE.Rows(0), clsDbDISCOUNTTYPE.clsDrDISCOUNTTYPE)
                            End If
                        End Using
                    End Using
                End Using

            Catch thredEx As Threading.ThreadAbortException
                objTrace.Exception(thredEx)   ' Trace the Thread.Abort and pass it on
                Throw

            Catch excError As Exception
                ' Exception: trace, build user friendly message and throw
                objTrace.Exception(excError)
                ' Same wrapping as the other lookups, with the original error kept as
                ' InnerException.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataRow: Error retrieving data from table ""DISCOUNTTYPE"": " & excError.Message, excError)
            End Try

            ' Return the results
            Return drDISCOUNTTYPE

        End Using

    End Function

    ' *******************************************************************************************************************
    ' GetDataTable()
    '
    ' Retrieve data from the source (i.e. a database) and place into a strongly typed DataTable. Returns a reference to the
    ' DataTable.
    ' *******************************************************************************************************************
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE
        ' Returns every row of DISCOUNTTYPE, unsorted, as a typed DataTable. An empty table is
        ' returned, not Nothing, when there are no rows.
        Using objTrace As New TraceObject
            ' Assigned only inside the Try; every failure throws before the Return.
            Dim dtDISCOUNTTYPE As clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE     ' DataTable that will hold the resultant data

            ' Attempt to retrieve from data source
            Try
                Dim strSQL As String                                ' SQL string

                ' SQL string
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] " &
                         "FROM [DISCOUNTTYPE]"

                ' Using...
                ' ... command wrapper
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command time out.
                    scCommand.CommandTimeout = 5

                    ' ... attach the command to the adapter
                    Using daDISCOUNTTYPE As New SqlDataAdapter(scCommand)

                        ' ... create a DataTable object
                        dtDISCOUNTTYPE = New clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE()

                        ' ... and open the contents of the table into the DataTable object, using the adapter
                        daDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)
                    End Using
                End Using

            Catch thredEx As Threading.ThreadAbortException
                objTrace.Exception(thredEx)   ' Trace the Thread.Abort and pass it on
                Throw

            Catch excError As Exception
                ' Exception: trace, build user friendly message and throw
                objTrace.Exception(excError)
                ' Failures reach the caller as ApplicationException with the original exception as
                ' InnerException.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & excError.Message, excError)
            End Try

            ' Return the results
            Return dtDISCOUNTTYPE

        End Using

    End Function

    ' *******************************************************************************************************************
    ' GetDataTableSort()
    '
    ' Retrieve data from the source (i.e. a database) and place into a strongly typed DataTable. Returns a reference to the
    ' DataTable.
    ' *******************************************************************************************************************
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE
        ' Every row, sorted by strOrderBy, inside stTransaction. The same check as
        ' GetDataSetSort applies to the sort text.
        Using objTrace As New TraceObject
            Dim dtDISCOUNTTYPE As clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE     ' DataTable that will hold the resultant data

            ' Attempt to retrieve from data source
            Try
                Dim strSQL As String                                ' SQL string

                ' Only allow column names, brackets, sort modifiers and commas in the sort clause
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then
                    ' This runs before any SQL is built or sent, so a rejected sort never touches
                    ' the database.
                    Throw New ArgumentException("Invalid sort order: " & strOrderBy)
                End If

                ' SQL string
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] " &
                         "FROM [DISCOUNTTYPE] " &
                         "ORDER BY " & strOrderBy

                ' Using...
                ' ... command wrapper
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command time out.
                    scCommand.CommandTimeout = 5

                    ' ... attach the command to the adapter
                    Using daDISCOUNTTYPE As New SqlDataAdapter(scCommand)

                        ' ... create a DataTable object
                        dtDISCOUNTTYPE = New clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE()

                        ' ... and open the contents of the table into the DataTable object, using the adapter
                        daDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)
                    End Using
                End Using

            Catch thredEx As Threading.ThreadAbortException
                objTrace.Exception(thredEx)   ' Trace the Thread.Abort and pass it on
                Throw

            Catch excError As Exception
                ' Exception: trace, build user friendly message and throw
                objTrace.Exception(excError)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & excError.Message, excError)
            End Try

            ' Return the results
            Return dtDISCOUNTTYPE

        End Using

    End Function


    ' *******************************************************************************************************************
    ' GetDataTable(by parameters)
    '
    ' Retrieve data from the source (i.e. a database) and place into a strongly typed DataTable. Returns a reference to the
    ' DataTable.
    '
    ' Argument strings are built in the following format: -
    ' OrderBy   Text format build as "ColumnName1 Modifier, ColumnName2 Modifier" where Modifier is DESC (descending) or ASC (ascending), 
    '           for example this will sort in ascending order for ID column, and for Name column in descending order:
    '           strOrderBy = "[ID] ASC, [Name] DESC"
    ' Params    SqlParameter format build as "ColumnName1 = @ParameterName1 AND ColumnName2 = @ParameterName2...", 
    '           for example this will filter on a specific ID and name
    '           strFilterBy = "[ID] = @ID AND [Name] = @Name"
    '           It is then followed by the values for each @ParameterName like this
    '           sqlCommand.Parameters.AddWithValue("@ParameterName", ParameterValue) 
    ' *******************************************************************************************************************
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE
        ' Exact-match filter from parameter names, inside stTransaction, returning all matches
        ' unsorted. No parameters returns the whole table.
        Using objTrace As New TraceObject
            Dim dtDISCOUNTTYPE As clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE     ' DataTable that will hold the resultant data

            ' Attempt to retrieve from data source
            Try
                Dim strSQL As String                                           ' SQL string
                Dim liParams As New Generic.List(Of String)             ' List of filter parameter strings - each item is a filter pair (e.g. "[ID]=@ID").
                Dim pPara As SqlParameter

                ' Start off the SQL
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] " &
                         "FROM [DISCOUNTTYPE]"

                ' Build to filter string
                For Each pPara In aspParams

                    ' Check for "@"
                    If Not pPara.ParameterName.StartsWith("@") Then
                        ' The name must start with "@" because it is used both as the placeholder
                        ' and, once stripped, as the column.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pPara.ParameterName)
                    End If

                    ' Add the filter
                    liParams.Add("[" & pPara.ParameterName.Trim("@"c) & "] = " & pPara.ParameterName)
                Next

                ' An empty parameter list leaves the query unfiltered.
                If liParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(liParams.ToArray, " AND ")
                End If

                ' Using ...
                ' ... command wrapper
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command time out.
                    scCommand.CommandTimeout = 5

                    ' Add the params (easy for SQL, because it deals with both the filter and values)
                    scCommand.Parameters.AddRange(aspParams)

                    ' ... attach the command to the adapter
                    Using daDISCOUNTTYPE As New SqlDataAdapter(scCommand)

                        ' ... create a DataTable object
                        dtDISCOUNTTYPE = New clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE()

                        ' ... and open the contents of the table into the DataTable object, using the adapter
                        daDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)
                    End Using
                End Using

            Catch thredEx As Threading.ThreadAbortException
                objTrace.Exception(thredEx)   ' Trace the Thread.Abort and pass it on
                Throw

            Catch excError As Exception
                ' Exception: trace, build user friendly message and throw
                objTrace.Exception(excError)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & excError.Message, excError)
            End Try

            ' Return the results
            Return dtDISCOUNTTYPE

        End Using

    End Function

    ' *******************************************************************************************************************
    ' GetDataTableSort(by parameters)
    '
    ' Retrieve data from the source (i.e. a database) and place into a strongly typed DataTable. Returns a reference to the
    ' DataTable.
    '
    ' Argument strings are built in the following format: -
    ' OrderBy   Text format build as "ColumnName1 Modifier, ColumnName2 Modifier" where Modifier is DESC (descending) or ASC (ascending), 
    '           for example this will sort in ascending order for ID column, and for Name column in descending order:
    '           strOrderBy = "[ID] ASC, [Name] DESC"
    ' Params    SqlParameter format build as "ColumnName1 = @ParameterName1 AND ColumnName2 = @ParameterName2...", 
    '           for example this will filter on a specific ID and name
    '           strFilterBy = "[ID] = @ID AND [Name] = @Name"
    '           It is then followed by the values for each @ParameterName like this
    '           sqlCommand.Parameters.AddWithValue("@ParameterName", ParameterValue) 
    ' *******************************************************************************************************************
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE
        ' Exact-match filter plus caller-supplied sort, inside stTransaction. The WHERE is built
        ' before the ORDER BY is appended, because SQL requires that order.
        Using objTrace As New TraceObject
            Dim dtDISCOUNTTYPE As clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE     ' DataTable that will hold the resultant data

            ' Attempt to retrieve from data source
            Try
                Dim strSQL As String                                           ' SQL string
                Dim liParams As New Generic.List(Of String)             ' List of filter parameter strings - each item is a filter pair (e.g. "[ID]=@ID").
                Dim pPara As SqlParameter

                ' Start off the SQL
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] " &
                         "FROM [DISCOUNTTYPE]"

                ' Build to filter string
                For Each pPara In aspParams

                    ' Check for "@"
                    If Not pPara.ParameterName.StartsWith("@") Then
                        ' Parameter names are checked before the sort text, so a bad name is
                        ' reported even when the sort is also invalid.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pPara.ParameterName)
                    End If

                    ' Add the filter
                    liParams.Add("[" & pPara.ParameterName.Trim("@"c) & "] = " & pPara.ParameterName)
                Next

                If liParams.Count > 0 Then
                    ' With no parameters the query is just SELECT ... ORDER BY, i.e. the whole
                    ' table sorted.
                    strSQL &= " WHERE " & Join(liParams.ToArray, " AND ")
                End If

                ' Only allow column names, brackets, sort modifiers and commas in the sort clause
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByColumnListPattern) Then
                    ' A rejected sort is thrown after the filter is built but before any SQL is
                    ' sent, and it is wrapped as ApplicationException below.
                    Throw New ArgumentException("Invalid sort order: " & strOrderBy)
                End If

                ' Add the sort by string
                strSQL &= " ORDER BY " & strOrderBy

                ' Using ...
                ' ... command wrapper
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command time out.
                    scCommand.CommandTimeout = 5

                    ' Add the params (easy for SQL, because it deals with both the filter and values)
                    scCommand.Parameters.AddRange(aspParams)

                    ' ... attach the command to the adapter
                    Using daDISCOUNTTYPE As New SqlDataAdapter(scCommand)

                        ' ... create a DataTable object
                        dtDISCOUNTTYPE = New clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE()

                        ' ... and open the contents of the table into the DataTable object, using the adapter
                        daDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)
                    End Using
                End Using

            Catch thredEx As Threading.ThreadAbortException
                objTrace.Exception(thredEx)   ' Trace the Thread.Abort and pass it on
                Throw

            Catch excError As Exception
                ' Exception: trace, build user friendly message and throw
                objTrace.Exception(excError)
                ' The wrapped error keeps the original exception, including the sort or parameter
                ' message, as InnerException.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & excError.Message, excError)
            End Try

            ' Return the results
            Return dtDISCOUNTTYPE

        End Using

    End Function

    ' *******************************************************************************************************************
    ' GetDataTableLike(by parameters)
    '
    ' Retrieve data from the source (i.e. a database) and place into a strongly typed DataTable. Returns a reference to the
    ' DataTable.
    '
    ' Argument strings are built in the following format: -
    ' OrderBy   Text format build as "ColumnName1 Modifier, ColumnName2 Modifier" where Modifier is DESC (descending) or ASC (ascending), 
    '           for example this will sort in ascending order for ID column, and for Name column in descending order:
    '           strOrderBy = "[ID] ASC, [Name] DESC"
    ' Params    SqlParameter format build as "ColumnName1 = @ParameterName1 AND ColumnName2 = @ParameterName2...", 
    '           for example this will filter on a specific ID and name
    '           strFilterBy = "[ID] = @ID AND [Name] LIKE @Name"
    '           It is then followed by the values for each @ParameterName like this
    '           sqlCommand.Parameters.AddWithValue("@ParameterName", ParameterValue) 
    ' *******************************************************************************************************************
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE
        ' LIKE variant of the parameter table lookup, inside stTransaction, returning all matches
        ' unsorted.
        Using objTrace As New TraceObject
            Dim dtDISCOUNTTYPE As clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE     ' DataTable that will hold the resultant data

            ' Attempt to retrieve from data source
            Try
                Dim strSQL As String                                           ' SQL string
                Dim liParams As New Generic.List(Of String)             ' List of filter parameter strings - each item is a filter pair (e.g. "[ID]=@ID").
                Dim pPara As SqlParameter

                ' Start off the SQL
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] " &
                         "FROM [DISCOUNTTYPE]"

                ' Build to filter string
                For Each pPara In aspParams

                    ' Check for "@"
                    If Not pPara.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pPara.ParameterName)
                    End If

                    ' Check for a string parameter (which could use LIKE)
                    If TypeOf pPara.Value Is String Then
                        ' String values match by LIKE, so a value of "10%" matches any text
                        ' beginning with "10".
                        liParams.Add("[" & pPara.ParameterName.Trim("@"c) & "] LIKE " & pPara.ParameterName)
                    Else
                        ' Non-string values, DBNull included, use "=". DBNull then matches no rows
                        ' under the default ANSI_NULLS.
                        liParams.Add("[" & pPara.ParameterName.Trim("@"c) & "] = " & pPara.ParameterName)
                    End If
                Next

                ' No parameters gives the whole table.
                If liParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(liParams.ToArray, " AND ")
                End If

                ' Using ...
                ' ... command wrapper
                Using scCommand = New SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command time out.
                    scCommand.CommandTimeout = 5

                    ' Add the params (easy for SQL, because it deals with both the filter and values)
                    scCommand.Parameters.AddRange(aspParams)

                    ' ... attach the command to the adapter
                    Using daDISCOUNTTYPE As New SqlDataAdapter(scCommand)

                        ' ... create a DataTable object
                        dtDISCOUNTTYPE = New clsDbDISCOUNTTYPE.clsDtDISCOUNTTYPE()

                        ' ... and open the contents of the table into the DataTable object, using the adapter
                        daDISCOUNTTYPE.Fill(dtDISCOUNTTYPE)
                    End Using
                End Using

            Catch thredEx As Threading.ThreadAbortException
                objTrace.Exception(thredEx)   ' Trace the Thread.Abort and pass it on
                Throw

            Catch excError As Exception
                ' Exception: trace, build user friendly message and throw
                objTrace.Exception(excError)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & excError.Message, excError)
            End Try

            ' Return the results
            Return dtDISCOUNTTYPE

        End Using

    End Function

#End Region

End Class
