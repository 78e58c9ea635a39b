Imports System.Data.SqlClient

Imports Valtatia.SafeConvert
Imports System.Text
Imports System.Collections.Generic

Partial Public NotInheritable Class clsDbPosSafeDrop

#Region " Public Shared Functions "

    ''' <summary>Retrieve the specified data from the database using the connection passed in.</summary>
    ''' <param name="scConnection">The sql connection to be used to retrieve the data.</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop
        ' Runs an exact-match query on the caller's connection and transaction, sorted by
        ' strOrderBy. The result is always a new clsDsPosSafeDrop.
        Using TraceObject As New modPerformance.TraceObject

            Try

                'Builds and opens a SqlDataAdapter and SqlCommand.
				'Creates the DataSet.
				'Closes the SqlDataAdapter.
				'Returns the DataSet.

                'Build the sql statement and parameter list.
                Dim asbSql As New System.Text.StringBuilder
                Dim spParam As SqlParameter
                Dim aLst As New List(Of String)
                asbSql.Append("SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]")
                ' Each parameter's name doubles as the column it filters, so "@SafeDropUser"
                ' becomes "[SafeDropUser] = @SafeDropUser". Parameter names must therefore match
                ' PosSafeDrop column names. Conditions are joined with AND, and calling with no
                ' parameters leaves out WHERE and returns every row.
                For Each spParam In aspParams
                    ' A name without "@" is rejected before any SQL is sent. The throw sits inside
                    ' Try, so callers receive it wrapped in a second ApplicationException by the
                    ' general catch.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Trim removes "@" from both ends of the name, not only the start.
                        aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' WHERE is appended before ORDER BY, as SQL requires. BuildOrderBy runs before the
                ' command exists, so a bad sort string fails without a database call.
                If aLst.Count > 0 Then
                    asbSql.Append(" WHERE ")
                    asbSql.Append(Join(aLst.ToArray(), " AND "))
                End If

                'Order By
                asbSql.Append(" ORDER BY " + BuildOrderBy(strOrderBy))

                'Opens the data adapter and command objects.
                Using scmCommand As New SqlCommand(asbSql.ToString, scConnection, stTransaction)
                    ' Sixty seconds, twice the ADO.NET default of 30. Every query in this class
                    ' uses the same limit.
                    scmCommand.CommandTimeout = 60
                    ' This attaches the caller's own SqlParameter objects to the command. ADO.NET
                    ' allows a parameter in only one collection at a time, so the same instances
                    ' cannot be passed to another call.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        'Fills the data set with the data from the sql data base.
                        Dim dsDataSet As New clsDsPosSafeDrop
                        ' If scConnection is closed, Fill opens it and closes it afterwards; if it
                        ' is already open, it is left open. A transaction, when given, must belong
                        ' to scConnection.
                        sdaAdapter.Fill(dsDataSet, "PosSafeDrop")
                        ' A data set is returned even when no row matches; its PosSafeDrop table
                        ' is then empty, not Nothing.
                        Return dsDataSet
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                ' ThreadAbortException is logged and rethrown as is, so the general catch below
                ' does not wrap it.
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                ' Every other failure, including the validation throws above, surfaces as
                ' ApplicationException with the original as InnerException and its message
                ' appended.
                Throw New System.ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try
        End Using

    End Function

    ''' <summary>Retrieve the specified data from the database using the connection passed in, comparing string values with LIKE.</summary>
    ''' <param name="scConnection">The sql connection to be used to retrieve the data.</param>
    ''' <param name="aspParams">SQL parameters used for WHERE clause, only value with string will use the LIKE comparision.</param>

    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop
        ' Same as GetDataSetSort without sorting, except that string-valued parameters are
        ' compared with LIKE.
        Using TraceObject As New modPerformance.TraceObject

            Try

                'Builds and opens a SqlDataAdapter and SqlCommand.
				'Creates the DataSet.
				'Closes the SqlDataAdapter.
				'Returns the DataSet.

                'Build the sql statement and parameter list.
                Dim asbSql As New System.Text.StringBuilder
                Dim spParam As SqlParameter
                Dim aLst As New List(Of String)
                asbSql.Append("SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]")
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Only values whose runtime type is String use LIKE. DBNull, numbers,
                        ' dates and Guids use =. No wildcards are added, so "Smith" matches much
                        ' like equality while "Sm%" matches every value starting with "Sm". The
                        ' characters %, _ and [ in a value act as patterns.
                        If TypeOf (spParam.Value) Is String Then
                            aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If aLst.Count > 0 Then
                    asbSql.Append(" WHERE ")
                    asbSql.Append(Join(aLst.ToArray(), " AND "))
                End If

                'Opens the data adapter and command objects.
                Using scmCommand As New SqlCommand(asbSql.ToString, scConnection, stTransaction)
                    ' Same sixty-second limit as the other queries.
                    scmCommand.CommandTimeout = 60
                    ' The caller's parameter objects become owned by this command's collection, as
                    ' in GetDataSetSort.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        'Fills the data set with the data from the sql data base.
                        Dim dsDataSet As New clsDsPosSafeDrop
                        sdaAdapter.Fill(dsDataSet, "PosSafeDrop")
                        Return dsDataSet
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try
        End Using

    End Function

    ''' <summary>
    ''' LIKE filtering combined with a required sort. Nothing or a blank strOrderBy throws, wrapped
    ''' in ApplicationException.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop
        Using TraceObject As New modPerformance.TraceObject

            Try

                'Builds and opens a SqlDataAdapter and SqlCommand.
				'Creates the DataSet.
				'Closes the SqlDataAdapter.
				'Returns the DataSet.

                'Build the sql statement and parameter list.
                Dim asbSql As New System.Text.StringBuilder
                Dim spParam As SqlParameter
                Dim aLst As New List(Of String)
                asbSql.Append("SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]")
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Same String-only LIKE rule as GetDataSetLike; other value types stay
                        ' exact.
                        If TypeOf (spParam.Value) Is String Then
                            aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                ' Conditions must be complete before ORDER BY is appended.
                If aLst.Count > 0 Then
                    asbSql.Append(" WHERE ")
                    asbSql.Append(Join(aLst.ToArray(), " AND "))
                End If

                'Order By
                asbSql.Append(" ORDER BY " + BuildOrderBy(strOrderBy))

                'Opens the data adapter and command objects.
                Using scmCommand As New SqlCommand(asbSql.ToString, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' Parameters are added after the SQL text is fixed; their names must match the
                    ' placeholders written above.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        'Fills the data set with the data from the sql data base.
                        Dim dsDataSet As New clsDsPosSafeDrop
                        sdaAdapter.Fill(dsDataSet, "PosSafeDrop")
                        Return dsDataSet
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try
        End Using

    End Function

    ''' <summary>Retrieve the specified data from the database using the connection passed in.</summary>
    ''' <param name="scConnection">The sql connection to be used to retrieve the data.</param>
    ''' <param name="guidSafeDropGuid">Guid</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSafeDropGuid As System.Guid) As clsDsPosSafeDrop
        ' Returns the rows whose SafeDropGuid equals guidSafeDropGuid, as a new data set that is
        ' empty when none match.
        Using TraceObject As New modPerformance.TraceObject

            Try

                'Builds and opens a SqlDataAdapter and SqlCommand.
				'Creates the DataSet.
				'Closes the SqlDataAdapter.
				'Returns the DataSet.

                'Build the sql statement and parameter list.
                Dim strSql As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid"

                'Opens the data adapter and command objects.
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' A Guid value makes the parameter uniqueidentifier, so the comparison is
                    ' typed rather than textual.
                    scmCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)

                        'Fills the data set with the data from the sql data base.
                        Dim dsDataSet As New clsDsPosSafeDrop
                        sdaAdapter.Fill(dsDataSet, "PosSafeDrop")
                        Return dsDataSet

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.GetDataSet: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try
        End Using

    End Function

    ''' <summary>
    ''' Same query and result as GetDataSet with a Guid; only the error message prefix differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidSafeDropGuid As System.Guid) As clsDsPosSafeDrop
        Using TraceObject As New modPerformance.TraceObject

            Try

                'Builds and opens a SqlDataAdapter and SqlCommand.
				'Creates the DataSet.
				'Closes the SqlDataAdapter.
				'Returns the DataSet.

                'Build the sql statement and parameter list.
                Dim strSql As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] WHERE [SafeDropGuid] = @SafeDropGuid"

                'Opens the data adapter and command objects.
                Using scmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' Typed uniqueidentifier parameter, as in GetDataSet.
                    scmCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)

                        'Fills the data set with the data from the sql data base.
                        Dim dsDataSet As New clsDsPosSafeDrop
                        sdaAdapter.Fill(dsDataSet, "PosSafeDrop")
                        Return dsDataSet

                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.GetRecord: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try
        End Using

    End Function

    ''' <summary>Retrieve the specified data from the database using the connection passed in.</summary>
    ''' <param name="scConnection">The sql connection to be used to retrieve the data.</param>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop
        ' Exact-match filter like GetDataSetSort but without ORDER BY, so row order is whatever
        ' the server returns.
        Using TraceObject As New modPerformance.TraceObject

            Try

                'Builds and opens a SqlDataAdapter and SqlCommand.
				'Creates the DataSet.
				'Closes the SqlDataAdapter.
				'Returns the DataSet.

                'Build the sql statement and parameter list.
                Dim asbSql As New System.Text.StringBuilder
                Dim spParam As SqlParameter
                Dim aLst As New List(Of String)
                asbSql.Append("SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]")
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' The column name is taken from the parameter name with "@" trimmed.
                        aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aLst.Count > 0 Then
                    asbSql.Append(" WHERE ")
                    asbSql.Append(Join(aLst.ToArray(), " AND "))
                End If


                'Opens the data adapter and command objects.
                Using scmCommand As New SqlCommand(asbSql.ToString, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' The parameter objects join this command's collection and cannot be reused in
                    ' another command.
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        'Fills the data set with the data from the sql data base.
                        Dim dsDataSet As New clsDsPosSafeDrop
                        sdaAdapter.Fill(dsDataSet, "PosSafeDrop")
                        Return dsDataSet
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.GetRecord: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try
        End Using

    End Function

    ''' <summary>
    ''' LIKE filter for string values, with no ORDER BY and on the caller's connection and
    ''' transaction.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosSafeDrop
        Using TraceObject As New modPerformance.TraceObject

            Try

                'Builds and opens a SqlDataAdapter and SqlCommand.
				'Creates the DataSet.
				'Closes the SqlDataAdapter.
				'Returns the DataSet.

                'Build the sql statement and parameter list.
                Dim asbSql As New System.Text.StringBuilder
                Dim spParam As SqlParameter
                Dim aLst As New List(Of String)
                asbSql.Append("SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]")
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' String values use LIKE and everything else uses =; wildcards must
                        ' already be in the value.
                        If TypeOf (spParam.Value) Is String Then
                            aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If aLst.Count > 0 Then
                    asbSql.Append(" WHERE ")
                    asbSql.Append(Join(aLst.ToArray(), " AND "))
                End If


                'Opens the data adapter and command objects.
                Using scmCommand As New SqlCommand(asbSql.ToString, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    scmCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        'Fills the data set with the data from the sql data base.
                        Dim dsDataSet As New clsDsPosSafeDrop
                        sdaAdapter.Fill(dsDataSet, "PosSafeDrop")
                        Return dsDataSet
                    End Using
                End Using

            Catch ex As System.Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.GetRecord: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try
        End Using

    End Function

    ''' <summary>Fills a data set with the records for this table.</summary>
    ''' <param name="dsDataSet">The dataset to be filled with the data.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        ' Uses its own connection from g_strConnectionString, so it runs outside any transaction
        ' the caller holds. Rows are added to the PosSafeDrop table of dsDataSet and existing rows
        ' stay. If that table has a primary key, incoming rows with a matching key overwrite
        ' existing ones instead of duplicating them.
        Using TraceObject As New modPerformance.TraceObject

            Try
                'New SqlConnection and SqlCommand objects are created.
				'we then declare the objects contained in this method that dispose of resources as being within a using block to ensure that
				'resources are always returned. Instantiating our objects this way causes them to be implicitly surrounded by a try...finally
				'block that calls their dispose method upon leaving.
				'The connection is opened.
				'The command and dataadapter objects are created.
				'The CommandTimeout property is read-write, the default value is 30 seconds. Setting CommandTimeout to zero indicates no
				'limit on the command execution attempt, which causes an indefinite wait while the command executes.
				'The fields in the DataSet are matched with existing columns in the source table before filling the DataTable. This is the default
				'setting for the MissingSchemaAction property. If set to AddwithKey, filling the DataTable adds further columns as necessary to
				'complete the schema.
				'The DataTable in the parameter dsDataSet is filled with the values from the database via the data adapter.
				'Local objects are disposed and connection is closed
				'If errors - logging is performed and the exceptions are caught and rethrown to the calling procedure.

                'Specify the fields to be retrieved from the database.
                Dim strSql As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"

                'Initializes the connection, command and dataadapter objects.
                Using scnConnection As New SqlConnection(g_strConnectionString)
                    ' Opened explicitly here; leaving the Using block closes and disposes it on
                    ' every path, including errors.
                    scnConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scnConnection)
                        ' Same sixty-second limit as the other queries.
                        scmCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            'Fill the DataSet.
                            sdaAdapter.Fill(dsDataSet, "PosSafeDrop")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Fills all rows in strOrderBy order on a private connection. The sort is validated while the
    ''' SQL is built, before the connection opens, so a bad sort costs no connection.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using TraceObject As New modPerformance.TraceObject

            Try
                'New SqlConnection and SqlCommand objects are created.
				'we then declare the objects contained in this method that dispose of resources as being within a using block to ensure that
				'resources are always returned. Instantiating our objects this way causes them to be implicitly surrounded by a try...finally
				'block that calls their dispose method upon leaving.
				'The connection is opened.
				'The command and dataadapter objects are created.
				'The CommandTimeout property is read-write, the default value is 30 seconds. Setting CommandTimeout to zero indicates no
				'limit on the command execution attempt, which causes an indefinite wait while the command executes.
				'The fields in the DataSet are matched with existing columns in the source table before filling the DataTable. This is the default
				'setting for the MissingSchemaAction property. If set to AddwithKey, filling the DataTable adds further columns as necessary to
				'complete the schema.
				'The DataTable in the parameter dsDataSet is filled with the values from the database via the data adapter.
				'Local objects are disposed and connection is closed
				'If errors - logging is performed and the exceptions are caught and rethrown to the calling procedure.

                'Specify the fields to be retrieved from the database.
                Dim strSql As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop] ORDER BY " + BuildOrderBy(strOrderBy)

                'Initializes the connection, command and dataadapter objects.
                Using scnConnection As New SqlConnection(g_strConnectionString)
                    ' The connection opens only after BuildOrderBy has accepted the sort.
                    scnConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scnConnection)
                        scmCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            'Fill the DataSet.
                            sdaAdapter.Fill(dsDataSet, "PosSafeDrop")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>Fills a data set with the records for this table.</summary>
    ''' <param name="dsDataSet">The dataset to be filled with the data.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        ' Exact-match filter on a private connection. Calling with no parameters loads every row,
        ' like Fill without parameters.
        Using TraceObject As New modPerformance.TraceObject

            Try
                'New SqlConnection and SqlCommand objects are created from the passed in values.
				'we then declare the objects contained in this method that dispose of resources as being within a using block to ensure that
				'resources are always returned. Instantiating our objects this way causes them to be implicitly surrounded by a try...finally
				'block that calls their dispose method upon leaving.
				'The connection is opened.
				'The command and dataadapter objects are created.
				'The CommandTimeout property is read-write, the default value is 30 seconds. Setting CommandTimeout to zero indicates no
				'limit on the command execution attempt, which causes an indefinite wait while the command executes.
				'The fields in the DataSet are matched with existing columns in the source table before filling the DataTable. This is the default
				'setting for the MissingSchemaAction property. If set to AddwithKey, filling the DataTable adds further columns as necessary to
				'complete the schema.
				'The DataTable in the parameter dsDataSet is filled with the values from the database via the data adapter.
				'Local objects are disposed and connection is closed
				'If errors - logging is performed and the exceptions are caught and rethrown to the calling procedure.

                'Specify the fields and parameter list to be retrieved from the database.
                Dim strSql As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                Dim spParam As SqlParameter
                Dim aLst As New List(Of String)
                For Each spParam In aspParams
                    ' The "@" check runs before the connection opens, so a bad name never reaches
                    ' the server.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' "@SafeDropTerminal" gives "[SafeDropTerminal] = @SafeDropTerminal".
                        aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aLst.Count > 0 Then
                    strSql += " WHERE " & Join(aLst.ToArray(), " AND ")
                End If

                'Initializes the connection, command and dataadapter objects.
                Using scnConnection As New SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scnConnection)
                        scmCommand.CommandTimeout = 60
                        ' The caller's SqlParameter objects become owned by this command's
                        ' collection.
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            'Fill the DataSet.
                            sdaAdapter.Fill(dsDataSet, "PosSafeDrop")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Exact-match filter with a required sort on a private connection.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using TraceObject As New modPerformance.TraceObject

            Try
                'New SqlConnection and SqlCommand objects are created from the passed in values.
				'we then declare the objects contained in this method that dispose of resources as being within a using block to ensure that
				'resources are always returned. Instantiating our objects this way causes them to be implicitly surrounded by a try...finally
				'block that calls their dispose method upon leaving.
				'The connection is opened.
				'The command and dataadapter objects are created.
				'The CommandTimeout property is read-write, the default value is 30 seconds. Setting CommandTimeout to zero indicates no
				'limit on the command execution attempt, which causes an indefinite wait while the command executes.
				'The fields in the DataSet are matched with existing columns in the source table before filling the DataTable. This is the default
				'setting for the MissingSchemaAction property. If set to AddwithKey, filling the DataTable adds further columns as necessary to
				'complete the schema.
				'The DataTable in the parameter dsDataSet is filled with the values from the database via the data adapter.
				'Local objects are disposed and connection is closed
				'If errors - logging is performed and the exceptions are caught and rethrown to the calling procedure.

                'Specify the fields and parameter list to be retrieved from the database.
                Dim strSql As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                Dim spParam As SqlParameter
                Dim aLst As New List(Of String)
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aLst.Count > 0 Then
                    strSql += " WHERE " & Join(aLst.ToArray(), " AND ")
                End If
                ' ORDER BY follows WHERE; moving it earlier produces invalid SQL.
                strSql = strSql + " ORDER BY " + BuildOrderBy(strOrderBy)

                'Initializes the connection, command and dataadapter objects.
                Using scnConnection As New SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scnConnection)
                        scmCommand.CommandTimeout = 60
                        ' Parameter names must match the placeholders already in strSql.
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            'Fill the DataSet.
                            sdaAdapter.Fill(dsDataSet, "PosSafeDrop")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>Fills a data set with the records for this table, comparing string values with LIKE.</summary>
    ''' <param name="dsDataSet">The dataset to be filled with the data.</param>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        ' Fill with LIKE for string-valued parameters, on a private connection outside any caller
        ' transaction.
        Using TraceObject As New modPerformance.TraceObject

            Try
                'New SqlConnection and SqlCommand objects are created from the passed in values.
				'we then declare the objects contained in this method that dispose of resources as being within a using block to ensure that
				'resources are always returned. Instantiating our objects this way causes them to be implicitly surrounded by a try...finally
				'block that calls their dispose method upon leaving.
				'The connection is opened.
				'The command and dataadapter objects are created.
				'The CommandTimeout property is read-write, the default value is 30 seconds. Setting CommandTimeout to zero indicates no
				'limit on the command execution attempt, which causes an indefinite wait while the command executes.
				'The fields in the DataSet are matched with existing columns in the source table before filling the DataTable. This is the default
				'setting for the MissingSchemaAction property. If set to AddwithKey, filling the DataTable adds further columns as necessary to
				'complete the schema.
				'The DataTable in the parameter dsDataSet is filled with the values from the database via the data adapter.
				'Local objects are disposed and connection is closed
				'If errors - logging is performed and the exceptions are caught and rethrown to the calling procedure.

                'Specify the fields and parameter list to be retrieved from the database.
                Dim strSql As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                Dim spParam As SqlParameter
                Dim aLst As New List(Of String)
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Only String values use LIKE; a value without %, _ or [ matches much like
                        ' equality.
                        If TypeOf (spParam.Value) Is String Then
                            aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If aLst.Count > 0 Then
                    strSql += " WHERE " & Join(aLst.ToArray(), " AND ")
                End If

                'Initializes the connection, command and dataadapter objects.
                Using scnConnection As New SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scnConnection)
                        scmCommand.CommandTimeout = 60
                        ' The caller's parameter objects are attached here and stay with this
                        ' command.
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            'Fill the DataSet.
                            sdaAdapter.Fill(dsDataSet, "PosSafeDrop")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' LIKE filtering plus required sort on a private connection. Rows are added to the existing
    ''' PosSafeDrop table of dsDataSet.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using TraceObject As New modPerformance.TraceObject

            Try
                'New SqlConnection and SqlCommand objects are created from the passed in values.
				'we then declare the objects contained in this method that dispose of resources as being within a using block to ensure that
				'resources are always returned. Instantiating our objects this way causes them to be implicitly surrounded by a try...finally
				'block that calls their dispose method upon leaving.
				'The connection is opened.
				'The command and dataadapter objects are created.
				'The CommandTimeout property is read-write, the default value is 30 seconds. Setting CommandTimeout to zero indicates no
				'limit on the command execution attempt, which causes an indefinite wait while the command executes.
				'The fields in the DataSet are matched with existing columns in the source table before filling the DataTable. This is the default
				'setting for the MissingSchemaAction property. If set to AddwithKey, filling the DataTable adds further columns as necessary to
				'complete the schema.
				'The DataTable in the parameter dsDataSet is filled with the values from the database via the data adapter.
				'Local objects are disposed and connection is closed
				'If errors - logging is performed and the exceptions are caught and rethrown to the calling procedure.

                'Specify the fields and parameter list to be retrieved from the database.
                Dim strSql As String = "SELECT [SafeDropGuid], [SafeDropDate], [SafeDropShiftID], [SafeDropUser], [SafeDropTerminal], [SafeDropAmount] FROM [PosSafeDrop]"
                Dim spParam As SqlParameter
                Dim aLst As New List(Of String)
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    Else
                        ' Same String-only LIKE rule as FillLike.
                        If TypeOf (spParam.Value) Is String Then
                            aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                        Else
                            aLst.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                        End If
                    End If
                Next
                If aLst.Count > 0 Then
                    strSql += " WHERE " & Join(aLst.ToArray(), " AND ")
                End If
                ' The sort is built last, after all WHERE conditions, and is validated before the
                ' connection opens.
                strSql = strSql + " ORDER BY " + BuildOrderBy(strOrderBy)

                'Initializes the connection, command and dataadapter objects.
                Using scnConnection As New SqlConnection(g_strConnectionString)
                    scnConnection.Open()
                    Using scmCommand As New SqlCommand(strSql, scnConnection)
                        scmCommand.CommandTimeout = 60
                        scmCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scmCommand)
                            'Fill the DataSet.
                            sdaAdapter.Fill(dsDataSet, "PosSafeDrop")
                        End Using
                    End Using
                    scnConnection.Close()
                End Using

            Catch ex As System.Threading.ThreadAbortException
                TraceObject.Exception(ex)
                Throw

            Catch ex As Exception
                TraceObject.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)

            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Turns a caller-supplied sort list into an ORDER BY body built only from the six known column
    ''' names. The only caller text copied into the SQL is ASC or DESC. Example:
    ''' "posSafeDrop.safedropdate desc, [SafeDropUser]" becomes "[SafeDropDate] DESC,
    ''' [SafeDropUser]". Any entry that does not match throws ArgumentException.
    ''' </summary>
    Private Shared Function BuildOrderBy(ByVal strOrderBy As String) As String
        Dim astrColumns As String() = {"SafeDropGuid", "SafeDropDate", "SafeDropShiftID", "SafeDropUser", "SafeDropTerminal", "SafeDropAmount"}
        ' Only Nothing is rejected here. An empty or blank string passes this check but fails
        ' below, because its single item splits into zero parts.
        If strOrderBy Is Nothing Then Throw New System.ArgumentException("Invalid order by clause.")
        Dim aLst As New List(Of String)
        ' Each comma-separated item is one sort key. A trailing or doubled comma yields an empty
        ' item and throws, so "SafeDropDate," fails.
        For Each strItem As String In strOrderBy.Split(","c)
            ' Spaces and tabs both separate the column from the direction, and a run of them
            ' counts as one, so "SafeDropDate   DESC" is two parts. Three or more parts, such as
            ' "SafeDropDate DESC X", are rejected.
            Dim astrParts As String() = strItem.Trim().Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If astrParts.Length < 1 OrElse astrParts.Length > 2 Then
                Throw New System.ArgumentException("Invalid order by clause: " & strOrderBy)
            End If
            Dim strColumn As String = astrParts(0)
            ' Only one table prefix is stripped, bracketed or not. A longer prefix such as
            ' "dbo.PosSafeDrop." stays on and then fails the column match.
            If strColumn.StartsWith("[PosSafeDrop].", StringComparison.OrdinalIgnoreCase) Then
                strColumn = strColumn.Substring("[PosSafeDrop].".Length)
            ElseIf strColumn.StartsWith("PosSafeDrop.", StringComparison.OrdinalIgnoreCase) Then
                strColumn = strColumn.Substring("PosSafeDrop.".Length)
            End If
            ' Brackets are removed only when both are present, so "[SafeDropDate" keeps its
            ' bracket and fails the match.
            If strColumn.Length >= 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then
                strColumn = strColumn.Substring(1, strColumn.Length - 2)
            End If
            Dim strMatch As String = Nothing
            For Each strName As String In astrColumns
                ' The match ignores case, but the output uses the spelling from astrColumns, so
                ' "safedropamount" is emitted as [SafeDropAmount].
                If String.Equals(strName, strColumn, StringComparison.OrdinalIgnoreCase) Then
                    strMatch = strName
                    Exit For
                End If
            Next
            If strMatch Is Nothing Then
                Throw New System.ArgumentException("Invalid order by column: " & astrParts(0))
            End If
            ' The name is always re-bracketed, however the caller wrote it.
            Dim strPart As String = "[" & strMatch & "]"
            ' With no direction given, none is emitted and the key sorts ascending.
            If astrParts.Length = 2 Then
                If String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) Then
                    strPart &= " ASC"
                ElseIf String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
                    strPart &= " DESC"
                Else
                    Throw New System.ArgumentException("Invalid order by direction: " & astrParts(1))
                End If
            End If
            aLst.Add(strPart)
        Next
        ' Keys keep the caller's order, and a column named twice is emitted twice.
        Return String.Join(", ", aLst.ToArray())
    End Function

#End Region

End Class
