' Reads rows from the DISCOUNTREASON table. Each query method builds a SELECT of the three fld
' columns and runs it through a SqlCommand with a five-second timeout on the caller's connection.
' A SqlDataAdapter fills a typed DataTable, a typed DataSet or a single typed row, which the
' method returns. Filters come either as a Long key bound to @fldDiscountResonID, or as
' caller-built SqlParameters whose names double as column names and are joined with AND. The Like
' variants turn string values into LIKE tests. The Sort variants pass their ORDER BY text through
' CheckDiscountReasonOrderBy before it is concatenated, because an ORDER BY cannot be bound as a
' parameter.
Partial Public NotInheritable Class clsDbDISCOUNTREASON


#Region "Sort order check"

    ''' <summary>
    ''' Accepts only column names, each optionally followed by ASC or DESC, separated by commas
    ''' </summary>
    ''' <param name="strOrderBy">Sort order to be appended to the query</param>
    Private Shared Sub CheckDiscountReasonOrderBy(ByVal strOrderBy As String)
        ' Nothing is turned into an empty string so the regex never sees a null, and an empty or
        ' blank order then fails, because at least one \w+ name is required. Accepted:
        ' "fldDiscountResonDescription DESC, [fldDiscountResonID]" and, since matching ignores
        ' case, "fldDiscountResonID asc". Rejected: anything with dots, parentheses, quotes,
        ' semicolons or operators, such as "LEN(x)", and two names with no comma between them,
        ' such as "a b". Names are not checked against the table, so an unknown column passes here
        ' and is refused by SQL Server.
        If Not System.Text.RegularExpressions.Regex.IsMatch(If(strOrderBy, ""), _
                "^\s*\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", _
                System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then _
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
    End Sub

#End Region

#Region "Typed Datatable GetDataTable()"

    ''' <summary>
    ''' Retrieves a DataTable containing the records in table: DISCOUNTREASON matching the provided ID
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <returns>clsDtDISCOUNTREASON</returns>
    Friend Shared Function GetDataTable( _
            ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldDiscountResonID As Long) _
            As clsDtDISCOUNTREASON

        ' The TraceObject lives for the whole call and is disposed when it ends. Both Catch blocks
        ' hand it the exception before anything is rethrown.
        Using poTrace As New TraceObject
            Try
                Dim strSelectSql As String

                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                        " FROM [DISCOUNTREASON]" & _
                        " WHERE [fldDiscountResonID] = @fldDiscountResonID"

                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection)
                    ' Five seconds instead of the SqlCommand default of thirty. A slower query
                    ' raises a SqlException, which the general Catch wraps.
                    scmCommand.CommandTimeout = 5

                    ' AddWithValue infers the SQL type from the Long, so the key is sent as
                    ' bigint. The value is bound, never spliced into the SQL text.
                    scmCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        Dim dtTable As New clsDtDISCOUNTREASON

                        ' Fill opens the connection itself if it is closed and closes it again
                        ' afterwards, and it leaves an already open connection open. When no row
                        ' matches, the table is returned empty rather than as Nothing.
                        sdaDataAdapter.Fill(dtTable)

                        GetDataTable = dtTable

                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                ' This Catch must stay ahead of the general one. Otherwise a thread abort would be
                ' caught there and wrapped in an ApplicationException instead of propagating as
                ' itself.
                poTrace.Exception(poException)

                Throw

            Catch poException As Exception
                poTrace.Exception(poException)

                ' The wrapper keeps the original as InnerException and copies its message, so
                ' callers see both the method name and the database error.
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

        End Using
    End Function


    ''' <summary>
    ''' Runs the same key lookup as GetDataTable, then appends the caller's ORDER BY after
    ''' validating it. With a single key value the ordering only has an effect when that key matches
    ''' more than one row.
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
        ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldDiscountResonID As Long) _
        As clsDtDISCOUNTREASON

        Using poTrace As New TraceObject
            Try
                Dim strSelectSql As String

                ' This runs inside the Try, so an invalid order reaches the caller as the generic
                ' wrapped ApplicationException, with the "Invalid sort order" text in its message
                ' and as its InnerException. It must run before strOrderBy is concatenated into
                ' the SQL below.
                CheckDiscountReasonOrderBy(strOrderBy)

                ' With strOrderBy = "fldDiscountResonDescription DESC" the text ends "WHERE
                ' [fldDiscountResonID] = @fldDiscountResonID ORDER BY fldDiscountResonDescription
                ' DESC".
                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                    " FROM [DISCOUNTREASON]" & _
                    " WHERE [fldDiscountResonID] = @fldDiscountResonID" & _
                    " ORDER BY " & strOrderBy

                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection)
                    scmCommand.CommandTimeout = 5

                    scmCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        Dim dtTable As New clsDtDISCOUNTREASON

                        sdaDataAdapter.Fill(dtTable)

                        GetDataTableSort = dtTable

                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                poTrace.Exception(poException)

                Throw

            Catch poException As Exception
                poTrace.Exception(poException)

                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataTable: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

        End Using
    End Function
