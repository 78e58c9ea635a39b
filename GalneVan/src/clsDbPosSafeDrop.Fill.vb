' Reads rows of the PosSafeDrop table into a caller-supplied DataSet through a family of Shared
' overloads. Every overload selects the same six columns and fills the DataTable named
' "PosSafeDrop". The overloads differ in how the WHERE and ORDER BY text is built and in which
' connection and transaction run the query. The two overloads that take only a Guid open and close
' their own connection from g_strConnectionString; all the others run on the caller's connection,
' and some also run inside the caller's transaction. Each overload logs a failure to a TraceObject
' and wraps it in an ApplicationException, except ThreadAbortException, which is logged and
' rethrown as-is.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosSafeDrop

    ' ********************************************************************************
    ' Select data, filtering by supplied SafeDropGuid, from database into supplied dataset.
    ' ********************************************************************************
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, _
                           ByVal guidSafeDropGuid As System.Guid)

        ' The trace object is scoped to the whole method so that both Catch blocks can report the
        ' exception to it before rethrowing. It is disposed only after the rethrow has left the
        ' Try block.
        Using objTrace As TraceObject = New TraceObject()
            Try
                ' Nothing limits the result to one row: every row whose SafeDropGuid equals the
                ' argument is added, and if none match, no rows are added.
                Const strSELECT As String = "SELECT " & _
                                            "[SafeDropGuid], " & _
                                            "[SafeDropDate], " & _
                                            "[SafeDropShiftID], " & _
                                            "[SafeDropUser], " & _
                                            "[SafeDropTerminal], " & _
                                            "[SafeDropAmount] " & _
                                            "FROM [PosSafeDrop] " & _
                                            "WHERE [SafeDropGuid] = @SafeDropGuid"

                ' This overload owns its connection. It builds the connection from the global
                ' connection string, opens it here and disposes it at End Using, so the caller
                ' needs no connection and nothing is left open when the method returns or throws.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As SqlCommand = New SqlCommand(strSELECT, scConnection)
                        ' The timeout is in seconds and applies to running the SELECT through the
                        ' adapter. It does not cover opening the connection above, which follows
                        ' the connection string's own timeout.
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the .NET Guid, so the value is
                        ' sent as a uniqueidentifier and compared without any string conversion.
                        scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)

                        Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                            ' Fill creates the PosSafeDrop table in the DataSet on first use. A
                            ' later call on the same DataSet adds rows to that table instead of
                            ' replacing them. If the table has a primary key, rows with the same
                            ' key are reconciled, so each appears only once.
                            daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' ThreadAbortException is caught first so that it is only logged and rethrown
                ' unchanged. This keeps it out of the ApplicationException wrapping below; the
                ' runtime would raise it again at the end of the Catch in any case.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Any other failure is logged and replaced by an ApplicationException that keeps
                ' the original as InnerException. This covers opening the connection, a timeout,
                ' bad SQL or a parameter conversion. Every overload in this class uses this same
                ' message text.
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, filtering by supplied SafeDropGuid, from database into supplied dataset.
    ' Sort result dataset according to supplied ORDER BY clause.
    ' ********************************************************************************
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, _
                               ByVal strOrderBy As String, _
                               ByVal guidSafeDropGuid As System.Guid)

        ' strOrderBy is appended verbatim after "ORDER BY ", so it must be a complete sort list
        ' such as "[SafeDropDate] DESC, [SafeDropAmount]".
        Using objTrace As TraceObject = New TraceObject()
            Try
                ' The constant ends with "ORDER BY " and its trailing space, so the sort text can
                ' be joined straight on when the command is built below.
                Const strSELECT As String = "SELECT " & _
                                            "[SafeDropGuid], " & _
                                            "[SafeDropDate], " & _
                                            "[SafeDropShiftID], " & _
                                            "[SafeDropUser], " & _
                                            "[SafeDropTerminal], " & _
                                            "[SafeDropAmount] " & _
                                            "FROM [PosSafeDrop] " & _
                                            "WHERE [SafeDropGuid] = @SafeDropGuid " & _
                                            "ORDER BY "

                ' The connection is owned here in the same way as in the unsorted Guid overload;
                ' only the command text differs.
                Using scConnection As SqlConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    ' An empty or Nothing strOrderBy becomes "ORDER BY (SELECT NULL)". That keeps
                    ' the statement valid without imposing any order, so the server returns rows
                    ' in whatever order it chooses. With "[SafeDropDate] DESC", the command ends
                    ' "= @SafeDropGuid ORDER BY [SafeDropDate] DESC".
                    Using scCommand As SqlCommand = New SqlCommand(strSELECT & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)

                        Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                            ' New rows are added at the end of the DataTable in the order the
                            ' server returned them. The ORDER BY therefore sets the order of the
                            ' whole table only when the table was empty before this call.
                            daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The ThreadAbortException and general exception handling work the same way as in
                ' the first Fill.
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, with no filtering, from database into supplied dataset.
    ' ********************************************************************************
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, _
                           ByVal scConnection As SqlConnection)

        Using objTrace As TraceObject = New TraceObject()
            Try
                ' There is no WHERE clause, so every row of the table is read.
                Const strSELECT As String = "SELECT " & _
                                            "[SafeDropGuid], " & _
                                            "[SafeDropDate], " & _
                                            "[SafeDropShiftID], " & _
                                            "[SafeDropUser], " & _
                                            "[SafeDropTerminal], " & _
                                            "[SafeDropAmount] " & _
                                            "FROM [PosSafeDrop]"

                ' This runs on the caller's connection, which this method neither opens, closes
                ' nor disposes. If the connection is closed, the adapter opens it for the Fill and
                ' closes it afterwards; if it is already open, it stays open.
                Using scCommand As SqlCommand = New SqlCommand(strSELECT, scConnection)
                    scCommand.CommandTimeout = 60

                    Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        ' No transaction is attached to the command. This overload therefore suits
                        ' only a connection without an active SqlTransaction, because SqlClient
                        ' refuses to run a command on such a connection unless it is given that
                        ' transaction.
                        daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, with no filtering, from database into supplied dataset.
    ' Sort result dataset according to supplied ORDER BY clause.
    ' ********************************************************************************
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, _
                               ByVal strOrderBy As String, _
                               ByVal scConnection As SqlConnection)

        ' Unfiltered read on the caller's connection with the sort text appended. The same rule
        ' applies: strOrderBy must be a complete ORDER BY list.
        Using objTrace As TraceObject = New TraceObject()
            Try
                Const strSELECT As String = "SELECT " & _
                                            "[SafeDropGuid], " & _
                                            "[SafeDropDate], " & _
                                            "[SafeDropShiftID], " & _
                                            "[SafeDropUser], " & _
                                            "[SafeDropTerminal], " & _
                                            "[SafeDropAmount] " & _
                                            "FROM [PosSafeDrop] " & _
                                            "ORDER BY "

                ' The same empty-sort fallback applies. The caller's connection is used as it is,
                ' and whether it ends up open or closed follows the adapter's open-if-closed
                ' behaviour.
                Using scCommand As SqlCommand = New SqlCommand(strSELECT & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection)
                    scCommand.CommandTimeout = 60

                    Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        ' The rows come back sorted by the server and are added to the table in
                        ' that order.
                        daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, filtering by supplied parameters, from database into supplied dataset.
    ' ********************************************************************************
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, _
                           ByVal scConnection As SqlConnection, _
                           ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As TraceObject = New TraceObject()
            Try
                Dim strSELECT As String
                ' This list collects one condition per supplied parameter. The conditions are
                ' joined with AND, so a row is read only if all of them hold.
                Dim aList As New List(Of String)

                strSELECT = "SELECT " & _
                            "[SafeDropGuid], " & _
                            "[SafeDropDate], " & _
                            "[SafeDropShiftID], " & _
                            "[SafeDropUser], " & _
                            "[SafeDropTerminal], " & _
                            "[SafeDropAmount] " & _
                            "FROM [PosSafeDrop]"

                ' Each parameter name doubles as a column name: "@SafeDropUser" yields
                ' "[SafeDropUser] = @SafeDropUser". A name that is not a column of PosSafeDrop
                ' makes the query fail when it runs, and the caller sees that failure as the
                ' wrapped ApplicationException.
                For Each scParam As SqlParameter In aspParams
                    If scParam.ParameterName.StartsWith("@") = False Then
                        ' This exception is thrown inside the Try, so the general Catch logs it
                        ' and wraps it again. The caller receives an ApplicationException whose
                        ' InnerException carries this message.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    ' Trim("@"c) removes at-signs from both ends of the name to form the bracketed
                    ' column name. The placeholder after "=" keeps the parameter name exactly as
                    ' supplied.
                    aList.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                Next

                ' With no parameters, the list stays empty and no WHERE is added, so the call
                ' reads the whole table just like the unfiltered overload.
                If aList.Count > 0 Then
                    ' For example, parameters @SafeDropUser and @SafeDropTerminal give " WHERE
                    ' [SafeDropUser] = @SafeDropUser AND [SafeDropTerminal] = @SafeDropTerminal".
                    ' The conditions follow the order of the ParamArray.
                    strSELECT = strSELECT & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                Using scCommand As SqlCommand = New SqlCommand(strSELECT, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are added, so their names must match
                    ' the placeholders built above. A parameter whose Value is DBNull.Value is
                    ' compared with "=", which matches no row under SQL Server's default NULL
                    ' comparison rules.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, filtering by supplied parameters, from database into supplied dataset.
    ' Sort result dataset according to supplied ORDER BY clause.
    ' ********************************************************************************
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, _
                               ByVal strOrderBy As String, _
                               ByVal scConnection As SqlConnection, _
                               ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As TraceObject = New TraceObject()
            Try
                Dim strSELECT As String
                ' This builds the same parameter-driven WHERE as the unsorted overload and then
                ' adds the sort text after it.
                Dim aList As New List(Of String)

                strSELECT = "SELECT " & _
                            "[SafeDropGuid], " & _
                            "[SafeDropDate], " & _
                            "[SafeDropShiftID], " & _
                            "[SafeDropUser], " & _
                            "[SafeDropTerminal], " & _
                            "[SafeDropAmount] " & _
                            "FROM [PosSafeDrop]"

                For Each scParam As SqlParameter In aspParams
                    If scParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    ' Every supplied parameter becomes an equality test here. String values stay
                    ' as "=" and are not switched to LIKE as they are in the FillLike overloads.
                    aList.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                Next

                If aList.Count > 0 Then
                    strSELECT = strSELECT & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' With no parameters and an empty sort, the final text is "... FROM [PosSafeDrop]
                ' ORDER BY (SELECT NULL)". With @SafeDropShiftID and "[SafeDropDate]", it ends
                ' "WHERE [SafeDropShiftID] = @SafeDropShiftID ORDER BY [SafeDropDate]".
                strSELECT = strSELECT & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As SqlCommand = New SqlCommand(strSELECT, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameters are attached only after the whole command text is final, so
                    ' each placeholder in the WHERE has a matching parameter when the adapter runs
                    ' the query.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, filtering by supplied parameters (LIKE for strings), from database into supplied dataset.
    ' ********************************************************************************
    Friend Shared Sub FillLike(ByVal dsDataSet As System.Data.DataSet, _
                               ByVal scConnection As SqlConnection, _
                               ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As TraceObject = New TraceObject()
            Try
                Dim strSELECT As String
                ' This list holds one condition per parameter, as in the equality overloads,
                ' except that the operator depends on each value's type.
                Dim aList As New List(Of String)

                strSELECT = "SELECT " & _
                            "[SafeDropGuid], " & _
                            "[SafeDropDate], " & _
                            "[SafeDropShiftID], " & _
                            "[SafeDropUser], " & _
                            "[SafeDropTerminal], " & _
                            "[SafeDropAmount] " & _
                            "FROM [PosSafeDrop]"

                For Each scParam As SqlParameter In aspParams
                    If scParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    ' The operator is chosen by the runtime type of Value, not by the parameter's
                    ' SqlDbType. A String value gives LIKE, so its wildcards take effect: Value
                    ' "%Smith%" on @SafeDropUser matches any user containing Smith. A string with
                    ' no pattern characters such as %, _ or [ ] acts like an exact match.
                    If TypeOf (scParam.Value) Is String Then
                        aList.Add("[" & scParam.ParameterName.Trim("@"c) & "] LIKE " & scParam.ParameterName)
                    Else
                        ' Values of any other type use equality, including Guid, Date, Decimal and
                        ' DBNull.Value. A DBNull value therefore matches no row, even where the
                        ' column is NULL.
                        aList.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                    End If
                Next

                If aList.Count > 0 Then
                    strSELECT = strSELECT & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                Using scCommand As SqlCommand = New SqlCommand(strSELECT, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameter values are sent unchanged, so any wildcards the caller needs
                    ' must already be in the string values.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, filtering by supplied parameters (LIKE for strings), from database into supplied dataset.
    ' Sort result dataset according to supplied ORDER BY clause.
    ' ********************************************************************************
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As System.Data.DataSet, _
                                   ByVal strOrderBy As String, _
                                   ByVal scConnection As SqlConnection, _
                                   ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As TraceObject = New TraceObject()
            Try
                Dim strSELECT As String
                Dim aList As New List(Of String)

                strSELECT = "SELECT " & _
                            "[SafeDropGuid], " & _
                            "[SafeDropDate], " & _
                            "[SafeDropShiftID], " & _
                            "[SafeDropUser], " & _
                            "[SafeDropTerminal], " & _
                            "[SafeDropAmount] " & _
                            "FROM [PosSafeDrop]"

                For Each scParam As SqlParameter In aspParams
                    If scParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    ' Each parameter gets the same choice as in FillLike: String values get LIKE
                    ' and every other value gets "=".
                    If TypeOf (scParam.Value) Is String Then
                        aList.Add("[" & scParam.ParameterName.Trim("@"c) & "] LIKE " & scParam.ParameterName)
                    Else
                        aList.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                    End If
                Next

                If aList.Count > 0 Then
                    strSELECT = strSELECT & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' The sort text follows the filter, and an empty strOrderBy again becomes (SELECT
                ' NULL). For example, @SafeDropTerminal with Value "T%" and the sort
                ' "[SafeDropAmount] DESC" give "... WHERE [SafeDropTerminal] LIKE
                ' @SafeDropTerminal ORDER BY [SafeDropAmount] DESC".
                strSELECT = strSELECT & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As SqlCommand = New SqlCommand(strSELECT, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, filtering by supplied SafeDropGuid, from database into supplied dataset.
    ' ********************************************************************************
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, _
                           ByVal scConnection As SqlConnection, _
                           ByVal guidSafeDropGuid As System.Guid)

        Using objTrace As TraceObject = New TraceObject()
            Try
                Const strSELECT As String = "SELECT " & _
                                            "[SafeDropGuid], " & _
                                            "[SafeDropDate], " & _
                                            "[SafeDropShiftID], " & _
                                            "[SafeDropUser], " & _
                                            "[SafeDropTerminal], " & _
                                            "[SafeDropAmount] " & _
                                            "FROM [PosSafeDrop] " & _
                                            "WHERE [SafeDropGuid] = @SafeDropGuid"

                ' This is the Guid filter run on the caller's connection with no transaction
                ' attached. The adapter opens the connection only if it is closed and leaves it in
                ' the state it found it.
                Using scCommand As SqlCommand = New SqlCommand(strSELECT, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)

                    Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        ' Matching rows are added to any rows already in the PosSafeDrop table,
                        ' following the same merge rules as the other overloads.
                        daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, filtering by supplied SafeDropGuid, from database into supplied dataset.
    ' Sort result dataset according to supplied ORDER BY clause.
    ' ********************************************************************************
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, _
                               ByVal strOrderBy As String, _
                               ByVal scConnection As SqlConnection, _
                               ByVal guidSafeDropGuid As System.Guid)

        Using objTrace As TraceObject = New TraceObject()
            Try
                Const strSELECT As String = "SELECT " & _
                                            "[SafeDropGuid], " & _
                                            "[SafeDropDate], " & _
                                            "[SafeDropShiftID], " & _
                                            "[SafeDropUser], " & _
                                            "[SafeDropTerminal], " & _
                                            "[SafeDropAmount] " & _
                                            "FROM [PosSafeDrop] " & _
                                            "WHERE [SafeDropGuid] = @SafeDropGuid " & _
                                            "ORDER BY "

                ' The fixed Guid filter is followed by the caller's sort text, or by (SELECT NULL)
                ' when strOrderBy is empty or Nothing.
                Using scCommand As SqlCommand = New SqlCommand(strSELECT & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@SafeDropGuid", guidSafeDropGuid)

                    Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, no filtering, from database into supplied dataset.
    ' ********************************************************************************
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, _
                           ByVal scConnection As SqlConnection, _
                           ByVal stTransaction As System.Data.SqlClient.SqlTransaction)

        Using objTrace As TraceObject = New TraceObject()
            Try
                Const strSELECT As String = "SELECT " & _
                                            "[SafeDropGuid], " & _
                                            "[SafeDropDate], " & _
                                            "[SafeDropShiftID], " & _
                                            "[SafeDropUser], " & _
                                            "[SafeDropTerminal], " & _
                                            "[SafeDropAmount] " & _
                                            "FROM [PosSafeDrop]"

                ' Passing the transaction to the command is needed when the connection has an
                ' active transaction. It also lets this read see rows that the transaction has
                ' written but not yet committed. The transaction must belong to scConnection, or
                ' SqlClient rejects the command.
                Using scCommand As SqlCommand = New SqlCommand(strSELECT, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        ' Every row is read inside the caller's transaction, so any locks this
                        ' SELECT takes are held according to that transaction's isolation level.
                        daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, no filtering, from database into supplied dataset.
    ' Sort result dataset according to supplied ORDER BY clause.
    ' ********************************************************************************
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, _
                               ByVal strOrderBy As String, _
                               ByVal scConnection As SqlConnection, _
                               ByVal stTransaction As System.Data.SqlClient.SqlTransaction)

        Using objTrace As TraceObject = New TraceObject()
            Try
                Const strSELECT As String = "SELECT " & _
                                            "[SafeDropGuid], " & _
                                            "[SafeDropDate], " & _
                                            "[SafeDropShiftID], " & _
                                            "[SafeDropUser], " & _
                                            "[SafeDropTerminal], " & _
                                            "[SafeDropAmount] " & _
                                            "FROM [PosSafeDrop] " & _
                                            "ORDER BY "

                ' The fallback is the same as in the other sort overloads: an empty or Nothing
                ' strOrderBy gives ORDER BY (SELECT NULL), and any other text is appended
                ' unchanged.
                Using scCommand As SqlCommand = New SqlCommand(strSELECT & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy), scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, filtering by supplied parameters, from database into supplied dataset.
    ' ********************************************************************************
    Friend Shared Sub Fill(ByVal dsDataSet As System.Data.DataSet, _
                           ByVal scConnection As SqlConnection, _
                           ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
                           ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As TraceObject = New TraceObject()
            Try
                Dim strSELECT As String
                Dim aList As New List(Of String)

                strSELECT = "SELECT " & _
                            "[SafeDropGuid], " & _
                            "[SafeDropDate], " & _
                            "[SafeDropShiftID], " & _
                            "[SafeDropUser], " & _
                            "[SafeDropTerminal], " & _
                            "[SafeDropAmount] " & _
                            "FROM [PosSafeDrop]"

                ' Each parameter name must start with "@" and must name a PosSafeDrop column; each
                ' one becomes an equality condition joined with AND.
                For Each scParam As SqlParameter In aspParams
                    If scParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    aList.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                Next

                If aList.Count > 0 Then
                    strSELECT = strSELECT & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                Using scCommand As SqlCommand = New SqlCommand(strSELECT, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The same SqlParameter objects that were used to build the WHERE text are
                    ' attached to this transactional command, so the names and placeholders match
                    ' by construction.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, filtering by supplied parameters, from database into supplied dataset.
    ' Sort result dataset according to supplied ORDER BY clause.
    ' ********************************************************************************
    Friend Shared Sub FillSort(ByVal dsDataSet As System.Data.DataSet, _
                               ByVal strOrderBy As String, _
                               ByVal scConnection As SqlConnection, _
                               ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
                               ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As TraceObject = New TraceObject()
            Try
                Dim strSELECT As String
                Dim aList As New List(Of String)

                strSELECT = "SELECT " & _
                            "[SafeDropGuid], " & _
                            "[SafeDropDate], " & _
                            "[SafeDropShiftID], " & _
                            "[SafeDropUser], " & _
                            "[SafeDropTerminal], " & _
                            "[SafeDropAmount] " & _
                            "FROM [PosSafeDrop]"

                ' The filter rules are the same as in the non-transactional FillSort: one "="
                ' condition per parameter, and no WHERE when no parameters are passed.
                For Each scParam As SqlParameter In aspParams
                    If scParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    aList.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                Next

                If aList.Count > 0 Then
                    strSELECT = strSELECT & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' The order is SELECT, then optional WHERE, then ORDER BY.
                strSELECT = strSELECT & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The command carries the caller's transaction, so the sorted read runs inside
                ' that transaction.
                Using scCommand As SqlCommand = New SqlCommand(strSELECT, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' ********************************************************************************
    ' Select data, filtering by supplied parameters (LIKE for strings), from database into supplied dataset.
    ' ********************************************************************************
    Friend Shared Sub FillLike(ByVal dsDataSet As System.Data.DataSet, _
                               ByVal scConnection As SqlConnection, _
                               ByVal stTransaction As System.Data.SqlClient.SqlTransaction, _
                               ByVal ParamArray aspParams() As SqlParameter)

        Using objTrace As TraceObject = New TraceObject()
            Try
                Dim strSELECT As String
                Dim aList As New List(Of String)

                strSELECT = "SELECT " & _
                            "[SafeDropGuid], " & _
                            "[SafeDropDate], " & _
                            "[SafeDropShiftID], " & _
                            "[SafeDropUser], " & _
                            "[SafeDropTerminal], " & _
                            "[SafeDropAmount] " & _
                            "FROM [PosSafeDrop]"

                For Each scParam As SqlParameter In aspParams
                    If scParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & scParam.ParameterName)
                    End If
                    ' String values get LIKE and all other values get "=", as in the
                    ' non-transactional FillLike; only the transaction attached below differs.
                    If TypeOf (scParam.Value) Is String Then
                        aList.Add("[" & scParam.ParameterName.Trim("@"c) & "] LIKE " & scParam.ParameterName)
                    Else
                        aList.Add("[" & scParam.ParameterName.Trim("@"c) & "] = " & scParam.ParameterName)
                    End If
                Next

                If aList.Count > 0 Then
                    strSELECT = strSELECT & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                Using scCommand As SqlCommand = New SqlCommand(strSELECT, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Both the parameters and the transaction come from the caller. The parameter
                    ' values are used unchanged as patterns or comparison values.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daDatabaseAdaptor As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        daDatabaseAdaptor.Fill(dsDataSet, "PosSafeDrop")
                    End Using
                End Using
            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' A failure inside the transaction is wrapped in the same way as elsewhere. This
                ' method never commits or rolls back the transaction, so that decision stays with
                ' the caller.
                Throw New System.ApplicationException("clsDbPosSafeDrop.Fill: Error retrieving data from table ""PosSafeDrop"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class
