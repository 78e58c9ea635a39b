Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosTable

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve single row object.</summary>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <returns>
    '''   Filled data row.</returns>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataRow(scConnection As SqlConnection, _
                                      guidPosTableID As Guid) _
                           As clsDrPosTable
        ' The Using spans the whole body, so cTrace is disposed both on the normal return and on
        ' every exception path.
        Using cTrace As New modPerformance.TraceObject()

            ' Starts as Nothing so that a missing key gives Nothing rather than an empty row.
            Dim drPosTable As clsDrPosTable = Nothing

            Try

                Dim strSQL As String = _
                    "SELECT " & _
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " & _
                    "FROM [PosTable] " & _
                    "WHERE [PosTableID] = @PosTableID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Sixty seconds is twice the SqlCommand default of 30. A query that runs
                    ' longer raises a SqlException, which the handler below wraps.
                    scCommand.CommandTimeout = 60

                    ' Parameter for PosTableID as Guid.
                    scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtPosTable As New clsDtPosTable()

                            ' Fill matches result columns to the table by name, so the names in
                            ' the SELECT list must agree with the columns of clsDtPosTable. A name
                            ' it lacks is added to the table as a new column. If the connection is
                            ' closed, Fill opens it and closes it again afterwards; an open
                            ' connection is left open.
                            sdaAdapter.Fill(dtPosTable)

                            ' If no row has the key, drPosTable stays Nothing and the method
                            ' returns Nothing, so callers must check for it. If several rows share
                            ' the key, only the first row read is returned.
                            If (dtPosTable.Rows.Count > 0) Then
                                drPosTable = dtPosTable.Rows(0)
                            End If

                        End Using
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                ' This clause must stay ahead of the general Catch. Otherwise the abort would be
                ' caught there and wrapped in an ApplicationException. Here it is logged and
                ' rethrown with its own type, so the caller sees the abort unchanged.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                ' Every other failure leaves as an ApplicationException with the original
                ' exception as InnerException. That covers SQL errors, timeouts and the validation
                ' throws inside the Try. Code that needs to react to a SqlException must look at
                ' InnerException.
                Throw New ApplicationException( _
                                           "clsDbPosTable.GetDataRow: " & _
                                           "Error retrieving data from table ""PosTable"": " & _
                                           ex.Message, _
                                           ex)
            End Try

            ' This line is reached only when the Try completes, because every Catch ends in a
            ' Throw.
            GetDataRow = drPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve all database records. Data is returned in primary key order.</summary>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <returns>
    '''   Filled data table.</returns>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataTable(scConnection As SqlConnection) _
                           As clsDtPosTable
        Using cTrace As New modPerformance.TraceObject()

            Dim dtPosTable As clsDtPosTable

            Try
                Dim strSQL As String = _
                    "SELECT " & _
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " & _
                    "FROM [PosTable]"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtPosTable = New clsDtPosTable()

                        ' The result holds the whole table. A closed connection is opened and
                        ' closed by Fill itself.
                        sdaAdapter.Fill(dtPosTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException( _
                                           "clsDbPosTable.GetDataTable: " & _
                                           "Error retrieving data from table ""PosTable"": " & _
                                           ex.Message, _
                                           ex)
            End Try

            GetDataTable = dtPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve all database records with database SQL sorting.</summary>
    ''' <param name="strOrderBy">
    '''   Sort order column names including the optional DESC.</param>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <returns>
    '''   Filled data table.</returns>
    ''' <remarks>
    '''   Use module functions <see cref="GetSortString"/> or <see cref="GetSortStringRev"/>
    '''   to get the <paramref name="strOrderBy"/> parameter e.g. GetSortString(ColumnEnum.ColumnA) 
    '''   which can be further modified to suit.</remarks>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataTableSort(strOrderBy As String, _
                                            scConnection As SqlConnection) _
                           As clsDtPosTable
        Using cTrace As New modPerformance.TraceObject()

            Dim dtPosTable As clsDtPosTable

            Try
                ' Only column names, brackets, commas and sort keywords are allowed.
                If (Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$")) Then
                    ' This throw sits inside the Try, so the general handler below catches it.
                    ' Callers receive an ApplicationException whose message starts with the method
                    ' prefix and ends with "Invalid sort order: ...". If strOrderBy is Nothing,
                    ' Regex.IsMatch throws ArgumentNullException, which is wrapped the same way.
                    ' An empty string fails the pattern, because "+" needs at least one character.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' strOrderBy is joined into the SQL text as it stands, not passed as a parameter,
                ' so the pattern check above must run first. "[SortOrder], [Name] DESC" passes the
                ' check, while "Capacity-1" fails on the '-' and "Name'" fails on the quote. No
                ' SQL runs until the check has passed.
                Dim strSQL As String = _
                    "SELECT " & _
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " & _
                    "FROM [PosTable] " & _
                    "ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtPosTable = New clsDtPosTable()

                        ' The rows arrive in the order set by the validated ORDER BY text.
                        sdaAdapter.Fill(dtPosTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException( _
                                           "clsDbPosTable.GetDataTable: " & _
                                           "Error retrieving data from table ""PosTable"": " & _
                                           ex.Message, _
                                           ex)
            End Try

            GetDataTableSort = dtPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve all records that meet the filter conditions. Filters are specified using parameters with a 
    '''   "column name"="column value" combined with the logic operator "AND". The operator "LIKE" is not used 
    '''   when specifying paramaters but uses the "=" operator for all conditions.</summary>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <param name="aspParams">
    '''   Array of objects detailing the column name/value pairs used to create the WHERE clause. If no parameters
    '''   are supplied, the returned data table will contain all records.</param>
    ''' <returns>
    '''   Filled data table.</returns>
    ''' <remarks>
    '''   The returned data table contents are not ordered - records are retrieved as they are found in the 
    '''   database. Therefore, if sorted data is required, either sort the returned data table or use the 
    '''   overloaded function which allows for server side sorting.</remarks>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataTable(scConnection As SqlConnection, _
                                        ParamArray aspParams As SqlParameter()) _
                           As clsDtPosTable
        Using cTrace As New modPerformance.TraceObject()

            Dim dtPosTable As clsDtPosTable

            Try
                Dim strSQL As String
                ' One condition is collected per parameter, in the order the caller passes them,
                ' so the AND chain follows the argument order.
                Dim lstWhere As New List(Of String)
                Dim spParam As SqlParameter

                ' Initially set the WHERE portion of the SQL statement to empty string:
                strSQL = "SELECT " & _
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " & _
                    "FROM [PosTable]"

                ' Create a list of parameter columns to use in the WHERE clause.
                For Each spParam In aspParams
                    ' The same name supplies both the bracketed column and the placeholder in the
                    ' SQL text, so it must carry the '@'. This throw is inside the Try and leaves
                    ' as a wrapped ApplicationException, like any other failure.
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The column name is taken from the parameter name, so "@Location" becomes
                    ' "[Location] = @Location". Two parameters give "WHERE [Location] = @Location
                    ' AND [Active] = @Active". Trim removes '@' from both ends, so apart from the
                    ' leading '@' each parameter name must be spelled exactly like a column of
                    ' PosTable.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With no filters the statement stays a plain SELECT and returns every row.
                If (lstWhere.Count > 0) Then
                    ' Add the WHERE clause to the template SQL statement.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' AddRange below attaches the caller's own SqlParameter objects to this command. A
                ' parameter that already belongs to another command's collection makes AddRange
                ' throw ArgumentException, so pass new parameter objects on each call. With an
                ' empty ParamArray nothing is added, no WHERE is built and every row comes back.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Add the parameters if any.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtPosTable = New clsDtPosTable()

                        ' Only rows that meet every condition are loaded, since the conditions are
                        ' joined with AND.
                        sdaAdapter.Fill(dtPosTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException( _
                                           "clsDbPosTable.GetDataTable: " & _
                                           "Error retrieving data from table ""PosTable"": " & _
                                           ex.Message, _
                                           ex)
            End Try

            GetDataTable = dtPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve all records that meet the filter conditions with SQL sorting. Filters are specified using 
    '''   parameters with a "column name"="column value" combined with the logic operator "AND". The operator 
    '''   "LIKE" is not used when specifying paramaters but uses the "=" operator for all conditions.</summary>
    ''' <param name="strOrderBy">
    '''   Sort order column names including the optional DESC.</param>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <param name="aspParams">
    '''   Array of objects detailing the column name/value pairs used to create the WHERE clause. If no parameters
    '''   are supplied, the returned data table will contain all records.</param>
    ''' <returns>
    '''   Filled data table.</returns>
    ''' <remarks>
    '''   Use module functions <see cref="GetSortString"/> or <see cref="GetSortStringRev"/>
    '''   to get the <paramref name="strOrderBy"/> parameter e.g. GetSortString(ColumnEnum.ColumnA) 
    '''   which can be further modified to suit.</remarks>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataTableSort(strOrderBy As String, _
                                            scConnection As SqlConnection, _
                                            ParamArray aspParams As SqlParameter()) _
                           As clsDtPosTable
        Using cTrace As New modPerformance.TraceObject()

            Dim dtPosTable As clsDtPosTable

            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)
                Dim spParam As SqlParameter

                ' Initially set the WHERE portion of the SQL statement to empty string:
                strSQL = "SELECT " & _
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " & _
                    "FROM [PosTable]"

                ' Create a list of parameter columns to use in the WHERE clause.
                For Each spParam In aspParams
                    ' This check runs before any SQL text is built; a missing '@' stops the call
                    ' before the query runs.
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Same rule as the unsorted overload: "@Active" becomes "[Active] = @Active".
                    ' Each name must match a column once '@' is stripped.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' WHERE must come before ORDER BY in the statement, so the filter text is built in
                ' full first and the sort is appended last.
                If (lstWhere.Count > 0) Then
                    ' Add the WHERE clause to the template SQL statement.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Only column names, brackets, commas and sort keywords are allowed.
                If (Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$")) Then
                    ' The sort check runs after the filters are built but before the command is
                    ' created, so an invalid sort throws before any SQL is sent.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' Add the sorting order.
                strSQL &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Add the parameters if any.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtPosTable = New clsDtPosTable()

                        sdaAdapter.Fill(dtPosTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException( _
                                           "clsDbPosTable.GetDataTable: " & _
                                           "Error retrieving data from table ""PosTable"": " & _
                                           ex.Message, _
                                           ex)
            End Try

            GetDataTableSort = dtPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve all records that meet the filter conditions. Filters are specified using parameters with a 
    '''   "column name" LIKE "column value". The operator "LIKE" is set depending on the parameter value. If a string
    '''   is passed as the value then "LIKE" is used, otherwise the operator "=" is used.</summary>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <param name="aspParams">
    '''   Array of objects detailing the column name/value pairs used to create the WHERE clause. If no parameters
    '''   are supplied, the returned data table will contain all records.</param>
    ''' <returns>
    '''   Filled data table.</returns>
    ''' <remarks>
    '''   The returned data table contents are not ordered - records are retrieved as they are found in the 
    '''   database. Therefore, if sorted data is required, either sort the returned data table or use the 
    '''   overloaded function which allows for server side sorting.</remarks>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, _
                                            ParamArray aspParams As SqlParameter()) _
                           As clsDtPosTable
        Using cTrace As New modPerformance.TraceObject()

            Dim dtPosTable As clsDtPosTable

            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)
                Dim spParam As SqlParameter

                ' Initially set the WHERE portion of the SQL statement to empty string:
                strSQL = "SELECT " & _
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " & _
                    "FROM [PosTable]"

                ' Create a list of parameter columns to use in the WHERE clause.
                For Each spParam In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Only a String value switches the condition to LIKE, so '%' and '_' inside
                    ' the value act as wildcards. For example, "@Name" with "T1%" gives "[Name]
                    ' LIKE @Name", which matches "T1", "T10" and "T1A". Any other type uses "=".
                    ' This includes DBNull.Value, and "= NULL" matches no rows under SQL Server's
                    ' default ANSI_NULLS setting.
                    If (TypeOf spParam.Value Is String) Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If (lstWhere.Count > 0) Then
                    ' Add the WHERE clause to the template SQL statement.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Add the parameters if any.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtPosTable = New clsDtPosTable()

                        ' Only rows that meet every condition, LIKE or "=", are loaded.
                        sdaAdapter.Fill(dtPosTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException( _
                                           "clsDbPosTable.GetDataTable: " & _
                                           "Error retrieving data from table ""PosTable"": " & _
                                           ex.Message, _
                                           ex)
            End Try

            GetDataTableLike = dtPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve all records that meet the filter conditions with SQL sorting. Filters are specified using 
    '''   parameters with a "column name" LIKE "column value". The operator "LIKE" is set depending on the parameter 
    '''   value. If a string is passed as the value then "LIKE" is used, otherwise the operator "=" is used.</summary>
    ''' <param name="strOrderBy">
    '''   Sort order column names including the optional DESC.</param>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <param name="aspParams">
    '''   Array of objects detailing the column name/value pairs used to create the WHERE clause. If no parameters
    '''   are supplied, the returned data table will contain all records.</param>
    ''' <returns>
    '''   Filled data table.</returns>
    ''' <remarks>
    '''   Use module functions <see cref="GetSortString"/> or <see cref="GetSortStringRev"/>
    '''   to get the <paramref name="strOrderBy"/> parameter e.g. GetSortString(ColumnEnum.ColumnA) 
    '''   which can be further modified to suit.</remarks>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, _
                                                scConnection As SqlConnection, _
                                                ParamArray aspParams As SqlParameter()) _
                           As clsDtPosTable
        Using cTrace As New modPerformance.TraceObject()

            Dim dtPosTable As clsDtPosTable

            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)
                Dim spParam As SqlParameter

                ' Initially set the WHERE portion of the SQL statement to empty string:
                strSQL = "SELECT " & _
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " & _
                    "FROM [PosTable]"

                ' Create a list of parameter columns to use in the WHERE clause.
                For Each spParam In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' As in GetDataTableLike, a String value uses LIKE, so "%" in "T1%" is a
                    ' wildcard. Every other type, DBNull included, uses "=".
                    If (TypeOf spParam.Value Is String) Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If (lstWhere.Count > 0) Then
                    ' Add the WHERE clause to the template SQL statement.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Only column names, brackets, commas and sort keywords are allowed.
                If (Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$")) Then
                    ' Invalid or empty sort text is rejected here. The throw is wrapped by the
                    ' general Catch like every other failure.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' Add the sorting order.
                strSQL &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Same 60-second limit as the other queries. A timeout surfaces as a wrapped
                    ' SqlException.
                    scCommand.CommandTimeout = 60

                    ' Add the parameters if any.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtPosTable = New clsDtPosTable()

                        sdaAdapter.Fill(dtPosTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException( _
                                           "clsDbPosTable.GetDataTable: " & _
                                           "Error retrieving data from table ""PosTable"": " & _
                                           ex.Message, _
                                           ex)
            End Try

            GetDataTableLikeSort = dtPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve all data for this table and returns values as a dataset.</summary>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <returns>
    '''   Filled dataset.</returns>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosTable
        ' Same query as the unfiltered GetDataTable, but the rows are loaded into the "PosTable"
        ' table of a clsDsPosTable.
        Using cTrace As New modPerformance.TraceObject()

            Dim dsPosTable As clsDsPosTable

            Try
                Dim strSQL As String =
                    "SELECT " &
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " &
                    "FROM [PosTable]"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsPosTable = New clsDsPosTable()

                        ' The source table name "PosTable" decides which table in the data set
                        ' receives the rows. It must match the name of the table inside
                        ' clsDsPosTable; otherwise Fill adds a separate table called "PosTable"
                        ' and the rows go there.
                        sdaAdapter.Fill(dsPosTable, "PosTable")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException(
                                           "clsDbPosTable.GetDataSet: " &
                                           "Error retrieving data from table ""PosTable"": " &
                                           ex.Message,
                                           ex)
            End Try

            ' Reached only after a successful Fill, since every Catch rethrows.
            Return dsPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve all data for this table and returns values as a dataset.</summary>
    ''' <param name="strOrderBy">
    '''   Sort order column names including the optional DESC.</param>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <returns>
    '''   Filled dataset.</returns>
    ''' <remarks>
    '''   Use module functions <see cref="GetSortString"/> or <see cref="GetSortStringRev"/>
    '''   to get the <paramref name="strOrderBy"/> parameter e.g. GetSortString(ColumnEnum.ColumnA) 
    '''   which can be further modified to suit.</remarks>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlConnection) As clsDsPosTable
        Using cTrace As New modPerformance.TraceObject()

            Dim dsPosTable As clsDsPosTable

            Try
                ' Only column names, brackets, commas and sort keywords are allowed.
                If (Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$")) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                Dim strSQL As String = _
                    "SELECT " & _
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " & _
                    "FROM [PosTable] " & _
                    "ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsPosTable = New clsDsPosTable()

                        ' Rows go to the data set table named "PosTable". A mismatch with the name
                        ' inside clsDsPosTable would create a second table.
                        sdaAdapter.Fill(dsPosTable, "PosTable")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException( _
                                           "clsDbPosTable.GetDataSet: " & _
                                           "Error retrieving data from table ""PosTable"": " & _
                                           ex.Message, _
                                           ex)
            End Try

            Return dsPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve all records that meet the filter conditions. Filters are specified using parameters with a 
    '''   "column name"="column value" combined with the logic operator "AND". The operator "LIKE" is not used 
    '''   when specifying paramaters but uses the "=" operator for all conditions.</summary>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <param name="aspParams">
    '''   Array of objects detailing the column name/value pairs used to create the WHERE clause. If no parameters
    '''   are supplied, the returned data table will contain all records.</param>
    ''' <returns>
    '''   Filled data table.</returns>
    ''' <remarks>
    '''   The returned data table contents are not ordered - records are retrieved as they are found in the 
    '''   database. Therefore, if sorted data is required, either sort the returned data table or use the 
    '''   overloaded function which allows for server side sorting.</remarks>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection,
                                      ParamArray aspParams As SqlParameter()) _
                           As clsDsPosTable
        Using cTrace As New modPerformance.TraceObject()

            Dim dsPosTable As clsDsPosTable

            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)
                Dim spParam As SqlParameter

                ' Initially set the WHERE portion of the SQL statement to empty string:
                strSQL = "SELECT " &
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " &
                    "FROM [PosTable]"

                ' Create a list of parameter columns to use in the WHERE clause.
                For Each spParam In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The column comes from the parameter name with '@' stripped, and values
                    ' compare with "=" whatever their type. A '%' inside a string value is
                    ' therefore matched literally, not as a wildcard.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' No parameters means no WHERE, so the data set receives every row.
                If (lstWhere.Count > 0) Then
                    ' Add the WHERE clause to the template SQL statement.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' The caller's parameter objects are attached to this command below. Objects
                ' already owned by another command make AddRange throw.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Add the parameters if any.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsPosTable = New clsDsPosTable()

                        sdaAdapter.Fill(dsPosTable, "PosTable")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException(
                                           "clsDbPosTable.GetDataSet: " &
                                           "Error retrieving data from table ""PosTable"": " &
                                           ex.Message,
                                           ex)
            End Try

            Return dsPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve all records that meet the filter conditions with SQL sorting. Filters are specified using 
    '''   parameters with a "column name"="column value" combined with the logic operator "AND". The operator 
    '''   "LIKE" is not used when specifying paramaters but uses the "=" operator for all conditions.</summary>
    ''' <param name="strOrderBy">
    '''   Sort order column names including the optional DESC.</param>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <param name="aspParams">
    '''   Array of objects detailing the column name/value pairs used to create the WHERE clause. If no parameters
    '''   are supplied, the returned data table will contain all records.</param>
    ''' <returns>
    '''   Filled data table.</returns>
    ''' <remarks>
    '''   Use module functions <see cref="GetSortString"/> or <see cref="GetSortStringRev"/>
    '''   to get the <paramref name="strOrderBy"/> parameter e.g. GetSortString(ColumnEnum.ColumnA) 
    '''   which can be further modified to suit.</remarks>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String,
                                          ByVal scConnection As SqlConnection,
                                          ParamArray aspParams As SqlParameter()) _
                           As clsDsPosTable
        Using cTrace As New modPerformance.TraceObject()

            Dim dsPosTable As clsDsPosTable

            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)
                Dim spParam As SqlParameter

                ' Initially set the WHERE portion of the SQL statement to empty string:
                strSQL = "SELECT " &
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " &
                    "FROM [PosTable]"

                ' Create a list of parameter columns to use in the WHERE clause.
                For Each spParam In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Equality only: "@Name" with "T1%" finds just a Name that is literally "T1%".
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' The WHERE text is built before the sort is appended, keeping WHERE ahead of
                ' ORDER BY.
                If (lstWhere.Count > 0) Then
                    ' Add the WHERE clause to the template SQL statement.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Only column names, brackets, commas and sort keywords are allowed.
                If (Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$")) Then
                    ' The sort text is checked before it is appended to the statement, so a
                    ' rejected sort never reaches the server.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' Add the sorting order.
                strSQL &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Add the parameters if any.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsPosTable = New clsDsPosTable()

                        sdaAdapter.Fill(dsPosTable, "PosTable")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException(
                                           "clsDbPosTable.GetDataSet: " &
                                           "Error retrieving data from table ""PosTable"": " &
                                           ex.Message,
                                           ex)
            End Try

            Return dsPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve all records that meet the filter conditions. Filters are specified using parameters with a 
    '''   "column name" LIKE "column value". The operator "LIKE" is set depending on the parameter value. If a string
    '''   is passed as the value then "LIKE" is used, otherwise the operator "=" is used.</summary>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <param name="aspParams">
    '''   Array of objects detailing the column name/value pairs used to create the WHERE clause. If no parameters
    '''   are supplied, the returned data table will contain all records.</param>
    ''' <returns>
    '''   Filled data table.</returns>
    ''' <remarks>
    '''   The returned data table contents are not ordered - records are retrieved as they are found in the 
    '''   database. Therefore, if sorted data is required, either sort the returned data table or use the 
    '''   overloaded function which allows for server side sorting.</remarks>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection,
                                          ParamArray aspParams As SqlParameter()) _
                               As clsDsPosTable
        Using cTrace As New modPerformance.TraceObject()

            Dim dsPosTable As clsDsPosTable

            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)
                Dim spParam As SqlParameter

                ' Initially set the WHERE portion of the SQL statement to empty string:
                strSQL = "SELECT " &
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " &
                    "FROM [PosTable]"

                ' Create a list of parameter columns to use in the WHERE clause.
                For Each spParam In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' String values use LIKE with wildcards. Non-string values, including
                    ' DBNull.Value, use "=", and "= NULL" matches no rows under the default
                    ' ANSI_NULLS setting.
                    If (TypeOf spParam.Value Is String) Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' Without filters, the data set receives the whole table.
                If (lstWhere.Count > 0) Then
                    ' Add the WHERE clause to the template SQL statement.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Add the parameters if any.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsPosTable = New clsDsPosTable()

                        sdaAdapter.Fill(dsPosTable, "PosTable")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException(
                                           "clsDbPosTable.GetDataSet: " &
                                           "Error retrieving data from table ""PosTable"": " &
                                           ex.Message,
                                           ex)
            End Try

            Return dsPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve all records that meet the filter conditions with SQL sorting. Filters are specified using 
    '''   parameters with a "column name" LIKE "column value". The operator "LIKE" is set depending on the parameter 
    '''   value. If a string is passed as the value then "LIKE" is used, otherwise the operator "=" is used.</summary>
    ''' <param name="strOrderBy">
    '''   Sort order column names including the optional DESC.</param>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <param name="aspParams">
    '''   Array of objects detailing the column name/value pairs used to create the WHERE clause. If no parameters
    '''   are supplied, the returned data table will contain all records.</param>
    ''' <returns>
    '''   Filled data table.</returns>
    ''' <remarks>
    '''   Use module functions <see cref="GetSortString"/> or <see cref="GetSortStringRev"/>
    '''   to get the <paramref name="strOrderBy"/> parameter e.g. GetSortString(ColumnEnum.ColumnA) 
    '''   which can be further modified to suit.</remarks>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String,
                                              ByVal scConnection As SqlConnection,
                                              ParamArray aspParams As SqlParameter()) _
                           As clsDsPosTable
        Using cTrace As New modPerformance.TraceObject()

            Dim dsPosTable As clsDsPosTable

            Try
                Dim strSQL As String
                Dim lstWhere As New List(Of String)
                Dim spParam As SqlParameter

                ' Initially set the WHERE portion of the SQL statement to empty string:
                strSQL = "SELECT " &
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " &
                    "FROM [PosTable]"

                ' Create a list of parameter columns to use in the WHERE clause.
                For Each spParam In aspParams
                    If (Not spParam.ParameterName.StartsWith("@")) Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' String values select LIKE, all other values "="; with two parameters the
                    ' conditions are joined with AND.
                    If (TypeOf spParam.Value Is String) Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If (lstWhere.Count > 0) Then
                    ' Add the WHERE clause to the template SQL statement.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' Only column names, brackets, commas and sort keywords are allowed.
                If (Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$")) Then
                    ' The sort check runs after the WHERE is built and before the command exists,
                    ' so a rejected sort sends nothing to the server.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' Add the sorting order.
                strSQL &= " ORDER BY " & strOrderBy

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Add the parameters if any.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsPosTable = New clsDsPosTable()

                        ' The table name "PosTable" must match the table in clsDsPosTable for the
                        ' rows to land in it.
                        sdaAdapter.Fill(dsPosTable, "PosTable")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException(
                                           "clsDbPosTable.GetDataSet: " &
                                           "Error retrieving data from table ""PosTable"": " &
                                           ex.Message,
                                           ex)
            End Try

            Return dsPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve single database record.</summary>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <param name="guidPosTableID">
    '''   Primary key value: Identifies table row to be retrieved.</param>
    ''' <returns>
    '''   Filled data table.</returns>
    ''' <remarks>
    '''   If <paramref name="guidPosTableID"/> identifies more than one record in the database,
    '''   only the first database record is returned. If no primary key combination identifies
    '''   a record then the returned data table will be empty.</remarks>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
                                        ByVal guidPosTableID As Guid) _
                           As clsDtPosTable
        ' Unlike GetDataRow, a key with no matching row returns an empty clsDtPosTable, not
        ' Nothing. Callers test Rows.Count.
        Using cTrace As New modPerformance.TraceObject()

            Dim dtPosTable As clsDtPosTable

            Try
                Dim strSQL As String = _
                    "SELECT " & _
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " & _
                    "FROM [PosTable] " & _
                    "WHERE [PosTableID] = @PosTableID"

                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' Same 60-second limit as the other queries.
                    scCommand.CommandTimeout = 60

                    ' Parameter for PosTableID as Guid.
                    scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtPosTable = New clsDtPosTable()

                        ' An unknown key leaves the table empty rather than raising an error.
                        sdaAdapter.Fill(dtPosTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException( _
                                           "clsDbPosTable.GetDataTable: " & _
                                           "Error retrieving data from table ""PosTable"": " & _
                                           ex.Message, _
                                           ex)
            End Try

            GetDataTable = dtPosTable

        End Using
    End Function

    ''' --------------------------------------------------------------------------------
    ''' <summary>
    '''   Retrieve single database record with database SQL sorting.</summary>
    ''' <param name="strOrderBy">
    '''   Sort order column names including the optional DESC.</param>
    ''' <param name="scConnection">
    '''   Existing open databdase connection.</param>
    ''' <param name="guidPosTableID">
    '''   Primary key value: Identifies table row to be retrieved.</param>
    ''' <returns>
    '''   Filled data table.</returns>
    ''' <remarks>
    '''   If <paramref name="guidPosTableID"/> identifies more than one record in the database,
    '''   only the first database record is returned. If no primary key combination identifies
    '''   a record then the returned data table will be empty.
    '''   Use module functions <see cref="GetSortString"/> or <see cref="GetSortStringRev"/>
    '''   to get the <paramref name="strOrderBy"/> parameter e.g. GetSortString(ColumnEnum.ColumnA) 
    '''   which can be further modified to suit.</remarks>
    ''' --------------------------------------------------------------------------------
    Friend Shared Function GetDataTableSort(strOrderBy As String, _
                                            scConnection As SqlConnection, _
                                            guidPosTableID As Guid) _
                           As clsDtPosTable
        Using cTrace As New modPerformance.TraceObject()

            Dim dtPosTable As clsDtPosTable

            Try
                ' Only column names, brackets, commas and sort keywords are allowed.
                If (Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$")) Then
                    ' The sort text is checked before it is used in the statement below. A failed
                    ' check is wrapped by the general Catch.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' The key filter limits the result to rows sharing one PosTableID, so ORDER BY
                ' changes nothing unless more than one row has that key.
                Dim strSQL As String = _
                    "SELECT " & _
                    "[PosTableID], [Location], [Name], [Capacity], [Active], [SortOrder] " & _
                    "FROM [PosTable] " & _
                    "WHERE [PosTableID] = @PosTableID " & _
                    "ORDER BY " & strOrderBy

                ' Only the key is parameterised here; the sort text was checked above and is part
                ' of the SQL string.
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' Parameter for PosTableID as Guid.
                    scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtPosTable = New clsDtPosTable()

                        ' A closed connection is opened and closed by Fill; an open one stays open
                        ' for the caller.
                        sdaAdapter.Fill(dtPosTable)
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException 'Ignore thread aborts.
                cTrace.Exception(ex)
                Throw
            Catch ex As Exception
                cTrace.Exception(ex)
                Throw New ApplicationException( _
                                           "clsDbPosTable.GetDataTable: " & _
                                           "Error retrieving data from table ""PosTable"": " & _
                                           ex.Message, _
                                           ex)
            End Try

            ' Reached only after Fill succeeds, so dtPosTable is always assigned here, even when
            ' it holds no rows.
            GetDataTableSort = dtPosTable

        End Using
    End Function

End Class