#End Region

#Region "Typed Datatable GetDataSet()"

    ''' <summary>
    ''' Retrieves a DataSet (wrapper for DataTable) containing all the records in table: DISCOUNTREASON
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <returns>clsDsDISCOUNTREASON</returns>
    Friend Shared Function GetDataSet( _
        ByVal scConnection As SqlClient.SqlConnection) _
        As clsDsDISCOUNTREASON

        Using poTrace As New TraceObject
            Try
                Dim strSelectSql As String

                ' There is no WHERE, so every row of the table is returned, in whatever order the
                ' server produces.
                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                    " FROM [DISCOUNTREASON]"

                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection)
                    scmCommand.CommandTimeout = 5

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        Dim dtTable As New clsDsDISCOUNTREASON

                        ' Rows go into the DataSet's table named "DISCOUNTREASON". If
                        ' clsDsDISCOUNTREASON holds no table of that name, the adapter adds a new
                        ' untyped one instead.
                        sdaDataAdapter.Fill(dtTable, "DISCOUNTREASON")

                        GetDataSet = dtTable

                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                poTrace.Exception(poException)

                Throw

            Catch poException As Exception
                poTrace.Exception(poException)

                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

        End Using
    End Function

    ''' <summary>
    ''' Reads the whole table, ordered by the validated strOrderBy. Passing Nothing or an empty
    ''' string fails the check; it does not fall back to unsorted rows.
    ''' </summary>
    Friend Shared Function GetDataSetSort( _
        ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) _
        As clsDsDISCOUNTREASON

        Using poTrace As New TraceObject
            Try
                Dim strSelectSql As String

                ' The check comes first so that no SQL carrying unvalidated text is ever built or
                ' sent.
                CheckDiscountReasonOrderBy(strOrderBy)

                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                    " FROM [DISCOUNTREASON]" & _
                    " ORDER BY " & strOrderBy

                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection)
                    scmCommand.CommandTimeout = 5

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        Dim dtTable As New clsDsDISCOUNTREASON

                        sdaDataAdapter.Fill(dtTable, "DISCOUNTREASON")

                        GetDataSetSort = dtTable

                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                poTrace.Exception(poException)

                Throw

            Catch poException As Exception
                poTrace.Exception(poException)

                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

        End Using
    End Function


    ''' <summary>
    ''' Retrieves a DataSet (wrapper for DataTable) restricting columns/rows for the search parameters
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <returns>clsDsDISCOUNTREASON</returns>
    Friend Shared Function GetDataSet( _
        ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
        As clsDsDISCOUNTREASON

        Using poTrace As New TraceObject
            Try
                Dim strSelectSql As String

                Dim pspParam As SqlClient.SqlParameter
                Dim splstParams As New List(Of String)

                'Define SQL statement
                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                    " FROM [DISCOUNTREASON]"

                'Parse provided parameters
                For Each pspParam In aspParams
                    ' The "@" is required because the same name serves as the SQL placeholder and,
                    ' with the "@" removed, as the column name. A Nothing element in aspParams
                    ' fails here with a NullReferenceException, which the general Catch wraps.
                    If Not pspParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)

                    ' Trim strips "@" from both ends, so "@fldDiscountResonActive" becomes
                    ' [fldDiscountResonActive]. With @fldDiscountResonActive = True and
                    ' @fldDiscountResonID = 3, the query ends "WHERE [fldDiscountResonActive] =
                    ' @fldDiscountResonActive AND [fldDiscountResonID] = @fldDiscountResonID".
                    ' With no parameters no WHERE is added, and all rows come back.
                    splstParams.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
                Next

                'Add criteria
                If splstParams.Count > 0 Then strSelectSql &= " WHERE " & Join(splstParams.ToArray(), " AND ")

                'Perform query
                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection)
                    scmCommand.CommandTimeout = 5

                    ' The caller's own SqlParameter objects are added, so their types, sizes and
                    ' values are used as given. ADO.NET rejects a SqlParameter that already
                    ' belongs to another command's collection, so the same instances cannot be
                    ' handed to a further call unchanged.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        Dim dtTable As New clsDsDISCOUNTREASON

                        sdaDataAdapter.Fill(dtTable, "DISCOUNTREASON")

                        GetDataSet = dtTable

                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                poTrace.Exception(poException)

                Throw

            Catch poException As Exception
                poTrace.Exception(poException)

                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter built from aspParams with a validated ORDER BY. Both the
    ''' parameter names and strOrderBy must satisfy their checks, or the call ends in a wrapped
    ''' ApplicationException.
    ''' </summary>
    Friend Shared Function GetDataSetSort( _
        ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
        As clsDsDISCOUNTREASON

        Using poTrace As New TraceObject
            Try
                Dim strSelectSql As String

                Dim pspParam As SqlClient.SqlParameter
                Dim splstParams As New List(Of String)

                ' Validated before any SQL is built, so an invalid order stops the call before any
                ' parameter name is examined.
                CheckDiscountReasonOrderBy(strOrderBy)

                'Define SQL statement
                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                    " FROM [DISCOUNTREASON]"

                'Parse provided parameters
                For Each pspParam In aspParams
                    If Not pspParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)

                    splstParams.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
                Next

                'Add criteria
                If splstParams.Count > 0 Then strSelectSql &= " WHERE " & Join(splstParams.ToArray(), " AND ")

                ' The ORDER BY goes after the optional WHERE, as SQL requires, for example "...
                ' WHERE [fldDiscountResonID] = @fldDiscountResonID ORDER BY
                ' fldDiscountResonDescription".
                strSelectSql &= " ORDER BY " & strOrderBy

                'Perform query
                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection)
                    scmCommand.CommandTimeout = 5

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        Dim dtTable As New clsDsDISCOUNTREASON

                        sdaDataAdapter.Fill(dtTable, "DISCOUNTREASON")

                        GetDataSetSort = dtTable

                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                poTrace.Exception(poException)

                Throw

            Catch poException As Exception
                poTrace.Exception(poException)

                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

        End Using
    End Function

    ''' <summary>
    ''' Retrieves a DataSet (wrapper for DataTable) restricting columns/rows for the search parameters
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <returns>clsDsDISCOUNTREASON</returns>
    Friend Shared Function GetDataSetLike( _
        ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
        As clsDsDISCOUNTREASON

        ' Works like the ParamArray GetDataSet, except that string values are compared with LIKE.
        ' Filters on different columns are still combined with AND.
        Using poTrace As New TraceObject
            Try
                Dim strSelectSql As String

                Dim pspParam As SqlClient.SqlParameter
                Dim splstParams As New List(Of String)

                'Define SQL statement
                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                    " FROM [DISCOUNTREASON]"

                'Parse provided parameters
                For Each pspParam In aspParams
                    ' The same "@" rule applies, because the trimmed name becomes the column
                    ' inside the brackets.
                    If Not pspParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)

                    'Switch between equality and "like" depending on parameter type 
                    If TypeOf pspParam.Value Is String Then
                        ' The caller supplies any wildcards. A value of "Stud%" matches
                        ' descriptions that begin with "Stud", while "Student" with no wildcard
                        ' matches only that text under the column's collation.
                        splstParams.Add("[" & pspParam.ParameterName.Trim("@"c) & "] LIKE " & pspParam.ParameterName)
                    Else
                        ' Any value that is not a String gets plain equality, including
                        ' DBNull.Value and Nothing. The choice depends on the runtime type of
                        ' Value, not on the parameter's SqlDbType.
                        splstParams.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
                    End If

                Next

                'Add criteria
                If splstParams.Count > 0 Then strSelectSql &= " WHERE " & Join(splstParams.ToArray(), " AND ")

                'Perform query
                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection)
                    scmCommand.CommandTimeout = 5

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        Dim dtTable As New clsDsDISCOUNTREASON

                        sdaDataAdapter.Fill(dtTable, "DISCOUNTREASON")

                        GetDataSetLike = dtTable

                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                poTrace.Exception(poException)

                Throw

            Catch poException As Exception
                poTrace.Exception(poException)

                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

        End Using
    End Function

    ''' <summary>
    ''' Applies the same LIKE-or-equality filter as GetDataSetLike, followed by the validated ORDER
    ''' BY.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort( _
        ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
        As clsDsDISCOUNTREASON

        Using poTrace As New TraceObject
            Try
                Dim strSelectSql As String

                Dim pspParam As SqlClient.SqlParameter
                Dim splstParams As New List(Of String)

                ' An invalid order is rejected before the parameters are looped over, so no SQL is
                ' built for it.
                CheckDiscountReasonOrderBy(strOrderBy)

                'Define SQL statement
                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                    " FROM [DISCOUNTREASON]"

                'Parse provided parameters
                For Each pspParam In aspParams
                    If Not pspParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)

                    'Switch between equality and "like" depending on parameter type 
                    If TypeOf pspParam.Value Is String Then
                        splstParams.Add("[" & pspParam.ParameterName.Trim("@"c) & "] LIKE " & pspParam.ParameterName)
                    Else
                        splstParams.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
                    End If

                Next

                'Add criteria
                If splstParams.Count > 0 Then strSelectSql &= " WHERE " & Join(splstParams.ToArray(), " AND ")

                ' The ORDER BY is appended after any WHERE clause, for example "WHERE
                ' [fldDiscountResonDescription] LIKE @fldDiscountResonDescription ORDER BY
                ' fldDiscountResonID DESC".
                strSelectSql &= " ORDER BY " & strOrderBy

                'Perform query
                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection)
                    scmCommand.CommandTimeout = 5

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        Dim dtTable As New clsDsDISCOUNTREASON

                        sdaDataAdapter.Fill(dtTable, "DISCOUNTREASON")

                        GetDataSetLikeSort = dtTable

                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                poTrace.Exception(poException)

                Throw

            Catch poException As Exception
                poTrace.Exception(poException)

                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

        End Using
    End Function

    ''' <summary>
    ''' Uses the same query and key binding as GetDataTable, but returns the rows in a
    ''' clsDsDISCOUNTREASON under the table name "DISCOUNTREASON".
    ''' </summary>
    Friend Shared Function GetDataSet( _
            ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldDiscountResonID As Long) _
            As clsDsDISCOUNTREASON

        Using poTrace As New TraceObject
            Try
                Dim strSelectSql As String

                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                        " FROM [DISCOUNTREASON]" & _
                        " WHERE [fldDiscountResonID] = @fldDiscountResonID"

                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection)
                    scmCommand.CommandTimeout = 5

                    scmCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        Dim dtTable As New clsDsDISCOUNTREASON

                        sdaDataAdapter.Fill(dtTable, "DISCOUNTREASON")

                        GetDataSet = dtTable

                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                poTrace.Exception(poException)

                Throw

            Catch poException As Exception
                poTrace.Exception(poException)

                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

        End Using
    End Function

    ''' <summary>
    ''' The keyed DataSet lookup plus a validated ORDER BY. The check precedes the concatenation,
    ''' and a failure is wrapped like any other error.
    ''' </summary>
    Friend Shared Function GetDataSetSort( _
        ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldDiscountResonID As Long) _
        As clsDsDISCOUNTREASON

        Using poTrace As New TraceObject
            Try
                Dim strSelectSql As String

                ' An empty or Nothing strOrderBy fails the check here, so callers who want no
                ' ordering must use the unsorted overload.
                CheckDiscountReasonOrderBy(strOrderBy)

                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                    " FROM [DISCOUNTREASON]" & _
                    " WHERE [fldDiscountResonID] = @fldDiscountResonID" & _
                    " ORDER BY " & strOrderBy

                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection)
                    scmCommand.CommandTimeout = 5

                    scmCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        Dim dtTable As New clsDsDISCOUNTREASON

                        sdaDataAdapter.Fill(dtTable, "DISCOUNTREASON")

                        GetDataSetSort = dtTable

                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                poTrace.Exception(poException)

                Throw

            Catch poException As Exception
                poTrace.Exception(poException)

                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

        End Using
    End Function
