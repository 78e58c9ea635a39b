' Reads rows of the PosAdvert table, always selecting the same six advert columns, and hands them
' back as a typed dataset, a typed table or a single typed row. Most overloads build the WHERE
' clause from the SqlParameters passed in: each parameter name without its '@' is used as the
' column name, and the conditions are joined with AND. The Like variants compare String values
' with LIKE and other values with =. The Sort variants append a caller-supplied ORDER BY only
' after it passes a regular-expression check. Overloads taking a Guid filter on AdvertGuid alone,
' and those taking a SqlTransaction run their command inside it. Every method runs inside a
' TraceObject that logs any exception. Thread aborts are then rethrown unchanged, and every other
' exception is wrapped in an ApplicationException with the original as InnerException.
Partial Public NotInheritable Class clsDbPosAdvert

#Region " Dataset Returning Procedures "


    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosAdvert
        ' The Using disposes the trace object on every exit path, whether by return or by
        ' exception, and the catch blocks report failures through it before rethrowing.
        Using trcObject As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstParamExpr As New List(Of String)

                'Add the Sql command text with the column names for the select statement
                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"

                'Add the where expression for each parameter
                For Each spParam In aspParams
                    ' Each parameter name serves as both the column name and the SQL placeholder,
                    ' so it must start with '@'. This exception is raised inside the Try, so the
                    ' caller receives it wrapped by the generic catch below, with the prefix
                    ' "clsDbPosAdvert.GetDataSet: Error retrieving data...".
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim strips '@' from both ends of the name, so "@AdvertFileName" becomes
                    ' "[AdvertFileName] = @AdvertFileName". The value is never put into the SQL
                    ' text and travels only as a parameter. A name that is not a PosAdvert column
                    ' fails at the server and reaches the caller as a wrapped exception.
                    lstParamExpr.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                'Add the where expression to the select statement
                If lstParamExpr.Count > 0 Then
                    ' The conditions are joined with AND, so a row must satisfy all of them.
                    ' Skipping this step on an empty list keeps the statement free of a bare "
                    ' WHERE ".
                    strSql &= " WHERE " & Join(lstParamExpr.ToArray, " AND ")
                End If

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection)
                    ' CommandTimeout is in seconds. After 60 seconds the query is abandoned with a
                    ' SqlException, which the generic catch wraps.
                    cmSelect.CommandTimeout = 60
                    ' The same parameter objects that produced the WHERE text are attached here,
                    ' so each placeholder in the statement has a matching value.
                    cmSelect.Parameters.AddRange(aspParams)

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data set
                        Dim dsPosAdvert As New clsDsPosAdvert
                        ' Fill opens a closed connection and closes it again afterwards, and
                        ' leaves an already open connection open. The rows go into the dataset
                        ' table named "PosAdvert".
                        daAdapter.Fill(dsPosAdvert, "PosAdvert")
                        Return dsPosAdvert
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown as is, so it never becomes an
                ' ApplicationException and callers can still tell an abort from a data error.
                trcObject.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                ' Every other failure is wrapped here with its message appended and the original
                ' kept as InnerException. That includes server errors, timeouts and the '@' check
                ' above.
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like the parameter overload of GetDataSet, then adds an ORDER BY taken from
    ''' strOrderBy. That text goes straight into the SQL, which is why it must pass the pattern
    ''' check before it is appended. strOrderBy comes first because a ParamArray must be the last
    ''' parameter.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosAdvert
        Using trcObject As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstParamExpr As New List(Of String)

                'Add the Sql command text with the column names for the select statement
                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"

                'Add the where expression for each parameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The WHERE text is built exactly as in GetDataSet. With no parameters, the
                    ' statement ends up with only the ORDER BY.
                    lstParamExpr.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                'Add the where expression to the select statement
                If lstParamExpr.Count > 0 Then
                    strSql &= " WHERE " & Join(lstParamExpr.ToArray, " AND ")
                End If

                'Allow only column names, sort directions and separators in the ORDER BY clause
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    ' This is thrown inside the Try, so the caller sees it wrapped. A Nothing
                    ' strOrderBy makes IsMatch throw ArgumentNullException, which is wrapped in
                    ' the same way.
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If

                'Add the ORDER BY clause to the Sql statement
                strSql &= " ORDER BY " & strOrderBy

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection)
                    cmSelect.CommandTimeout = 60
                    ' The parameters are added only after the full statement is built, but before
                    ' execution, so every placeholder written into the WHERE text resolves.
                    cmSelect.Parameters.AddRange(aspParams)

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data set
                        Dim dsPosAdvert As New clsDsPosAdvert
                        ' The adapter runs the sorted query, and the rows keep the ORDER BY order
                        ' in the dataset's PosAdvert table.
                        daAdapter.Fill(dsPosAdvert, "PosAdvert")
                        Return dsPosAdvert
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                ' Rethrown unchanged, as in GetDataSet.
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Like GetDataSet, except that the comparison is chosen per parameter from the runtime type of
    ''' its value. A String value is compared with LIKE, so the caller supplies any wildcards:
    ''' "%Summer%" matches any AdvertFileName containing Summer, while "Summer" with no wildcard
    ''' matches only that text as the server's collation compares it.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosAdvert
        Using trcObject As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstParamExpr As New List(Of String)

                'Add the Sql command text with the column names for the select statement
                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"

                'Add the where expression for each parameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Only a value that is a System.String gets LIKE. Nothing, DBNull, numbers,
                    ' Booleans, Guids and a SqlString value all fall through to =.
                    If TypeOf spParam.Value Is String Then
                        lstParamExpr.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParamExpr.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next spParam

                'Add the where expression to the select statement
                If lstParamExpr.Count > 0 Then
                    ' Mixed conditions are still joined with AND. For example, @AdvertFileName =
                    ' "%.jpg" and @AdvertEnabled = True give "[AdvertFileName] LIKE
                    ' @AdvertFileName AND [AdvertEnabled] = @AdvertEnabled".
                    strSql &= " WHERE " & Join(lstParamExpr.ToArray, " AND ")
                End If

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection)
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddRange(aspParams)

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data set
                        Dim dsPosAdvert As New clsDsPosAdvert
                        ' This fills the dataset's PosAdvert table in the same way as GetDataSet.
                        daAdapter.Fill(dsPosAdvert, "PosAdvert")
                        Return dsPosAdvert
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosAdvert
        Using trcObject As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstParamExpr As New List(Of String)

                'Add the Sql command text with the column names for the select statement
                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"

                'Add the where expression for each parameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The same type test as in GetDataSetLike: only a String value switches the
                    ' condition to LIKE.
                    If TypeOf spParam.Value Is String Then
                        lstParamExpr.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParamExpr.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If

                Next spParam

                'Add the where expression to the select statement
                If lstParamExpr.Count > 0 Then
                    strSql &= " WHERE " & Join(lstParamExpr.ToArray, " AND ")
                End If

                'Allow only column names, sort directions and separators in the ORDER BY clause
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If

                'Add the ORDER BY clause to the Sql statement
                strSql &= " ORDER BY " & strOrderBy

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection)
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddRange(aspParams)

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data set
                        Dim dsPosAdvert As New clsDsPosAdvert
                        ' The rows arrive in the requested order in the PosAdvert table of the new
                        ' dataset.
                        daAdapter.Fill(dsPosAdvert, "PosAdvert")
                        Return dsPosAdvert
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses a fixed statement filtered on AdvertGuid alone. The returned dataset holds every row
    ''' whose AdvertGuid equals the argument. When no row matches, the table is empty and no error
    ''' is raised.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal guidAdvertGuid As System.Guid) As clsDsPosAdvert
        Using trcObject As New modPerformance.TraceObject
            Try
                'Add the Sql command text with the column names for the select statement
                Dim strSql As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid"

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection)
                    cmSelect.CommandTimeout = 60
                    ' AddWithValue infers the parameter type from the Guid argument, so the server
                    ' compares it as a uniqueidentifier and not as text.
                    cmSelect.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data set
                        Dim dsPosAdvert As New clsDsPosAdvert
                        daAdapter.Fill(dsPosAdvert, "PosAdvert")
                        Return dsPosAdvert
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Here the ORDER BY is checked before any SQL is built, so text that fails the check never
    ''' reaches a command. Because the filter fixes a single AdvertGuid, the sort only affects the
    ''' result when more than one row shares that value.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal guidAdvertGuid As System.Guid) As clsDsPosAdvert
        Using trcObject As New modPerformance.TraceObject
            Try
                'Allow only column names, sort directions and separators in the ORDER BY clause
                If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If

                'Add the Sql command text with the column names for the select statement
                Dim strSql As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid ORDER BY " & strOrderBy

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection)
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data set
                        Dim dsPosAdvert As New clsDsPosAdvert
                        ' The rows are returned in the dataset's PosAdvert table in the checked
                        ' order.
                        daAdapter.Fill(dsPosAdvert, "PosAdvert")
                        Return dsPosAdvert
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbPosAdvert.GetDataSet: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same statement and fill as the Guid overload of GetDataSet and returns a whole
    ''' dataset, not a single row. Only the prefix of its error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal guidAdvertGuid As System.Guid) As clsDsPosAdvert
        Using trcObject As New modPerformance.TraceObject
            Try
                'Add the Sql command text with the column names for the select statement
                Dim strSql As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid"

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection)
                    cmSelect.CommandTimeout = 60
                    ' The Guid is sent as a typed parameter, never spliced into the SQL text.
                    cmSelect.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data set
                        Dim dsPosAdvert As New clsDsPosAdvert
                        daAdapter.Fill(dsPosAdvert, "PosAdvert")
                        Return dsPosAdvert
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbPosAdvert.GetRecord: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same equality-only WHERE text as the parameter overload of GetDataSet, with the
    ''' same '@' rule, and returns every matching row in a dataset.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosAdvert
        Using trcObject As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstParamExpr As New List(Of String)

                'Add the Sql command text with the column names for the select statement
                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"

                'Add the where expression for each parameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' "@AdvertEnabled" becomes "[AdvertEnabled] = @AdvertEnabled". Only = is used
                    ' here, so a String value is matched exactly.
                    lstParamExpr.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                'Add the where expression to the select statement
                If lstParamExpr.Count > 0 Then
                    strSql &= " WHERE " & Join(lstParamExpr.ToArray, " AND ")
                End If

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection)
                    cmSelect.CommandTimeout = 60
                    ' The parameters are attached after the statement text is final, so each
                    ' placeholder has its value.
                    cmSelect.Parameters.AddRange(aspParams)

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data set
                        Dim dsPosAdvert As New clsDsPosAdvert
                        daAdapter.Fill(dsPosAdvert, "PosAdvert")
                        Return dsPosAdvert
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbPosAdvert.GetRecord: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like GetDataSetLike: String values are compared with LIKE and all other values with =.
    ''' It returns the whole dataset.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosAdvert
        Using trcObject As New modPerformance.TraceObject
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstParamExpr As New List(Of String)

                'Add the Sql command text with the column names for the select statement
                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"

                'Add the where expression for each parameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Nothing and DBNull are not Strings, so they fall to the = branch.
                    If TypeOf spParam.Value Is String Then
                        lstParamExpr.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParamExpr.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                'Add the where expression to the select statement
                If lstParamExpr.Count > 0 Then
                    strSql &= " WHERE " & Join(lstParamExpr.ToArray, " AND ")
                End If

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection)
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddRange(aspParams)

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data set
                        Dim dsPosAdvert As New clsDsPosAdvert
                        ' Fill places the matching rows in the dataset's PosAdvert table, and an
                        ' empty match gives an empty table.
                        daAdapter.Fill(dsPosAdvert, "PosAdvert")
                        Return dsPosAdvert
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbPosAdvert.GetRecord: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the whole table and returns only its first row, or Nothing if the table is empty. The
    ''' command is bound to stTransaction, which must belong to scConnection or be Nothing. If the
    ''' connection has a pending local transaction and Nothing is passed, SqlClient refuses to
    ''' execute the command.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDrPosAdvert
        Using trcObject As New modPerformance.TraceObject
            Dim drPosAdvert As clsDrPosAdvert = Nothing
            Try
                'Add the Sql command text with the column names for the select statement
                Dim strSql As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data table and take the first row
                        Using dtPosAdvert As New clsDtPosAdvert
                            ' Fill is given the typed table directly, so no table name is needed.
                            daAdapter.Fill(dtPosAdvert)
                            ' The statement has no ORDER BY, so the server decides which row comes
                            ' first. The cast succeeds only when the typed table creates rows of
                            ' clsDrPosAdvert. Otherwise an InvalidCastException is caught and
                            ' wrapped below.
                            If dtPosAdvert.Rows.Count > 0 Then
                                drPosAdvert = DirectCast(dtPosAdvert.Rows(0), clsDrPosAdvert)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbPosAdvert.GetDataRow: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
            ' The return sits after the Try, so the Nothing from an empty result reaches the
            ' caller the same way as a found row.
            Return drPosAdvert
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row matching every parameter by equality, or Nothing when none match,
    ''' reading inside stTransaction. The WHERE text is built as in GetDataSet. With an empty
    ''' parameter list it behaves like the overload above and takes the first row of the whole
    ''' table.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPosAdvert
        Using trcObject As New modPerformance.TraceObject
            Dim drPosAdvert As clsDrPosAdvert = Nothing
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstParamExpr As New List(Of String)

                'Add the Sql command text with the column names for the select statement
                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"

                'Add the where expression for each parameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' "@AdvertGuid" becomes "[AdvertGuid] = @AdvertGuid", which limits the read to
                    ' a single advert key.
                    lstParamExpr.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next spParam

                'Add the where expression to the select statement
                If lstParamExpr.Count > 0 Then
                    strSql &= " WHERE " & Join(lstParamExpr.ToArray, " AND ")
                End If

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    ' The 60-second timeout also applies inside the transaction, and a timeout
                    ' surfaces as a wrapped exception.
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddRange(aspParams)

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data table and take the first row
                        Using dtPosAdvert As New clsDtPosAdvert
                            daAdapter.Fill(dtPosAdvert)
                            ' If several rows match, only the first is returned and the rest are
                            ' ignored, with no ORDER BY deciding which one comes first.
                            If dtPosAdvert.Rows.Count > 0 Then
                                drPosAdvert = DirectCast(dtPosAdvert.Rows(0), clsDrPosAdvert)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbPosAdvert.GetDataRow: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
            ' This returns Nothing when no row matched and the row otherwise.
            Return drPosAdvert
        End Using
    End Function

    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrPosAdvert
        Using trcObject As New modPerformance.TraceObject
            Dim drPosAdvert As clsDrPosAdvert = Nothing
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstParamExpr As New List(Of String)

                'Add the Sql command text with the column names for the select statement
                strSql = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"

                'Add the where expression for each parameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' As in GetDataSetLike, the branch depends only on the runtime type of Value.
                    If TypeOf spParam.Value Is String Then
                        lstParamExpr.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstParamExpr.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                'Add the where expression to the select statement
                If lstParamExpr.Count > 0 Then
                    strSql &= " WHERE " & Join(lstParamExpr.ToArray, " AND ")
                End If

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    ' The timeout is the same 60 seconds as in the other reads.
                    cmSelect.CommandTimeout = 60
                    cmSelect.Parameters.AddRange(aspParams)

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data table and take the first row
                        Using dtPosAdvert As New clsDtPosAdvert
                            daAdapter.Fill(dtPosAdvert)
                            ' Zero matches leave drPosAdvert as Nothing, and the method returns
                            ' that.
                            If dtPosAdvert.Rows.Count > 0 Then
                                drPosAdvert = DirectCast(dtPosAdvert.Rows(0), clsDrPosAdvert)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbPosAdvert.GetDataRow: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
            Return drPosAdvert
        End Using
    End Function

    ''' <summary>
    ''' Returns the row whose AdvertGuid equals the argument, or Nothing, reading inside
    ''' stTransaction. If several rows share the value, the first one the server returns is used.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidAdvertGuid As System.Guid) As clsDrPosAdvert
        Using trcObject As New modPerformance.TraceObject
            Dim drPosAdvert As clsDrPosAdvert = Nothing
            Try
                'Add the Sql command text with the column names for the select statement
                Dim strSql As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert] WHERE [AdvertGuid] = @AdvertGuid"

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    cmSelect.CommandTimeout = 60
                    ' The Guid is passed as a typed parameter, so the comparison is done as a
                    ' uniqueidentifier.
                    cmSelect.Parameters.AddWithValue("@AdvertGuid", guidAdvertGuid)

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data table and take the first row
                        Using dtPosAdvert As New clsDtPosAdvert
                            daAdapter.Fill(dtPosAdvert)
                            ' Only the first row is taken. A missing row is reported as Nothing,
                            ' not as an exception.
                            If dtPosAdvert.Rows.Count > 0 Then
                                drPosAdvert = DirectCast(dtPosAdvert.Rows(0), clsDrPosAdvert)
                            End If
                        End Using
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                Throw New ApplicationException("clsDbPosAdvert.GetDataRow: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
            ' This returns Nothing when no advert has the given Guid.
            Return drPosAdvert
        End Using
    End Function

    ''' <summary>
    ''' Reads every row of PosAdvert inside stTransaction and returns the filled typed table itself.
    ''' Nothing disposes the table here, so the caller owns it. The same transaction rule applies as
    ''' for GetDataRow.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDtPosAdvert
        Using trcObject As New modPerformance.TraceObject
            Try
                'Add the Sql command text with the column names for the select statement
                Dim strSql As String = "SELECT [AdvertGuid], [AdvertLength], [AdvertFrequency], [AdvertDisplayCount], [AdvertFileName], [AdvertEnabled] FROM [PosAdvert]"

                'Create the command object
                Using cmSelect As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    ' Reading the whole table is bounded by the same 60-second timeout.
                    cmSelect.CommandTimeout = 60

                    'Create the data adapter
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmSelect)

                        'Fill the data table
                        Dim dtPosAdvert As New clsDtPosAdvert
                        daAdapter.Fill(dtPosAdvert)
                        ' Returning from inside the Using blocks disposes the adapter and the
                        ' command, while the filled table remains usable by the caller.
                        Return dtPosAdvert
                    End Using
                End Using
            Catch exThreadAbort As Threading.ThreadAbortException
                trcObject.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trcObject.Exception(exError)
                ' The message prefix names GetDataTable, and the original exception is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbPosAdvert.GetDataTable: Error retrieving data from table ""PosAdvert"": " & exError.Message, exError)
            End Try
        End Using
    End Function

#End Region

End Class
