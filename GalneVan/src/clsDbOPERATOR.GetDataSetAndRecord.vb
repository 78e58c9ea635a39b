' Reads rows of the OPERATOR table from SQL Server into the typed clsDsOPERATOR dataset, the
' clsDtOPERATOR table or a single clsDrOPERATOR row. Every shared method builds a SELECT over the
' same ten columns. It may add a WHERE clause from an operator code or from caller-supplied
' SqlParameters (equality, or LIKE for string values), and may append a caller sort expression
' that must first pass a regular-expression check. It then opens a connection from
' g_strConnectionString and fills a new result, with a 5-second command timeout. Failures go to a
' TraceObject that wraps each call; a ThreadAbortException is rethrown unchanged, and any other
' exception is wrapped in an ApplicationException that keeps the original as its inner exception.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public NotInheritable Class clsDbOPERATOR
    ''' <summary>
    ''' Returns the rows whose fldOperatorCode equals the given code, sorted by strOrderBy, as a
    ''' bare typed table rather than a dataset.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal shtfldOperatorCode As Short) As clsDbOPERATOR.clsDtOPERATOR
        Using objModPerfLogExec As New TraceObject
            Try
                ' The sort text is concatenated into the SQL, so it must match this pattern first.
                ' The pattern accepts one or more comma-separated terms made only of word
                ' characters, dots and square brackets, each optionally followed by ASC or DESC in
                ' any case. For example, "fldOperatorName desc, [fldOperatorCode]" passes, while
                ' an empty string, "fldOperatorName; x" or a term with parentheses fails.
                If Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    ' This throw is inside the Try, so the generic Catch below wraps it: callers
                    ' receive an ApplicationException whose InnerException is this
                    ' ArgumentException.
                    Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                End If
                ' The ORDER BY clause comes last, after the parameterised WHERE, and is only
                ' reached once the validation above has passed.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] " _
                                     & "FROM [OPERATOR] " _
                                     & "WHERE [fldOperatorCode] = @fldOperatorCode " _
                                     & "ORDER BY " & strOrderBy
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        ' Five seconds; a slower query raises a SqlException, which reaches the
                        ' caller wrapped in an ApplicationException.
                        cmCommand.CommandTimeout = 5
                        ' AddWithValue infers the SQL type from the Short argument (SmallInt), and
                        ' the value is bound as a parameter rather than spliced into the text.
                        cmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Dim dt As New clsDtOPERATOR
                            ' Fill without a table name loads straight into the typed table,
                            ' matching result columns to its columns by name.
                            daAdapter.Fill(dt)
                            ' Returning from inside the Using blocks still disposes the adapter,
                            ' command and connection, so no connection outlives the call.
                            Return dt
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch excError As System.Threading.ThreadAbortException
                objModPerfLogExec.Exception(excError)
                Throw
            Catch excError As Exception
                objModPerfLogExec.Exception(excError)
                ' The message carries the original error text and the original exception is kept
                ' as InnerException, so SqlException details stay reachable.
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns every row of OPERATOR with no filter and no defined order.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsOPERATOR
        Using objModPerfLogExec As New TraceObject
            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] " _
                                     & "FROM [OPERATOR]"
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Dim ds As New clsDsOPERATOR
                            ' Naming the source table "OPERATOR" makes Fill load into the
                            ' dataset's table of that name.
                            daAdapter.Fill(ds, "OPERATOR")
                            Return ds
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch excError As System.Threading.ThreadAbortException
                objModPerfLogExec.Exception(excError)
                Throw
            Catch excError As Exception
                objModPerfLogExec.Exception(excError)
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns all rows of OPERATOR, sorted by a caller expression that must pass the same pattern
    ''' check as the other sort methods.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsOPERATOR
        Using objModPerfLogExec As New TraceObject
            Try
                If Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                End If
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] " _
                                     & "FROM [OPERATOR] " _
                                     & "ORDER BY " & strOrderBy
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Dim ds As New clsDsOPERATOR
                            daAdapter.Fill(ds, "OPERATOR")
                            Return ds
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch excError As System.Threading.ThreadAbortException
                objModPerfLogExec.Exception(excError)
                Throw
            Catch excError As Exception
                objModPerfLogExec.Exception(excError)
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Filters OPERATOR by equality on each supplied parameter, combined with AND; the column to
    ''' compare comes from each parameter's name.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATOR
        Using objModPerfLogExec As New TraceObject
            Try
                Dim lstWhereClause As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] " _
                                     & "FROM [OPERATOR]"
                ' Each parameter becomes one condition. For example, a parameter named
                ' "@fldOperatorActive" with value True produces "[fldOperatorActive] =
                ' @fldOperatorActive".
                For Each spParam As SqlParameter In aspParams
                    ' A name without a leading '@' is rejected before any SQL runs; the resulting
                    ' ApplicationException is wrapped again by the generic Catch.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim removes '@' from both ends of the name, so only the bare column
                        ' name goes inside the brackets.
                        lstWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With no parameters no WHERE is added, and the call returns every row, just as
                ' the parameterless GetDataSet does.
                If lstWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereClause.ToArray(), " AND ")
                End If
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5
                        ' The same parameter objects named in the WHERE text are attached here so
                        ' their values bind to the placeholders built above.
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Dim ds As New clsDsOPERATOR
                            daAdapter.Fill(ds, "OPERATOR")
                            Return ds
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch excError As System.Threading.ThreadAbortException
                objModPerfLogExec.Exception(excError)
                Throw
            Catch excError As Exception
                objModPerfLogExec.Exception(excError)
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Combines the equality filter of GetDataSet(aspParams) with a validated ORDER BY. The WHERE
    ''' is built first so ORDER BY lands after it in the SQL.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATOR
        Using objModPerfLogExec As New TraceObject
            Try
                Dim lstWhereClause As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] " _
                                     & "FROM [OPERATOR]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereClause.ToArray(), " AND ")
                End If
                ' The sort check runs after the WHERE text is built but before any connection is
                ' opened, so a bad sort expression never reaches the server.
                If Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                End If
                strSQL &= " ORDER BY " & strOrderBy
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Dim ds As New clsDsOPERATOR
                            daAdapter.Fill(ds, "OPERATOR")
                            Return ds
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch excError As System.Threading.ThreadAbortException
                objModPerfLogExec.Exception(excError)
                Throw
            Catch excError As Exception
                objModPerfLogExec.Exception(excError)
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Like GetDataSet(aspParams), except that parameters holding a String value are compared with
    ''' LIKE, so callers can include SQL wildcards such as '%' in the value.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATOR
        Using objModPerfLogExec As New TraceObject
            Try
                Dim lstWhereClause As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] " _
                                     & "FROM [OPERATOR]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The choice depends on the runtime type of Value. For example,
                        ' "@fldOperatorName" = "Ad%" gives "[fldOperatorName] LIKE
                        ' @fldOperatorName", while a Short, a Boolean, DBNull or Nothing falls to
                        ' the '=' branch.
                        If TypeOf spParam.Value Is String Then
                            lstWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If lstWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereClause.ToArray(), " AND ")
                End If
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Dim ds As New clsDsOPERATOR
                            daAdapter.Fill(ds, "OPERATOR")
                            Return ds
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch excError As System.Threading.ThreadAbortException
                objModPerfLogExec.Exception(excError)
                Throw
            Catch excError As Exception
                objModPerfLogExec.Exception(excError)
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Applies the LIKE-or-equality filter of GetDataSetLike, then a validated ORDER BY appended
    ''' after the WHERE.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATOR
        Using objModPerfLogExec As New TraceObject
            Try
                Dim lstWhereClause As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] " _
                                     & "FROM [OPERATOR]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        If TypeOf spParam.Value Is String Then
                            lstWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If lstWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereClause.ToArray(), " AND ")
                End If
                ' The same sort pattern as the other sort methods; it is checked only after the
                ' filter loop, so a parameter-name error is reported before a sort error.
                If Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                End If
                strSQL &= " ORDER BY " & strOrderBy
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Dim ds As New clsDsOPERATOR
                            daAdapter.Fill(ds, "OPERATOR")
                            Return ds
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch excError As System.Threading.ThreadAbortException
                objModPerfLogExec.Exception(excError)
                Throw
            Catch excError As Exception
                objModPerfLogExec.Exception(excError)
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns the rows whose fldOperatorCode equals the given Short, filled into a new typed
    ''' dataset.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal shtfldOperatorCode As Short) As clsDsOPERATOR
        Using objModPerfLogExec As New TraceObject
            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] " _
                                     & "FROM [OPERATOR] " _
                                     & "WHERE [fldOperatorCode] = @fldOperatorCode"
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5
                        cmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Dim ds As New clsDsOPERATOR
                            daAdapter.Fill(ds, "OPERATOR")
                            Return ds
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch excError As System.Threading.ThreadAbortException
                objModPerfLogExec.Exception(excError)
                Throw
            Catch excError As Exception
                objModPerfLogExec.Exception(excError)
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same filter as GetDataSet(Short), with a validated ORDER BY placed after the WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal shtfldOperatorCode As Short) As clsDsOPERATOR
        Using objModPerfLogExec As New TraceObject
            Try
                ' Validation happens before the SQL string is even built, so a rejected sort
                ' expression produces no query at all.
                If Not Regex.IsMatch(strOrderBy, "^\s*[\w\.\[\]]+(\s+(ASC|DESC))?(\s*,\s*[\w\.\[\]]+(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
                End If
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] " _
                                     & "FROM [OPERATOR] " _
                                     & "WHERE [fldOperatorCode] = @fldOperatorCode " _
                                     & "ORDER BY " & strOrderBy
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5
                        cmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Dim ds As New clsDsOPERATOR
                            daAdapter.Fill(ds, "OPERATOR")
                            Return ds
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch excError As System.Threading.ThreadAbortException
                objModPerfLogExec.Exception(excError)
                Throw
            Catch excError As Exception
                objModPerfLogExec.Exception(excError)
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Runs the same query as GetDataSet(Short) and returns a dataset, not a row. Nothing here
    ''' limits the result to one row, so callers must check the row count themselves, including
    ''' zero.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal shtfldOperatorCode As Short) As clsDsOPERATOR
        Using objModPerfLogExec As New TraceObject
            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] " _
                                     & "FROM [OPERATOR] " _
                                     & "WHERE [fldOperatorCode] = @fldOperatorCode"
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5
                        cmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Dim ds As New clsDsOPERATOR
                            daAdapter.Fill(ds, "OPERATOR")
                            Return ds
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch excError As System.Threading.ThreadAbortException
                objModPerfLogExec.Exception(excError)
                Throw
            Catch excError As Exception
                objModPerfLogExec.Exception(excError)
                Throw New ApplicationException("clsDbOPERATOR.GetRecord: Error retrieving data from table ""OPERATOR"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same equality filter and results as GetDataSet(aspParams); only the name in the error
    ''' message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATOR
        Using objModPerfLogExec As New TraceObject
            Try
                Dim lstWhereClause As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] " _
                                     & "FROM [OPERATOR]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        lstWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereClause.ToArray(), " AND ")
                End If
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Dim ds As New clsDsOPERATOR
                            daAdapter.Fill(ds, "OPERATOR")
                            Return ds
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch excError As System.Threading.ThreadAbortException
                objModPerfLogExec.Exception(excError)
                Throw
            Catch excError As Exception
                objModPerfLogExec.Exception(excError)
                Throw New ApplicationException("clsDbOPERATOR.GetRecord: Error retrieving data from table ""OPERATOR"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same LIKE-for-strings, equality-otherwise filter as GetDataSetLike; returns a dataset that
    ''' may hold any number of rows.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsOPERATOR
        Using objModPerfLogExec As New TraceObject
            Try
                Dim lstWhereClause As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] " _
                                     & "FROM [OPERATOR]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' String values give LIKE, all other values give '='. This mirrors
                        ' GetDataSetLike, so both methods must be changed together to stay
                        ' consistent.
                        If TypeOf spParam.Value Is String Then
                            lstWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                        Else
                            lstWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If lstWhereClause.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhereClause.ToArray(), " AND ")
                End If
                Using cnConnection As New SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmCommand As New SqlCommand(strSQL, cnConnection)
                        cmCommand.CommandTimeout = 5
                        cmCommand.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmCommand)
                            Dim ds As New clsDsOPERATOR
                            daAdapter.Fill(ds, "OPERATOR")
                            Return ds
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch excError As System.Threading.ThreadAbortException
                objModPerfLogExec.Exception(excError)
                Throw
            Catch excError As Exception
                objModPerfLogExec.Exception(excError)
                Throw New ApplicationException("clsDbOPERATOR.GetRecord: Error retrieving data from table ""OPERATOR"": " & excError.Message, excError)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Runs an unfiltered SELECT on a connection the caller supplies and returns only the first row
    ''' read, or Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbOPERATOR.clsDrOPERATOR
        Using objModPerfLogExec As New TraceObject
            ' Declared outside the Try so the single Return after the Try/Catch covers both the
            ' empty and the found case.
            Dim drRecord As clsDbOPERATOR.clsDrOPERATOR = Nothing
            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] " _
                                     & "FROM [OPERATOR]"
                ' The connection belongs to the caller. This method neither creates nor disposes
                ' it, and it is not opened here; the adapter's Fill handles a closed connection.
                Using cmCommand As New SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    Using daAdapter As New SqlDataAdapter(cmCommand)
                        ' A fresh typed table is filled so that its rows are clsDrOPERATOR
                        ' instances, which the DirectCast below relies on.
                        Using dt As New clsDbOPERATOR.clsDtOPERATOR
                            daAdapter.Fill(dt)
                            ' No ORDER BY is applied, so which row comes first is decided by the
                            ' server. An empty table leaves drRecord as Nothing.
                            If dt.Rows.Count > 0 Then
                                drRecord = DirectCast(dt.Rows(0), clsDbOPERATOR.clsDrOPERATOR)
                            End If
                        End Using
                    End Using
                End Using
            Catch excError As System.Threading.ThreadAbortException
                objModPerfLogExec.Exception(excError)
                Throw
            Catch excError As Exception
                objModPerfLogExec.Exception(excError)
                ' Any failure, including a problem with the supplied connection, is wrapped the
                ' same way as in the other methods, so no row is returned after an error.
                Throw New ApplicationException("clsDbOPERATOR.GetDataRow: Error retrieving data from table ""OPERATOR"": " & excError.Message, excError)
            End Try
            ' Reached only when no exception escaped, returning either the first row or Nothing.
            Return drRecord
        End Using
    End Function
End Class
