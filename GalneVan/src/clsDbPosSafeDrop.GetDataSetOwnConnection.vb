' Reads rows of the PosSafeDrop table into either a clsDtPosSafeDrop table or a clsDsPosSafeDrop
' dataset, and every call opens its own connection from g_strConnectionString that is disposed
' when the call ends. Each query selects the same six columns. Callers narrow it either by one
' Guid key, or by SqlParameter objects whose names, minus the leading '@', become column names in
' an AND-joined WHERE clause. The Like variants compare String values with LIKE and all other
' values with =, while the plain parameter variants always use =. Sort variants append an ORDER BY
' whose text must first pass CheckSafeDropOrderBy, and each query method logs its failures through
' a TraceObject before rethrowing.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSafeDrop
    ''' <summary>
    ''' Builds the WHERE clause from the parameters themselves: each name must start with '@', and
    ''' the name with its '@' trimmed is bracketed as the column. The parameter object is then bound
    ''' to the command, so the value never enters the SQL text. With no parameters, the query
    ''' returns every row.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSafeDrop
        Using MyTrace As New TraceObject()
            Try
                ' Collects one condition per parameter. They are AND-joined later, so a row is
                ' returned only if every condition holds.
                Dim astrWhere As New List(Of String)
                Dim strSelect As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                For Each spParam As SqlParameter In aspParams
                    ' A name without '@' would not match the placeholder written into the SQL, so
                    ' it is rejected. The throw is inside Try, so callers receive it wrapped by
                    ' the generic Catch with the "Error retrieving data" prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        ' String values use LIKE, so the caller supplies any wildcards (% or _),
                        ' and a string without them matches like equality. Example: @SafeDropUser
                        ' = "A%" gives [SafeDropUser] LIKE @SafeDropUser.
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values, DBNull included, use =. Under SQL Server's default
                        ' null handling, a comparison with NULL matches no row.
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Example: @SafeDropUser "A%" and @SafeDropTerminal 3 yield WHERE [SafeDropUser]
                ' LIKE @SafeDropUser AND [SafeDropTerminal] = @SafeDropTerminal. An empty
                ' ParamArray leaves the WHERE clause off.
                If astrWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If
                ' The connection is disposed at End Using, which closes it whether the Return
                ' below runs or an exception escapes.
                Using csnLocal As New SqlConnection(g_strConnectionString)
                    csnLocal.Open()
                    Using comLocal As New SqlCommand(strSelect, csnLocal)
                        ' After sixty seconds the command fails with a timeout SqlException, which
                        ' the generic Catch then wraps.
                        comLocal.CommandTimeout = 60

                        ' Binds the caller's own SqlParameter objects to this command. ADO.NET
                        ' refuses a parameter that another command's collection still holds, so
                        ' each call should be given parameter objects not attached elsewhere.
                        comLocal.Parameters.AddRange(aspParams)
                        Using daLocal As New SqlDataAdapter(comLocal)
                            Dim dtLocal As New clsDtPosSafeDrop()
                            ' Fill finds the connection already open and leaves it open. A query
                            ' with no matching rows returns an empty typed table, not Nothing.
                            daLocal.Fill(dtLocal)
                            Return dtLocal
                        End Using
                    End Using
                    csnLocal.Close()
                End Using
            Catch myException As Threading.ThreadAbortException
                ' This Catch must stay before the general one, because VB takes the first matching
                ' Catch. The bare Throw keeps the original stack trace after logging.
                MyTrace.Exception(myException)
                'Do not throw a new exception
                Throw
            Catch myException As Exception
                ' Any other failure, including the '@' check and rejected sort strings, is logged
                ' and then wrapped. The prefix text is fixed, so the real cause and stack trace
                ' are in the inner exception.
                MyTrace.Exception(myException)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & myException.Message, myException)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same LIKE/= filter as GetDataTableLike, with an ORDER BY appended after the WHERE
    ''' clause. The sort text is spliced into the SQL directly, which is why it must pass
    ''' CheckSafeDropOrderBy first.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosSafeDrop
        Using MyTrace As New TraceObject()
            Try
                Dim astrWhere As New List(Of String)
                Dim strSelect As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If
                ' ORDER BY must follow WHERE, so it is appended only after the conditions are in
                ' place. An empty or invalid sort string throws here, before any connection is
                ' opened. Example: "SafeDropDate DESC" ends the statement with ORDER BY
                ' SafeDropDate DESC.
                strSelect &= " ORDER BY " & CheckSafeDropOrderBy(strOrderBy)
                Using csnLocal As New SqlConnection(g_strConnectionString)
                    csnLocal.Open()
                    Using comLocal As New SqlCommand(strSelect, csnLocal)
                        comLocal.CommandTimeout = 60

                        comLocal.Parameters.AddRange(aspParams)
                        Using daLocal As New SqlDataAdapter(comLocal)
                            Dim dtLocal As New clsDtPosSafeDrop()
                            daLocal.Fill(dtLocal)
                            Return dtLocal
                        End Using
                    End Using
                    csnLocal.Close()
                End Using
            Catch myException As Threading.ThreadAbortException
                MyTrace.Exception(myException)
                'Do not throw a new exception
                Throw
            Catch myException As Exception
                MyTrace.Exception(myException)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & myException.Message, myException)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fetches the rows whose SafeDropGuid equals the given key into a typed table. An unmatched
    ''' key returns an empty table.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal guidSafeDropGuid As Guid) As clsDtPosSafeDrop
        Using MyTrace As New TraceObject()
            Try
                Dim strSelect As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid"

                Using csnLocal As New SqlConnection(g_strConnectionString)
                    csnLocal.Open()
                    Using comLocal As New SqlCommand(strSelect, csnLocal)
                        comLocal.CommandTimeout = 60

                        ' AddWithValue infers the SQL type from the Guid value (uniqueidentifier).
                        ' The name must match the @SafeDropGuid placeholder in the query text.
                        comLocal.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
                        Using daLocal As New SqlDataAdapter(comLocal)
                            Dim dtLocal As New clsDtPosSafeDrop()
                            daLocal.Fill(dtLocal)
                            Return dtLocal
                        End Using
                    End Using
                    csnLocal.Close()
                End Using
            Catch myException As Threading.ThreadAbortException
                MyTrace.Exception(myException)
                'Do not throw a new exception
                Throw
            Catch myException As Exception
                MyTrace.Exception(myException)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & myException.Message, myException)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Does a key lookup as in GetDataTable, plus a validated ORDER BY, which affects the result
    ''' only if more than one row shares the key.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidSafeDropGuid As Guid) As clsDtPosSafeDrop
        Using MyTrace As New TraceObject()
            Try
                ' CheckSafeDropOrderBy runs while the string is being built. A bad sort order
                ' therefore fails inside Try and is reported wrapped, without opening a
                ' connection.
                Dim strSelect As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid ORDER BY " & CheckSafeDropOrderBy(strOrderBy)

                Using csnLocal As New SqlConnection(g_strConnectionString)
                    csnLocal.Open()
                    Using comLocal As New SqlCommand(strSelect, csnLocal)
                        comLocal.CommandTimeout = 60

                        comLocal.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
                        Using daLocal As New SqlDataAdapter(comLocal)
                            Dim dtLocal As New clsDtPosSafeDrop()
                            daLocal.Fill(dtLocal)
                            Return dtLocal
                        End Using
                    End Using
                    csnLocal.Close()
                End Using
            Catch myException As Threading.ThreadAbortException
                MyTrace.Exception(myException)
                'Do not throw a new exception
                Throw
            Catch myException As Exception
                MyTrace.Exception(myException)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataTable: Error retrieving data from table ""PosSafeDrop"": " & myException.Message, myException)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads every row of the table, unfiltered and unsorted, into a new typed dataset.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsPosSafeDrop
        Using MyTrace As New TraceObject()
            Try
                Dim strSelect As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                Using csnLocal As New SqlConnection(g_strConnectionString)
                    csnLocal.Open()
                    Using comLocal As New SqlCommand(strSelect, csnLocal)
                        comLocal.CommandTimeout = 60

                        Using daLocal As New SqlDataAdapter(comLocal)
                            Dim dsLocal As New clsDsPosSafeDrop()
                            ' Rows go into the dataset's table named PosSafeDrop, and Fill creates
                            ' a table of that name if the dataset has none. The name must
                            ' therefore match the typed dataset's own table for its typed
                            ' accessors to see the rows.
                            daLocal.Fill(dsLocal, "PosSafeDrop")
                            Return dsLocal
                        End Using
                    End Using
                    csnLocal.Close()
                End Using
            Catch myException As Threading.ThreadAbortException
                MyTrace.Exception(myException)
                'Do not throw a new exception
                Throw
            Catch myException As Exception
                MyTrace.Exception(myException)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & myException.Message, myException)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows, ordered by a sort string that CheckSafeDropOrderBy has accepted. It is
    ''' appended right after FROM because there is no WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosSafeDrop
        Using MyTrace As New TraceObject()
            Try
                Dim strSelect As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] ORDER BY " & CheckSafeDropOrderBy(strOrderBy)
                Using csnLocal As New SqlConnection(g_strConnectionString)
                    csnLocal.Open()
                    Using comLocal As New SqlCommand(strSelect, csnLocal)
                        comLocal.CommandTimeout = 60

                        Using daLocal As New SqlDataAdapter(comLocal)
                            Dim dsLocal As New clsDsPosSafeDrop()
                            daLocal.Fill(dsLocal, "PosSafeDrop")
                            Return dsLocal
                        End Using
                    End Using
                    csnLocal.Close()
                End Using
            Catch myException As Threading.ThreadAbortException
                MyTrace.Exception(myException)
                'Do not throw a new exception
                Throw
            Catch myException As Exception
                MyTrace.Exception(myException)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & myException.Message, myException)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Unlike the Like variants, every parameter becomes an equality test whatever its value type,
    ''' so a String value containing % is compared literally.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop
        Using MyTrace As New TraceObject()
            Try
                Dim astrWhere As New List(Of String)
                Dim strSelect As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Example: @SafeDropShiftID = 7 becomes [SafeDropShiftID] =
                        ' @SafeDropShiftID.
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If
                Using csnLocal As New SqlConnection(g_strConnectionString)
                    csnLocal.Open()
                    Using comLocal As New SqlCommand(strSelect, csnLocal)
                        comLocal.CommandTimeout = 60

                        comLocal.Parameters.AddRange(aspParams)
                        Using daLocal As New SqlDataAdapter(comLocal)
                            Dim dsLocal As New clsDsPosSafeDrop()
                            daLocal.Fill(dsLocal, "PosSafeDrop")
                            Return dsLocal
                        End Using
                    End Using
                    csnLocal.Close()
                End Using
            Catch myException As Threading.ThreadAbortException
                MyTrace.Exception(myException)
                'Do not throw a new exception
                Throw
            Catch myException As Exception
                MyTrace.Exception(myException)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & myException.Message, myException)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Applies the equality filter of GetDataSet(ParamArray) plus a validated ORDER BY. The first
    ''' argument is the sort text and the remaining arguments are the filters.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop
        Using MyTrace As New TraceObject()
            Try
                Dim astrWhere As New List(Of String)
                Dim strSelect As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If
                ' Example: strOrderBy "SafeDropAmount DESC" with @SafeDropTerminal 2 gives WHERE
                ' [SafeDropTerminal] = @SafeDropTerminal ORDER BY SafeDropAmount DESC.
                strSelect &= " ORDER BY " & CheckSafeDropOrderBy(strOrderBy)
                Using csnLocal As New SqlConnection(g_strConnectionString)
                    csnLocal.Open()
                    Using comLocal As New SqlCommand(strSelect, csnLocal)
                        comLocal.CommandTimeout = 60

                        comLocal.Parameters.AddRange(aspParams)
                        Using daLocal As New SqlDataAdapter(comLocal)
                            Dim dsLocal As New clsDsPosSafeDrop()
                            daLocal.Fill(dsLocal, "PosSafeDrop")
                            Return dsLocal
                        End Using
                    End Using
                    csnLocal.Close()
                End Using
            Catch myException As Threading.ThreadAbortException
                MyTrace.Exception(myException)
                'Do not throw a new exception
                Throw
            Catch myException As Exception
                MyTrace.Exception(myException)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & myException.Message, myException)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like GetDataTableLike but returns a dataset: String values use LIKE, other values use
    ''' =, and the results land in the dataset's PosSafeDrop table.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop
        Using MyTrace As New TraceObject()
            Try
                Dim astrWhere As New List(Of String)
                Dim strSelect As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If
                Using csnLocal As New SqlConnection(g_strConnectionString)
                    csnLocal.Open()
                    Using comLocal As New SqlCommand(strSelect, csnLocal)
                        comLocal.CommandTimeout = 60

                        comLocal.Parameters.AddRange(aspParams)
                        Using daLocal As New SqlDataAdapter(comLocal)
                            Dim dsLocal As New clsDsPosSafeDrop()
                            daLocal.Fill(dsLocal, "PosSafeDrop")
                            Return dsLocal
                        End Using
                    End Using
                    csnLocal.Close()
                End Using
            Catch myException As Threading.ThreadAbortException
                MyTrace.Exception(myException)
                'Do not throw a new exception
                Throw
            Catch myException As Exception
                MyTrace.Exception(myException)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & myException.Message, myException)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like GetDataTableLikeSort but returns a dataset. The sort string is validated after
    ''' the WHERE clause is built, so a bad '@' name is reported before a bad sort order.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop
        Using MyTrace As New TraceObject()
            Try
                Dim astrWhere As New List(Of String)
                Dim strSelect As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhere.Count > 0 Then
                    strSelect &= " WHERE " & Join(astrWhere.ToArray(), " AND ")
                End If
                strSelect &= " ORDER BY " & CheckSafeDropOrderBy(strOrderBy)
                Using csnLocal As New SqlConnection(g_strConnectionString)
                    csnLocal.Open()
                    Using comLocal As New SqlCommand(strSelect, csnLocal)
                        comLocal.CommandTimeout = 60

                        comLocal.Parameters.AddRange(aspParams)
                        Using daLocal As New SqlDataAdapter(comLocal)
                            Dim dsLocal As New clsDsPosSafeDrop()
                            daLocal.Fill(dsLocal, "PosSafeDrop")
                            Return dsLocal
                        End Using
                    End Using
                    csnLocal.Close()
                End Using
            Catch myException As Threading.ThreadAbortException
                MyTrace.Exception(myException)
                'Do not throw a new exception
                Throw
            Catch myException As Exception
                MyTrace.Exception(myException)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & myException.Message, myException)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Does a key lookup into a typed dataset. An unmatched key leaves the PosSafeDrop table empty,
    ''' and the dataset is still returned.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal guidSafeDropGuid As Guid) As clsDsPosSafeDrop
        Using MyTrace As New TraceObject()
            Try
                Dim strSelect As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid"

                Using csnLocal As New SqlConnection(g_strConnectionString)
                    csnLocal.Open()
                    Using comLocal As New SqlCommand(strSelect, csnLocal)
                        comLocal.CommandTimeout = 60

                        comLocal.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
                        Using daLocal As New SqlDataAdapter(comLocal)
                            Dim dsLocal As New clsDsPosSafeDrop()
                            daLocal.Fill(dsLocal, "PosSafeDrop")
                            Return dsLocal
                        End Using
                    End Using
                    csnLocal.Close()
                End Using
            Catch myException As Threading.ThreadAbortException
                MyTrace.Exception(myException)
                'Do not throw a new exception
                Throw
            Catch myException As Exception
                MyTrace.Exception(myException)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & myException.Message, myException)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Does a key lookup with a validated ORDER BY and returns the result as a dataset.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidSafeDropGuid As Guid) As clsDsPosSafeDrop
        Using MyTrace As New TraceObject()
            Try
                Dim strSelect As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid ORDER BY " & CheckSafeDropOrderBy(strOrderBy)

                Using csnLocal As New SqlConnection(g_strConnectionString)
                    csnLocal.Open()
                    Using comLocal As New SqlCommand(strSelect, csnLocal)
                        comLocal.CommandTimeout = 60
                        comLocal.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
                        Using daLocal As New SqlDataAdapter(comLocal)
                            Dim dsLocal As New clsDsPosSafeDrop()
                            daLocal.Fill(dsLocal, "PosSafeDrop")
                            Return dsLocal
                        End Using
                    End Using
                    csnLocal.Close()
                End Using
            Catch myException As Threading.ThreadAbortException
                MyTrace.Exception(myException)
                'Do not throw a new exception
                Throw
            Catch myException As Exception
                MyTrace.Exception(myException)
                Throw New ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & myException.Message, myException)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same keyed query as GetDataSet(Guid) and returns the same dataset shape; only the
    ''' prefix of the wrapped error message differs. Callers must check the row count themselves,
    ''' since a key with no match still returns a dataset.
    ''' </summary>
    Friend Shared Function GetRecord(guidSafeDropGuid As Guid) As clsDsPosSafeDrop
        Using MyTrace As New TraceObject()
            Try
                Dim strSelect As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid"
                Using csnLocal As New SqlConnection(g_strConnectionString)
                    csnLocal.Open()
                    Using comLocal As New SqlCommand(strSelect, csnLocal)
                        comLocal.CommandTimeout = 60
                        comLocal.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
                        Using adaLocal As New SqlDataAdapter(comLocal)
                            Dim dsLocal As New clsDsPosSafeDrop()
                            adaLocal.Fill(dsLocal, "PosSafeDrop")
                            Return dsLocal
                        End Using
                    End Using
                    csnLocal.Close()
                End Using
            Catch myException As Threading.ThreadAbortException
                MyTrace.Exception(myException)
                'Do not throw a new exception
                Throw
            Catch myException As Exception
                MyTrace.Exception(myException)
                Throw New ApplicationException("clsDbPosSafeDrop.GetRecord: Error retrieving data from table ""PosSafeDrop"": " & myException.Message, myException)
            End Try
        End Using
    End Function

    'Only allows a comma separated list of known columns, each optionally followed by ASC or DESC
    Private Shared Function CheckSafeDropOrderBy(ByVal strOrderBy As String) As String
        ' The allowed names are compared case-insensitively, so "safedropdate" passes and is sent
        ' to the server exactly as written.
        Dim astrColumns() As String = {"SafeDropGuid", "SafeDropDate", "SafeDropShiftID", "SafeDropUser", "SafeDropTerminal", "SafeDropAmount"}
        ' VB's Split turns an empty string into one empty element, which has no words and so is
        ' rejected. A trailing comma likewise produces an empty part that fails.
        For Each strPart As String In Split(strOrderBy, ",")
            ' Splitting on spaces and tabs with empty entries removed lets "SafeDropDate   DESC"
            ' and " SafeDropUser" pass. Any other whitespace, such as a line break, stays inside a
            ' word and makes that word fail the checks below.
            Dim astrWords() As String = strPart.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            ' A part is well formed only as one word, or as two words whose second is ASC or DESC
            ' in any case. A part with three words, such as "SafeDropDate DESC X", fails here.
            Dim blnValid As Boolean = astrWords.Length = 1 OrElse (astrWords.Length = 2 AndAlso (String.Equals(astrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrWords(1), "DESC", StringComparison.OrdinalIgnoreCase)))
            If blnValid Then
                Dim strColumn As String = astrWords(0)
                ' One pair of surrounding brackets is removed before the lookup, so [SafeDropUser]
                ' matches. The length check stops a lone "[" from being treated as bracketed,
                ' which would make Substring get a negative length.
                If strColumn.Length >= 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
                    strColumn = strColumn.Substring(1, strColumn.Length - 2)
                End If
                ' Example: "SafeDropDate DESC, [SafeDropUser]" splits into "SafeDropDate DESC" and
                ' " [SafeDropUser]". Both parts pass, so the whole string is accepted.
                blnValid = astrColumns.Contains(strColumn, StringComparer.OrdinalIgnoreCase)
            End If
            If Not blnValid Then
                ' The message carries the whole original text. Callers see this exception wrapped
                ' in their own ApplicationException, because every call site is inside a Try.
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next
        ' Returns the input unchanged, brackets and casing included, since every part has been
        ' shown to be a listed column with an optional direction.
        Return strOrderBy
    End Function
End Class
