Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbDiscountReason

    ''' <summary>
    ''' Find records that match the criteria.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsDiscountReason

        Using lgr As New TraceObject
            Try
                'Create a list of the parameter clauses based on the parameters.
                'Ensure that all the parameters have a leading character "@".
                'Add the sql parameters together with the clause.
                Dim selectFields As String
                Dim strWhere As String
                Dim aspParam As SqlParameter
                Dim arrWhereClauses As New List(Of String)

                selectFields = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                ' These same SqlParameter objects are added to the command further down. ADO.NET
                ' lets a parameter belong to only one parameter collection, so each call needs
                ' fresh parameter objects.
                For Each aspParam In aspParams
                    ' Each parameter name doubles as a column name: "@fldDiscountResonActive"
                    ' produces "[fldDiscountResonActive] ...". This check runs before the
                    ' connection is opened, so a bad name costs no round trip.
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    If TypeOf aspParam.Value Is String Then
                        ' Trim removes '@' from both ends of the name. String values are compared
                        ' with LIKE, so the caller supplies the wildcards: "Staff%" matches
                        ' descriptions starting with "Staff", and any "%", "_" or "[" inside a
                        ' value acts as a pattern character.
                        arrWhereClauses.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' Every non-string value uses "=", and that includes DBNull.Value. Under
                        ' the default ANSI_NULLS setting "= NULL" is never true, so a DBNull
                        ' parameter returns no rows.
                        arrWhereClauses.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If arrWhereClauses.Count > 0 Then
                    ' All clauses are joined with AND. For example, one Long and one String
                    ' parameter give " WHERE [fldDiscountResonID] = @fldDiscountResonID AND
                    ' [fldDiscountResonDescription] LIKE @fldDiscountResonDescription".
                    strWhere = " WHERE " & Join(arrWhereClauses.ToArray(), " AND ")
                Else
                    ' With no parameters there is no WHERE clause, and every row of the table is
                    ' returned.
                    strWhere = ""
                End If

                'Create the sql command.
                Dim strSQL As String = selectFields & strWhere

                'Open a store connection.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Only this method opens its own connection, built from g_strConnectionString;
                    ' every other method uses the connection the caller passes in. The rows go
                    ' into the data set's table named "DiscountReason", because without a table
                    ' name Fill would map them to a table called "Table".
                    scConnection.Open()

                    'Create a sql command.
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        'Set the command timeout to one minute.
                        scCommand.CommandTimeout = 60

                        'Add the parameters.
                        scCommand.Parameters.AddRange(aspParams)
                        'Create the data adapter.
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            'Load the data set.
                            GetRecordLike = New clsDsDiscountReason()
                            'Fill the dataset.
                            sdaAdapter.Fill(GetRecordLike, "DiscountReason")
                        End Using
                    End Using
                    'Close the store connection.
                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' A thread abort is logged and rethrown as it is, so it keeps its own type instead
                ' of being wrapped.
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                ' Every other failure is logged and rethrown as an ApplicationException with the
                ' original as InnerException and its message appended. This covers the missing '@'
                ' check above, SQL errors and a command running past its 60 second timeout.
                Throw New ApplicationException("clsDbDiscountReason.GetRecord: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns one record based on an open connection.
    ''' </summary>
    Friend Overloads Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection) As clsDrDiscountReason

        Using lgr As New TraceObject
            ' This stays Nothing when the table has no rows, so callers must check for Nothing
            ' before using the result.
            Dim drRow As clsDrDiscountReason = Nothing
            Try
                'Create the selectFields.
                Dim selectFields As String
                ' The caller owns scConnection, and it is never closed here. There is no WHERE and
                ' no ORDER BY, so when the table holds several rows, SQL Server decides which one
                ' comes first.
                selectFields = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                'Create the sql command.
                Dim strSQL As String = selectFields

                'Create and configure the store command.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout to one minute.
                    scCommand.CommandTimeout = 60

                    'Create the store data adapter.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        'Create the store data table.
                        Using dt As New clsDtDiscountReason
                            'Fill the store data set.
                            sdaAdapter.Fill(dt)

                            'Check if the store data table contains rows.
                            If dt.Rows.Count > 0 Then
                                'Retrieve the one row.
                                drRow = dt.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                Throw New ApplicationException("clsDbDiscountReason.GetDataRow: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
            ' Only the first row read is returned, and any further rows are discarded.
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Returns one record based on an open connection and parameters.
    ''' </summary>
    Friend Overloads Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDrDiscountReason

        Using lgr As New TraceObject
            Dim drRow As clsDrDiscountReason = Nothing
            Try
                'Create a list of the parameter clauses based on the parameters.
                'Ensure that all the parameters have a leading character "@".
                'Add the sql parameters together with the clause.
                Dim selectFields, strWhere As String
                Dim aspParam As SqlParameter
                Dim arrWhereClauses As New List(Of String)

                selectFields = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    ' Strings are always compared with "=" here, so "%" in a value is matched
                    ' literally. GetDataRowLike is the pattern-matching variant.
                    arrWhereClauses.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                ' With no parameters this behaves like the parameterless GetDataRow and returns
                ' the first row of the whole table.
                If arrWhereClauses.Count > 0 Then
                    strWhere = " WHERE " & Join(arrWhereClauses.ToArray(), " AND ")
                Else
                    strWhere = ""
                End If

                'Create the sql command.
                Dim strSQL As String = selectFields & strWhere

                'Create and configure the store command.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout to one minute.
                    scCommand.CommandTimeout = 60

                    'Add the store parameters.
                    scCommand.Parameters.AddRange(aspParams)

                    'Create the store data adapter.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        'Create the store data table.
                        Using dt As New clsDtDiscountReason
                            'Fill the store data set.
                            sdaAdapter.Fill(dt)

                            'Check if the store data table contains rows.
                            If dt.Rows.Count > 0 Then
                                'Retrieve the one row.
                                drRow = dt.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                Throw New ApplicationException("clsDbDiscountReason.GetDataRow: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
            ' The result is Nothing when no row matches. When several rows match, only the first
            ' is returned, in an order SQL Server chooses.
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Returns one record based on an open connection and parameters.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDrDiscountReason

        Using lgr As New TraceObject
            Dim drRow As clsDrDiscountReason = Nothing
            Try
                'Create a list of the parameter clauses based on the parameters.
                'Ensure that all the parameters have a leading character "@".
                'Add the sql parameters together with the clause.
                Dim selectFields, strWhere As String
                Dim aspParam As SqlParameter
                Dim arrWhereClauses As New List(Of String)

                selectFields = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    ' As in GetRecordLike, a String value turns into a LIKE pattern, and any other
                    ' value, DBNull included, uses "=".
                    If TypeOf aspParam.Value Is String Then
                        arrWhereClauses.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        arrWhereClauses.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If arrWhereClauses.Count > 0 Then
                    strWhere = " WHERE " & Join(arrWhereClauses.ToArray(), " AND ")
                Else
                    strWhere = ""
                End If

                'Create the sql command.
                Dim strSQL As String = selectFields & strWhere

                'Create and configure the store command.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout to one minute.
                    scCommand.CommandTimeout = 60

                    'Add the store parameters.
                    scCommand.Parameters.AddRange(aspParams)

                    'Create the store data adapter.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        'Create the store data table.
                        Using dt As New clsDtDiscountReason
                            'Fill the store data set.
                            sdaAdapter.Fill(dt)

                            'Check if the store data table contains rows.
                            If dt.Rows.Count > 0 Then
                                'Retrieve the one row.
                                drRow = dt.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                Throw New ApplicationException("clsDbDiscountReason.GetDataRow: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
            ' The result is Nothing when nothing matches. Otherwise it is the first match of an
            ' unordered result.
            Return drRow
        End Using
    End Function


    ''' <summary>
    ''' Build the signature for the procedure "GetDataRow" based on the Primary Key.
    ''' </summary>
    Friend Overloads Shared Function GetDataRow(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal lngfldDiscountResonID As Long) As clsDrDiscountReason

        Using lgr As New TraceObject
            Dim drRow As clsDrDiscountReason = Nothing
            Try
                'Create the selectFields & the indexFields.
                Dim selectFields As String
                Dim indexFields As String
                selectFields = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                indexFields = "[fldDiscountResonID] = @fldDiscountResonID"

                'Create the sql command.
                Dim strSQL As String = selectFields & " WHERE " & indexFields

                'Create and configure the store command.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout to one minute.
                    scCommand.CommandTimeout = 60

                    ' AddWithValue infers SqlDbType.BigInt from the Long, so the key is sent as a
                    ' 64-bit integer.
                    scCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                    'Create the store data adapter.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        'Create the store data table.
                        Using dt As New clsDtDiscountReason
                            'Fill the store data set.
                            sdaAdapter.Fill(dt)

                            'Check if the store data table contains rows.
                            If dt.Rows.Count > 0 Then
                                'Retrieve the one row.
                                drRow = dt.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                Throw New ApplicationException("clsDbDiscountReason.GetDataRow: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
            ' The result is Nothing when no row has this id.
            Return drRow
        End Using
    End Function

    ''' <summary>
    ''' Returns all records
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.Data.SqlClient.SqlConnection) As clsDtDiscountReason

        Using lgr As New TraceObject
            Try
                'Create the sql command.
                Dim strSQL As String
                ' This returns the whole table without filter or order. An empty table gives an
                ' empty clsDtDiscountReason, never Nothing.
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                'Create and configure the store command.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout to one minute.
                    scCommand.CommandTimeout = 60

                    'Create the store data adapter.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        'Create the store data table.
                        GetDataTable = New clsDtDiscountReason
                        'Fill the store data set.
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns all records sorted, based on an open connection.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection) As clsDtDiscountReason

        Using lgr As New TraceObject
            Try
                'Create the sql command.
                Dim strSQL As String
                ' strOrderBy is checked before it is joined into the SQL, so an invalid sort
                ' throws before the command is created.
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason] ORDER BY " & CheckedOrderBy(strOrderBy)

                'Create and configure the store command.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout to one minute.
                    scCommand.CommandTimeout = 60

                    'Create the store data adapter.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        'Create the store data table.
                        GetDataTableSort = New clsDtDiscountReason
                        'Fill the store data set.
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns multiple records based on an open connection and parameters.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtDiscountReason

        Using lgr As New TraceObject
            Try
                'Create a list of the parameter clauses based on the parameters.
                'Ensure that all the parameters have a leading character "@".
                'Add the sql parameters together with the clause.
                Dim selectFields, strWhere As String
                Dim aspParam As SqlParameter
                Dim arrWhereClauses As New List(Of String)

                selectFields = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    ' Exact equality applies to every type here, strings included. No parameters
                    ' means every row is returned.
                    arrWhereClauses.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                If arrWhereClauses.Count > 0 Then
                    strWhere = " WHERE " & Join(arrWhereClauses.ToArray(), " AND ")
                Else
                    strWhere = ""
                End If

                'Create the sql command.
                Dim strSQL As String = selectFields & strWhere

                'Create and configure the store command.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout to one minute.
                    scCommand.CommandTimeout = 60

                    'Add the store parameters.
                    scCommand.Parameters.AddRange(aspParams)

                    'Create the store data adapter.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        'Create the store data table.
                        GetDataTable = New clsDtDiscountReason
                        'Fill the store data set.
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns multiple records based on an open connection and parameters.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtDiscountReason

        Using lgr As New TraceObject
            Try
                'Create a list of the parameter clauses based on the parameters.
                'Ensure that all the parameters have a leading character "@".
                'Add the sql parameters together with the clause.
                Dim selectFields, strWhere As String
                Dim aspParam As SqlParameter
                Dim arrWhereClauses As New List(Of String)

                selectFields = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    arrWhereClauses.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                ' ORDER BY is appended after the WHERE clause, which is the order SQL requires.
                ' The sort is checked before the command runs.
                If arrWhereClauses.Count > 0 Then
                    strWhere = " WHERE " & Join(arrWhereClauses.ToArray(), " AND ")
                Else
                    strWhere = ""
                End If

                'Create the sql command.
                Dim strSQL As String = selectFields & strWhere & " ORDER BY " & CheckedOrderBy(strOrderBy)

                'Create and configure the store command.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout to one minute.
                    scCommand.CommandTimeout = 60

                    'Add the store parameters.
                    scCommand.Parameters.AddRange(aspParams)

                    'Create the store data adapter.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        'Create the store data table.
                        GetDataTableSort = New clsDtDiscountReason
                        'Fill the store data set.
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns multiple records based on an open connection and parameters.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtDiscountReason

        Using lgr As New TraceObject
            Try
                'Create a list of the parameter clauses based on the parameters.
                'Ensure that all the parameters have a leading character "@".
                'Add the sql parameters together with the clause.
                Dim selectFields, strWhere As String
                Dim aspParam As SqlParameter
                Dim arrWhereClauses As New List(Of String)

                selectFields = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    ' A String value becomes a LIKE pattern and any other value uses "=". A value
                    ' without wildcards matches like equality, apart from any pattern characters
                    ' it contains.
                    If TypeOf aspParam.Value Is String Then
                        arrWhereClauses.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        arrWhereClauses.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If arrWhereClauses.Count > 0 Then
                    strWhere = " WHERE " & Join(arrWhereClauses.ToArray(), " AND ")
                Else
                    strWhere = ""
                End If

                'Create the sql command.
                Dim strSQL As String = selectFields & strWhere

                'Create and configure the store command.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout to one minute.
                    scCommand.CommandTimeout = 60

                    'Add the store parameters.
                    scCommand.Parameters.AddRange(aspParams)

                    'Create the store data adapter.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        'Create the store data table.
                        GetDataTableLike = New clsDtDiscountReason
                        'Fill the store data set.
                        sdaAdapter.Fill(GetDataTableLike)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns multiple records based on an open connection and parameters.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtDiscountReason

        Using lgr As New TraceObject
            Try
                'Create a list of the parameter clauses based on the parameters.
                'Ensure that all the parameters have a leading character "@".
                'Add the sql parameters together with the clause.
                Dim selectFields, strWhere As String
                Dim aspParam As SqlParameter
                Dim arrWhereClauses As New List(Of String)

                selectFields = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                For Each aspParam In aspParams
                    If aspParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If

                    ' This uses the same LIKE rule as GetDataTableLike, with the checked sort
                    ' order appended after the WHERE clause.
                    If TypeOf aspParam.Value Is String Then
                        arrWhereClauses.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        arrWhereClauses.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If arrWhereClauses.Count > 0 Then
                    strWhere = " WHERE " & Join(arrWhereClauses.ToArray(), " AND ")
                Else
                    strWhere = ""
                End If

                'Create the sql command.
                Dim strSQL As String = selectFields & strWhere & " ORDER BY " & CheckedOrderBy(strOrderBy)

                'Create and configure the store command.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout to one minute.
                    scCommand.CommandTimeout = 60

                    'Add the store parameters.
                    scCommand.Parameters.AddRange(aspParams)

                    'Create the store data adapter.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        'Create the store data table.
                        GetDataTableLikeSort = New clsDtDiscountReason
                        'Fill the store data set.
                        sdaAdapter.Fill(GetDataTableLikeSort)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Build the signature for the procedure "GetDataTable" based on the Primary Key.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal lngfldDiscountResonID As Long) As clsDtDiscountReason

        Using lgr As New TraceObject
            Try
                'Create the selectFields & the indexFields.
                Dim selectFields As String
                Dim indexFields As String
                selectFields = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                ' The result is a table rather than a single row; it is empty when no row has this
                ' id.
                indexFields = "[fldDiscountResonID] = @fldDiscountResonID"

                'Create the sql command.
                Dim strSQL As String = selectFields & " WHERE " & indexFields

                'Create and configure the store command.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout to one minute.
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                    'Create the store data adapter.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        'Create the store data table.
                        GetDataTable = New clsDtDiscountReason
                        'Fill the store data set.
                        sdaAdapter.Fill(GetDataTable)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns multiple records based on an open connection and the Primary Key.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As System.Data.SqlClient.SqlConnection, ByVal lngfldDiscountResonID As Long) As clsDtDiscountReason

        Using lgr As New TraceObject
            Try
                'Create the selectFields & the indexFields.
                Dim selectFields As String
                Dim indexFields As String
                selectFields = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"
                ' The sort is applied only to the rows that match this id, and it is checked
                ' before the query runs.
                indexFields = "[fldDiscountResonID] = @fldDiscountResonID"

                'Create the sql command.
                Dim strSQL As String = selectFields & " WHERE " & indexFields & " ORDER BY " & CheckedOrderBy(strOrderBy)

                'Create and configure the store command.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout to one minute.
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddWithValue("@fldDiscountResonID", lngfldDiscountResonID)

                    'Create the store data adapter.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        'Create the store data table.
                        GetDataTableSort = New clsDtDiscountReason
                        'Fill the store data set.
                        sdaAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                Throw New ApplicationException("clsDbDiscountReason.GetDataTable: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a dataset.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As System.Data.SqlClient.SqlConnection) As clsDsDiscountReason

        Using lgr As New TraceObject
            Try
                'Create the sql command.
                Dim strSQL As String
                ' The rows go into the typed data set's "DiscountReason" table, because without
                ' that name Fill would create a separate table called "Table".
                strSQL = "SELECT [fldDiscountResonID], [fldDiscountResonDescription], [fldDiscountResonActive] FROM [DiscountReason]"

                'Create and configure the store command.
                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout to one minute.
                    scCommand.CommandTimeout = 60

                    'Create the store data adapter.
                    Using sdaAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        'Create the store data set.
                        GetDataSet = New clsDsDiscountReason
                        'Fill the store data set.
                        sdaAdapter.Fill(GetDataSet, "DiscountReason")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                lgr.Exception(ex)
                Throw
            Catch Exc As Exception
                lgr.Exception(Exc)
                Throw New ApplicationException("clsDbDiscountReason.GetDataSet: Error retrieving data from table ""DiscountReason"": " & Exc.Message, Exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Ensures that the sort order names only columns of the table, each optionally followed by ASC or DESC.
    ''' </summary>
    Private Shared Function CheckedOrderBy(ByVal strOrderBy As String) As String
        ' Only these three column names may appear in a sort term. The comparison below ignores
        ' case, so "FLDDISCOUNTRESONID" is accepted too.
        Dim arrColumns() As String = {"fldDiscountResonID", "fldDiscountResonDescription", "fldDiscountResonActive"}

        ' Each comma-separated term is checked on its own. An empty input gives one empty term and
        ' throws, and so does a trailing comma such as "fldDiscountResonID,", because its last
        ' term has no words.
        For Each strTerm As String In Split(strOrderBy, ",")
            ' Tabs and line breaks count as separators as well as spaces, since SQL Server treats
            ' them all as whitespace. This way no second or third word can hide inside a term and
            ' escape the word count below.
            Dim arrWords() As String = strTerm.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
            ' A term holds one column and at most one direction word. "fldDiscountResonID DESC"
            ' has two words and passes, while "fldDiscountResonID DESC X" has three and fails.
            Dim blnValid As Boolean = arrWords.Length >= 1 AndAlso arrWords.Length <= 2

            If blnValid Then
                Dim strColumn As String = arrWords(0)
                ' One pair of square brackets is removed so that "[fldDiscountResonID]" matches
                ' its column. "[]" is too short to strip and then fails the name check.
                If strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") AndAlso strColumn.Length > 2 Then
                    strColumn = strColumn.Substring(1, strColumn.Length - 2)
                End If
                blnValid = Array.Exists(arrColumns, Function(strName) String.Equals(strName, strColumn, StringComparison.OrdinalIgnoreCase))

                If blnValid AndAlso arrWords.Length = 2 Then
                    ' A direction word must be ASC or DESC, in any letter case.
                    blnValid = String.Equals(arrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(arrWords(1), "DESC", StringComparison.OrdinalIgnoreCase)
                End If
            End If

            If Not blnValid Then
                ' This is thrown inside the caller's Try block, so it reaches the caller wrapped
                ' in a second ApplicationException, with this one as InnerException.
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next

        ' The input is returned unchanged, with its own spacing, brackets and letter case, so
        ' ORDER BY receives exactly the text that was checked. For example,
        ' "fldDiscountResonDescription desc, [fldDiscountResonID]" passes and is placed into the
        ' query as written.
        Return strOrderBy
    End Function

End Class
