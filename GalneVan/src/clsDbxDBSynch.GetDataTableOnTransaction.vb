Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbxDBSynch

#Region "Public Functions"

    ''' <summary>
    ''' Returns a single DataRow for the xDBSynch table matching the supplied criteria
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray  aspParams() As SqlParameter) As clsDrxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            'Define the result variable
            Dim drResult As clsDrxDBSynch = Nothing

            ' Reads the first row whose columns equal every supplied parameter. The connection may
            ' be passed closed, because Fill opens it and closes it again itself. stTransaction
            ' may be Nothing only when no transaction is pending on the connection; otherwise
            ' SqlCommand refuses to run.
            Try
                'Define the SQL statement variable
                Dim strCmd As String
                ' The same six-column list is repeated in every method of this class, so a change
                ' to the table needs each copy updated.
                strCmd = "SELECT [DBSynchID], " & _
                                "[DBSynchSiteName], " & _
                                "[DBSynchURL], " & _
                                "[DBSynchIsClient], " & _
                                "[DBSynchIsActive], " & _
                                "[DBSynchPassword] " & _
                             "FROM [xDBSynch]"

                'Append the WHERE clause containing the supplied parameters
                Dim lstConditions As New List(Of String)
                For Each pmParam As SqlParameter In aspParams
                    ' The name is pasted into the statement verbatim as the placeholder, so it
                    ' must carry the '@' that T-SQL expects. This throw is inside the Try, so the
                    ' general catch rewraps it and callers find this message as the
                    ' InnerException.
                    If Not pmParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)
                    Else
                        ' Each parameter name does double duty: with its '@' stripped it becomes
                        ' the column name, and unchanged it is the placeholder. For example,
                        ' "@DBSynchSiteName" yields "[DBSynchSiteName] = @DBSynchSiteName". A name
                        ' that is not a column of xDBSynch fails on the server and comes back
                        ' wrapped by the general catch below. Trim removes '@' from both ends of
                        ' the name.
                        lstConditions.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
                    End If
                Next
                ' With no parameters no WHERE clause is added, and every row of xDBSynch is read.
                If lstConditions.Count > 0 Then
                    ' Joining with " AND " means every supplied parameter must match. Two
                    ' parameters give "WHERE [DBSynchSiteName] = @DBSynchSiteName AND
                    ' [DBSynchIsActive] = @DBSynchIsActive".
                    strCmd &= " WHERE " & Join(lstConditions.ToArray(), " AND ")
                End If

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)
                    'Set the command timeout
                    cTmp.CommandTimeout = 60

                    'Add the specified parameters to the command
                    cTmp.Parameters.AddRange(aspParams)

                    'Create the adaptor to fill the table from the data reader
                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        Using dtTmp As New clsDtxDBSynch()
                            adTmp.Fill(dtTmp)

                            'If rows were returned then retrieve the row and exit the function
                            If dtTmp.Rows.Count > 0 Then drResult = DirectCast(dtTmp.Rows(0), clsDrxDBSynch)
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught ahead of the general handler so it is traced and
                ' rethrown as is rather than wrapped as a data error. This catch must stay first,
                ' because the general Exception catch would also match it.
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                ' The original exception is kept as the InnerException, for example a SqlException
                ' for an unknown column or for exceeding the 60-second command timeout.
                Throw New ApplicationException("clsDbxDBSynch.GetDataRow: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try

            ' Nothing here means no row matched, so callers must test for it before use.
            Return drResult
        End Using
    End Function

    ''' <summary>
    ''' Returns a single DataRow for the xDBSynch table matching the supplied criteria
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray  aspParams() As SqlParameter) As clsDrxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            'Define the result variable
            Dim drResult As clsDrxDBSynch = Nothing

            ' Works like the parameter-based GetDataRow, except that string values are matched
            ' with LIKE instead of "=".
            Try
                'Define the SQL statement variable
                Dim strCmd As String
                strCmd = "SELECT [DBSynchID], " & _
                                "[DBSynchSiteName], " & _
                                "[DBSynchURL], " & _
                                "[DBSynchIsClient], " & _
                                "[DBSynchIsActive], " & _
                                "[DBSynchPassword] " & _
                             "FROM [xDBSynch]"

                'Append the WHERE clause containing the supplied parameters
                Dim lstConditions As New List(Of String)
                For Each pmParam As SqlParameter In aspParams
                    If Not pmParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)
                    Else
                        ' Only String values switch to LIKE, so the caller puts any wildcards in
                        ' the value itself. For example, "North%" matches every site name that
                        ' starts with North. A literal %, _ or [ in a string value acts as a
                        ' wildcard unless it is escaped. Guid, Boolean and other non-string values
                        ' keep "=".
                        If TypeOf pmParam.Value Is String Then
                            lstConditions.Add("[" & pmParam.ParameterName.Trim("@"c) & "] LIKE " & pmParam.ParameterName)
                        Else
                            lstConditions.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
                        End If
                    End If
                Next
                If lstConditions.Count > 0 Then
                    strCmd &= " WHERE " & Join(lstConditions.ToArray(), " AND ")
                End If

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)
                    'Set the command timeout
                    cTmp.CommandTimeout = 60

                    'Add the specified parameters to the command
                    cTmp.Parameters.AddRange(aspParams)

                    'Create the adaptor to fill the table from the data reader
                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        Using dtTmp As New clsDtxDBSynch()
                            adTmp.Fill(dtTmp)

                            'If rows were returned then retrieve the row and exit the function
                            If dtTmp.Rows.Count > 0 Then drResult = DirectCast(dtTmp.Rows(0), clsDrxDBSynch)
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataRow: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try

            Return drResult
        End Using
    End Function

    ''' <summary>
    ''' Returns a single DataRow for the xDBSynch table matching the supplied criteria
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidDBSynchID As Guid) As clsDrxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            'Define the result variable
            Dim drResult As clsDrxDBSynch = Nothing

            ' Lookup by ID: the statement text never changes and only the parameter value varies.
            Try
                'Define the SQL statement variable            
                Dim strCmd As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID"

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)

                    'Set the command timeout
                    cTmp.CommandTimeout = 60                        

                    'Add the parameter values to the command
                    cTmp.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)

                    'Create the adaptor to fill the table from the data reader
                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        Using dtTmp As New clsDtxDBSynch()
                            adTmp.Fill(dtTmp)

                            'If rows were returned then retrieve the row and exit the function
                            If dtTmp.Rows.Count > 0 Then drResult = DirectCast(dtTmp.Rows(0), clsDrxDBSynch)
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataRow: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try

            Return drResult
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataTable containing the xDBSynch table
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            ' Reads the whole table with no filter and no ORDER BY, so the row order is whatever
            ' the server returns.
            Try
                'Define the SQL statement variable
                Dim strCmd As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)

                    'Set the command timeout
                    cTmp.CommandTimeout = 60

                    'Create the adaptor to fill the table from the data reader
                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        GetDataTable = New clsDtxDBSynch()
                        ' GetDataTable is the function's return variable. If Fill throws, the
                        ' exception leaves the method and the partly filled table is never
                        ' returned.
                        adTmp.Fill(GetDataTable)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataTable containing the xDBSynch table, sorted by the specified sort expression
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            ' The sort expression is checked before the statement is built, so a rejected
            ' expression never reaches the server.
            Try
                'Only allow column names, separators and sort directions in the sort expression
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    ' Thrown inside the Try, so the general catch rewraps it and callers see this
                    ' message as the InnerException.
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                'Define the SQL statement variable
                Dim strCmd As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] ORDER BY " & strOrderBy

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)

                    'Set the command timeout
                    cTmp.CommandTimeout = 60

                    'Create the adaptor to fill the table from the data reader
                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        GetDataTableSort = New clsDtxDBSynch()
                        adTmp.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataTable containing the xDBSynch table filtered by the specified parameters
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray  aspParams() As SqlParameter) As clsDtxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            ' Filtered table: every parameter becomes an equality test, joined with AND. An empty
            ' parameter list returns the whole table.
            Try
                'Define the SQL statement variable
                Dim strCmd As String
                strCmd = "SELECT [DBSynchID], " & _
                                "[DBSynchSiteName], " & _
                                "[DBSynchURL], " & _
                                "[DBSynchIsClient], " & _
                                "[DBSynchIsActive], " & _
                                "[DBSynchPassword] " & _
                             "FROM [xDBSynch]"

                'Append the WHERE clause containing the supplied parameters
                Dim lstConditions As New List(Of String)
                For Each pmParam As SqlParameter In aspParams
                    If Not pmParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)
                    Else
                        lstConditions.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
                    End If
                Next
                If lstConditions.Count > 0 Then
                    strCmd &= " WHERE " & Join(lstConditions.ToArray(), " AND ")
                End If

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)
                    'Set the command timeout
                    cTmp.CommandTimeout = 60

                    'Add the specified parameters to the command
                    cTmp.Parameters.AddRange(aspParams)

                    'Create the adaptor to fill the table from the data reader
                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        GetDataTable = New clsDtxDBSynch()
                        adTmp.Fill(GetDataTable)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataTable containing the xDBSynch table filtered by the specified parameters
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray  aspParams() As SqlParameter) As clsDtxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            ' Applies the same equality filter as GetDataTable, then sorts. The sort check runs
            ' after the WHERE clause is built but before any command is created.
            Try
                'Define the SQL statement variable
                Dim strCmd As String
                strCmd = "SELECT [DBSynchID], " & _
                                "[DBSynchSiteName], " & _
                                "[DBSynchURL], " & _
                                "[DBSynchIsClient], " & _
                                "[DBSynchIsActive], " & _
                                "[DBSynchPassword] " & _
                             "FROM [xDBSynch]"

                'Append the WHERE clause containing the supplied parameters
                Dim lstConditions As New List(Of String)
                For Each pmParam As SqlParameter In aspParams
                    If Not pmParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)
                    Else
                        lstConditions.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
                    End If
                Next
                If lstConditions.Count > 0 Then
                    strCmd &= " WHERE " & Join(lstConditions.ToArray(), " AND ")
                End If

                'Only allow column names, separators and sort directions in the sort expression
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                'Append the ORDER BY clause containing the specified sort column
                strCmd &= " ORDER BY " & strOrderBy

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)
                    'Set the command timeout
                    cTmp.CommandTimeout = 60

                    'Add the specified parameters to the command
                    cTmp.Parameters.AddRange(aspParams)

                    'Create the adaptor to fill the table from the data reader
                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        GetDataTableSort = New clsDtxDBSynch()
                        adTmp.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns a DataTable containing the xDBSynch table filtered by the specified parameters
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray  aspParams() As SqlParameter) As clsDtxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            ' String values use LIKE and all others use "=", all joined with AND. An empty
            ' parameter list returns every row.
            Try
                'Define the SQL statement variable
                Dim strCmd As String
                strCmd = "SELECT [DBSynchID], " & _
                                "[DBSynchSiteName], " & _
                                "[DBSynchURL], " & _
                                "[DBSynchIsClient], " & _
                                "[DBSynchIsActive], " & _
                                "[DBSynchPassword] " & _
                             "FROM [xDBSynch]"

                'Append the WHERE clause containing the supplied parameters
                Dim lstConditions As New List(Of String)
                For Each pmParam As SqlParameter In aspParams
                    If Not pmParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)
                    Else
                        If TypeOf pmParam.Value Is String Then
                            lstConditions.Add("[" & pmParam.ParameterName.Trim("@"c) & "] LIKE " & pmParam.ParameterName)
                        Else
                            lstConditions.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
                        End If
                    End If
                Next
                If lstConditions.Count > 0 Then
                    strCmd &= " WHERE " & Join(lstConditions.ToArray(), " AND ")
                End If

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)
                    'Set the command timeout
                    cTmp.CommandTimeout = 60

                    'Add the specified parameters to the command
                    cTmp.Parameters.AddRange(aspParams)

                    'Create the adaptor to fill the table from the data reader
                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        GetDataTableLike = New clsDtxDBSynch()
                        adTmp.Fill(GetDataTableLike)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataTable containing the xDBSynch table filtered by the specified parameters
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray  aspParams() As SqlParameter) As clsDtxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            ' Combines LIKE filtering as in GetDataTableLike with the checked sort expression,
            ' which is appended after the WHERE clause.
            Try
                'Define the SQL statement variable
                Dim strCmd As String
                strCmd = "SELECT [DBSynchID], " & _
                                "[DBSynchSiteName], " & _
                                "[DBSynchURL], " & _
                                "[DBSynchIsClient], " & _
                                "[DBSynchIsActive], " & _
                                "[DBSynchPassword] " & _
                             "FROM [xDBSynch]"

                'Append the WHERE clause containing the supplied parameters
                Dim lstConditions As New List(Of String)
                For Each pmParam As SqlParameter In aspParams
                    If Not pmParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)
                    Else
                        If TypeOf pmParam.Value Is String Then
                            lstConditions.Add("[" & pmParam.ParameterName.Trim("@"c) & "] LIKE " & pmParam.ParameterName)
                        Else
                            lstConditions.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
                        End If
                    End If
                Next
                If lstConditions.Count > 0 Then
                    strCmd &= " WHERE " & Join(lstConditions.ToArray(), " AND ")
                End If

                'Only allow column names, separators and sort directions in the sort expression
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                'Append the ORDER BY clause containing the specified sort column
                strCmd &= " ORDER BY " & strOrderBy

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)
                    'Set the command timeout
                    cTmp.CommandTimeout = 60

                    'Add the specified parameters to the command
                    cTmp.Parameters.AddRange(aspParams)

                    'Create the adaptor to fill the table from the data reader
                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        GetDataTableLikeSort = New clsDtxDBSynch()
                        adTmp.Fill(GetDataTableLikeSort)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataTable containing the xDBSynch table
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidDBSynchID As Guid) As clsDtxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            ' Performs the same ID lookup as GetDataRow but returns a table, so an empty table
            ' rather than Nothing means no match.
            Try
                'Define the SQL statement variable            
                Dim strCmd As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID"

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)

                    'Set the command timeout
                    cTmp.CommandTimeout = 60                        

                    'Add the parameter values to the command
                    cTmp.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)

                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        GetDataTable = New clsDtxDBSynch()
                        adTmp.Fill(GetDataTable)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataTable containing the xDBSynch table
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidDBSynchID As Guid) As clsDtxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            ' ID lookup with the checked sort expression appended after the fixed WHERE clause.
            Try
                'Only allow column names, separators and sort directions in the sort expression
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                'Define the SQL statement variable
                Dim strCmd As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] WHERE [DBSynchID] = @DBSynchID ORDER BY " & strOrderBy

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)

                    'Set the command timeout
                    cTmp.CommandTimeout = 60

                    'Add the parameter values to the command
                    cTmp.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)

                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        GetDataTableSort = New clsDtxDBSynch()
                        adTmp.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataTable: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet containing the xDBSynch table
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            ' Returns the whole table, unfiltered and unsorted, inside a data set.
            Try
                'Define the SQL statement variable
                Dim strCmd As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch]"

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)

                    'Set the command timeout
                    cTmp.CommandTimeout = 60

                    'Create the adaptor to fill the table from the data reader
                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        GetDataSet = New clsDsxDBSynch()
                        ' The source table name decides which table of the data set receives the
                        ' rows. If the data set holds no table named xDBSynch, the adapter creates
                        ' one, and any differently named table stays empty.
                        adTmp.Fill(GetDataSet, "xDBSynch")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet containing the xDBSynch table
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            ' Returns the whole table inside a data set, ordered by the checked expression.
            Try
                'Only allow column names, separators and sort directions in the sort expression
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                End If

                'Define the SQL statement variable
                Dim strCmd As String = "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] FROM [xDBSynch] ORDER BY " & strOrderBy

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)

                    'Set the command timeout
                    cTmp.CommandTimeout = 60

                    'Create the adaptor to fill the table from the data reader
                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        GetDataSetSort = New clsDsxDBSynch()
                        adTmp.Fill(GetDataSetSort, "xDBSynch")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet containing the xDBSynch table filtered by the specified parameters
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray  aspParams() As SqlParameter) As clsDsxDBSynch
        'Create the trace object to note the start of the procedure
        Using trTrace As New TraceObject()
            ' Applies the same equality filter as GetDataTable and loads the result into the data
            ' set's xDBSynch table. No parameters means every row.
            Try
                'Define the SQL statement variable
                Dim strCmd As String = "SELECT [DBSynchID], " & _
                                            "[DBSynchSiteName], " & _
                                            "[DBSynchURL], " & _
                                            "[DBSynchIsClient], " & _
                                            "[DBSynchIsActive], " & _
                                            "[DBSynchPassword] " & _
                                         "FROM [xDBSynch]"

                'Append the WHERE clause containing the supplied parameters
                Dim lstConditions As New List(Of String)
                For Each pmParam As SqlParameter In aspParams
                    If Not pmParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)
                    Else
                        lstConditions.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
                    End If
                Next
                If lstConditions.Count > 0 Then
                    strCmd &= " WHERE " & Join(lstConditions.ToArray(), " AND ")
                End If

                'Create the command object to run the SQL statement
                Using cTmp As New SqlCommand(strCmd, scConnection, stTransaction)

                    'Set the command timeout
                    cTmp.CommandTimeout = 60

                    'Add the specified parameters to the command
                    cTmp.Parameters.AddRange(aspParams)

                    'Create the adaptor to fill the table from the data reader
                    Using adTmp As New SqlDataAdapter(cTmp)

                        'Fill the table
                        GetDataSet = New clsDsxDBSynch()
                        adTmp.Fill(GetDataSet, "xDBSynch")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                trTrace.Exception(ex)
                Throw
            Catch ex As Exception
                trTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

End Class
