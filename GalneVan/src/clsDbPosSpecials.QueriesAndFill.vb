' Reads rows of the four columns SpecialID, SpecialName, SpecialTotal and SpecialEnabled from the
' SQL Server table PosSpecials into ADO.NET containers. The GetDataTableSort, GetDataSet* and
' GetRecord* functions run on a connection and transaction the caller supplies and return a new
' clsDtPosSpecials or clsDsPosSpecials. The Fill* subs open their own connection from
' g_strConnectionString and load rows into a dataset the caller passes in. Filters come from a
' single SpecialID Guid or from SqlParameter arrays whose names double as column names, and the
' Like variants compare string values with LIKE. Every Sort variant passes its ORDER BY text
' through ValidatedOrderBy before concatenating it into the SQL; each query method logs failures
' on a TraceObject and rethrows them.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosSpecials

#Region "Collections"

#Region "Public"


#End Region

#End Region

#Region "Fields"

#Region "Public"

#Region "Enumerations"

#End Region

#Region "Constants"

#End Region

#End Region

#End Region

#Region "Properties"

#Region "Public"

#End Region

#End Region

#Region "Methods"

#Region "New"

#End Region

#Region "Friend"

#Region "GetDataTable"

    ''' <summary>
    ''' Filling a datatable from table [PosSpecials] with a custom sortorder and 1 filter
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ByVal guidSpecialID As Guid) As clsDtPosSpecials

        ' The trace scope spans the whole method, including the Return, so it is disposed on
        ' success and on failure; failures are reported to it through its Exception method before
        ' being rethrown.
        Using toTraceOperation As New TraceObject

            'create new datatable (typed or untyped)
            Dim dtGetDataTable As clsDtPosSpecials = Nothing

            ' Both Catch blocks rethrow, so the Nothing assigned above is never returned: the
            ' caller gets a table, possibly with zero rows when no SpecialID matches, or an
            ' exception.
            Try

                'build sql-statement
                Dim strSelect As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] WHERE [SpecialID] = @SpecialID ORDER BY " & ValidatedOrderBy(strOrderBy)

                ' The command joins the caller's transaction, so rows written earlier in that
                ' transaction are visible here. SqlDataAdapter.Fill opens a closed connection
                ' itself and closes it again afterwards, while an already open connection is left
                ' open.
                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    ' Sixty seconds replaces the SqlCommand default of thirty; every query in this
                    ' class uses the same value.
                    scCommand.CommandTimeout = 60

                    'set filter values
                    scCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)

                    ' The adapter maps result columns to the typed table's columns by name, so the
                    ' four column names in the SELECT must match those defined in
                    ' clsDtPosSpecials.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'create datatable
                        dtGetDataTable = New clsDtPosSpecials
                        'fill datatable
                        sdaAdapter.Fill(dtGetDataTable)
                    End Using
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                ' A ThreadAbortException is logged and rethrown unchanged rather than wrapped, so
                ' the abort keeps its own type as it propagates.
                toTraceOperation.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTraceOperation.Exception(eException)
                ' Every other failure, including the ArgumentException raised by ValidatedOrderBy
                ' for a rejected sort string, reaches the caller as an ApplicationException with
                ' the original exception kept as InnerException and its message appended.
                Throw New ApplicationException("clsDbPosSpecials.GetDataTable: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

            ' Reached only on success, after the adapter and command have been disposed by their
            ' Using blocks.
            Return dtGetDataTable

        End Using

    End Function

#End Region

#Region "GetDataSet"

    ''' <summary>
    ''' Returns every row of PosSpecials without ORDER BY, so the row order is whatever SQL Server
    ''' produces and must not be relied on.
    ''' </summary>
    Friend Shared Function GetDataSet( _
       scConnection As SqlConnection, stTransaction As SqlTransaction _
    ) As clsDsPosSpecials
        Using toTracePerformance As New TraceObject

            Dim dsGetDataSet As clsDsPosSpecials = Nothing

            Try

                'build sql-statement
                Dim strSelect As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'create and fill dataset
                        dsGetDataSet = New clsDsPosSpecials
                        ' Filling with the source table name "PosSpecials" puts the rows into the
                        ' dataset table of that name; the adapter creates a table with that name
                        ' if the dataset has none.
                        sdaAdapter.Fill(dsGetDataSet, "PosSpecials")

                    End Using
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTracePerformance.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTracePerformance.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

            Return dsGetDataSet

        End Using
    End Function

    ''' <summary>
    ''' Same as the unfiltered GetDataSet, but with an ORDER BY clause built from strOrderBy after
    ''' ValidatedOrderBy accepts it.
    ''' </summary>
    Friend Shared Function GetDataSetSort( _
        strOrderBy As String, _
       scConnection As SqlConnection, stTransaction As SqlTransaction _
    ) As clsDsPosSpecials
        Using toTracePerformance As New TraceObject

            Dim dsGetDataSet As clsDsPosSpecials = Nothing

            ' ValidatedOrderBy runs while the SELECT string is built, so a rejected sort string
            ' throws before any command is created or any database work is done.
            Try

                'build sql-statement
                Dim strSelect As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'create and fill dataset
                        dsGetDataSet = New clsDsPosSpecials
                        sdaAdapter.Fill(dsGetDataSet, "PosSpecials")

                    End Using
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTracePerformance.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTracePerformance.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

            Return dsGetDataSet

        End Using
    End Function

    Friend Shared Function GetDataSet( _
        scConnection As SqlConnection, stTransaction As SqlTransaction, _
            ParamArray aspParams As SqlParameter()) As clsDsPosSpecials

        Using toTracePerformance As New TraceObject

            Dim dsGetDataSet As clsDsPosSpecials = Nothing

            Try

                'build sql-statement
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSelect = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                ' Each parameter adds exactly one condition, so the WHERE clause has as many terms
                ' as the array has elements, in array order.
                For Each spParam In aspParams
                    ' The name is used both as the SQL variable and, stripped of '@', as the
                    ' column name, so it must carry the leading '@' that SqlClient expects for a
                    ' named parameter.
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    ' Trim removes every '@' at either end of the name, and the result is wrapped
                    ' in square brackets. "@SpecialName" therefore becomes "[SpecialName] =
                    ' @SpecialName", and a name that is not a PosSpecials column fails on the
                    ' server, not here.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                        " = " & spParam.ParameterName)
                Next
                ' Conditions are combined with AND only. For example, "@SpecialEnabled" and
                ' "@SpecialName" give "WHERE [SpecialEnabled] = @SpecialEnabled AND [SpecialName]
                ' = @SpecialName". An empty list leaves the WHERE clause off entirely.
                If lstWhere.Count > 0 Then _
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                ' AddRange below attaches the caller's own SqlParameter objects to this command,
                ' so their names, types and values must be complete before the call.
                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    'set filter values
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'create and fill dataset
                        dsGetDataSet = New clsDsPosSpecials
                        sdaAdapter.Fill(dsGetDataSet, "PosSpecials")

                    End Using
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTracePerformance.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTracePerformance.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

            Return dsGetDataSet

        End Using
    End Function

    Friend Shared Function GetDataSetSort( _
        strOrderBy As String, _
        scConnection As SqlConnection, stTransaction As SqlTransaction, _
            ParamArray aspParams As SqlParameter()) As clsDsPosSpecials

        Using toTracePerformance As New TraceObject

            Dim dsGetDataSet As clsDsPosSpecials = Nothing

            Try

                'build sql-statement
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSelect = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                        " = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then _
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                ' Appended even when there is no WHERE clause, giving "FROM [PosSpecials] ORDER BY
                ' ...".
                strSelect &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    'set filter values
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'create and fill dataset
                        dsGetDataSet = New clsDsPosSpecials
                        sdaAdapter.Fill(dsGetDataSet, "PosSpecials")

                    End Using
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTracePerformance.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTracePerformance.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

            Return dsGetDataSet

        End Using
    End Function

    ''' <summary>
    ''' Like the equality overload, except that string-valued parameters are compared with LIKE, so
    ''' SQL wildcards in the value such as '%' and '_' take effect. A string without wildcards still
    ''' compares as an exact pattern.
    ''' </summary>
    Friend Shared Function GetDataSetLike( _
       scConnection As SqlConnection, stTransaction As SqlTransaction, _
            ParamArray aspParams As SqlParameter()) As clsDsPosSpecials

        Using toTracePerformance As New TraceObject

            Dim dsGetDataSet As clsDsPosSpecials = Nothing

            Try

                'build sql-statement
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSelect = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    ' The operator depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. For example, "@SpecialName" = "Happy%" gives "[SpecialName] LIKE
                    ' @SpecialName", while "@SpecialTotal" = 5D gives "[SpecialTotal] =
                    ' @SpecialTotal".
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                                     " LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values, including DBNull.Value, take this branch; under
                        ' standard SQL comparison rules, "= NULL" matches no row.
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                                     " = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then _
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    'set filter values
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'create and fill dataset
                        dsGetDataSet = New clsDsPosSpecials
                        sdaAdapter.Fill(dsGetDataSet, "PosSpecials")

                    End Using
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTracePerformance.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTracePerformance.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

            Return dsGetDataSet

        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE/equality filter of GetDataSetLike with an ORDER BY clause validated by
    ''' ValidatedOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort( _
        strOrderBy As String, _
        scConnection As SqlConnection, stTransaction As SqlTransaction, _
            ParamArray aspParams As SqlParameter()) As clsDsPosSpecials

        Using toTracePerformance As New TraceObject

            Dim dsGetDataSet As clsDsPosSpecials = Nothing

            Try

                'build sql-statement
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSelect = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                                     " LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                                     " = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then _
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                ' The sort string is validated only after the filter loop, so a parameter name
                ' without '@' is reported before a bad sort string.
                strSelect &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    'set filter values
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'create and fill dataset
                        dsGetDataSet = New clsDsPosSpecials
                        sdaAdapter.Fill(dsGetDataSet, "PosSpecials")

                    End Using
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTracePerformance.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTracePerformance.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

            Return dsGetDataSet

        End Using
    End Function

    ''' <summary>
    ''' Returns the rows whose SpecialID equals the given Guid. AddWithValue infers the SQL type
    ''' from the Guid, which maps to uniqueidentifier.
    ''' </summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, ByVal guidSpecialID As Guid) As clsDsPosSpecials
        Using toTracePerformance As New TraceObject

            Dim dsGetDataSet As clsDsPosSpecials = Nothing

            Try

                'build sql-statement
                Dim strSelect As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] WHERE [SpecialID] = @SpecialID"

                ' The connection and transaction rules are the same as in GetDataTableSort: the
                ' command joins the caller's transaction, and Fill opens a closed connection
                ' itself.
                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    'set filter values
                    scCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'create and fill dataset
                        dsGetDataSet = New clsDsPosSpecials
                        sdaAdapter.Fill(dsGetDataSet, "PosSpecials")

                    End Using
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTracePerformance.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTracePerformance.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.GetDataSet: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

            Return dsGetDataSet

        End Using
    End Function

