Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbProductLocation

#Region " Functions & Methods"

    ''' <summary>
    ''' Check that an ORDER BY clause holds only column names, sort directions and separators
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY clause to check.</param>
    ''' <returns>The checked ORDER BY clause.</returns>
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' Only letters, digits, underscores, square brackets, whitespace, commas and dots pass. So
        ' "[fldProductLocationDescription] DESC, fldProductLocationID" is accepted, while a clause
        ' holding a semicolon, quote, dash or parenthesis throws. Nothing or an empty string gives
        ' (SELECT NULL), a sort in no set order, as the result is appended straight after ORDER BY.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        ' The clause is returned exactly as passed, not trimmed or rewritten, so what the caller
        ' gives is what reaches SQL Server.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Get a dataset with the criteria specified by the passed WHERE clause formed by the arguments
    ''' </summary>
    ''' <param name="aspParams">The arguments to the where clause.  The criteria will be ANDed together.  If the value is of
    ''' type "System.String", a "LIKE" comparison will be used, otherwise an "=" comparison will be used.  The name of the
    ''' parameter indicates the column to filter by.</param>
    ''' <returns>A strongly typed dataset of "ProductLocation" rows.</returns>
    ''' <remarks>This should only rarely be used.</remarks>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsProductLocation

        ' This is the only method that opens and disposes its own connection, from
        ' g_strConnectionString. Every other method runs on the caller's connection.
        Using trc As New TraceObject
            Try

                'Query the database for the table using the passed parameters for criteria
                Dim liWhereParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                'Does the caller wish to filter?
                For Each spParam As SqlParameter In aspParams
                    ' The parameter name serves as both the column name and the SQL placeholder.
                    ' Without the leading "@", the criterion would read "[x] = x" and compare the
                    ' column with itself instead of with the value.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'If the value is a string use LIKE otherwise use "="
                    If TypeOf spParam.Value Is String Then
                        ' The operator depends on the type of Value, not on SqlDbType. For example
                        ' "@fldProductLocationDescription" holding "Aisle%" gives
                        ' "[fldProductLocationDescription] LIKE @fldProductLocationDescription",
                        ' which matches every description starting with "Aisle". A string without
                        ' wildcards matches only the whole value.
                        liWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Trim strips "@" from both ends of the name. A DBNull.Value lands here,
                        ' and "= NULL" matches no row under SQL Server's default ANSI_NULLS
                        ' setting.
                        liWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                'Build the WHERE by joining the parameters together
                If liWhereParams.Count > 0 Then
                    ' With no parameters the WHERE is left out and every row is returned. Two
                    ' parameters give, for example, "WHERE [a] LIKE @a AND [b] = @b".
                    strSQL &= " WHERE " & Join(liWhereParams.ToArray, " AND ")
                End If

                'Create and fill the DataSet
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSQL, cn)
                        cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)
                        ' The same parameter objects that named the columns supply the values
                        ' here. A SqlParameter can belong to only one command's collection, so
                        ' pass new parameter objects on each call rather than reusing ones from an
                        ' earlier call.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            Dim ds As New clsDsProductLocation
                            ' The table name must match the typed data set's table, so the rows
                            ' fill that table rather than a new untyped one.
                            da.Fill(ds, "ProductLocation")
                            Return ds
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown as is, so it is not wrapped by the general
                ' handler below.
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                ' Every other failure, including a rejected parameter name, comes back as an
                ' ApplicationException with the original as InnerException. The message names
                ' GetRecord, not GetRecordLike.
                Throw New ApplicationException("clsDbProductLocation.GetRecord: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get the first strongly typed data row of the table using the passed connection.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <returns>The clsDrProductLocation of the selected data, if no data is selected then NULL is returned.</returns>
    ''' <remarks>This should only rarely be used.</remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As clsDrProductLocation

        ' Returns the first row of the whole table, or Nothing when the table is empty. Without
        ' ORDER BY, SQL Server decides which row comes first.
        Using trc As New TraceObject
            Dim drReturn As clsDrProductLocation = Nothing

            Try
                'Query the database for the table
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                ' Fill leaves an open connection open, so closing it stays with the caller. A
                ' closed connection is opened and closed again by Fill itself.
                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Using dt As New clsDtProductLocation()
                            da.Fill(dt)
                            ' Only Rows(0) is handed back; any further rows read are dropped.
                            If dt.Rows.Count > 0 Then drReturn = dt.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataRow: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try

            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Get a single data row strongly typed data row using the passed connection and the specified WHERE clause.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <param name="aspParams">The arguments to the where clause.  The criteria will be ANDed together.  An "=" comparison
    ''' will be used.  The name of the parameter indicates the column to filter by.</param>
    ''' <returns>The clsDrProductLocation of the selected data, if no data is selected then NULL is returned.</returns>
    ''' <remarks>This should only rarely be used.</remarks>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDrProductLocation

        ' Criteria are built as in GetRecordLike, except every value is compared with "=", strings
        ' included. So a "%" in a value is matched literally, not as a wildcard.
        Using trc As New TraceObject
            Dim drReturn As clsDrProductLocation = Nothing

            Try
                'Query the database for the table using the passed parameters for criteria
                Dim liWhereParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                'Does the caller wish to filter?
                For Each spParam As SqlParameter In aspParams
                    ' A name without "@" would make the criterion compare the column with itself,
                    ' so it is rejected before any SQL runs.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    liWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                'Build the WHERE by joining the parameters together
                If liWhereParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(liWhereParams.ToArray, " AND ")
                End If

                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)
                    ' Pass new parameter objects on each call, since a SqlParameter cannot sit in
                    ' two commands' collections.
                    cmd.Parameters.AddRange(aspParams)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Using dt As New clsDtProductLocation()
                            da.Fill(dt)
                            ' When several rows match, only one is returned. With no ORDER BY,
                            ' which one is not fixed.
                            If dt.Rows.Count > 0 Then drReturn = dt.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataRow: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try

            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Get a single data row strongly typed data row using the passed connection and the specified WHERE clause.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <param name="aspParams">The arguments to the where clause.  The criteria will be ANDed together.  If the value is of
    ''' type "System.String", a "LIKE" comparison will be used, otherwise an "=" comparison will be used.  The name of the
    ''' parameter indicates the column to filter by.</param>
    ''' <returns>The clsDrProductLocation of the selected data, if no data is selected then NULL is returned.</returns>
    ''' <remarks>This should only rarely be used.</remarks>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDrProductLocation

        ' Like the filtered GetDataRow, but String values use LIKE. A pattern matching several
        ' rows still returns just one of them.
        Using trc As New TraceObject
            Dim drReturn As clsDrProductLocation = Nothing

            Try
                'Query the database for the table using the passed parameters for criteria
                Dim liWhereParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                'Does the caller wish to filter?
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'If the value is a string use LIKE otherwise use "="
                    If TypeOf spParam.Value Is String Then
                        liWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        liWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                'Build the WHERE by joining the parameters together
                If liWhereParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(liWhereParams.ToArray, " AND ")
                End If

                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)
                    cmd.Parameters.AddRange(aspParams)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Using dt As New clsDtProductLocation()
                            da.Fill(dt)
                            If dt.Rows.Count > 0 Then drReturn = dt.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                ' The message names GetDataRow, not GetDataRowLike.
                Throw New ApplicationException("clsDbProductLocation.GetDataRow: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try

            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Load the row with the specified primary key
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <param name="lngfldProductLocationID">The value of the primary key to get.  Type Long.</param>
    ''' <returns>The clsDrProductLocation of the selected data, if no data is selected then NULL is returned.</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldProductLocationID As Long) As clsDrProductLocation

        ' Uses the caller's open connection and returns Nothing when no row has this ID.
        Using trc As New TraceObject
            Dim drReturn As clsDrProductLocation = Nothing

            Try
                'Query the database for the table using the passed primary key for criteria
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]" & _
                        " WHERE [fldProductLocationID] = @fldProductLocationID"

                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)
                    ' AddWithValue infers SqlDbType.BigInt from the Long argument.
                    cmd.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Using dt As New clsDtProductLocation()
                            da.Fill(dt)
                            If dt.Rows.Count > 0 Then drReturn = dt.Rows(0)
                        End Using
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataRow: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try

            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Get a strongly typed data table of all rows using the passed connection.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <returns>A strongly typed data table of "ProductLocation" rows.</returns>
    ''' <remarks>This should only rarely be used.</remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDtProductLocation

        ' Returns every row. Unlike the row methods, the table is not disposed here and belongs to
        ' the caller.
        Using trc As New TraceObject
            Try
                'Query the database for the table
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDtProductLocation

                        ' An open connection stays open after Fill; the caller closes it.
                        da.Fill(dt)

                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a sorted strongly typed data table of all rows using the passed connection.
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY clause to sort the rows by.</param>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <returns>A strongly typed data table of "ProductLocation" rows.</returns>
    ''' <remarks>This should only rarely be used.</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDtProductLocation

        ' CheckOrderBy runs inside the Try. A rejected clause stops the method before any command
        ' runs and reaches the caller wrapped in ApplicationException.
        Using trc As New TraceObject
            Try

                'Query the database for the table
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] ORDER BY " & CheckOrderBy(strOrderBy)

                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDtProductLocation

                        da.Fill(dt)

                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                ' The message names GetDataTable, as it does in the other table variants.
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a strongly typed data table using the passed connection.  The WHERE clause is formed by the arguments.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <param name="aspParams">The arguments to the where clause.  The criteria will be ANDed together.  An "=" comparison
    ''' will be used.  The name of the parameter indicates the column to filter by.</param>
    ''' <returns>A strongly typed data table of "ProductLocation" rows.</returns>
    ''' <remarks>This should only rarely be used.</remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDtProductLocation

        ' Every value is compared with "=", strings included; GetDataTableLike is the variant that
        ' uses LIKE for strings.
        Using trc As New TraceObject
            Try

                'Query the database for the table using the passed parameters for criteria
                Dim liWhereParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                'Does the caller wish to filter?
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    ' The column name comes from the parameter name, for example
                    ' "@fldProductLocationActive" gives "[fldProductLocationActive] =
                    ' @fldProductLocationActive".
                    liWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                'Build the WHERE by joining the parameters together
                If liWhereParams.Count > 0 Then
                    ' With no parameters the WHERE is left out and the whole table is returned.
                    strSQL &= " WHERE " & Join(liWhereParams.ToArray, " AND ")
                End If

                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)
                    ' The parameter objects become owned by this command's collection, so they
                    ' cannot be added to another command afterwards.
                    cmd.Parameters.AddRange(aspParams)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDtProductLocation

                        da.Fill(dt)

                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a sorted strongly typed data table using the passed connection.  The WHERE clause is formed by the arguments.
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY clause to sort the rows by.</param>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <param name="aspParams">The arguments to the where clause.  The criteria will be ANDed together.  An "=" comparison
    ''' will be used.  The name of the parameter indicates the column to filter by.</param>
    ''' <returns>A strongly typed data table of "ProductLocation" rows.</returns>
    ''' <remarks>This should only rarely be used.</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDtProductLocation

        ' Filters with "=" criteria, then sorts by the checked clause.
        Using trc As New TraceObject
            Try

                'Query the database for the table using the passed parameters for criteria
                Dim liWhereParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                'Does the caller wish to filter?
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    liWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                'Build the WHERE by joining the parameters together
                If liWhereParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(liWhereParams.ToArray, " AND ")
                End If

                ' ORDER BY must follow the WHERE, so it is appended only after the criteria are
                ' joined. A rejected clause throws before the command is created.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)
                    cmd.Parameters.AddRange(aspParams)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDtProductLocation

                        da.Fill(dt)

                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a strongly typed data table using the passed connection.  The WHERE clause is formed by the arguments.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <param name="aspParams">The arguments to the where clause.  The criteria will be ANDed together.  If the value is of
    ''' type "System.String", a "LIKE" comparison will be used, otherwise an "=" comparison will be used.  The name of the
    ''' parameter indicates the column to filter by.</param>
    ''' <returns>A strongly typed data table of "ProductLocation" rows.</returns>
    ''' <remarks>This should only rarely be used.</remarks>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDtProductLocation

        ' Same as the filtered GetDataTable, except String values use LIKE, so "%" and "_" in them
        ' act as wildcards.
        Using trc As New TraceObject
            Try

                'Query the database for the table using the passed parameters for criteria
                Dim liWhereParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                'Does the caller wish to filter?
                For Each spParam As SqlParameter In aspParams
                    ' Every name must start with "@", because the name is used both as the
                    ' placeholder and, without the "@", as the column.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'If the value is a string use LIKE otherwise use "="
                    If TypeOf spParam.Value Is String Then
                        liWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        liWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                'Build the WHERE by joining the parameters together
                If liWhereParams.Count > 0 Then
                    ' Criteria are ANDed, so each added parameter can only narrow the result.
                    strSQL &= " WHERE " & Join(liWhereParams.ToArray, " AND ")
                End If

                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)
                    cmd.Parameters.AddRange(aspParams)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDtProductLocation

                        da.Fill(dt)

                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a sorted strongly typed data table using the passed connection.  The WHERE clause is formed by the arguments.
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY clause to sort the rows by.</param>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <param name="aspParams">The arguments to the where clause.  The criteria will be ANDed together.  If the value is of
    ''' type "System.String", a "LIKE" comparison will be used, otherwise an "=" comparison will be used.  The name of the
    ''' parameter indicates the column to filter by.</param>
    ''' <returns>A strongly typed data table of "ProductLocation" rows.</returns>
    ''' <remarks>This should only rarely be used.</remarks>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDtProductLocation

        ' Combines LIKE filtering for String values with the checked ORDER BY clause.
        Using trc As New TraceObject
            Try

                'Query the database for the table using the passed parameters for criteria
                Dim liWhereParams As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                'Does the caller wish to filter?
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'If the value is a string use LIKE otherwise use "="
                    If TypeOf spParam.Value Is String Then
                        liWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        liWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                'Build the WHERE by joining the parameters together
                If liWhereParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(liWhereParams.ToArray, " AND ")
                End If
                ' Appended after the WHERE, as SQL requires.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)
                    cmd.Parameters.AddRange(aspParams)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDtProductLocation

                        da.Fill(dt)

                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Load a table with the specified primary key
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <param name="lngfldProductLocationID">The value of the primary key to get.  Type Long.</param>
    ''' <returns>A strongly typed data table of "ProductLocation" rows.</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldProductLocationID As Long) As clsDtProductLocation

        ' Returns an empty table, not Nothing, when no row has this ID.
        Using trc As New TraceObject
            Try

                'Query the database for the table using the passed primary key for criteria
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]" & _
                        " WHERE [fldProductLocationID] = @fldProductLocationID"

                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)
                    ' AddWithValue infers SqlDbType.BigInt from the Long argument.
                    cmd.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDtProductLocation
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Load a sorted table with the specified primary key
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY clause to sort the rows by.</param>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <param name="lngfldProductLocationID">The value of the primary key to get.  Type Long.</param>
    ''' <returns>A strongly typed data table of "ProductLocation" rows.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldProductLocationID As Long) As clsDtProductLocation

        ' The sort only orders the rows that share this single ID.
        Using trc As New TraceObject
            Try

                'Query the database for the table using the passed primary key for criteria
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]" & _
                        " WHERE [fldProductLocationID] = @fldProductLocationID ORDER BY " & CheckOrderBy(strOrderBy)

                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)
                    ' The ID is passed as a parameter, while the sort text is inserted directly
                    ' after passing CheckOrderBy.
                    cmd.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim dt As New clsDtProductLocation
                        da.Fill(dt)
                        Return dt
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataTable: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a strongly typed data set of "ProductLocation" rows using the passed connection
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <returns>A strongly typed data set of "ProductLocation" rows.</returns>
    ''' <remarks>This is by far the slowest way to access data.</remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsProductLocation

        ' Reads the same columns as GetDataTable, but into the typed data set under the table name
        ' "ProductLocation".
        Using trc As New TraceObject
            Try
                'Query the database for the table
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsProductLocation
                        ' The table name must match the typed data set's table, so the rows land
                        ' there and not in a new table.
                        da.Fill(ds, "ProductLocation")
                        Return ds
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get a sorted strongly typed data set of "ProductLocation" rows using the passed connection
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY clause to sort the rows by.</param>
    ''' <param name="scConnection">An open SqlConnection object to use for performing the select.</param>
    ''' <returns>A strongly typed data set of "ProductLocation" rows.</returns>
    ''' <remarks>This is by far the slowest way to access data.</remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDsProductLocation

        ' A rejected sort clause throws while the SQL is built, before any command runs, and is
        ' wrapped below.
        Using trc As New TraceObject
            Try
                'Query the database for the table
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] ORDER BY " & CheckOrderBy(strOrderBy)

                Using cmd As New SqlCommand(strSQL, scConnection)
                    cmd.CommandTimeout = 60     'Set The SQL Command Timeout for 1 Minutes (DEFAULT for any SQL command is 30 seconds)

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        Dim ds As New clsDsProductLocation
                        ' Rows fill the typed "ProductLocation" table in the order given by the
                        ' checked clause.
                        da.Fill(ds, "ProductLocation")
                        Return ds
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                trc.Exception(ex)
                Throw
            Catch ex As Exception
                trc.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetDataSet: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region  'Functions & Methods

End Class
