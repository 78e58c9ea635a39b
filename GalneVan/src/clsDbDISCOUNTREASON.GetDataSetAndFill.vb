Partial Public NotInheritable Class clsDbDISCOUNTREASON

#Region "Declarations"

#End Region 'Declarations

#Region "ReadOnly Methods"

    ''' <summary>Reads records into a clsDsDISCOUNTREASON object using a <see cref="SqlClient.SqlConnection"/> and a <see cref="SqlClient.SqlTransaction"/></summary>
    ''' <param name="scConnection">A valid <see cref="SqlClient.SqlConnection"/></param>
    ''' <param name="stTransaction">A valid <see cref="SqlClient.SqlTransaction"/></param>
    ''' <returns>A clsDsDISCOUNTREASON object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTREASON
        ' Exact-match search. Each parameter becomes one equality test on the column named by that
        ' parameter, and every test must hold. With no parameters every row is returned. The
        ' command runs on the caller's connection and transaction, so it sees changes that
        ' transaction has made and not yet committed.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String                            ' <= Search SQL string
                Dim lstWhereClause As New List(Of String)       ' <= Search criteria
                Dim spParameter As SqlClient.SqlParameter       ' <= Loops through each parameter supplied

                ' Make the SQL string.
                strSQL = "SELECT " & _
                            "[fldDiscountResonID], " & _
                            "[fldDiscountResonDescription], " & _
                            "[fldDiscountResonActive] " & _
                         "FROM [DISCOUNTREASON]"

                ' Do we have parameters.
                For Each spParameter In aspParams

                    ' Check valid parameter.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        ' The parameter name without its '@' is used as the column name, so every
                        ' parameter must be named after a real column of DISCOUNTREASON. This
                        ' exception is thrown inside the Try, so the general handler below wraps
                        ' it again and both messages end up in the final text.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    ' Append this criteria to the SQL.
                    lstWhereClause.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)

                Next spParameter

                ' Any search select criteria to return.
                If lstWhereClause.Count > 0 Then
                    ' Example: @fldDiscountResonActive and @fldDiscountResonID give " WHERE
                    ' [fldDiscountResonActive] = @fldDiscountResonActive AND [fldDiscountResonID]
                    ' = @fldDiscountResonID". The tests follow the order of the array.
                    strSQL &= (" WHERE " & Join(lstWhereClause.ToArray, " AND "))
                End If

                ' Make the command.
                Using SQLCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command & add parameters.
                    SQLCommand.CommandTimeout = 5
                    ' The caller's own parameter objects are bound here, so their names must match
                    ' the placeholders built above. A SqlParameter can belong to only one
                    ' parameter collection at a time, so each call needs its own parameter
                    ' objects.
                    SQLCommand.Parameters.AddRange(aspParams)

                    ' Make the adapter containing the command.
                    Using DataAdapter As New SqlClient.SqlDataAdapter(SQLCommand)

                        ' Make the dataset for the command & fill it.
                        GetDataSet = New clsDsDISCOUNTREASON
                        ' Fill opens the connection itself if it is closed and closes it again
                        ' afterwards. Rows go into the table named DISCOUNTREASON, and Fill
                        ' creates that table if the dataset has none by that name. When nothing
                        ' matches, the new dataset is still returned, just with no rows.
                        DataAdapter.Fill(DirectCast(GetDataSet, DataSet), "DISCOUNTREASON")

                    End Using 'DataAdapter

                End Using 'SQLCommand

            Catch exThreadAbort As Threading.ThreadAbortException
                ' This handler comes before the general one, so a thread abort is passed on as
                ' itself and is not wrapped in an ApplicationException.
                objTrace.Exception(exThreadAbort)
                Throw

            Catch Ex As Exception
                objTrace.Exception(Ex)
                ' Every other failure, including a query that runs past the 5 seconds set on the
                ' command, reaches the caller as an ApplicationException with the original kept as
                ' InnerException.
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)

            End Try
        End Using '  TraceObject
    End Function

    ''' <summary>Reads records into a clsDsDISCOUNTREASON object using a <see cref="SqlClient.SqlConnection"/> and a <see cref="SqlClient.SqlTransaction"/></summary>
    ''' <param name="strOrderBy">The ORDER BY clause of the SQL command</param>
    ''' <param name="scConnection">A valid <see cref="SqlClient.SqlConnection"/></param>
    ''' <param name="stTransaction">A valid <see cref="SqlClient.SqlTransaction"/></param>
    ''' <returns>A clsDsDISCOUNTREASON object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTREASON
        ' Same as the exact-match search, with strOrderBy appended as the sort. The WHERE part is
        ' built first because SQL requires ORDER BY to come after it.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String                            ' <= Search SQL string
                Dim lstWhereClause As New List(Of String)       ' <= Search criteria
                Dim spParameter As SqlClient.SqlParameter       ' <= Loops through each parameter supplied

                ' Make the SQL string.
                strSQL = "SELECT " & _
                            "[fldDiscountResonID], " & _
                            "[fldDiscountResonDescription], " & _
                            "[fldDiscountResonActive] " & _
                         "FROM [DISCOUNTREASON]"

                ' Do we have parameters.
                For Each spParameter In aspParams

                    ' Check valid parameter.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    ' Append this criteria to the SQL.
                    lstWhereClause.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)

                Next spParameter

                ' Any search select criteria to return.
                If lstWhereClause.Count > 0 Then
                    strSQL &= (" WHERE " & Join(lstWhereClause.ToArray, " AND "))
                End If

                ' Only column names, commas and sort directions may form the sort.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' The pattern allows only a comma-separated list of column names, each plain or
                    ' bracketed, optionally dotted and followed by ASC or DESC. So
                    ' "[fldDiscountResonDescription] DESC, fldDiscountResonID" passes, and anything
                    ' else, such as quotes, semicolons, parentheses, dashes or further words, is
                    ' rejected. An empty string passes the check, and Nothing is not checked at
                    ' all.
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If

                ' Add the sort.
                strSQL &= (" ORDER BY " & strOrderBy)

                ' Make the command.
                Using SQLCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command & add parameters.
                    SQLCommand.CommandTimeout = 5
                    SQLCommand.Parameters.AddRange(aspParams)

                    ' Make the adapter containing the command.
                    Using DataAdapter As New SqlClient.SqlDataAdapter(SQLCommand)

                        ' Make the dataset for the command & fill it.
                        GetDataSetSort = New clsDsDISCOUNTREASON
                        ' The sort is done by the server, so rows are added to the table in
                        ' strOrderBy order.
                        DataAdapter.Fill(DirectCast(GetDataSetSort, DataSet), "DISCOUNTREASON")

                    End Using 'DataAdapter

                End Using 'SQLCommand

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)

            End Try
        End Using '  TraceObject
    End Function

    ''' <summary>Reads records into a clsDsDISCOUNTREASON object using a <see cref="SqlClient.SqlConnection"/> and a <see cref="SqlClient.SqlTransaction"/></summary>
    ''' <param name="scConnection">A valid <see cref="SqlClient.SqlConnection"/></param>
    ''' <param name="stTransaction">A valid <see cref="SqlClient.SqlTransaction"/></param>
    ''' <returns>A clsDsDISCOUNTREASON object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTREASON
        ' Pattern search. String values are compared with LIKE and all other values with equality.
        ' The caller supplies any wildcards, and a string without % or _ acts as a plain equality
        ' test.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String                            ' <= Search SQL string
                Dim lstWhereClause As New List(Of String)       ' <= Search criteria
                Dim spParameter As SqlClient.SqlParameter       ' <= Loops through each parameter supplied

                ' Make the SQL string.
                strSQL = "SELECT " & _
                            "[fldDiscountResonID], " & _
                            "[fldDiscountResonDescription], " & _
                            "[fldDiscountResonActive] " & _
                         "FROM [DISCOUNTREASON]"

                ' Do we have parameters.
                For Each spParameter In aspParams

                    ' Check valid parameter.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        ' The same naming rule as the exact-match search applies: the name without
                        ' '@' must be a column.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    ' If string value use like instead of equals.
                    If TypeOf spParameter.Value Is String Then

                        ' Append this criteria to the SQL.
                        lstWhereClause.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)

                    Else

                        ' Append this criteria to the SQL.
                        lstWhereClause.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)

                    End If

                Next spParameter

                ' Any search criteria to return.
                If lstWhereClause.Count > 0 Then
                    ' Example: @fldDiscountResonDescription = "Staff%" and @fldDiscountResonActive
                    ' = True give " WHERE [fldDiscountResonDescription] LIKE
                    ' @fldDiscountResonDescription AND [fldDiscountResonActive] =
                    ' @fldDiscountResonActive". This matches active reasons whose description
                    ' starts with "Staff".
                    strSQL &= (" WHERE " & Join(lstWhereClause.ToArray, " AND "))
                End If

                ' Make the command.
                Using SQLCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command & add parameters.
                    SQLCommand.CommandTimeout = 5
                    ' The choice between LIKE and = above follows the runtime type of Value, not
                    ' the parameter's SqlDbType. A VarChar parameter holding DBNull.Value is
                    ' therefore compared with =.
                    SQLCommand.Parameters.AddRange(aspParams)

                    ' Make the adapter containing the command.
                    Using DataAdapter As New SqlClient.SqlDataAdapter(SQLCommand)

                        ' Make the dataset for the command & fill it.
                        GetDataSetLike = New clsDsDISCOUNTREASON
                        DataAdapter.Fill(DirectCast(GetDataSetLike, DataSet), "DISCOUNTREASON")

                    End Using 'DataAdapter

                End Using 'SQLCommand

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)

            End Try
        End Using '  TraceObject
    End Function

    ''' <summary>Reads records into a clsDsDISCOUNTREASON object using a <see cref="SqlClient.SqlConnection"/> and a <see cref="SqlClient.SqlTransaction"/></summary>
    ''' <param name="strOrderBy">The ORDER BY clause of the SQL command</param>
    ''' <param name="scConnection">A valid <see cref="SqlClient.SqlConnection"/></param>
    ''' <param name="stTransaction">A valid <see cref="SqlClient.SqlTransaction"/></param>
    ''' <returns>A clsDsDISCOUNTREASON object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTREASON
        ' Pattern search with a sort. It combines the LIKE rules of GetDataSetLike with the ORDER
        ' BY check of GetDataSetSort, and WHERE again comes before ORDER BY.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String                            ' <= Search SQL string
                Dim lstWhereClause As New List(Of String)       ' <= Search criteria
                Dim spParameter As SqlClient.SqlParameter       ' <= Loops through each parameter supplied

                ' Make the SQL string.
                strSQL = "SELECT " & _
                            "[fldDiscountResonID], " & _
                            "[fldDiscountResonDescription], " & _
                            "[fldDiscountResonActive] " & _
                         "FROM [DISCOUNTREASON]"

                ' Do we have parameters.
                For Each spParameter In aspParams

                    ' Check valid parameter.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    ' If string value use like instead of equals.
                    If TypeOf spParameter.Value Is String Then

                        ' Append this criteria to the SQL.
                        lstWhereClause.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)

                    Else

                        ' Append this criteria to the SQL.
                        lstWhereClause.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)

                    End If

                Next spParameter

                ' Any search criteria to return.
                If lstWhereClause.Count > 0 Then
                    strSQL &= (" WHERE " & Join(lstWhereClause.ToArray, " AND "))
                End If

                ' Only column names, commas and sort directions may form the sort.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    ' Same check as the other sorted reads; any other clause fails before the
                    ' command is built.
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If

                ' Add the sort.
                strSQL &= (" ORDER BY " & strOrderBy)

                ' Make the command.
                Using SQLCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command & add parameters.
                    SQLCommand.CommandTimeout = 5
                    SQLCommand.Parameters.AddRange(aspParams)

                    ' Make the adapter containing the command.
                    Using DataAdapter As New SqlClient.SqlDataAdapter(SQLCommand)

                        ' Make the dataset for the command & fill it.
                        GetDataSetLikeSort = New clsDsDISCOUNTREASON
                        DataAdapter.Fill(DirectCast(GetDataSetLikeSort, DataSet), "DISCOUNTREASON")

                    End Using 'DataAdapter

                End Using 'SQLCommand

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)

            End Try
        End Using '  TraceObject
    End Function

    ''' <summary>Reads a record into a clsDsDISCOUNTREASON object using a <see cref="SqlClient.SqlConnection"/> and a <see cref="SqlClient.SqlTransaction"/></summary>
    ''' <param name="scConnection">A valid <see cref="SqlClient.SqlConnection"/></param>
    ''' <param name="stTransaction">A valid <see cref="SqlClient.SqlTransaction"/></param>
    ''' <param name="lngfldDiscountResonID">The <see cref="SqlDbType.BigInt"/> key value</param>
    ''' <returns>A clsDsDISCOUNTREASON object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldDiscountResonID As Int64) As clsDsDISCOUNTREASON

        ' Key lookup. AddWithValue infers BigInt from the Int64 argument, which matches the key
        ' type. An ID with no row gives a dataset with no rows rather than an error.
        Using objTrace As New TraceObject
            Try
                ' Make the SQL string.
                Dim strSQL As String = "SELECT " & _
                                            "[fldDiscountResonID], " & _
                                            "[fldDiscountResonDescription], " & _
                                            "[fldDiscountResonActive] " & _
                                         "FROM [DISCOUNTREASON] " & _
                                         "WHERE [fldDiscountResonID] = @fldDiscountResonID"

                ' Make the command.
                Using SQLCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command & add parameters.
                    SQLCommand.CommandTimeout = 5
                    SQLCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                    ' Make the adapter containing the command.
                    Using DataAdapter As New SqlClient.SqlDataAdapter(SQLCommand)

                        ' Make the dataset for the command & fill it.
                        GetDataSet = New clsDsDISCOUNTREASON
                        DataAdapter.Fill(DirectCast(GetDataSet, DataSet), "DISCOUNTREASON")

                    End Using

                End Using 'SQLCommand

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetDataSet: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)

            End Try
        End Using
    End Function

    ''' <summary>Reads a record into a clsDsDISCOUNTREASON object using a <see cref="SqlClient.SqlConnection"/> and a <see cref="SqlClient.SqlTransaction"/></summary>
    ''' <param name="scConnection">A valid <see cref="SqlClient.SqlConnection"/></param>
    ''' <param name="stTransaction">A valid <see cref="SqlClient.SqlTransaction"/></param>
    ''' <param name="lngfldDiscountResonID">The <see cref="SqlDbType.BigInt"/> key value</param>
    ''' <returns>A clsDsDISCOUNTREASON object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldDiscountResonID As Int64) As clsDsDISCOUNTREASON
        ' Key lookup on the caller's connection and transaction. An ID that is not present returns
        ' an empty dataset, not Nothing.
        Using objTrace As New TraceObject
            Try
                ' Make the SQL string.
                Dim strSQL As String = "SELECT " & _
                                            "[fldDiscountResonID], " & _
                                            "[fldDiscountResonDescription], " & _
                                            "[fldDiscountResonActive] " & _
                                       "FROM [DISCOUNTREASON] " & _
                                       "WHERE [fldDiscountResonID] = @fldDiscountResonID"

                ' Make the command.
                Using SQLCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command & add parameters.
                    SQLCommand.CommandTimeout = 5
                    SQLCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                    ' Make the adapter containing the command.
                    Using DataAdapter As New SqlClient.SqlDataAdapter(SQLCommand)

                        ' Make the dataset for the command & fill it.
                        GetRecord = New clsDsDISCOUNTREASON
                        DataAdapter.Fill(DirectCast(GetRecord, DataSet), "DISCOUNTREASON")

                    End Using 'DataAdapter

                End Using 'SQLCommand

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetRecord: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)

            End Try
        End Using '  TraceObject
    End Function

    ''' <summary>Reads a record into a clsDsDISCOUNTREASON object using a <see cref="SqlClient.SqlConnection"/> and a <see cref="SqlClient.SqlTransaction"/></summary>
    ''' <param name="scConnection">A valid <see cref="SqlClient.SqlConnection"/></param>
    ''' <param name="stTransaction">A valid <see cref="SqlClient.SqlTransaction"/></param>
    ''' <returns>A clsDsDISCOUNTREASON object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTREASON
        ' Nothing here limits the result to one row. Every row that passes all the equality tests
        ' is returned, and every row in the table is returned when no parameters are given.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String                            ' <= Search SQL string
                Dim lstWhereClause As New List(Of String)       ' <= Search criteria
                Dim spParameter As SqlClient.SqlParameter       ' <= Loops through each parameter supplied

                ' Make the SQL string.
                strSQL = "SELECT " & _
                            "[fldDiscountResonID], " & _
                            "[fldDiscountResonDescription], " & _
                            "[fldDiscountResonActive] " & _
                         "FROM [DISCOUNTREASON]"

                ' Do we have parameters.
                For Each spParameter In aspParams

                    ' Check valid parameter.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    ' Append this criteria to the SQL.
                    lstWhereClause.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)

                Next spParameter

                ' Any search criteria to return.
                If lstWhereClause.Count > 0 Then
                    strSQL &= (" WHERE " & Join(lstWhereClause.ToArray, " AND "))
                End If

                ' Make the command.
                Using SQLCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command & add parameters.
                    SQLCommand.CommandTimeout = 5
                    SQLCommand.Parameters.AddRange(aspParams)

                    ' Make the adapter containing the command.
                    Using DataAdapter As New SqlClient.SqlDataAdapter(SQLCommand)

                        ' Make the dataset for the command & fill it.
                        GetRecord = New clsDsDISCOUNTREASON
                        DataAdapter.Fill(DirectCast(GetRecord, DataSet), "DISCOUNTREASON")

                    End Using 'DataAdapter

                End Using 'SQLCommand

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetRecord: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)

            End Try
        End Using '  TraceObject
    End Function

    ''' <summary>Reads a record into a clsDsDISCOUNTREASON object using a <see cref="SqlClient.SqlConnection"/> and a <see cref="SqlClient.SqlTransaction"/></summary>
    ''' <param name="scConnection">A valid <see cref="SqlClient.SqlConnection"/></param>
    ''' <param name="stTransaction">A valid <see cref="SqlClient.SqlTransaction"/></param>
    ''' <returns>A clsDsDISCOUNTREASON object</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsDISCOUNTREASON
        ' LIKE form of GetRecord. A string value with wildcards can match several rows, and all of
        ' them are returned.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String                            ' <= Search SQL string
                Dim lstWhereClause As New List(Of String)       ' <= Search criteria
                Dim spParameter As SqlClient.SqlParameter       ' <= Loops through each parameter supplied

                ' Make the SQL string.
                strSQL = "SELECT " & _
                            "[fldDiscountResonID], " & _
                            "[fldDiscountResonDescription], " & _
                            "[fldDiscountResonActive] " & _
                         "FROM [DISCOUNTREASON]"

                ' Do we have parameters.
                For Each spParameter In aspParams

                    ' Check valid parameter.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    ' If string value use like instead of equals.
                    If TypeOf spParameter.Value Is String Then

                        ' Append this criteria to the SQL.
                        lstWhereClause.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)

                    Else

                        ' Append this criteria to the SQL.
                        lstWhereClause.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)

                    End If

                Next spParameter

                ' Any search criteria to return.
                If lstWhereClause.Count > 0 Then
                    strSQL &= (" WHERE " & Join(lstWhereClause.ToArray, " AND "))
                End If

                ' Make the command.
                Using SQLCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    ' Set the command & add parameters.
                    SQLCommand.CommandTimeout = 5
                    SQLCommand.Parameters.AddRange(aspParams)

                    ' Make the adapter containing the command.
                    Using DataAdapter As New SqlClient.SqlDataAdapter(SQLCommand)

                        ' Make the dataset for the command & fill it.
                        GetRecordLike = New clsDsDISCOUNTREASON
                        DataAdapter.Fill(DirectCast(GetRecordLike, DataSet), "DISCOUNTREASON")

                    End Using 'DataAdapter

                End Using 'SQLCommand

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.GetRecord: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)

            End Try
        End Using '  TraceObject
    End Function

    ''' <summary>Reads records into a clsDsDISCOUNTREASON object using a clsDsDISCOUNTREASON</summary>
    ''' <param name="dsDataSet">The clsDsDISCOUNTREASON object to fill with data</param>
    ''' <remarks></remarks>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet)
        ' Loads every row into a dataset the caller owns. It uses a new connection built from
        ' g_strConnectionString, so it never takes part in a caller's transaction. Rows are added
        ' to whatever the table already holds. If that table has a primary key, rows with a
        ' matching key are merged into the existing ones and not duplicated.
        Using objTrace As New TraceObject
            Try
                ' Make the SQL string.
                Dim strSQL As String = "SELECT " & _
                                            "[fldDiscountResonID], " & _
                                            "[fldDiscountResonDescription], " & _
                                            "[fldDiscountResonActive] " & _
                                       "FROM [DISCOUNTREASON]"

                ' Make and open the connection.
                Using SQLConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened inside Using, so it is closed and released even
                    ' when Fill throws.
                    SQLConnection.Open()

                    ' Make the command.
                    Using SQLCommand As New SqlClient.SqlCommand(strSQL, SQLConnection)

                        ' Ser the command timeout.
                        SQLCommand.CommandTimeout = 5

                        ' Make the adapter containing the command.
                        Using DataAdapter As New SqlClient.SqlDataAdapter(SQLCommand)

                            ' Fill the dataset with the records.
                            DataAdapter.Fill(dsDataSet, "DISCOUNTREASON")

                        End Using 'DataAdapter

                    End Using 'SQLCommand

                    ' Close the connection.
                    SQLConnection.Close()

                End Using 'SQLConnection

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)

            End Try
        End Using '  TraceObject
    End Sub

    ''' <summary>Reads records into a clsDsDISCOUNTREASON object using a clsDsDISCOUNTREASON</summary>
    ''' <param name="dsDataSet">The clsDsDISCOUNTREASON to fill with data</param>
    ''' <param name="strOrderBy">The ORDER BY clause of the SQL command</param>
    ''' <remarks></remarks>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        ' The sort is checked before any connection is opened, so a rejected clause never reaches
        ' the database.
        Using objTrace As New TraceObject
            Try
                ' Only column names, commas and sort directions may form the sort.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If

                ' Make the SQL string
                Dim strSQL As String = "SELECT " & _
                                            "[fldDiscountResonID], " & _
                                            "[fldDiscountResonDescription], " & _
                                            "[fldDiscountResonActive] " & _
                                       "FROM [DISCOUNTREASON] " & _
                                       "ORDER BY " & strOrderBy

                ' Make and open the connection.
                Using SQLConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    SQLConnection.Open()

                    ' Make the command.
                    Using SQLCommand As New SqlClient.SqlCommand(strSQL, SQLConnection)

                        ' Ser the command timeout.
                        SQLCommand.CommandTimeout = 5

                        ' Make the adapter containing the command.
                        Using DataAdapter As New SqlClient.SqlDataAdapter(SQLCommand)

                            ' Fill the dataset with the records.
                            DataAdapter.Fill(dsDataSet, "DISCOUNTREASON")

                        End Using 'DataAdapter

                    End Using 'SQLCommand

                    ' Close the connection.
                    SQLConnection.Close()

                End Using 'SQLConnection

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)

            End Try
        End Using '  TraceObject
    End Sub

    ''' <summary>Reads records into a clsDsDISCOUNTREASON object using a clsDsDISCOUNTREASON</summary>
    ''' <param name="dsDataSet">The clsDsDISCOUNTREASON to fill with data</param>
    ''' <param name="aspParams">The array of SqlParameter objects</param>
    ''' <remarks></remarks>
    Friend Overloads Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' Exact-match load into the caller's dataset. The WHERE part is built as in GetDataSet,
        ' but the query runs on a separate connection that is outside any caller transaction.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String                            ' <= Search SQL string
                Dim lstWhereClause As New List(Of String)       ' <= Search criteria
                Dim spParameter As SqlClient.SqlParameter       ' <= Loops through each parameter supplied

                ' Make the SQL string.
                strSQL = "SELECT " & _
                            "[fldDiscountResonID], " & _
                            "[fldDiscountResonDescription], " & _
                            "[fldDiscountResonActive] " & _
                         "FROM [DISCOUNTREASON]"

                ' Do we have parameters.
                For Each spParameter In aspParams

                    ' Check valid parameter.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    ' Append this criteria to the SQL.
                    lstWhereClause.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)

                Next spParameter

                ' Any search criteria to return.
                If lstWhereClause.Count > 0 Then
                    strSQL &= (" WHERE " & Join(lstWhereClause.ToArray, " AND "))
                End If

                ' Make and open the connection.
                Using SQLConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    SQLConnection.Open()

                    ' Make the command.
                    Using SQLCommand As New SqlClient.SqlCommand(strSQL, SQLConnection)

                        ' Set the command & add parameters.
                        SQLCommand.CommandTimeout = 5
                        ' Each parameter needs its own object per call, because a SqlParameter
                        ' cannot sit in two parameter collections at once.
                        SQLCommand.Parameters.AddRange(aspParams)

                        ' Make the adapter containing the command.
                        Using DataAdapter As New SqlClient.SqlDataAdapter(SQLCommand)

                            ' Fill the dataset with the records.
                            DataAdapter.Fill(dsDataSet, "DISCOUNTREASON")

                        End Using

                    End Using 'SQLCommand

                    ' Close the connection.
                    SQLConnection.Close()

                End Using 'SQLConnection

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    ''' <summary>Reads records into a clsDsDISCOUNTREASON object using a clsDsDISCOUNTREASON</summary>
    ''' <param name="dsDataSet">The clsDsDISCOUNTREASON to fill with data</param>
    ''' <param name="strOrderBy">The ORDER BY clause of the SQL command</param>
    ''' <param name="aspParams">The array of SqlParameter objects</param>
    ''' <remarks></remarks>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' Exact-match load with a sort. WHERE is built first, then the ORDER BY check runs, and
        ' only then is a connection opened.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String                            ' <= Search SQL string
                Dim lstWhereClause As New List(Of String)       ' <= Search criteria
                Dim spParameter As SqlClient.SqlParameter       ' <= Loops through each parameter supplied

                ' Make the SQL string.
                strSQL = "SELECT " & _
                            "[fldDiscountResonID], " & _
                            "[fldDiscountResonDescription], " & _
                            "[fldDiscountResonActive] " & _
                         "FROM [DISCOUNTREASON]"

                ' Do we have parameters.
                For Each spParameter In aspParams

                    ' Check valid parameter.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    ' Append this criteria to the SQL.
                    lstWhereClause.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)

                Next spParameter

                ' Any search criteria to return.
                If lstWhereClause.Count > 0 Then
                    strSQL &= (" WHERE " & Join(lstWhereClause.ToArray, " AND "))
                End If

                ' Only column names, commas and sort directions may form the sort.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
                    Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                End If

                ' Add the sort clause.
                strSQL &= (" ORDER BY " & strOrderBy)

                ' Make and open the connection.
                Using SQLConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Opened inside Using, so the connection is released even if the parameters or
                    ' the sort make the query fail.
                    SQLConnection.Open()

                    ' Make the command.
                    Using SQLCommand As New SqlClient.SqlCommand(strSQL, SQLConnection)

                        ' Ser the command timeout.
                        SQLCommand.CommandTimeout = 5

                        ' Add parameters.
                        SQLCommand.Parameters.AddRange(aspParams)

                        ' Make the adapter containing the command.
                        Using DataAdapter As New SqlClient.SqlDataAdapter(SQLCommand)

                            ' Fill the dataset with the records.
                            DataAdapter.Fill(dsDataSet, "DISCOUNTREASON")

                        End Using

                    End Using 'SQLCommand

                    ' Close the connection.
                    SQLConnection.Close()

                End Using 'SQLConnection

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

    ''' <summary>Reads records into   <see>clsDsDISCOUNTREASON</see>
    ''' <param name="dsDataSet">The dsDataSet to fill with data</param>
    ''' <param name="aspParams">The array of SqlParameter objects</param>
    ''' <remarks></remarks>
    Friend Overloads Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        ' LIKE load into the caller's dataset on its own connection. String values use LIKE and
        ' all others use =, chosen by the runtime type of Value, and the new rows are added to
        ' those already in the table.
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String                            ' <= Search SQL string
                Dim lstWhereClause As New List(Of String)       ' <= Search criteria
                Dim spParameter As SqlClient.SqlParameter       ' <= Loops through each parameter supplied

                ' Make the SQL string.
                strSQL = "SELECT " & _
                            "[fldDiscountResonID], " & _
                            "[fldDiscountResonDescription], " & _
                            "[fldDiscountResonActive] " & _
                         "FROM [DISCOUNTREASON]"

                ' Do we have parameters.
                For Each spParameter In aspParams

                    ' Check valid parameter.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If

                    ' If string value use like instead of equals.
                    If TypeOf spParameter.Value Is String Then

                        ' Append this criteria to the SQL.
                        lstWhereClause.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)

                    Else

                        ' Append this criteria to the SQL.
                        lstWhereClause.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)

                    End If

                Next spParameter

                ' Any search criteria to return.
                If lstWhereClause.Count > 0 Then
                    strSQL &= (" WHERE " & Join(lstWhereClause.ToArray, " AND "))
                End If

                ' Make and open the connection.
                Using SQLConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' Opened inside Using, so the connection is released whether Fill succeeds or
                    ' throws.
                    SQLConnection.Open()

                    ' Make the command.
                    Using SQLCommand As New SqlClient.SqlCommand(strSQL, SQLConnection)

                        ' Ser the command timeout.
                        SQLCommand.CommandTimeout = 5

                        ' Add parameters.
                        SQLCommand.Parameters.AddRange(aspParams)

                        ' Make the adapter containing the command.
                        Using DataAdapter As New SqlClient.SqlDataAdapter(SQLCommand)

                            ' Fill the dataset with the records.
                            DataAdapter.Fill(dsDataSet, "DISCOUNTREASON")

                        End Using 'DataAdapter

                    End Using 'SQLCommand

                    ' Close the connection.
                    SQLConnection.Close()

                End Using 'SQLConnection

            Catch exThreadAbort As Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw

            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTREASON.Fill: Error retrieving data from table ""DISCOUNTREASON"": " & Ex.Message, Ex)

            End Try
        End Using
    End Sub

#End Region 'ReadOnly Methods

End Class