#End Region

#Region "GetRecord"

    ''' <summary>
    ''' Runs the same query as GetDataSet with a Guid and returns the same dataset type. Only the
    ''' method name in the error message differs, and nothing here limits the result to a single
    ''' row.
    ''' </summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, ByVal guidSpecialID As Guid) As clsDsPosSpecials
        Using toTracePerformance As New TraceObject

            Dim dsGetRecord As clsDsPosSpecials = Nothing

            Try

                'build sql-statement
                Dim strSelect As String = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] WHERE [SpecialID] = @SpecialID"

                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    'set filter values
                    scCommand.Parameters.AddWithValue("@SpecialID", guidSpecialID)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'create and fill dataset
                        dsGetRecord = New clsDsPosSpecials
                        sdaAdapter.Fill(dsGetRecord, "PosSpecials")

                    End Using
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTracePerformance.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTracePerformance.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.GetRecord: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

            Return dsGetRecord

        End Using
    End Function

    ''' <summary>
    ''' Builds the same equality filter as the parameter overload of GetDataSet; the result can hold
    ''' zero, one or many rows depending on the parameters given.
    ''' </summary>
    Friend Shared Function GetRecord( _
        scConnection As SqlConnection, stTransaction As SqlTransaction, _
            ParamArray aspParams As SqlParameter()) As clsDsPosSpecials

        Using toTracePerformance As New TraceObject

            Dim dsGetRecord As clsDsPosSpecials = Nothing

            Try

                'build sql-statement
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSelect = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                        " = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then _
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    'set filter values
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'create and fill dataset
                        dsGetRecord = New clsDsPosSpecials
                        sdaAdapter.Fill(dsGetRecord, "PosSpecials")

                    End Using
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTracePerformance.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTracePerformance.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.GetRecord: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

            Return dsGetRecord

        End Using
    End Function

    ''' <summary>
    ''' Builds the same LIKE/equality filter as GetDataSetLike, with this method's name in its error
    ''' text.
    ''' </summary>
    Friend Shared Function GetRecordLike( _
       scConnection As SqlConnection, stTransaction As SqlTransaction, _
            ParamArray aspParams As SqlParameter()) As clsDsPosSpecials

        Using toTracePerformance As New TraceObject

            Dim dsGetRecord As clsDsPosSpecials = Nothing

            Try

                'build sql-statement
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSelect = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    ' As in GetDataSetLike, only values whose runtime type is String switch the
                    ' comparison to LIKE.
                    If TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                                     " LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                                     " = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then _
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSelect, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    'set filter values
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        'create and fill dataset
                        dsGetRecord = New clsDsPosSpecials
                        sdaAdapter.Fill(dsGetRecord, "PosSpecials")

                    End Using
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTracePerformance.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTracePerformance.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.GetRecord: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

            Return dsGetRecord

        End Using
    End Function

#End Region

#Region "Fill"

    ''' <summary>
    ''' Filling a dataset from table [PosSpecials]
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        ' Unlike the functions above, this sub takes no connection or transaction. It runs outside
        ' any transaction the caller may hold and adds rows to the caller's dataset instead of
        ' returning a new one.
        Using toTraceOperation As New TraceObject

            Try

                'build sql-statement
                Dim strSelect As String = _
                    "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"

                ' Opens a fresh connection for this call from the shared connection string, and
                ' disposes it at End Using even when an exception is thrown.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60

                        ' Filling an existing "PosSpecials" table adds to its rows rather than
                        ' replacing them. If that table has a primary key, rows with a matching
                        ' key are updated in place; without a key, repeated calls add duplicate
                        ' rows.
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            'fill dataset
                            sdaAdapter.Fill(dsDataSet, "PosSpecials")

                        End Using
                    End Using

                    ' Closes the connection on the success path. On failure, disposal at End Using
                    ' closes it instead.
                    scConnection.Close()
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTraceOperation.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTraceOperation.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Filling a dataset from table [PosSpecials] with a custom sortorder
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, strOrderBy As String)
        ' Same as Fill but adds a validated ORDER BY clause. The order affects the sequence in
        ' which rows are added to the caller's table.
        Using toTraceOperation As New TraceObject

            Try

                'build sql-statement
                Dim strSelect As String = _
                    "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials] ORDER BY " & ValidatedOrderBy(strOrderBy)

                ' The sort string was validated while the SELECT was built above, so a rejected
                ' string throws before this connection is opened.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            'fill dataset
                            sdaAdapter.Fill(dsDataSet, "PosSpecials")

                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTraceOperation.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTraceOperation.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Builds the same equality filter as the parameter overload of GetDataSet, but runs it on its
    ''' own connection and fills the caller's dataset.
    ''' </summary>
    Friend Shared Sub Fill( _
        dsDataSet As DataSet, _
            ParamArray aspParams As SqlParameter())
        Using toTraceOperation As New TraceObject

            Try

                'build sql-statement
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSelect = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                        " = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then _
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                ' The WHERE clause is complete before the connection opens, so a parameter name
                ' without '@' fails without any connection being made.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60

                        'set filter values
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            'fill dataset
                            sdaAdapter.Fill(dsDataSet, "PosSpecials")

                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTraceOperation.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTraceOperation.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Equality filter plus validated ORDER BY, run on a fresh connection into the caller's
    ''' dataset; the parts of the SQL are added in the order WHERE, then ORDER BY.
    ''' </summary>
    Friend Shared Sub FillSort( _
        dsDataSet As DataSet, strOrderBy As String, _
            ParamArray aspParams As SqlParameter())
        Using toTraceOperation As New TraceObject

            Try

                'build sql-statement
                Dim strSelect As String
                Dim spParam As SqlParameter
                Dim lstWhere As New List(Of String)
                strSelect = "SELECT [SpecialID], [SpecialName], [SpecialTotal], [SpecialEnabled] FROM [PosSpecials]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. " & _
                            "Parameter: " & spParam.ParameterName)
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "]" & _
                        " = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then _
                    strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                ' Validation happens here, before the connection below is opened, so a rejected
                ' sort string causes no database work.
                strSelect &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSelect, scConnection)
                        scCommand.CommandTimeout = 60

                        'set filter values
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            'fill dataset
                            sdaAdapter.Fill(dsDataSet, "PosSpecials")

                        End Using
                    End Using

                    scConnection.Close()
                End Using

            Catch eThreadAbort As Threading.ThreadAbortException
                toTraceOperation.Exception(eThreadAbort)
                Throw
            Catch eException As Exception
                toTraceOperation.Exception(eException)
                Throw New ApplicationException("clsDbPosSpecials.Fill: Error retrieving data from table ""PosSpecials"": " & eException.Message, eException)
            Finally
            End Try

        End Using
    End Sub

#End Region

#End Region

#Region "Private"

    ''' <summary>
    ''' Accepts only a list of column names, each optionally followed by ASC or DESC
    ''' </summary>
    Private Shared Function ValidatedOrderBy(strOrderBy As String) As String
        ' One sort term is a column name, either in square brackets (word characters and spaces)
        ' or bare (word characters only), optionally qualified by one dot-separated prefix and
        ' followed by whitespace and ASC or DESC. For example, "[Special Name] DESC" and
        ' "t.SpecialTotal asc" each match as one term.
        Const strColumn As String = "(\[[\w ]+\]|\w+)(\.(\[[\w ]+\]|\w+))?(\s+(ASC|DESC))?"
        ' The Nothing check comes first because Regex.IsMatch does not accept Nothing. The
        ' anchored pattern requires at least one term and allows only commas between terms, so
        ' "SpecialName DESC, SpecialTotal" passes, while "", spaces only, or "LEN(SpecialName)"
        ' fail. IgnoreCase also accepts "asc" and "Desc".
        If strOrderBy Is Nothing OrElse _
            Not Regex.IsMatch(strOrderBy, "^\s*" & strColumn & "(\s*,\s*" & strColumn & ")*\s*$", RegexOptions.IgnoreCase) Then
            ' For Nothing, the message ends after the colon. Callers see this exception wrapped in
            ' their own ApplicationException.
            Throw New ArgumentException("Invalid sort order: " & strOrderBy)
        End If
        ' The accepted string is returned unchanged, including surrounding whitespace and the case
        ' of ASC and DESC, and is concatenated directly after "ORDER BY ".
        Return strOrderBy
    End Function

#End Region

#End Region

End Class