#End Region

#Region "Typed Datatable GetRecord()"

    ''' <summary>
    ''' Retrieves a DataSet (wrapper for DataTable) containing one record matching the provided primary key
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <returns>clsDsDISCOUNTREASON</returns>
    Friend Shared Function GetRecord( _
        ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldDiscountResonID As Long) _
        As clsDsDISCOUNTREASON

        Using poTrace As New TraceObject
            Try
                Dim strSelectSql As String

                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                    " FROM [DISCOUNTREASON]" & _
                    " WHERE [fldDiscountResonID] = @fldDiscountResonID"

                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection)
                    scmCommand.CommandTimeout = 5

                    scmCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        Dim dtTable As New clsDsDISCOUNTREASON

                        ' Despite the method's name, the result is a whole DataSet. An unknown key
                        ' gives an empty DISCOUNTREASON table, not Nothing and not an exception.
                        sdaDataAdapter.Fill(dtTable, "DISCOUNTREASON")

                        GetRecord = dtTable

                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                poTrace.Exception(poException)

                Throw

            Catch poException As Exception
                poTrace.Exception(poException)

                Throw New ApplicationException("clsDbDISCOUNTREASON.GetRecord: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

        End Using
    End Function


    ''' <summary>
    ''' Retrieves a DataSet (wrapper for DataTable) restricting columns/rows for the search parameters
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <returns>clsDsDISCOUNTREASON</returns>
    Friend Shared Function GetRecord( _
        ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
        As clsDsDISCOUNTREASON

        Using poTrace As New TraceObject
            Try
                Dim strSelectSql As String

                Dim pspParam As SqlClient.SqlParameter
                Dim splstParams As New List(Of String)

                'Define SQL statement
                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                    " FROM [DISCOUNTREASON]"

                'Parse provided parameters
                For Each pspParam In aspParams
                    ' Nothing limits the result to one row. The filter is the same AND-joined
                    ' equality as in the ParamArray GetDataSet, so a filter on a non-key column
                    ' can return several rows.
                    If Not pspParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)

                    ' For example, "@fldDiscountResonActive" becomes "[fldDiscountResonActive] =
                    ' @fldDiscountResonActive", and several such terms are joined with AND.
                    splstParams.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
                Next

                'Add criteria
                If splstParams.Count > 0 Then strSelectSql &= " WHERE " & Join(splstParams.ToArray(), " AND ")

                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection)
                    scmCommand.CommandTimeout = 5

                    ' Binding the caller's parameters gives every placeholder added to the WHERE
                    ' clause a value, because each placeholder came from one of these parameter
                    ' names.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        Dim dtTable As New clsDsDISCOUNTREASON

                        sdaDataAdapter.Fill(dtTable, "DISCOUNTREASON")

                        GetRecord = dtTable

                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                poTrace.Exception(poException)

                Throw

            Catch poException As Exception
                poTrace.Exception(poException)

                Throw New ApplicationException("clsDbDISCOUNTREASON.GetRecord: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

        End Using
    End Function


    ''' <summary>
    ''' Retrieves a DataSet (wrapper for DataTable) restricting columns/rows for the search parameters
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <returns>clsDsDISCOUNTREASON</returns>
    Friend Shared Function GetRecordLike( _
        ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
        As clsDsDISCOUNTREASON

        Using poTrace As New TraceObject
            Try
                Dim strSelectSql As String

                Dim pspParam As SqlClient.SqlParameter
                Dim splstParams As New List(Of String)

                'Define SQL statement
                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                    " FROM [DISCOUNTREASON]"

                'Parse provided parameters
                For Each pspParam In aspParams
                    ' An element with a missing "@" stops the call before any query is sent.
                    If Not pspParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pspParam.ParameterName)

                    'Switch between equality and "like" depending on parameter type
                    If TypeOf pspParam.Value Is String Then
                        ' String values are matched with LIKE, so "%" and "_" inside the value act
                        ' as wildcards, and several rows can match.
                        splstParams.Add("[" & pspParam.ParameterName.Trim("@"c) & "] LIKE " & pspParam.ParameterName)
                    Else
                        ' Values that are not strings, such as a Long key or a Boolean flag, are
                        ' compared with plain equality.
                        splstParams.Add("[" & pspParam.ParameterName.Trim("@"c) & "] = " & pspParam.ParameterName)
                    End If

                Next

                'Add criteria
                If splstParams.Count > 0 Then strSelectSql &= " WHERE " & Join(splstParams.ToArray(), " AND ")

                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection)
                    scmCommand.CommandTimeout = 5

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scmCommand)

                        Dim dtTable As New clsDsDISCOUNTREASON

                        sdaDataAdapter.Fill(dtTable, "DISCOUNTREASON")

                        GetRecordLike = dtTable

                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                poTrace.Exception(poException)

                Throw

            Catch poException As Exception
                poTrace.Exception(poException)

                Throw New ApplicationException("clsDbDISCOUNTREASON.GetRecord: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

        End Using
    End Function

#End Region

#Region "Typed DataRow GetDataRow()"

    ''' <summary>
    ''' Gets the first row from DISCOUNTREASON
    ''' </summary>
    ''' <param name="scConnection">Database connection</param>
    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) _
            As clsDrDISCOUNTREASON

        Using poTrace As New TraceObject
            ' This starts as Nothing and stays Nothing when the table has no rows. It is returned
            ' after the Try, which is only reached when no exception was thrown.
            Dim drDISCOUNTREASON As clsDrDISCOUNTREASON = Nothing

            Try
                Dim strSelectSql As String

                strSelectSql = _
                    "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive]" & _
                        " FROM [DISCOUNTREASON]"

                ' The transaction is passed on because SqlClient refuses to run a command on a
                ' connection with a pending local transaction unless the command is enlisted in
                ' it. Nothing is accepted when no transaction is open.
                Using scmCommand As New SqlClient.SqlCommand(strSelectSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 5
                    Using sdaDataAdapater = New System.Data.SqlClient.SqlDataAdapter(scmCommand)
                        Using dtDISCOUNTREASON As New clsDtDISCOUNTREASON
                            ' The whole table is read and buffered, even though only one row is
                            ' kept.
                            sdaDataAdapater.Fill(dtDISCOUNTREASON)
                            If dtDISCOUNTREASON.Rows.Count > 0 Then
                                ' No ORDER BY is used, so which row comes first is up to the
                                ' server. The row is converted to clsDrDISCOUNTREASON on
                                ' assignment, and a failed conversion becomes an
                                ' InvalidCastException that the general Catch wraps.
                                drDISCOUNTREASON = dtDISCOUNTREASON.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch poException As System.Threading.ThreadAbortException
                poTrace.Exception(poException)
                Throw

            Catch poException As Exception
                poTrace.Exception(poException)
                ' The wrapped message names GetDataRow, so a failure here can be told apart from
                ' the DataSet and record readers.
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataRow: Error retrieving data from table ""DISCOUNTREASON"": " & poException.Message, poException)

            Finally

            End Try

            Return drDISCOUNTREASON

        End Using
    End Function

#End Region

End Class
